' Flight-plan editor logic for a form that keeps an ordered list of legs in lbLegs. SaveLeg reads
' the editor controls and checks each field in turn: destination, departure time, arrival time,
' altitude, call sign and days of the week. It stops at the first error, and only a fully valid
' leg is written back to the list. ValidateAP turns a typed airport code into an airport-list
' entry, and may prompt the user to convert or add the airport along the way.
' ValidateUserEnteredTime and ValidateDayTime turn typed times into "HH:MM". GetOrigAP and
' SaveCurrentChanges use the same leg list to fill in the origin airport and to offer saving
' before the editor state is discarded.
Option Explicit On

Namespace WindowsApplication1
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Placeholder text for a blank leg-list row; a list holding only this row counts as having no
    ''' legs, and a current leg equal to it counts as no real leg.
    ''' </summary>
    Private Const EMPTY_LIST_ITEM As String = "   "

    ''' <summary>
    ''' Builds a leg array from the editor controls and saves it at list index nMode. Slot 0 is
    ''' departure time, 1 destination, 2 arrival, 3 flight number, 4 touch-and-go flag, 5 altitude
    ''' and 6 call-sign type; day-of-week flags start at slot 7. Returns True when the leg was
    ''' saved; a WARNING message does not block saving.
    ''' </summary>
    Private Function SaveLeg(ByVal nMode As Integer) As Boolean
        Dim fErr As Boolean, strRes As String = ""
        Dim strLeg(LEG_SIZE - 1) As String, vREPEAT As Object, strPrevLeg() As String

        vREPEAT = GetRepeatFromChk()
        ' Only a leg with a predecessor in the list (nMode > 0) is compared against the previous
        ' arrival; the first leg is compared against the start airport.
        strPrevLeg = Nothing
        If nMode > 0 Then strPrevLeg = GetLegListItemByIndex(nMode - 1)
        strLeg(3) = Trim(tbFN.Text)
        If chkTNG.Checked() Then strLeg(4) = "x"
        'destination airport
        If Not fErr Then
            strLeg(1) = ValidateAP(tbDest.Text, False, False, "")
            ' ValidateAP returns "*" for a malformed code and "" for an empty entry, "?" or an
            ' unresolved airport; any of these is treated as a missing destination.
            fErr = strLeg(1) = "*" Or strLeg(1) = ""
            If fErr Then
                strRes = "The destination airport is missing or not valid."
            Else
                Dim strPrevDest As String
                If Not IsNothing(strPrevLeg) Then
                    strPrevDest = strPrevLeg(1)
                Else
                    strPrevDest = ExtractICAO(strStartsAtAirport)
                End If
                ' A leg may end where it departed only when touch-and-go is checked.
                fErr = (ExtractICAO(strLeg(1)) = strPrevDest) And Not chkTNG.Checked
                If fErr Then strRes = "The destination and departure airports are the same."
            End If
            If fErr Then
                tbDest.Focus()
            Else
                ' Keeps only the first four characters, the airport code, of the airport-list
                ' entry.
                strLeg(1) = Trim(Mid(strLeg(1), 1, 4))
            End If
        End If
        If Not fErr Then
            'Departure time
            strLeg(0) = tbDepTime.Text
            fErr = Trim(strLeg(0)) = ""
            If fErr Then
                strRes = "Departure time must be entered"
            Else
                strLeg(0) = ValidateUserEnteredTime(strLeg(0), False)
                fErr = strLeg(0) = ""
                If Not fErr Then
                    ' Val reads only the leading hour digits, so "14:30" gives 14. With a 12
                    ' repeat this is rejected, because 14 >= 12; a repeat of -1 skips the check.
                    fErr = Val(strLeg(0)) >= vREPEAT And vREPEAT <> -1
                    If fErr Then
                        strRes = "Departure time is not valid for selected repeat period"
                    ElseIf Not fConsolidate Then
                        Dim nDOW As Integer

                        nDOW = GetDOWFromChk()
                        ' GetDOWFromChk reports -2 for no day checked and a lower value for
                        ' several days; -1 adds no prefix, and any other value becomes a "day/"
                        ' prefix.
                        fErr = nDOW <= -2
                        If fErr Then
                            If nDOW = -2 Then
                                MsgBox("No day of the week selected.")
                            Else
                                MsgBox("More than one day of the week may only be selected when in consolidated mode.")
                            End If
                        Else
                            If nDOW <> -1 Then strLeg(0) = nDOW & "/" & strLeg(0)
                            If Not IsNothing(strPrevLeg) Then
                                ' Prepending "/" lets InStrRev strip any day prefix: for "3/14:30"
                                ' the last "/" in "/3/14:30" is at 3, and Mid from 3 gives
                                ' "14:30". Without a prefix, Mid from 1 keeps the whole string.
                                If Not CheckTime2Later(TimeValue(strPrevLeg(2), vREPEAT), TimeValue(Mid(strLeg(0), InStrRev("/" & strLeg(0), "/")), vREPEAT), vREPEAT) Then strRes = "WARNING: This leg is scheduled to depart before arrival time of previous leg."
                            End If
                        End If
                    End If
                End If
            End If
            If fErr Then tbDepTime.Focus()
        End If

        If Not fErr Then
            'Arrival time
            If Trim(tbUserETA.Text) <> "" Then
                strLeg(2) = tbUserETA.Text
                strLeg(LEG_USER_ETA) = "x"
            Else
                strLeg(2) = tbETA.Text
            End If
            strLeg(2) = ValidateUserEnteredTime(strLeg(2), True)
            fErr = strLeg(2) = ""
            If Not fErr Then
                fErr = Val(strLeg(2)) >= vREPEAT And vREPEAT <> -1
                If fErr Then strRes = "Arrival time is not valid for selected repeat period"
            End If
            ' The following-leg check runs only when this leg is not the last row and not in
            ' consolidated mode.
            If Not fErr And nMode < lbLegs.Items.Count - 1 And Not fConsolidate Then
                Dim strNextLeg() As String

                strNextLeg = GetLegListItemByIndex(nMode + 1)
                If Not IsNothing(strNextLeg) Then
                    Dim ATStr As String
                    ATStr = Trim(strLeg(2))
                    If Not CheckTime2Later(TimeValue(ATStr, vREPEAT), TimeValue(Mid(strNextLeg(0), InStrRev("/" & strNextLeg(0), "/")), vREPEAT), vREPEAT) Then strRes = "WARNING: The arrival time of this leg is later than the departure time of the following leg"
                End If
            End If
            If fErr Then tbUserETA.Focus()
        End If

        If Not fErr Then
            'Altitude
            strLeg(5) = Trim(tbAlt.Text)
            fErr = strLeg(5) = ""
            If Not fErr Then
                ' ValidateAltitude returns an error message, or "" when the altitude is
                ' acceptable.
                Dim strAltErr As String = ValidateAltitude(strLeg(5))
                fErr = strAltErr <> ""
                If fErr Then strRes = strAltErr
            Else
                strRes = "Altitude for this leg not set"
            End If
            If fErr Then tbAlt.Focus()
        End If
        If Not fErr Then
            'F/R
            If rbF.Checked() Then
                strLeg(6) = "F"
                fErr = strLeg(3) = ""
                If fErr Then strRes = """FN/Reg"" selector indicates ATC is to use flight number, but no flight number has been specified"
            ElseIf rbR.Checked() Then
                strLeg(6) = "R"
                fErr = (tbTailNumber.Text = "")
                If fErr Then strRes = """FN/Reg"" selector indicates ATC is to use registration (tail) number, but none has been specified"
            Else
                fErr = True
                strRes = "One of the call sign checkboxes (F/R) must be checked"
            End If
        End If
        If Not fErr Then
            ' LegDOWFromChk writes the day flags into slots from 7 onward and returns False if no
            ' day is set.
            fErr = Not LegDOWFromChk(strLeg, 7) 'Day Of The Week
            If fErr Then strRes = "The flight must run at least one day of the week"
        End If
        If Not fErr Then
            PlaceInLegList(strLeg, nMode, True)
            LegListChanged(1)
        End If
        ' Shows either the first error or a warning; errors from the day-of-week step were already
        ' shown directly, so strRes is empty there.
        If strRes <> "" Then MsgBox(strRes)
        SaveLeg = Not fErr
    End Function

    ''' <summary>
    ''' Returns True when nTime2 is not earlier than nTime1, or when it is so much earlier that it
    ''' counts as wrapping into the next cycle. The window is 12*60 for a repeat of -1, otherwise
    ''' nRepeat*30. With the 720 window, 1400 then 100 passes because 100+720 &lt; 1400, while 600
    ''' then 500 fails.
    ''' </summary>
    Private Function CheckTime2Later(ByVal nTime1 As Object, ByVal nTime2 As Object, ByVal nRepeat As Object) As Boolean
        Dim nVal As Integer

        If nRepeat = -1 Then
            nVal = 12 * 60
        Else
            nVal = nRepeat * 30
        End If
        CheckTime2Later = nTime2 >= nTime1 Or (nTime2 + nVal) < nTime1
    End Function

    ''' <summary>
    ''' Fills tbOrig with the airport the given leg departs from: the start airport for the first
    ''' leg, otherwise the destination of an earlier leg. nLeg = -1 means the leg currently in the
    ''' editor.
    ''' </summary>
    Private Sub GetOrigAP(ByVal nLeg As Integer)
        Dim count As Integer, nC As Integer

        If lbLegs.Items.Count >= 2 Then
            If nLeg = -1 Then nLeg = lbLegs.FindString(strCurrentLeg)
            If nLeg <> -1 Then
                If nLeg = 0 And strStartsAtAirport <> "" Then
                    tbOrig.Text = strStartsAtAirport
                Else
                    count = nLeg - 1
                    ' In consolidated mode legs run on different days, so the search walks
                    ' backwards for the nearest leg sharing at least one day with this one.
                    If fConsolidate And strCurrentLeg <> EMPTY_LIST_ITEM Then
                        Dim strCurrLeg() As String, strPrevLeg() As String

                        strCurrLeg = GetLegListItemByIndex(nLeg)
                        Do
                            If count = nLeg Then Exit Do
                            ' On wrapping from index 0 to the last leg, the current leg's day
                            ' slots 7..13 are rotated left by one. The wrapped leg's Sunday is
                            ' then compared with the current leg's Monday, and so on, with Sunday
                            ' moving to Saturday's slot.
                            If count < 0 Then
                                Dim strT As String

                                count = lbLegs.Items.Count - 1
                                strT = strCurrLeg(7)
                                For nC = 1 To 6
                                    strCurrLeg(7 + nC - 1) = strCurrLeg(7 + nC)
                                Next
                                strCurrLeg(13) = strT
                            End If

                            strPrevLeg = GetLegListItemByIndex(count)
                            'index of 7 is sunday
                            For nC = 0 To 6 'look for the currLeg DOW pair
                                ' A day counts as set when its field has text after its first
                                ' character; the loop leaves nC <= 6 only on a shared day.
                                If (Trim(Mid(strCurrLeg(7 + nC), 2)) <> "") And (Trim(Mid(strPrevLeg(7 + nC), 2)) <> "") Then Exit For
                            Next
                            ' The loop also ends after a full circle (count back at nLeg), for
                            ' example with legs 0..3 and nLeg = 1: 0, 3, 2, then 1.
                            If nC <= 6 Then Exit Do
                            count -= 1
                        Loop
                    End If

                    ' With no shared day found, falls back to the leg just before; -1 wraps to the
                    ' last leg in the list.
                    If count = nLeg Then
                        count = nLeg - 1
                    End If
                    If count = -1 Then count = lbLegs.Items.Count - 1
                    tbOrig.Text = ValidateAP(GetLegListDestAPByIndex(count), False, False, "")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the caller may go on and replace the editor contents. A nearly empty list
    ''' or no changes needs no prompt. After a Yes/No on saving it returns True whether or not the
    ''' save worked.
    ''' </summary>
    Private Function SaveCurrentChanges(ByVal fUnable As Boolean) As Boolean
        Dim nLastLeg As Integer, strMsg As String, fErr As Boolean

        nLastLeg = lbLegs.Items.Count
        If Not fLegListChanged Or nLastLeg = 0 Or (nLastLeg = 1 And GetLegListStringByIndex(0) = EMPTY_LIST_ITEM) Then
            SaveCurrentChanges = True
            Exit Function
        End If

        strMsg = "Changes have been made to the flight plan currently in the editor.  "
        ' Saving is offered only when a leg save and a flight-plan save or add are both enabled.
        If (btnFPSave.Enabled Or btnFPAdd.Enabled) And btnLegSave.Enabled Then
            If MsgBox(strMsg & "Do you wish to save them?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim nNdx As Integer, strTmp As String = ""

                ' The editor's leg is located again by its list text, because it may have been
                ' removed from the list since it was loaded.
                nNdx = GetLegListIndexByStr(strCurrentLeg)
                fErr = nNdx = -1
                If Not fErr Then
                    fErr = Not SaveLeg(nNdx)
                Else
                    strTmp = "The leg in the editor has been removed from the Leg List."
                End If
                ' SaveFP gets 0 when a current flight plan is named and 1 otherwise.
                If strCurrentFP <> "" Then
                    nLastLeg = 0
                Else
                    nLastLeg = 1
                End If
                If Not fErr Then
                    fErr = Not SaveFP(FormatFPforSave(), nLastLeg)
                End If
                If fErr Then MsgBox(strTmp & "  The changes could not be saved.")
            End If
            SaveCurrentChanges = True
        Else
            strMsg = strMsg & "Unfortunately, the leg list is not in a condition to be saved or there is not sufficient leg data for a valid flight plan.  "
            ' When the caller cannot continue without discarding, the list and base data are
            ' cleared; otherwise the user decides whether to proceed.
            If fUnable Then
                MsgBox(strMsg & "The changes will be lost.")
                lbLegs.Items.Clear()
                Call ClearBaseData()
                SaveCurrentChanges = True
            Else
                SaveCurrentChanges = MsgBox(strMsg & "Do you wish to continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the airport-list entry for the first word of strAP. It returns "" for blank or "?"
    ''' input, for Cancel and for an airport left unresolved, and "*" after reporting a code that is
    ''' not 3 or 4 characters. strAPPath is ByRef: "*" becomes the default companion file, and a
    ''' path that does not exist becomes "".
    ''' </summary>
    Friend Function ValidateAP(ByVal strAP As String, ByVal fMessage As Boolean, ByVal fUpdateFS9APs As Boolean, ByRef strAPPath As String) As String
        Dim strRes As String, nT As Object, strT As String, strType As String
        Dim CmpnCode As String

        If strAPPath = "*" Then strAPPath = Application.StartupPath & "\Work\Airports_Last.txt"
        If Not My.Computer.FileSystem.FileExists(strAPPath) Then strAPPath = ""
        ' Takes the text before the first space, uppercased; the appended space handles input
        ' without one.
        strRes = Trim(UCase(Mid(strAP, 1, InStr(strAP & " ", " ") - 1)))
        nT = Len(strRes)
        If strRes <> "?" And ((nT = 3) Or (nT = 4)) Then
            Dim strTmp2() As String

            strTmp2 = GetAPListItemByStr((strRes))
            ' An airport not yet in the in-memory list is built from the master data; a non-empty
            ' slot 4 means the airport was found.
            If IsNothing(strTmp2) Then strTmp2 = MakeAPListItem(strRes, fUseMasterAPList)
            If strTmp2(4) <> "" Then
                If fMessage Or fUpdateFS9APs Then
                    strT = strTmp2(2) 'the flag indicates that the APs are defined differently in FS9
                    ' A slot 2 value longer than one character holds the FSX code for a renamed
                    ' FS9 airport. With conversion, the whole validation restarts on that code
                    ' without messages.
                    If Len(strT) > 1 Then
                        Dim fConvert As Boolean

                        'If not converting, inform user that the APs are different and that he must use the FS9 flight plan as is
                        fConvert = False
                        If Not fUpdateFS9APs And fMessage Then fConvert = (MsgBox("""" & strRes & """ is a FS9 airport that has been renamed in FSX.  Would you like to use the FSX designation?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
                        If fConvert Or fUpdateFS9APs Then
                            ValidateAP = ValidateAP(strT, False, False, "")
                            Exit Function
                        End If
                    ElseIf fMessage And ((strT = "") Or (strTmp2(3) = "")) Then 'This means that the airport is either only available in FS9 or only available in FSX
                        If strT = "" Then
                            strType = "FSX"
                        Else
                            strType = "FS9"
                        End If
                        MsgBox("""" & strRes & """ is available only in " & strType & ".")
                    End If
                End If
                ' Slot 7 empty means no timezone, which matters only when local time is in use.
                If strTmp2(7) = "" And chkLocalTime.Checked() And fMessage Then MsgBox("No timezone information is available for this airport")
            Else 'not found in AirportsList.dat
                ' Unknown airports are looked up in the companion text file. Its comma-separated
                ' record can be offered to the airport editor or loaded straight into the list.
                CmpnCode = GetCompanionAPData(strAPPath, strRes) 'see if the dest airport code is in the Companion Address Table
                If fMessage Then 'Let the user know that the destination airport is not in AirportsList.dat
                    If CmpnCode <> "" Then
                        nT = MsgBox("Entered airport is not in ""AirportList.dat"" but has been found in the companion airports text file.  Would you like to add it to AirportsList.dat?", MsgBoxStyle.YesNoCancel)
                        If nT = MsgBoxResult.Cancel Then
                            Return ""
                        End If
                    Else
                        nT = MsgBox("Entered airport is not in ""AirportList.dat"".  Would you like to add it?", MsgBoxStyle.YesNo)
                    End If
                    If nT = MsgBoxResult.Yes Then
                        OpenEditAirportList(strAPPath, Mid(CmpnCode, 1, InStr(CmpnCode & ",", ",") - 1))
                        ' Revalidates quietly after the edit, but the returned value is taken
                        ' again from the list on the following lookup.
                        strAP = ValidateAP(strRes, False, fUpdateFS9APs, strAPPath)
                        fMessage = False
                    ElseIf CmpnCode <> "" Then
                        UpdateAPListItemFromText(CmpnCode)
                    End If
                ElseIf CmpnCode <> "" Then
                    UpdateAPListItemFromText(CmpnCode)
                End If
            End If
            strAP = GetAPListAirportByStr((strRes))
        ElseIf strRes = "" Or strRes = "?" Then
            strAP = ""
        Else
            MsgBox("Entered airport code is not valid.")
            strAP = "*"
        End If
        ValidateAP = strAP
    End Function

    ''' <summary>
    ''' Same contract as ValidateAP, but an airport already in the list is returned at once with no
    ''' prompts or FS9/FSX conversion; the checks run only for airports not yet listed. Conversion
    ''' recurses through ValidateAP.
    ''' </summary>
    Friend Function xValidateAP(ByVal strAP As String, ByVal fMessage As Boolean, ByVal fUpdateFS9APs As Boolean, ByRef strAPPath As String) As String
        Dim strRes As String, nT As Object, strT As String, strType As String
        Dim CmpnCode As String

        If strAPPath = "*" Then strAPPath = Application.StartupPath & "\Work\Airports_Last.txt"
        If Not My.Computer.FileSystem.FileExists(strAPPath) Then strAPPath = ""
        strRes = Trim(UCase(Mid(strAP, 1, InStr(strAP & " ", " ") - 1)))
        nT = Len(strRes)
        If strRes <> "?" And ((nT = 3) Or (nT = 4)) Then
            Dim strTmp2() As String

            strAP = GetAPListAirportByStr((strRes))
            If strAP = "" Then
                strTmp2 = MakeAPListItem(strRes, fUseMasterAPList)
                If strTmp2(4) <> "" Then
                    If fMessage Or fUpdateFS9APs Then
                        strT = strTmp2(2) 'the flag indicates that the APs are defined differently in FS9
                        If Len(strT) > 1 Then
                            Dim fConvert As Boolean

                            'If not converting, inform user that the APs are different and that he must use the FS9 flight plan as is
                            fConvert = False
                            If Not fUpdateFS9APs And fMessage Then fConvert = (MsgBox("""" & strRes & """ is a FS9 airport that has been renamed in FSX.  Would you like to use the FSX designation?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
                            If fConvert Or fUpdateFS9APs Then
                                xValidateAP = ValidateAP(strT, False, False, "")
                                Exit Function
                            End If
                        ElseIf fMessage And ((strT = "") Or (strTmp2(3) = "")) Then 'This means that the airport is either only available in FS9 or only available in FSX
                            strType = ""
                            If strT = "" Then
                                strType = "FSX"
                            Else
                                strType = "FS9"
                            End If
                            MsgBox("""" & strRes & """ is available only in " & strType & ".")
                        End If
                        If strTmp2(7) = "" And chkLocalTime.Checked() And fMessage Then MsgBox("No timezone information is available for this airport")
                    End If
                Else 'not found in AirportsList.dat
                    CmpnCode = GetCompanionAPData(strAPPath, strRes) 'see if the dest airport code is in the Companion Address Table
                    If fMessage Then 'Let the user know that the destination airport is not in AirportsList.dat
                        If CmpnCode <> "" Then
                            nT = MsgBox("Entered airport is not in ""AirportList.dat"" but has been found in the companion airports text file.  Would you like to add it to AirportsList.dat?", MsgBoxStyle.YesNoCancel)
                            If nT = MsgBoxResult.Cancel Then
                                Return ""
                            End If
                        Else
                            nT = MsgBox("Entered airport is not in ""AirportList.dat"".  Would you like to add it?", MsgBoxStyle.YesNo)
                        End If
                        If nT = MsgBoxResult.Yes Then
                            OpenEditAirportList(strAPPath, Mid(CmpnCode, 1, InStr(CmpnCode & ",", ",") - 1))
                            strAP = ValidateAP(strRes, False, fUpdateFS9APs, strAPPath)
                            fMessage = False
                        Else
                            If CmpnCode <> "" Then UpdateAPListItemFromText(CmpnCode)
                        End If
                    Else
                        If CmpnCode <> "" Then UpdateAPListItemFromText(CmpnCode)
                    End If
                End If
                strAP = GetAPListAirportByStr((strRes))
            End If
        ElseIf strRes = "" Or strRes = "?" Then
            strAP = ""
        Else
            MsgBox("Entered airport code is not valid.")
            strAP = "*"
        End If
        xValidateAP = strAP
    End Function

    ''' <summary>
    ''' Returns "HH:MM" for valid input, "" for blank input, and "" after a message box for invalid
    ''' input. A day prefix ("/") is always rejected here.
    ''' </summary>
    Private Function ValidateUserEnteredTime(ByVal strTime As String, _
    ByVal fArr As Boolean) As String
        Dim vH As Boolean, strTZ As String
        Dim nDP As Integer, strT As String, strOffset As String = ""

        strT = "Arrival time"
        If Not fArr Then strT = "Departure time"
        strTZ = "" 'indicates if there is an error
        vH = False
        strTime = Trim(strTime)
        If strTime <> "" Then
            vH = (InStr(strTime, "/") <> 0) 'Day prefix is not permitted in the editor
            If vH Then
                strTZ = "Day prefix is not permitted in the editor."
                MsgBox(strT & " is invalid.  " & strTZ)
                strTime = ""
            Else
                If fArr Then
                    ' For arrivals, a two-character offset is split off when the second-to-last
                    ' character is + or -. For "14:30+1" the offset is "+1" and "14:30" is
                    ' validated; strTime(nDP) indexes from zero.
                    nDP = Len(strTime) - 2 'Ends with "-" or "+"
                    If nDP >= 0 Then
                        If InStr("+-", strTime(nDP)) Then
                            strOffset = Mid(strTime, nDP + 1)
                            strTime = Mid(strTime, 1, nDP)
                        End If
                    End If
                End If
                If Not vH Then
                    strTime = ValidateDayTime(strTime)
                    If strTime <> "" Then
                        strTime = strTime & strOffset
                    Else
                        MsgBox(strT & " is invalid.  " & strTZ)
                        strTime = ""
                    End If
                End If
            End If
        End If
        ValidateUserEnteredTime = strTime
    End Function

    ''' <summary>
    ''' Parses an optional day prefix, then up to three digit groups of hours, minutes and optional
    ''' seconds. Seconds are checked but dropped from the result.
    ''' </summary>
    Private Function ValidateDayTime(ByVal strTime As String) As String
        Dim nP As Integer, nV As Integer, vErr As Boolean
        Dim nDP As Integer, vD As Object, nA(2) As Integer, nC As Integer

        vErr = False
        vD = GetDayPrefix(strTime)
        ' Removes the day prefix with the same "/" plus InStrRev trick used in SaveLeg.
        strTime = Trim(Mid(strTime, InStrRev("/" & strTime, "/")))
        If strTime <> "" Then
            nC = Len(strTime)
            nP = 0
            ' nDP ends as the index of the last group read, so "14:30" leaves nDP = 1.
            Do While nP < nC And nDP <= 2
                nV = 0
                Do While nV < 2 And nP + nV < nC
                    If InStr("0123456789", strTime(nP + nV)) Then
                        nV = nV + 1
                    Else
                        Exit Do
                    End If
                Loop
                ' The first group may have one digit, but later groups need two: "9:05" is valid,
                ' "9:5" is not.
                vErr = (nV = 0) Or ((nDP > 0) And (nV = 1))
                If vErr Then Exit Do
                nA(nDP) = Val(Mid(strTime, nP + 1, nV))
                nP += nV
                If nP = nC Then Exit Do
                ' One non-alphanumeric separator is skipped; digits run on directly, so "1430"
                ' parses as 14 and 30, while a letter makes the next group fail.
                If InStr("0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ", UCase(strTime(nP))) = 0 Then
                    nP += 1 'skip over separator
                End If
                nDP += 1
            Loop
        End If
        ' One or two separators are required, so "14" alone or four groups fail. A trailing
        ' separator, as in "14:30:", leaves the seconds at 0 and passes.
        If Not vErr And (nDP > 0) And (nDP < 3) And nA(0) < 24 And nA(1) < 60 And (((nDP = 1)) Or (nA(2) < 60)) Then
            strTime = Format(nA(0), "00") & ":" & Format(nA(1), "00")
            ' GetDayPrefix gives -1 when there is no prefix; otherwise the day is put back in
            ' front.
            If vD <> -1 Then strTime = Format(vD, "0") & "/" & strTime
        Else
            strTime = ""
        End If
        ValidateDayTime = strTime
    End Function
End Class
End Namespace
