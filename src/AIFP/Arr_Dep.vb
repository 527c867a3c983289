Option Explicit On

Imports System.Runtime.InteropServices

Namespace AIFP
''' <summary>
''' Modal dialog listing one airport's arrivals and departures, built from the plans in lbFP.
''' </summary>
Public Class Arr_Dep

    ''' <summary>
    ''' Shared so Open can still read it after the dialog is disposed. Open resets it to -1, and
    ''' only a double-click sets it.
    ''' </summary>
    Public Shared nFPIndex As Integer

    <DllImport("user32.dll")> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Windows listbox message that sets tab stops (0x192).
    ''' </summary>
    Private Const LB_SETTABSTOPS As Integer = 402

    Private Const APLIST_ICAO As Integer = 9
    Private Const APLIST_IATA As Integer = 10
    Private Const APLIST_NAME As Integer = 3
    Private Const APLIST_CITY As Integer = 2
    Private Const APLIST_REGION As Integer = 1
    Private Const APLIST_COUNTRY As Integer = 0
    Private Const APLIST_LAT As Integer = 4
    Private Const APLIST_LON As Integer = 5
    Private Const APLIST_ELEV As Integer = 6
    Private Const APLIST_FLAG_9 As Integer = 7
    Private Const APLIST_FLAG_X As Integer = 8
    Private Const APLIST_SIZE As Integer = 11

    Private Const FPBASE_ACREFNO As Integer = 0
    Private Const FPBASE_ACREG As Integer = 1
    Private Const FPBASE_LEVEL As Integer = 2
    Private Const FPBASE_REPEAT As Integer = 3
    Private Const FPBASE_IFR_VFR As Integer = 4
    Private Const FPBASE_SIZE As Integer = 5

    Private Const FPLEG_START As Integer = 5
    Private Const FPLEG_DEPTIME As Integer = 0
    Private Const FPLEG_ARRTIME As Integer = 1
    Private Const FPLEG_ALT As Integer = 2
    Private Const FPLEG_FR As Integer = 3
    Private Const FPLEG_FN As Integer = 4
    Private Const FPLEG_DEST As Integer = 5
    Private Const FPLEG_SIZE As Integer = 6

    ''' <summary>
    ''' Merged legs that touch the selected airport. It is rebuilt on every selection and checked by
    ''' btnDump before writing.
    ''' </summary>
    Private listLegs As New List(Of ADListItem)

    ''' <summary>
    ''' Shows the dialog modally and returns nFPIndex, the lbFP index of the plan double-clicked
    ''' in this showing, or -1 when none was.
    ''' </summary>
    Public Shared Function Open() As Integer

        Dim dlg As New Arr_Dep

        nFPIndex = -1
        ' ShowDialog does not dispose the form when it closes, so it is disposed here.
        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing

        Open = nFPIndex

    End Function

    Private Sub Arr_Dep_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim handleArrTab As GCHandle
        Dim handleDepTab As GCHandle
        Dim pointerArrTab As IntPtr
        Dim pointerDepTab As IntPtr
        Dim result As Integer
        ' Tab stops are in dialog template units. The first two end the time and flight number
        ' columns. The third ends the city column, and with the six after it, 12 units apart,
        ' marks the seven day columns. Departure stops sit 3 units left of the arrival stops.
        Dim arrayArrTabStop() As Integer = {35, 63, 135, 147, 159, 171, 183, 195, 207}
        Dim arrayDepTabStop() As Integer = {32, 60, 132, 144, 156, 168, 180, 192, 204}
        Dim nItem As Integer


        ' Pinned so the garbage collector cannot move the arrays while the listbox reads them.
        ' SendMessage is synchronous, so the handles are freed as soon as it returns.
        handleArrTab = GCHandle.Alloc(arrayArrTabStop, GCHandleType.Pinned)
        handleDepTab = GCHandle.Alloc(arrayDepTabStop, GCHandleType.Pinned)

        pointerArrTab = handleArrTab.AddrOfPinnedObject()
        pointerDepTab = handleDepTab.AddrOfPinnedObject()

        ' wParam is the number of tab stops and lParam points to the pinned array.
        result = SendMessage(Me.lbArrivals.Handle, LB_SETTABSTOPS, New System.IntPtr(arrayArrTabStop.Length), pointerArrTab)
        result = SendMessage(Me.lbDepartures.Handle, LB_SETTABSTOPS, New System.IntPtr(arrayDepTabStop.Length), pointerDepTab)

        handleArrTab.Free()
        handleDepTab.Free()

        ' lbAirports is sorted, so its indexes do not match lbAP. The selected airport is found
        ' again later by its name text.
        For nItem = 0 To AIFP.lbAP.Items.Count - 1
            lbAirports.Items.Add(AIFP.GetAirportNameByIndex_AP(nItem))
        Next nItem

        ' Set initial airport text to blank
        lblAirport.Text = ""

    End Sub

    Private Sub lbAirports_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbAirports.SelectedIndexChanged

        Dim nSelectedAirportIndex As Integer

        nSelectedAirportIndex = lbAirports.SelectedIndex

        If (nSelectedAirportIndex) <> -1 Then

            Dim x1, y1 As Integer
            Dim gr As Graphics
            Dim myFont As Font

            Dim nLeg As Integer                      ' Leg loop number
            Dim nFP As Integer                       ' FPList loop number
            Dim nLegCount As Integer                 ' Counter for number of Legs
            Dim nOrigUTCOffset_Std As Integer        ' UTC offset standard time of leg origin
            Dim nOrigUTCOffset_Sum As Integer        ' UTC offset summer time of leg origin
            Dim nDestUTCOffset_Std As Integer        ' UTC offset standard time of leg destination
            Dim nDestUTCOffset_Sum As Integer        ' UTC offset summer time of leg destination
            Dim fp As FPListItem
            Dim leg As FPListItem.Leg
            Dim strThisAPICAO As String
            Dim strOrigAPIATA As String
            Dim strOrigAPICAO As String
            Dim strDestAPIATA As String
            Dim strDestAPICAO As String
            Dim disp As ADListItem
            Dim sizeThisAP As SizeF
            Dim pt1, pt2 As Point

            lblAirport.Text = Me.lbAirports.Items(nSelectedAirportIndex).ToString

            gr = Me.CreateGraphics
            myFont = Me.lblAirport.Font

            ' Position airport text label to center of form

            pt1 = lblAirport.Location
            ' Centers the label horizontally. Example: a form 916 wide and text 100 wide give 408
            ' - 15 = 393.
            pt2 = New Point(CInt((Me.Width - gr.MeasureString(lblAirport.Text, myFont).Width) / 2) - 15, pt1.Y)
            lblAirport.Location = pt2

            gr.Dispose()

            ' Get ICAO designator of this airport
            strThisAPICAO = AIFP.GetAirportICAO(lblAirport.Text)

            lbArrivals.Items.Clear()
            lbDepartures.Items.Clear()
            listLegs.Clear()

            ' Loop through FPList
            For nFP = 0 To AIFP.lbFP.Items.Count - 1

                fp = CType(AIFP.lbFP.Items(nFP), FPListItem)
                If fp.ACRefNo > 0 Then

                    ' Use legs to determine what airport is originator and which is destination

                    nLegCount = fp.Legs.Count
                    ' The first leg starts where the last leg ends, so the origin is seeded from
                    ' the last leg's destination. A plan with no legs would index -1 and throw.
                    strOrigAPICAO = fp.Legs(nLegCount - 1).Dest_ICAO
                    strOrigAPIATA = fp.Legs(nLegCount - 1).Dest_IATA
                    nOrigUTCOffset_Std = fp.Legs(nLegCount - 1).Dest_UTCOffset_Std
                    nOrigUTCOffset_Sum = fp.Legs(nLegCount - 1).Dest_UTCOffset_Sum

                    For nLeg = 0 To nLegCount - 1
                        leg = fp.Legs(nLeg)

                        ' If origin or destination of the leg equals the current airport

                        If strOrigAPICAO.Equals(strThisAPICAO, StringComparison.InvariantCultureIgnoreCase) Or _
                           leg.Dest_ICAO.Equals(strThisAPICAO, StringComparison.InvariantCultureIgnoreCase) Then

                            disp = New ADListItem
                            disp.Orig_ICAO = strOrigAPICAO
                            disp.Orig_IATA = strOrigAPIATA
                            disp.Orig_UTCOffset_Std = nOrigUTCOffset_Std
                            disp.Orig_UTCOffset_Sum = nOrigUTCOffset_Sum
                            disp.Dest_ICAO = leg.Dest_ICAO
                            disp.Dest_IATA = leg.Dest_IATA
                            disp.Dest_UTCOffset_Std = leg.Dest_UTCOffset_Std
                            disp.Dest_UTCOffset_Sum = leg.Dest_UTCOffset_Sum
                            disp.Repeat = fp.Repeat
                            disp.DepTime = leg.DepTime
                            disp.Duration = leg.Duration
                            disp.ArrTime = leg.ArrTime
                            disp.FN = leg.FN
                            AIFP.LegDOWFromTimeValue(leg.DepTime, fp.Repeat, disp.DOW)
                            disp.FPIndex = nFP


                            ' Determine if the is a duplicate departure leg 
                            ' We define a duplicate leg as one that has the same flight number,
                            ' destination, same duration, departs within 2 minutes of a leg
                            ' in the list of legs and the DOW fields when ORed together have
                            ' no conflicts

                            Dim fDuplicateLeg As Boolean = False
                            Dim nTime As Integer

                            ' Only weekly plans (10080 minutes = 7 x 1440) are merged. The
                            ' departure time is reduced to a time of day, e.g. 2885 Mod 1440 = 5.
                            If fp.Repeat = AIFP.WEEK_IN_MINUTES Then
                                nTime = disp.DepTime Mod AIFP.MINS_DAY
                                For nDisp As Integer = 0 To listLegs.Count - 1
                                    If listLegs(nDisp).Dest_ICAO.Equals(disp.Dest_ICAO, StringComparison.InvariantCultureIgnoreCase) Then
                                        If listLegs(nDisp).FN = disp.FN Then
                                            Dim nTimeDiff As Integer
                                            ' The difference is not wrapped across midnight, so
                                            ' 1439 and 0 are 1439 minutes apart and are not
                                            ' merged.
                                            nTimeDiff = Math.Abs((listLegs(nDisp).DepTime Mod AIFP.MINS_DAY) - nTime)
                                            If nTimeDiff <= 2 Then
                                                If listLegs(nDisp).Duration = disp.Duration Then
                                                    If AIFP.CombineLegDOW(listLegs(nDisp).DOW, disp.DOW) Then
                                                        listLegs(nDisp) = listLegs(nDisp)
                                                        fDuplicateLeg = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Next nDisp
                            End If

                            ' Add to list if not a duplicate departure leg
                            If fDuplicateLeg = False Then
                                listLegs.Add(disp)
                            End If

                        End If

                        ' Each leg's destination becomes the origin of the next leg.
                        strOrigAPICAO = leg.Dest_ICAO
                        strOrigAPIATA = leg.Dest_IATA
                        nOrigUTCOffset_Std = leg.Dest_UTCOffset_Std
                        nOrigUTCOffset_Sum = leg.Dest_UTCOffset_Sum

                    Next nLeg
                End If
            Next nFP

            ' Display arrivals and departures in their lists
            For Each dispThis As ADListItem In listLegs

                ' A leg that starts and ends at this airport is listed only as an arrival.
                ' Arrivals show DepTime + Duration in the destination's UTC offsets. Departures
                ' show DepTime in the origin's offsets.
                If dispThis.Dest_ICAO.Equals(strThisAPICAO, StringComparison.InvariantCultureIgnoreCase) Then

                    ' If destination airport equals the current airport, add to arrivals

                    Me.lbArrivals.Items.Add(New ADList(dispThis.FPIndex, Utilities.FormatTime(dispThis.DepTime + dispThis.Duration, 0, dispThis.Dest_UTCOffset_Std, dispThis.Dest_UTCOffset_Sum, dispThis.Repeat, False) & _
                                                    vbTab & dispThis.FN & _
                                                    vbTab & Me.GetAPCityName(dispThis, False) & _
                                                    AIFP.FormatDOW(dispThis.DepTime + dispThis.Duration, dispThis.Dest_UTCOffset_Std, dispThis.Dest_UTCOffset_Sum, dispThis.DOW, dispThis.Repeat)))
                Else
                    ' Destination airport does not equal current airport
                    If dispThis.Orig_ICAO.Equals(strThisAPICAO, StringComparison.InvariantCultureIgnoreCase) Then

                        ' Origin airport equals current airport so add to departures

                        Me.lbDepartures.Items.Add(New ADList(dispThis.FPIndex, Utilities.FormatTime(dispThis.DepTime, 0, dispThis.Orig_UTCOffset_Std, dispThis.Orig_UTCOffset_Sum, dispThis.Repeat, False) & _
                                                            vbTab & dispThis.FN & _
                                                            vbTab & Me.GetAPCityName(dispThis, True) & _
                                                            AIFP.FormatDOW(dispThis.DepTime, dispThis.Orig_UTCOffset_Std, dispThis.Orig_UTCOffset_Sum, dispThis.DOW, dispThis.Repeat)))
                    End If

                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Returns the city at the far end of the leg: the destination for departures (fOrig True) and
    ''' the origin for arrivals. Names wider than 100 pixels are cut to 90 and dotted. Names
    ''' narrower than 60 are padded.
    ''' </summary>
    Private Function GetAPCityName(ByRef leg As ADListItem, ByVal fOrig As Boolean) As String

        Dim ap() As String
        Dim str As String
        Dim gr As Graphics
        Dim myFont As Font

        If fOrig = True Then
            str = leg.Dest_ICAO
        Else
            str = leg.Orig_ICAO
        End If

        ap = AIFP.GetAirportDataByICAO(str)

        ' Index 2 is the APLIST_CITY column.
        GetAPCityName = ap(2)           ' Get the city column from airport database

        ' To calculate string dotted to cover 90% of column, first get the length
        ' of the longest possible string that will fit along with a three character
        ' dot extension ("..."). 90% is chosen because any string longer that 90% will
        ' be dotted more than 10% and it looks weird when it is displayed

        gr = Me.CreateGraphics
        myFont = Me.lbArrivals.Font                           ' Font is the same as the Arrival and Departure listboxes

        ' "-" marks an airport with no city name and yields an empty string.
        If GetAPCityName <> "-" Then

            ' if name does not equal the "no name" string...

            If gr.MeasureString(GetAPCityName, myFont).Width > 100 Then

                ' if apcityname string is longer that 100 pixels (90%) than dot it

                Do Until gr.MeasureString(GetAPCityName, myFont).Width <= 90

                    ' Removes one character at a time until the name fits in 90 pixels, before
                    ' "..." is added.
                    GetAPCityName = GetAPCityName.Substring(0, GetAPCityName.Length - 1)

                Loop

                GetAPCityName = GetAPCityName & "..."

            ElseIf gr.MeasureString(GetAPCityName, myFont).Width < 60 Then

                ' if name is less than 60 pixels than do all this
                ' (the dots make sure that the name takes up all
                ' the column)

                Do Until gr.MeasureString(GetAPCityName, myFont).Width >= 60
                    ' MeasureString ignores trailing spaces by default, so a dot is kept at the
                    ' end while padding to make the spaces count. It is stripped here on each pass
                    ' so only one dot remains.
                    If GetAPCityName.EndsWith(".") Then
                        GetAPCityName = GetAPCityName.Substring(0, GetAPCityName.Length - 1)
                    End If
                    GetAPCityName = GetAPCityName & "  ."
                Loop

                ' Drops the last dot, leaving the name padded with trailing spaces. For example,
                ' "Rome" ends as "Rome" plus the spaces that made the dotted form at least 60
                ' pixels wide.
                GetAPCityName = GetAPCityName.Substring(0, GetAPCityName.Length - 1)

            End If
        Else
            GetAPCityName = ""
        End If

        gr.Dispose()

    End Function

    Private Sub btnDump_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDump.Click

        Dim strOutput As String
        Dim nAP As Integer
        Dim nArrivals As Integer
        Dim nDepartures As Integer
        Dim nItem As Integer
        Dim strFileName As String

        nAP = lbAirports.SelectedIndex

        If listLegs.Count > 0 AndAlso nAP <> -1 Then

            strOutput = "Arrivals and departures for " & lbAirports.Items(nAP).ToString.ToUpper & vbNewLine & vbNewLine

            strOutput = strOutput & vbTab & vbTab & vbTab & "Arrivals" & vbTab & vbTab & vbTab & vbTab & _
                                    vbTab & vbTab & vbTab & _
                                    vbTab & vbTab & vbTab & _
                                    "Departures" & vbNewLine & vbNewLine
            strOutput = strOutput & "Time" & vbTab & _
                                    "F/R" & vbTab & _
                                    "  From" & vbTab & vbTab & _
                                    "S" & vbTab & _
                                    "M" & vbTab & _
                                    "T" & vbTab & _
                                    "W" & vbTab & _
                                    "T" & vbTab & _
                                    "F" & vbTab & _
                                    "S" & vbTab & _
                                    "Time" & vbTab & _
                                    "F/R" & vbTab & _
                                    "   To" & vbTab & vbTab & _
                                    "S" & vbTab & _
                                    "M" & vbTab & _
                                    "T" & vbTab & _
                                    "W" & vbTab & _
                                    "T" & vbTab & _
                                    "F" & vbTab & _
                                    "S" & vbNewLine & vbNewLine

            nArrivals = lbArrivals.Items.Count
            nDepartures = lbDepartures.Items.Count

            nAP = 0
            ' Runs for as many rows as the longer list. When arrivals run out, 11 tabs stand in
            ' for an arrival row so departures stay in their column. Example: 3 arrivals and 5
            ' departures give 5 rows, the last 2 starting with tabs.
            Do Until nAP >= nArrivals And nAP >= nDepartures
                If nAP < nArrivals Then
                    strOutput = strOutput & lbArrivals.Items(nAP).ToString
                Else
                    strOutput = strOutput & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                                            vbTab & vbTab & vbTab & vbTab & vbTab
                End If
                If nAP < nDepartures Then
                    strOutput = strOutput & vbTab & lbDepartures.Items(nAP).ToString
                End If

                strOutput = strOutput & vbNewLine
                nAP = nAP + 1
            Loop

            ' Overwrites the same file on every dump.
            strFileName = Application.StartupPath & "\Work\Arrivals and Departures.txt"
            My.Computer.FileSystem.WriteAllText(strFileName, strOutput, False)

            Beep()
            ' Opens the file in the program associated with text files.
            Dim pr As Process = Utilities.ShellOpen(strFileName)
            If pr IsNot Nothing Then pr.Dispose()

        Else

            ' No arrivals and departures to report
            MsgBox("No arrivals or departures to report.")

        End If

    End Sub

    ''' <summary>
    ''' Closing here ends ShowDialog in Open, which then returns the plan index of the
    ''' double-clicked item.
    ''' </summary>
    Private Sub SelectFPFromArrDep(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbArrivals.DoubleClick, lbDepartures.DoubleClick

        ' Set Flightplan index value if an arrival or departure item populated by this
        ' screen was double clicked on by the user

        If sender Is lbArrivals Then
            ' With nothing selected the dialog stays open.
            If lbArrivals.SelectedItem Is Nothing Then Exit Sub
            nFPIndex = CType(lbArrivals.SelectedItem, ADList).FPIndex
        Else
            If lbDepartures.SelectedItem Is Nothing Then Exit Sub
            nFPIndex = CType(lbDepartures.SelectedItem, ADList).FPIndex
        End If

        Me.Close()

    End Sub

End Class
End Namespace
