' Validates flight-plan records and keeps the form's repeat-period radio buttons and day-of-week
' check boxes in step with per-leg day marker arrays. ValidateFP walks a split plan record, five
' header fields followed by six-field legs, and collects each problem as a CrLf-prefixed line in
' one message string; it also rewrites some leg fields in place. ValidateLevel, ValidateAltitude,
' StripSeconds and GetRepeatFromFP do the per-field checks for it. MakeUniqueList gathers missing
' aircraft and airport codes that UniqueListMsg later joins into one sentence. The day helpers
' translate between check boxes, a day index shifted by one when rbFSXDays is checked, and arrays
' of "|"-separated "  #" markers.
Namespace WindowsApplication1
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    '###### Output Tab ######

#Region "Output Tab"

#End Region

#Region "Flight Planning"

    ''' <summary>
    ''' Returns True when the time's day code agrees with the form's day selection, choosing the
    ''' rule from GetDOWFromChk: consolidated mode or -1 (no weekly repeat) forbids a code, -2 (no
    ''' day checked) requires one, and -3 (several checked) is refused. A day code is recognised by
    ''' "/" as the second character, as in "3/10:00", so strTime needs at least two characters. Each
    ''' failure shows exactly one MsgBox.
    ''' </summary>
    Private Function ValidateDay(ByVal strTime As String) As Boolean
        Dim strTemp As Object = False
        Dim nChk As Integer = GetDOWFromChk()
        Dim fCode As Boolean = (strTime(1) = "/")

        If (fConsolidate Or nChk = -1) Then
            strTemp = fCode
            If strTemp Then MsgBox("Day code is not required or permitted.")
        Else
            If fCode Then
                ' InStr gives 0 when the first character is not one of the digits 0 to 6.
                strTemp = (InStr("0123456", strTime(0)) = 0) 'Day code must be 0 through 6
                If strTemp Then
                    MsgBox("Day code is invalid.")
                Else
                    ' Val("3/10:00") reads 3 and stops at "/"; the nChk >= 0 term keeps -2 and -3
                    ' from being reported as a mismatch.
                    strTemp = (Val(strTime) <> nChk) And nChk >= 0  'Day code and selected dow differ
                    If strTemp Then MsgBox("Day code is different than selected day. Only one is required")
                End If
            Else
                strTemp = (nChk = -2)   'Day code required
                If strTemp Then
                    MsgBox("Either a day code or a day-of-week selection is required.")
                Else
                    strTemp = (nChk = -3)   'Only one day of week is permitted in hybrid mode
                    If strTemp Then MsgBox("Only one day of the week may be selected when not in consolidated-leg mode.")
                End If
            End If
        End If
        ' strTemp is True whenever a check above failed, so the result is inverted.
        Return Not strTemp
    End Function

    ''' <summary>
    ''' Returns "" when the trimmed text is present and Val of it lies in 0..1000 inclusive, for
    ''' example "350", and an error message otherwise.
    ''' </summary>
    Private Function ValidateAltitude(ByVal strAlt As String) As String
        Dim nAlt As Integer
        Dim msg As String = ""

        strAlt = Trim(strAlt)

        If (strAlt <> "") Then
            nAlt = Val(strAlt)
            If (nAlt < 0 Or nAlt > 1000) Then msg = "Altitude for this leg is invalid or unrealistic."
        Else
            msg = "Altitude is missing"
        End If
        Return (msg)
    End Function

    ''' <summary>
    ''' Returns "" for a percentage ending in "%" whose number is 1..100, e.g. "75%" gives Mid =
    ''' "75" and passes; "0%" and "75" are rejected.
    ''' </summary>
    Private Function ValidateLevel(ByVal strLevel As String) As String
        Dim nLevel As Integer
        Dim msg As String = ""

        strLevel = Trim(strLevel)

        If (strLevel <> "") Then
            nLevel = Len(strLevel)
            If (strLevel(nLevel - 1) <> "%") Then
                msg = "Activity level must end with """ & "%"""
            Else
                nLevel = Val(Mid(strLevel, 1, nLevel - 1))
                If (Not (nLevel > 0 And nLevel <= 100)) Then msg = "Activity level is not a valid percentage"
            End If
        Else
            msg = "Activity level is missing"
        End If
        Return (msg)
    End Function

    ''' <summary>
    ''' Returns "" when the record passes and otherwise one message with a line per problem,
    ''' prefixed "Line n" when nLine is not -1. Layout: fp(0) "AC#n", fp(1) registration, fp(2)
    ''' level, fp(3) repeat, fp(4) IFR/VFR, then legs of six from index 5: departure, arrival,
    ''' altitude, callsign type, flight number, airport. It may rewrite leg fields in fp and
    ''' strAPPath, and appends unknown codes to the lists passed in.
    ''' </summary>
    Friend Function ValidateFP(ByVal fp() As String, ByVal strCompile As String, ByRef alMissingACs As ArrayList, _
            ByRef alMissingAPs As ArrayList, ByVal fStripAt As Boolean, ByVal fAddAt As Boolean, ByVal nLine As Integer, _
            ByRef strAPPath As String, ByVal fTraffic As Boolean) As String
        Dim i, j, nOffset, nLeg As Integer
        Dim nDepart As Integer
        Dim nArrive As Integer
        Dim strAC As String
        Dim strTemp As String
        Dim fHasTNG, fPrevHasTNG As Boolean
        Dim ap() As String
        Dim nSegTime As Integer
        Dim nTotalTime As String
        Dim nPrevArriveTime As Integer
        Dim nRepeat As Integer
        Dim nMaxDuration As Integer
        Dim strAPPos() As String
        Dim dArrLong, dArrLat As Double
        Dim dDepLong, dDepLat As Double
        Dim strArrive As String
        Dim strTimeMark As String
        Dim defaultETEPeriod As String
        Dim fp_DepartTime As String
        Dim fp_ArriveTime As String
        Dim fp_ArrAirport As String
        Dim nDurationMin As Integer

        'Validate fp values. Also check AP and AC lists for inclusion

        Dim msg As String = ""

        'Set the departure time diff such that invalid arrival time (lower in total flight time) is always
        'detected. Add 'flight after 24-hour period' detection for the last leg if a repeat period is used.

        nPrevArriveTime = -1

        ' "*" selects the default companion airport file under the Work folder beside the
        ' executable.
        If strAPPath = "*" Then strAPPath = Application.StartupPath & "\Work\Airports_Last.txt"

        ' A blank path makes GetCompanionAPData return "" without opening anything.
        If Not My.Computer.FileSystem.FileExists(strAPPath) Then strAPPath = ""

        If fp(0).StartsWith("AC#") Then
            Dim nFPUB = fp.GetUpperBound(0)

            ' 5 + 6k fields give an upper bound of 4 + 6k, so (nFPUB - 4) must be a multiple of 6;
            ' the minimum bound of 16 means at least two legs.
            If nFPUB < 16 Or ((nFPUB - 5 + 1) Mod 6 <> 0) Then
                msg = "Invalid format"
            Else
                strAC = Trim(fp(0))
                If strAC = "" Then
                    msg = msg & vbCrLf & "No aircraft specified"
                Else
                    ' Mid from position 4 skips "AC#", so "AC#12" yields 12.
                    i = Val(Mid(strAC, 4))
                    If (i <= 0 Or i > 65535) Then
                        msg = msg & vbCrLf & "Aircraft reference numbers must be between 1 and 65535"
                    ElseIf (GetACListCount() > 0) And Not (AircraftInACListByRefNo(strAC)) Then
                        msg = msg & vbCrLf & "The specified aircraft is not in the Aircraft List"
                        If Not alMissingACs Is Nothing Then MakeUniqueList(alMissingACs, strAC)
                    End If
                End If

                strTemp = ValidateLevel(fp(2))
                If strTemp <> "" Then msg = msg & vbCrLf & strTemp

                ' Weekly repeat returns -1 and uses 10080 minutes; otherwise the window is repeat
                ' hours times 60, e.g. 12 gives 720.
                nRepeat = GetRepeatFromFP(fp(3))
                nMaxDuration = nRepeat * 60
                If nRepeat = -1 Then nMaxDuration = 10080

                If nRepeat = 0 Then
                    msg = msg & vbCrLf & "Flight frequency has not been specified or is invalid"
                End If

                strTemp = Trim(fp(4))
                If Not (strTemp = "IFR" Or strTemp = "VFR") Then
                    msg = msg & vbCrLf & "Invalid flight type.  It must be either ""IFR"" or ""VFR"""
                End If

                Dim nFromEndDay As Integer

                If (nRepeat = -1) Then
                    nFromEndDay = 720
                Else
                    nFromEndDay = (nRepeat * 30) 'Flight must end within 12 hours from start of repeat day to avoid lapsing
                End If

                'Get default ATC Callsign Base airport and speed then test each set for consistency and validity

                nTotalTime = 0
                Dim strFPATCBAP As String = ""
                nPrevArriveTime = 0

                ' The last leg's airport seeds strArrive, so the first leg is measured from it and
                ' each later leg from the one before.
                strArrive = fp(nFPUB)
                ' nSegTime holds the aircraft's cruise speed, which CalcDistanceAndDuration uses
                ' for the ETA check.
                nSegTime = Val(GetACCruiseSpeedByRefNo(fp(0)))
                nLeg = 1
                ReDim strAPPos(LEG_SIZE - 1)
                ap = Nothing
                j = 5
                fPrevHasTNG = False
                strTimeMark = "*"
                defaultETEPeriod = ""

                ' Only weekly plans swap times: when compiling, a time ending "00:00" has its
                ' final character replaced by "1", e.g. "2/00:00" becomes "2/00:01"; with fTraffic
                ' "00:01" becomes "00:00". Otherwise the mark "*" is just removed from the end.
                If nRepeat = -1 Then
                    If strCompile <> "" Then
                        strTimeMark = "00:00"
                        defaultETEPeriod = "1"
                    ElseIf fTraffic Then
                        strTimeMark = "00:01"
                        defaultETEPeriod = "0"
                    End If
                End If

                ' j indexes each leg's first field and steps by 6, so the last leg at nFPUB - 5 is
                ' still processed.
                While j < nFPUB
                    Dim strPrefix As String = vbCrLf & "Leg " & Format(nLeg, "00") & ": "
                    fp_ArrAirport = ""

                    'Airport code

                    strTemp = fp(j + 5)
                    If (strTemp = "") Then
                        msg = msg & strPrefix & "Departure airport missing"
                    Else
                        ap = GetAPListItemByStr(strTemp)

                        ' An entry without ap(4), the longitude later passed to MakeNumericPos, is
                        ' looked up again through ValidateAP, whose "*" result counts as invalid.
                        If ap Is Nothing OrElse ap(4) = "" Then
                            strTemp = ValidateAP(strTemp, False, False, "*")
                            If strTemp = "*" Then
                                msg = msg & strPrefix & "Departure airport ICA0 invalid"
                            Else
                                ap = GetAPListItemByStr(strTemp)
                            End If
                        End If

                        If Not ap Is Nothing Then
                            fp_ArrAirport = ap(0)

                            If (ap(4) = "") Then
                                msg = msg & strPrefix & "No data available on airport """ & fp_ArrAirport & """"
                                If Not (alMissingAPs Is Nothing) Then MakeUniqueList(alMissingAPs, fp_ArrAirport)
                            Else
                                ' An empty ap(7) with ap(1) = "*" marks data taken from the
                                ' companion file; an empty ap(1) means no country or city.
                                If (ap(7) = "") Then
                                    If (ap(1) = "*") Then
                                        If Not alMissingAPs Is Nothing Then MakeUniqueList(alMissingAPs, fp_ArrAirport)
                                        msg = msg & strPrefix & "Airport """ & fp_ArrAirport & """ not known to system. Limited data retrieved from companion airport file"
                                    ElseIf (ap(1) = "") Then
                                        msg = msg & strPrefix & "No country/city data available for airport """ & fp_ArrAirport & """"
                                    End If
                                End If

                                If strCompile <> "" Then
                                    ' For an FSX compile with no ap(3), a usable ap(2) value is
                                    ' written back into the leg's airport field as its substitute.
                                    If strCompile = "FSX" And (ap(3) = "") Then
                                        strTemp = ap(2)
                                        If (Len(strTemp) > 1) Then
                                            fp(j + 5) = strTemp
                                            msg = msg & strPrefix & "FS9 airport " & fp_ArrAirport & " will be replaced with """ & strTemp & """ for FSX"
                                        Else
                                            msg = msg & strPrefix & "Airport " & fp_ArrAirport & " available only in FS9"
                                        End If
                                    ElseIf strCompile = "FS9" And (ap(2) = "") Then
                                        msg = msg & strPrefix & "Airport " & fp_ArrAirport & " available only in FSX"
                                    End If
                                End If
                            End If
                        End If
                    End If

                    'Departure Time

                    nDepart = -1

                    fp_DepartTime = Trim(fp(j + 0))
                    fp_ArriveTime = fp_DepartTime
                    If (fp_DepartTime = "") Then
                        msg = msg & strPrefix & "Departure time missing"
                    Else
                        ' Exactly eight characters after the "/" (or in total when there is no
                        ' "/") means hh:mm:ss, so seconds are stripped.
                        If (Len(fp_DepartTime) = (InStr(fp_DepartTime, "/") + 8)) Then fp_DepartTime = StripSeconds(fp_DepartTime, nRepeat)
                        If ValidateDayTime(fp_DepartTime) = "" Then
                            msg = msg & strPrefix & "Invalid departure time"
                        Else
                            If fp_DepartTime.EndsWith(strTimeMark) Then fp_DepartTime = Mid(fp_DepartTime, 1, Len(fp_DepartTime) - 1) & defaultETEPeriod
                            ' fp_ArriveTime still holds the original departure text here, so fp is
                            ' rewritten only when stripping or the time-mark swap changed it.
                            If fp_DepartTime <> fp_ArriveTime Then fp(j + 0) = fp_DepartTime 'Replace the value that was stripped earlier
                            nDepart = TimeValue(fp_DepartTime, nRepeat)
                        End If
                    End If

                    'Arrival Time
                    'May start with "@"

                    fHasTNG = False
                    nArrive = -1

                    ' Prefixes are counted in nOffset: "@" adds 1 and "TNG" adds 3, so "@TNG10:45"
                    ' gives 4 and leaves "10:45" to parse.
                    strTemp = Trim(fp(j + 1))
                    If (strTemp <> "") Then
                        nOffset = 0
                        If (strTemp.StartsWith("@")) Then
                            If fStripAt Then
                                strTemp = Mid(strTemp, 2)
                                fp(j + 1) = strTemp 'Replace the value that was stripped earlier
                            Else
                                nOffset = 1
                            End If
                        End If
                        If (strTemp.StartsWith("TNG")) Then
                            fHasTNG = True
                            nOffset = nOffset + 3
                        End If

                        If nOffset = 0 Then
                            ' fAddAt adds "@" only when neither prefix was present, and the new
                            ' offset keeps it when the field is rebuilt below.
                            If fAddAt Then
                                fp(j + 1) = "@" & strTemp
                                nOffset = 1
                            End If
                        Else
                            strTemp = Mid(strTemp, nOffset + 1)
                        End If

                        fp_ArriveTime = strTemp
                        If (Len(strTemp) = (InStr(strTemp, "/") + 8)) Then strTemp = StripSeconds(strTemp, nRepeat)

                        If ValidateDayTime(strTemp) = "" Then
                            msg = msg & strPrefix & "Invalid arrival time"
                        Else
                            If (strTemp.EndsWith(strTimeMark)) Then strTemp = Mid(strTemp, 1, Len(strTemp) - 1) & defaultETEPeriod
                            ' Rebuilding keeps the first nOffset characters, the prefixes, in
                            ' front of the changed time.
                            If strTemp <> fp_ArriveTime Then fp(j + 1) = Mid(fp(j + 1), 1, nOffset) & strTemp
                            nArrive = TimeValue(strTemp, nRepeat)
                        End If
                    End If

                    'This test compares fp arrival time against calculated ETA

                    If (strCompile <> "") Then
                        ' With only "@" (nOffset 1) in raw mode, a given arrival more than 35
                        ' minutes past departure plus the computed duration is flagged; e.g. 600 +
                        ' 90 against an arrival of 730 leaves 40.
                        If fCompileRaw And (Not (nDepart = -1 Or nArrive = -1) And (nOffset = 1)) Then
                            nDurationMin = TimeValue(CalcDistanceAndDuration(strArrive, fp_ArrAirport, nSegTime, "", nRepeat)(1), nRepeat)
                            If (nArrive - nDepart - nDurationMin) > 35 Then
                                msg = msg & strPrefix & "User-specified arrival time >> calculated ETA. Use ""Standard"" compile mode to ensure AI arrives."
                            End If
                        ElseIf (Not fCompileRaw) And (nOffset > 1) AndAlso Not ap Is Nothing Then
                            'Touch and Go

                            dArrLong = MakeNumericPos(ap(4))
                            dArrLat = MakeNumericPos(ap(5))
                            ' When no position is found for the previous airport, the short-haul
                            ' check is skipped.
                            If GetAPPosData(strArrive, dDepLong, dDepLat) Then
                                If Not (IsShortHaul(dDepLong, dDepLat, dArrLong, dArrLat)) Then
                                    msg = msg & strPrefix & "Calls for TNG operation at a distant airport. Use ""Raw"" compile mode to ensure TNGs occur."
                                End If
                            End If
                        End If
                    End If

                    If nDepart <> -1 Then
                        ' With an hourly repeat, both times must fall inside the window of
                        ' nMaxDuration minutes.
                        If nRepeat > 0 And Not (nArrive = -1) And (nDepart >= nMaxDuration Or nArrive >= nMaxDuration) Then
                            msg = msg & strPrefix & "Departure and/or arrival times are invalid for the selected repeat period"
                        ElseIf (Not (nPrevArriveTime = -1)) And Not CheckTime2Later(nPrevArriveTime, nDepart, nRepeat) Then
                            msg = msg & strPrefix & "Departure scheduled before arrival time of previous leg"
                        ElseIf nArrive < nDepart Then
                            nTotalTime = nTotalTime - nMaxDuration
                        End If
                    End If

                    strTemp = ValidateAltitude(fp(j + 2))
                    If strTemp <> "" Then msg = msg & vbCrLf & strTemp

                    strTemp = UCase(Trim(fp(j + 3)))
                    If strTemp = "F" Then
                        If Trim(fp(j + 4)) = "" Then
                            msg = msg & strPrefix & "ATC Callsign field is ""F"" but no flight number is specified"
                        End If
                    ElseIf strTemp = "R" Then
                        If Trim(fp(1)) = "" Then
                            msg = msg & strPrefix & "ATC Callsign field is ""R"" but no aircraft registration number is specified"
                        End If
                    Else
                        msg = msg & strPrefix & "ATC callsign field must be either ""F"" or ""R"""
                    End If

                    ' The first leg's departure becomes the baseline; after a wrap the value is
                    ' negative and is not reset.
                    If nTotalTime = 0 Then nTotalTime = nDepart

                    nPrevArriveTime = nArrive
                    strArrive = fp_ArrAirport
                    fPrevHasTNG = fHasTNG
                    j = j + 6
                    nLeg = nLeg + 1
                End While

                If nRepeat = -1 Then
                    nMaxDuration = 10080 'Weekly repeat 60 * 24 * 7
                End If
                ' Example with a 24-hour repeat: departure 1200 with one wrap gives 1200 - 1440 =
                ' -240; a final arrival of 1300 gives -140; -240 < -140, so the plan spans 1540
                ' minutes and is rejected.
                If (nTotalTime < (nPrevArriveTime - nMaxDuration)) Then
                    msg = msg & vbCrLf & "The total duration of this flight plan exceeds the selected repeat period"
                End If
            End If
        Else
            strTemp = Trim(fp(0))
            ' Records not starting with "AC#" pass only when blank or a ";" or "//" comment.
            If Not (strTemp = "" Or strTemp.StartsWith(";") Or strTemp.StartsWith("//")) Then msg = "Invalid format"
        End If

        If (msg <> "") Then
            If (nLine <> -1) Then
                ' Each problem already starts with CrLf, so the line label sits on its own line
                ' above them.
                msg = "Line " & nLine & msg
            Else
                'Dump the CrLf at beginning of msg
                msg = Mid(msg, 3)
            End If
        End If

        Return (msg)
    End Function

    ''' <summary>
    ''' Returns the first line of the companion file that starts with the code and a comma, or ""
    ''' when the path is blank or no line matches; the file is read from the top on each call.
    ''' </summary>
    Private Function GetCompanionAPData(ByRef strAPPath As String, ByRef strAP As String) As String
        Dim strLine As String = ""
        Dim sr As System.IO.StreamReader

        If (strAPPath <> "") Then
            sr = My.Computer.FileSystem.OpenTextFileReader(strAPPath, System.Text.Encoding.ASCII)
            While Not sr.EndOfStream
                strLine = sr.ReadLine()
                If strLine.StartsWith(strAP & ",") Then
                    Exit While
                Else
                    strLine = ""
                End If
            End While
            sr.Close()
        End If
        Return (strLine)
    End Function

    ''' <summary>
    ''' Removes the trailing ":ss" from times longer than five characters and returns shorter text
    ''' unchanged.
    ''' </summary>
    Private Function StripSeconds(ByVal strTime As String, ByVal nRepeat As Integer) As String
        Dim n, nLen As Integer
        Dim c As Char
        Dim nFrom As Integer

        nFrom = 0
        nLen = Len(strTime)

        If nLen > (nFrom + 5) Then
            ' Prefixing ":" shifts InStrRev by one, so the result used as a zero-based index lands
            ' on the first seconds digit: in "10:30:45" it picks "4". The added space keeps the
            ' index in range when the text ends with ":".
            c = (strTime & " ")(InStrRev(":" & strTime, ":") - 1)
            ' A first seconds digit of 3 to 5 (30 to 59 seconds) sends the time, minus its last
            ' three characters, through AdjustTime; otherwise "10:30:15" simply becomes "10:30".
            n = InStr("345", c)
            If (n <> 0) Then
                'Seconds were specified and must be removed
                Return Mid(strTime, 1, nFrom) & AdjustTime(Mid(strTime, nFrom + 1, nLen - nFrom - 3), 1, -2, nRepeat)
            Else
                'Seconds assumed to be ":00" so simply delete last three characters
                Return Mid(strTime, 1, nLen - 3)
            End If
        End If
        Return (strTime)
    End Function

    ''' <summary>
    ''' Stores items with a trailing space and returns True only when the item was not already
    ''' present and was added; readers must Trim the entries.
    ''' </summary>
    Friend Function MakeUniqueList(ByRef list As ArrayList, ByVal strItem As String) As Boolean
        Dim i As Integer

        strItem = strItem & " "
        i = list.Count - 1

        While i >= 0
            If list(i) = strItem Then Exit While
            i -= 1
        End While

        If (i < 0) Then list.Add(strItem)
        Return (i < 0)

    End Function

    ''' <summary>
    ''' Sorts the list in place and joins it as "A, B and C"; the leading ", " is cut by Mid from 3,
    ''' so one item yields just "A" and an empty list yields "".
    ''' </summary>
    Friend Function UniqueListMsg(ByRef list As ArrayList) As String
        Dim lm As String = ""
        Dim n As Integer = list.Count - 1

        If n >= 0 Then
            Dim i As Integer
            Dim s As String = ""

            list.Sort()

            For i = 0 To n
                If (n > 0 And i = n) Then
                    s = " and "
                Else
                    s = ", "
                End If
                lm = lm & s & Trim(list(i))
            Next
        End If
        Return (Mid(lm, 3))
    End Function

    'Add a string to a diagnostic message using a standardized header

    Friend Sub AddToMessage(ByRef strAdd As String, ByRef strMsg As String, ByRef strHeader As String, ByVal fAddToBottom As Boolean)
        ' Each block begins with a blank line and an optional header line; OutputLongMsg relies on
        ' that leading pair of CrLfs.
        Dim strTemp As String = vbCrLf & vbCrLf

        If strHeader <> "" Then strTemp = strTemp & strHeader & vbCrLf
        strTemp = strTemp & strAdd
        If fAddToBottom Then
            strMsg = strMsg & strTemp
        Else
            strMsg = strTemp & strMsg
        End If
    End Sub

    'Output a string using msgbox. If string is >n lines, use an alternate method.

    Friend Sub OutputLongMsg(ByRef strMsg As String, ByRef strTitle As String)
        Const nLine As Integer = 5

        ' Mid from position 5 skips the leading CrLf pair; another blank line after it means more
        ' than one block, so the text goes to Work\Message.txt.
        If InStr(Mid(strMsg, nLine), vbCrLf & vbCrLf) <> 0 Then
            Dim strFile As String = Application.StartupPath & "\Work\Message.txt"

            My.Computer.FileSystem.WriteAllText(strFile, strTitle, False)
            My.Computer.FileSystem.WriteAllText(strFile, strMsg, True)
            Beep()
            Dim p As New Process
            p.EnableRaisingEvents = True
            ' Starting the text file itself opens it in whatever program the shell associates with
            ' it.
            p.StartInfo.FileName = strFile
            p.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            p.Start()
        Else
            ' A single block is shown in a MsgBox without its leading CrLf pair; anything of four
            ' characters or fewer shows nothing.
            If Len(strMsg) > nLine Then MsgBox(Mid(strMsg, nLine))
        End If

    End Sub

    ''' <summary>
    ''' "W" or "w" as the first character means weekly (-1); otherwise the value must divide 24
    ''' evenly (1, 2, 3, 4, 6, 8, 12 or 24), or 0 is returned. strRepeat must not be empty.
    ''' </summary>
    Friend Function GetRepeatFromFP(ByVal strRepeat As String) As Integer
        Dim nRet As Integer

        If InStr("Ww", strRepeat(0)) <> 0 Then
            nRet = -1
        Else
            nRet = Val(Trim(strRepeat))
            If nRet < 1 OrElse 24 Mod nRet <> 0 Then nRet = 0
        End If
        Return (nRet)
    End Function

    Private Function ChkRepeat(ByVal fCheck As Boolean, ByVal nRepeat As Integer) As Object
        ' -1 and -2 pass because 24 Mod a negative divisor is 0 here; 0 is caught before Mod runs
        ' because of OrElse.
        Dim fInvalid As Boolean = nRepeat < -2 Or nRepeat = 0 Or nRepeat > 24 OrElse Not (24 Mod nRepeat = 0)

        If Not fInvalid Then
            ' -2 applies fCheck to every button; any other valid value touches only the matching
            ' button.
            If nRepeat = -1 Or nRepeat = -2 Then rbWeek.Checked = fCheck
            If nRepeat = 24 Or nRepeat = -2 Then rb24Hr.Checked = fCheck
            If nRepeat = 12 Or nRepeat = -2 Then rb12Hr.Checked = fCheck
            If nRepeat = 8 Or nRepeat = -2 Then rb8Hr.Checked = fCheck
            If nRepeat = 6 Or nRepeat = -2 Then rb6Hr.Checked = fCheck
            If nRepeat = 4 Or nRepeat = -2 Then rb4Hr.Checked = fCheck
            If nRepeat = 2 Or nRepeat = -2 Then rb2Hr.Checked = fCheck
            If nRepeat = 1 Or nRepeat = -2 Then rb1Hr.Checked = fCheck
        End If
        Return Not fInvalid
    End Function

    ''' <summary>
    ''' The first checked button in this order wins; 0 means none is checked.
    ''' </summary>
    Private Function GetRepeatFromChk() As Integer
        If rbWeek.Checked Then Return -1
        If rb1Hr.Checked Then Return 1
        If rb2Hr.Checked Then Return 2
        If rb4Hr.Checked Then Return 4
        If rb6Hr.Checked Then Return 6
        If rb8Hr.Checked Then Return 8
        If rb12Hr.Checked Then Return 12
        If rb24Hr.Checked Then Return 24
        Return 0
    End Function

    Private Function GetDOWFromChk() As Integer
        Dim fChecked As Boolean
        Dim nDOW As Integer = -2

        If rbWeek.Checked Then
            For nDay As Integer = 0 To 6
                Select Case nDay
                    Case 0
                        fChecked = chkSun.Checked
                    Case 1
                        fChecked = chkMon.Checked
                    Case 2
                        fChecked = chkTue.Checked
                    Case 3
                        fChecked = chkWed.Checked
                    Case 4
                        fChecked = chkThu.Checked
                    Case 5
                        fChecked = chkFri.Checked
                    Case 6
                        fChecked = chkSat.Checked
                End Select
                If fChecked And nDOW = -2 Then
                    ' CInt(True) is -1, so with rbFSXDays checked Monday becomes 0 and Sunday
                    ' becomes -1, which wraps to 6.
                    nDOW = nDay + CInt(rbFSXDays.Checked)
                    If nDOW < 0 Then nDOW = 6
                ElseIf fChecked Then
                    ' A second checked day returns -3 at once.
                    nDOW = -3
                    Exit For
                End If
            Next
        Else
            nDOW = -1
        End If
        Return nDOW
    End Function

    Private Sub ChkDOWFromDay(ByVal fCheck As Boolean, ByVal nDay As Integer)
        If nDay <> -1 Then
            ' Undoes the shift in GetDOWFromChk: with FSX days, 6 becomes 7 and wraps to 0
            ' (Sunday); -1 sets every box.
            nDay = nDay - CInt(rbFSXDays.Checked)
            If nDay > 6 Then nDay = 0
        End If

        If nDay = 0 Or nDay = -1 Then chkSun.Checked = fCheck
        If nDay = 1 Or nDay = -1 Then chkMon.Checked = fCheck
        If nDay = 2 Or nDay = -1 Then chkTue.Checked = fCheck
        If nDay = 3 Or nDay = -1 Then chkWed.Checked = fCheck
        If nDay = 4 Or nDay = -1 Then chkThu.Checked = fCheck
        If nDay = 5 Or nDay = -1 Then chkFri.Checked = fCheck
        If nDay = 6 Or nDay = -1 Then chkSat.Checked = fCheck
    End Sub

    ''' <summary>
    ''' Fills seven entries from nDOWStart: "" for the first and "|" for the rest, with "  #"
    ''' appended on the day named by the code, or on every day when there is no code. Strings of one
    ''' character or less leave dow unchanged, and writing stops at the array's end.
    ''' </summary>
    Public Sub LegDOWFromDayTime(ByRef dow() As String, ByVal nDOWStart As Integer, ByVal strDayTime As String)
        If Len(strDayTime) > 1 Then
            Dim i, nDay As Integer

            If strDayTime(1) = "/" Then
                ' The day code is converted to the Sunday-based index that i counts in.
                nDay = Val(strDayTime) - CInt(rbFSXDays.Checked)
                If nDay > 6 Then nDay = 0
            Else
                nDay = -1
            End If

            i = 0
            While (nDOWStart + i) <= dow.GetUpperBound(0) And i <= 6
                Dim strSep As String
                If i = 0 Then
                    strSep = ""
                Else
                    strSep = "|"
                End If
                If nDay = -1 Or i = nDay Then strSep = strSep & "  #"
                dow(nDOWStart + i) = strSep
                i += 1
            End While
        End If
    End Sub

    Private Sub ChkFromLegDOW(ByVal dow() As String)
        Dim i As Integer = 0

        ' Reads markers from index 7 on; Mid from 2 skips the separator, so only "  #" counts as
        ' marked. The FSX shift here and the reverse shift in ChkDOWFromDay cancel, so entry i
        ' sets or clears box i.
        While (7 + i) <= dow.GetUpperBound(0) And i <= 6
            Dim nDay As Integer = i + CInt(rbFSXDays.Checked)
            If nDay < 0 Then nDay = 6
            ChkDOWFromDay(Not (Trim(Mid(dow(7 + i), 2)) = ""), nDay)
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' Writes the same marker layout from the check boxes; when weekly repeat is off every day is
    ''' marked. Returns True if any day was marked.
    ''' </summary>
    Public Function LegDOWFromChk(ByRef dow() As String, ByVal nDOWStart As Integer) As Boolean
        Dim fChecked As Boolean
        Dim fAny As Boolean = False
        Dim i As Integer = 0

        While (nDOWStart + i) <= dow.GetUpperBound(0) And i <= 6
            Dim strSep As String = "|"
            Select Case i
                Case 0
                    strSep = ""
                    fChecked = chkSun.Checked
                Case 1
                    fChecked = chkMon.Checked
                Case 2
                    fChecked = chkTue.Checked
                Case 3
                    fChecked = chkWed.Checked
                Case 4
                    fChecked = chkThu.Checked
                Case 5
                    fChecked = chkFri.Checked
                Case 6
                    fChecked = chkSat.Checked
            End Select
            If fChecked Or Not rbWeek.Checked Then
                strSep = strSep & "  #"
                fAny = True
            End If
            dow(nDOWStart + i) = strSep
            i += 1
        End While
        Return fAny
    End Function

    ''' <summary>
    ''' Merges the marks of dow_ into dow without clearing any, and returns True when some day is
    ''' marked in both. Only indexes within both arrays are examined.
    ''' </summary>
    Public Function CombineLegDOW(ByRef dow() As String, ByRef dow_() As String, ByVal nDOWStart As Integer) As Boolean
        Dim fDay, fDay_ As Boolean
        Dim i As Integer = 0
        Dim fOverlap As Object = False

        While ((nDOWStart + i) <= dow.GetUpperBound(0) And (nDOWStart + i) <= dow_.GetUpperBound(0)) And i <= 6
            Dim strSep As String
            If i = 0 Then
                strSep = ""
            Else
                strSep = "|"
            End If
            fDay = Not (Trim(Mid(dow(nDOWStart + i), 2)) = "")
            fDay_ = Not (Trim(Mid(dow_(nDOWStart + i), 2)) = "")
            If fDay And fDay_ Then fOverlap = True
            If fDay Or fDay_ Then dow(nDOWStart + i) = strSep & "  #"
            i += 1
        End While
        Return fOverlap
    End Function

#End Region   'Flight Planning

End Class
End Namespace
