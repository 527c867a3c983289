' Provides a form that adds an entry to, or replaces an entry in, the aircraft list held by the
' calling FlightPlanner, where each entry has a numeric AC# reference, a title and a cruise speed.
' On load it either copies the selected entry (modify mode) or asks the caller for the next
' reference number. Picking an aircraft folder reads its aircraft.cfg, lists the titles of its
' [fltsim.N] sections in a combo box and shows that combo in place of the title textbox. Saving
' passes the values to MakeACListItem, may write an edited cruise speed back to aircraft.cfg, and
' in modify mode can renumber flight plan references.
Option Explicit On
Imports System.IO
Imports System.Text

Namespace WindowsApplication1
Public Class AircraftEditor
    Const SELECT_MESSAGE = "Select Aircraft"
    ''' <summary>
    ''' Must be assigned before the form is shown, because Load reads from it straight away.
    ''' </summary>
    Public myCaller As FlightPlanner
    Private strAircraftcfg As String = ""
    ''' <summary>
    ''' Set by any edit to the AC# or cruise box and cleared after cruise_speed is read or written;
    ''' saving rewrites aircraft.cfg only while it is set.
    ''' </summary>
    Private fCruiseSpeedChanged = False
    ''' <summary>
    ''' Holds the reference number the entry had when opened for modification, so Save can tell
    ''' whether the AC# was changed.
    ''' </summary>
    Private strRefNo_Old = ""

    Private Sub EditAircraftList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The textbox is laid exactly over the combo, so whichever one is visible tells
        ' EnableButtons and Save where the title comes from.
        tbAircraft.Top = cbAircraft.Top
        tbAircraft.Left = cbAircraft.Left
        tbAircraft.Width = cbAircraft.Width
        tbAircraft.Height = cbAircraft.Height
        cbAircraft.Visible = False
        If myCaller.fModifyAircraft Then
            strRefNo_Old = myCaller.GetSelectedACRefNo()
            If strRefNo_Old <> "" Then
                tbAircraft.Text = myCaller.GetSelectedACTitle
                tbRef.Text = strRefNo_Old
                tbCruise.Text = myCaller.GetSelectedACCruiseSpeed
            Else
                ' Modify mode with no selected entry leaves nothing to edit.
                Me.Close()
            End If
            btnSave.Text = "Replace List Item"
        Else
            tbRef.Text = myCaller.GetNextACRefNo()
            btnSave.Text = "Add to List"
        End If
        EnableButtons()
    End Sub

    Private Sub EnableButtons()
        Dim strAircraft As String
        If tbAircraft.Visible Then
            strAircraft = tbAircraft.Text
        Else
            strAircraft = cbAircraft.Text
        End If
        ' Only emptiness and the placeholder are checked here; numeric validity is enforced when
        ' Save is clicked.
        btnSave.Enabled = (strAircraft <> "") And (strAircraft <> SELECT_MESSAGE) And (tbRef.Text <> "") And (tbCruise.Text <> "")
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim Dirs As FolderBrowserDialog
        Dim strFolder As String, ptr As Integer, offset As Integer
        Dim strACConfig As String, n As Integer
        strAircraftcfg = ""
        Dirs = New FolderBrowserDialog()
        Dirs.SelectedPath = myCaller.strLastAIFolder
        If Dirs.ShowDialog() = DialogResult.OK Then
            strFolder = Dirs.SelectedPath
            myCaller.strLastAIFolder = strFolder
            ' A result of 0 (no backslash) counts as False; otherwise only the last folder name is
            ' shown, e.g. "C:\AI\B737" gives "B737".
            offset = InStrRev(strFolder, "\")
            If offset Then
                tbFolder.Text = Mid(strFolder, offset + 1)
            Else
                tbFolder.Text = strFolder
            End If
            strAircraftcfg = strFolder & "\aircraft.cfg"
            If My.Computer.FileSystem.FileExists(strAircraftcfg) = False Then
                MsgBox("The selected folder does not appear to be an aircraft top-folder")
            Else
                Try
                    strACConfig = My.Computer.FileSystem.ReadAllText(strAircraftcfg)
                    cbAircraft.Items.Clear()
                    n = 0
                    Do
                        ptr = InStr(LCase(Mid(strACConfig, 1)), "[fltsim." & CStr(n) & "]")
                        If ptr = 0 Then
                            If n = 0 Then
                                MsgBox("The selected folder does not contain an ""aircraft.cfg"" file.")
                            End If
                            Exit Do
                        End If
                        offset = InStr(Mid(strACConfig, ptr), "title")
                        If offset = 0 Then
                            MsgBox("[fltsim." & CStr(n) & "] in the aircraft.cfg file of the selected folder does not specify an AI aircraft.")
                            Exit Do
                        Else
                            ' Moves ptr to the absolute position of the "=" after "title".
                            ' Example: section at 10, "title" at relative 12, "=" at relative 6 of
                            ' the text after the 't', so ptr = 10 + 6 + 12 - 1 = 27.
                            ptr += InStr(Mid(strACConfig, ptr + offset), "=") + offset - 1
                            strACConfig = Trim(Mid(strACConfig, ptr + 1))
                            If Mid(strACConfig, 1, 1) = """" Then
                                strACConfig = Trim(Mid(strACConfig, 2))
                            End If
                            ' A trailing LF makes sure a line end is always found. The title stops
                            ' at the line end or at an earlier closing quote, e.g. Boeing
                            ' 737"<CR><LF> gives the 10-character title.
                            ptr = InStr(Replace(strACConfig, vbCr, vbLf) & vbLf, vbLf)
                            offset = InStr(strACConfig, """")
                            If (ptr < offset) Or offset = 0 Then
                                offset = ptr
                            End If
                            cbAircraft.Items.Add(Mid(strACConfig, 1, offset - 1))
                            n += 1
                        End If
                    Loop
                    ' strACConfig now holds only the text after the last title, so the last
                    ' cruise_speed in that remainder is used; Val reads its leading number, and a
                    ' 0 result clears the box.
                    ptr = InStrRev(LCase(strACConfig), "cruise_speed")
                    If ptr Then
                        ptr = InStr(Mid(strACConfig, ptr), "=") + ptr
                        tbCruise.Text = CStr(Val(Mid(strACConfig, ptr)))
                        If tbCruise.Text = "0" Then tbCruise.Text = ""
                        ' Must come after setting tbCruise.Text, because that assignment raises
                        ' TextChanged, which sets the flag.
                        fCruiseSpeedChanged = False
                    End If
                Catch ex As Exception
                    MsgBox("Unable to read file ""aircraft.cfg""." & vbCrLf & ex.Message)
                Finally
                    ' Runs even after a read error. A single title is selected automatically; for
                    ' several, the placeholder text keeps Save disabled until one is chosen.
                    n = cbAircraft.Items.Count
                    If n > 0 Then
                        If n = 1 Then
                            cbAircraft.SelectedIndex = 0
                        Else
                            cbAircraft.SelectedText = SELECT_MESSAGE
                        End If
                    End If
                    tbAircraft.Visible = False
                    cbAircraft.Visible = True
                    EnableButtons()
                End Try
            End If
        End If
    End Sub

    Private Sub SaveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim ACTitle As String, n As Integer, ptr As Integer, offset As Integer, strError As String = ""
        ' The LostFocus handlers only warn, so non-numeric values are refused here instead.
        If IsNumeric(tbCruise.Text) = False Then
            MsgBox("The value of ""Cruise Speed"" is invalid.")
            Exit Sub
        ElseIf IsNumeric(tbRef.Text) = False Then
            MsgBox("The value of ""AC#"" is still invalid.")
            Exit Sub
        End If
        If tbAircraft.Visible Then
            ACTitle = tbAircraft.Text     'so DON'T change the editbox mode to visible=false
        Else
            ACTitle = cbAircraft.Text     'until after this code is executed.
        End If
        ' The fourth argument is -1 to add and 0 to replace; a result of -1 means failure with
        ' strError filled in, otherwise it is handed to RefreshACList.
        n = myCaller.MakeACListItem(tbRef.Text, tbCruise.Text, ACTitle, _
                                                IIf(myCaller.fModifyAircraft = False, -1, 0), strError)
        If n <> -1 Then
            myCaller.RefreshACList(n)
            myCaller.ACListChanged(1)
            ' Only when the title came from a loaded folder and the AC# or cruise box was edited
            ' since the file was read.
            If cbAircraft.Visible And (strAircraftcfg <> "") And fCruiseSpeedChanged Then
                Dim strACConfig As String

                Try
                Dim enc As Encoding
                ' The encoding is taken from any byte order mark, falling back to the system
                ' default, and CurrentEncoding is captured after reading so it reflects that
                ' detection.
                Using sr As New StreamReader(strAircraftcfg, Encoding.Default, True)
                    strACConfig = sr.ReadToEnd()
                    enc = sr.CurrentEncoding
                End Using
                ptr = InStrRev(LCase(strACConfig), "cruise_speed")
                If ptr Then
                    ' 12 is the length of "cruise_speed", so ptr now points just past the key.
                    ptr += 12
                    offset = InStr(Mid(strACConfig, ptr) & vbCrLf, vbCrLf)
                    ' Everything from the key to the line end is replaced, e.g. "cruise_speed =
                    ' 250" becomes "cruise_speed=280"; with no CRLF after it, the rest of the file
                    ' is dropped.
                    strACConfig = Mid(strACConfig, 1, ptr - 1) & "=" & tbCruise.Text & _
                                    Mid(strACConfig, ptr + offset - 1)
                    fCruiseSpeedChanged = False
                    ' The file is written back in the encoding it was read with.
                    My.Computer.FileSystem.WriteAllText(strAircraftcfg, strACConfig, False, enc)
                End If
                Catch ex As Exception
                    MsgBox("Unable to update file ""aircraft.cfg""." & vbCrLf & ex.Message)
                End Try
            End If
            If myCaller.fModifyAircraft Then
                If (tbRef.Text <> strRefNo_Old) Then
                    If MsgBox("Would you like all flight plan references to AC#" & strRefNo_Old & " to be changed to AC#" & tbRef.Text & "?", MsgBoxStyle.YesNo) = vbYes Then
                        myCaller.SwapACRefNo(strRefNo_Old, tbRef.Text)
                    End If
                End If
                Me.Close()
            Else
                ' Add mode keeps the form open for another entry, with a fresh reference number
                ' and a cleared title, while the combo keeps its loaded titles.
                tbRef.Text = myCaller.GetNextACRefNo()
                tbAircraft.Text = ""
                cbAircraft.Text = ""
                cbAircraft.SelectedIndex = -1
            End If
        Else
            MsgBox(strError)
        End If
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub cbAircraft_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAircraft.SelectedIndexChanged
        EnableButtons()
    End Sub

    Private Sub tbRef_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRef.LostFocus
        If (tbRef.Text <> "") And IsNumeric(tbRef.Text) = False Then
            MsgBox("Please enter just the numeric portion of the ""AC#.."" reference number")
        End If
    End Sub

    Private Sub tb_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbRef.TextChanged, tbCruise.TextChanged
        ' Editing the AC# also sets the flag, so a save can rewrite cruise_speed in aircraft.cfg
        ' even when the speed itself did not change.
        fCruiseSpeedChanged = True
        EnableButtons()
    End Sub

    Private Sub tbCruise_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbCruise.LostFocus
        If (tbCruise.Text <> "") And IsNumeric(tbCruise.Text) = False Then
            MsgBox("Please enter just the numeric portion of the aircraft cruising speed (in knots)")
        End If
    End Sub
End Class
End Namespace
