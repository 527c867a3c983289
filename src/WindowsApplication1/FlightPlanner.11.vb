' Handles the aircraft menu commands (add, modify, edit as text, delete, save), help and about,
' and the field events for one flight-plan leg. Airport boxes whose text ends in "?" search an
' airport list file and show matches in lbCity; double-clicking a match writes its code back into
' the box that asked. Edits to plan-wide fields call BaseDataChanged, and edits to leg fields call
' EnableLegSaveButton. Airport, time and aircraft changes feed GetLegDistanceAndETA, which goes
' through CalcDistanceAndDuration to GetAPPosData, MakeNumericPos, GCircleDistance, IsShortHaul
' and LegDuration. The shared flag fParsingLeg makes most handlers return early while code fills
' the leg fields.
Option Explicit On

Imports AIFPC_DLL
Imports System.IO
Imports System.Math

Namespace WindowsApplication1
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

#Region "Form and menu level events"

    ''' <summary>
    ''' Add and Modify share this handler, and the form-level fModifyAircraft flag records which
    ''' menu item raised it before the editor opens. Only Modify requires a selected aircraft.
    ''' </summary>
    Private Sub mnuAircraft_AddModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuAircraft_Add.Click, mnuAircraft_Modify.Click

        fModifyAircraft = (sender Is mnuAircraft_Modify)
        ' And does not short-circuit, so GetSelectedACRefNo is called for Add as well, but its
        ' result only matters for Modify.
        If fModifyAircraft And (GetSelectedACRefNo() = "") Then
            MsgBox("No aircraft is currently selected")
            Exit Sub
        End If
        OpenAircraftEditor()
    End Sub

    ''' <summary>
    ''' Round-trips the whole aircraft list through a text file in the startup Work folder. It
    ''' writes the file, opens it in the program the shell associates with .txt, blocks until that
    ''' process exits, then reloads the file, deletes it and restores the earlier selection.
    ''' </summary>
    Private Sub mnuAircraft_TextEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuAircraft_TextEditor.Click

        Const cTEAircraftFile = "\Work\Aircraft_TE.txt"

        Dim strTEACFile As String
        Dim strLastSelectedACRefNo As String
        Dim TEprocess As System.Diagnostics.Process

        strTEACFile = Application.StartupPath & cTEAircraftFile
        ' The selection is captured before the list is written and reloaded, so the same aircraft
        ' can be reselected by reference number afterwards.
        strLastSelectedACRefNo = GetSelectedACRefNo()
        SaveAircraftFile(strTEACFile, "", "")

        TEprocess = New System.Diagnostics.Process()
        TEprocess.EnableRaisingEvents = True
        TEprocess.StartInfo.FileName = strTEACFile
        TEprocess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        ' FileName is a document rather than an executable, so the shell starts the associated
        ' editor for it.
        TEprocess.Start()
        ' This blocks the UI thread, and the form does not respond until the editor closes.
        TEprocess.WaitForExit()

        ' The list is reloaded and the temporary file removed only if the file still exists when
        ' the editor exits.
        If My.Computer.FileSystem.FileExists(strTEACFile) Then

            GetAircraftFile(strTEACFile, False, False)
            My.Computer.FileSystem.DeleteFile(strTEACFile)
        End If

        SelectACListItemByRefNo(strLastSelectedACRefNo)
    End Sub

    Private Sub mnuAircraft_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuAircraft_Delete.Click

        Dim strRefNo As String

        strRefNo = GetSelectedACRefNo()
        If strRefNo = "" Then
            MsgBox("No aircraft is currently selected")
            Exit Sub
        End If

        ' Deletion happens only after the user presses OK. Cancel leaves the list and
        ' ACListChanged untouched.
        If MsgBox("Please confirm AC#" & strRefNo & " is to be deleted", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            DeleteACListItemByRefNo(strRefNo)
            ACListChanged(1)
        End If

    End Sub

    Private Sub mnuAircraft_DeleteUnused_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuAircraft_DeleteUnused.Click

        Dim strList As String = ""
        Dim strFPLegData As String

        If MsgBox("Please confirm all unused aircraft are to be deleted", _
                  MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then

            ' Every leg of the current plan is split on commas and passed to CheckACandAPSave
            ' along with strList. strList starts empty and is then handed to
            ' DeleteACListItemByList.
            For Each strFPLegData In lbFP.Items
                CheckACandAPSave(Split(strFPLegData, ","), True, strList, False, Nothing)
            Next

            DeleteACListItemByList(strList, True)
        End If

    End Sub

    Private Sub mnuAircraft_DeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuAircraft_Clear.Click

        ' Makes the same call as DeleteUnused, but with an empty list and no confirmation prompt.
        DeleteACListItemByList("", True)

    End Sub

    Private Sub mnuAircraft_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuAircraft_Save.Click

        ' When no aircraft folder has been used yet, the last flight-plan folder is copied into
        ' strLastACDir, so later saves use that folder as well. The file is written without any
        ' prompt.
        If strLastACDir = "" Then strLastACDir = strLastFPDir
        SaveAircraftFile(strLastACDir & "\" & strCurrentACFile, "", "")
    End Sub

    Private Sub mnuAircraft_SaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuAircraft_SaveAs.Click

        Dim SaveACDialog As New SaveFileDialog()

        ' Uses the same folder fallback as Save. The folder chosen in the dialog is not stored
        ' back into strLastACDir.
        If strLastACDir = "" Then strLastACDir = strLastFPDir

        SaveACDialog.InitialDirectory = strLastACDir
        SaveACDialog.FileName = strCurrentACFile
        SaveACDialog.Filter = "TTools aircraft files (Aircraft*.txt)|Aircraft*.txt" & _
            "|All .txt files (*.txt)|*.txt" & _
            "|All files (*.*)|*.*"

        ' The dialog asks before replacing an existing file. Pressing Cancel writes nothing.
        SaveACDialog.OverwritePrompt = True

        If SaveACDialog.ShowDialog() = DialogResult.OK Then
            SaveAircraftFile(SaveACDialog.FileName, "", "")
        End If
    End Sub

    Private Sub mnuHelp_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuHelp_Help.Click

        Dim strHelpFile As String
        Const cHelpTitle As String = "AI Flight Planner.htm"

        ' The help page is expected next to the executable and is opened through the shell
        ' association for .htm.
        strHelpFile = Application.StartupPath & "\" & cHelpTitle

        Try
            System.Diagnostics.Process.Start(strHelpFile)

        Catch ex As Exception
            ' Any start failure, such as a missing file or no registered handler, is shown to the
            ' user rather than propagated.
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub mnuHelp_About_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles mnuHelp_About.Click

        If frmAboutBox Is Nothing Then
            frmAboutBox = New AboutBox()
        End If

        ' Shown modally. The reference is cleared afterwards, so each use builds a fresh AboutBox.
        frmAboutBox.ShowDialog()
        frmAboutBox = Nothing
    End Sub

#End Region

#Region "Airport and leg events"

    ''' <summary>
    ''' The text of the origin or destination box selects one of three paths. A lone "?" opens the
    ''' airport search dialog, text ending in "?" lists matches from the airport file, and anything
    ''' else only re-enables the leg save button, for the destination box only.
    ''' </summary>
    Private Sub tbAirport_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles tbOrig.TextChanged, tbDest.TextChanged

        Dim vAP As Object
        Dim astrAPRow() As String
        Dim strAPMsg As String
        Dim fFound As Boolean
        Dim fICAOMatch As Boolean
        Dim objDC As Graphics          'device context for control
        Dim nLen As Integer
        Dim ctlSize As Size
        Dim ctlLocation As Point

        If fParsingLeg Then Exit Sub

        vAP = Trim(sender.Text)

        If vAP = "?" Then                       'user request to search for airport
            ' Cleared first, so if the search dialog leaves it unset the box is emptied.
            strLastICAOSelected = ""
            OpenGetAirportInfo()
            ' Assigning Text re-raises this handler with the chosen code, which then takes the
            ' plain-text path.
            sender.text = strLastICAOSelected

        ElseIf vAP.EndsWith("?") Then
            Dim nLastIndex As Integer
            Dim sr As StreamReader = Nothing
            Dim strCustom As String

            astrAPRow = Nothing
            ' The popup starts at 100 by 200 pixels, 30 pixels below the box that asked. Only its
            ' width grows, to fit the widest entry.
            ctlSize.Width = 100
            ctlSize.Height = 200
            ctlLocation.X = sender.Location.X
            ctlLocation.Y = sender.location.Y + 30
            objDC = Me.CreateGraphics()

            ' Drops the trailing "?" and upper-cases the rest, so "egl?" becomes "EGL".
            vAP = UCase(Mid(vAP, 1, Len(vAP) - 1))

            ' A ">" anywhere switches to a name search and is removed. For example, ">LOND?"
            ' becomes "LOND" and is searched for in fields 2 and 3. Without ">", the text must be
            ' a prefix of field 9.
            nLastIndex = InStr(vAP, ">")
            fICAOMatch = (nLastIndex = 0)
            If Not fICAOMatch Then
                vAP = Mid(vAP, 1, nLastIndex - 1) & Mid(vAP, nLastIndex + 1)
            End If

            Try
                'If the custom airport list exists, use that instead of the primary list
                ' (This allows to user to incorpoarate a part of the master list into the
                '  custom list and continue to use the other portion from the master list)
                If Not fUseMasterAPList And _
                        My.Computer.FileSystem.FileExists(Application.StartupPath + "\AirportList-Custom.dat") Then
                    strCustom = "AirportList-custom.dat"
                Else
                    strCustom = "AirportList.dat"
                End If

                lbCity.Items.Clear()
                sr = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath + "\" + strCustom)

                While Not sr.EndOfStream
                    ' Each line is pipe-separated and must have at least ten fields. A shorter
                    ' line raises an exception, which ends the scan through the Catch below.
                    astrAPRow = Split(sr.ReadLine(), "|")
                    If fICAOMatch Then
                        fFound = astrAPRow(9).StartsWith(vAP)
                    Else
                        ' Fields 2 and 3 are joined with "|" so that a match cannot span both
                        ' fields. InStr's position is treated as True when it is nonzero.
                        fFound = InStr(UCase(astrAPRow(2)) + "|" + UCase(astrAPRow(3)), vAP)
                    End If

                    If fFound Then
                        Dim strCountry = Trim(astrAPRow(1))
                        If strCountry <> "" Then strCountry = strCountry & ", "

                        ' Entries read "code - field3 (field2, field1, field0)". A blank field 1
                        ' is dropped together with its comma. The code must come first, because
                        ' the double-click handler reads back the leading four characters.
                        strAPMsg = astrAPRow(9) + " - " + Trim(astrAPRow(3)) +
                            " (" + Trim(astrAPRow(2)) + ", " + strCountry + astrAPRow(0) + ")"

                        lbCity.Items.Add(strAPMsg)
                        nLen = CInt(objDC.MeasureString(strAPMsg, lbCity.Font).Width)
                        If nLen > ctlSize.Width Then ctlSize.Width = nLen
                        ' The popup is positioned and shown on the first match only, and resized
                        ' once after the scan.
                        If lbCity.Items.Count = 1 Then
                            lbCity.Location = ctlLocation
                            lbCity.Visible = True
                        End If
                    End If
                End While

                If lbCity.Items.Count > 0 Then
                    lbCity.Size = ctlSize
                Else
                    MsgBox("No airports meeting this criteria.")
                End If

            Catch ex As Exception
                MsgBox("Unable to read airport list." & vbCrLf & ex.Message)
            Finally
                ' Runs on success and on failure alike, so the reader and the form's Graphics are
                ' always released.
                If Not sr Is Nothing Then sr.Close()
                If Not objDC Is Nothing Then objDC.Dispose()
            End Try

            ' Search text never reaches EnableLegSaveButton.
            Exit Sub
        End If

        If sender Is tbDest Then
            EnableLegSaveButton()
        End If

    End Sub

    ''' <summary>
    ''' Wired to DoubleClick. The target is the origin box if its text ends in "?", otherwise the
    ''' destination box. The first four characters of the entry, trimmed, become the code, so "KSEA
    ''' - ..." gives "KSEA" and a three-letter code loses its trailing space.
    ''' </summary>
    Private Sub lbCity_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles lbCity.DoubleClick

        Dim tbSender As TextBox

        If tbOrig.Text.EndsWith("?") Then
            tbSender = tbOrig
        Else : tbSender = tbDest
        End If

        tbSender.Text = Trim(Mid(lbCity.SelectedItem.ToString, 1, 4))
        tbSender.Focus()
        ' Moving focus away and back raises LostFocus on the target box, which runs
        ' tbAirports_LostFocus to validate the code and recalculate the distance.
        tbDepTime.Focus()
        tbSender.Focus()
        lbCity.Visible = False

    End Sub

    Private Sub rbFPType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles rbIFR.CheckedChanged, rbVFR.CheckedChanged, tbLevel.TextChanged
        BaseDataChanged()
    End Sub

    Private Sub rbRepeat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles rb1Hr.CheckedChanged, rbWeek.CheckedChanged, _
            rb2Hr.CheckedChanged, rb4Hr.CheckedChanged, rb6Hr.CheckedChanged, _
            rb8Hr.CheckedChanged, rb12Hr.CheckedChanged, rb24Hr.CheckedChanged

        Dim nRepeat As Object

        ' CheckedChanged fires for both the button being cleared and the one being set, so only
        ' the newly checked button is processed.
        If Not sender.Checked Then Exit Sub

        If Not (sender Is rbWeek) And fCurrentFPWeekRepeat Then
            MsgBox("You are currently editing a weekly flight plan.  Daily or sub-daily repeat periods are not applicable.")
            ' Setting rbWeek re-enters this handler through rbWeek's own event, which takes the
            ' weekly branch.
            rbWeek.Checked = True
            Exit Sub
        End If

        BaseDataChanged()

        If sender Is rbWeek Then
            fCurrentFPWeekRepeat = True
            chkConsolidate.Checked = fConsolidate
        Else
            If fLegFieldsEnabled Then ChkDOWFromDay(True, -1)
            nRepeat = GetRepeatFromChk()
            ' Val reads only the leading number of a time, so "14:30" gives 14, and that is what
            ' is compared with the repeat value.
            If Val(tbDepTime.Text) >= nRepeat Or Val(tbUserETA.Text) >= nRepeat Then
                MsgBox("Arrival and/or departure times are not valid for this repeat period.")
            End If
            GetOrigAP(-1)
        End If

    End Sub

    Private Sub tbLevel_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles tbLevel.LostFocus
        Dim strLevel As String

        strLevel = tbLevel.Text

        ' An empty level is not validated. ValidateLevel returns an empty string on success or a
        ' message otherwise. BaseDataChanged runs either way.
        If strLevel <> "" Then
            strLevel = ValidateLevel(strLevel & "%")
            If strLevel <> "" Then        'validation failed?
                MsgBox(strLevel)
            End If
        End If

        BaseDataChanged()
    End Sub

    Private Sub tbTailNumber_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles tbTailNumber.TextChanged
        BaseDataChanged()
    End Sub

    Private Sub tbTailNumber_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles tbTailNumber.LostFocus

        ' The text is kept and focus is returned, so the user must shorten the value before moving
        ' on.
        If Len(tbTailNumber.Text) > 7 Then
            MsgBox("Registration numbers must be seven characters or less")
            tbTailNumber.Focus()
        End If

    End Sub

    Private Sub tbLeg_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles tbDepTime.TextChanged, tbAlt.TextChanged, tbUserETA.TextChanged, tbFN.TextChanged

        If fParsingLeg Then Exit Sub

        EnableLegSaveButton()

    End Sub

    Private Sub tbFN_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles tbFN.LostFocus
        ' Accepts an empty box or any numeric value up to and including 16383. Input such as "12A"
        ' or 16384 returns focus to the box. IsNumeric also lets negative and decimal values
        ' through.
        If (tbFN.Text <> "") And (Not (IsNumeric(tbFN.Text)) Or (Val(tbFN.Text) > 16383)) Then
            MsgBox("Flight numbers must be numeric and less than 16383")
            tbFN.Focus()
        End If

    End Sub

    Private Sub chkConsolidate_Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles chkConsolidate.CheckedChanged

        ' The consolidate state changes only if pending edits are saved first. The plan is then
        ' reloaded under the new setting.
        If SaveCurrentChanges(True) Then
            fConsolidate = chkConsolidate.Checked
            GetCurrentFP()
            EnableConsControls()
        Else
            ' The revert raises this handler again, so SaveCurrentChanges is consulted once more
            ' for the restored state.
            chkConsolidate.Checked = Not (chkConsolidate.Checked)   'undo checkbox action
        End If

    End Sub

    Private Sub rbATC_CheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles rbR.CheckedChanged, rbF.CheckedChanged

        EnableLegSaveButton()

    End Sub

    Private Sub chkDOW_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles chkSun.CheckedChanged, chkMon.CheckedChanged, chkTue.CheckedChanged, _
            chkWed.CheckedChanged, chkThu.CheckedChanged, chkFri.CheckedChanged, chkSat.CheckedChanged

        EnableLegSaveButton()
        ' Changing the day-of-week boxes also re-runs the origin-airport lookup.
        GetOrigAP(-1)

    End Sub

    Private Sub tbAirports_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles tbDest.LostFocus, tbOrig.LostFocus

        Dim strAP As String
        Dim strNewAP As String

        strAP = Trim(sender.Text)

        If Not fParsingLeg And strAP <> "" Then
            ' ValidateAP returns the "*" passed as its last argument when the airport is rejected.
            ' Focus then stays in the box and the text is not replaced.
            strNewAP = ValidateAP(strAP, True, False, "*")
            If strNewAP = "*" Then
                sender.focus()
            Else
                ' Compares the boxes' raw contents, before the validated code is written back.
                If (tbOrig.Text <> "") And (tbOrig.Text = tbDest.Text) Then
                    MsgBox("Same departure and destination airport.")
                Else
                    sender.text = strNewAP

                    ' The first leg's origin is recorded as the plan's starting airport.
                    If sender Is tbOrig And lbLegs.SelectedIndex = 0 Then strStartsAtAirport = tbOrig.Text

                    If TimeZoneKnown(strNewAP) Then
                        GetLegDistanceAndETA()
                    Else
                        If chkLocalTime.Checked Then MsgBox("Unknown airports or those for which the time zone is unavailable cannot be used in Local Time mode.")
                        ' An airport that is known but has no time zone still gets a distance and
                        ' duration. The ETA is blanked in Local Time mode.
                        If AirportKnown(strNewAP) Then GetLegDistanceAndETA(Not chkLocalTime.Checked)
                    End If

                    If sender Is tbDest And tbOrig.Text = "" Then
                        MsgBox("Distance, duration and ETA cannot be calculated until starting airport is specified.")
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub tbDepTime_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDepTime.LostFocus

        Dim vDepTime As String
        Dim vNewDepTime As String

        If fParsingLeg Then Exit Sub

        vDepTime = tbDepTime.Text

        ' Modified is true only after the user types, because setting Text from code clears it.
        ' Values loaded by code are therefore not revalidated here.
        If tbDepTime.Modified Then
            vNewDepTime = ValidateUserEnteredTime(vDepTime, False)
            If vNewDepTime <> "" Then
                tbDepTime.Text = vNewDepTime
                GetLegDistanceAndETA()
            Else
                tbDepTime.Focus()
            End If
        End If

    End Sub

    Private Sub tbArrTime_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUserETA.LostFocus
        Dim vArrTime As String
        Dim vNewArrTime As String

        vArrTime = Trim(tbUserETA.Text)

        ' A blank arrival is allowed and is not checked.
        If vArrTime <> "" And tbUserETA.Modified Then
            vNewArrTime = ValidateUserEnteredTime(tbUserETA.Text, True)
            If vNewArrTime <> "" Then
                ' The validated time is passed through ChkArrDiffDay with the departure time, both
                ' airports and the repeat value before it is shown.
                tbUserETA.Text = ChkArrDiffDay(tbDepTime.Text, tbOrig.Text, vNewArrTime, tbDest.Text, _
                                                         GetRepeatFromChk())

                If tbETA.Text <> "" Then
                    Dim nRepeat As Integer = GetRepeatFromChk()

                    ' This is only a warning, raised when the calculated ETA is later than the
                    ' entered arrival by more than AP_SIZE. The entered time is kept.
                    If TimeValue(tbETA.Text, nRepeat) - TimeValue(tbUserETA.Text, nRepeat) > AP_SIZE Then
                        MsgBox("Entered arrival time cannot be realized at the cruising speed of the selected aircraft.")
                    End If
                End If
            Else
                tbUserETA.Focus()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Shows the leg text as a tooltip only when it is wider than the list's client area. Otherwise
    ''' the tooltip is set to an empty string.
    ''' </summary>
    Private Sub lbFP_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim nPos As Integer
        Dim pPos As New Point(e.X, e.Y)
        Dim strLeg As String
        Dim objDC As Graphics          'device context for control

        nPos = lbFP.IndexFromPoint(pPos)

        If nPos > -1 Then
            strLeg = lbFP.Items(nPos).ToString()
            objDC = lbFP.CreateGraphics()
            Dim ToolTip1 As New ToolTip()

            If objDC.MeasureString(strLeg, lbFP.Font).Width > lbFP.ClientRectangle.Width Then
                ToolTip1.SetToolTip(lbFP, strLeg)
            Else : ToolTip1.SetToolTip(lbFP, "")
            End If
            objDC.Dispose()
        End If

    End Sub

    Private Sub tbAlt_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbAlt.LostFocus

        Dim vValid As Object
        Dim vLevel As String

        vLevel = tbAlt.Text

        If vLevel <> "" Then
            ' Follows the same pattern as the level check: an empty result means the value is
            ' valid. Unlike the flight number check, focus is not returned.
            vValid = ValidateAltitude(vLevel)
            If vValid <> "" Then
                MsgBox(vValid)
            End If
        End If

    End Sub

#End Region

#Region "View form and aircraft events"

    Private Sub rbTitle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles rbTitle.CheckedChanged, rbRefNo.CheckedChanged
        ' Both radio buttons raise CheckedChanged on one click, so the list is rebuilt twice per
        ' switch.
        RefreshACList(-1)

    End Sub

    Private Sub cbAC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAC.SelectedIndexChanged
        BaseDataChanged()
        ' A different aircraft brings a different cruise speed, so duration and ETA are
        ' recalculated.
        GetLegDistanceAndETA()
    End Sub

    Private Sub FindFPControls_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles cbFindFP.SelectedIndexChanged, tbFindFP.TextChanged

        EnableFPFindControls()

    End Sub
#End Region

#Region "Distance and ETA calculations"

    ''' <summary>
    ''' Copies the three values from CalcDistanceAndDuration into the leg fields. A zero distance or
    ''' a "0:00" duration is shown blank, with its label disabled. With fETA False the ETA is
    ''' blanked so that no local-time calculation uses it.
    ''' </summary>
    Private Sub GetLegDistanceAndETA(Optional ByVal fETA As Boolean = True)

        Dim astrDistDur() As String

        ' Val turns a non-numeric cruise speed into 0, which yields no duration or ETA.
        astrDistDur = CalcDistanceAndDuration(tbOrig.Text, tbDest.Text, Val(GetSelectedACCruiseSpeed), _
                                         tbDepTime.Text, GetRepeatFromChk())          'calculate duration
        If astrDistDur(0) = "0" Then            'display distance/duration/ETA 
            tbDist.Text = ""
        Else : tbDist.Text = astrDistDur(0)
        End If
        lblDist.Enabled = tbDist.Text <> ""

        If astrDistDur(1) = "0:00" Then
            tbDuration.Text = ""
        Else : tbDuration.Text = astrDistDur(1)
        End If
        lblDuration.Enabled = tbDuration.Text <> ""

        If fETA Then
            tbETA.Text = astrDistDur(2)
        Else : tbETA.Text = ""       'prevent local time calculations
        End If
        lblETA.Enabled = tbETA.Text <> ""

        Dim nRepeat As Object = GetRepeatFromChk()
        ' Val reads the hours part of the duration. With a repeat value of 4, a duration of "2:05"
        ' gives 2, which is at least 4 / 2, so the warning appears.
        If (nRepeat > 0) And (Val(tbDuration.Text) >= nRepeat / 2) Then
            MsgBox("The duration of this flight exceeds half the selected repeat period. " & _
                       "A return flight is not possible within the selected period.")
        End If

    End Sub

    ''' <summary>
    ''' Returns a three-element array: the distance as a whole number, the duration as h:mm, and the
    ''' ETA or an empty string. When an airport is missing or unknown the result is "0", "0:00" and
    ''' "".
    ''' </summary>
    Friend Function CalcDistanceAndDuration(ByVal strOrig As String, ByVal strDest As String, ByVal nCruise As Integer, _
                                            ByVal strDepTime As String, ByVal nRepeat As Integer)

        Dim strDistDur(2) As String
        Dim nHrDur As Integer
        Dim nDist As Integer = 0
        Dim nMinDur As Integer = 0
        Dim nLatO As Double
        Dim nLatD As Double
        Dim nLonO As Double
        Dim nLonD As Double
        Dim strETA As String = ""

        If (strOrig <> "") And (strDest <> "") Then
            ' By GetAPPosData's parameter order, nLonO receives airport field 4 and nLatO field 5.
            ' GCircleDistance and IsShortHaul are called in the same crossed order, so field 4 is
            ' the value subtracted from 90.
            If GetAPPosData(strOrig, nLonO, nLatO) And GetAPPosData(strDest, nLonD, nLatD) Then
                ' The Double result is rounded into an Integer. A -9999 error result fails the
                ' next test, so no duration is computed.
                nDist = GCircleDistance(nLatO, nLonO, nLatD, nLonD)
                If nDist > 0 And nCruise > 0 Then
                    nMinDur = LegDuration(nDist, nCruise, IsShortHaul(nLonO, nLatO, nLonD, nLatD))
                    If strDepTime <> "" And nRepeat <> 0 Then
                        ' The departure is converted from origin time to UTC, the duration in
                        ' minutes is added, and the result is converted to destination time, then
                        ' passed through ChkArrDiffDay.
                        strETA = Trim$(ChkArrDiffDay(strDepTime, strOrig, _
                                            UTCToLocalTime(AdjustTime(LocalToUTCTime(strDepTime, -1, strOrig, _
                                                    nRepeat), nMinDur, -1, nRepeat), strDest, nRepeat), _
                                            strDest, nRepeat))
                    End If
                End If
            End If
        End If

        strDistDur(0) = nDist
        nHrDur = nMinDur \ 60
        ' For example, 135 minutes gives 2 hours and 15 remaining minutes, shown as "2:15".
        strDistDur(1) = nHrDur & ":" & Format$(nMinDur - (nHrDur * 60), "00")
        strDistDur(2) = strETA

        CalcDistanceAndDuration = strDistDur

    End Function

    ''' <summary>
    ''' Looks up the airport's list entry and parses fields 4 and 5. When the lookup returns
    ''' Nothing, the result is False and the ByRef values are left as they were.
    ''' </summary>
    Public Function GetAPPosData(ByVal strAP As String, ByRef nLat As Double, ByRef nLon As Double) As Boolean

        Dim APListEntry() As String

        APListEntry = GetAPListItemByStr(strAP)

        If Not (APListEntry Is Nothing) Then
            nLat = MakeNumericPos(APListEntry(4))
            nLon = MakeNumericPos(APListEntry(5))
            Return True
        Else : Return False
        End If
    End Function

    ''' <summary>
    ''' Parses a hemisphere letter, degrees, "*" and minutes. "N47*27" finds "*" at position 4 and
    ''' gives 47 + 27/60 = 47.45. "W122*18" gives -122.3.
    ''' </summary>
    Private Function MakeNumericPos(ByVal strPos As String) As Double
        Dim nDeg As Double = 0.0
        Dim nDegrees As Integer

        If Len(strPos) >= 3 Then
            ' Appending "*" means that text without a separator uses everything after the letter
            ' as degrees, with zero minutes. Text shorter than three characters returns 0.
            nDegrees = InStr(strPos & "*", "*")
            nDeg = Val(Mid$(strPos, 2, nDegrees - 2)) + Val(Trim$(Mid$(strPos, nDegrees + 1))) / 60
            ' Only S and W make the value negative. Any other leading letter leaves it positive.
            If strPos.Chars(0) = "S" Or strPos.Chars(0) = "W" Then nDeg = -nDeg
        End If
        Return nDeg

    End Function

    ''' <summary>
    ''' Spherical law of cosines. Latitudes become colatitudes, degrees become radians, and the
    ''' central angle becomes a fraction of a 40030218-unit great circle, which is divided by
    ''' 1853.66. Two equator points 1 degree apart give about 111195 before division and about 60
    ''' after.
    ''' </summary>
    Public Function GCircleDistance(dXO As Double, dYO As Double, dXD As Double, dYD As Double) As Double

        ' Any runtime error makes the function return -9999 instead of a distance.
        On Error GoTo L0

        Dim dLatO, dLatD As Double
        Dim dDiffLon As Double
        Dim dDegreeDist As Double
        Dim dRad As Double
        Dim dDist As Double
        Dim dNumSpheres As Double
        Dim dFullSphere As Double

        dLatO = (90 - dYO)
        dLatD = (90 - dYD)
        dDiffLon = dXO - dXD

        If dDiffLon < 0 Then
            dDegreeDist = dDiffLon * -1
        Else
            dDegreeDist = dDiffLon
        End If

        dLatO = dLatO / 57.295779518
        dLatD = dLatD / 57.295779518
        dDegreeDist = dDegreeDist / 57.295779518

        dRad = Cos(dLatO) * Cos(dLatD) + Sin(dLatO) * Sin(dLatD) * Cos(dDegreeDist)

        ' Exact 1 and -1 are handled directly, because the arctangent form of the arccosine
        ' divides by Sqrt(1 - dRad^2), which is zero there. -1 gives half the great circle.
        Select Case dRad
            Case 1
                dDist = 0
            Case -1
                dDist = 20015109.0
            Case Else
                dDegreeDist = 1.5707963 - Atan(dRad / Sqrt(1 - dRad ^ 2))
                dNumSpheres = (dDegreeDist / 6.2831853)
                dFullSphere = (40030218.0 * dNumSpheres)
                dDist = dFullSphere
        End Select

        GCircleDistance = dDist / 1853.66

        Exit Function

L0:
        GCircleDistance = -9999

    End Function

    ''' <summary>
    ''' Integer division by cAreaDivisor converts each coordinate to a Long, with rounding, so
    ''' points fall into one-degree cells. The legs count as short haul when the cells differ by at
    ''' most one in both axes.
    ''' </summary>
    Private Function IsShortHaul(nLat_Orig As Double, nLon_Orig As Double, nLat_Dest As Double, nLon_Dest As Double) As Boolean
        Const cAreaDivisor = 1
        Dim nDivO As Integer
        Dim nDivD As Integer

        ' For example, 47.45 gives 47 and 47.6 gives 48. A negative cell such as -122 is shifted
        ' to -123.
        nDivO = nLon_Orig \ cAreaDivisor
        If nDivO < 0 Then nDivO -= 1        'handle equator and prime meridian

        nDivD = nLon_Dest \ cAreaDivisor
        If nDivD < 0 Then nDivD -= 1

        ' The second coordinate is compared only if the first passes. Otherwise the first pair's
        ' difference, already more than one, decides the result.
        If Abs(nDivO - nDivD) <= 1 Then
            nDivO = nLat_Orig \ cAreaDivisor
            If nDivO < 0 Then nDivO -= 1        'handle equator and prime meridian

            nDivD = nLat_Dest \ cAreaDivisor
            If nDivD < 0 Then nDivD -= 1

        End If

        Return (Abs(nDivO - nDivD) <= 1)

    End Function

    Private Function LegDuration(nDist As Integer, nCruise As Integer, fShortHaul As Boolean) As Integer
        '
        ' Note: all durations are returned in minutes
        '
        Dim nDecel As Integer

        nCruise = nCruise / 2 * 2

        ' Short haul adds 25 minutes after a 10% cruise allowance. For example, 300 at cruise 450
        ' gives 45, then (255/450)*60 + 25 = 59 minutes. A distance below the allowance gives a
        ' fixed 0.1*40 + 15 = 19 minutes.
        If fShortHaul Then
            nDecel = 0.1 * nCruise
            If nDecel > nDist Then
                Return (nDecel / nCruise) * 40 + 15     'short flight
            Else
                Return ((nDist - nDecel) / nCruise) * 60 + 10 + 15      'longer flight
            End If
        Else
            ' Long haul adds only 15 minutes. For example, 3000 at cruise 450 gives 400 + 15 = 415
            ' minutes, shown as "6:55".
            Return (nDist / nCruise) * 60 + 15          'long haul
        End If

    End Function

#End Region

End Class
End Namespace
