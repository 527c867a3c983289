' Drives the flight plan editor: it loads a chosen flight plan into the leg list and the edit
' controls, checks and stores edited legs, and rebuilds a flight plan from the leg list for
' saving. Data flows from GetCurrentFP to ParseFP, which fills lbLegs with one LGListItem per
' stored leg. ParseLeg moves the selected item into the controls, and SaveLeg validates those
' controls back into the list. FormatFPforSave turns the list back into an FPListItem and
' validates it, and SaveFP places the result in the flight plan list. Form state is shared
' throughout, chiefly currentFP, currentLeg, sStartsAtAirport_ICAO and bConsolidate, so ParseFP
' must run before the leg routines read that state. FSXDaysHeader separately writes a one-line
' header at the top of a text file.
Imports System
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic

Namespace AIFP
Partial Public Class AIFP
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces or inserts the first line of sFile with "//FSXDAYS=TRUE" or "//FSXDAYS=FALSE",
    ''' reading and writing the file as ASCII; nothing happens if the file does not exist.
    ''' </summary>
    Private Sub FSXDaysHeader(ByVal sFile As String, ByVal bFSXDays As Boolean)

        Dim s As String
        Dim i As Integer

        If My.Computer.FileSystem.FileExists(sFile) Then
            s = My.Computer.FileSystem.ReadAllText(sFile, System.Text.Encoding.ASCII)
            i = 0
            ' The match ignores case; i becomes the offset just past the first CRLF, so the old
            ' header line is dropped and the rest of the file is kept.
            If s.StartsWith("//FSXDAYS=", StringComparison.InvariantCultureIgnoreCase) Then _
                i = (s & vbCrLf).IndexOf(vbCrLf) + 2
            ' CStr of a Boolean gives "True" or "False", which ToUpper turns into "TRUE" or
            ' "FALSE".
            s = "//FSXDAYS=" & CStr(bFSXDays).ToUpper & vbCrLf & s.Substring(i)
            My.Computer.FileSystem.WriteAllText(sFile, s, False, System.Text.Encoding.ASCII)
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the caller may go on: nothing changed, the user chose No, or the save
    ''' succeeded. Cancel, a failed ValidateListsForSave or a failed SaveToFile all return False.
    ''' </summary>
    Private Function CheckForChange() As Boolean

        Dim nRet As Integer
        Dim bRet As Boolean

        If bListChanged_FP Or bACListChanged Or bNewACList Then
            nRet = MsgBox("The current flight plan and/or aircraft list has been changed.  Do you wish to save it/them?", MsgBoxStyle.YesNoCancel)
        Else
            nRet = vbNo
        End If
        If nRet = vbCancel Then
            bRet = False
        ElseIf nRet = vbNo Then
            bRet = True
        ElseIf ValidateListsForSave(Nothing, Nothing, "") Then
            bRet = SaveToFile(sCurrentFPFile, Nothing, Nothing, False)
        End If
        Return bRet

    End Function

    ''' <summary>
    ''' With no current plan, the single selected list entry is taken; CheckMultListItemsSelected_FP
    ''' returns -1 when none or several are selected. Only plans with ACRefNo above zero are parsed,
    ''' and any other plan clears currentFP.
    ''' </summary>
    Private Sub GetCurrentFP()

        'Tries to set the current FP to the one selected in the LB
        If currentFP Is Nothing Then
            'multi-selecting, otherwise currentFP will be the last item clicked on
            If CheckMultListItemsSelected_FP(True) <> -1 Then
                currentFP = CType(lbFP.SelectedItem, FPListItem)
            End If
        End If
        'A "real" FP is defined as one where ACRefNo is valid (greater than zero)
        If currentFP IsNot Nothing AndAlso currentFP.ACRefNo > 0 Then
            ParseFP()
        Else
            currentFP = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Rebuilds lbLegs from currentFP and sets the aircraft, tail, level, repeat and IFR controls.
    ''' Each leg's origin is taken from the previous leg's destination, which chains the legs.
    ''' Returns False only when the plan cannot be shown in local time, and True when there is no
    ''' current plan.
    ''' </summary>
    Private Function ParseFP() As Boolean

        Dim nRet As Integer
        Dim nLegRef As Integer

        Dim fp As FPListItem

        Dim fpDDE As DDE
        Dim leg As New FPListItem.Leg
        Dim lg As New LGListItem
        Dim sLeg As String
        Dim sMsg2 As String = ""
        Dim sOrigICAO As String
        Dim nCruise As Integer = 0
        Dim bParsingFailed As Boolean
        Dim NumLegs As Integer
        Dim origHasOffset As Boolean
        Dim orig_offset_Std, orig_offset_Sum As Integer
        Dim destICAO As String

        bParsingFailed = False

        If currentFP Is Nothing Then Return True

        fp = currentFP
        If fp.ACRefNo <= 0 Then Return False

        ' Items are cleared before BeginUpdate, and redraw stays suspended until EndUpdate further
        ' down, on both the success and failure paths.
        lbLegs.Items.Clear()
        lbLegs.BeginUpdate()
        sStartsAtAirport_ICAO = ""
        ' The cruise value feeds CalcDDE below and stays 0 when the aircraft is missing from the
        ' list, so computed durations then ignore aircraft speed.
        nRet = SelectListItemByRefNo_AC(fp.ACRefNo)
        If nRet <> -1 Then
            nCruise = CType(cbAC.Items(nRet), ACListItem).Cruise
        Else
            'AC no longer exists.  Flag this in the datapoint (aircraft 
            'txtbox), but still try to process the record
            sMsg2 &= vbCrLf & "- uses AC#""" & fp.ACRefNo & """ which is not in the Aircraft List"
            If cbAC.Items.Count > 0 Then SetListTextBoxText_AC("Select Aircraft")
        End If

        tbTailNumber.Text = fp.ACReg

        tbLevel.Text = fp.Level

        ' Consolidation applies only to week-repeat plans with the checkbox ticked, and SaveLeg,
        ' GetOrigAP and FormatFPforSave all read bConsolidate afterwards.
        bCurrentFPWeekRepeat = (fp.Repeat = WEEK_IN_MINUTES)
        bConsolidate = (bCurrentFPWeekRepeat AndAlso chkConsolidate.Checked)
        ' ChkRepeat sets the repeat controls; a repeat it rejects is reported to the user, not
        ' treated as an error.
        If Not ChkRepeat(True, fp.Repeat) Then
            sMsg2 &= vbCrLf & "- has an invalid repeat period (24Hr. assumed)"
        End If

        rbIFR.Checked = (fp.IFR > 0)
        rbVFR.Checked = (fp.IFR = 0)

        'Parse the legs
        NumLegs = fp.Legs.Count
        ' The first leg's origin is the last leg's destination, because the plan is a closed loop.
        leg = fp.Legs(NumLegs - 1)
        sOrigICAO = leg.Dest_ICAO
        origHasOffset = leg.Dest_HasUTCOffset
        orig_offset_Std = leg.Dest_UTCOffset_Std
        orig_offset_Sum = leg.Dest_UTCOffset_Sum

        For nLegRef = 0 To NumLegs - 1

            sLeg = vbCrLf & "- Leg" & Format(nLegRef, "00") & " "

            leg = fp.Legs(nLegRef)

            lg = New LGListItem

            ' FileRef is 1-based, matching the position of the leg in the stored plan.
            lg.FileRef = nLegRef + 1
            lg.DepTime = leg.DepTime
            LegDOWFromTimeValue(leg.DepTime, fp.Repeat, lg.DOW)
            destICAO = leg.Dest_ICAO

            lg.Dest_ICAO = destICAO
            lg.Dest_IATA = GetAirportIATAByICAO(destICAO)

            fpDDE = CalcDDE(sOrigICAO, destICAO, nCruise, leg.DepTime)

            ' A stored duration more than 2 minutes away from the computed one marks the leg as
            ' having a user ETA. For example, computed 95 and stored 100 differ by 5, so IsUserETA
            ' is True, while 96 against 95 leaves it False.
            lg.IsUserETA = (Math.Abs(fpDDE.Duration - leg.Duration) > 2)
            lg.TNG = leg.TNG
            lg.ArrTime = leg.ArrTime
            lg.Duration = leg.Duration
            lg.Alt = leg.Alt
            lg.UseFN = leg.UseFN
            lg.FN = leg.FN

            lg.Orig_ICAO = sOrigICAO
            lg.Orig_HasUTCOffset = origHasOffset
            lg.Orig_UTCOffset_Std = orig_offset_Std
            lg.Orig_UTCOffset_Sum = orig_offset_Sum

            lg.Dest_HasUTCOffset = leg.Dest_HasUTCOffset
            lg.Dest_UTCOffset_Std = leg.Dest_UTCOffset_Std
            lg.Dest_UTCOffset_Sum = leg.Dest_UTCOffset_Sum

            'Is user requesting to use local times?
            If chkLocalTime.Checked Then
                ' Local-time editing needs the destination's UTC offsets and at least a 24-hour
                ' repeat. The message replaces any text gathered so far rather than adding to it.
                If Not leg.Dest_HasUTCOffset Then
                    bParsingFailed = True
                    sMsg2 = "refers to an airport (" & destICAO & ") not known to the system or for which the time zone cannot be determined.  It can not be edited using local times."
                ElseIf fp.Repeat < MINS_DAY Then
                    'Can't if the FP has a sub-24Hr repeat period
                    bParsingFailed = True
                    sMsg2 = "uses a sub-24hr repeat period and therefore cannot be edited using local time."
                End If
            End If

            ' After the first failure, no later leg is added; the legs already added are cleared
            ' after the loop.
            If Not bParsingFailed Then
                If bConsolidate Then
                    ' When consolidating, ConsolidateLeg's result is the list position handed to
                    ' PutItemIntoList_LG, and both times are reduced to a time of day because the
                    ' day is carried in the DOW flags instead.
                    nRet = ConsolidateLeg(lg)
                    lg.DepTime = lg.DepTime Mod MINS_DAY
                    lg.ArrTime = lg.ArrTime Mod MINS_DAY
                Else
                    nRet = -1
                End If
                PutItemIntoList_LG(lg, nRet, False)
            End If

            'Set up for next leg
            sOrigICAO = destICAO
            ' The next leg's origin offsets come from this leg's destination, so the offsets
            ' travel along the chain.
            origHasOffset = lg.Dest_HasUTCOffset
            orig_offset_Std = lg.Dest_UTCOffset_Std
            orig_offset_Sum = lg.Dest_UTCOffset_Sum

        Next

        If Not bParsingFailed Then
            ' Setting Sorted sorts the loaded items once. Turning it off again at the end leaves
            ' later inserts at the positions they are given.
            lbLegs.Sorted = True
            If lbLegs.Items.Count > 0 Then
                lbLegs.SelectedIndex = 0
                ParseLeg()
            End If
        Else
            lbLegs.Items.Clear()
            ClearBaseData()
        End If

        lbLegs.EndUpdate()

        lbLegs.Sorted = False

        ListChanged_LG(-1)

        ' The message text doubles as the success test: the time-zone selector is enabled only
        ' when no issue was found.
        If sMsg2 = "" Then
            'We're OK
            EnableTimeZoneSelection() 'Make sure the user can select the correct display zone
        Else
            MsgBox("This flight plan " & sMsg2)
        End If

        Return Not bParsingFailed

    End Function

    ''' <summary>
    ''' Builds a new FPListItem from the editor controls and lbLegs and runs ValidateFP on it.
    ''' Returns Nothing if the user cancels, a list item cannot be read, or errors are found and the
    ''' save is declined or not allowed. On errors it also selects the leg the first message names
    ''' and loads it into the editor.
    ''' </summary>
    Private Function FormatFPforSave(ByVal fAllowSaveWithErrors As Boolean) As FPListItem

        Dim fp As FPListItem
        Dim leg As FPListItem.Leg
        Dim lg As New LGListItem
        Dim legs As List(Of String)
        Dim AIDs As List(Of String)
        Dim nRet As Integer
        Dim bConsolidating As Boolean
        Dim nDayCode As Integer
        Dim nLastDayCode As Integer
        Dim nLeg As Integer
        Dim nLastLeg As Integer
        Dim nLinearRef As Integer
        Dim nRepeatLen As Integer
        Dim sDest_ICAO As String
        Dim bAbort As Boolean
        Dim sAllErrors As String = ""
        Dim sFlightPlanErrors As String
        Dim sTemp As String
        Dim DOWName() As String = {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday"}

        'If we are currently editing a leg, prompt to save it if changes have been made
        If bCurrentLegChanged Then
            ' A pending leg edit is saved first, so that the plan is built from the list as the
            ' user sees it; Cancel or a failed SaveLeg stops the whole save.
            nRet = MsgBox("The leg currently in the editor has changed.  Do you wish to save it?", MsgBoxStyle.YesNoCancel)
            If nRet = vbCancel Then
                Return Nothing
            ElseIf nRet = vbYes Then
                If Not SaveLeg(GetListItemIndexByItem_LG(currentLeg)) Then Return Nothing
            End If
        End If

        fp = New FPListItem
        lg = New LGListItem

        legs = New List(Of String)
        AIDs = New List(Of String)

        sFlightPlanErrors = ""

        bAbort = False
        sDest_ICAO = ""

        fp.ACRefNo = GetSelectedRefNo_AC()

        fp.ACReg = tbTailNumber.Text.Trim()

        fp.Level = Val(tbLevel.Text)

        fp.Repeat = GetRepeatFromChk()

        If rbIFR.Checked Then
            fp.IFR = 1
        Else
            fp.IFR = 0
        End If

        If fp.Repeat = WEEK_IN_MINUTES Then
            nRepeatLen = 720
        Else
            nRepeatLen = fp.Repeat \ 2
        End If

        ' Consolidated output also needs chkConsolidate enabled, while the day loop below tests
        ' only bConsolidate to decide whether to continue past the first pass.
        bConsolidating = (bConsolidate AndAlso chkConsolidate.Enabled)

        ' When consolidating, sDest_ICAO ends as the destination of the last list item that flies
        ' on the latest day that has any leg. Otherwise it is simply the last list item.
        If bConsolidating Then
            For nDayCode = 0 To 6
                For nLeg = 0 To lbLegs.Items.Count - 1
                    lg = GetListItemByIndex_LG(nLeg)
                    If lg Is Nothing Then Return Nothing
                    If lg.DOW(nDayCode) Then sDest_ICAO = lg.Dest_ICAO
                Next
            Next
        Else
            lg = GetListItemByIndex_LG(lbLegs.Items.Count - 1)
            If lg Is Nothing Then Return Nothing
            sDest_ICAO = lg.Dest_ICAO
        End If
        'Make sure the dest. ICAO is that same as the orig. ICAO of the 1st leg when chain is complete
        If sStartsAtAirport_ICAO <> "" Then
            ' If the user accepts a mismatch, sStartsAtAirport_ICAO is cleared, so the first leg's
            ' origin again follows from the last leg's destination.
            If sDest_ICAO <> GetAirportICAO(sStartsAtAirport_ICAO) Then
                sTemp = GetAirportICAO(sStartsAtAirport_ICAO)
                bAbort = (MsgBox("The destination airport of the last leg is not the airport you entered as the originating for the first leg.  You may still save this flightplan, but the originating airport for the first leg will become the destination of the final leg.  Save?", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok)
                If Not bAbort Then sStartsAtAirport_ICAO = ""
            End If
        End If

        ' Starting at -1 makes the loop below run exactly one pass, because the exit test after
        ' the inner loop fires on nDayCode = -1.
        If rbWeek.Checked Then
            nDayCode = 0
        Else
            nDayCode = -1
        End If
        nLeg = -1
        nLastDayCode = 0
        nLinearRef = 0

        ' Legs are written out day by day, in list order within each day. A consolidated leg flown
        ' on three days therefore becomes three stored legs, one in each day's pass.
        Do While nDayCode < 7 AndAlso Not bAbort
            nLeg = 0
            Do While nLeg < lbLegs.Items.Count AndAlso Not bAbort
                lg = GetListItemByIndex_LG(nLeg)
                'If consolidating, restrict to this day-of-week
                If Not bConsolidating OrElse lg.DOW(nDayCode) Then
                    leg = New FPListItem.Leg
                    leg.DepTime = lg.DepTime
                    'If the FP is a week repeat, add a day-code
                    If fp.Repeat = WEEK_IN_MINUTES And bConsolidating Then leg.DepTime += nDayCode * MINS_DAY
                    leg.Duration = lg.Duration
                    ' The arrival time is always recomputed from departure plus duration; the list
                    ' item's ArrTime is not copied.
                    leg.ArrTime = leg.DepTime + leg.Duration
                    leg.TNG = lg.TNG
                    leg.Alt = lg.Alt
                    leg.UseFN = lg.UseFN
                    leg.FN = lg.FN
                    leg.Dest_ICAO = lg.Dest_ICAO
                    leg.Dest_IATA = lg.Dest_IATA
                    leg.Dest_HasUTCOffset = lg.Dest_HasUTCOffset
                    leg.Dest_UTCOffset_Std = lg.Dest_UTCOffset_Std
                    leg.Dest_UTCOffset_Sum = lg.Dest_UTCOffset_Sum

                    sDest_ICAO = leg.Dest_ICAO
                    fp.Legs.Add(leg)
                End If
                nLeg += 1
            Loop
            'If not consolidating or if the FP is not a week repeat, break
            If nDayCode = -1 Or Not bConsolidate Then Exit Do
            ' This line is reached only for a consolidated week plan that started at day 0, so
            ' days 0 through 6 each get a pass.
            nDayCode += 1
        Loop

        If Not bAbort Then

            sFlightPlanErrors = ""
            ' ValidateFP appends its findings to sFlightPlanErrors and fills legs, which
            ' ListMissingACsAndAPs then scans for airports it adds to AIDs.
            ValidateFP(fp, sFlightPlanErrors, "", Nothing, legs)

            ListMissingACsAndAPs(Nothing, legs, Nothing, AIDs)
            ' Unknown airports are put in front of the other errors, so they are what the user
            ' reads first.
            If AIDs.Count > 0 Then sFlightPlanErrors = "Airport(s) " & UniqueListMsg(AIDs, False) & " is/are not known to the system.  You will not be able to compile this flight plan." & vbCrLf & vbCrLf & "The following errors also exist" & vbCrLf & vbCrLf & sFlightPlanErrors

            If sFlightPlanErrors <> "" Then
                ' Messages longer than LONG_MSG_LENGTH go to a separate window, and the message
                ' box then shows only the short fixed text.
                If sFlightPlanErrors.Length > LONG_MSG_LENGTH Then
                    OutputLongMsg(sFlightPlanErrors, "The edited flight plan contains the following errors/observations:", "Flight Plan Errors", Nothing, Nothing, "")
                    sFlightPlanErrors = ""
                End If
                If sFlightPlanErrors = "" Then
                    sFlightPlanErrors = "The edited flight plan contains errors.  "
                Else
                    sFlightPlanErrors &= vbCrLf & vbCrLf
                End If
                ' Saving despite errors needs both the caller's permission and fp.Valid; otherwise
                ' the errors are shown and no plan is returned.
                If fAllowSaveWithErrors And fp.Valid Then
                    If MsgBox(sFlightPlanErrors & "Save anyway?", MsgBoxStyle.YesNo) = vbNo Then fp = Nothing
                Else
                    MsgBox(sFlightPlanErrors)
                    fp = Nothing
                End If

                ' A CRLF is put in front so that "Leg " at the very start of the text also counts
                ' as the start of a line.
                nLinearRef = ("" & vbCrLf & sFlightPlanErrors).IndexOf("" & vbCrLf & "Leg ", StringComparison.InvariantCultureIgnoreCase)
                If nLinearRef >= 0 Then

                    ' The extra CRLF shifts positions by 2, so nLinearRef + 4 in the unprefixed
                    ' text points just past "Leg ". Val then reads the leading number; for example
                    ' "Leg 3: ..." gives 3.
                    nLastDayCode = Val(sFlightPlanErrors.Substring(nLinearRef + 4))
                    ' When consolidating, the expanded legs are counted again in the same
                    ' day-then-list order used to build them, until the count reaches the reported
                    ' leg number. This yields the day and the list row that produced it.
                    If bConsolidate Then
                        nDayCode = 0
                        nLastLeg = -1
                        Do While nDayCode < 7
                            For nLeg = 0 To lbLegs.Items.Count - 1
                                lg = GetListItemByIndex_LG(nLeg)
                                If lg.DOW(nDayCode) Then nLastLeg += 1
                                If nLastLeg = nLastDayCode Then Exit Do
                            Next
                            If nLastLeg = nLastDayCode Then Exit Do
                            If nDayCode = -1 Or Not bConsolidate Then Exit Do
                            nDayCode += 1
                        Loop
                        ' DOWName has an eighth entry, so index 7, reached when the count runs
                        ' through all seven days, still gives a name.
                        MsgBox("Error is on " & DOWName(nDayCode) & " in consolidated leg " & nLeg)
                    Else
                        ' Unconsolidated legs map one-to-one to list rows. For example, a reported
                        ' "Leg 3" becomes row 2 after the decrement below.
                        nLeg = nLastDayCode
                    End If
                    'Take one, b/c the error flag is offset by one from listbox index
                    nLeg -= 1
                    If nLeg >= lbLegs.Items.Count Then nLeg = 0
                    ' An index past the end falls back to the first row, and a negative one leaves
                    ' the selection unchanged.
                    If nLeg >= 0 Then lbLegs.SelectedIndex = nLeg
                    'And display its data
                    ParseLeg()

                End If

            End If
        Else
            ' Aborting at the closing-airport prompt returns no plan.
            fp = Nothing
        End If

        Return fp

    End Function

    ''' <summary>
    ''' Puts an already-built plan into the flight plan list and makes it the current one. Mode 0
    ''' replaces currentFP's own entry, so currentFP must be set. Mode -1 targets the single
    ''' selected entry and passes -2 as the position. Any other mode passes -1. Returns True when
    ''' PutItemIntoList_FP returns a position other than -1.
    ''' </summary>
    Friend Function SaveFP(ByRef fp As FPListItem, ByVal nMode As Integer) As Boolean

        'nMode =0 save to the ListBox item represented in the FP Editor
        'nMode -1 Get the selected ListBox item.  If non, is selected return an error not found.

        Dim s As String
        Dim nRet As Integer

        s = ""
        nRet = -1


        If fp IsNot Nothing Then

            If nMode = 0 Then
                'Get existing listbox item if specified
                If currentFP.ACRefNo <> 0 Then
                    ' A plan whose entry has left the list cannot be replaced, so the editor's
                    ' link to it is dropped.
                    nRet = GetListItemIndexByItem_FP(currentFP)
                    If nRet = -1 Then
                        s = "The current flight plan has been removed from the Flight Plan List."
                        currentFP = Nothing
                    End If
                Else
                    s = "The flight plan in the editor did not originate in the Flight Plan List."
                End If
            ElseIf nMode = -1 Then
                'Get currently highlighted listboz item
                nRet = CheckMultListItemsSelected_FP(True)
                If nRet = -1 Then
                    s = "There is no flight plan, or multiple flight plans are, selected in the Flight Plan List."
                Else
                    nRet = -2
                End If
            End If

            ' On a problem, nRet stays -1, so the selection and change-flag steps below are
            ' skipped and False is returned.
            If s = "" Then nRet = PutItemIntoList_FP(fp, nRet) Else MsgBox(s)

            If nRet <> -1 Then
                ListChanged_LG(-1)
                ' Setting -1 first forces a real index change, so the list raises
                ' SelectedIndexChanged even when nRet is already the selected row.
                lbFP.SelectedIndex = -1
                lbFP.SelectedIndex = nRet
                currentFP = fp
                ListChanged_FP(1)
            End If

        End If

        Return nRet <> -1

    End Function

    ''' <summary>
    ''' Shifts every leg of a week-repeat plan with ACRefNo above zero by nChg whole days, changing
    ''' the legs in place. Any other plan is left untouched and False is returned.
    ''' </summary>
    Friend Function ChangeDayCode(ByRef fp As FPListItem, ByVal nChg As Integer) As Boolean

        Dim i As Integer

        If fp.ACRefNo > 0 Then
            If fp.Repeat = WEEK_IN_MINUTES Then
                nChg *= MINS_DAY
                For i = 0 To fp.Legs.Count - 1
                    ' Adding a full week before Mod keeps shifts down to minus one week
                    ' non-negative, since VB's Mod keeps the dividend's sign. For example, with
                    ' nChg = -1, a Sunday 01:00 leg at 60 becomes 60 - MINS_DAY + WEEK_IN_MINUTES,
                    ' which is Saturday 01:00.
                    fp.Legs(i).DepTime = (fp.Legs(i).DepTime + nChg + WEEK_IN_MINUTES) Mod WEEK_IN_MINUTES
                    fp.Legs(i).ArrTime = (fp.Legs(i).ArrTime + nChg + WEEK_IN_MINUTES) Mod WEEK_IN_MINUTES
                Next
                Return True
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' Loads the selected lbLegs item into currentLeg and the leg controls, then derives the origin
    ''' and the distance and ETA for it. bParsingLeg stays True through GetOrigAP and
    ''' GetLegDistanceAndETA and is reset on every path.
    ''' </summary>
    Private Sub ParseLeg()


        Dim lg As New LGListItem
        Dim sDest_ICAO As String
        Dim nSelLeg As Integer
        Dim dow(6) As Boolean
        Dim nRepeat As Integer
        Dim nRet As Integer

        'Resetting the value of a control in an event for the control raised during parsing leads to an infinite loop
        'Note that this is not true if parsing was used to get values from a record, not to set values into text boxes based on the record, etc.
        nSelLeg = lbLegs.SelectedIndex
        ' With no selection, the leg controls are cleared, but the origin and ETA are still
        ' refreshed below.
        If nSelLeg = -1 Then
            ClearLegData()
        Else
            bParsingLeg = True
            currentLeg = GetSelectedListItem_LG()

            nRepeat = GetRepeatFromChk()

            lg = currentLeg

            If currentLeg.Dest_ICAO <> "" Then

                ' ValidateAirport returns the text shown in the destination box; only the ICAO
                ' code is kept on the item.
                sDest_ICAO = ValidateAirport(lg.Dest_ICAO, True, False, False)

                tbDest.Text = sDest_ICAO

                ' Departure is displayed with the origin offsets. The user ETA is displayed from
                ' departure plus duration with the destination offsets, so the two fields can be
                ' in different zones.
                tbDepTime.Text = FormatTime(lg.DepTime, 0, lg.Orig_UTCOffset_Std, lg.Orig_UTCOffset_Sum, nRepeat, False)

                If lg.IsUserETA Then
                    tbUserETA.Text = FormatTime(lg.DepTime, lg.Duration, lg.Dest_UTCOffset_Std, lg.Dest_UTCOffset_Sum, nRepeat, False)
                Else
                    tbUserETA.Text = ""
                End If

                ' A flight number of 0 means none and is shown as an empty box.
                If lg.FN <> 0 Then
                    tbFN.Text = lg.FN
                Else
                    tbFN.Text = ""
                End If

                tbAlt.Text = lg.Alt

                rbF.Checked = lg.UseFN > 0
                rbR.Checked = lg.UseFN = 0

            Else
                tbDest.Text = ""
                tbDepTime.Text = ""
                tbUserETA.Text = ""
                tbFN.Text = ""
                tbAlt.Text = ""

            End If

            chkTNG.Checked = lg.TNG

            If chkLocalTime.Checked Then
                ' In local-time mode, the day flags are shifted by the origin offset, because a
                ' departure near midnight can fall on a different local day than its stored day.
                dow = AdjustForTimeZone_DOW(lg.DepTime, False, lg.Orig_UTCOffset_Std, lg.Orig_UTCOffset_Sum, lg.DOW)
            Else
                dow = lg.DOW
            End If

            For nRet = 0 To 6
                Select Case nRet
                    Case 0 : chkSun.Checked = dow(nRet)
                    Case 1 : chkMon.Checked = dow(nRet)
                    Case 2 : chkTue.Checked = dow(nRet)
                    Case 3 : chkWed.Checked = dow(nRet)
                    Case 4 : chkThu.Checked = dow(nRet)
                    Case 5 : chkFri.Checked = dow(nRet)
                    Case 6 : chkSat.Checked = dow(nRet)
                End Select
            Next

            ListChanged_LG(0)
            ' After loading, the editor counts as unchanged, so the fields just set are not
            ' treated as user edits.
            bBaseDataChanged = False

        End If

        GetOrigAP(nSelLeg)
        GetLegDistanceAndETA(True)

        bParsingLeg = False

    End Sub


    ''' <summary>
    ''' Validates the leg controls in order (origin, destination, departure, ETA, altitude, then
    ''' flight number or tail), stopping at the first failure and focusing that field. Timing
    ''' warnings set sMsg but leave bCheck False, so the leg is still saved. nMode 0 or above
    ''' replaces that row; below 0 adds a new one. Returns True when the leg was stored.
    ''' </summary>
    Private Function SaveLeg(ByVal nMode As Integer) As Boolean

        'nMode >=0 replace the nMode-th item of the selected leg listbox item with the current leg
        'nMode <0 add a new listbox item

        Dim bDOW(6) As Boolean
        Dim bDOWs As List(Of LGListItem)
        Dim lgOrig As LGListItem
        Dim lg As New LGListItem
        Dim flg As LGListItem
        Dim lgPrevLeg As LGListItem
        Dim lgNextLeg As LGListItem
        Dim nDay As Integer
        Dim bCheck As Boolean
        Dim s As String
        Dim sMsg As String
        Dim nTime As Integer
        Dim nRepeat As Integer
        Dim nIndex As Integer
        Dim drArray() As String = {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"}

        nRepeat = GetRepeatFromChk()
        sMsg = ""

        lg.FN = Val(tbFN.Text.Trim)
        lg.TNG = chkTNG.Checked

        s = ValidateAirport(tbOrig.Text, False, False, False)
        ' ValidateAirport returning "*" or an empty string both count as an invalid airport.
        bCheck = (s = "*" Or s = "")
        If bCheck Then
            sMsg = "The originating airport is missing or not valid."
        Else
            lg.Orig_ICAO = GetAirportICAO(s)
            GetUTCOffsetsByICAO_AP(lg.Orig_ICAO, lg.Orig_HasUTCOffset, lg.Orig_UTCOffset_Std, lg.Orig_UTCOffset_Sum)
        End If


        If Not bCheck Then
            s = ValidateAirport(tbDest.Text, False, False, False)
            bCheck = (s = "*" Or s = "")
            If bCheck Then
                sMsg = "The destination airport is missing or not valid."
            Else
                lg.Dest_ICAO = GetAirportICAO(s)
                lg.Dest_IATA = GetAirportIATAByICAO(lg.Dest_ICAO)
                GetUTCOffsetsByICAO_AP(lg.Dest_ICAO, lg.Dest_HasUTCOffset, lg.Dest_UTCOffset_Std, lg.Dest_UTCOffset_Sum)
            End If
        End If

        bDOW(0) = chkSun.Checked
        bDOW(1) = chkMon.Checked
        bDOW(2) = chkTue.Checked
        bDOW(3) = chkWed.Checked
        bDOW(4) = chkThu.Checked
        bDOW(5) = chkFri.Checked
        bDOW(6) = chkSat.Checked

        If Not bCheck Then

            s = tbDepTime.Text.Trim()
            s = ValidateUserEnteredTime(s, False)
            bCheck = (s = "")
            If Not bCheck Then
                'Get the Dep time with no adjustment for date line
                nTime = TimeValue(s, nRepeat)
                ' The entered time is converted with the origin offsets, and the day flags are
                ' shifted to match. The next line then removes any whole day the conversion added
                ' or removed, so the day change is carried only by DOW while DepTime keeps the
                ' entered day count.
                lg.DOW = AdjustForTimeZone_DOW(nTime, True, lg.Orig_UTCOffset_Std, lg.Orig_UTCOffset_Sum, bDOW)
                lg.DepTime = AdjustForTimeZone_Time(nTime, True, lg.Orig_UTCOffset_Std, lg.Orig_UTCOffset_Sum)
                lg.DepTime -= ((lg.DepTime \ MINS_DAY) - (nTime \ MINS_DAY)) * MINS_DAY
                lg.DepTime = NormalizeTime(lg.DepTime, nRepeat)
                If Not bConsolidate Then
                    ' For unconsolidated multi-day repeats, the first flown day's offset is added
                    ' and the result wrapped into the week.
                    If nRepeat > MINS_DAY Then
                        For nDay = 0 To 6
                            If lg.DOW(nDay) Then Exit For
                        Next
                        'Adjust for days of the week
                        lg.DepTime = ((lg.DepTime + nDay * MINS_DAY) Mod WEEK_IN_MINUTES)
                    End If

                    If lbLegs.Items.Count > 1 Then
                        ' When the leg is not a later row, the last row serves as the previous
                        ' leg, moved back one repeat period so it counts as the prior cycle.
                        If nMode > 0 Then
                            lgPrevLeg = GetListItemByIndex_LG(nMode - 1)
                            nDay = 0
                        Else
                            lgPrevLeg = GetListItemByIndex_LG(lbLegs.Items.Count - 1)
                            nDay = -nRepeat
                        End If
                        ' The warning leaves the leg savable; only sMsg is set.
                        If Not CheckTime2Later(lgPrevLeg.DepTime + nDay + lgPrevLeg.Duration, lg.DepTime, nRepeat, lgPrevLeg.TNG) Then sMsg = "WARNING: This leg is scheduled to depart before or very close to the arrival time of previous leg."
                    End If
                End If
            End If

            If bCheck Then tbDepTime.Focus()

        End If

        If Not bCheck Then

            ' A typed ETA marks the leg as user-timed and must pass validation; otherwise the
            ' computed value in tbETA is used.
            If tbUserETA.Text.Trim <> "" Then
                s = tbUserETA.Text
                s = ValidateUserEnteredTime(s, True)
                bCheck = (s = "")
                lg.IsUserETA = True
            Else
                s = tbETA.Text
            End If

            If Not bCheck Then

                nDay = 0
                If Not bConsolidate Then
                    If nRepeat > MINS_DAY Then
                        For nDay = 0 To 6
                            If bDOW(nDay) Then Exit For
                        Next
                    End If
                End If
                ' Arrival is converted with the destination offsets, and for unconsolidated
                ' multi-day repeats it is placed on the first checked day.
                lg.ArrTime = NormalizeTime(AdjustForTimeZone_Time(TimeValue(s, nRepeat) + nDay * MINS_DAY, True, lg.Dest_UTCOffset_Std, lg.Dest_UTCOffset_Sum), nRepeat)

                If lbLegs.Items.Count > 1 Then
                    If Not bConsolidate Then
                        ' The last row's successor is the first row, moved forward one repeat
                        ' period.
                        If nMode < lbLegs.Items.Count - 1 Then
                            lgNextLeg = GetListItemByIndex_LG(nMode + 1)
                            nDay = 0
                        Else
                            lgNextLeg = GetListItemByIndex_LG(0)
                            nDay = nRepeat
                        End If
                        If Not CheckTime2Later(lg.ArrTime, lgNextLeg.DepTime + nDay, nRepeat, lg.TNG) Then sMsg = "WARNING: The arrival time of this leg is later than or very close to the departure time of the following leg"
                    End If
                End If

            End If

            If Not bCheck Then
                ' A negative span means the arrival wrapped past the period. For example,
                ' departing 1430 and arriving 5 with nRepeat 1440 gives -1425 + 1440 = 15 minutes.
                lg.Duration = lg.ArrTime - lg.DepTime
                'This legitimately catches situations in which a plane departs at 23:50 of day (6) with a 5 min. TT and arrives at 0005 "of day" (0)
                'It also removes the need to manually calculate the Duration if the flight crosses the international date line
                If lg.ArrTime < lg.DepTime Then
                    lg.Duration += nRepeat
                End If
            Else
                tbUserETA.Focus()
            End If

        End If

        If Not bCheck Then

            ' An empty altitude and one rejected by ValidateAltitude both block the save, with the
            ' reason placed in sMsg.
            s = tbAlt.Text.Trim
            bCheck = s = ""
            If Not bCheck Then
                lg.Alt = Val(s)
                s = ValidateAltitude(lg.Alt)
                bCheck = s <> ""
                If bCheck Then sMsg = s
            Else
                sMsg = "Altitude for this leg not set"
            End If
            If bCheck Then tbAlt.Focus()

        End If

        If Not bCheck Then

            If rbF.Checked Then
                lg.UseFN = 1
            Else
                lg.UseFN = 0
            End If

            ' The flight-number mode needs a non-zero flight number, and registration mode needs a
            ' tail number on the plan.
            If rbF.Checked Then
                bCheck = (lg.FN = 0)
                If bCheck Then sMsg = """FN/Reg"" selector indicates ATC is to use flight number, but no flight number has been specified"
            Else
                bCheck = (tbTailNumber.Text = "")
                If bCheck Then sMsg = """FN/Reg"" selector indicates ATC is to use regisation (tail) number, but none has been specified"
            End If

        End If

        If Not bCheck Then
            currentLeg = lg     ' Mono raises SelectedIndexChanged before a removed row is gone
            ' Unconsolidated multi-day legs are stored as one row per flown day. A copy that
            ' matches a row outside the current selection is a duplicate and blocks the save.
            If Not bConsolidate AndAlso nRepeat > MINS_DAY Then
                bDOWs = New List(Of LGListItem)
                For nDay = 0 To 6
                    If lg.DOW(nDay) Then
                        flg = MakeCopyOfItem_LG(lg, nDay)
                        ' FileRef is cleared so the copy can be compared with existing rows and
                        ' identified as a new leg.
                        flg.FileRef = 0
                        nIndex = GetListItemIndexByItem_LG(flg)
                        If nIndex = -1 OrElse lbLegs.SelectedIndices.Contains(nIndex) Then
                            bDOWs.Add(flg)
                        Else
                            bCheck = True
                            sMsg = "This leg already exists for " & drArray(nDay)
                            Exit For
                        End If

                    End If
                Next nDay

                If Not bCheck Then
                    ' A single flown day keeps one row carrying the checkbox day flags. Several
                    ' days replace the selected rows with one new row for each day.
                    If bDOWs.Count = 1 Then
                        lg.DOW = bDOW
                        PutItemIntoList_LG(lg, nMode, True)
                    Else
                        DeleteSelectedListItem_LG()
                        lbLegs.SelectedIndex = -1
                        For nDay = 0 To bDOWs.Count - 1
                            PutItemIntoList_LG(bDOWs(nDay), -1, True)
                        Next
                    End If
                End If
            Else
                PutItemIntoList_LG(lg, nMode, True)
            End If

            ListChanged_LG(1)
            EnableTimeZoneSelection() 'Make sure the user can select the correct display zone

        End If

        ' Warnings and errors share sMsg, so a warning is shown even when the leg was saved.
        If sMsg <> "" Then MsgBox(sMsg)

        Return Not bCheck

    End Function

    ''' <summary>
    ''' Returns whether nTime2 is at least a turnaround after nTime1: 1 minute when bTNG is set,
    ''' otherwise 5. A week repeat is judged within a single day. For example, with nRepeat 1440,
    ''' 600 and 603 gives False, 600 and 700 gives True, and 1425 and 10 gives True because 10 + 720
    ''' &lt; 1430 is taken as the next day.
    ''' </summary>
    Private Function CheckTime2Later(ByVal nTime1 As Integer, ByVal nTime2 As Integer, ByVal nRepeat As Integer, ByVal bTNG As Boolean) As Boolean

        If bTNG Then
            nTime1 += 1
        Else
            nTime1 += 5
        End If

        ' Only values strictly above nRepeat are wrapped; a value equal to nRepeat is kept as is.
        If nTime1 > nRepeat Then nTime1 = nTime1 Mod nRepeat

        If nRepeat = WEEK_IN_MINUTES Then nRepeat = MINS_DAY

        ' A nTime2 more than half a period below nTime1 is treated as having wrapped into the next
        ' period.
        Return ((nTime2 + nRepeat \ 2 < nTime1) OrElse (nTime2 >= nTime1 AndAlso nTime2 + nRepeat \ 2 >= nTime1))

    End Function

    ''' <summary>
    ''' Fills tbOrig for leg row nLeg, or for currentLeg's row when nLeg is -1. With fewer than two
    ''' legs, or for row 0 when a start airport is set, the start airport is used. Otherwise the
    ''' origin is the preceding row's destination, wrapping from row 0 to the last row.
    ''' </summary>
    Private Sub GetOrigAP(ByVal nLeg As Integer)

        'take the destination airports of the preceding leg (or last leg of the previous day if the current leg is the first leg of the current day) as
        'the origin of the current leg
        Dim nConsolidateAdj As Integer
        Dim lgPreviousLeg As New LGListItem
        Dim nDOW As Integer
        Dim nStartLeg As Integer
        Dim lgThisLeg As New LGListItem


        If lbLegs.Items.Count >= 2 Then

            If nLeg = -1 Then nLeg = GetListItemIndexByItem_LG(currentLeg)

            If nLeg <> -1 Then

                If nLeg = 0 AndAlso sStartsAtAirport_ICAO <> "" Then
                    tbOrig.Text = GetAirportDesByICAO(sStartsAtAirport_ICAO, True)
                Else
                    nStartLeg = nLeg - 1

                    lgThisLeg = GetListItemByIndex_LG(nLeg)
                    ' When consolidating, rows are searched backwards for the nearest leg sharing
                    ' a day with this one. Rows listed earlier must fly on the same day, while
                    ' rows reached after wrapping must fly on the previous day.
                    If bConsolidate AndAlso currentLeg.Dest_ICAO <> "" Then

                        Do Until nStartLeg = nLeg
                            If nStartLeg < 0 Then nStartLeg = lbLegs.Items.Count - 1

                            lgPreviousLeg = GetListItemByIndex_LG(nStartLeg)
                            'We are approximating a last-day -> first-day transition by decrementing DOW by one when comparing th first day of the previous day with: a) if nStartleg < nLeg, the last day, b) if nStartLeg >= nLeg, the last day
                            If nStartLeg < nLeg Then
                                nConsolidateAdj = 0
                            Else
                                nConsolidateAdj = 6
                            End If

                            ' nConsolidateAdj moves in step with nDOW, so it equals nDOW or nDOW -
                            ' 1 (mod 7). For example, a Monday leg matches an earlier row flying
                            ' Monday, or a wrapped row flying Sunday.
                            For nDOW = 0 To 6
                                If lgThisLeg.DOW(nDOW) AndAlso lgPreviousLeg.DOW(nConsolidateAdj) Then Exit For
                                nConsolidateAdj += 1
                                If nConsolidateAdj > 6 Then nConsolidateAdj = 0
                            Next

                            ' The search ends when a matching row is found or when the search
                            ' wraps back to this leg.
                            If nDOW < 7 Then Exit Do

                            nStartLeg -= 1
                            If nStartLeg < 0 Then nStartLeg = lbLegs.Items.Count - 1
                        Loop

                    End If

                    ' If no row matched, the plain preceding row, wrapping to the last row,
                    ' supplies the origin.
                    If nStartLeg = nLeg Then nStartLeg = nLeg - 1
                    If nStartLeg = -1 Then nStartLeg = lbLegs.Items.Count - 1

                    tbOrig.Text = ValidateAirport(GetDestICAOByIndex_LG(nStartLeg), True, False, False)

                End If

            End If

        Else

            ' With fewer than two legs, the origin is taken from the start airport.
            tbOrig.Text = GetAirportDesByICAO(sStartsAtAirport_ICAO, True)


        End If

    End Sub

End Class
End Namespace
