' Moves a flight plan between its comma-separated text form and the form's leg editor. ParseFP
' splits the text into five header fields (aircraft ref, tail number, level, repeat period,
' VFR/IFR) and then six-field leg groups (departure, arrival, three leg fields, destination),
' converting times to local and filling lbLegs. ParseLeg then copies the selected row into the
' editor. FormatFPforSave rebuilds the text from lbLegs in the same field order, and SaveFP stores
' it in the flight plan list. The state they share is strCurrentFP, fConsolidate and the changed
' flags, which LegListChanged and FPListChanged turn into button enabling.
Namespace WindowsApplication1
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    Const AP_SIZE As Int32 = 10

    ''' <summary>
    ''' Index in a leg array of the slot that marks a leg's arrival as user-entered rather than
    ''' computed. It is the last slot of a LEG_SIZE array, and the clearing loop in ParseFP stops at
    ''' this index.
    ''' </summary>
    Const LEG_USER_ETA As Int32 = 14
    Const LEG_SIZE As Int32 = 15

    ' Prevent spurious changes to data fields caused by parsing

    Private Function CheckForChange() As Boolean
        ' Returns True when the caller may discard the current data, False on Cancel, and
        ' otherwise the result of SaveFiles. With nothing changed, No is assumed and no prompt is
        ' shown.
        Dim nResult As Integer = 0
        If fFPListChanged Or fACListChanged Or fNewACList Then
            nResult = MsgBox("The current flight plan and/or aircraft list has been changed.  Do you wish to save it/them?", MsgBoxStyle.YesNoCancel)
        Else
            nResult = MsgBoxResult.No
        End If
        If nResult = MsgBoxResult.Cancel Then
            Return False
        End If
        If nResult = MsgBoxResult.No Then
            Return True
        End If
        Return SaveFiles(strCurrentFPFile, "", 0)
    End Function

    Private Sub GetCurrentFP()
        ' A typed plan takes priority; the list selection is used only when nothing is in
        ' strCurrentFP and the selection check does not return -1.
        If strCurrentFP = "" And Not (CheckMultFPListItemsSelected(True) = -1) Then
            strCurrentFP = Trim(lbFP.SelectedItem.ToString())
        End If
        If strCurrentFP <> "" Then
            ParseFP(strCurrentFP)
        End If
    End Sub

    Private Function ParseFP(ByVal strFP As String) As Boolean
        Dim fInvalid As Boolean
        Dim strFields() As String
        Dim nIndex, nUpper As Integer
        Dim strTemp As String
        Dim strMsg As String = ""
        If strFP = "" Then
            Return False
        End If
        lbLegs.Items.Clear()
        lbLegs.SelectionMode = SelectionMode.One
        lbLegs.BeginUpdate()
        strCurrentFP = strFP
        strFields = Split(strFP, ",")
        nUpper = strFields.GetUpperBound(0)
        ' There must be at least two legs and whole six-field groups after the five header fields.
        ' For example, two legs give 17 fields and nUpper = 16, so (16 - 4) Mod 6 = 0 passes,
        ' while nUpper = 19 fails.
        fInvalid = nUpper < 16 Or Not ((nUpper - 5 + 1) Mod 6 = 0)
        If fInvalid Then
            strMsg = "is in an invalid format"
        Else
            If SelectACListItemByRefNo(strFields(0)) = -1 Then
                strMsg = strMsg & vbCrLf & "- uses """ & strFields(0) & """ which is not in the Aircraft List"
                If GetACListCount() > 0 Then
                    SetACListText("Select Aircraft")
                End If
            End If
            If strFields(1) <> "0" Then
                tbTailNumber.Text = Trim(strFields(1))
            Else
                tbTailNumber.Text = ""
            End If
            ' Drops the final character, which is the "%" that FormatFPforSave appends after the
            ' level.
            tbLevel.Text = Mid(strFields(2), 1, Len(strFields(2)) - 1)
            Dim nPrefixLen As Integer
            Dim strLeg() As String
            Dim nCruiseSpeed, nField, nLeg As Integer
            Dim nRepeat As Integer = GetRepeatFromFP(strFields(3))
            ' A repeat of -1 means a weekly plan, and consolidation of legs across days is only
            ' possible for weekly plans.
            fCurrentFPWeekRepeat = nRepeat = -1
            fConsolidate = fCurrentFPWeekRepeat And chkConsolidate.Checked
            If Not ChkRepeat(True, nRepeat) Then
                strMsg = strMsg & vbCrLf & "- has an invalid repeat period"
            End If
            strTemp = strFields(4).ToUpper()
            If Not (strTemp = "VFR") And Not (strTemp = "IFR") Then
                strMsg &= vbCrLf & "- does not select either ""VFR"" or ""IFR"" operation"
            Else
                rbVFR.Checked = strTemp = "VFR"
                rbIFR.Checked = strTemp = "IFR"
            End If
            nField = 5
            Dim strLegMsg As String
            ' The plan is treated as a loop, so the first leg departs from the destination of the
            ' last field, the final leg's destination.
            Dim strPrevAP As String = strFields(nUpper)
            nCruiseSpeed = CInt(Val(GetACCruiseSpeedByRefNo(strFields(0))))
            nLeg = 1
            ' One array is reused for every leg and is blanked at the top of each pass, so values
            ' from the previous leg cannot carry over.
            strLeg = New String(LEG_SIZE - 1) {}
            While nUpper - nField >= 5
                strLegMsg = vbCrLf & "- Leg" & Format(nLeg, "00") & " "
                For nIndex = 0 To LEG_USER_ETA
                    strLeg(nIndex) = ""
                Next
                ' A departure is converted to local time with the previous airport's time zone,
                ' and an arrival with the destination's.
                strLeg(0) = UTCToLocalTime(strFields(nField + 0), strPrevAP, nRepeat)
                LegDOWFromDayTime(strLeg, 7, strLeg(0))
                If fConsolidate Or Not rbWeek.Checked Then
                    ' Keeps only the text after the last "/". For "3/10:30" the search runs on
                    ' "/3/10:30" and finds position 3, so Mid gives "10:30". With no "/" the
                    ' position is 1 and the whole string is kept.
                    strLeg(0) = Mid(strLeg(0), InStrRev("/" & strLeg(0), "/"))
                End If
                strLeg(1) = strFields(nField + 5)
                nPrefixLen = 0
                ' The arrival may carry an "@" (user ETA) and then "TNG". This order matches
                ' FormatFPforSave, which adds "TNG" first and then puts "@" in front, giving
                ' "@TNG10:30".
                If strFields(nField + 1).StartsWith("@") Then
                    strLeg(LEG_USER_ETA) = "x"
                    nPrefixLen = 1
                End If
                If Mid(strFields(nField + 1), nPrefixLen + 1).StartsWith("TNG") Then
                    strLeg(4) = "x"
                    nPrefixLen = nPrefixLen + 3
                End If
                strFields(nField + 1) = Mid(strFields(nField + 1), nPrefixLen + 1)
                strLeg(2) = ChkArrDiffDay(strLeg(0), strPrevAP, UTCToLocalTime(strFields(nField + 1), strLeg(1), nRepeat), strLeg(1), nRepeat)
                If strLeg(LEG_USER_ETA) = "" Then
                    Dim objResult As Object = CalcDistanceAndDuration(strPrevAP, strLeg(1), nCruiseSpeed, Mid(strLeg(0), InStrRev("/" & strLeg(0), "/")), nRepeat)
                    strTemp = objResult(2)
                    ' An arrival with no stored user-ETA mark still counts as user-entered when no
                    ' ETA can be computed, or when the computed ETA differs from the stored one by
                    ' more than 2 TimeValue units.
                    If strTemp = "" Or Math.Abs(TimeValue(strTemp, nRepeat) - TimeValue(strFields(nField + 1), nRepeat)) > 2 Then
                        strLeg(LEG_USER_ETA) = "x"
                    End If
                End If
                strLeg(5) = strFields(nField + 2)
                strLeg(6) = strFields(nField + 3)
                strLeg(3) = strFields(nField + 4)
                If strLeg(3) = "0" Then
                    strLeg(3) = ""
                End If
                ' Only fixed-hour repeats are checked. Val takes the leading number of each time,
                ' so for a 24Hr repeat a departure whose number is 25 is reported.
                If Not (nRepeat = -1) And (Val(strLeg(0)) >= nRepeat Or Val(strLeg(2)) >= nRepeat) Then
                    strMsg = strMsg & strLegMsg & "contains a departure and/or arrival time that exceeds the repeat period"
                End If
                ' An unknown time zone makes the whole plan invalid when local times are shown.
                ' The message replaces anything collected before, and later legs are still read
                ' but cleared at the end.
                If Not TimeZoneKnown(strLeg(1)) And chkLocalTime.Checked Then
                    fInvalid = True
                    strMsg = "refers to an airport (" & strLeg(1) & ") not known to the system or for which the time zone cannot be determined.  It can not be edited using local times."
                Else
                    If fConsolidate Then
                        nIndex = ConsolidateLeg(strLeg)
                    Else
                        nIndex = -1
                    End If
                    PlaceInLegList(strLeg, nIndex, False)
                End If
                strPrevAP = strLeg(1)
                nField = nField + 6
                nLeg = nLeg + 1
            End While
        End If
        If Not fInvalid Then
            If lbLegs.Items.Count > 0 Then
                lbLegs.SelectedIndex = 0
                ParseLeg()
            End If
            ' Turning Sorted on sorts the rows that were loaded. It is switched off again after
            ' EndUpdate so that rows added later stay where they are placed.
            lbLegs.Sorted = True
        Else
            lbLegs.Items.Clear()
            ClearBaseData()
        End If
        lbLegs.EndUpdate()
        lbLegs.Sorted = False
        ' Passing -1 marks the freshly loaded leg list as unchanged and clears the pending-edit
        ' flag.
        LegListChanged(-1)
        If strMsg <> "" Then
            MsgBox("This flight plan " & strMsg, MsgBoxStyle.OkOnly)
        End If
        Return Not fInvalid
    End Function

    Private Function FormatFPforSave() As String
        Dim alUnknownAP As ArrayList
        Dim fCancel As Boolean
        Dim strLeg() As String
        Dim nResult, nCruiseSpeed, nDay, nLeg, nRepeat As Integer
        Dim strTemp As String
        Dim strErr As String = ""
        ' An unsaved edit in the leg editor must be settled first. Cancel, or a failed SaveLeg,
        ' aborts with an empty result.
        If fCurrentLegChanged Then
            nResult = MsgBox("The leg currently in the editor has changed.  Do you wish to save it?", MsgBoxStyle.YesNoCancel)
            If nResult = MsgBoxResult.Cancel Then
                Return ""
            End If
            If nResult = MsgBoxResult.Yes AndAlso Not SaveLeg(GetLegListIndexByStr(strCurrentLeg)) Then
                Return ""
            End If
        End If
        nRepeat = GetRepeatFromChk()
        fCancel = False
        strTemp = GetSelectedACRefNo()
        nCruiseSpeed = CInt(Val(GetACCruiseSpeedByRefNo(strTemp)))
        Dim strFP As String = "AC#" & strTemp
        strTemp = tbTailNumber.Text
        If Trim(strTemp) = "" Then
            strTemp = "0"
        End If
        strFP = strFP & "," & strTemp
        strFP = strFP & "," & tbLevel.Text & "%"
        If nRepeat = -1 Then
            strTemp = "Week"
        Else
            strTemp = nRepeat & "Hr"
        End If
        strFP = strFP & "," & strTemp
        If rbVFR.Checked Then
            strTemp = "VFR"
        ElseIf rbIFR.Checked Then
            strTemp = "IFR"
        End If
        strFP = strFP & "," & strTemp
        alUnknownAP = New ArrayList()
        nLeg = -1
        Dim strPrevAP As String = ""
        Dim nPos, nErrLeg As Integer
        Dim strDays() As String
        Dim nCount As Integer
        ' Finds the airport the first leg departs from. In consolidated mode it is the destination
        ' of the last leg active on the last day that has any legs; otherwise it is the last row's
        ' destination.
        If fConsolidate Then
            For nDay = 0 To 6
                For nLeg = 0 To lbLegs.Items.Count - 1
                    strLeg = GetLegListItemByIndex(nLeg)
                    If Trim(Mid(strLeg(7 + nDay), 2)) <> "" Then
                        strPrevAP = strLeg(1)
                    End If
                Next
            Next
        Else
            strLeg = GetLegListItemByIndex(lbLegs.Items.Count - 1)
            strPrevAP = strLeg(1)
        End If
        ' A start airport given by the user that differs from the closing destination needs
        ' confirmation. On OK it is dropped, so the loop closes on the last destination.
        If Not (strStartsAtAirport = "") And Not (strPrevAP = ExtractICAO(strStartsAtAirport)) Then
            fCancel = Not (MsgBox("The destination airport of the last leg is not the airport you entered as the originating airport for the first leg.  You may still save this flightplan, but the originating airport for the first leg will become the destination of the final leg.  Save?", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok)
            If Not fCancel Then
                strStartsAtAirport = ""
            End If
        End If
        ' With a fixed-hour repeat nDay stays -1 and the outer loop makes a single pass. A weekly
        ' consolidated plan makes one pass per day 0 to 6.
        If rbWeek.Checked Then
            nDay = 0
        Else
            nDay = -1
        End If
        Do While nDay < 7 And Not fCancel
            nLeg = 0
            Do While nLeg < lbLegs.Items.Count And Not fCancel
                strLeg = GetLegListItemByIndex(nLeg)
                ' CInt(True) is -1 in VB, so with rbFSXDays checked the day slot is shifted by one
                ' and wraps, for example day 6 becomes 7 and then 0.
                nResult = nDay - CInt(rbFSXDays.Checked)
                If nResult > 6 Then
                    nResult = 0
                End If
                ' Without consolidation every row is written. With consolidation a row is written
                ' for a day only if that day's slot has text after its first character.
                If Not fConsolidate Or Not (Trim(Mid(strLeg(7 + nResult), 2)) = "") Then
                    If Not (nDay = -1) And Not fConsolidate Then
                        ' A weekly plan that is not consolidated takes the day from the leading
                        ' number of each leg's departure.
                        nDay = CInt(Val(strLeg(0)))
                    End If
                    ' The arrival is converted back to UTC with the destination's time zone, then
                    ' receives "TNG" and "@" prefixes so that ParseFP can strip them in the
                    ' reverse order.
                    strLeg(2) = LocalToUTCTime(strLeg(2), nDay, strLeg(1), nRepeat)
                    If strLeg(4) <> "" Then
                        strLeg(2) = "TNG" & strLeg(2)
                    End If
                    If strLeg(LEG_USER_ETA) <> "" Then
                        strLeg(2) = "@" & strLeg(2)
                    End If
                    ' Only the first four characters of the destination are saved. Unknown codes
                    ' are collected once each for the warning.
                    strTemp = Trim(Mid(strLeg(1), 1, 4))
                    If Not AirportKnown(strTemp) Then
                        MakeUniqueList(alUnknownAP, strTemp)
                    End If
                    ' The field order must match the order ParseFP reads: departure, arrival,
                    ' fields 5, 6 and 3 of the leg array, then the destination.
                    strFP = strFP & "," & LocalToUTCTime(strLeg(0), nDay, strPrevAP, nRepeat) & "," & strLeg(2) & "," & Trim(strLeg(5)) & "," & Trim(strLeg(6)) & "," & Trim(strLeg(3)) & "," & strTemp
                    strPrevAP = strTemp
                End If
                nLeg += 1
            Loop
            If nDay = -1 Or Not fConsolidate Then
                Exit Do
            End If
            nDay += 1
        Loop
        If Not fCancel Then
            ' Validation runs on the finished string. Any error or unknown airport makes the
            ' function return an empty string after the message.
            strErr = ValidateFP(Split(strFP, ","), "", Nothing, alUnknownAP, False, False, -1, "*", False)
            If alUnknownAP.Count > 0 Then
                strErr = "Airport(s) " & UniqueListMsg(alUnknownAP) & " is/are not known to the system.  You will not be able to compile this flight plan." & vbCrLf & vbCrLf & "The following errors also exist" & vbCrLf & vbCrLf & strErr
            End If
            If strErr <> "" Then
                MsgBox(strErr, MsgBoxStyle.OkOnly)
                ' Prefixing vbCrLf lets a "Leg " on the first line match. The match position in
                ' the prefixed text is where "Leg " starts in strErr, so the number begins 4
                ' characters later. For "Leg 3: bad time" the position is 1 and Mid from 5 gives
                ' "3". The length is the colon's position counted from one character after that.
                nPos = InStr(vbCrLf & strErr, vbCrLf & "Leg ")
                If nPos <> 0 Then
                    strTemp = Mid(strErr, nPos + 4, InStr(Mid(strErr, nPos + 5) & ":", ":"))
                    nErrLeg = CInt(Val(Mid(strErr, nPos + 4, InStr(Mid(strErr, nPos + 5) & ":", ":"))))
                    If fConsolidate Then
                        nDay = 0
                        nCount = -1
                        ' Walks days and rows in the same order used to build the string, counting
                        ' written legs until the reported leg number is reached.
                        Do While nDay < 7
                            nLeg = 0
                            Do While nLeg < lbLegs.Items.Count
                                strLeg = GetLegListItemByIndex(nLeg)
                                If Trim(Mid(strLeg(7 + nDay), 2)) <> "" Then
                                    nCount = nCount + 1
                                End If
                                If nCount = nErrLeg Then
                                    Exit Do
                                End If
                                nLeg += 1
                            Loop
                            If nCount = nErrLeg Then
                                Exit Do
                            End If
                            If nDay = -1 Or Not fConsolidate Then
                                Exit Do
                            End If
                            nDay += 1
                        Loop
                        ' Sunday appears at both ends, so the index stays in range when the FSX
                        ' day offset of 1 is added to day 6.
                        strDays = New String() {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday"}
                        MsgBox("Error is on " & strDays(nDay + Math.Abs(CInt(rbFSXDays.Checked))) & " in consolidated leg " & nLeg, MsgBoxStyle.OkOnly)
                    Else
                        nLeg = nErrLeg
                    End If
                    nLeg = nLeg - 1
                    ' An out-of-range row selects the first leg, and a negative one leaves the
                    ' selection unchanged before the editor is refilled.
                    If nLeg >= lbLegs.Items.Count Then
                        nLeg = 0
                    End If
                    If nLeg >= 0 Then
                        lbLegs.SelectedIndex = nLeg
                    End If
                    ParseLeg()
                End If
                strFP = ""
            End If
        Else
            strFP = ""
        End If
        Return strFP
    End Function

    Private Function SaveFP(ByVal strFP As String, ByVal nMode As Integer) As Boolean
        Dim nIndex As Integer = -1
        If strFP <> "" Then
            ' Mode 1 appends a new entry. Mode 0 replaces the entry matching strCurrentFP. Any
            ' other mode needs exactly one selected entry.
            If nMode = 1 Then
                nIndex = SaveFPListItem(strFP, -1)
            ElseIf nMode = 0 Then
                If strCurrentFP <> "" Then
                    ' Items may keep trailing blanks from the file; strCurrentFP is trimmed.
                    For nIndex = lbFP.Items.Count - 1 To 0 Step -1
                        If Trim(lbFP.Items(nIndex).ToString) = strCurrentFP Then Exit For
                    Next
                    If nIndex = -1 Then
                        MsgBox("The current flight plan has been removed from the Flight Plan List.", MsgBoxStyle.OkOnly)
                        strCurrentFP = ""
                    Else
                        SaveFPListItem(strFP, nIndex)
                    End If
                Else
                    MsgBox("The flight plan in the editor did not originate in the Flight Plan List.", MsgBoxStyle.OkOnly)
                End If
            Else
                nIndex = CheckMultFPListItemsSelected(True)
                If nIndex = -1 Then
                    MsgBox("There is no flight plan, or multiple flight plans are, selected in the Flight Plan List.", MsgBoxStyle.OkOnly)
                Else
                    SaveFPListItem(strFP, -2)
                End If
            End If
            ' nIndex stays -1 on every failure path, which also sets the return value.
            If nIndex <> -1 Then
                LegListChanged(-1)
                ' Clearing the selection first makes the reselect register as a change even when
                ' it is the same index.
                lbFP.SelectedIndex = -1
                lbFP.SelectedIndex = nIndex
                strCurrentFP = strFP
                FPListChanged(1)
            End If
        End If
        Return Not (nIndex = -1)
    End Function

    Public Function ChangeDayCode(ByRef fp() As String, ByVal nChg As Integer) As Boolean
        ' Only weekly plans are changed. Their times begin with a day digit before "/".
        If fp(0).StartsWith("AC#") AndAlso GetRepeatFromFP(fp(3)) = -1 Then
            Dim nPos, nFieldType, nField As Integer
            Dim nUpper As Integer = fp.GetUpperBound(0)
            nField = 5
            Do While nField < nUpper
                nFieldType = (nField - 5) Mod 6
                ' Field types 0 and 1 are the departure and arrival of each six-field leg group.
                ' Type 5, the destination, ends the array, which is why the loop can stop before
                ' nUpper.
                If nFieldType = 0 Or nFieldType = 1 Then
                    nPos = InStr(fp(nField), "/")
                    If nPos > 1 Then
                        ' Only the digit right before "/" is replaced, so "@" and "TNG" prefixes
                        ' survive. Adding 7 keeps the result non-negative for a shift down to -7.
                        ' For example, "6/10:00" with nChg = 1 gives (6 + 1 + 7) Mod 7 = 0, which
                        ' is "0/10:00".
                        fp(nField) = Mid(fp(nField), 1, nPos - 2) & CStr((CInt(Mid(fp(nField), nPos - 1, 1)) + nChg + 7) Mod 7) & Mid(fp(nField), nPos)
                    End If
                End If
                nField += 1
            Loop
            Return True
        End If
        Return False
    End Function

    Public Sub FPListChanged(ByVal nUpdated As Integer)
        ' A positive value sets the changed flag, a negative value clears it, and 0 only refreshes
        ' the controls.
        If nUpdated <> 0 Then
            fFPListChanged = nUpdated > 0
        End If
        lblFPListChanged.Visible = fFPListChanged
        Dim fEnable As Boolean = lbFP.Items.Count > 0
        btnChgDayCode.Enabled = fEnable
        btnNewFPFile.Enabled = fEnable
        fEnable = fEnable And Not (lbFP.SelectedIndex = -1)
        btnFPTextEdit.Enabled = fEnable
        btnFPDelete.Enabled = fEnable
        btnAPSelectAll.Enabled = lbAP.Items.Count > 0
        EnableFPFindControls()
    End Sub

    ''' <summary>
    ''' Resets the header fields, the current plan name, the start airport and all legs, and leaves
    ''' the leg list marked unchanged.
    ''' </summary>
    Private Sub ClearBaseData()
        NoACListSelection("")
        tbTailNumber.Text = ""
        ChkRepeat(False, -2)
        fCurrentFPWeekRepeat = False
        strCurrentFP = ""
        strStartsAtAirport = ""
        ClearLegData()
        lbLegs.Items.Clear()
        LegListChanged(-1)
    End Sub

    Private Sub ClearLegData()
        tbFN.Text = ""
        tbDepTime.Text = ""
        tbOrig.Text = ""
        tbDest.Text = ""
        tbUserETA.Text = ""
        tbAlt.Text = ""
        ChkDOWFromDay(False, -1)
        GetLegDistanceAndETA(False)
    End Sub

    Private Sub BaseDataChanged()
        ' LegListChanged(0) keeps the leg flags but recomputes buttons, so a header edit alone can
        ' enable saving.
        fBaseDataChanged = True
        LegListChanged(0)
    End Sub

    Private Sub LegListChanged(ByVal nUpdated As Integer)
        If nUpdated <> 0 Then
            fLegListChanged = nUpdated > 0
            fCurrentLegChanged = False
        End If
        lblLegListChanged.Visible = fLegListChanged
        Dim fEnable, fEmptyLeg, fSelected As Boolean
        Dim nCount As Integer = lbLegs.Items.Count
        fSelected = Not (lbLegs.SelectedIndex = -1)
        btnLegDelete.Enabled = fSelected
        ' An empty placeholder row in the editor blocks inserting, adding and saving.
        fEmptyLeg = strCurrentLeg = EMPTY_LIST_ITEM
        btnLegInsert.Enabled = fSelected And Not fEmptyLeg
        btnLegAdd.Enabled = nCount > 0 And Not fEmptyLeg
        btnFPNew.Enabled = nCount = 0 Or Not fEmptyLeg
        ' Saving needs a change, a non-empty current leg, and either more than one leg or a
        ' touch-and-go.
        fEnable = (fLegListChanged Or fBaseDataChanged) And Not fEmptyLeg And (nCount > 1 Or chkTNG.Checked)
        btnFPSave.Enabled = fEnable And Not (strCurrentFP = "")
        btnFPAdd.Enabled = fEnable
        btnFPInsert.Enabled = Not (CheckMultFPListItemsSelected(False) = -1) And fEnable
        EnableBaseFields()
        EnableLegFields()
        EnableLegSaveButton()
        EnableConsControls()
    End Sub

    Private Sub ParseLeg()
        Dim nIndex As Integer = lbLegs.SelectedIndex
        If nIndex <> -1 Then
            ' Stays True while the editor controls are filled and is reset at the end.
            fParsingLeg = True
            strCurrentLeg = GetLegListStringSelected()
            Dim strLeg() As String = GetLegListItemByIndex(lbLegs.SelectedIndex)
            ' A row with no destination is the empty placeholder, so the editor is simply cleared.
            If strLeg(1) <> "" Then
                tbDepTime.Text = Mid(strLeg(0), InStrRev("/" & strLeg(0), "/"))
                Dim strFlag As String
                tbDest.Text = ValidateAP(strLeg(1), False, False, "")
                ' The stored arrival is shown as a user ETA only when the leg carries the user-ETA
                ' mark.
                If strLeg(LEG_USER_ETA) <> "" Then
                    tbUserETA.Text = Trim(strLeg(2))
                End If
                tbFN.Text = strLeg(3)
                tbAlt.Text = strLeg(5)
                chkTNG.Checked = Not (strLeg(4) = "")
                strFlag = Trim(strLeg(6))
                ' A blank flag leaves both radio buttons as they were.
                If strFlag <> "" Then
                    rbF.Checked = strFlag = "F"
                    rbR.Checked = strFlag = "R"
                End If
                ChkFromLegDOW(strLeg)
                LegListChanged(0)
                ' Cleared after the refresh, because loading a leg into the editor is not a header
                ' change.
                fBaseDataChanged = False
            Else
                ClearLegData()
            End If
            ' The origin is derived from the row's position in the list rather than stored in the
            ' row.
            GetOrigAP(nIndex)
            GetLegDistanceAndETA(True)
            fParsingLeg = False
        End If
    End Sub

End Class
End Namespace
