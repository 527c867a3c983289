' Edits one flight-plan entry taken from the caller's list box and writes it back by adding,
' inserting or replacing. Entries starting with "AC#" are shown as a five-field header followed by
' tab-indented lines of six fields, and ExtractFP rejoins that layout into one comma list before
' validating or reformatting. myCaller must be set before the form loads, because Load and
' EnableButtons read its list box.
Namespace WindowsApplication1
Public Class FPTextEditor
    Public myCaller As FlightPlanner
    ''' <summary>
    ''' Holds the text the editor opened with; Replace searches the list for it again to find the
    ''' item's current index.
    ''' </summary>
    Dim strCurrentFP

    Private Sub FPText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer = myCaller.lbFP.SelectedIndex
        If i <> -1 Then
            strCurrentFP = myCaller.lbFP.SelectedItem.ToString()
            FormatFP(strCurrentFP)
        Else
            strCurrentFP = ""
        End If
        EnableButtons()
    End Sub

    Private Sub FormatFP(ByVal strFP As String)
        Dim vstr As String()
        Dim us

        vstr = Split(strFP, ",")
        us = vstr.GetUpperBound(0)
        ' Example: 13 fields (us = 12) gives the header 0–4, one line of 5–10, then i = 11 and a
        ' last tab line holding 11 and 12.
        If vstr(0).StartsWith("AC#") And us > 4 Then
            Dim i As Object, fpx As String
            fpx = vstr(0) & "," & vstr(1) & "," & vstr(2) & "," & vstr(3) & "," & vstr(4) & ","
            i = 5
            ' The test keeps i + 5 within the array, so only full six-field lines are built here.
            While us - i >= 5
                fpx = fpx & vbCrLf & vbTab & vstr(i) & "," & vstr(i + 1) & "," & vstr(i + 2) & "," & vstr(i + 3) & "," & vstr(i + 4) & "," & vstr(i + 5) & ","
                i = i + 6
            End While
            If i <> us + 1 Then
                fpx = fpx & vbTab
                While i <= us
                    fpx = fpx & vstr(i) & ","
                    i = i + 1
                End While
            End If
            ' Drops the comma left after the last field.
            tbEdit.Text = Mid(fpx, 1, Len(fpx) - 1)
        Else
            tbEdit.Text = strFP
        End If
    End Sub

    Private Sub EnableButtons()
        Dim en As Boolean = (Trim(tbEdit.Text) <> "")
        btnAdd.Enabled = en
        btnReplace.Enabled = en
        ' Insert also needs a selected list item.
        btnInsert.Enabled = en And myCaller.lbFP.Items.Count > 0 And myCaller.lbFP.SelectedIndex <> -1
        btnFormat.Enabled = tbEdit.Text.StartsWith("AC#")
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReplace.Click, btnAdd.Click, btnInsert.Click
        Dim i As Integer
        Dim fpv As Object

        If sender Is btnReplace Then
            ' FindStringExact returns the first item whose whole text matches this text.
            i = myCaller.lbFP.FindStringExact(strCurrentFP)
            If i = -1 Then
                MsgBox("The item passed to the editor has been removed from the Flight Plan List")
                Exit Sub
            End If
        End If
        Dim fpx As String
        fpx = tbEdit.Text
        If fpx.StartsWith("AC#") Then
            fpx = ExtractFP()
        End If
        fpv = myCaller.ValidateFP(Split(fpx, ","), "", Nothing, Nothing, False, False, -1, "*", False)
        ' A non-empty validation result is a message; the user may still save.
        If fpv <> "" Then
            If MsgBox(fpv & vbCrLf & vbCrLf & "Do you wish to save anyway?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If
        If sender Is btnAdd Then
            ' Add passes -1 and Insert passes -2; only Replace passes the index found above.
            myCaller.SaveFPListItem(Trim(fpx), -1)
        Else
            If sender Is btnInsert Then
                myCaller.SaveFPListItem(Trim(fpx), -2)
            Else
                myCaller.SaveFPListItem(Trim(fpx), i)
            End If
        End If
        myCaller.FPListChanged(1)
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub tbEdit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbEdit.TextChanged
        EnableButtons()
    End Sub

    Private Function ExtractFP() As String

        Dim fpx As String = tbEdit.Text
        Dim fps As String
        Dim i, j, k As Integer

        i = 1
        While i <= Len(fpx)
            ' The appended comma makes the last field end at a found comma, so j - 1 is the
            ' field's length.
            j = InStr(Mid(fpx, i) & ",", ",")
            fps = Mid(fpx, i, j - 1)
            k = InStr(fps, vbCrLf)
            If k > 0 Then
                j = k + 1
                ' Zero-based index j is the character just after the line break; the added space
                ' keeps it in range when the break ends the field.
                If (fps & " ")(j) = vbTab Then
                    j = j + 1
                End If
                fps = Mid(fps, 1, k - 1)
                If fps <> "" Then
                    fps = fps & ","
                End If
            End If
            If k > 0 Then
                ' Swaps the text before the break, the break and any tab for that text plus a
                ' comma, then resumes right after what was inserted.
                fpx = Mid(fpx, 1, i - 1) & fps & Mid(fpx, i + j)
                j = Len(fps)
            End If
            i = i + j
        End While
        ExtractFP = fpx
    End Function
    Private Sub btnFormat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFormat.Click
        FormatFP(ExtractFP())
    End Sub
End Class
End Namespace
