' Lists every aircraft flight-plan leg that departs from or arrives at an airport picked from the
' caller's airport list, splitting them into arrival and departure list boxes with seven
' day-of-week columns. On each selection the handler parses the caller's "AC#" flight-plan lines
' into fixed-layout leg arrays and converts their times through the caller. It stores each leg as
' a tab-joined string in a hidden list box, merging near-duplicate legs when the plan's repeat
' value is -1, and then renders that list into the two visible ones. Load must run first, with
' myCaller already set, to fill the airport list and set the tab stops. The dump button writes
' both lists side by side to a text file and opens it.
Imports System.Runtime.InteropServices

Namespace WindowsApplication1
Public Class Arr_Dep

    ''' <summary>
    ''' Win32 list box message; wParam is the number of tab stops and lParam points to an Int32
    ''' array of positions in dialog units.
    ''' </summary>
    Const LB_SETTABSTOPS As Int32 = &H192

    ''' <summary>
    ''' Field positions in a comma-split "AC#" flight-plan line: five aircraft fields come first,
    ''' and the leg groups start at FPLEG_START (index 5).
    ''' </summary>
    Const FPBASE_AC As Double = 0
    Const FPBASE_ACREG = 1
    Const FPBASE_LEVEL = 2
    Const FPBASE_REPEAT = 3
    Const FPBASE_IFR_VFR = 4
    Const FPBASE_SIZE = 5
    Const FPLEG_START = FPBASE_SIZE
    ''' <summary>
    ''' Offsets inside each six-field leg group, relative to its start. With legs starting at 5, the
    ''' first leg's destination is raw(10) and the second group starts at 11.
    ''' </summary>
    Const FPLEG_DEPTIME = 0
    Const FPLEG_ARRTIME = 1
    Const FPLEG_ALT = 2
    Const FPLEG_FR = 3
    Const FPLEG_FN = 4
    Const FPLEG_DEST = 5
    Const FPLEG_SIZE = 6
    ''' <summary>
    ''' Layout of the per-airport leg array; ADLEG_SIZE of 12 leaves indexes 5 to 11 for the seven
    ''' day-of-week fields that MakeDOWString reads.
    ''' </summary>
    Const ADLEG_ORIG = 0
    Const ADLEG_DEPTIME = 1
    Const ADLEG_DEST = 2
    Const ADLEG_ARRTIME = 3
    Const ADLEG_FN = 4
    Const ADLEG_DOW = 5
    Const ADLEG_SIZE = 12
    ''' <summary>
    ''' Indexes into the array returned by CalcDistanceAndDuration; only the ETA is used here.
    ''' </summary>
    Const DDE_DIST = 0
    Const DDE_DURATION = 1
    Const DDE_ETA = 2

    ''' <summary>
    ''' Must be assigned before the form loads, because Load and every handler dereference it.
    ''' </summary>
    Public myCaller As FlightPlanner
    ''' <summary>
    ''' Holds the intermediate leg strings for the selected airport. ConsolidateLeg searches it and
    ''' the selection handler rebuilds it from scratch on each change.
    ''' </summary>
    Dim lbLegs As New ListBox           'Doesn't need to be visible

    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal hWnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Int32


#Region "Initialization"

    Private Sub Arr_Dep_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nAirport As Integer

        lbLegs.Visible = False
        lblAirport.Text = ""

        '==>Load airport list
        For nAirport = 0 To myCaller.GetAPListCount() - 1
            lbAirports.Items.Add(myCaller.MakeAPListAirport(nAirport, False))
        Next

        ' The arrival and departure lists get slightly different stop positions so their columns
        ' line up with their own text; there are nine stops each.
        Dim adTabs() As Int32 = New Int32() {35, 63, 127, 139, 151, 163, 175, 187, 199}
        Dim ddTabs() As Int32 = New Int32() {32, 60, 124, 136, 148, 160, 172, 184, 198}
        ' The array is pinned so its address stays fixed while SendMessage reads it, and it is
        ' released once the message returns.
        Dim handle As GCHandle = GCHandle.Alloc(adTabs, GCHandleType.Pinned)
        Dim pTabs As IntPtr = handle.AddrOfPinnedObject()
        Dim res As Int32 = SendMessage(lbArrivals.Handle, LB_SETTABSTOPS, New IntPtr(adTabs.Length), pTabs)
        handle.Free()

        handle = GCHandle.Alloc(ddTabs, GCHandleType.Pinned)
        pTabs = handle.AddrOfPinnedObject()
        res = SendMessage(lbDepartures.Handle, LB_SETTABSTOPS, New IntPtr(ddTabs.Length), pTabs)
        handle.Free()
    End Sub
#End Region

#Region "Form Code"

    Private Sub lbAirports_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbAirports.SelectedIndexChanged
        Dim nSelAirport As Integer
        nSelAirport = lbAirports.SelectedIndex

        If nSelAirport <> -1 Then
            Dim strAirport As String
            Dim raw() As String
            Dim rawIndex As Integer
            Dim i As Integer

            strAirport = lbAirports.Items.Item(nSelAirport).ToString()
            lblAirport.Text = strAirport
            'Get airport IATA
            strAirport = Mid(strAirport, 1, InStr(strAirport & " ", " ") - 1)

            'Loop through flight plan legs 
            Dim nRepeat As Integer
            Dim nDay As Integer
            Dim strLastDest As String
            Dim fpLeg() As String
            Dim nIndex As Integer

            'Capture AC legs (arrival or departure)
            ReDim fpLeg(ADLEG_SIZE - 1)
            nRepeat = 0
            lbArrivals.Items.Clear()
            lbDepartures.Items.Clear()
            lbLegs.Items.Clear()

            For Each strLeg As String In myCaller.lbFP.Items
                If strLeg.StartsWith("AC#") Then
                    ' Wrapping the code in commas, with one appended to the line, matches only a
                    ' whole field, including the last one.
                    If InStr(strLeg & ",", "," & strAirport & ",") > 0 Then
                        'Load data into AC array
                        raw = Split(strLeg, ",")
                        rawIndex = raw.GetUpperBound(0)
                        If rawIndex > 4 Then
                            ' The plan's last destination is taken as the origin of its first leg,
                            ' and each later leg's origin is the previous leg's destination (see
                            ' the end of the loop).
                            strLastDest = raw(rawIndex)
                            nRepeat = myCaller.GetRepeatFromFP(raw(FPBASE_REPEAT))
                            ' i stays at most rawIndex-5 so i+FPLEG_DEST is in range. With
                            ' rawIndex 16, i takes 5 and 11, giving destinations raw(10) and
                            ' raw(16).
                            For i = FPLEG_START To rawIndex - FPLEG_DEST Step FPLEG_SIZE
                                fpLeg(ADLEG_ORIG) = strLastDest
                                fpLeg(ADLEG_DEST) = raw(i + FPLEG_DEST)
                                If fpLeg(ADLEG_ORIG) = strAirport Or fpLeg(ADLEG_DEST) = strAirport Then
                                    fpLeg(ADLEG_DEPTIME) = myCaller.UTCToLocalTime(raw(i + FPLEG_DEPTIME), fpLeg(ADLEG_ORIG), nRepeat)
                                    myCaller.LegDOWFromDayTime(fpLeg, ADLEG_DOW, fpLeg(ADLEG_DEPTIME))
                                    ' Splits an optional "day/" prefix. For "3/10:00" the prefixed
                                    ' string has its last "/" at 3, so the day is "3" and the time
                                    ' is "10:00". Without a slash the result is 1, so the day is
                                    ' -1 and the time stays whole.
                                    nIndex = InStrRev("/" & fpLeg(ADLEG_DEPTIME), "/")
                                    If nIndex = 1 Then
                                        nDay = -1
                                    Else
                                        nDay = Val(Mid(fpLeg(ADLEG_DEPTIME), 1, nIndex - 2))
                                    End If
                                    fpLeg(ADLEG_DEPTIME) = Mid(fpLeg(ADLEG_DEPTIME), nIndex)
                                    If fpLeg(ADLEG_DEST) = strAirport Then
                                        If raw(i + FPLEG_ARRTIME) <> "" Then
                                            fpLeg(ADLEG_ARRTIME) = raw(i + FPLEG_ARRTIME)
                                            ' The arrival time can carry "@" and "TNG" prefixes;
                                            ' both are stripped before conversion.
                                            If fpLeg(ADLEG_ARRTIME)(0) = "@" Then
                                                fpLeg(ADLEG_ARRTIME) = Mid(fpLeg(ADLEG_ARRTIME), 2)
                                            End If
                                            If fpLeg(ADLEG_ARRTIME).StartsWith("TNG") Then
                                                fpLeg(ADLEG_ARRTIME) = Mid(fpLeg(ADLEG_ARRTIME), 4)
                                            End If
                                            fpLeg(ADLEG_ARRTIME) = myCaller.ChkArrDiffDay(fpLeg(ADLEG_DEPTIME), fpLeg(ADLEG_ORIG), _
                                                                   myCaller.UTCToLocalTime(fpLeg(ADLEG_ARRTIME), fpLeg(ADLEG_DEST), nRepeat), fpLeg(ADLEG_DEST), nRepeat)
                                        Else
                                            fpLeg(ADLEG_ARRTIME) = myCaller.CalcDistanceAndDuration(fpLeg(ADLEG_ORIG), fpLeg(ADLEG_DEST), _
                                                                        Val(myCaller.GetACCruiseSpeedByRefNo(raw(FPBASE_AC))), fpLeg(ADLEG_DEPTIME), _
                                                                        nRepeat)(DDE_ETA)
                                        End If
                                        'This consolidates arrival days
                                        nIndex = Len(fpLeg(ADLEG_ARRTIME)) - 2
                                        If InStr("+-", fpLeg(ADLEG_ARRTIME)(nIndex)) Then
                                            If nDay <> -1 Then
                                                nDay += Val(Mid(fpLeg(ADLEG_ARRTIME), nIndex + 1))
                                                nDay = (nDay + 7) Mod 7
                                            End If
                                            fpLeg(ADLEG_ARRTIME) = Mid(fpLeg(ADLEG_ARRTIME), 1, nIndex)
                                            myCaller.LegDOWFromDayTime(fpLeg, ADLEG_DOW, nDay & "/" & fpLeg(ADLEG_ARRTIME))
                                        End If
                                    Else 'Not arriving, so don't care about arrival time
                                        fpLeg(ADLEG_ARRTIME) = ""
                                    End If
                                    fpLeg(ADLEG_FN) = raw(i + FPLEG_FN)
                                    ' nSelAirport is reused here as the index of an earlier leg to
                                    ' remove. A returned index makes this leg replace that one; -1
                                    ' leaves the list untouched.
                                    If nRepeat = -1 Then
                                        'Try to consolidate leg into something simpler
                                        nSelAirport = ConsolidateLeg(fpLeg, nRepeat)
                                        If nSelAirport <> -1 Then
                                            lbLegs.Items.RemoveAt(nSelAirport)
                                        End If
                                    End If
                                    lbLegs.Items.Add(MakeLegString(fpLeg, ADLEG_SIZE))
                                End If
                                strLastDest = fpLeg(ADLEG_DEST)
                            Next
                        End If
                    End If
                End If
            Next

            ' Second pass: a leg whose destination is the selected airport is an arrival and any
            ' other leg is a departure, so a leg from the airport back to itself appears only as
            ' an arrival.
            For Each strLeg As String In lbLegs.Items
                fpLeg = Split(strLeg, vbTab)
                If fpLeg(ADLEG_DEST) = strAirport Then
                    lbArrivals.Items.Add(fpLeg(ADLEG_ARRTIME) & vbTab & fpLeg(ADLEG_FN) & vbTab & _
                        GetAPCityName(fpLeg(ADLEG_ORIG)) & vbTab & MakeDOWString(fpLeg))
                Else
                    lbDepartures.Items.Add(fpLeg(ADLEG_DEPTIME) & vbTab & fpLeg(ADLEG_FN) & vbTab & _
                        GetAPCityName(fpLeg(ADLEG_DEST)) & vbTab & MakeDOWString(fpLeg))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Looks for an earlier leg with the same destination and flight number whose departure is
    ''' within 2 of this one by TimeValue. It returns -1 when there is no match or when
    ''' CombineLegDOW returns True; otherwise it returns the matching index.
    ''' </summary>
    Private Function ConsolidateLeg(ByVal leg() As String, ByVal nRepeat As Integer) As Integer
        Dim i As Integer

        For i = 0 To lbLegs.Items.Count - 1
            Dim r() As String
            r = Split(lbLegs.Items.Item(i).ToString, vbTab)
            'compare dest and fn for equality.  
            If r(ADLEG_DEST) = leg(ADLEG_DEST) And r(ADLEG_FN) = leg(ADLEG_FN) Then
                'compare times - if they are within 2 mins, then categorize leg as repeating daily
                If Math.Abs(myCaller.TimeValue(r(ADLEG_DEPTIME), nRepeat) - myCaller.TimeValue(leg(ADLEG_DEPTIME), nRepeat)) <= 2 Then
                    If myCaller.CombineLegDOW(leg, r, ADLEG_DOW) Then
                        Return -1
                    End If
                    Return i
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Joins the seven day-of-week fields starting at ADLEG_DOW with tabs, one per list column.
    ''' </summary>
    Public Function MakeDOWString(ByRef adleg() As String) As String
        Dim i As Integer

        MakeDOWString = adleg(ADLEG_DOW)
        For i = 1 To 6
            MakeDOWString = MakeDOWString & vbTab & adleg(ADLEG_DOW + i)
        Next
    End Function

    ''' <summary>
    ''' Arrays are passed by reference even with ByVal, so the flight-number edits at index 4 also
    ''' change the caller's array. A flight number of "0" is blanked. One wider than "AAAAAA" is
    ''' trimmed until it fits in the width of "AAAAA" and then gets "...".
    ''' </summary>
    Public Function MakeLegString(ByVal leg As Array, ByVal nFields As Integer) As String
        Dim g As Graphics = Me.CreateGraphics

        Dim f As Font = lbArrivals.Font
        Dim v As Integer
        Dim i As Integer

        If leg(4) = "0" Then
            leg(4) = ""
        Else
            'If fn is too wide, the output gets skewed, so shorten fn to fit
            If g.MeasureString(leg(4), f).Width > g.MeasureString("AAAAAA", f).Width Then
                v = g.MeasureString("AAAAA", f).Width
                Do While g.MeasureString(leg(4), f).Width > v
                    leg(4) = Mid(leg(4), 1, Len(leg(4)) - 1)
                Loop
                leg(4) = leg(4) & "..."
            End If
        End If
        g.Dispose()
        MakeLegString = leg(0)
        For i = 1 To nFields - 1
            ' Stops early when the array is shorter than nFields.
            If i > leg.GetUpperBound(0) Then Exit For
            MakeLegString = MakeLegString & vbTab & leg(i)
        Next
    End Function

    ''' <summary>
    ''' If the code is not found, it is returned unchanged. Otherwise the text after the first
    ''' space, minus the character following it, is taken up to ")" and then fitted to the column by
    ''' measured width.
    ''' </summary>
    Private Function GetAPCityName(ByVal strAP As String) As String
        Dim i As Integer

        'find plan's destination airport in airport list and print out city name
        i = lbAirports.FindString(strAP)
        If i <> -1 Then
            strAP = lbAirports.Items(i).ToString + " "
            strAP = Mid(strAP, InStr(strAP, " ") + 2)
            i = InStr(strAP, ")")
            If i = 0 Then i = Len(strAP)
            strAP = Trim(Mid(strAP, 1, i - 1))
            Dim g As Graphics = Me.CreateGraphics
            Dim f As Font = lbArrivals.Font
            ' Names wider than 100 px are cut to 90 px plus "...". Names under 60 px are padded
            ' two spaces at a time, with a trailing dot that is removed before each append and
            ' dropped at the end.
            If g.MeasureString(strAP, f).Width > 100 Then
                Do While g.MeasureString(strAP, f).Width > 90
                    strAP = Mid(strAP, 1, Len(strAP) - 1)
                Loop
                strAP = strAP & "..."
            ElseIf g.MeasureString(strAP, f).Width < 60 Then
                Do While g.MeasureString(strAP, f).Width < 60
                    If strAP.EndsWith(".") Then
                        strAP = Mid(strAP, 1, Len(strAP) - 1)
                    End If
                    strAP = strAP & "  ."
                Loop
                strAP = Mid(strAP, 1, Len(strAP) - 1)
            End If
            g.Dispose()
        End If

        'Return updated (or not) airport name or city
        Return strAP
    End Function

    Private Sub btnDump_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDump.Click
        Dim nAirport As Integer = lbAirports.SelectedIndex
        ' Checks the hidden leg list rather than the visible lists, so it reports whenever the
        ' last selection found any leg.
        If (lbLegs.Items.Count > 0) And (nAirport <> -1) Then
            Dim nArrivals As Integer
            Dim nDepartures As Integer
            Dim myFile As String
            Dim compositeMsg As String

            compositeMsg = UCase("Arrivals and departures for " & lbAirports.Items.Item(nAirport).ToString) & vbCrLf & vbCrLf & _
              vbTab & vbTab & vbTab & "Arrivals" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Departures" & vbCrLf & vbCrLf & _
              "Time" & vbTab & "F/R" & vbTab & "  From" & vbTab & vbTab & "  S" & vbTab & "   M" & vbTab & "   T" & vbTab & "   W" & vbTab & "   T" & vbTab & "   F" & vbTab & "   S" & vbTab & "Time" & vbTab & "F/R" & vbTab & "   To" & vbTab & vbTab & "  S" & vbTab & "   M" & vbTab & "   T" & vbTab & "   W" & vbTab & "   T" & vbTab & "   F" & vbTab & "   S" & vbCrLf & vbCrLf
            nArrivals = lbArrivals.Items.Count
            nDepartures = lbDepartures.Items.Count
            nAirport = 0
            ' Runs to the longer of the two lists; a missing arrival is replaced by eleven tabs so
            ' the departure still lands in its own column.
            Do While (nAirport < nArrivals) Or (nAirport < nDepartures)
                If nAirport < nArrivals Then
                    compositeMsg = compositeMsg & lbArrivals.Items.Item(nAirport).ToString
                Else
                    compositeMsg = compositeMsg & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab
                End If
                If nAirport < nDepartures Then
                    compositeMsg = compositeMsg & vbTab & lbDepartures.Items.Item(nAirport).ToString
                End If
                compositeMsg = compositeMsg & vbCrLf
                nAirport = nAirport + 1
            Loop
            myFile = Application.StartupPath & "\Work\Message.txt"
            ' Overwrites the file each time, since append is False.
            My.Computer.FileSystem.WriteAllText(myFile, compositeMsg, False)
            Beep()
            Dim p As New Process()
            p.EnableRaisingEvents = True
            ' The process is started on the text file itself rather than on an executable.
            p.StartInfo.FileName = myFile
            p.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            p.Start()
            p.Dispose()
        Else
            MsgBox("No arrivals or departure s to report.")
        End If
    End Sub

#End Region

End Class
End Namespace
