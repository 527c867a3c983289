' Turns airport database rows, flight plan file lines and aircraft file lines into list items for
' the form's airport list (lbAP), flight plan list (lbFP) and aircraft combo (cbAC), and turns
' flight plan and aircraft items back into text. Flight plan parsing depends on the other two
' lists: each leg's destination supplies UTC offsets and an IATA code, and the aircraft's cruise
' speed fills in missing arrival times. Formatting runs the same path in reverse. The list
' controls and the form fields nACHighestRefNo, bACListChanged and bRestoreCruiseSpeed are state
' shared with the rest of the form.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32

Namespace AI_Flight_Planner
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sentinel stored in a leg's Alt when the altitude text does not read back as the number Val
    ''' produced.
    ''' </summary>
    Public Const INVALID_ALT As Integer = -1000
    ''' <summary>
    ''' Sentinel for a leg's DepTime or ArrTime when the time text is missing or invalid.
    ''' ListItemToFileLine_FP replaces it with a departure of 0 and a duration of a quarter of the
    ''' repeat period.
    ''' </summary>
    Public Const INVALID_TIME As Integer = -2500

    'Set to True whenever any aircraft changes are made. Set to False after AI traffic aircraft file is written

    '=== Airport functions =====================================================================================

    'Convert a line read from the airports database into an APListItem object
    '
    Private Function MakeListItemFromAirport_AP(ByVal aplist() As String) As APListItem
        Dim ap As New APListItem
        Dim sTimeDiff_Std As String = ""
        Dim sTimeDiff_Sum As String = ""

        ' Column layout of the database row: 9 is ICAO, 2 is city, 4 and 5 are latitude and
        ' longitude, 6 is elevation, and 7 and 8 are the FS9 and FSX flags. Columns 0 and 1,
        ' together with the city, select the time zone.
        ap.ICAO = aplist(9)
        ap.IATA = aplist(APLIST_IATA)
        ap.City = aplist(2)
        ' The database holds positions as "DDD MM.mmm", so they are first converted to the star
        ' format that DDMMmmToRadians reads.
        ap.Latitude = DDMMmmToRadians(PosToTToolsFormat(aplist(4)))
        ap.Longitude = DDMMmmToRadians(PosToTToolsFormat(aplist(5)))
        ap.Elevation = Val(aplist(6))
        ap.PositionKnown = True 'Always try to find a position for all airports in the airport database

        'Store the time zone offset (if any) as common time difference. This takes care of variants
        '  such as Hobart (East Tasmania - Hobart), Sydney (Australian Eastern Maritime - Sydney),
        '  etc, etc
        GetLocalTime(aplist(0), aplist(1), aplist(2), sTimeDiff_Std, sTimeDiff_Sum)
        ' Only the standard offset decides whether a time zone is known. An empty summer offset
        ' still counts as known.
        ap.HasUTCOffset = (sTimeDiff_Std <> "")
        ' Offsets arrive as hours and are stored as minutes. For example, "-5" gives -300 and
        ' "5.5" gives 330. An empty string reads as 0.
        ap.UTCOffset_Std = Val(sTimeDiff_Std) * 60
        ap.UTCOffset_Sum = Val(sTimeDiff_Sum) * 60

        'Get FS9 flag
        ap.Flag_FS9 = aplist(7)

        'Get ACES FS X flag
        ap.Flag_FSX = aplist(8)

        Return ap
    End Function

    '=== Flight Plan functions ==================================================================================

    Friend Function PeriodAsDecSeperator(ByVal sNum As String) As String
        Dim nPointPos As Integer
        Dim sRes As String

        ' Only the first comma becomes a period, and the text after it is trimmed. For example,
        ' "12, 5" becomes "12.5", and a string with no comma is returned as it is.
        nPointPos = sNum.IndexOf(",")
        If nPointPos = -1 Then
            sRes = sNum
        Else
            sRes = sNum.Substring(0, nPointPos) & "." & (sNum & " ").Substring(nPointPos + 1).Trim
        End If
        PeriodAsDecSeperator = sRes
    End Function

    'Convert from radians to DD*MM.mmmmm'X format
    '
    Private Function RadiansToDDMMmm(ByVal nPos As Double, ByVal bLat As Boolean) As String
        Dim nDeg As Double
        Dim sHemisphere As String

        If bLat Then
            If nPos < 0 Then
                sHemisphere = "S"
            Else
                sHemisphere = "N"
            End If
        Else
            If nPos < 0 Then
                sHemisphere = "W"
            Else
                sHemisphere = "E"
            End If
        End If
        ' 57.2957... is 180/π. The sign is dropped here because the hemisphere letter already
        ' carries it. For example, a latitude of -0.5 gives 28.647889... degrees, and the result
        ' is "S28* 38.87339'".
        nPos = System.Math.Abs(nPos * 57.29577951308232)
        nDeg = Int(nPos)
        RadiansToDDMMmm = sHemisphere & VB.Format(nDeg, "#00") & "* " & VB.Format((nPos - nDeg) * 60, "00.00000") & "'"
    End Function

    'Convert from DDD MM.mmmmm to DDD*MM.mmmmm' format
    '
    Friend Function PosToTToolsFormat(ByVal sPos As String) As String
        Dim i As Integer

        ' Text that already contains "*" is taken as converted. Otherwise the first space becomes
        ' "*" and an apostrophe is added after the space-padded remainder. For example, "N51 28.5"
        ' gives "N51*28.5 '". Text with no space gives "N51*'".
        If (sPos.IndexOf("*") = -1) Then
            i = (sPos & " ").IndexOf(" ")
            sPos = sPos.Substring(0, i) & "*" & (sPos & " ").Substring(i + 1) & "'"
        End If
        PosToTToolsFormat = sPos
    End Function

    Public Function PlaceItemInList_AP(ByVal ap As APListItem, ByVal nIndex As Integer) As Integer
        ' An index of -1 appends the item and returns its new position. Any other index replaces
        ' the item in place, so it must already be in range.
        If nIndex = -1 Then
            nIndex = lbAP.Items.Add(ap)
        Else
            lbAP.Items(nIndex) = ap
        End If
        Return nIndex
    End Function

    Public Function GetListItemByIndex_AP(ByVal nIndex As Integer) As APListItem
        ' Out-of-range indexes, including the -1 returned by failed lookups, give Nothing. This
        ' lets the ICAO and designator wrappers chain a lookup without checking it first.
        If nIndex >= 0 AndAlso nIndex < lbAP.Items.Count Then
            Return CType(lbAP.Items(nIndex), APListItem)
        End If
        Return Nothing
    End Function

    Public Function GetListItemByICAO_AP(ByVal sAP As String) As APListItem
        Return GetListItemByIndex_AP(GetListIndexByICAO_AP(sAP))
    End Function

    Public Function GetAirportNameByIndex_AP(ByVal nIndex As Integer) As String
        Dim ap As New APListItem
        Dim sAP As String = ""

        If nIndex >= 0 AndAlso nIndex < lbAP.Items.Count Then
            ap = GetListItemByIndex_AP(nIndex)
            ' The display name is built back to front: the city suffix comes first, then the code
            ' goes in front of it. When IATA display is chosen and the airport has no IATA code,
            ' the ICAO code is marked with "*". For example, "LHR (London)" or "*EGLL (London)".
            If ap.City <> "" AndAlso ap.City <> "-" Then sAP = " (" & ap.City & ")" & sAP
            If chkIATA.Checked Then
                If ap.IATA <> "" Then
                    sAP = ap.IATA & sAP
                Else
                    sAP = "*" & ap.ICAO & sAP
                End If
            Else
                sAP = ap.ICAO & sAP
            End If

            Return sAP
        End If
        Return ""
    End Function

    Private Function TimeZoneKnownByIndex_AP(ByVal nIndex As Integer) As Boolean
        Dim ap As APListItem

        ap = GetListItemByIndex_AP(nIndex)
        ' An unknown airport counts as having no time zone, not as an error.
        Return (ap IsNot Nothing AndAlso ap.HasUTCOffset)
    End Function

    Private Function TimeZoneKnownByDes_AP(ByVal sAP As String) As Boolean
        Dim nIndex As Integer

        nIndex = GetListIndexByDes_AP(sAP)
        Return TimeZoneKnownByIndex_AP(nIndex)
    End Function

    Private Function TimeZoneKnownByICAO_AP(ByVal sAP As String) As Boolean
        Dim nIndex As Integer

        nIndex = GetListIndexByICAO_AP(sAP)
        Return TimeZoneKnownByIndex_AP(nIndex)
    End Function

    Private Function GetUTCOffsetsByIndex_AP(ByVal nIndex As Integer, ByRef bHasUTCOffsets As Boolean, ByRef nUTCOffset_Std As Integer, ByRef nUTCOffset_Sum As Integer) As Boolean
        Dim ap As New APListItem

        ap = GetListItemByIndex_AP(nIndex)
        ' When the airport is not found, the outputs are zeroed so callers always get defined
        ' offsets. The return value tells whether the airport was found, which is separate from
        ' whether it has offsets.
        If ap IsNot Nothing Then
            bHasUTCOffsets = ap.HasUTCOffset
            nUTCOffset_Std = ap.UTCOffset_Std
            nUTCOffset_Sum = ap.UTCOffset_Sum
        Else
            bHasUTCOffsets = False
            nUTCOffset_Std = 0
            nUTCOffset_Sum = 0
        End If
        Return (ap IsNot Nothing)
    End Function

    Private Function GetUTCOffsetsByICAO_AP(ByVal sICAO As String, ByRef bHasUTCOffsets As Boolean, ByRef nUTCOffset_Std As Integer, ByRef nUTCOffset_Sum As Integer) As Boolean
        Dim nIndex As Integer

        nIndex = GetListIndexByICAO_AP(sICAO)
        Return GetUTCOffsetsByIndex_AP(nIndex, bHasUTCOffsets, nUTCOffset_Std, nUTCOffset_Sum)
    End Function

    Private Function GetUTCOffsetsByDes_AP(ByVal sDes As String, ByRef bHasUTCOffsets As Boolean, ByRef nUTCOffset_Std As Integer, ByRef nUTCOffset_Sum As Integer) As Boolean
        Dim nIndex As Integer

        nIndex = GetListIndexByDes_AP(sDes)
        Return GetUTCOffsetsByIndex_AP(nIndex, bHasUTCOffsets, nUTCOffset_Std, nUTCOffset_Sum)
    End Function

    Private Sub DeleteListItemByIndex_AP(ByVal nIndex As Integer)
        ' Indexes out of range are ignored, so a failed lookup deletes nothing.
        If nIndex >= 0 AndAlso nIndex < lbAP.Items.Count Then
            lbAP.Items.RemoveAt(nIndex)
        End If
    End Sub

    Private Function DeleteListItemByICAO_AP(ByVal sAP As String) As Boolean
        DeleteListItemByIndex_AP(GetListIndexByICAO_AP(sAP))
    End Function

    Private Function IATAFromListICAO_AP(ByVal sICAO As String) As String
        Dim i As Integer
        Dim ap As APListItem

        ' This is a linear scan that stops at the first ICAO match. A matched airport with an
        ' empty IATA code returns an empty string, not the starred form.
        For i = 0 To lbAP.Items.Count - 1
            ap = lbAP.Items(i)
            If ap.ICAO = sICAO Then
                IATAFromListICAO_AP = ap.IATA
                Exit Function
            End If
        Next i
        ' An airport not in the list returns "*" plus its ICAO code, the same marker the display
        ' name uses.
        Return "*" & sICAO
    End Function

    Public Sub CopyListToArray_AP(ByRef listAP As List(Of APListItem))
        ' The target list is emptied first, so it ends up holding exactly the list box items in
        ' display order.
        listAP.Clear()
        For i As Integer = 0 To lbAP.Items.Count - 1
            listAP.Add(CType(lbAP.Items(i), APListItem))
        Next
    End Sub

    Public Sub RestoreListFromArray(ByRef listAP As List(Of APListItem))
        ' This is the inverse of CopyListToArray_AP: the list box is cleared and each item is
        ' appended in array order.
        lbAP.Items.Clear()
        For i As Integer = 0 To listAP.Count - 1
            PlaceItemInList_AP(listAP(i), -1)
        Next
    End Sub

    Private Sub OnDrawItem_FP(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbFP.DrawItem
        Dim Brush As System.Drawing.SolidBrush
        Dim i As Integer
        Dim sText As String

        ' The index is -1 when an empty list box is redrawn, and there is no item to draw.
        If e.Index < 0 Then Exit Sub

        'Set the brush to draw the text in
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            e.Graphics.FillRectangle(System.Drawing.SystemBrushes.Highlight, e.Bounds)
            Brush = New System.Drawing.SolidBrush(System.Drawing.Color.FromName("White"))
        Else
            e.Graphics.FillRectangle(System.Drawing.SystemBrushes.Window, e.Bounds)
            Brush = New System.Drawing.SolidBrush(System.Drawing.Color.FromName("Black"))
        End If

        'Draw the numeric prefix and the text
        sText = CStr(e.Index + 1)
        ' i is the number of digits this item number is short of the item count. Two spaces are
        ' padded per missing digit so the prefixes line up. For example, with 120 items, item 5
        ' gets four spaces: "    (5) ...".
        i = CStr(lbFP.Items.Count).Length - sText.Length
        e.Graphics.DrawString("".PadLeft(i + i, " "c) & "(" & sText & ") " & lbFP.Items(e.Index).ToString(), e.Font, Brush, e.Bounds)
        ' A new brush is made for each draw, so it is disposed here to avoid leaking GDI handles.
        Brush.Dispose()
    End Sub

    Friend Function FileLineToListItem_FP(ByRef sFP As String, ByRef sMsg As String, ByRef fp As FPListItem, ByVal bAdjustTimeAndAPs As Boolean) As Boolean
        ' These arrays run in parallel. The repeat field is read with Val (for example, "4Hr"
        ' reads as 4), matched against the hour values, and mapped to the same-index period in
        ' minutes, giving 240.
        Dim Sub24RepPeriods() As Integer = {60, 2 * 60, 4 * 60, 6 * 60, 8 * 60, 12 * 60, 24 * 60}
        Dim Sub24RepFrequency() As Integer = {1, 2, 4, 6, 8, 12, 24}
        Dim sLine() As String
        Dim sAPLine() As String
        Dim bNoMajorErrors As Boolean
        Dim bSub24HrArrivalTimeAfter0Hrs As Boolean
        Dim nCurrentTimezone_Sum As Integer
        Dim nCurrentTimezone_Std As Integer
        Dim nRepPeriod As Integer
        Dim i As Integer = 0

        ReDim sAPLine(APLIST_SIZE - 1)

        Dim sError As String = ""
        ' The item starts valid and is cleared on a format error, or at the end if any field error
        ' was collected.
        fp.Valid = True

        If sFP.StartsWith("AC#") Then
            Dim sLegPrefix As String = ""
            Dim sACRefNo As String = ""
            Dim sFrequency As String = ""
            Dim sDest As String = ""
            Dim nLineNo As Integer
            Dim nLeg As Integer

            'Split into components and validate based on airport database
            sLine = Split(sFP, ",")
            ' nLineNo is the upper bound of the field array. The last field is the final leg's
            ' destination.
            nLineNo = sLine.GetUpperBound(0)

            ' Five header fields are followed by six fields per leg, so the field count minus 5
            ' must divide by 6. Upper bound 16 (17 fields) is the minimum, which is two legs.
            ' Three legs give upper bound 22.
            If nLineNo < 16 Or ((nLineNo - 5 + 1) Mod 6) <> 0 Then
                sError = "Format is invalid."
                fp.Valid = False
            Else
                'Aircraft reference number
                sACRefNo = (sLine(0) & " ").Substring(3).Trim
                fp.ACRefNo = CInt(Val(sACRefNo))
                If CStr(fp.ACRefNo) <> sACRefNo Then
                    sError = sError & sLegPrefix & "Invalid aircraft reference number"
                End If

                'Registration
                fp.ACReg = sLine(1).Trim
                ' "0" is the file's placeholder for no registration. ListItemToFileLine_FP writes
                ' it back when producing file output.
                If fp.ACReg = "0" Then fp.ACReg = ""

                'Activity level
                sACRefNo = sLine(2).Trim
                fp.Level = CInt(Val(sACRefNo))
                ' The activity level must be an integer directly followed by "%", such as "50%".
                If (fp.Level & "%") <> sACRefNo Then
                    sError = sError & sLegPrefix & "Invalid activity level"
                End If

                'Sub24 repeat frequency
                If sLine(3).ToUpper.IndexOf("W") >= 0 Then
                    ' Any "W" in the field, as in "Week", selects a weekly period of 10080 minutes
                    ' (7*24*60).
                    fp.Repeat = 10080
                Else
                    nRepPeriod = CInt(Val(sLine(3).Trim))
                    For i = 0 To UBound(Sub24RepFrequency)
                        If nRepPeriod = Sub24RepFrequency(i) Then
                            fp.Repeat = Sub24RepPeriods(i)
                            Exit For
                        End If
                    Next i
                    ' The loop index only passes the array's upper bound when no entry matched. In
                    ' that case fp.Repeat is left as it was.
                    If i > UBound(Sub24RepFrequency) Then
                        sError = sError & sLegPrefix & "Invalid repeat period"
                    End If
                End If

                'IFR/VFR
                sDest = sLine(4).Trim.ToUpper
                If sDest = "IFR" Then
                    fp.IFR = 1
                ElseIf sDest = "VFR" Then
                    fp.IFR = 0
                Else
                    sError = sError & sLegPrefix & "Invalid IFR/VFR indicator"
                    fp.IFR = -1
                End If

                'Legs
                Dim sPreviousDest As String
                Dim Leg1 As FPListItem.Leg

                bSub24HrArrivalTimeAfter0Hrs = False
                ' The schedule is taken as cyclic, so the first leg departs from the last leg's
                ' destination.
                sPreviousDest = sLine(nLineNo)

                'Adjust the (assumed) first destination to the current time zone
                If bAdjustTimeAndAPs Then
                    Dim bHasUTCOffsets As Boolean

                    ' The first departure time is converted from the time zone of that assumed
                    ' starting airport. The found/not-found result is not used.
                    GetUTCOffsetByICAO(sPreviousDest, nCurrentTimezone_Std, nCurrentTimezone_Sum, bHasUTCOffsets)
                End If

                'Adjust all the subsequent times to the next destination's time zone
                nLeg = 0
                ' Each leg occupies six fields starting at i: departure, arrival, altitude, F/R,
                ' flight number and destination. The destination is read first because converting
                ' the arrival time needs its offsets.
                For i = 5 To nLineNo - 1 Step 6
                    sLegPrefix = vbCrLf & "Leg " & VB.Format(nLeg + 1, "00") & ": "
                    Leg1 = New FPListItem.Leg

                    'Destination
                    sDest = sLine(i + 5).Trim
                    Leg1.Dest_ICAO = sDest
                    If sDest <> "" Then
                        sAPLine = GetUTCOffsetByICAO(sDest, Leg1.Dest_UTCOffset_Std, Leg1.Dest_UTCOffset_Sum, Leg1.Dest_HasUTCOffset)
                        Leg1.Dest_IATA = sAPLine(APLIST_IATA)
                    Else
                        sError = sError & sLegPrefix & "Destination airport missing"
                    End If

                    'Departure time
                    sACRefNo = sLine(i + 0).Trim ' Departure time
                    If (sACRefNo = "") Then
                        sError = sError & sLegPrefix & "Departure time missing"
                        Leg1.DepTime = INVALID_TIME
                    Else
                        ' ValidateDayTime returns an empty string for invalid text. The raw text
                        ' is then converted to minutes within the repeat period.
                        If ValidateDayTime(sACRefNo, False) <> "" Then
                            Leg1.DepTime = TimeValue(sACRefNo, fp.Repeat)
                            If bAdjustTimeAndAPs Then
                                Leg1.DepTime = AdjustForTimeZone(Leg1.DepTime, True, nCurrentTimezone_Std, nCurrentTimezone_Sum, fp.Repeat)
                            End If
                        Else
                            sError = sError & sLegPrefix & "Invalid departure time"
                            Leg1.DepTime = INVALID_TIME
                        End If
                    End If

                    'Arrival time (also check for TNG)
                    sFrequency = sLine(i + 1).Trim ' Arrival time (or flight time if prefixed with "@" or "TNG")
                    ' "@" is stripped before "TNG" is checked, so "@TNG..." is accepted, but a TNG
                    ' prefix followed by "@" is not.
                    If sFrequency.StartsWith("@") Then sFrequency = (sFrequency & " ").Substring(1).Trim
                    If sFrequency.StartsWith("TNG") Then
                        Leg1.TNG = True
                        sFrequency = (sFrequency & " ").Substring(3).Trim
                    End If
                    If (sFrequency = "") Then
                        'Arrival time is missing.
                        'Use the AI Traffic Tools distance and speed to calculate the time at this leg's destination
                        Leg1.Duration = CalcDDE(sPreviousDest, sDest, GetCruiseSpeedByRefNo_AC(fp.ACRefNo), Leg1.DepTime).Duration
                        Leg1.ArrTime = Leg1.DepTime + Leg1.Duration
                    Else
                        If ValidateDayTime(sFrequency, False) <> "" Then
                            Leg1.ArrTime = TimeValue(sFrequency, fp.Repeat)
                            If bAdjustTimeAndAPs Then
                                Leg1.ArrTime = AdjustForTimeZone(Leg1.ArrTime, True, Leg1.Dest_UTCOffset_Std, Leg1.Dest_UTCOffset_Sum, fp.Repeat)
                            End If
                            ' An arrival beyond the repeat period is moved back by one period. A
                            ' wrapped arrival only adds a warning, never a major error.
                            If Leg1.ArrTime > fp.Repeat Then
                                Leg1.ArrTime -= fp.Repeat
                                If Leg1.ArrTime < fp.Repeat Then bSub24HrArrivalTimeAfter0Hrs = True
                            End If
                            Leg1.Duration = Leg1.ArrTime - Leg1.DepTime
                            ' A duration of zero or less means the flight crosses the period
                            ' boundary. For example, in a 24 Hr plan, departing at 1380 and
                            ' arriving at 60 gives -1320 + 1440 = 120. In a weekly plan, an
                            ' arrival with no "/" day part gets one day added instead of a week.
                            If Leg1.Duration <= 0 Then
                                If fp.Repeat <= 24 * 60 OrElse sFrequency.IndexOf("/") >= 0 Then
                                    nRepPeriod = fp.Repeat
                                Else
                                    nRepPeriod = (24 * 60)
                                End If
                                Leg1.Duration += (nRepPeriod)
                            End If
                        Else
                            sError = sError & sLegPrefix & "Invalid arrival time"
                            Leg1.ArrTime = INVALID_TIME
                        End If
                    End If

                    'Altitude
                    sACRefNo = sLine(i + 2).Trim ' Altitude
                    Leg1.Alt = CInt(Val(sACRefNo))
                    ' Val ignores trailing text, so the value must match the end of the field. For
                    ' example, "350x" reads as 350 but is rejected.
                    If Not sACRefNo.EndsWith(CStr(Leg1.Alt)) Then
                        sError = sError & sLegPrefix & "Invalid altitude"
                        Leg1.Alt = INVALID_ALT
                    End If

                    'F/R
                    sACRefNo = sLine(i + 3).Trim.ToUpper ' F/R
                    ' F/R is stored as 1 for F, 0 for R and -1 for anything else.
                    ' ListItemToFileLine_FP writes nothing for -1.
                    If sACRefNo = "F" Then
                        Leg1.UseFN = 1
                    ElseIf sACRefNo = "R" Then
                        Leg1.UseFN = 0
                    Else
                        Leg1.UseFN = -1
                        sError = sError & sLegPrefix & "Invalid F/R indicator"
                    End If

                    'Flight number
                    sACRefNo = sLine(i + 4).Trim ' Flight number
                    Leg1.FN = CInt(Val(sACRefNo))
                    If Not sACRefNo.EndsWith(CStr(Leg1.FN)) Then
                        sError = sError & sLegPrefix & "Invalid flight number"
                        Leg1.FN = -1
                    End If

                    'All done - Add this leg to the FP
                    fp.Legs.Add(Leg1)
                    ' Advancing the previous destination and time zone means the next departure is
                    ' estimated and interpreted at the airport it leaves from.
                    sPreviousDest = sDest 'Current destination becomes previous destination
                    If bAdjustTimeAndAPs Then
                        nCurrentTimezone_Std = Leg1.Dest_UTCOffset_Std
                        nCurrentTimezone_Sum = Leg1.Dest_UTCOffset_Sum
                    End If
                    nLeg += 1
                Next i
            End If
            ' Major errors are only the field errors collected so far. The wrap warning is
            ' appended afterwards, so on its own it does not fail the plan. It reaches sMsg only
            ' together with other errors.
            bNoMajorErrors = (sError = "")
            If bSub24HrArrivalTimeAfter0Hrs Then sError = sError & vbCrLf & "One or more sub-24 Hr arrival times were ""wrapped"" so as to be valid for the specified repeat period."
            If Not bNoMajorErrors Then
                sMsg = sMsg & sError & vbCrLf & vbCrLf & "It was not possible to fully validate this flight Plan. There may be additional errors."
                fp.Valid = False
            End If
            FileLineToListItem_FP = bNoMajorErrors
        ElseIf sFP.StartsWith("//") Or sFP.StartsWith(";") Then ' Set comments to AC#-1 to show in list
            fp.ACRefNo = -1
            fp.ACReg = sFP
            FileLineToListItem_FP = False
        End If
    End Function

    Friend Function ListItemToFileLine_FP(ByRef fp As FPListItem, ByVal bForFile As Boolean) As String
        Dim dde As New DDE
        Dim Leg1 As FPListItem.Leg
        Dim nIndex As Integer
        Dim nArrTime As Integer
        Dim nPrevFPHr_Std As Integer
        Dim nPrevFPHr_Sum As Integer
        Dim nCruiseSpeed As Integer
        Dim nRepeat As Integer
        Dim sFPLine As String
        Dim bWeekly As Boolean
        Dim sPrevIATA As String
        Dim sDestIATA As String
        Dim sTNG As String
        Dim sUseFN As String

        If fp Is Nothing Then Return ""

        ' A reference number below zero marks a comment item, whose stored text is written back
        ' unchanged.
        If fp.ACRefNo >= 0 Then
            'Aircraft - get the refNo and cruise speed
            sFPLine = "AC#" & CStr(fp.ACRefNo) & ","
            sDestIATA = fp.ACReg
            nIndex = GetListIndexByRefNo_AC(fp.ACRefNo)
            ' Without a matching aircraft, the cruise speed is 0, and the distance estimate below
            ' is made with that speed.
            If nIndex <> -1 Then
                nCruiseSpeed = CType(cbAC.Items(nIndex), ACListItem).Cruise
            Else
                nCruiseSpeed = 0
            End If
            If sDestIATA = "" AndAlso bForFile Then sDestIATA = "0"

            sFPLine &= sDestIATA & "," & CStr(fp.Level) & "%,"

            'Repeat period
            nRepeat = fp.Repeat
            ' Weekly plans are written as "Week". Others are written in whole hours, so 240
            ' minutes becomes "4Hr", which matches how FileLineToListItem_FP reads the field back.
            If nRepeat = 7 * 24 * 60 Then
                sFPLine &= "Week,"
                bWeekly = True
            Else
                sFPLine &= CStr(fp.Repeat \ 60) & "Hr,"
                bWeekly = False
            End If

            'IFR/VFR
            If fp.IFR > 0 Then
                ' An IFR value of -1 (invalid) writes an empty field, keeping the field count
                ' intact.
                sFPLine &= "IFR"
            ElseIf fp.IFR = 0 Then
                sFPLine &= "VFR"
            End If

            'Legs
            nIndex = fp.Legs.Count
            ' The starting airport and time zone are seeded from the last leg, mirroring the
            ' cyclic assumption used when parsing.
            sPrevIATA = fp.Legs(nIndex - 1).Dest_ICAO 'Holding current destination using last leg's destination
            nPrevFPHr_Std = fp.Legs(nIndex - 1).Dest_UTCOffset_Std
            nPrevFPHr_Sum = fp.Legs(nIndex - 1).Dest_UTCOffset_Sum

            'Add each leg to the the list
            For nIndex = 0 To fp.Legs.Count - 1
                Leg1 = fp.Legs(nIndex)
                sDestIATA = Leg1.Dest_ICAO
                If sDestIATA <> "" Then
                    'Get the required departure time in the required time zone
                    If bForFile Then
                        dde = CalcDDE(sPrevIATA, sDestIATA, nCruiseSpeed, Leg1.DepTime)
                        ' In file output, "@" is put before the arrival when the stored duration
                        ' differs from the distance/speed estimate by more than 2 minutes. When
                        ' the line is read back, the prefix is stripped and the arrival time is
                        ' parsed from the text.
                        If Math.Abs(dde.Duration - Leg1.Duration) > (2) Then
                            sTNG = "@"
                        Else
                            sTNG = ""
                        End If
                    Else
                        sTNG = ""
                    End If
                    If Leg1.TNG Then sTNG += "TNG"
                    If Leg1.DepTime = INVALID_TIME Then
                        'Departure day/time invalid - use defaults
                        Leg1.DepTime = 0
                        Leg1.Duration = fp.Repeat \ 4
                    End If
                    nArrTime = Leg1.DepTime + Leg1.Duration
                    'Arrival time is wrapped to (less than) the repeat period during flight plan validation
                    If nArrTime >= fp.Repeat Then nArrTime -= fp.Repeat
                    ' File output keeps the stored times with zero offsets. Display output shows
                    ' the departure in the previous destination's zone and the arrival in this
                    ' destination's zone. The arrival's weekly flag is always False in display
                    ' output.
                    If bForFile Then
                        'Flight time between legs - no time zone adjustment
                        sFPLine &= _
                                  "," & FormatTime(Leg1.DepTime, 0, 0, 0, fp.Repeat, bWeekly) & "," & sTNG & FormatTime(Leg1.DepTime + Leg1.Duration, 0, 0, 0, fp.Repeat, bWeekly)
                    Else
                        '"Real" time - adjust for previous and current flight plan time zones in as relevant
                        sFPLine &= _
                                "," & FormatTime(Leg1.DepTime, 0, nPrevFPHr_Std, nPrevFPHr_Sum, fp.Repeat, bWeekly) & "," & sTNG & FormatTime(Leg1.DepTime + Leg1.Duration, 0, Leg1.Dest_UTCOffset_Std, Leg1.Dest_UTCOffset_Sum, fp.Repeat, False)
                    End If

                    sUseFN = ""
                    If Leg1.UseFN > 0 Then
                        sUseFN = "F"
                    ElseIf Leg1.UseFN = 0 Then
                        sUseFN = "R"
                    End If
                    ' A flight number of -1 (invalid) is written as 0 so the field stays numeric.
                    If Leg1.FN = -1 Then Leg1.FN = 0 'Appease other utilities
                    sFPLine &= _
                                "," & Leg1.Alt & "," & sUseFN & "," & Leg1.FN & "," & Leg1.Dest_ICAO
                End If
                ' The previous airport and time zone advance even for a leg with no destination,
                ' which gets no text of its own.
                sPrevIATA = sDestIATA
                nPrevFPHr_Std = Leg1.Dest_UTCOffset_Std
                nPrevFPHr_Sum = Leg1.Dest_UTCOffset_Sum
            Next nIndex
        Else
            sFPLine = fp.ACReg
        End If

        ListItemToFileLine_FP = sFPLine
    End Function

    'Put the created FP item into the FP list and measure the width to check whether it's more than the present extent
    '
    Friend Function PutItemIntoList_FP(ByRef fp As FPListItem, ByVal nIndex As Integer) As Integer
        ' -1 appends the item. An index in range replaces the item by removing it and inserting
        ' the new one at the same place. Any other negative index inserts at the current
        ' selection, or appends when nothing is selected.
        If nIndex < lbFP.Items.Count Then
            If nIndex = -1 Then
                nIndex = lbFP.Items.Add(fp)
            Else
                If nIndex >= 0 Then
                    lbFP.Items.RemoveAt(nIndex)
                Else
                    nIndex = lbFP.SelectedIndex
                End If
                If nIndex <> -1 Then
                    lbFP.Items.Insert(nIndex, fp)
                Else
                    nIndex = lbFP.Items.Add(fp)
                End If
            End If
        End If

        ' The item's text width is measured so the list's horizontal scroll extent grows to fit
        ' the longest line. The extent is never reduced here.
        Dim g As System.Drawing.Graphics = Me.CreateGraphics()
        Dim nWidth As Integer
        nWidth = CInt(g.MeasureString(lbFP.Items(nIndex).ToString, lbFP.Font).Width)
        If nWidth > lbFP.HorizontalExtent Then lbFP.HorizontalExtent = nWidth
        g.Dispose()
        Return nIndex
    End Function

    Private Sub RefreshList_FP()
        Dim i As Integer

        For i = 0 To lbFP.Items.Count - 1
            ' Assigning each item to itself makes the list box call ToString again and redraw, so
            ' text changes in the items show up.
            lbFP.Items(i) = lbFP.Items(i)
        Next i
    End Sub

    'Return the the first selected list item or -1 if multiple are selected
    '
    Private Function CheckMultListItemsSelected_FP(ByVal bErrMsg As Boolean) As Integer

        If lbFP.SelectedIndices.Count > 1 Then
            If bErrMsg Then MsgBox("Multiple Flight Plan List items selected. Please select only one.")
            Return -1
        Else
            ' With no item selected, this also returns -1.
            Return lbFP.SelectedIndex
        End If
    End Function

    'Check to see whether there are any "non-comment" FPs with a sub-24 Hr repeat period
    Private Function AnySub24HrFPs() As Boolean
        Dim i As Integer

        For i = 0 To lbFP.Items.Count - 1
            With CType(lbFP.Items(i), FPListItem)
                ' Comment items have negative reference numbers and are skipped.
                If (.ACRefNo >= 0 AndAlso .Repeat < 24 * 60) Then Return True
            End With
        Next i
        Return False
    End Function

    '=== Aircraft functions =====================================================================================

    Friend Sub ClearList_AC()
        cbAC.Items.Clear()
        cbAC.Text = ""
    End Sub

    Friend Function FileLineToListItem_AC(ByRef sAC As String, ByRef ac As ACListItem, ByRef sMsg As String) As Boolean
        Dim acline() As String
        Dim sError As String = ""
        Dim nUBound As Integer
        Dim i As Integer

        ' The title may itself contain commas, so fields from index 3 on are joined back into
        ' field 2.
        acline = Split(sAC, ",")

        'Handle AC# lines
        If acline(0).ToUpper().StartsWith("AC#") Then
            ac = New ACListItem
            ac.RefNo = CInt(Val((acline(0) & " ").Substring(3).Trim))

            'Cruise speed
            ac.Cruise = CInt(Val(acline(1)))

            'Concatenate the title back together again
            nUBound = acline.GetUpperBound(0)
            If nUBound >= 3 Then
                For i = 3 To nUBound
                    ' Rejoin title
                    acline(2) = acline(2) & "," & acline(i)
                Next
            End If
            ac.Title = acline(2).Trim
            ' One pair of surrounding quotes is removed, matching the quotes that
            ' ListItemToFileLine_AC adds.
            If ac.Title.StartsWith("""") Then
                ac.Title = (ac.Title & " ").Substring(1).Trim
                If ac.Title.EndsWith("""") Then ac.Title = ac.Title.Substring(0, ac.Title.Length - 1)
            End If
        Else
            sError = "Invalid in an AI traffic aircraft file"
        End If

        ' Lines that are not "AC#" lines leave ac unreplaced, so this sets Valid on the item that
        ' was passed in.
        ac.Valid = (sError = "")
        sMsg = sMsg & sError
        Return (sError = "")
    End Function

    Private Function GetListIndexByRefNo_AC(ByVal nRefNo As Integer) As Integer
        Dim i As Integer

        ' This is a linear scan that returns the first match, or -1 when there is none.
        For i = 0 To cbAC.Items.Count - 1
            If CType(cbAC.Items(i), ACListItem).RefNo = nRefNo Then
                Return i
            End If
        Next i
        Return -1
    End Function

    Private Function GetListItemByRefNo_AC(ByVal nRefNo As Integer) As ACListItem
        Dim ac As ACListItem = Nothing
        Dim nIndex As Integer

        nIndex = GetListIndexByRefNo_AC(nRefNo)
        If nIndex <> -1 Then Return CType(cbAC.Items(nIndex), ACListItem)
        Return Nothing
    End Function

    Private Function SelectListItemByRefNo_AC(ByVal sRefNo As String) As Integer
        ' Accepts either "AC#12" or a plain "12".
        Return SelectListItemByRefNo_AC(ExtractACRefNo(sRefNo))
    End Function

    Private Function SelectListItemByRefNo_AC(ByVal nRefNo As Integer) As Integer
        Dim nItem As Integer

        nItem = GetListIndexByRefNo_AC(nRefNo)
        ' When the reference number is not found, the selection is left unchanged and the current
        ' selected index is returned.
        If nItem <> -1 Then
            cbAC.SelectedIndex = nItem
        End If
        Return cbAC.SelectedIndex
    End Function

    Public Function MakeListItem_AC(ByVal nRefNo As Integer, ByVal nCruise As Integer, ByVal sTitle As String, ByVal nAdd As Integer, ByRef sMsg As String) As Integer
        Dim ac As New ACListItem
        Dim bACFound As Boolean
        Dim bIsSameAC As Boolean
        Dim oItem As Object 'YUK: aircraft list index is still INTEGER
        Dim nIndex As Integer = -1
        Dim nNewIndex As Integer
        Dim sErr As String = ""

        ' Checks run in this order, and only the first failing check is reported.
        If nRefNo <= 0 Or nRefNo > 65535 Then
            sErr = "Aircraft reference numbers must be between 1 and 65535"
        ElseIf sTitle = "" Then
            sErr = "Aircraft must have a title"
        ElseIf nCruise <= 0 Then
            sErr = "Invalid or missing cruise speed"
        Else
            ac.RefNo = nRefNo
            sTitle = sTitle.Trim
            ac.Title = sTitle
            ac.Cruise = nCruise

            'See whether the aircraft already exists
            nNewIndex = cbAC.SelectedIndex
            ' The scan runs backwards. When it finishes without Exit For, nIndex ends at -1, which
            ' the code below treats as "no conflict found".
            For nIndex = cbAC.Items.Count - 1 To 0 Step -1
                oItem = cbAC.Items(nIndex)
                'BUG_FIX: Earlier AI Planner versions allowed create/change of an aircraft with the title of any other. This APPEARED to be allowed in that editing/recreating an aircraft OVERWROTE an allocated (editing) title.
                bACFound = (sTitle.ToUpper = CType(oItem, ACListItem).Title.ToUpper)
                ' With bRestoreCruiseSpeed set, an item with the same title becomes the item to be
                ' replaced, so an undone delete takes its place again.
                If bACFound AndAlso bRestoreCruiseSpeed Then
                    'If title is the same, then restore the cruise speed from the saved/deleted item
                    '  This allows cruise speed of an aircraft with the same title as a another aircraft to be restored on undo of a delete operation
                    nNewIndex = nIndex
                End If
                ' Only in replace mode (nAdd = 0) is the item being replaced excluded from the
                ' duplicate checks.
                bIsSameAC = (nAdd = 0 AndAlso nIndex = nNewIndex)
                If nRefNo = CType(oItem, ACListItem).RefNo AndAlso Not bIsSameAC Then
                    'Aircraft number alerady exists
                    If nAdd = 0 Or Not bACFound Or nCruise <> CType(oItem, ACListItem).Cruise Then
                        sErr = "AC#" & CStr(nRefNo) & " already exists in the Aircraft List"
                    End If
                    Exit For
                ElseIf bACFound AndAlso Not bIsSameAC Then
                    'Aircraft with this title already exists
                    sErr = "An aircraft with the title """ & sTitle & """ is already in the Aircraft List"
                    If nAdd <> -1 Then
                        Exit For
                    Else
                        'Force a "no selection" response
                        nIndex = -1
                        Exit For
                    End If
                End If
            Next nIndex

            'Add/replace the aircraft to the list
            If nIndex = -1 Then
                If nAdd <> 0 Then
                    'New (or copied) aircraft. Add this aircraft to the list
                    nIndex = cbAC.Items.Add(ac)
                ElseIf nNewIndex <> -1 Then
                    'Delete (replace) failed because the aircraft/title was changed
                    cbAC.Items(nNewIndex) = ac
                    nIndex = nNewIndex
                End If

                ' nACHighestRefNo tracks the largest reference number added so far.
                If ac.RefNo > nACHighestRefNo Then
                    nACHighestRefNo = ac.RefNo
                    'Refresh the list in case this aircraft changes the title of another aircraft with the same ref no.
                    RefreshList_AC()
                End If

                'Inform caller that the AI traffic file should be updated
                bACListChanged = True
            Else
                'Refuse to make the AC list item
                nIndex = -1
            End If
        End If

        ' A caller that passes Nothing gets no message. Otherwise sMsg is overwritten, and it is
        ' set to an empty string on success.
        If sMsg IsNot Nothing Then sMsg = sErr
        Return nIndex
    End Function

    Friend Function RefreshList_AC(ByVal nACList As Integer) As Integer
        Dim sAC As String

        ' -1 means "use the current selection". An index out of range keeps "*" as its search
        ' text.
        If nACList = -1 Then nACList = cbAC.SelectedIndex
        If nACList >= 0 AndAlso nACList < cbAC.Items.Count Then
            sAC = cbAC.Items(nACList).ToString
        Else
            sAC = "*"
        End If
        ' Turning Sorted off and on again forces a re-sort after item text has changed.
        cbAC.Sorted = False
        cbAC.Sorted = True
        If nACList <> -1 Then
            ' Sorting can move the selected item, so it is found again by its saved text.
            ' FindString matches by prefix, so the first item starting with that text is selected.
            nACList = cbAC.FindString(sAC)
            cbAC.SelectedIndex = nACList
        End If
        RefreshList_AC = nACList
    End Function

    'Create a front-ends file line entry from the aircraft object
    '
    Friend Function ListItemToFileLine_AC(ByVal ac As ACListItem, ByVal bHalve As Boolean) As String
        Dim sAC As String
        Dim nCruise As Integer

        If ac.RefNo > 0 Then
            nCruise = ac.Cruise
            ' Integer division truncates, so 455 becomes 227.
            If bHalve Then nCruise \= 2
            sAC = "AC#" & CStr(ac.RefNo) & ","
            sAC &= CStr(nCruise)
            ' The title is quoted so that commas inside it do not split the field.
            ' FileLineToListItem_AC removes the quotes.
            sAC &= ",""" & ac.Title & """"
        Else
            ' Items whose reference number is zero or negative produce an empty line.
            sAC = ""
        End If
        ListItemToFileLine_AC = sAC
    End Function

    Private Function ExtractACRefNo(ByVal sRefNo As String) As Integer
        If sRefNo.StartsWith("AC#") Then
            sRefNo = (sRefNo & " ").Substring(3).Trim
        Else
            sRefNo = sRefNo.Trim
        End If
        ' Val stops at the first character that is not numeric, so "12 rest" gives 12, and text
        ' with no leading number gives 0.
        Return CInt(Val(sRefNo))
    End Function

    Private Sub DeleteListItemByIndex_AC(ByVal nACList As Integer)
        ' Indexes out of range, including -1 from a failed lookup, are ignored.
        If nACList >= 0 AndAlso nACList < cbAC.Items.Count Then
            cbAC.Items.RemoveAt(nACList)
        End If
    End Sub

End Class
End Namespace
