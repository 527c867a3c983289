Namespace AIFP
Partial Public Class AIFP
    Inherits Form


#Region "FP and Airport Validity Checking"

    ' returns false if the user cancels or declines to continue when the current flight plan has unsaved changes
    Private Function SaveCurrentChanges(ByVal fUnable As Boolean) As Boolean

        Dim nMsg As Integer
        Dim bMsgRes As Boolean
        Dim nIndex As Integer = lbLegs.Items.Count

        Dim sMsg As String = ""
        Dim sSubMsg As String

        ' Two conditions for exit -
        If Not bListChanged_LG Or nIndex = 0 Then Return True
        ' A single leg with no destination counts as nothing to save.
        If nIndex = 1 AndAlso GetListItemByIndex_LG(0).Dest_ICAO = "" Then Return True

        sSubMsg = "In order to perform this function, AI Flight Planner must re-load the current flight plan into the editor.  However, changes have been made to the version currently in the editor.  "

        If btnFPSave.Enabled Or btnFPAdd.Enabled Then
            If btnLegSave.Enabled Then

                ' Both Yes and No end with True, even when saving fails. Only Cancel stops the
                ' caller.
                nIndex = CInt(MsgBox(sSubMsg & "Do you wish to save those changes?", MsgBoxStyle.YesNoCancel))
                If nIndex = vbCancel Then Return False
                If nIndex = vbYes Then

                    nIndex = GetListItemIndexByItem_LG(currentLeg)

                    ' If the edited leg is no longer in the list, the plan is not saved and only
                    ' the failure message is shown.
                    bMsgRes = (nIndex = -1)
                    If bMsgRes Then
                        sMsg = "The leg in the editor has been removed from the Leg List."

                    Else
                        ' True only when the leg had unsaved edits and SaveLeg failed. In that
                        ' case SaveFP is skipped.
                        bMsgRes = bCurrentLegChanged AndAlso Not SaveLeg(nIndex)
                    End If

                    ' nIndex is reused as SaveFP's second argument: 0 when a current plan exists,
                    ' otherwise 1.
                    If Not currentFP Is Nothing Then nIndex = 0 Else nIndex = 1
                    If Not bMsgRes Then bMsgRes = Not SaveFP(FormatFPforSave(False), nIndex)

                    If bMsgRes Then
                        MsgBox(sMsg & "  The changes could not be saved.")
                    End If
                End If

                Return True
            End If
        End If

        sSubMsg &= "Unfortunately, the Leg List is not in a condition to be saved or there is not sufficient leg data for a valid flight plan.  "

        ' With fUnable set, the edits are discarded: the leg list and base data are cleared before
        ' returning True.
        If fUnable Then
            MsgBox(sSubMsg & "The changes will be lost.")
            lbLegs.Items.Clear()
            ClearBaseData()
            Return True
        Else
            nMsg = CInt(MsgBox(sSubMsg & "Do you wish to continue?", MsgBoxStyle.YesNo))
            Return nMsg = vbYes
        End If

    End Function

    ' validates an airport by looking it up in the airport list file
    ' returns the airport designation; for valid entries, the destination airport will in the format of
    ' the current FS version, not necessarily as submitted.  accepted entries include a destination
    ' airport entries in all three formats (names for FS9 and FSX and ICAO codes)
    ' Warnings and confirmations are optionally suppressed conditionally on the bMessage flag
    Friend Function ValidateAirport(ByVal sAP As String, ByVal bICAO As Boolean, ByVal fMessage As Boolean, _
        ByVal fUpdateFS9APs As Boolean) As String

        Dim apdata(APLIST_SIZE - 1) As String
        Dim nIndex As Integer
        Dim item As APListItem = Nothing
        Dim sResult As String = ""

        Dim fContinue As Boolean
        Dim sFS As String
        Dim sOtherFS As String

        ' this step is necessary to avoid trimming a trailing "+" or "-" from the airport name and
        ' to handle possible format conversion of code typed into editor as "name|ICAO" 
        sAP = ExtractAPDes(sAP)

        ' Entries containing "?", or not 3-4 characters long, skip the lookup. They end as "" for
        ' empty or "?", and "*" otherwise, which ValidateFP tests for.
        If sAP.IndexOf("?"c) = -1 Then
            If sAP.Length = 3 OrElse sAP.Length = 4 Then

                ' get the data
                If bICAO Then
                    apdata = GetAirportDataByICAO(sAP)
                Else
                    apdata = GetAirportDataByDes(sAP)
                End If

                ' A non-empty field 4 marks an airport found in the master list.
                If apdata(4) <> "" Then

                    ' the airport is in the master list . . .
                    If fMessage Or fUpdateFS9APs Then
                        sOtherFS = apdata(7)
                        If sOtherFS.Length > 1 Then
                            ' the airport is a renamed one from FS9 . . .
                            fContinue = False
                            If Not fUpdateFS9APs AndAlso fMessage Then
                                fContinue = chkTarget_FSX.Checked AndAlso _
                                 MsgBox("""" & sAP & """ is a FS9 airport that has been renamed in FSX.  Would you like to use the FSX designation?", MsgBoxStyle.YesNo) = vbYes
                            End If

                            ' The recursive call looks up the new name by ICAO with messages and
                            ' updates off, so only one rename step is followed.
                            If fContinue Or fUpdateFS9APs Then
                                ' get the data for the new name
                                Return ValidateAirport(sOtherFS, True, False, False)
                            End If
                        ElseIf fMessage Then
                            ' note: the presence or absence of the leading "+"/"-" that the editor adds
                            ' is guaranteed if we're coming from the editor
                            sFS = ""

                            If sOtherFS = "" AndAlso chkTarget_FS9.Checked Then
                                sFS = "FSX"
                            ElseIf apdata(8) = "" AndAlso chkTarget_FSX.Checked Then
                                sFS = "FS9"
                            End If

                            If sFS <> "" Then
                                MsgBox("""" & sAP & """ is available only in " & sFS & ".")
                            End If


                        End If
                    End If

                    ' The cached entry is found by the ICAO in field 9 of the master data.
                    nIndex = GetListIndexByICAO_AP(apdata(9))
                    If nIndex <> -1 Then item = GetListItemByIndex_AP(nIndex)
                Else
                    ' the airport is not in the master list
                    sResult = """" & sAP & """ is not in AirportList.dat"
                    If bICAO Then
                        nIndex = GetListIndexByICAO_AP(apdata(9))
                    Else
                        nIndex = GetListIndexByDes_AP(apdata(9))
                    End If

                    If nIndex <> -1 Then
                        ' but there's position data in the waypoints file . . .
                        item = GetListItemByIndex_AP(nIndex)
                        ' NoAsk suppresses the prompt for airports already marked in the cache.
                        If Not item.NoAsk Then
                            sResult &= " but unverified positional data is available."
                        Else
                            sResult = ""
                        End If
                    Else
                        ' and not in the airport file nor the waypoint cache
                        sResult &= ".  Would you like to add it to ""AirportList.dat""?"
                    End If

                    ' ask the user if they would like to add or refresh the airport
                    If fMessage AndAlso sResult <> "" Then
                        If MsgBox(sResult, MsgBoxStyle.YesNo) = vbYes Then
                            OpenAirportEditor(sAP)
                            If bICAO Then
                                apdata = GetAirportDataByICAO(sAP)
                            Else
                                apdata = GetAirportDataByDes(sAP)
                            End If
                        ElseIf nIndex = -1 Then
                            ' Discarding is offered only when there is no cached entry. "" tells
                            ' the caller to drop the entry.
                            If MsgBox("Discard it?", MsgBoxStyle.YesNo) = vbYes Then
                                Return ""
                            End If
                        End If
                    End If
                End If

                ' The cache entry is rebuilt when it is missing, has a zero position, or lacks a
                ' city while field 2 is not "-". OrElse keeps item from being read when nIndex is
                ' -1.
                If nIndex = -1 OrElse (item.Latitude = 0.0 AndAlso item.Longitude = 0.0) OrElse _
                  (item.City = "" AndAlso apdata(2) <> "-") Then
                    item = MakeListItemFromAirport_AP(apdata)
                    Utilities.MakeUniqueList_Str(listEntriesToIgnore_AP, item.ICAO)

                    ' Marking NoAsk keeps the same question from being asked again for this
                    ' airport.
                    If sResult <> "" Then item.NoAsk = True
                    nIndex = PlaceItemInList_AP(item, nIndex)
                End If

                ' The name comes from the list, so the returned format can differ from what was
                ' entered.
                sAP = GetAirportNameByIndex_AP(nIndex)
                Return sAP
            End If
        End If

        If sAP = "" Or sAP = "?" Then
            sAP = ""
        Else
            MsgBox("Entry is not a valid airport code.")
            sAP = "*"
        End If

        Return sAP

    End Function

    ' Attempts to decipher times entered in the "time" field by the user.
    ' The return value is the normalized value or the null string if the input string is invalid.
    Private Function ValidateUserEnteredTime(ByVal sTime As String, ByVal bArr As Boolean) As String

        Dim tm(2) As Integer
        Dim nIndex As Integer
        Dim sMsg As String = ""
        Dim sErr As String = ""
        Dim bInvalid As Boolean = False

        sTime = sTime.Trim
        If sTime <> "" Then
            ' reject day prefixes
            bInvalid = (sTime.IndexOf("/"c) >= 0)
            If bInvalid Then
                sErr = "Day prefix is not permitted in the editor."
            ElseIf bArr Then
                ' sanitize arrival time input
                nIndex = sTime.Length - 2
                bInvalid = nIndex < 0
                If Not bInvalid Then
                    If "+-".IndexOf(sTime.Chars(nIndex)) >= 0 Then
                        sMsg = (sTime & " ").Substring(nIndex).Trim
                        sTime = sTime.Substring(0, nIndex)
                    End If
                End If
            End If

            If Not bInvalid Then sTime = ValidateDayTime(sTime, True) Else sTime = ""
            If sTime <> "" Then
                sTime &= sMsg
            Else
                If bArr Then
                    sMsg = "Arrival time"
                Else
                    sMsg = "Departure time"
                End If
                MsgBox(sMsg & " is invalid.  " & sErr)
                sTime = ""
            End If

        End If

        Return sTime

    End Function

    ' Attempts to decipher time entries which are in a format "enforceable" by an input mask.  The goal is to
    ' reject invalid input without allowing anything through that invalidates an entire flightplan.
    ' The return value is the normalized value or the null string if the input string is invalid.
    Private Function ValidateDayTime(ByVal sTime As String, ByVal fReformat As Boolean) As String

        Dim nIndex As Integer
        Dim nSegChars As Integer
        Dim nLen As Integer
        Dim nElem As Integer = Nothing
        Dim tm(2) As Integer
        Dim bInvalid As Boolean = False
        Dim nDay As Integer = Utilities.GetDayPrefix(sTime)

        ' strip any day prefix found
        sTime = sTime.Substring(("/" & sTime).LastIndexOf("/"c)).Trim

        If sTime <> "" Then
            ' don't use Date.TryParse() here, it would normalize string input without using the length of the
            ' consecutive digits in the input mask to work out the appropriate seperation of segments.
            nLen = sTime.Length
            nElem = 0
            nIndex = 0
            ' Each segment takes at most two digits. Only the first segment may be a single digit.
            ' One non-alphanumeric character is skipped as a separator. For example, "9:30"
            ' parses, "0930" parses, and "930" fails because "0" is a lone digit in a later
            ' segment.
            While nIndex < nLen AndAlso nElem <= 2
                nSegChars = 0
                While nSegChars < 2 AndAlso nIndex + nSegChars < nLen
                    If "0123456789".IndexOf(sTime.Chars(nIndex + nSegChars)) = -1 Then Exit While
                    nSegChars += 1
                End While

                bInvalid = (nSegChars = 0 OrElse (nElem > 0 AndAlso nSegChars = 1))
                If bInvalid Then Exit While


                tm(nElem) = CInt(Val(sTime.Substring(nIndex, nSegChars)))
                nIndex += nSegChars

                ' discard separator chars
                If nIndex < nLen Then
                    If "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ".IndexOf(sTime.Substring(nIndex, 1).ToUpper) = -1 Then nIndex += 1
                Else
                    Exit While
                End If

                nElem += 1
            End While
        End If

        ' nElem is not incremented for a segment that ends the string. So "09:30" gives 1,
        ' "09:30:15" gives 2, and an hour alone gives 0 and fails. Four segments give 3 and fail.
        If Not bInvalid AndAlso nElem > 0 AndAlso nElem < 3 AndAlso tm(0) < 24 AndAlso _
          tm(1) < 60 AndAlso (nElem = 1 Or tm(2) < 60) Then
            If fReformat Then
                ' Seconds are dropped and hours and minutes are zero-padded, so "9:30:15" becomes
                ' "09:30". Without fReformat, the input is returned with any day prefix already
                ' stripped.
                sTime = Format(tm(0), "00") & ":" & Format(tm(1), "00")

                ' reinstate the day prefix, if any.
                If nDay <> -1 Then sTime = Format(nDay, "0") & "/" & sTime
            End If
        Else
            sTime = ""
        End If

        Return sTime

    End Function

    Private Function ValidateAltitude(ByVal nAlt As Integer) As String

        ValidateAltitude = "Altitude is "

        ' An empty return means valid. Zero is reported as missing, separately from out-of-range
        ' values.
        If nAlt = 0 Then
            ValidateAltitude &= "missing"
        ElseIf nAlt < 0 Or nAlt > 1000 Then
            ValidateAltitude &= "invalid or unrealistic."
        Else
            ValidateAltitude = ""
        End If

    End Function

    Private Function ValidateACReg(ByVal sACReg As String) As String

        sACReg = sACReg.Trim
        ' Trimmed before measuring, so surrounding spaces do not count toward the seven
        ' characters.
        If sACReg.Length > 7 Then
            Return "Registration numbers must be seven characters or less"
        Else
            Return ""
        End If

    End Function

    Private Function ValidateFN(ByVal sFN As String) As String

        sFN = sFN.Trim
        ' Empty is accepted. Otherwise the value must be numeric and no more than 16383.
        If sFN <> "" AndAlso (Not IsNumeric(sFN) Or Val(sFN) > 16383) Then
            Return "Flight numbers must be numeric and less than 16384"
        Else
            Return ""
        End If

    End Function

    Private Function ValidateLevel(ByVal nLevel As Integer) As String

        ValidateLevel = "Activity level is "

        ' Valid levels are 1-100. Zero is reported as missing.
        If nLevel = 0 Then
            ValidateLevel &= "missing or invalid"
        ElseIf nLevel <= 0 Or nLevel > 100 Then
            ValidateLevel &= "not a valid percentage"
        Else
            ValidateLevel = ""
        End If

    End Function

    Friend Function ValidateAC(ByVal ac As ACListItem, ByRef sMsg As String) As Boolean

        Dim sErr As String = ""

        ' Only the first failing check is reported. The message is appended to sMsg.
        If ac.RefNo <= 0 Or ac.RefNo > 65535 Then
            sErr = "Aircraft reference numbers must be between 1 and 65535"
        ElseIf ac.Title = "" Then
            sErr = "Aircraft title missing"
        ElseIf ac.Cruise = 0 Then
            sErr = "Aircraft cruise speed missing"
        End If

        sMsg &= sErr
        Return sErr = ""

    End Function

    Friend Function ValidateFP(ByVal fp As FPListItem, ByRef sMsg As String, ByVal sCompile As String, _
    ByRef listUsedACs As List(Of Integer), ByRef listUsedAPs As List(Of String)) As Boolean

        Dim apdata(APLIST_SIZE - 1) As String
        Dim ap As APListItem
        Dim bPrevLegArrTZ As Boolean
        Dim bLocalTimeShifted As Boolean
        Dim ddeCalc As New DDE
        Dim nCruiseSpeed As Integer
        Dim nArrTime As Integer
        Dim nDepTime As Integer
        Dim nFirstDepTime As Integer
        Dim nLegDepTime As Integer
        Dim leg As FPListItem.Leg = Nothing
        Dim nLeg As Integer

        Dim bDepTimeEntered As Boolean
        Dim nPrevLegArrTime As Integer = -1
        Dim nPrevLegDepTime As Integer
        Dim nLegs As Integer
        Dim nTotalLegs As Integer
        Dim nRepeat As Integer
        Dim nAC As Integer
        Dim sResult As String
        Dim sIcao As String
        Dim sPrevIcao As String
        Dim sPrefix As String
        Dim sMsgs As String = ""

        nTotalLegs = 0

        nAC = fp.ACRefNo
        ' A negative reference number skips every check, so sMsgs stays empty and the plan passes.
        If nAC >= 0 Then
            If nAC = 0 Then
                sMsgs &= vbNewLine & "Aircraft reference number missing or invalid"
            ElseIf nAC > 65535 Then
                sMsgs &= vbNewLine & "Aircraft reference numbers must be between 1 and 65535"
            Else
                If Not listUsedACs Is Nothing Then Utilities.MakeUniqueList_Int(listUsedACs, nAC)

                ' AI aircraft reg number 
                sResult = ValidateACReg(fp.ACReg)
                If sResult <> "" Then sMsgs &= vbNewLine & sResult

                sResult = ValidateLevel(fp.Level)
                If sResult <> "" Then sMsgs &= vbNewLine & sResult

                If fp.Repeat <= 0 Then sMsgs &= vbNewLine & "Invalid repeat period"

                If fp.Repeat = WEEK_IN_MINUTES Then
                    nRepeat = 720
                Else
                    nRepeat = fp.Repeat \ 2
                End If

                ' Valid reflects only the checks above plus the later destination and no-leg
                ' checks. Time, callsign and IFR warnings leave it unchanged.
                fp.Valid = sMsgs = ""
                If fp.IFR = -1 AndAlso Not bSuppressWarnings Then
                    sMsgs &= vbNewLine & "Invalid IFR/VFR indicator"
                End If

                nCruiseSpeed = GetCruiseSpeedByRefNo_AC(fp.ACRefNo)

                nLegs = fp.Legs.Count
                nTotalLegs += nLegs
                If nLegs > 0 Then

                    ' The last leg seeds the previous-leg values, with its arrival moved back one
                    ' repeat period, so leg 1 is checked against the previous cycle's last
                    ' arrival. For example, with a repeat of 1440 and a last arrival of 1380, the
                    ' previous arrival starts at -60.
                    leg = fp.Legs.Item(nLegs - 1)

                    ' set up some baseline values from "tail end" of previous FP
                    bPrevLegArrTZ = leg.TNG
                    sPrevIcao = leg.Dest_ICAO
                    nPrevLegArrTime = leg.ArrTime - fp.Repeat
                    nFirstDepTime = leg.DepTime
                    nPrevLegDepTime = nFirstDepTime
                    bLocalTimeShifted = False

                    ' all legs (including any previous "tail end" leg)
                    For nLeg = 0 To nLegs - 1

                        sPrefix = vbNewLine & "Leg " & Format(nLeg + 1, "00") & ": "
                        leg = fp.Legs.Item(nLeg)

                        ' validate destination airport code                    
                        sIcao = leg.Dest_ICAO
                        If sIcao = "" Then
                            sMsgs &= sPrefix & "Destination airport missing"
                            fp.Valid = False

                        Else
                            ' Called with messages off. "*" means the code is not a valid airport
                            ' code, and the cache lookup then decides whether the error makes the
                            ' plan invalid.
                            sResult = ValidateAirport(sIcao, True, False, False)
                            If sResult = "*" Then
                                If GetListIndexByICAO_AP(sIcao) = -1 Then
                                    fp.Valid = False
                                    sMsgs &= sPrefix & "Destination airport unknown"
                                Else
                                    If Not bSuppressWarnings Then
                                        sMsgs &= sPrefix & "Destination airport ICA0 invalid"
                                    End If
                                End If

                            Else
                                ' sResult is the airport name in current-format designation, so
                                ' the data is fetched again by designation and the ICAO taken from
                                ' field 9.
                                apdata = GetAirportDataByDes(sResult)
                                sIcao = apdata(9)

                                If Not listUsedAPs Is Nothing Then Utilities.MakeUniqueList_Str(listUsedAPs, sIcao)

                                If apdata(4) = "" Then
                                    ap = GetListItemByICAO_AP(sIcao)
                                    sResult = If(ap Is Nothing OrElse ap.Latitude = 0.0, "No", _
                                        "")
                                    If sResult <> "" Then
                                        sMsgs &= sPrefix & sResult & " data available for airport """ & _
                                                    sIcao & """"
                                    End If
                                End If

                                ' if loading old files (can only be done in program's target format pre-compilation)
                                ' FS9/FSX has no leg dest designators, so usability is not an issue
                                If Not bSuppressWarnings Then
                                    ' Renamed FS9 airports are rewritten on the leg itself. These
                                    ' notes are appended straight to sMsg, not sMsgs, so they do
                                    ' not make the function return False.
                                    If sCompile.Equals("FSX", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                                        apdata(8) = "" Then
                                        sResult = apdata(7)
                                        If sResult.Length > 1 Then
                                            ' the airport is a renamed one from FS9  
                                            leg.Dest_ICAO = sResult
                                            leg.Dest_IATA = apdata(APLIST_IATA)
                                            sMsg &= sPrefix & "FS9 airport " & sIcao & " will be replaced with """ & _
                                                sResult & """ for FSX"
                                        Else
                                            sMsg &= sPrefix & "Airport " & sIcao & " may not be available in FSX"
                                        End If

                                    ElseIf sCompile = "FS9" AndAlso apdata(7) = "" Then
                                        sMsgs &= sPrefix & "Airport " & sIcao & " may not be available in FS9"
                                    End If
                                End If

                            End If

                        End If

                        ' check for invalid departure times, arrival times and dates

                        ' mod leg time to repeat interval if repeating
                        If fp.Repeat < MINS_DAY AndAlso fp.Repeat > 0 Then
                            leg.DepTime = leg.DepTime Mod fp.Repeat
                            leg.ArrTime = leg.ArrTime Mod fp.Repeat
                        End If

                        ' load some easy references.
                        nDepTime = leg.DepTime
                        nArrTime = leg.ArrTime

                        If nDepTime = INVALID_TIME Or nArrTime = INVALID_TIME Then
                            If Not bSuppressWarnings Then
                                If nDepTime = INVALID_TIME Then _
                                     sMsgs &= sPrefix & "Departure time missing or invalid"
                                If nArrTime = INVALID_TIME Then _
                                     sMsgs &= sPrefix & "Arrival time missing or invalid"
                            End If

                            ' Start of flight plan timeline
                        Else
                            If nLeg = 0 Then nFirstDepTime = nDepTime
                            bDepTimeEntered = leg.TNG
                            If sCompile <> "" AndAlso bCompileRaw AndAlso Not bSuppressWarnings Then
                                ' Warns only in raw compile mode, when the entered arrival is more
                                ' than 35 minutes later than departure plus the calculated flight
                                ' time from the previous destination.
                                If (nArrTime - nDepTime - CalcDDE(sPrevIcao, sIcao, nCruiseSpeed, leg.DepTime).Duration > 35) Then
                                    sMsgs &= sPrefix & "User-specified arrival time >> calculated ETA. Use ""Standard"" compile mode to ensure AI arrives."
                                End If
                            End If

                            If Not bSuppressWarnings Then

                                If fp.Repeat > 0 AndAlso _
                                    leg.Duration > (fp.Repeat / 2) Then
                                    ' flight can't return within repeat period
                                    sMsgs &= sPrefix & _
                                        "Leg duration exceeds half the repeat period.  Flight unable to return within repeat period"

                                Else
                                    ' The departure must fall within the first period and the
                                    ' arrival within two periods. For example, with a repeat of
                                    ' 1440 the departure must be 0-1439 and the arrival below
                                    ' 2880.
                                    If fp.Repeat > 0 AndAlso Not (nDepTime < fp.Repeat AndAlso nArrTime < fp.Repeat + fp.Repeat) Then
                                        sMsgs &= sPrefix & _
                                            "Departure and/or arrival time is/are invalid for the selected repeat period"

                                    ElseIf nDepTime = nPrevLegDepTime Then
                                        sMsgs &= sPrefix & "Departure time is the same as the previous leg"

                                    ElseIf nPrevLegArrTime <> -1 Then
                                        ' The first backward step in departure times is taken as a
                                        ' wrap into the next cycle, and the previous arrival is
                                        ' moved back one period. Any later backward step is
                                        ' reported.
                                        If nDepTime < nPrevLegDepTime Then
                                            If bLocalTimeShifted Then
                                                sMsgs &= sPrefix & "Departure scheduled before departure of previous leg"
                                            Else
                                                nPrevLegArrTime -= fp.Repeat
                                                bLocalTimeShifted = True
                                            End If
                                        End If

                                        If Not CheckTime2Later(nPrevLegArrTime, nDepTime, fp.Repeat, bPrevLegArrTZ) Then
                                            sMsgs &= sPrefix & _
                                                "Departure scheduled before or very close to arrival time of previous leg"
                                        End If
                                    End If
                                End If
                            End If

                        End If

                        sResult = ValidateFN(leg.FN)
                        If sResult <> "" Then sMsgs &= sPrefix & sResult

                        sResult = ValidateAltitude(leg.Alt)
                        If sResult <> "" Then sMsgs &= sPrefix & sResult

                        If Not bSuppressWarnings Then
                            If leg.UseFN > 0 Then
                                If leg.FN = 0 Then
                                    sMsgs &= sPrefix & _
                                        "ATC Callsign field is ""F"" but no flight number is specified"
                                End If

                            ElseIf leg.UseFN = 0 AndAlso fp.ACReg = "" AndAlso Not bSuppressWarnings Then
                                sMsgs &= sPrefix & _
                                    "ATC Callsign field is ""R"" but no aircraft registration number is specified"
                            End If
                        End If

                        ' prepare for next iteration
                        sPrevIcao = sIcao
                        If nFirstDepTime = 0 Then nFirstDepTime = nDepTime

                        ' The next leg is checked against departure plus Duration, not against
                        ' this leg's ArrTime.
                        nPrevLegArrTime = nDepTime + leg.Duration
                        bPrevLegArrTZ = bDepTimeEntered
                        nPrevLegDepTime = nDepTime
                    Next ' loops to end at nLegs - 1

                Else
                    sMsgs &= vbNewLine & "This flight plan has no leg data"
                    fp.Valid = False
                End If

                If Not bSuppressWarnings Then
                    ' The first departure must not come before the last arrival minus one repeat
                    ' period. Otherwise the plan does not fit in its period.
                    If nFirstDepTime < (nPrevLegArrTime - fp.Repeat) Then _
                         sMsgs &= vbNewLine & "The total duration of this flight plan exceeds the selected repeat period"

                    If nTotalLegs > 100 AndAlso Not bSuppressWarnings Then _
                         sMsgs &= vbNewLine & "Too many legs in total (" & nTotalLegs & ").  The AI engine does not process flight plans with more than 100 legs (found by experimentation)."
                End If
            End If
        End If

        sMsg &= sMsgs
        ' Any message, including unsuppressed warnings, makes this return False. Messages are
        ' appended to sMsg, never replacing it.
        Return sMsgs = ""

    End Function

    Private Function ChkRepeat(ByVal bCheck As Boolean, ByVal nRepeat As Integer) As Boolean

        ' -2 applies bCheck to every repeat button. Other values are periods in minutes.
        If nRepeat = WEEK_IN_MINUTES Or nRepeat = -2 Then rbWeek.Checked = bCheck
        If nRepeat = MINS_DAY Or nRepeat = -2 Then rb24Hr.Checked = bCheck
        If nRepeat = 720 Or nRepeat = -2 Then rb12Hr.Checked = bCheck
        If nRepeat = 480 Or nRepeat = -2 Then rb8Hr.Checked = bCheck
        If nRepeat = 360 Or nRepeat = -2 Then rb6Hr.Checked = bCheck
        If nRepeat = 240 Or nRepeat = -2 Then rb4Hr.Checked = bCheck
        If nRepeat = 120 Or nRepeat = -2 Then rb2Hr.Checked = bCheck
        If nRepeat = 60 Or nRepeat = -2 Then rb1Hr.Checked = bCheck

        Return True

    End Function

    Public Function GetRepeatFromChk() As Integer

        If rbWeek.Checked Then Return WEEK_IN_MINUTES
        If rb1Hr.Checked Then Return 60
        If rb2Hr.Checked Then Return 120
        If rb4Hr.Checked Then Return 240
        If rb6Hr.Checked Then Return 360
        If rb8Hr.Checked Then Return 480
        If rb12Hr.Checked Then Return 720
        If rb24Hr.Checked Then Return MINS_DAY

        ' 0 means no repeat button is checked.
        Return 0

    End Function

    Private Sub ChkDOWFromDay(ByVal bCheck As Boolean, ByVal nDay As Integer)

        ' Day 0 is Sunday. -1 applies bCheck to all seven days.
        If nDay = 0 Or nDay = -1 Then chkSun.Checked = bCheck
        If nDay = 1 Or nDay = -1 Then chkMon.Checked = bCheck
        If nDay = 2 Or nDay = -1 Then chkTue.Checked = bCheck
        If nDay = 3 Or nDay = -1 Then chkWed.Checked = bCheck
        If nDay = 4 Or nDay = -1 Then chkThu.Checked = bCheck
        If nDay = 5 Or nDay = -1 Then chkFri.Checked = bCheck
        If nDay = 6 Or nDay = -1 Then chkSat.Checked = bCheck

    End Sub

    Public Sub LegDOWFromTimeValue(ByVal nTime As Integer, ByVal nRepeat As Integer, ByRef DOW() As Boolean)

        Dim nDay As Integer
        Dim i As Integer

        If nRepeat = WEEK_IN_MINUTES Then
            ' Weekly repeat: the day is the whole days since the start of the week, so 3000 gives
            ' day 2. Otherwise every day is flagged. Flags are only set, never cleared.
            nDay = nTime \ MINS_DAY
        Else
            nDay = -1
        End If

        For i = 0 To 6
            If nDay = -1 Or nDay = i Then DOW(i) = True
        Next

    End Sub

    Public Function CombineLegDOW(ByVal dow() As Boolean, ByVal dow_() As Boolean) As Boolean

        Dim i As Integer
        For i = 0 To 6
            ' Only the first day flagged in dow_ is merged. The result is False if that day is
            ' already set in dow, or if dow_ has no day set.
            If dow_(i) Then
                If dow(i) Then Return False
                dow(i) = True
                Return True
            End If
        Next
        Return False
    End Function

    Public Function AdjustForTimeZone_DOW(ByVal nTime As Integer, ByVal bToUTC As Boolean, ByVal nUTCOffset_Std As Integer, _
    ByVal nUTCOffset_Sum As Integer, ByRef legdow() As Boolean) As Boolean()

        Dim dow(6) As Boolean
        Dim nTime_ As Integer
        Dim i As Integer
        Dim delta As Integer

        nTime_ = AdjustForTimeZone_Time(nTime, bToUTC, nUTCOffset_Std, nUTCOffset_Sum)

        ' Integer division truncates toward zero, so a negative time is pushed back one more day
        ' to land in the previous day. For example, -30 becomes -1470, and \ 1440 gives -1.
        If nTime_ < 0 Then nTime_ -= MINS_DAY

        delta = nTime_ \ MINS_DAY - nTime \ MINS_DAY

        For i = 0 To 6
            ' This shifts the day flags by delta days. The +7 keeps Mod non-negative. For example,
            ' with delta 1, dow(1) takes legdow(0), so a Sunday flag becomes Monday.
            dow(i) = legdow((i - delta + 7) Mod 7)
        Next
        Return dow

    End Function

    Public Function FormatDOW(ByVal nTimeMin As Integer, ByVal nUTCOffset_Std As Integer, _
    ByVal nUTCOffset_Sum As Integer, ByRef dow() As Boolean, ByVal nRepeat As Integer) As String

        Dim dow_(6) As Boolean
        Dim sMsg As String = ""

        If chkLocalTime.Checked Then
            dow_ = AdjustForTimeZone_DOW(nTimeMin, False, nUTCOffset_Std, nUTCOffset_Sum, dow)
        Else
            dow_ = dow
        End If

        ' Produces seven tab-led columns, with "x" marking a flagged day.
        Dim i As Integer = 0
        Do
            If dow_(i) Then
                sMsg &= vbTab & "x"
            Else
                sMsg &= vbTab
            End If
            i += 1
        Loop While i <= 6

        Return sMsg

    End Function

    Friend Function NormalizeTime(ByVal nTimeMin As Integer, ByVal nRepeat As Integer) As Integer

        If nRepeat > 0 Then
            ' Negative times are raised by whole periods before Mod. For example, -30 with a
            ' repeat of 1440 gives 1410. A repeat of zero or less returns the time unchanged.
            Do
                If nTimeMin < 0 Then
                    nTimeMin += nRepeat
                Else
                    Exit Do
                End If
            Loop

            Return (nTimeMin Mod nRepeat)
        Else
            Return nTimeMin
        End If

    End Function

    Friend Function AdjustForTimeZone_Time(ByVal nTimeMin As Integer, ByVal bToUTC As Boolean, _
    ByVal nUTCOffset_Std As Integer, ByVal nUTCOffset_Sum As Integer) As Integer

        Dim nOffset As Integer

        If nTimeMin <> INVALID_TIME Then
            If chkLocalTime.Checked Then
                ' fetch saved values
                If rbStdTime.Checked Then nOffset = nUTCOffset_Std Else nOffset = nUTCOffset_Sum
            Else
                ' fetch selected values only
                nOffset = CType(cbTimeZone.SelectedItem, TimeZone).Offset
            End If

            ' The result is not wrapped into 0-1439. For example, local 30 with an offset of 60
            ' gives -30 in UTC. INVALID_TIME passes through untouched.
            If bToUTC Then nTimeMin -= nOffset Else nTimeMin += nOffset
        End If

        Return nTimeMin

    End Function

    ' returns the row number of the country's data and populates the std and DST time
    ' offsets from GMT.  If the city or region's offset data differ from that of the country, that row is used not
    ' the country's data
    Public Function GetLocalTimeOffsets(ByVal sCountry As String, ByVal sRegion As String, ByVal sCity As String, _
                    ByRef sStdTime As String, ByRef sDSTTime As String) As Integer

        Dim bNextLine_UTC As Boolean = False
        Dim nRow As Integer = 0
        Dim nLine As Integer = 0
        Dim sCompInfo() As String
        Dim sCompare As String
        Dim sCR As String
        Dim sComp As String = ""

        sStdTime = ""
        sDSTTime = ""

        ' The trailing "|" makes prefix matches cover whole fields, so "Austria|" cannot match a
        ' longer country name that starts the same way.
        sCountry &= "|"
        sRegion &= "|"
        sCity &= "|"

        ' pass 1.  fetch the country's data by finding the first ascending alphabetical match.  if the
        ' city is known and has an entry, then use it
        sCompare = sCountry

        ' sComp starts empty, so the first pass only advances the row and row 0 is never compared.
        ' Rows must be sorted for the early exits below to hold.
        While nRow < listUTCOffsets.Count - 1

            If bNextLine_UTC Then
                nRow += 1
                nLine += 1
                sComp = listUTCOffsets.Item(nRow)
                bNextLine_UTC = False
            End If

            ' assume lines sorted properly and match country first to "C|",  then "C|-|", then "C|R|", then "C|R|C|".
            ' end the search if no match before says C| instead of C|R|.
            ' this search sort will not match lines without the additional pipe if the comparison is extended too
            ' far, e.g., Austria|-| should find Austria|-| and not just Austria| if Austria|VN|Vienna| is requested,
            ' e.g. when there's no explicitly supplied STD/DST settings 
            If String.Compare(sComp, sCompare, StringComparison.InvariantCultureIgnoreCase) > 0 Then
                sCompInfo = Split(sComp, "|")
                ' Each row must split into exactly five fields. Field 3 is the standard offset,
                ' and field 4 the DST offset, which defaults to field 3 when empty.
                If sCompInfo.GetUpperBound(0) <> 4 Then
                    MsgBox("""Timezone.dat"" appears to be corrupt at " & nLine)
                    Exit While
                End If

                If sComp.StartsWith(sCompare, StringComparison.InvariantCultureIgnoreCase) Then

                    ' copy in the "grandfathered" rules for the averaging process . . .
                    sStdTime = sCompInfo(3)
                    sDSTTime = sCompInfo(3)
                    If sCompInfo(4) <> "" Then sDSTTime = sCompInfo(4)

                    If sCompare.Equals(sCountry, StringComparison.InvariantCultureIgnoreCase) Then
                        ' we match country's black line "C|" so if the current line starts with C|-|, use "C|-|City"
                        If sComp.StartsWith(sCountry & "-|", StringComparison.InvariantCultureIgnoreCase) Then
                            sCompare &= "-|" & sCity
                        Else
                            sCompare &= sRegion
                        End If

                    ElseIf sCompare.Equals(sCountry & sRegion, StringComparison.InvariantCultureIgnoreCase) Then
                        ' we match "C|R|" -- bail when city doesn't match!
                        sCompare &= sCity
                    Else
                        Exit While
                    End If

                ElseIf sCompare.Equals(sCountry & "-|" & sCity, StringComparison.InvariantCultureIgnoreCase) AndAlso sRegion <> "-" Then
                    ' if the region didn't match and city does not equal the region and the entry is not in the region
                    ' "C|-" column, go back to searching for the converted region
                    If sRegion = "-|" Then
                        ' if we didn't find the country/region in the past, bail.
                        Exit While
                    Else
                        sCompare = sCountry & sRegion
                    End If
                Else
                    ' short-circuit to loop exit condition if we've gone past the country
                    If String.Compare(sCompInfo(0), sCountry, StringComparison.InvariantCultureIgnoreCase) > 0 Then
                        Exit While
                    ElseIf String.Compare(sCompInfo(0) & "|", sCountry, StringComparison.InvariantCultureIgnoreCase) < 0 Then
                        'otherwise pop to look at the next line in the array
                        bNextLine_UTC = True

                    ElseIf String.Compare(sCompInfo(1) & "|", sRegion, StringComparison.InvariantCultureIgnoreCase) > 0 Then
                        ' short circuit to exit on the first item in the body of the inverted region dataset which is a
                        ' line ending in a blank region if the country is not matched by the "C|" line.
                        Exit While
                    ElseIf String.Compare(sCompInfo(1) & "|", sRegion, StringComparison.InvariantCultureIgnoreCase) < 0 Then
                        ' otherwise pop to look at the next line in the array 
                        bNextLine_UTC = True

                    ElseIf String.Compare(sCompInfo(2) & "|", sCity, StringComparison.InvariantCultureIgnoreCase) > 0 Then
                        ' must end search if we a) do not reach an entry which matches the city in C|R| or C| lines or
                        ' or b) we encounter a city entry in a city record that is not in the list
                        sCR = sCountry & sRegion & sCity
                        If sCompare.Equals(sCR, StringComparison.InvariantCultureIgnoreCase) Then
                            ' if the comp entry would have been a country|region|city line
                            Exit While
                        Else
                            ' if the comp entry would have been a country-|-city line
                            sCompare = sCR
                        End If
                    Else
                        '  if we get here, keep looking
                        bNextLine_UTC = True
                    End If
                End If
            Else
                bNextLine_UTC = True
            End If

        End While

        If nRow >= listUTCOffsets.Count OrElse sStdTime = "" Then nRow = -1
        Return nRow

    End Function

#End Region


End Class
End Namespace
