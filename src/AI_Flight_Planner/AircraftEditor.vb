' A form for adding or replacing an aircraft entry in the FlightPlanner aircraft list, with the
' option of reading names and cruise speed from an aircraft.cfg file. Load picks modify mode
' (prefilled from the current selection) or add mode (next free reference number). The Select
' button parses the chosen folder's aircraft.cfg into the combo box and cruise field. Save passes
' one or all titles to FlightPlanner.MakeListItem_AC and refreshes the list. It may also write an
' edited cruise speed back to aircraft.cfg, which needs sAircraftcfg from the last folder
' selection and bCruiseSpeedChanged from the text handlers.
Namespace AI_Flight_Planner
Public Class AircraftEditor
    Private Const SELECT_MESSAGE As String = "Select Aircraft"
    Public myCaller As FlightPlanner
    ''' <summary>
    ''' Full path of the aircraft.cfg last chosen with Select; it is cleared at the start of each
    ''' selection, so Save writes back only to a file read in this session.
    ''' </summary>
    Private sAircraftcfg As String = ""
    ''' <summary>
    ''' Set by any edit of the reference or cruise fields and reset after the cruise value is loaded
    ''' from or written to aircraft.cfg; Save uses it to decide whether to rewrite the file.
    ''' </summary>
    Private bCruiseSpeedChanged As Boolean = False
    ''' <summary>
    ''' The reference number the entry had when opened for modification; Save compares it with the
    ''' edited value to offer renumbering flight plan references.
    ''' </summary>
    Private sRefNo_Old As String = ""

    Private Sub EditAircraftList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The text box is laid exactly over the combo box so the two can swap places; typing a
        ' title is the default, and the combo box appears only after a folder is read.
        tbAircraft.Top = cbAircraft.Top
        tbAircraft.Left = cbAircraft.Left
        tbAircraft.Width = cbAircraft.Width
        tbAircraft.Height = cbAircraft.Height
        cbAircraft.Visible = False

        If FlightPlanner.bModifyAircraft Then
            sRefNo_Old = CStr(FlightPlanner.GetSelectedRefNo_AC)
            ' With nothing selected there is nothing to replace, so the form closes.
            If sRefNo_Old <> "" Then
                tbAircraft.Text = FlightPlanner.GetSelectedTitle_AC
                tbRef.Text = CStr(sRefNo_Old)
                tbCruise.Text = CStr(FlightPlanner.GetSelectedCruiseSpeed_AC)
            Else
                Me.Close()
            End If
            btnSave.Text = "Replace"
            ' Adding every title from a folder makes sense only when appending, so it is hidden in
            ' modify mode.
            btnAddAll.Visible = False
        Else
            tbRef.Text = CStr(FlightPlanner.GetNextACRefNo)
            btnSave.Text = "Add to List"
        End If
        EnableButtons()
    End Sub
    Private Sub EnableButtons()
        Dim sAircraftTitle As String

        ' The title comes from whichever of the two overlaid controls is currently shown.
        If tbAircraft.Visible Then
            sAircraftTitle = tbAircraft.Text
        Else
            sAircraftTitle = cbAircraft.Text
        End If
        btnSave.Enabled = (sAircraftTitle <> "" AndAlso sAircraftTitle <> SELECT_MESSAGE _
                        AndAlso tbRef.Text <> "" AndAlso tbCruise.Text <> "")
        btnAddAll.Enabled = (cbAircraft.Items.Count > 0)
    End Sub
    Private Sub btnSelect_Click( _
                                ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim i0 As Integer
        Dim i9 As Integer
        Dim sTemp As String
        Dim sTempPath As String
        Dim sReferences As String
        Dim fb As New FolderBrowserDialog
        Dim line As String
        Dim pos As Integer
        Dim CruiseSpeed As String
        Dim LastN As Integer
        Dim iCnt As Integer

        sAircraftcfg = ""
        fb.SelectedPath = FlightPlanner.sLastAIFolder
        If fb.ShowDialog() = DialogResult.OK Then
            sTempPath = fb.SelectedPath
            tbFolder.Text = FlightPlanner.GetLastElement(sTempPath)
            FlightPlanner.sLastAIFolder = sTempPath
            sAircraftcfg = sTempPath & "\aircraft.cfg"
            If Not My.Computer.FileSystem.FileExists(sAircraftcfg) Then
                MsgBox("The selected folder does not appear to be an aircraft top-folder")
            Else
                Try
                    sReferences = My.Computer.FileSystem.ReadAllText(sAircraftcfg)
                    cbAircraft.Items.Clear()
                    iCnt = -1
                    Do
                        ' The search starts at i0, so adding i0 turns the relative hit into an
                        ' absolute index; when no further section exists the result points at text
                        ' other than "[fltsim." and the check below ends the loop.
                        i0 = sReferences.Substring(i0).IndexOf("[fltsim.", StringComparison.OrdinalIgnoreCase) + i0
                        sTemp = (sReferences & "        ").Substring(Math.Max(i0, 0), 8).ToLower
                        If sTemp <> "[fltsim." Then
                            If iCnt = -1 Then
                                MsgBox("The selected folder does not contain any AI aircraft.")
                            End If
                            Exit Do
                        End If
                        ' The appended "[" guarantees a hit, so i9 + 1 is the length of the
                        ' section up to the next "[" or the end of the text, e.g. 20 for a section
                        ' of 20 characters followed by "[fltsim.1]".
                        i9 = (sReferences & "[").Substring(i0 + 1).IndexOf("[")
                        line = (sReferences & "  ").Substring(i0, i9 + 1)
                        i0 += i9 + 1
                        ' Val stops at the closing bracket, so "[fltsim.3]" gives 3; iCnt then no
                        ' longer equals -1, which suppresses the no-aircraft message.
                        iCnt = CInt(Val((line & " ").Substring(8)))
                        pos = line.IndexOf("title", StringComparison.OrdinalIgnoreCase)
                        If pos <> -1 Then
                            CruiseSpeed = line.Substring(pos)
                            ' LastN is the end of the title line within the section, used to
                            ' confirm that the "=" found next lies on that same line.
                            LastN = (CruiseSpeed & vbCrLf).IndexOf(vbCrLf) + pos
                            pos += line.Substring(pos).IndexOf("=")
                        End If
                        If pos >= 0 AndAlso CStr(line.Chars(pos)) = "=" AndAlso LastN > pos Then
                            ' For "title = ""My Plane""" this takes the text between "=" and the
                            ' line end, trims it and drops the surrounding quotes, giving My
                            ' Plane.
                            line = line.Substring(pos + 1, LastN - pos - 1).Trim
                            If line.StartsWith("""") And line.EndsWith("""") And line.Length > 1 Then
                                line = line.Substring(1, line.Length - 2)
                            End If
                            cbAircraft.Items.Add(line)
                            iCnt += 1
                        Else
                            MsgBox("[fltsim." & CStr(iCnt) & "]" & " in the aircraft.cfg file of the selected folder does not specify an AI aircraft.")
                        End If
                    Loop

                    If iCnt >= 0 Then
                        i0 = sReferences.Substring(0).IndexOf("[reference speeds]", StringComparison.OrdinalIgnoreCase)
                        If i0 = -1 Then
                            ' At this point iCnt holds the last section number read, plus one if
                            ' its title was added, so this message depends on that value.
                            If iCnt = 0 Then
                                MsgBox("The selected folder does not contain a ""[Reference speeds]"" block.")
                            End If
                        Else
                            i9 = (sReferences & "[").Substring(i0 + 1).IndexOf("[")
                            line = (sReferences & " ").Substring(i0, i9 + 1)
                            pos = line.IndexOf("cruise_speed", StringComparison.OrdinalIgnoreCase)
                            If pos <> -1 Then
                                ' pos moves to the "=" following cruise_speed; if there is no "=",
                                ' IndexOf returns -1 and pos falls below the keyword.
                                pos += line.Substring(pos).IndexOf("=")
                            End If
                            If pos < 0 Then
                                MsgBox("The aircraft.cfg file does not contain a valid cruise speed entry.")
                            Else
                                ' Val reads the leading number after "=", so "= 250 ;kts" gives
                                ' 250; a result of 0 leaves the field blank so Save stays disabled
                                ' until a speed is typed.
                                tbCruise.Text = CStr(Val((line & " ").Substring(pos + 1).Trim))
                                If tbCruise.Text = "0" Then tbCruise.Text = ""
                                ' Setting tbCruise.Text fires TextChanged, which sets the flag;
                                ' resetting it here stops Save from rewriting the file with the
                                ' value just read.
                                bCruiseSpeedChanged = False
                            End If
                        End If
                    End If

                Catch ex As Exception
                    MsgBox("Unable to read file ""aircraft.cfg""." & vbCrLf & ex.Message)
                Finally
                    ' Runs even after a read error, so the combo box is shown with whatever titles
                    ' were collected; a single title is selected directly, several show a red
                    ' prompt.
                    iCnt = cbAircraft.Items.Count
                    If iCnt > 0 Then
                        If iCnt = 1 Then
                            cbAircraft.SelectedIndex = 0
                        Else
                            cbAircraft.ForeColor = Color.Red
                            cbAircraft.Text = SELECT_MESSAGE
                        End If
                    End If
                    tbAircraft.Visible = False
                    cbAircraft.Visible = True
                    EnableButtons()
                End Try
            End If
        End If
        fb.Dispose()
    End Sub
    Private Sub SaveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click, btnAddAll.Click
        Dim iReturn As Integer
        Dim pos As Integer
        Dim iEnd As Integer
        Dim iCnt As Integer
        Dim sReferences As String
        Dim sError As String = ""
        Dim sAircraftTitle As String
        Dim fileEncoding As System.Text.Encoding

        ' The LostFocus handlers only warn, so both fields are validated again here before
        ' anything is saved.
        If Not IsNumeric(tbCruise.Text) Then
            MsgBox("The value of ""Cruise Speed"" is invalid.")
            Exit Sub
        End If
        If Not IsNumeric(tbRef.Text) Then
            MsgBox("The value of ""AC#"" is still invalid.")
            Exit Sub
        End If
        If sender Is btnAddAll Then
            For iCnt = 0 To cbAircraft.Items.Count - 1
                ' CInt of a Boolean gives -1 for True and 0 for False, so the last argument is -1
                ' when adding and 0 when modifying; each added title takes the next reference
                ' number.
                iReturn = FlightPlanner.MakeListItem_AC( _
                                  CInt(Val(tbRef.Text)), CInt(Val(tbCruise.Text)), _
                                  cbAircraft.Items.Item(iCnt).ToString, _
                                  CInt(Not FlightPlanner.bModifyAircraft), sError)
                ' A -1 return stops the batch; titles already added stay in the list and iReturn
                ' keeps -1, so only the error message is shown.
                If iReturn = -1 Then
                    Exit For
                Else
                    tbRef.Text = CStr(Val(tbRef.Text) + 1)
                End If
            Next
        Else
            If tbAircraft.Visible Then
                sAircraftTitle = tbAircraft.Text
            Else
                sAircraftTitle = cbAircraft.Text
            End If

            iReturn = FlightPlanner.MakeListItem_AC( _
                            CInt(Val(tbRef.Text)), CInt(Val(tbCruise.Text)), _
                            sAircraftTitle, CInt(Not FlightPlanner.bModifyAircraft), sError)
        End If
        If iReturn <> -1 Then
            FlightPlanner.RefreshList_AC(iReturn)
            FlightPlanner.ListChanged_AC(1)
            If cbAircraft.Visible AndAlso sAircraftcfg <> "" AndAlso bCruiseSpeedChanged Then
                ' The reader detects a byte order mark, and CurrentEncoding after ReadToEnd is
                ' reused when writing so the file keeps its encoding.
                Using sr As New System.IO.StreamReader(sAircraftcfg, System.Text.Encoding.Default, True)
                    sReferences = sr.ReadToEnd()
                    fileEncoding = sr.CurrentEncoding
                End Using
                pos = sReferences.ToLower.IndexOf("[reference speeds]", StringComparison.OrdinalIgnoreCase)
                If pos >= 0 Then
                    ' Only the first cruise_speed after the "[reference speeds]" header is
                    ' replaced; without either, pos ends up -1 and the file is left untouched.
                    iEnd = sReferences.Substring(pos).ToLower.IndexOf("cruise_speed", StringComparison.OrdinalIgnoreCase)
                    If iEnd >= 0 Then pos += iEnd Else pos = -1
                End If
                If pos >= 0 Then
                    iEnd = (sReferences.Substring(pos) & vbCrLf).IndexOf(vbCrLf)
                    ' The whole line is replaced, so "cruise_speed = 250 ;kts" becomes
                    ' "cruise_speed=260", dropping any trailing remark.
                    sReferences = sReferences.Substring(0, pos) & "cruise_speed=" _
                                & tbCruise.Text & sReferences.Substring(pos + iEnd)
                    bCruiseSpeedChanged = False
                    My.Computer.FileSystem.WriteAllText(sAircraftcfg, sReferences, False, fileEncoding)
                End If
            End If
            If FlightPlanner.bModifyAircraft Then
                If tbRef.Text <> sRefNo_Old Then
                    If MsgBox( _
                            "Would you like all flight plan references to AC#" _
                            & sRefNo_Old & " to be changed to AC#" & tbRef.Text & "?", _
                            MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' Renumbering is offered only when the reference number was changed while
                        ' modifying.
                        FlightPlanner.SwapACRefNo(sRefNo_Old, tbRef.Text)
                    End If
                End If
                Me.Close()
            Else
                ' In add mode the form stays open and is cleared for the next entry with a fresh
                ' reference number.
                tbRef.Text = CStr(FlightPlanner.GetNextACRefNo)
                tbAircraft.Text = ""
                cbAircraft.Text = ""
                cbAircraft.SelectedIndex = -1
            End If
        Else
            MsgBox(sError)
        End If
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
    Private Sub cbAircraft_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAircraft.SelectedIndexChanged
        EnableButtons()
    End Sub

    Private Sub tbRef_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbRef.LostFocus
        If tbRef.Text <> "" AndAlso Not IsNumeric(tbRef.Text) Then
            MsgBox("Please enter just the numeric portion of the ""AC#.."" reference number")
        End If
    End Sub
    Private Sub tb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbRef.TextChanged, tbCruise.TextChanged
        ' Edits to the reference field also set this flag, so saving after changing only the
        ' reference can still rewrite the cruise speed in aircraft.cfg.
        bCruiseSpeedChanged = True
        EnableButtons()
    End Sub
    Private Sub tbCruise_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbCruise.LostFocus
        If tbCruise.Text <> "" AndAlso Not IsNumeric(tbCruise.Text) Then
            MsgBox("Please enter just the numeric portion of the aircraft cruising speed (in knots)")
        End If
    End Sub
    Public Sub cbAC_Dropdown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAircraft.DropDown
        ' Opening the list restores the normal colour after the red prompt set by folder
        ' selection.
        cbAircraft.ForeColor = Color.Black
    End Sub
End Class
End Namespace
