' Validates a flight plan record and its legs, collecting readable problems into one message
' string, and keeps sorted unique lists of missing aircraft and airports for later reporting. Time
' helpers convert time strings to minute values tied to a repeat period, apply time-zone offsets,
' and format times and rotated day-of-week grids. Other helpers move repeat-period radio buttons
' and weekday checkboxes to and from integer codes. Handlers for the flight plan and leg list
' buttons sit on top of these. Warning-level messages throughout are dropped while
' mnuFile_SuppressWarnings is checked, but hard errors are still reported.
Imports System.IO
Imports System.Text

Namespace AI_Flight_Planner
Partial Public Class FlightPlanner
    Inherits Form

#Region "Generic Form and List Functions"

    '=========================================================================================================================
    ' Validation
    '=========================================================================================================================

#Region "Validation"


    ''' <summary>
    ''' Returns True only when no message at all was produced, warnings included, and appends any
    ''' messages to sMsg. fp.Valid is narrower: it is cleared only by base-data errors, an empty leg
    ''' list, a missing destination or an unknown airport. An empty sCompile skips every
    ''' compile-target check. Either missing-item list may be Nothing, in which case nothing is
    ''' collected for it.
    ''' </summary>
    Friend Function ValidateFP(ByVal fp As FPListItem, ByRef sMsg As String, ByVal sCompile As String, ByRef listMissingACs As List(Of String), _
            ByRef listMissingAPs As List(Of String), ByRef sAPPath As String, ByVal bSetUserETAFlag As Boolean) As Boolean
        Dim leg As FPListItem.Leg
        Dim fp_ As DDE = New DDE
        Dim nValue, ndep_, nLF, i0, narr_, n, nDep, nArr As Integer
        Dim data(APLIST_SIZE - 1) As String
        Dim CSpd As Integer = -1
        Dim bTNG, bTNG_ As Boolean
        Dim sMsg_, sError, dep, dep_ As String
        ' Messages are gathered here and added to the caller's sMsg only at the end, so the result
        ' test at the end sees only this plan's messages.
        Dim sMsg0 As String = ""
        Dim nlegs As Integer = 0

#Region "   Start up and test of base flight plan data"

        ' "*" selects the default airport file under the Work folder; sAPPath is ByRef, so the
        ' caller receives the resolved path.
        If sAPPath = "*" Then
            sAPPath = System.Windows.Forms.Application.StartupPath & "\Work\Airports_Last.txt"
        End If
        ' A path to a file that does not exist is cleared, so later readers of sAPPath treat it as
        ' having no file.
        If Not My.Computer.FileSystem.FileExists(sAPPath) Then sAPPath = ""

        nValue = fp.ACRefNo
        ' A negative aircraft reference skips validation completely and leaves sMsg untouched.
        If nValue < 0 Then Return True
        If nValue = 0 Then
            sMsg0 = sMsg0 & vbCrLf & "Aircraft reference number missing or invalid"
        ElseIf nValue > 65535 Then
            sMsg0 = sMsg0 & vbCrLf & "Aircraft reference numbers must be between 1 and 65535"
        ElseIf cbAC.Items.Count > 0 AndAlso GetListIndexByRefNo_AC(fp.ACRefNo) = -1 Then
            sMsg0 = sMsg0 & vbCrLf & "The specified aircraft is not in the Aircraft List"
            If listMissingACs IsNot Nothing Then
                MakeUniqueList(listMissingACs, nValue)
            End If
        End If

        sError = ValidateACReg(fp.ACReg)
        If sError <> "" Then sMsg0 &= vbCrLf & sError
        sError = ValidateLevel(fp.Level)
        If sError <> "" Then sMsg0 &= vbCrLf & sError

        If fp.Repeat <= 0 Then sMsg0 = sMsg0 & vbCrLf & "Invalid repeat period"

        nLF = If(fp.Repeat = ONEWEEK, 720, fp.Repeat \ 2)
        ' This snapshot covers only the base-data checks above; the IFR check below adds a message
        ' but cannot clear Valid.
        fp.Valid = sMsg0 = ""

        If fp.IFR = -1 AndAlso Not mnuFile_SuppressWarnings.Checked Then
            sMsg0 = sMsg0 & vbCrLf & "Invalid IFR/VFR indicator"
        End If


        ' The cruise speed is used only by the raw-compile ETA check inside the leg loop.
        CSpd = GetCruiseSpeedByRefNo_AC(fp.ACRefNo) '** Get aircraft data
        n = fp.Legs.Count
        nlegs += n
        If n <= 0 Then
            sMsg0 = sMsg0 & vbCrLf & "This flight plan has no leg data"
            fp.Valid = False
        Else
            '** Perform base data and leg data validation checks
            leg = fp.Legs(n - 1)
            bTNG = leg.TNG
            dep = leg.Dest_ICAO
            nArr = leg.ArrTime - fp.Repeat
            nDep = leg.DepTime
            For i0 = 0 To n - 1
                '** Do independent data validation checks
                sMsg_ = vbCrLf & "Leg " & Format(i0 + 1, "00") & ": "
                leg = fp.Legs(i0)
                dep_ = leg.Dest_ICAO
                If dep_ = "" Then
                    sMsg0 = sMsg0 & sMsg_ & "Destination airport missing"
                    fp.Valid = False
                Else
                    ' A result of "*" marks a code that ValidateAirport could not resolve; any
                    ' other result is the designator passed to GetAirportDataByDes.
                    sError = ValidateAirport(dep_, False, False, "*")

                    If sError = "*" Then
                        '** Unknown ICAO code
                        If GetListIndexByICAO_AP(dep_) = -1 Then
                            fp.Valid = False
                            sMsg0 = sMsg0 & sMsg_ & "Destination airport unknown"
                        ElseIf Not mnuFile_SuppressWarnings.Checked Then
                            sMsg0 = sMsg0 & sMsg_ & "Destination airport ICA0 invalid"
                        End If
                    Else
                        data = GetAirportDataByDes(sError)
                        ' From here dep_ holds the code taken from the airport data, and that code
                        ' is used in messages, in the missing-airport list and in the same-airport
                        ' test.
                        dep_ = data(9)
                        ' Slot 4 of the airport data being empty is treated as having no data on
                        ' that airport.
                        If data(4) = "" Then
                            If Not mnuFile_SuppressWarnings.Checked Then
                                sMsg0 = sMsg0 & sMsg_ & "No data available on airport """ & dep_ & """"
                            End If
                            If Not listMissingAPs Is Nothing Then
                                MakeUniqueList(listMissingAPs, dep_)
                            End If
                        ElseIf sCompile <> "" Then
                            ' For the "FSX" target, an empty slot 8 means the airport is not
                            ' available there; if slot 7 holds a code longer than one character,
                            ' the leg's destination ICAO and IATA codes are rewritten to that
                            ' replacement.
                            If sCompile = "FSX" AndAlso data(8) = "" Then
                                sError = data(7)
                                If sError.Length > 1 Then
                                    leg.Dest_ICAO = sError
                                    leg.Dest_IATA = data(APLIST_IATA)
                                    If Not mnuFile_SuppressWarnings.Checked Then
                                        sMsg0 = sMsg0 & sMsg_ & "FS9 airport " & dep_ & " will be replaced with """ & sError & """ for FSX"
                                    End If
                                ElseIf Not mnuFile_SuppressWarnings.Checked Then
                                    sMsg0 = sMsg0 & sMsg_ & "Airport " & dep_ & " available only in FS9"
                                End If
                            ElseIf sCompile = "FS9" AndAlso data(7) = "" Then
                                If Not mnuFile_SuppressWarnings.Checked Then
                                    sMsg0 = sMsg0 & sMsg_ & "Airport " & dep_ & " available only in FSX"
                                End If
                            End If
                        End If
                    End If
                End If


                '** Check for a "wrong" repeat period assignment and adjust
                If fp.Repeat < ONEDAY AndAlso fp.Repeat > 0 Then
                    ' For repeat periods shorter than a day, leg times are folded into one period
                    ' (repeat 240, departure 1000 gives 40).
                    leg.DepTime = leg.DepTime Mod fp.Repeat
                    leg.ArrTime = leg.ArrTime Mod fp.Repeat
                End If
                ndep_ = leg.DepTime
                narr_ = leg.ArrTime

                ' A missing time skips every leg-to-leg timing check. The flight number, altitude
                ' and callsign checks below still run.
                If ndep_ = INVALID_TIME Or narr_ = INVALID_TIME Then
                    If Not mnuFile_SuppressWarnings.Checked Then
                        '** Missing departure or arrival time
                        If ndep_ = INVALID_TIME Then sMsg0 = sMsg0 & sMsg_ & "Departure time missing or invalid"
                        If narr_ = INVALID_TIME Then sMsg0 = sMsg0 & sMsg_ & "Arrival time missing or invalid"
                    End If
                Else
                    ' The first leg's valid departure marks the start of the cycle for the
                    ' total-duration check after the loop.
                    If i0 = 0 Then nDep = ndep_
                    bTNG_ = leg.TNG

                    '** Perform leg-to-leg validation checks
                    If sCompile <> "" Then
                        If bCompileRaw Then
                            ' In raw compile mode, warns when the scheduled block time exceeds the
                            ' duration computed from the previous destination to this one by more
                            ' than 35.
                            If Not mnuFile_SuppressWarnings.Checked AndAlso narr_ - ndep_ - CalcDDE(dep, dep_, CSpd, leg.DepTime).Duration > 35 Then
                                sMsg0 = sMsg0 & sMsg_ & "User-specified arrival time >> calculated ETA. " & _
                                    "Use ""Standard"" compile mode to ensure AI arrives."
                            End If
                        End If
                    End If

                    If Not mnuFile_SuppressWarnings.Checked Then
                        ' Uses floating division, so an odd repeat is halved exactly; with repeat
                        ' 720, a duration of 360 already warns.
                        If fp.Repeat > 0 AndAlso leg.Duration >= (fp.Repeat / 2) Then
                            '** Leg duration exceeds half repeat period - AI could be temporarily unavailable
                            sMsg0 = sMsg0 & sMsg_ & "Leg duration exceeds half the repeat period.  Flight unable to return within repeat period"
                        Else
                            ' Departures must fall inside one period and arrivals inside two
                            ' (repeat 720: arrival 1500 is at least 1440 and warns).
                            If fp.Repeat > 0 AndAlso (ndep_ >= fp.Repeat OrElse narr_ >= fp.Repeat + fp.Repeat) Then '** Dep/arr times are inconsistent with repeat period
                                sMsg0 = sMsg0 & sMsg_ & "Departure and/or arrival time is/are invalid for the selected repeat period"
                                GoTo NextLeg
                            ElseIf nArr <> -1 AndAlso Not CheckTime2Later(nArr, ndep_, fp.Repeat, bTNG) Then
                                '** Departure too soon after arrival OR invalid arrival time
                                sMsg0 = sMsg0 & sMsg_ & "Departure scheduled before or very close to arrival time of previous leg"
                            End If
                        End If
                    End If
                End If
NextLeg:
                '** Check leg data
                sError = ValidateFN(leg.FN)
                If sError <> "" Then sMsg0 &= sMsg_ & sError
                sError = ValidateAltitude(leg.Alt)
                If sError <> "" Then sMsg0 &= sMsg_ & sError

                If Not mnuFile_SuppressWarnings.Checked Then
                    ' A positive UseFN needs a flight number and zero needs a registration, as the
                    ' messages state; negative values are not checked.
                    If leg.UseFN > 0 Then
                        If leg.FN = 0 Then sMsg0 = sMsg0 & sMsg_ & "ATC Callsign field is ""F"" but no flight number is specified"
                    ElseIf leg.UseFN = 0 Then
                        If fp.ACReg = "" AndAlso Not mnuFile_SuppressWarnings.Checked Then
                            sMsg0 = sMsg0 & sMsg_ & "ATC Callsign field is ""R"" but no aircraft regisation number is specified"
                        End If
                    End If
                    ' Same departure and destination is accepted when either this leg or the
                    ' previous leg has TNG set.
                    If dep_ = dep Then
                        If Not (bTNG_ Or bTNG) Then sMsg0 = sMsg0 & sMsg_ & "Same departure and destination airport"
                    End If
                End If

                ' Carries this leg's destination, departure-plus-duration arrival and TNG flag
                ' forward as the previous-leg state for the next iteration.
                dep = dep_
                If nDep = 0 Then nDep = ndep_
                nArr = ndep_ + leg.Duration
                bTNG = bTNG_
            Next
        End If

        If Not mnuFile_SuppressWarnings.Checked Then
            ' Warns when the cycle overlaps itself (repeat 720, first departure 60, last arrival
            ' 800: 800 − 720 = 80 > 60).
            If nDep < nArr - fp.Repeat Then sMsg0 = sMsg0 & vbCrLf & "The total duration of this flight plan exceeds the selected repeat period"

            ' nlegs counts only this plan's legs.
            If nLegs > 100 AndAlso Not mnuFile_SuppressWarnings.Checked Then sMsg0 = sMsg0 & vbCrLf & "Too many legs in total (" & nLegs & ").  The AI engine does not process " & _
                "flight plans with more than 100 legs."
        End If
#End Region


        sMsg &= sMsg0
        ' The result is True only when this call produced no message of any kind.
        Return sMsg0 = ""
    End Function

    ''' <summary>
    ''' Scans the file line by line and returns the first line that starts with the ICAO code
    ''' followed by a comma. Returns "" when no path is set or no line matches.
    ''' </summary>
    Private Function GetCompanionAPData(ByRef sAPPath As String, ByRef sICAO As String) As String
        Dim sFile As System.IO.StreamReader
        Dim sLine As String
        Dim sOutput As String = ""

        If sAPPath <> "" Then
            sFile = My.Computer.FileSystem.OpenTextFileReader(sAPPath, System.Text.Encoding.ASCII)
            While Not (sFile.EndOfStream)
                sLine = sFile.ReadLine()
                If sLine.StartsWith(sICAO & ",") Then
                    sOutput = sLine
                    Exit While
                End If
            End While
            sFile.Close()
        End If
        Return sOutput
    End Function

    '=========================================================================================================================
    ' Validation printout and messaging
    '=========================================================================================================================

    Friend Function MakeUniqueList(ByRef list As List(Of Integer), ByVal nItem As Integer) As Boolean
        ' Keeps an already sorted list sorted and free of duplicates. A negative BinarySearch
        ' result is the complement of the insertion index ({3, 7} with 5 gives −2, so 5 goes in at
        ' 1). Returns True only when the item was added.
        Dim i As Integer
        If Not list Is Nothing Then
            i = list.BinarySearch(nItem)
            If i < 0 Then list.Insert(-i - 1, nItem)
            Return i < 0
        End If
        Return False
    End Function

    Friend Function MakeUniqueList(ByRef list As List(Of String), ByVal sItem As String) As Boolean
        Dim i As Integer
        If Not list Is Nothing Then
            ' Stored strings carry a trailing space; UniqueListMsg trims it for display, so every
            ' entry must come through this method for the sort order to stay consistent.
            sItem &= " "
            i = list.BinarySearch(sItem)
            If i < 0 Then list.Insert(-i - 1, sItem)
            Return i < 0
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sorts the list in place. List mode puts each entry on its own line after a blank line.
    ''' Otherwise every entry is preceded by ", ", except the last of two or more, which gets " and
    ''' ": {A, B, C} gives ", A, B and C". The caller supplies the leading text.
    ''' </summary>
    Friend Function UniqueListMsg(ByRef list As List(Of String), ByVal bList As Boolean) As String
        Dim i, nEnd As Integer
        Dim sOutput, sSep As String
        sOutput = ""
        nEnd = list.Count - 1
        If nEnd >= 0 Then
            list.Sort()
            If bList Then
                sOutput = vbCrLf
                For i = 0 To nEnd
                    sOutput &= vbCrLf & list(i).Trim
                Next i
            Else
                For i = 0 To nEnd
                    If i > 0 AndAlso i = nEnd Then
                        sSep = " and "
                    Else
                        sSep = ", "
                    End If
                    sOutput &= sSep & list(i).Trim
                Next i
            End If
        End If
        Return sOutput
    End Function

    ''' <summary>
    ''' Same layout as the string version, with numeric sorting and no trimming.
    ''' </summary>
    Friend Function UniqueListMsg(ByRef list As List(Of Integer), ByVal bList As Boolean) As String
        Dim i, nEnd As Integer
        Dim sOutput, sSep As String
        sOutput = ""
        nEnd = list.Count - 1
        If nEnd >= 0 Then
            list.Sort()
            If bList Then
                sOutput = vbCrLf
                For i = 0 To nEnd
                    sOutput &= vbCrLf & list(i)
                Next i
            Else
                For i = 0 To nEnd
                    If i > 0 AndAlso i = nEnd Then
                        sSep = " and "
                    Else
                        sSep = ", "
                    End If
                    sOutput &= sSep & list(i)
                Next i
            End If
        End If
        Return sOutput
    End Function

    ''' <summary>
    ''' Starts a blank-line-separated block headed with the given line number.
    ''' </summary>
    Friend Function MsgNewLine(ByVal nLine As Integer) As String
        Return vbCrLf & vbCrLf & "LINE " & nLine
    End Function

    Friend Sub OutputLongMsg(ByRef sMsg As String, ByRef sTitle As String)
        Dim sOutput, sOutputFile As String
        ' Messages shorter than five characters are ignored; the first four characters are left
        ' out of the blank-line test and of the untitled message box.
        If sMsg.Length < 5 Then Exit Sub
        sOutput = sMsg.Substring(4)
        ' Multi-paragraph or long messages go to a text file, which is overwritten each time with
        ' the title followed by the message, and opened through the file's associated program. The
        ' wait is capped at 100 ms so the form is not blocked.
        If sOutput.IndexOf(vbCrLf & vbCrLf) >= 0 OrElse sMsg.Length > 256 Then
            Dim myProcess As Process = New Process
            sOutputFile = System.Windows.Forms.Application.StartupPath & "\Work\" & "Message.txt"
            My.Computer.FileSystem.WriteAllText(sOutputFile, sTitle, False)
            My.Computer.FileSystem.WriteAllText(sOutputFile, sMsg, True)
            Beep()
            myProcess.EnableRaisingEvents = True
            myProcess.StartInfo.FileName = sOutputFile
            myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            myProcess.Start()
            myProcess.WaitForExit(100)
        ElseIf sOutput.Length > 1 Then
            If sTitle <> "" Then
                MsgBox(sTitle & sMsg)
            Else
                MsgBox(sOutput)
            End If
        End If
    End Sub

#End Region

#Region "Time"

    Private Function ChkRepeat(ByVal bCheck As Boolean, ByVal nRepeat As Integer) As Boolean
        ' −2 applies bCheck to every repeat button; any other value affects only the button whose
        ' minute count matches.
        If nRepeat = ONEWEEK Or nRepeat = -2 Then rbWeek.Checked = bCheck
        If nRepeat = ONEDAY Or nRepeat = -2 Then rb24Hr.Checked = bCheck
        If nRepeat = 720 Or nRepeat = -2 Then rb12Hr.Checked = bCheck
        If nRepeat = 480 Or nRepeat = -2 Then rb8Hr.Checked = bCheck
        If nRepeat = 360 Or nRepeat = -2 Then rb6Hr.Checked = bCheck
        If nRepeat = 240 Or nRepeat = -2 Then rb4Hr.Checked = bCheck
        If nRepeat = 120 Or nRepeat = -2 Then rb2Hr.Checked = bCheck
        If nRepeat = 60 Or nRepeat = -2 Then rb1Hr.Checked = bCheck
        Return True
    End Function

    ''' <summary>
    ''' Reverse of ChkRepeat; returns 0 when no repeat button is checked.
    ''' </summary>
    Public Function GetRepeatFromChk() As Integer
        If rbWeek.Checked Then
            Return ONEWEEK
        ElseIf rb1Hr.Checked Then
            Return 60
        ElseIf rb2Hr.Checked Then
            Return 120
        ElseIf rb4Hr.Checked Then
            Return 240
        ElseIf rb6Hr.Checked Then
            Return 360
        ElseIf rb8Hr.Checked Then
            Return 480
        ElseIf rb12Hr.Checked Then
            Return 720
        ElseIf rb24Hr.Checked Then
            Return ONEDAY
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns −1 when the repeat is not weekly, −2 for weekly with no day checked, −3 when more
    ''' than one day is checked, and otherwise the single day index, with 0 for Sunday.
    ''' </summary>
    Private Function GetDOWFromChk() As Integer
        Dim bDOW, bDayUsed As Boolean
        Dim nDay, nDOW As Integer
        nDOW = -2
        bDayUsed = False
        If rbWeek.Checked Then
            For nDay = 0 To 6
                Select Case nDay
                    Case 0 : bDOW = chkSun.Checked
                    Case 1 : bDOW = chkMon.Checked
                    Case 2 : bDOW = chkTue.Checked
                    Case 3 : bDOW = chkWed.Checked
                    Case 4 : bDOW = chkThu.Checked
                    Case 5 : bDOW = chkFri.Checked
                    Case 6 : bDOW = chkSat.Checked
                End Select
                If bDOW AndAlso nDOW = -2 Then
                    nDOW = nDay
                    If nDOW < 0 Then nDOW = 6
                ElseIf bDOW Then
                    Return -3
                End If
            Next
        Else
            nDOW = -1
        End If
        Return nDOW
    End Function

    Private Sub ChkDOWFromDay(ByVal bCheck As Boolean, ByVal nDay As Integer)
        ' −1 applies bCheck to all seven days; 0 to 6 affect only that day.
        If nDay = 0 Or nDay = -1 Then chkSun.Checked = bCheck
        If nDay = 1 Or nDay = -1 Then chkMon.Checked = bCheck
        If nDay = 2 Or nDay = -1 Then chkTue.Checked = bCheck
        If nDay = 3 Or nDay = -1 Then chkWed.Checked = bCheck
        If nDay = 4 Or nDay = -1 Then chkThu.Checked = bCheck
        If nDay = 5 Or nDay = -1 Then chkFri.Checked = bCheck
        If nDay = 6 Or nDay = -1 Then chkSat.Checked = bCheck
    End Sub

    Public Sub LegDOWFromTimeValue(ByVal nTime As Integer, ByVal nRepeat As Integer, ByRef DOW() As Boolean)
        Dim i, nOffset As Integer
        ' For a weekly repeat the day index is the time divided by a day (2·ONEDAY+300 gives 2);
        ' any other repeat marks all seven days.
        If nRepeat = ONEWEEK Then nOffset = nTime \ ONEDAY Else nOffset = -1
        For i = 0 To 6
            ' Only sets flags and never clears them, so the caller must pass a cleared array to
            ' get a single day.
            If nOffset = -1 Or i = nOffset Then DOW(i) = True
        Next
    End Sub

    ''' <summary>
    ''' Looks only at the first day set in dow_: returns False if dow already has that day,
    ''' otherwise marks it in dow and returns True. Returns False when dow_ has no day set.
    ''' </summary>
    Public Function CombineLegDOW(ByVal dow() As Boolean, ByVal dow_() As Boolean) As Boolean
        Dim i As Integer
        For i = 0 To 6
            If dow_(i) Then
                If dow(i) Then
                    Return False
                Else
                    dow(i) = True : Return True
                End If
            End If
        Next i
        Return False
    End Function
#End Region

#Region "Time Conversion and Display"


    '=========================================================================================================================
    '=========================================================================================================================

    '*************************************************************************************************************************
    ' Time value calculation - Converts time string values to time values (minutes after midnight) and implements
    ' AI Flight Planner time formatting conventions:
    ' -- "+n/" day prefix will be subtracted from ETE values to give times in terms of repeat period only
    ' -- "n/" day prefix will be deleted
    ' -- "+n" n x repeat period will be added to time values
    ' -- "-n" n x repeat period will be subtracted from time values
    ' -- return INVALID_TIME if invalid time string or day suffix or time
    ' '09/04/2008
    '*************************************************************************************************************************
    Friend Function TimeValue(ByVal sTime As String, ByVal nRepeat As Integer) As Integer
        Dim i, j, n, nDayPrefix, nTime As Integer
        Dim NTol(2) As Integer
        nDayPrefix = GetDayPrefix(sTime)
        ' Day prefixes must be 0 to 6.
        If nDayPrefix > 6 Then Return INVALID_TIME

        ' Removes the day prefix and its "/", leaving "hh:mm" or "hh:mm:ss" with any suffix.
        If nDayPrefix >= 0 Then sTime = (sTime & " ").Substring(sTime.IndexOf("/") + 1).Trim
        ' The hour must be two digits, with the first colon at index 2.
        If sTime.Length < 5 Or sTime.IndexOf(":") <> 2 Then Return INVALID_TIME

        i = 0 : n = 0 : n = 0
        Do
            ' Val reads leading digits and stops at the colon, so each pass takes one field; three
            ' colons push n to 3, which is rejected.
            NTol(n) = CInt(Val(sTime.Substring(i)))
            j = sTime.Substring(i).IndexOf(":")
            If j = -1 Then Exit Do
            i += j + 1
            n += 1
        Loop While n <= 2
        If n > 2 Then Return INVALID_TIME

        If n = 2 Then
            ' Seconds above 30 round up a minute, carrying into the hour and into the day prefix,
            ' which wraps 6 to 0 (23:59:45 becomes 00:00 of the next day).
            If NTol(2) > 30 Then
                NTol(1) += 1
                If NTol(1) > 59 Then
                    NTol(1) = 0
                    NTol(0) += 1
                    If NTol(0) = 24 Then
                        NTol(0) = 0
                        If nDayPrefix >= 0 Then
                            nDayPrefix += 1
                            If nDayPrefix = 7 Then nDayPrefix = 0
                        End If
                    End If
                End If
            End If
        End If

        nTime = NTol(0) * 60 + NTol(1)
        If nDayPrefix >= 0 Then
            nTime += ONEDAY * nDayPrefix
        ElseIf "+-".IndexOf(sTime(sTime.Length - 2)) >= 0 Then
            If nRepeat = ONEWEEK Then nRepeat = ONEDAY
            nTime += Val(sTime.Substring(sTime.Length - 2)) * nRepeat
        End If
        Return nTime
    End Function

    '*************************************************************************************************************************
    '* Adjusts a given time or time value for local or UTC time offset, and/or to local time zone
    '* 09/09/2008
    '*************************************************************************************************************************
    Private Function AdjustForTimeZone(ByVal nTimeMin As Integer, ByVal bToUTC As Boolean, _
            ByVal nUTCOffset_Std As Integer, ByVal nUTCOffset_Sum As Integer, ByVal nRepeat As Integer) As Integer
        Dim nOffset As Integer
        If nTimeMin = INVALID_TIME OrElse nRepeat <= 0 Then Return INVALID_TIME
        ' Local time uses the standard or summer offset passed in, chosen by the radio buttons;
        ' otherwise the offset of the selected time zone is used.
        If chkLocalTime.Checked Then
            If rbStdTime.Checked Then
                nOffset = nUTCOffset_Std
            Else
                nOffset = nUTCOffset_Sum
            End If
        Else
            nOffset = CType(cbTimeZone.SelectedItem, TimeZone).Offset
        End If
        If bToUTC Then
            nTimeMin -= nOffset
        Else
            nTimeMin += nOffset
        End If
        ' Normalises the result into 0 up to nRepeat (60 to UTC with offset 120 and repeat 720
        ' gives −60, then 660).
        While nTimeMin < 0
            nTimeMin += nRepeat
        End While
        Return nTimeMin Mod nRepeat
    End Function


    Public Function FormatTime(ByVal nTimeMin As Integer, ByVal nAdjust As Integer, ByVal nUTCOffset_Std As Integer, ByVal nUTCOffset_Sum As Integer, ByVal nRepeat As Integer, ByVal bShowDay As Boolean) As String
        Dim n, nDay As Integer
        Dim sOutput, sOffset As String
        sOutput = "" : sOffset = ""
        ' Converts the stored time to display time before formatting.
        nTimeMin = AdjustForTimeZone(nTimeMin, False, nUTCOffset_Std, nUTCOffset_Sum, nRepeat)
        While nRepeat > 0
            If nTimeMin > nRepeat Then
                nTimeMin -= nRepeat
            ElseIf nTimeMin < 0 Then
                nTimeMin += nRepeat
            Else
                Exit While
            End If
        End While
        ' Without a day display the time is limited to one day before nAdjust is added.
        If Not bShowDay Then nTimeMin = nTimeMin Mod ONEDAY
        nTimeMin += nAdjust
        If nRepeat <= ONEDAY Then
            n = nRepeat
        Else
            n = ONEDAY
        End If
        ' Days are counted in units of the repeat, capped at one day; repeat 720, time 700, adjust
        ' 60 gives 760, so day 1 and 40 minutes.
        nDay = nTimeMin \ n
        nTimeMin = nTimeMin Mod n

        If bShowDay Then
            sOutput = nDay & "/"
        Else
            If nTimeMin < 0 Then
                nTimeMin += n : nDay -= 1
            End If
            ' A "+n" or "−n" day suffix appears only when nAdjust is non-zero, so the example
            ' gives "00:40+1"; with bShowDay the day is a prefix instead, such as "2/02:00".
            If nAdjust <> 0 AndAlso nDay <> 0 Then
                If nDay > 0 Then sOffset = "+"
                sOffset &= Format(nDay, "0")
            End If
        End If
        Return sOutput & Format(nTimeMin \ 60, "00") & ":" & Format(nTimeMin Mod 60, "00") & sOffset
    End Function


    Private Function GetDOWStart(ByVal nTimeMin As Integer, ByVal nAdjust As Integer, ByVal nUTCOffset_Std As Integer, _
            ByVal nUTCOffset_Sum As Integer, ByVal nRepeat As Integer) As Integer
        Dim nDOWStart As Integer

        ' Compares the day of the adjusted display time with the day of the stored time to find
        ' which way the weekday grid must rotate.
        nDOWStart = AdjustForTimeZone(nTimeMin, False, nUTCOffset_Std, nUTCOffset_Sum, nRepeat) + nAdjust
        ' Moves negative values down one day so that the integer division floors (−30 becomes day
        ' −1, not 0).
        If nDOWStart < 0 Then nDOWStart -= ONEDAY
        nDOWStart \= ONEDAY : nTimeMin \= ONEDAY
        ' An earlier display day gives 1, a later one 6 (one step back in mod 7), and the same day
        ' 0.
        If nDOWStart < nTimeMin Then
            nDOWStart = 1
        ElseIf nDOWStart > nTimeMin Then
            nDOWStart = 6
        Else
            nDOWStart = 0
        End If
        Return nDOWStart
    End Function

    Public Function FormatDOW(ByVal nTimeMin As Integer, ByVal nAdjust As Integer, ByVal nUTCOffset_Std As Integer, _
            ByVal nUTCOffset_Sum As Integer, ByVal nRepeat As Integer, ByRef dow() As Boolean) As String
        Dim i, nStart As Integer
        Dim sOutput As String
        nStart = GetDOWStart(nTimeMin, nAdjust, nUTCOffset_Std, nUTCOffset_Sum, nRepeat)
        sOutput = ""
        ' Column i shows dow((start + i) mod 7), as a tab then "x" for a set day or a bare tab.
        For i = 0 To 6
            If dow(nStart) Then sOutput &= vbTab & "x" Else sOutput &= vbTab
            nStart += 1 : If nStart > 6 Then nStart = 0
        Next i
        Return sOutput
    End Function

    Private Sub CheckDOW(ByVal nTimeMin As Integer, ByVal nAdjust As Integer, ByVal nUTCOffset_Std As Integer, _
            ByVal nUTCOffset_Sum As Integer, ByVal nRepeat As Integer, ByRef dow() As Boolean)
        Dim i, nStart As Integer
        nStart = GetDOWStart(nTimeMin, nAdjust, nUTCOffset_Std, nUTCOffset_Sum, nRepeat)
        ' Applies the same rotation as FormatDOW to the weekday checkboxes, starting at Sunday.
        For i = 0 To 6
            Select Case i
                Case 0 : chkSun.Checked = dow(nStart)
                Case 1 : chkMon.Checked = dow(nStart)
                Case 2 : chkTue.Checked = dow(nStart)
                Case 3 : chkWed.Checked = dow(nStart)
                Case 4 : chkThu.Checked = dow(nStart)
                Case 5 : chkFri.Checked = dow(nStart)
                Case 6 : chkSat.Checked = dow(nStart)
            End Select
            nStart += 1 : If nStart > 6 Then nStart = 0
        Next i
    End Sub
    '=========================================================================================================================
    '=========================================================================================================================


#End Region

#End Region


    Friend Function GetDayPrefix(ByVal sTime As String) As Integer
        ' Only the single character just before the first "/" is read ("12/08:00" gives 2); Val
        ' turns a non-digit into 0, and a "/" at index 0 gives −1.
        Dim n As Integer = sTime.IndexOf("/")
        If n >= 1 Then
            Return Val(sTime(n - 1))
        End If
        Return -1
    End Function

    Private Sub chkIATA_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIATA.CheckedChanged
        ' Refreshes the displays first, then warns when IATA display is on and some airport in use
        ' has no IATA code.
        RefreshAll()
        If lbFP.Items.Count > 0 AndAlso chkIATA.Checked AndAlso UnknownIATAInList_AP() Then
            MsgBox("One or more flight plans in the Flight Plan List refer to airports that do not have IATA codes.")
        End If
    End Sub

    Private Sub btnAPSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAPSelectAll.Click
        Dim i As Integer
        For i = lbAP.Items.Count - 1 To 0 Step -1
            lbAP.SetSelected(i, True)
        Next i
    End Sub

    Private Sub btnClearFPList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If bListChanged_FP Or bACListChanged Then
            ' Unsaved flight plan or aircraft changes must be confirmed before the list is
            ' cleared.
            If MsgBox("Changes to flight plan and/or aircraft lists have not been saved. Proceed anyway?", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub
        End If
        lbFP.Items.Clear()
        ListChanged_FP(-1)
        sCurrentFPFile_TitleBar = ""
        sCurrentFPFile = ""
        ' The title is rebuilt with the cleared file name.
        Me.Text = "AI Flight Planner - Version 1.5 - " & sCurrentFPFile_TitleBar
    End Sub

    Private Sub btnFPSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim nMode As Integer
        If sender Is btnFPAdd Then
            nMode = 1 '** Add AFTER selection
        ElseIf sender Is btnFPSave Then
            nMode = 0 '** Replace EXISTING selection
        Else
            nMode = -1
        End If
        ' One handler serves both the add and the replace buttons, choosing the mode from the
        ' sender.
        SaveFP(FormatFPforSave(True), nMode)
    End Sub

    Private Sub btnLegSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim test As Boolean
        Dim sTest As String = lbLegs.Items(0).ToString
        test = sCurrentLeg = sTest
        ' The leg being edited is found by its stored list text; if no entry matches, nothing is
        ' saved.
        i = GetListItemIndexByStr_LG(sCurrentLeg)
        If i <> -1 Then
            SaveLeg(i)
        Else
            MsgBox("Unable to locate the leg currently being edited in the Leg List.")
        End If
    End Sub

    Private Sub btnLegNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLegInsert.Click
        Dim nmode As Integer
        If sender Is btnFPNew Then
            '** Create a new FP
            If Not SaveCurrentChanges(False) Then Exit Sub
            ClearBaseData()
            If cbAC.Items.Count = 0 Then
                MsgBox("There are no aircraft in the Aircraft List.")
                Exit Sub
            ElseIf cbAC.SelectedIndex = -1 Then
                ' A single aircraft is selected automatically; with several, the combo box text
                ' asks for a choice.
                If cbAC.Items.Count = 1 Then
                    cbAC.SelectedIndex = 0
                Else
                    SetListTextBoxText_AC("Select Aircraft")
                End If
            End If
        End If

        lbLegs.SelectionMode = SelectionMode.One
        If sender Is btnLegInsert Then
            nmode = -2 '** Insert leg BEFORE selection
        Else
            nmode = -1
        End If
        ' Parsing and the change flag happen only when PutItemIntoList_LG reports a valid index.
        If PutItemIntoList_LG(New LGListItem, nmode, True) <> -1 Then
            ParseLeg()
            ListChanged_LG(1)
        End If
        lbLegs.SelectionMode = SelectionMode.MultiExtended

        ' New plans and first legs start at the level field; other new legs start at the flight
        ' number.
        If sender Is btnFPNew Or lbLegs.Items.Count = 1 Then
            tbLevel.Focus()
        Else
            tbFN.Focus()
        End If
    End Sub

    Private Sub btnLegDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objiteml As System.Windows.Forms.ListBox.SelectedIndexCollection = lbLegs.SelectedIndices()
        Dim i As Integer
        Dim str As String = "the selected leg is"
        If objiteml.Count = 0 Then
            MsgBox("No item is selected in the Leg List.")
        Else
            If objiteml.Count > 1 Then
                str = "all selected legs are"
            End If
            If MsgBox("Please confirm that " & str & " be deleted.", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub

            ' Removes from the highest selected index down so that earlier removals do not shift
            ' indices still waiting to be removed; the edit fields are cleared if the leg being
            ' edited is deleted.
            For i = objiteml.Count - 1 To 0 Step -1
                If lbLegs.Items(objiteml(i)).ToString.Trim = sCurrentLeg Then ClearLegData()
                lbLegs.Items.RemoveAt(objiteml(i))
            Next i
            ListChanged_LG(1)
        End If
    End Sub

    Private Sub btnFPDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objiteml As System.Windows.Forms.ListBox.SelectedIndexCollection = lbFP.SelectedIndices()
        Dim i As Integer
        Dim str As String = "the selected Flight Plan List item is"
        If objiteml.Count = 0 Then
            MsgBox("No item is selected in the Flight Plan List.")
        Else
            If objiteml.Count > 1 Then
                str = "all selected Flight Plans List items are"
            End If
            If MsgBox("Please confirm that " & str & " be deleted.", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then Exit Sub

            ' Same reverse-order removal as for legs, clearing the base data when the plan being
            ' edited is deleted.
            For i = objiteml.Count - 1 To 0 Step -1
                If lbFP.Items(objiteml(i)).ToString.Trim = sCurrentFP Then ClearBaseData()
                lbFP.Items.RemoveAt(objiteml(i))
            Next i
            ListChanged_FP(1)
        End If
    End Sub

    Private Sub btnFPTextEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OpenFPTextEditor()
    End Sub

End Class
End Namespace
