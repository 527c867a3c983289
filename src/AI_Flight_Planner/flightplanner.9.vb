' Part of the flight planner form that handles legs, airport lookups and airport files. Leg
' distance, duration and arrival time come from CalcDDE, which reads positions through
' GetAPPosData and combines GreatCircle, IsShortHaul and LegDuration. The airport database is kept
' in listAirportList as pipe-separated records sorted with AsciiCompare. listICAOIndex and
' listIATAIndex hold sorted "KEY,index" strings for binary search, so MakeAPIndicesLists must run
' again after the master list is loaded or changed. The lbLegs and lbAP list boxes hold leg and
' airport items, which are read, replaced and owner-drawn here.
Namespace AI_Flight_Planner
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declares the Win32 SendMessage call, used here only to send tab stops to the leg list box.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage")> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, _
        ByVal wMsg As Integer, _
        ByVal wParam As IntPtr, _
        ByVal lParam As IntPtr _
    ) As Integer
    End Function

    ''' <summary>
    ''' Win32 list box message that sets tab stop positions; its wParam is the number of stops and
    ''' its lParam points to an integer array.
    ''' </summary>
    Private Const LB_SETTABSTOPS As Integer = &H192

    ''' <summary>
    ''' Position of the IATA code within a pipe-split airport record. In these records field 9 is
    ''' the ICAO code and field 2 is the name shown in brackets.
    ''' </summary>
    Public Const APLIST_IATA As Integer = 10
    ''' <summary>
    ''' Number of fields in an airport record, so the fields run from 0 to APLIST_SIZE - 1.
    ''' </summary>
    Public Const APLIST_SIZE As Integer = 11

    ' Lists

    Friend WithEvents tbDepTime As System.Windows.Forms.TextBox
    Friend WithEvents tbDest As System.Windows.Forms.TextBox
    Friend WithEvents tbOrig As System.Windows.Forms.TextBox

    '----------------------------------------------------------------------------------------------------------------
    Private Sub GetLegDistanceAndETA(ByVal fETA As Boolean)

        ' Filled in by each GetUTCOffsetsByDes_AP call: first with the origin's offsets, then
        ' overwritten with the destination's.
        Dim bHasUTCOffset As Boolean
        Dim ddeResult As DDE
        Dim nDepTime As Integer
        ' A repeat of zero or less turns off the half-period warning at the end.
        Dim nRepeat As Integer = GetRepeatFromChk()
        Dim nUTCOffset_Std As Integer
        Dim nUTCOffset_Sum As Integer

        GetUTCOffsetsByDes_AP(Me.tbOrig.Text, bHasUTCOffset, nUTCOffset_Std, nUTCOffset_Sum)
        ' The departure time typed in is adjusted with the origin's offsets before it is passed to
        ' CalcDDE, so the ETA that comes back is in the same adjusted time base.
        nDepTime = AdjustForTimeZone(TimeValue(Me.tbDepTime.Text, nRepeat), True, nUTCOffset_Std, nUTCOffset_Sum, nRepeat)

        ddeResult = CalcDDE(GetAirportICAO(Me.tbOrig.Text), _
            GetAirportICAO(Me.tbDest.Text), _
            GetSelectedCruiseSpeed_AC(), _
            nDepTime)

        ' CalcDDE reports a missing or unusable airport by leaving Dist at 0, so a zero clears the
        ' field and greys out its label.
        If ddeResult.Dist = 0 Then
            Me.tbDist.Text = ""
            Me.lblDist.Enabled = False
        Else
            Me.tbDist.Text = CStr(ddeResult.Dist)
            Me.lblDist.Enabled = True
        End If

        If ddeResult.Duration = 0 Then
            Me.lblDuration.Enabled = False
            Me.tbDuration.Text = ""
        Else
            Me.lblDuration.Enabled = True
            ' Minutes are shown as h:mm; for example 135 gives 135 \ 60 = 2 and 135 Mod 60 = 15,
            ' so "2:15".
            Me.tbDuration.Text = (ddeResult.Duration \ 60) & ":" & Format(ddeResult.Duration Mod 60, "00")
        End If

        ' The offsets are reloaded for the destination so that the arrival time is shown in
        ' destination terms.
        GetUTCOffsetsByDes_AP(Me.tbDest.Text, bHasUTCOffset, nUTCOffset_Std, nUTCOffset_Sum)

        ' The text is built from the departure time plus the duration, not from ddeResult.ETA. ETA
        ' is only checked for being non-zero, which also covers a negative departure time.
        If fETA AndAlso ddeResult.ETA <> 0 Then
            Me.tbETA.Text = FormatTime(nDepTime, ddeResult.Duration, nUTCOffset_Std, nUTCOffset_Sum, GetRepeatFromChk(), False)
        Else
            Me.tbETA.Text = ""
        End If

        Me.lblETA.Enabled = (Me.tbETA.Text <> "")

        ' A return leg must fit in the same period. With a 1440 minute repeat, any duration of 720
        ' minutes or more raises the message.
        If nRepeat > 0 AndAlso ddeResult.Duration >= nRepeat / 2 Then
            MsgBox("The duration of this flight exceeds half the selected repeat period. A return flight is not possible within the selected period.")
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Friend Function CalcDDE(ByVal sICAO_Orig As String, _
            ByVal sICAO_Dest As String, _
            ByVal nCruise As Integer, _
            ByVal nDepTime As Integer) As DDE

        ' Each early Return hands back this fresh DDE untouched. Callers treat a zero Dist or
        ' Duration as not available.
        Dim ddeResult As New DDE
        Dim nDist As Double

        Dim nAzim As Double
        Dim nLat_Dest As Double
        Dim nLat_Orig As Double
        Dim nLon_Dest As Double
        Dim nLon_Orig As Double

        If sICAO_Orig = "" Then
            Return ddeResult
        End If

        If sICAO_Dest = "" Then
            Return ddeResult
        End If

        ' An airport whose position is unknown stops the calculation before GreatCircle is
        ' reached.
        If Not GetAPPosData(sICAO_Orig, nLat_Orig, nLon_Orig) Then
            Return ddeResult
        End If

        If Not GetAPPosData(sICAO_Dest, nLat_Dest, nLon_Dest) Then
            Return ddeResult
        End If

        ' GreatCircle puts the central angle in nDist; the azimuth output is not used afterwards.
        GreatCircle(nLat_Orig, nLon_Orig, nLat_Dest, nLon_Dest, nDist, nAzim, False)

        ' Scales the angle returned by GreatCircle to the distance unit used in the rest of the
        ' leg code.
        ddeResult.Dist = nDist * 3437.618199055711

        If ddeResult.Dist > 0 Then
            ' Duration is only worked out for a positive cruise speed, and ETA only when a
            ' departure time of zero or more is given. Otherwise those fields stay at their
            ' starting values.
            If nCruise > 0 Then
                ddeResult.Duration = LegDuration(ddeResult.Dist, _
                    nCruise, _
                    IsShortHaul(nLat_Orig, nLon_Orig, nLat_Dest, nLon_Dest))

                If nDepTime >= 0 Then
                    ddeResult.ETA = nDepTime + ddeResult.Duration
                End If
            End If
        End If

        Return ddeResult

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function DistanceBetweenAirports(ByVal sICAO_Orig As String, _
            ByVal sICAO_Dest As String) As Integer

        ' Returns -1 if either airport has no known position; otherwise the scaled great circle
        ' angle, converted to Integer.
        Dim nDist As Double
        Dim nLat_Dest As Double
        Dim nLat_Orig As Double
        Dim nLon_Dest As Double
        Dim nLon_Orig As Double

        If Not GetAPPosData(sICAO_Orig, nLat_Orig, nLon_Orig) Then
            Return -1
        End If

        If Not GetAPPosData(sICAO_Dest, nLat_Dest, nLon_Dest) Then
            Return -1
        End If

        ' The literal 0 fills the azimuth argument, whose value is discarded.
        GreatCircle(nLat_Orig, nLon_Orig, nLat_Dest, nLon_Dest, nDist, 0, False)

        Return nDist * 3437.7467707849396

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Public Function GetAPPosData(ByVal sAP As String, _
            ByRef nLat As Double, _
            ByRef nLon As Double) As Boolean

        ' Position data comes from the airport list item for this ICAO code. The ByRef outputs are
        ' left unchanged when False is returned.
        Dim ap As APListItem = GetListItemByICAO_AP(sAP)

        If ap IsNot Nothing AndAlso ap.PositionKnown Then
            nLat = ap.Latitude
            nLon = ap.Longitude
            Return True
        Else
            Return False
        End If

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function DDMMmmToRadians(ByVal sPos As String) As Double

        ' Parses text such as "N51*28.5". The first letter is the hemisphere, the whole degrees
        ' follow it, and decimal minutes come after "*".
        Dim nSeperate As Integer
        Dim nValue As Double = 0

        If Not sPos Is Nothing Then
            If sPos.Length >= 3 Then
                ' Val reads digits until the first character that is not numeric, so "51*28.5"
                ' gives 51 degrees. Val always uses a period as the decimal separator, whatever
                ' the culture.
                nValue = Val(sPos.Substring(1))
                nSeperate = sPos.IndexOf("*")
                If nSeperate >= 0 Then
                    ' Adds minutes divided by 60; 28.5 becomes 0.475, giving 51.475 degrees. The
                    ' space appended to the text keeps Substring in range when "*" is the last
                    ' character.
                    nValue += Val((sPos & " ").Substring(nSeperate + 1)) / 60
                End If
                ' South and west hemispheres are negative.
                If sPos.Chars(0) = "S" Or sPos.Chars(0) = "W" Then nValue = -nValue
            End If
        End If

        ' Degrees to radians (pi / 180). Nothing, and text shorter than three characters, both
        ' return 0.
        Return nValue * 0.017453292519943295

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function IsShortHaul(ByVal nLat_Orig As Double, _
            ByVal nLon_Orig As Double, _
            ByVal nLat_Dest As Double, _
            ByVal nLon_Dest As Double) As Boolean

        ' If within adjacent 30 degree sectors of longitude and latitude
        ' it's a short haul flight.
        ' Intended to include e.g. Scandinavia, Europe, EW Coast US if not EW Coast to EW Coast,
        ' South America.

        Dim nSecLat_Delta As Integer
        Dim nSecLon_Delta As Integer
        Dim nSector_Dest As Integer
        Dim nSector_Orig As Integer


        ' SectorFromPosition packs two sector numbers into one integer: the low 16 bits are masked
        ' out as the longitude sector and the bits above are shifted down as the latitude sector.
        nSector_Orig = SectorFromPosition(nLat_Orig, nLon_Orig)
        nSector_Dest = SectorFromPosition(nLat_Dest, nLon_Dest)

        nSecLon_Delta = Math.Abs((nSector_Dest And &HFFFF) - (nSector_Orig And &HFFFF))
        nSecLat_Delta = Math.Abs((nSector_Dest >> 16) - (nSector_Orig >> 16))
        ' Counts as short haul only when both longitude and latitude are within one sector. A
        ' longitude difference of 383 or more, or a latitude difference of 255 or more, is also
        ' accepted as adjacent, which pairs sectors at the two ends of the numbering.
        If (nSecLon_Delta <= 1 Or nSecLon_Delta >= 383) AndAlso _
                (nSecLat_Delta <= 1 Or nSecLat_Delta >= 255) Then
            Return True
        Else
            Return False
        End If

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function LegDuration(ByVal nDist As Integer, _
            ByVal nCruise As Integer, _
            ByVal fShortHaul As Boolean) As Integer

        ' Durations are in minutes, and distance and cruise speed use the same unit base. The
        ' Double result is converted to Integer on return.
        Dim nTempLegDuration As Double
        Dim Nc As Double

        ' Integer division rounds the cruise speed down to an even number, so 451 becomes 450.
        nCruise = (nCruise \ 2) * 2

        If fShortHaul Then
            ' Short haul legs treat one tenth of the cruise speed as a separate distance
            ' allowance.
            Nc = 0.1 * nCruise
            If Nc > nDist Then
                ' Because Nc / nCruise is always 0.1, legs shorter than Nc all get 0.1 * 40 + 15 =
                ' 19 minutes.
                nTempLegDuration = Nc / nCruise * (60 - 20) + 15
            Else
                ' The remaining distance is flown at cruise, plus 25 minutes. At cruise 450 and
                ' distance 300: Nc = 45, (255 / 450) * 60 = 34, plus 25 gives 59 minutes.
                nTempLegDuration = (nDist - Nc) / nCruise * 60 + 10 + 15
            End If
        Else
            ' Long haul adds 30 minutes to the cruise time. At 3000 and 450: 3000 / 450 * 60 =
            ' 400, plus 30 gives 430 minutes.
            nTempLegDuration = nDist / nCruise * 60 + 15 + 15
        End If

        Return nTempLegDuration

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Sub SetLegListTabStops()

        ' Tab stop positions for the leg list, in dialog template units as LB_SETTABSTOPS expects.
        Dim aTS() As Integer = {35, 65, 102, 128, 166, 192, 210, 224, 238, 252, 266, 280, 294}

        ' The array is pinned so the garbage collector cannot move it while the native list box
        ' reads it through the pointer.
        Dim hGCHandle = System.Runtime.InteropServices.GCHandle.Alloc(aTS, Runtime.InteropServices.GCHandleType.Pinned)
        Dim pfirstElement = hGCHandle.AddrOfPinnedObject
        Dim msgResult = SendMessage(Me.lbLegs.Handle, LB_SETTABSTOPS, New IntPtr(aTS.Length), pfirstElement)
        ' SendMessage is synchronous, so the handle can be freed as soon as the call returns.
        hGCHandle.Free()

    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Private Sub OnDrawItem_Legs(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.DrawItemEventArgs)

        ' Base x offset for the drawn columns. Destination and arrival sit 90 and 45 pixels before
        ' it; flight number, altitude and weekday marks sit after it.
        Const nEventsIndentVal As Integer = 165

        Dim bCombinedLegButton As Boolean
        Dim BIs As SolidBrush
        Dim leg As New LGListItem
        Dim nFN As Integer
        Dim sTxt As String

        ' DrawItem can be raised with an index outside the list, for example -1 on an empty list,
        ' so only valid indices are drawn.
        If e.Index >= 0 And e.Index < Me.lbLegs.Items.Count Then
            Dim r As Rectangle = e.Bounds
            Dim x As Integer = r.X
            Dim y As Integer = r.Y
            Dim g As Graphics = e.Graphics
            Dim f As Font = e.Font
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                e.Graphics.FillRectangle(SystemBrushes.Highlight, r)
                ' Selected rows are white text on the highlight colour; others are black on the
                ' window colour. The brush is disposed at the end of the branch.
                BIs = New SolidBrush(Color.FromName("White"))
            Else
                e.Graphics.FillRectangle(SystemBrushes.Window, r)
                BIs = New SolidBrush(Color.FromName("Black"))
            End If

            Dim nRepeat As Integer = GetRepeatFromChk()
            ' With no repeat selected, times are formatted against a 24-hour (1440 minute) period.
            If nRepeat <= 0 Then nRepeat = 24 * 60

            ' Passed only to the departure time formatting: the weekly view with consolidation
            ' switched off.
            bCombinedLegButton = Me.rbWeek.Checked AndAlso Not Me.chkConsolidate.Checked

            leg = Me.lbLegs.Items(e.Index)

            sTxt = CStr(e.Index + 1)
            nFN = CStr(Me.lbLegs.Items.Count).Length - sTxt.Length
            ' Two spaces per missing digit align the leg numbers. With 12 legs, item 3 has one
            ' digit fewer and gets "  (3)  ".
            sTxt = "".PadLeft(nFN + nFN, " "c) & "(" & sTxt & ")  "

            ' A leg with no destination is drawn as its number only.
            If leg.Dest_ICAO = "" Then
                e.Graphics.DrawString(sTxt, e.Font, BIs, x, y)
            Else
                e.Graphics.DrawString(sTxt & _
                    FormatTime(leg.DepTime, 0, leg.Orig_UTCOffset_Std, leg.Orig_UTCOffset_Sum, nRepeat, bCombinedLegButton), _
                    e.Font, BIs, x, y)

                ' In IATA mode a destination without an IATA code falls back to "*" plus its ICAO
                ' code. This is the same prefix that GetAirportIndexByDes reads as "this is ICAO".
                If Me.chkIATA.Checked Then
                    sTxt = leg.Dest_IATA
                    If sTxt = "" Then
                        sTxt = "*" & leg.Dest_ICAO
                    End If
                Else
                    sTxt = leg.Dest_ICAO
                End If

                e.Graphics.DrawString(sTxt, f, BIs, x + nEventsIndentVal - 90, y)
                ' Arrival is departure plus duration, formatted with the destination's UTC
                ' offsets.
                e.Graphics.DrawString(FormatTime(leg.DepTime, leg.Duration, leg.Dest_UTCOffset_Std, leg.Dest_UTCOffset_Sum, nRepeat, False), f, BIs, x + nEventsIndentVal - 45, y)

                sTxt = CStr(leg.FN)
                sTxt = sTxt.PadLeft(APLIST_IATA - sTxt.Length, " "c)
                If leg.TNG Then
                    ' This works only if the end of the string is blank
                    ' so am using "padleft" in the calling sub to ensure this
                    ' can't otherwise think of a better way
                    sTxt &= "       x"
                End If
                e.Graphics.DrawString(sTxt, f, BIs, x + nEventsIndentVal, y)

                sTxt = CStr(leg.Alt)
                sTxt = sTxt.PadLeft(8 - sTxt.Length, " "c)
                If leg.UseFN > 0 Then
                    ' This works only if the end of the string is blank
                    ' so am using "padleft" in the calling sub to ensure this
                    ' can't otherwise think of a better way
                    sTxt &= "       x"
                End If
                e.Graphics.DrawString(sTxt, f, BIs, x + nEventsIndentVal + 75, y)

                ' Seven weekday columns, 21 pixels apart starting at offset 312. A "#" is drawn
                ' for each day set in DOW.
                nFN = nEventsIndentVal + 147
                For nFN2 As Integer = 0 To 6
                    If leg.DOW(nFN2) Then
                        e.Graphics.DrawString("#", f, BIs, x + nFN, y)
                    End If
                    nFN += 21
                Next
            End If
            BIs.Dispose()

        End If

    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Private Function PutItemIntoList_LG(ByRef leg As LGListItem, _
            ByVal nIndex As Integer, _
            ByVal fSelect As Boolean) As Integer

        ' Adds new/updates existing item in list
        ' Returns index into list or -1 if error

        If nIndex < Me.lbLegs.Items.Count Then
            ' An index of -1 appends the leg, an index of zero or more replaces the item there,
            ' and any other negative index uses the current selection. When nothing is selected,
            ' nothing is inserted and -1 is returned.
            If nIndex = -1 Then
                nIndex = Me.lbLegs.Items.Add(leg)
            Else
                If nIndex >= 0 Then
                    Me.lbLegs.Items.RemoveAt(nIndex)
                Else
                    nIndex = Me.lbLegs.SelectedIndex
                End If
                If nIndex <> -1 Then
                    Me.lbLegs.Items.Insert(nIndex, leg)
                End If
            End If

            ' bConsolidate is shared form state. Setting Sorted to True re-sorts the items by
            ' their text, and switching it back off lets later inserts keep their positions. The
            ' returned index is the one from before this sort.
            If bConsolidate Then
                If leg.Dest_ICAO <> "" Then Me.lbLegs.Sorted = True
            End If

            Me.lbLegs.Refresh()
            Me.lbLegs.Sorted = False

            ' Stores the leg's text, which is what ListBox.FindString in GetListItemIndexByStr_LG
            ' matches against.
            Me.sCurrentLeg = leg.ToString

            If fSelect Then
                If nIndex <> -1 Then Me.lbLegs.SelectedIndex = nIndex
            End If
        Else
            ' An index at or beyond Count is rejected without changing the list.
            nIndex = -1
        End If

        Return nIndex

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Sub RefreshList_LG()

        ' Assigning each item back to itself makes the list box re-read its text and redraw it
        ' after the item has changed.
        For nItemIndex As Integer = 0 To Me.lbLegs.Items.Count - 1
            Me.lbLegs.Items(nItemIndex) = Me.lbLegs.Items(nItemIndex)
        Next

    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Private Function GetListItemByIndex_LG(ByVal nIndex As Integer) As LGListItem

        ' Returns data for item at location nIndex in list or nothing if error

        Dim leg As New LGListItem

        ' Indices outside the list, including -1 for no selection, return Nothing.
        If nIndex >= 0 AndAlso nIndex < Me.lbLegs.Items.Count Then
            leg = Me.lbLegs.Items(nIndex)
            Return leg

        End If

        Return Nothing

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function GetSelectedListItem_LG() As LGListItem

        ' Returns data for selected item in list

        Return GetListItemByIndex_LG(Me.lbLegs.SelectedIndex)

    End Function
    '----------------------------------------------------------------------------------------------------------------
    Private Function GetListItemIndexByStr_LG(ByVal sLeg As String) As Integer

        ' Returns index to string from list or -1 if error

        Return Me.lbLegs.FindString(sLeg)

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function GetLegListDestAPByIndex(ByVal nIndex As Integer) As String

        ' Returns "" for an index outside the list.
        Dim leg As LGListItem = GetListItemByIndex_LG(nIndex)
        If Not leg Is Nothing Then
            Return leg.Dest_ICAO
        Else
            Return ""
        End If

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function DeleteListItemByIndex_LG(ByVal nIndex As Integer) As Integer

        Dim nCurrentSel As Integer

        ' Only the current selection is moved. If the deleted item was selected, the item that
        ' slides into its place is selected, or the one before it if the last item went. For
        ' example, with three items, deleting selected index 2 selects index 1.
        If nIndex >= 0 AndAlso nIndex < Me.lbLegs.Items.Count Then
            nCurrentSel = Me.lbLegs.SelectedIndex
            Me.lbLegs.Items.RemoveAt(nIndex)
            If nIndex = nCurrentSel Then
                If nIndex = Me.lbLegs.Items.Count Then nIndex = nIndex - 1
                If nIndex >= 0 Then Me.lbLegs.SelectedIndex = nIndex
            End If
        Else
            ' A deleted index that was not selected is returned unchanged. Deleting the only item,
            ' or passing a bad index, returns -1.
            nIndex = -1
        End If

        Return nIndex

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function DeleteSelectedListItem_LG() As Integer

        ' Returns index of item after item being deleted or -1 if error
        ' If last item being deleted then index of item before item being deleted is returned

        Return DeleteListItemByIndex_LG(Me.lbLegs.SelectedIndex)

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function UnknownLocalTimeInList_LG() As Boolean

        ' Returns true if one or more UTC offset not known in list

        Dim b As Boolean = False
        ' Stops at the first leg missing either offset. An empty list returns False.
        Dim c As LGListItem

        For nItemIndex As Integer = 0 To Me.lbLegs.Items.Count - 1
            c = Me.lbLegs.Items(nItemIndex)
            If Not c.Orig_HasUTCOffset OrElse Not c.Dest_HasUTCOffset Then
                b = True
                Exit For
            End If
        Next

        Return b

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function ConsolidateLeg(ByVal leg As LGListItem) As Integer

        ' Called to check if same leg comes up more than once (legs to be consolidated)
        ' Returns index within list of matching item, or -1 if no other item found in list
        Dim legTemp As LGListItem
        Dim nDepTime As Integer
        Dim nRepeat As Integer

        nRepeat = GetRepeatFromChk()

        ' Departure times are compared as minutes within a day, so 1445 is taken as 5.
        nDepTime = leg.DepTime Mod 1440

        ' The first item that matches destination, flight number, UseFN and altitude, and departs
        ' within two minutes, is the one returned. Its weekdays are combined with the new leg's
        ' through CombineLegDOW.
        For nItemIndex As Integer = 0 To Me.lbLegs.Items.Count - 1
            legTemp = Me.lbLegs.Items(nItemIndex)
            If legTemp.Dest_ICAO = leg.Dest_ICAO Then
                If legTemp.FN = leg.FN Then
                    If legTemp.UseFN = leg.UseFN Then
                        If legTemp.Alt = leg.Alt Then
                            If Math.Abs((legTemp.DepTime Mod 1440) - nDepTime) <= 2 Then
                                If Not CombineLegDOW(legTemp.DOW, leg.DOW) Then
                                    ' If CombineLegDOW returns False, the match is reported as -1,
                                    ' the same value as no match.
                                    nItemIndex = -1
                                Else
                                    ' When the merge succeeds, the new leg takes the combined
                                    ' weekday data from the existing item.
                                    leg.DOW = legTemp.DOW
                                End If
                                Return nItemIndex
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return -1

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function CheckMultListItemsSelected_LG(ByVal bErrMsg As Boolean) As Integer

        ' Returns -1 when several legs are selected. Otherwise it returns SelectedIndex, which is
        ' also -1 when nothing is selected.
        If Me.lbLegs.SelectedIndices.Count > 1 Then
            If bErrMsg Then
                MsgBox("Multiple legs selected. Please select only one.")
            End If
            Return -1
        Else
            Return Me.lbLegs.SelectedIndex
        End If

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Friend Function GetAirportIndexByICAO(ByVal sICAO As String) As Integer

        ' Uses listICAOIndex, which MakeAPIndicesLists must have built from the current airport
        ' list.
        Dim nIndx As Integer
        Dim s As String

        sICAO = ExtractAPDes(sICAO)
        ' Codes of two characters or fewer are not looked up.
        If sICAO.Length <= 2 Then Return -1

        ' Each index entry has digits after the comma, so "KEY," is never found exactly.
        ' BinarySearch then returns the bitwise complement of the first larger entry, and -x - 1
        ' turns it back into that position. With {"EDDF,3", "EGLL,0"}, searching "EGLL," gives -2,
        ' then 1.
        nIndx = -Me.listICAOIndex.BinarySearch(sICAO & ",") - 1

        If nIndx < Me.listICAOIndex.Count Then
            s = Me.listICAOIndex(nIndx)
            ' The entry found is only the first one sorted after the key, so its prefix is checked
            ' to confirm the code matches.
            If s.StartsWith(sICAO & ",") Then
                ' Val reads the list position after the comma. The range check guards against an
                ' index list that is out of step with listAirportList.
                nIndx = Val((s & " ").Substring((s & ",").IndexOf(",") + 1))
                If nIndx >= 0 AndAlso nIndx < Me.listAirportList.Count Then Return nIndx
            End If
        End If
        Return -1

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Friend Function GetAirportIndexByIATA(ByVal sIATA As String) As Integer

        Dim nIndx As Integer
        Dim s As String

        sIATA = ExtractAPDes(sIATA)
        ' IATA lookups accept exactly three characters.
        If sIATA.Length <> 3 Then Return -1

        nIndx = -Me.listIATAIndex.BinarySearch(sIATA & ",") - 1

        If nIndx < Me.listIATAIndex.Count Then
            s = Me.listIATAIndex(nIndx)
            If s.StartsWith(sIATA & ",") Then
                nIndx = Val((s & " ").Substring((s & ",").IndexOf(",") + 1))
                If nIndx >= 0 AndAlso nIndx < Me.listAirportList.Count Then Return nIndx
            End If
        End If
        Return -1

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Friend Function GetAirportIndexByDes(ByVal sDes As String) As Integer

        ' In IATA mode a leading "*" marks the text as an ICAO code; anything else is looked up as
        ' IATA. In ICAO mode every designator is looked up as ICAO.
        If Me.chkIATA.Checked Then
            If sDes.StartsWith("*") Then
                sDes = sDes.Substring(1)
            Else
                Return GetAirportIndexByIATA(sDes)
            End If
        End If

        Return GetAirportIndexByICAO(sDes)

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Friend Function GetAirportICAO(ByVal sDes As String) As String

        Dim nIndx As Integer
        Dim sTemp As String

        nIndx = GetAirportIndexByDes(sDes)
        ' Field 9 of the record is the ICAO code.
        If nIndx <> -1 Then Return Split(Me.listAirportList(nIndx), "|")(9)

        If Me.chkIATA.Checked Then Return ""

        ' In ICAO mode an unlisted designator of 3 or 4 characters is still returned as its first
        ' word in upper case. In IATA mode an unlisted one returns "".
        sTemp = sDes.Substring(0, (sDes & " ").IndexOf(" ")).ToUpper
        nIndx = sTemp.Length
        If nIndx >= 3 AndAlso nIndx <= 4 Then Return sTemp

        Return ""

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Friend Function GetAirportDesByICAO(ByVal sICAO As String, ByVal fCity As Boolean) As String

        Dim nIndx As Integer = -1
        Dim s As String = ""

        ' Can only handle ICAO given as argument. sDes returned is ICAO, *ICAO or IATA as user specified

        sICAO = sICAO.Substring(0, (sICAO & " ").IndexOf(" ")).ToUpper

        If Me.chkIATA.Checked Then
            nIndx = GetAirportIndexByICAO(sICAO)
            ' Shows the IATA code, or "*ICAO" if the airport has none or is not listed.
            If nIndx <> -1 Then s = Split(Me.listAirportList(nIndx), "|")(APLIST_IATA)
            If s = "" Then
                s = "*" & sICAO
            End If
        Else
            s = sICAO
        End If

        If fCity Then
            ' In ICAO mode no lookup has been done yet, so the ICAO code is looked up here. The
            ' name in field 2 is appended in brackets only when the airport is found.
            If nIndx = -1 Then nIndx = GetAirportIndexByICAO(s)
            If nIndx <> -1 Then s &= " (" & Split(Me.listAirportList(nIndx), "|")(2) & ")"
        End If

        Return s

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Friend Function GetAirportIATAByICAO(ByVal sICAO As String) As String

        Dim nIndx As Integer = -1
        Dim s As String = ""

        ' Can only handle ICAO given as argument. sDes returned is IATA (user may not want to use this)

        sICAO = sICAO.Substring(0, (sICAO & " ").IndexOf(" ")).ToUpper

        ' Returns "" when the airport is not listed or has no IATA code.
        nIndx = GetAirportIndexByICAO(sICAO)
        If nIndx <> -1 Then s = Split(Me.listAirportList(nIndx), "|")(APLIST_IATA)

        Return s

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Friend Function GetAirportDataByIndex(ByVal nIndex As Integer) As String()

        If nIndex >= 0 AndAlso nIndex < Me.listAirportList.Count Then
            Return Split(Me.listAirportList(nIndex), "|")
        Else
            ' An index outside the list gives an empty record with no code.
            Return EmptyAirport("")
        End If

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Friend Function GetAirportDataByICAO(ByVal sICAO As String) As String()

        Dim nIndx As Integer

        nIndx = GetAirportIndexByICAO(sICAO)
        If nIndx <> -1 Then
            Return Split(Me.listAirportList(nIndx), "|")
        Else
            Return EmptyAirport(sICAO)
        End If

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Friend Function GetAirportDataByDes(ByVal sDes As String) As String()

        Dim nIndx As Integer

        nIndx = GetAirportIndexByDes(sDes)
        If nIndx <> -1 Then
            Return Split(Me.listAirportList(nIndx), "|")
        Else
            ' In IATA mode only a "*"-prefixed designator is known to be an ICAO code, so a plain
            ' unknown IATA code leaves the placeholder record without one.
            If Me.chkIATA.Checked Then
                If sDes.StartsWith("*") Then
                    sDes = sDes.Substring(1)
                Else
                    sDes = ""
                End If
            End If
            Return EmptyAirport(sDes)
        End If

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function GetUTCOffsetByICAO(ByVal sICAO As String, _
            ByRef nUTCOffset_Std As Integer, _
            ByRef nUTCOffset_Sum As Integer, _
            ByRef bHasUTCOffset As Boolean) As String()

        Dim aInfo(APLIST_SIZE - 1) As String
        Dim sGMTOffset_Std As String = ""
        Dim sGMTOffset_Sum As String = ""

        ' The array allocated above is replaced by this result. An unknown airport gives the
        ' EmptyAirport record, whose first three fields are "-".
        aInfo = GetAirportDataByICAO(sICAO)

        GetLocalTime(aInfo(0), aInfo(1), aInfo(2), sGMTOffset_Std, sGMTOffset_Sum)
        ' An empty standard offset means no local time is known, and both offsets are then
        ' reported as 0.
        bHasUTCOffset = (sGMTOffset_Std <> "")
        If bHasUTCOffset Then
            ' Offsets are given in hours and returned in minutes: "-5" gives -300, and "5.5" gives
            ' 330.
            nUTCOffset_Std = Val(sGMTOffset_Std) * 60
            nUTCOffset_Sum = Val(sGMTOffset_Sum) * 60
        Else
            nUTCOffset_Std = 0
            nUTCOffset_Sum = 0
        End If

        Return aInfo

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Public Function EmptyAirport(ByVal sICAO As String) As String()

        Dim aInfo(APLIST_SIZE - 1) As String

        ' Clears all eleven fields, from 0 through APLIST_IATA.
        For nInfoIndex As Integer = 0 To APLIST_IATA
            aInfo(nInfoIndex) = ""
        Next

        If sICAO.StartsWith("*") Then sICAO = sICAO.Substring(1)
        ' A "*" prefix is removed, and only the first word is kept, in upper case, as the ICAO
        ' field. Fields 0 to 3 become "-".
        aInfo(9) = sICAO.Substring(0, (sICAO & " ").IndexOf(" ")).ToUpper
        aInfo(0) = "-"
        aInfo(1) = "-"
        aInfo(2) = "-"
        aInfo(3) = "-"

        Return aInfo

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Sub UpdateAirportFromText(ByVal sAP_TTools As String, ByRef aplist As String())

        Dim aTemp As String()

        aTemp = Split(sAP_TTools, ",")
        ' Accepted only with exactly four comma-separated values. Values 1 and 2 go to fields 4
        ' and 5, value 3 is divided by 3.28 and formatted with one decimal for field 6, and fields
        ' 7 and 8 are set to "*".
        If aTemp.GetUpperBound(0) = 3 Then
            aplist(4) = aTemp(1)
            aplist(5) = aTemp(2)
            aplist(6) = Format(Val(aTemp(3)) / 3.28, "#.0")
            aplist(7) = "*"
            aplist(8) = "*"
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Friend Sub AddToAirportList(ByRef sAP As String)

        Dim nIndx As Integer

        ' The list stays sorted with AsciiCompare. A record that is already present (index of zero
        ' or more) is not added again.
        nIndx = Me.listAirportList.BinarySearch(sAP, New AsciiCompare)
        If nIndx < 0 Then
            nIndx = -nIndx - 1
            If nIndx < Me.listAirportList.Count Then
                Me.listAirportList.Insert(nIndx, sAP)
            Else
                Me.listAirportList.Add(sAP)
            End If
            ' Inserting moves later records to new positions, so both index lists are rebuilt.
            MakeAPIndicesLists()
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Friend Sub SaveAirportList(ByVal bMaster As Boolean)

        Dim srOut As IO.StreamWriter
        Dim sFN As String

        If bMaster Then
            sFN = Application.StartupPath & "\AirportList"
        Else
            sFN = Application.StartupPath & "\AirportList-custom"
        End If


        ' The previous file is copied to .bak, overwriting any older backup, before it is
        ' rewritten.
        If My.Computer.FileSystem.FileExists(sFN & ".dat") Then
            My.Computer.FileSystem.CopyFile(sFN & ".dat", sFN & ".bak", True)
        End If
        ' Opened with append set to False, so the whole file is replaced, one record per line, in
        ' ASCII.
        srOut = My.Computer.FileSystem.OpenTextFileWriter(sFN & ".dat", False, System.Text.Encoding.ASCII)

        For nIndex As Integer = 0 To Me.listAirportList.Count - 1
            srOut.WriteLine(Me.listAirportList(nIndex))
        Next

        srOut.Close()
        srOut.Dispose()


    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Friend Sub SaveAirportListUpdates(ByRef listUpdates As List(Of String))

        Dim srOut As IO.StreamWriter
        Dim sFN As String

        sFN = Application.StartupPath & "\AirportList-Updates"

        ' Same backup-then-overwrite pattern as SaveAirportList, but it writes the given update
        ' lines instead of the airport list.
        If My.Computer.FileSystem.FileExists(sFN & ".dat") Then
            My.Computer.FileSystem.CopyFile(sFN & ".dat", sFN & ".bak", True)
        End If
        srOut = My.Computer.FileSystem.OpenTextFileWriter(sFN & ".dat", False, System.Text.Encoding.ASCII)

        For nIndex As Integer = 0 To listUpdates.Count - 1
            srOut.WriteLine(listUpdates(nIndex))
        Next

        srOut.Close()
        srOut.Dispose()

    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Friend Function GetAirportList(ByVal bMaster As Boolean) As Boolean

        Dim srIn As IO.StreamReader
        Dim sFN As String

        If bMaster Then
            sFN = ""
        Else
            sFN = "-Custom"
        End If

        sFN = "AirportList" & sFN & ".dat"

        ' A missing file leaves all three lists untouched and returns False after telling the
        ' user.
        If My.Computer.FileSystem.FileExists(Application.StartupPath & "\" & sFN) Then
            ' The index lists are cleared but not rebuilt here, so MakeAPIndicesLists must be
            ' called before any lookup by code.
            Me.listAirportList.Clear()
            Me.listICAOIndex.Clear()
            Me.listIATAIndex.Clear()
            srIn = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\" & sFN, System.Text.Encoding.ASCII)
            While Not srIn.EndOfStream
                Me.listAirportList.Add(srIn.ReadLine)
            End While

            srIn.Close()
            srIn.Dispose()

            ' Sorting with AsciiCompare gives the order that AddToAirportList's binary search
            ' relies on.
            Me.listAirportList.Sort(New AsciiCompare)
            Return True
        Else
            MsgBox("Unable to find """ & sFN & """")
            Return False
        End If

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Friend Sub MakeAPIndicesLists()

        Dim aApt As String()
        Dim nApt As String
        Dim nIndex As Integer

        Me.listICAOIndex.Clear()
        Me.listIATAIndex.Clear()

        For nIndex = 0 To Me.listAirportList.Count - 1
            ' The list position is stored as text after the comma in each "KEY,index" entry.
            nApt = nIndex
            aApt = Split(Me.listAirportList(nIndex), "|")
            Me.listICAOIndex.Add(aApt(9) & "," & nApt)
            ' Airports with an empty IATA field are left out of the IATA index.
            If aApt(APLIST_IATA) <> "" Then
                Me.listIATAIndex.Add(aApt(APLIST_IATA) & "," & nApt)
            End If
        Next

        ' Both lists use the default string sort, which matches the default comparer used by their
        ' BinarySearch calls.
        Me.listICAOIndex.Sort()
        Me.listIATAIndex.Sort()

    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Private Function ExtractAPDes(ByVal sAP As String) As String

        ' Keeps the text before the first space, trimmed and upper case, so "egll (London)" gives
        ' "EGLL".
        Return sAP.Substring(0, (sAP & " ").IndexOf(" ")).Trim.ToUpper

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Sub RefreshList_AP()

        ' Re-assigning each airport item forces the list box to refresh its displayed text.
        For nItemIndex As Integer = 0 To Me.lbAP.Items.Count - 1
            Me.lbAP.Items(nItemIndex) = Me.lbAP.Items(nItemIndex)
        Next

    End Sub

    '----------------------------------------------------------------------------------------------------------------
    Friend Function FileLineToListItem_AP(ByVal sAP As String, _
            ByVal ap As APListItem, _
            ByRef sMsg As String) As Boolean

        Dim sCoords As String()
        Dim sTemp As String = ""
        Dim nTokenCount As Integer

        sCoords = Split(sAP, ",")
        ' Blank lines, ";" lines and "//" lines are skipped, but still count as valid and return
        ' True without any field being set.
        If sCoords(0).Trim <> "" AndAlso Not sCoords(0).StartsWith(";") AndAlso Not sCoords(0).StartsWith("//") Then
            nTokenCount = sCoords.GetUpperBound(0)
            ' The upper bound must be exactly 3, meaning four fields: ICAO, latitude, longitude
            ' and elevation. Any other count adds an error text to sMsg.
            If nTokenCount < 3 Then
                sTemp = "Too few data fields"
            ElseIf nTokenCount < 4 Then
                ap.ICAO = sCoords(0)
                ap.Latitude = DDMMmmToRadians(sCoords(1))
                ap.Longitude = DDMMmmToRadians(sCoords(2))
                ' Elevation is stored divided by 3.28. ListItemToFileLine_AP multiplies by 3.28
                ' when writing, so the two conversions match.
                ap.Elevation = Val(sCoords(3)) / 3.28
                ap.PositionKnown = True
            Else
                sTemp = "Too many data fields"
            End If
        End If

        ap.Valid = (sTemp = "")
        sMsg &= sTemp

        Return sTemp = ""

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Friend Function ListItemToFileLine_AP(ByVal ap As APListItem) As String

        ' Builds the same four-field line that FileLineToListItem_AP reads, with a period forced
        ' as the decimal separator, to match Val on the way back in.
        Return ap.ICAO & "," & _
            PeriodAsDecSeperator(RadiansToDDMMmm(ap.Latitude, True)) & "," & _
            PeriodAsDecSeperator(RadiansToDDMMmm(ap.Longitude, False)) & "," & _
            Format(ap.Elevation * 3.28, "#####.")

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function UnknownIATAInList_AP() As Boolean

        ' Returns true if one or more IATA not known in list

        Dim b As Boolean = False
        Dim c As APListItem

        For nItemIndex As Integer = 0 To Me.lbAP.Items.Count - 1
            c = Me.lbAP.Items(nItemIndex)
            ' Stops at the first airport without an IATA code. An empty list returns False.
            If c.IATA = "" Then
                b = True
                Exit For
            End If
        Next

        Return b

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function UnknownLocalTimeInList_AP() As Boolean

        ' Returns true if one or more UTC offset not known in list

        Dim b As Boolean = False
        Dim c As APListItem

        For nItemIndex As Integer = 0 To Me.lbAP.Items.Count - 1
            c = Me.lbAP.Items(nItemIndex)
            ' Returns True as soon as any airport lacks a UTC offset.
            If Not c.HasUTCOffset Then
                b = True
                Exit For
            End If
        Next

        Return b

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function GetListIndexByDes_AP(ByVal sAP As String) As Integer

        ' Returns item index of AP in list or -1 if not found

        Dim bIsIATA As Boolean = False

        ' Uses the same rule as GetAirportIndexByDes: in IATA mode a leading "*" marks an ICAO
        ' code. The search is a linear scan of lbAP, not of the airport database.
        sAP = sAP.Substring(0, (sAP & " ").IndexOf(" ")).Trim.ToUpper
        If Me.chkIATA.Checked Then
            If sAP.StartsWith("*") Then
                sAP = sAP.Substring(1)
            Else
                bIsIATA = True
            End If
        End If

        For nIndex As Integer = 0 To Me.lbAP.Items.Count - 1
            If bIsIATA Then
                If CType(Me.lbAP.Items(nIndex), APListItem).IATA = sAP Then
                    Return nIndex
                End If
            Else
                If CType(Me.lbAP.Items(nIndex), APListItem).ICAO = sAP Then
                    Return nIndex
                End If
            End If
        Next

        Return -1

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Private Function GetListIndexByICAO_AP(ByVal sICAO As String) As Integer

        ' Returns item index of AP in list or -1 if not found

        sICAO = sICAO.Substring(0, (sICAO & " ").IndexOf(" ")).Trim.ToUpper

        ' A linear scan of the airport list box by ICAO code only; the first match wins.
        For nIndex As Integer = 0 To Me.lbAP.Items.Count - 1
            If CType(Me.lbAP.Items(nIndex), APListItem).ICAO = sICAO Then
                Return nIndex
            End If
        Next

        Return -1

    End Function

    '----------------------------------------------------------------------------------------------------------------
    Friend Function PositionKnownByICAO_AP(ByVal sICAO As String) As Boolean

        Dim ap As APListItem = GetListItemByICAO_AP(sICAO)
        ' False both when the airport is not listed and when its position is unknown.
        If ap Is Nothing OrElse Not ap.PositionKnown Then Return False
        Return True

    End Function


End Class

End Namespace
