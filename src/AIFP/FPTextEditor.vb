Namespace AIFP
''' <summary>
''' FP file text Editor
''' </summary>
''' <remarks></remarks>
Public Class FPTextEditor
    'FP parser
    '0:entrytime/deptime, 1:lvltime, 2:altitude, 3:fnlvl, 4:functionname, 5:dest
    Const FPBASE_ACREFNO = 0  'ACRefNo
    Const FPBASE_ACREG = 1    'ACReg
    Const FPBASE_LEVEL = 2    'Level
    Const FPBASE_REPEAT = 3   'Repeat
    Const FPBASE_IFR_VFR = 4  'VFR - optional
    Const FPBASE_SIZE = 5     'number of parameters that are required

    ''' <summary>
    ''' Leg fields are offsets from the leg's first index. Leg n starts at 5 + 6*(n-1), so leg 2's
    ''' destination is field 16.
    ''' </summary>
    Const FPLEG_START = 5     'everything after is dest, arrtime, level, fr, fn, arr...
    Const FPLEG_DEPTIME = 0   'departure time
    Const FPLEG_ARRTIME = 1   'arrival time at this destination - AC must stay until this time at dest
    Const FPLEG_ALT = 2       'Dest Level: 1000-max
    Const FPLEG_FR = 3        'Dest Level Method (9000-9999): 9000 - when reach the dest, AC climbs/descends immediately, 9001 - gradual climb or descent
    Const FPLEG_FN = 4        'handed directly to the FSX: FSX equivalent to the cruise flight level
    Const FPLEG_DEST = 5      'ICAO or HERE[,lat,lon]
    Const FPLEG_SIZE = 6      'number of parameters that make up 1 leg

    Dim sUndo As String

    ''' <summary>
    ''' ShowDialog only hides the form when it closes, so it is disposed here once the dialog
    ''' returns.
    ''' </summary>
    Public Shared Sub Open()
        With New FPTextEditor()  'open the window for editing
            .ShowDialog()
            .Dispose()
        End With
    End Sub

    Private Sub FPText_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'load theEdit from the lbFP
        If AIFP.lbFP.SelectedIndex <> -1 Then
            ' The selected list item is turned back into a file line and formatted. With no
            ' selection the editor starts empty.
            FormatFP(AIFP.ListItemToFileLine_FP(CType(AIFP.lbFP.SelectedItem, FPListItem), False, True))
        End If

        sUndo = ""
        EnableButtons()
    End Sub
    Private Sub FormatFP(ByVal sFP As String)
        ' A line with fewer than the five base fields is shown as it is.
        If sFP.StartsWith("AC#", StringComparison.InvariantCultureIgnoreCase) AndAlso Split(sFP, ",").Length >= FPBASE_SIZE Then
            Dim FP() As String = Split(sFP, ",")

            Dim i As Integer
            'format the base parameters
            tbEdit.Text = FP(0) & "," & FP(1) & "," & FP(2) & "," & FP(3) & "," & FP(4)

            'legs
            For i = FPLEG_START To FP.GetUpperBound(0) - FPLEG_START Step FPLEG_SIZE
                ' The loop ends at UpperBound - 5 so every leg has all six fields, and a trailing
                ' partial leg is not shown. The label (i + 1) / 6 gives 1 for i = 5 and 2 for i =
                ' 11.
                With tbEdit
                    .Text &= vbNewLine & "(" & (i + 1) / FPLEG_SIZE & ")" & vbTab & FP(i + FPLEG_DEPTIME) & "," & FP(i + FPLEG_ARRTIME) & "," & FP(i + FPLEG_ALT) & "," & FP(i + FPLEG_FR) & "," & FP(i + FPLEG_FN) & "," & AIFP.GetAirportDesByICAO(FP(i + FPLEG_DEST), False)
                End With
            Next
        Else
            tbEdit.Text = sFP
        End If

    End Sub

    Private Sub EnableButtons()
        Dim bVal As Boolean = Not Trim(tbEdit.Text) = ""

        btnAdd.Enabled = bVal
        btnReplace.Enabled = bVal
        ' Insert is only enabled while a list item is selected.
        btnInsert.Enabled = bVal AndAlso AIFP.lbFP.Items.Count > 0 AndAlso Not AIFP.lbFP.SelectedIndex = -1
        btnFormat.Enabled = tbEdit.Text.StartsWith("AC#", StringComparison.InvariantCultureIgnoreCase)
        ' Undo is available only after Format has stored the earlier text.
        btnUndo.Enabled = Not sUndo = ""
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReplace.Click, btnAdd.Click, btnInsert.Click
        Dim nStart As Integer
        Dim nPos As Integer
        Dim nEnd As Integer

        Dim LI As New FPListItem
        Dim sMsg As String = ""
        Dim nIndex As Integer

        'find each AC# fp [to the end of file or "AC#" or comment(//)]
        nStart = 0
        nEnd = Len(tbEdit.Text)
        ' Each pass takes one segment, from nStart to the nearest following AC#, ";" or "//", or
        ' to the end of the text. Searches begin at nStart + 1 so a marker at nStart gives no
        ' empty segment and the loop always advances.
        Do While nStart < nEnd

            'what's the next start of the flight plan after nStart
            nPos = tbEdit.Text.Substring(nStart + 1).IndexOf("AC#", StringComparison.InvariantCultureIgnoreCase)
            ' With nStart = 0 and ";" at position 20, nPos = 19 and nEnd = 20, so the ";" begins
            ' the next segment.
            If nPos >= 0 And nPos < nEnd - nStart Then nEnd = nPos + nStart + 1

            'what's the next end ";" after nEnd
            nPos = tbEdit.Text.Substring(nStart + 1).IndexOf(";")
            If nPos >= 0 And nPos < nEnd - nStart Then nEnd = nPos + nStart + 1

            'what's the next end "//" after nEnd
            nPos = tbEdit.Text.Substring(nStart + 1).IndexOf("//")
            If nPos >= 0 And nPos < nEnd - nStart Then nEnd = nPos + nStart + 1

            'if this is a flight plan, parse it, save it, and get the index of the next flight plan
            If tbEdit.Text.Substring(nStart).StartsWith("AC#", StringComparison.InvariantCultureIgnoreCase) Then
                'read in the ud (if the ud is not blank)
                If AIFP.FileLineToListItem_FP(MakeTToolsFP(tbEdit.Text.Substring(nStart, nEnd - nStart)), sMsg, LI, True) = False OrElse Not AIFP.ValidateFP(LI, sMsg, "", Nothing, Nothing) Then
                    ' vbNewLine is two characters, CR and LF.
                    If sMsg.StartsWith(vbNewLine) Then sMsg = sMsg.Substring(2)
                    'report any errors
                    If LI.Valid = True Then sMsg &= vbNewLine & vbNewLine & "Do you wish to save anyway?"
                    ' Answering No skips all remaining segments, and segments already put in the
                    ' list stay there.
                    If MsgBox(sMsg, MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
                End If
            Else
                ' Segments not starting with AC#, such as ones starting with ";" or "//", get
                ' ACRefNo -1 and keep their own text, in an item of their own.
                LI = New FPListItem
                LI.ACRefNo = -1 'what should the ACRefNo to be assigned to the UD? Since we don't know how many AC or GP there are in the tt, we don't know the next ACRefNo
                LI.ACReg = tbEdit.Text.Substring(nStart, nEnd - nStart).Trim
            End If

            ' -1 means Add, -2 means Insert, and otherwise the selected index is replaced.
            If sender Is btnAdd Then nIndex = -1 Else If sender Is btnInsert Then nIndex = -2 Else nIndex = AIFP.lbFP.SelectedIndex

            'put the new item in the listbox and the save the list
            nIndex = AIFP.PutItemIntoList_FP(LI, nIndex)

            AIFP.ListChanged_FP(1)

            nStart = nEnd
            nEnd = Len(tbEdit.Text)
        Loop

        If nIndex <> -1 Then AIFP.lbFP.SelectedIndex = nIndex
    End Sub

    Private Sub tbEdit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbEdit.TextChanged
        EnableButtons()
    End Sub

    Private Function MakeTToolsFP(ByRef sText As String) As String
        'remove \r\n, and put the entire FP into one line (one item long) in a flight plan
        Dim Parts() As String = Split(sText.Replace(vbNewLine, vbLf), vbLf)
        Dim sPart As String
        Dim sRet As String = ""
        Dim i As Integer


        For i = 0 To Parts.GetUpperBound(0)
            sPart = Parts(i)
            'remove the ( ) at the pasted beginning
            If sPart.StartsWith("(") Then
                ' The appended ")" and " " keep IndexOf and Substring in range. "(2)" + tab +
                ' "0800" becomes tab + "0800", and a line with "(" but no ")" becomes empty and is
                ' dropped. TrimStart with an empty array trims whitespace.
                sPart = (sPart & " ").Substring(((sPart & ")").IndexOf(")") + 1)).TrimStart(New Char() {})
            End If
            'remove the beginning tabs
            While sPart.StartsWith(vbTab)
                sPart = sPart.Substring(1)
            End While
            'remove the end spaces
            sPart = sPart.Trim
            If Not sPart = "" Then
                ' Commas go only between non-empty lines, so blank lines add no empty fields.
                If Not sRet = "" Then sRet &= ","
                sRet &= sPart
            End If
        Next
        Return sRet
    End Function

    Private Sub btnFormat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFormat.Click
        ' Kept before reformatting so Undo restores the exact text.
        sUndo = tbEdit.Text
        FormatFP(MakeTToolsFP(tbEdit.Text))
    End Sub

    Private Sub btnUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUndo.Click
        tbEdit.Text = sUndo
    End Sub
End Class
End Namespace
