' Manages the form's leg list (lbLegs), airport list (lbAP), flight plan list (lbFP) and aircraft
' combo box (cbAC). Legs are tab-separated strings held in LegList items, and helpers convert them
' to and from string arrays. Legs and flight plans are placed by one index rule: -1 appends, a
' non-negative index replaces that item, and another negative index inserts at the selection.
' Airports are AirportList items exchanged as nine-field arrays in one shared order, filled from
' GetAirportData and from a sorted Timezone.dat file. Legs and flight plans are owner-drawn, and
' the index lookups return -1 when nothing matches.
Imports System.IO
Imports System.Runtime.InteropServices
Namespace WindowsApplication1
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

#Region "Flight Plan List Box"

#Region "Flight Plan List Box Initialization"
    ''' <summary>
    ''' Win32 SendMessage is declared with pointer-sized wParam and lParam, so the address of a
    ''' pinned Int32 array can be passed as lParam.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32.dll" _
    Alias "SendMessage" (ByVal hWnd As IntPtr, _
    ByVal wMsg As Int32, _
    ByVal wParam As IntPtr, _
    ByVal lParam As IntPtr) As Int32
    ''' <summary>
    ''' Message number for setting tab stops in a native list box, which then expands tab characters
    ''' in item text to those stops.
    ''' </summary>
    Private Const LB_SETTABSTOPS As Int32 = 402
    ''' <summary>
    ''' Sets lbLegs' tab stops from a fixed table: wParam carries the number of stops and lParam the
    ''' table's address.
    ''' </summary>
    Private Sub SetLegListTabStops()
        Dim intarr() As Int32 = {38, 66, 124, 164, _
                                 192, 208, 222, 236, _
                                 250, 264, 278, 292}
        ' Pinning stops the garbage collector from moving the array while the native list box
        ' reads it; the handle must be freed afterwards, as below, or the array stays pinned.
        Dim ha As GCHandle = GCHandle.Alloc(intarr, GCHandleType.Pinned)
        Dim lpi As IntPtr = ha.AddrOfPinnedObject()
        Dim res As Int32 = SendMessage(lbLegs.Handle, LB_SETTABSTOPS, _
            New System.IntPtr(intarr.Length), lpi)
        ha.Free()
    End Sub
#End Region

#Region "Flight Plan List Box String Manipulation"
    ''' <summary>
    ''' Joins leg fields 0 through nFields, capped at LEG_USER_ETA, with a tab after each, so the
    ''' result ends in a tab and leg must have that many elements. A leg with an empty field 1
    ''' becomes EMPTY_LIST_ITEM instead.
    ''' </summary>
    Private Function MakeLegString(ByVal leg() As String, ByVal nFields As Integer) As String
        If leg(1) = "" Then Return EMPTY_LIST_ITEM
        Dim i As Integer, strItem As String = ""
        If nFields > LEG_USER_ETA Then nFields = LEG_USER_ETA
        ' Both bounds are inclusive: with nFields = 2 the result is leg(0) tab leg(1) tab leg(2)
        ' tab.
        For i = 0 To nFields
            strItem = strItem & leg(i) & vbTab
        Next
        Return strItem
    End Function
    ''' <summary>
    ''' Builds a display string whose fields are padded or shortened by measured width in lbLegs'
    ''' font. Fields 2 and 5 are written back into the caller's array, because passing an array
    ''' ByVal copies only the reference.
    ''' </summary>
    Private Function xMakeLegString(ByVal leg() As String, ByVal nFields As Integer) As String
        If leg(1) = "" Then Return EMPTY_LIST_ITEM
        Dim strItem As String, strDesignator As String
        Dim intWidth As Integer, strAirway As String
        Dim sizeF As SizeF, grfx As Graphics
        Dim fnt As Font, strTime As String
        Dim i As Integer
        grfx = Me.CreateGraphics
        fnt = lbLegs.Font

        'Tabstops take care of initial element alignment now.
        strTime = Trim$(leg(2))
        strDesignator = GetTimePrefix(strTime)  'strip time prefix

        ' Keeps only the text after the prefix returned by GetTimePrefix, so the prefix can be
        ' padded on its own.
        strTime = Mid$(strTime, Len(strDesignator) + 1)
        'Pad time prefix to first detected length
        sizeF = grfx.MeasureString("@TNG.", fnt)
        intWidth = sizeF.Width
        sizeF = grfx.MeasureString(strDesignator & ".", fnt)
        ' Adds leading spaces one at a time until the prefix plus a dot is at least as wide as
        ' "@TNG.", which right-aligns shorter prefixes in one column.
        Do Until sizeF.Width >= intWidth
            strDesignator = " " & strDesignator
            sizeF = grfx.MeasureString(strDesignator & ".", fnt)
        Loop
        leg(2) = strDesignator & strTime

        'Ensure Airway fits in window
        strAirway = leg(3)
        sizeF = grfx.MeasureString(strAirway, fnt)
        ' An airway wider than eight "A" characters is cut one character at a time to the width of
        ' seven, and then "..." is appended.
        If sizeF.Width > grfx.MeasureString("AAAAAAAA", fnt).Width Then
            intWidth = grfx.MeasureString("AAAAAAA", fnt).Width
            Do Until grfx.MeasureString(strAirway, fnt).Width <= intWidth
                strAirway = Mid$(strAirway, 1, Len(strAirway) - 1)
            Loop
            strAirway = strAirway & "..."
        End If

        'Pad VOR Frequency
        intWidth = grfx.MeasureString("111", fnt).Width
        ' Left-pads field 5 until it is at least as wide as "111" in this font.
        Do Until grfx.MeasureString(leg(5), fnt).Width >= intWidth
            leg(5) = " " & leg(5)
        Loop

        'Make New Leg
        strItem = leg(0)
        i = 1
        ' Joins fields 0 to nFields - 1, excluding nFields itself unlike MakeLegString, and stops
        ' early at the array's end; field 3 is replaced by the possibly shortened airway.
        Do While i < nFields And i <= leg.GetUpperBound(0)
            If i = 3 Then
                strItem = strItem & vbTab & strAirway
            Else
                strItem = strItem & vbTab & leg(i)
            End If
            i += 1
        Loop

        Return strItem
    End Function
    ''' <summary>
    ''' Owner-draw handler for lbLegs: splits the item text on tabs and draws each field at a fixed
    ''' pixel offset from the item's left edge. The text needs at least 14 fields, because fields 7
    ''' through 13 are drawn without checking.
    ''' </summary>
    Private Sub OnDrawItem_Legs(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbLegs.DrawItem
        ' DrawItem can arrive with index -1 or an index that no longer exists, and such calls draw
        ' nothing.
        If e.Index < 0 Or e.Index >= lbLegs.Items.Count Then Exit Sub
        Dim oldBrush As SolidBrush
        Dim rctItemBounds As Rectangle = e.Bounds
        Dim intItemLeft As Integer = rctItemBounds.X
        Dim intItemTop As Integer = rctItemBounds.Y
        Dim grfx As Graphics = e.Graphics
        Dim fnt As Font = e.Font
        Dim fntBold As New Font(fnt, FontStyle.Bold)
        Dim intTabStops() As Integer = {0, 48, 95, 150, 220, 245, _
                                        288, 312, 333, 354, 375, 396, _
                                        417, 438}

        ' Selected rows get the system highlight background and white text, and other rows the
        ' window background and black text; the brush is created for each call and disposed at the
        ' end.
        If (e.State And DrawItemState.Selected) Then
            'highlight the item if it was selected  
            e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds)
            oldBrush = New SolidBrush(Color.FromName("White"))
        Else
            'If it was not selected, paint the original rectangle, so it  
            'shows up with state + style changes   
            e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
            oldBrush = New SolidBrush(Color.FromName("Black"))
        End If
        Dim strTime() As String
        Dim strItem As String
        Dim i As Integer, strTemp As String
        strItem = lbLegs.Items(e.Index).ToString
        If Trim(strItem) <> "" Then
            strTime = Split(strItem, vbTab)
            e.Graphics.DrawString(strTime(0), fnt, oldBrush, intItemLeft + intTabStops(0), intItemTop)
            e.Graphics.DrawString(strTime(1), fnt, oldBrush, intItemLeft + intTabStops(1), intItemTop)
            e.Graphics.DrawString(Trim(strTime(2)), fntBold, oldBrush, intItemLeft + intTabStops(2), intItemTop)
            strTemp = strTime(3)
            ' Field 3 wider than 60 pixels is shortened until it is at most 55 pixels wide, and
            ' then "..." is appended.
            If (grfx.MeasureString(strTemp, fnt).Width > 60) Then
                Do Until grfx.MeasureString(strTemp, fnt).Width <= 55
                    strTemp = Mid$(strTemp, 1, Len(strTemp) - 1)
                Loop
                strTemp = strTemp & "..."
            End If
            e.Graphics.DrawString(strTemp, fnt, oldBrush, intItemLeft + intTabStops(3), intItemTop)

            e.Graphics.DrawString(strTime(4), fnt, oldBrush, intItemLeft + intTabStops(4), intItemTop)
            ' Field 5 is left-padded to at least 25 pixels; a blank field is drawn without
            ' padding.
            Do Until Trim(strTime(5)) = "" OrElse grfx.MeasureString(strTime(5), fnt).Width >= 25
                strTime(5) = " " & strTime(5)
            Loop
            e.Graphics.DrawString(strTime(5), fnt, oldBrush, intItemLeft + intTabStops(5), intItemTop)
            e.Graphics.DrawString(strTime(6), fnt, oldBrush, intItemLeft + intTabStops(6), intItemTop)
            ' Fields 7 through 13 go to the last seven offsets in the table.
            For i = 0 To 6
                e.Graphics.DrawString(strTime(7 + i), fnt, oldBrush, _
                    intItemLeft + intTabStops(7 + i), intItemTop)
            Next
        End If
        oldBrush.Dispose()
        fntBold.Dispose()
    End Sub
#End Region

#Region "Flight Plan List Box Item Manipulation"
    ''' <summary>
    ''' Places an empty leg and selects it. Not on a Boolean gives True, which converts to -1: bNew
    ''' True gives -1 + 0 = -1 (append), and bNew False gives -1 + -1 = -2, which PlaceInLegList
    ''' treats as an insert at the current selection.
    ''' </summary>
    Private Function MakeNewLegListItem(ByVal bNew As Boolean) As Integer
        Return PlaceInLegList(MakeLegArray(EMPTY_LIST_ITEM), -1 + Not bNew, True)
    End Function
    ''' <summary>
    ''' -1 appends, 0 or more removes the item at that index and inserts the leg there, and any
    ''' other negative value inserts before the selected item (nothing is inserted if no item is
    ''' selected). An index at or past the item count changes nothing and returns -1. Otherwise the
    ''' result is the placed index or, with fSelect, the index that FindString returns.
    ''' </summary>
    Private Function PlaceInLegList(ByVal leg() As String, _
                                    ByVal nIndex As Integer, _
                                    ByVal fSelect As Boolean) As Integer
        Dim strLeg As String
        strLeg = MakeLegString(leg, LEG_SIZE)
        If nIndex < lbLegs.Items.Count Then
            If nIndex = -1 Then
                nIndex = lbLegs.Items.Add(New LegList(leg))
            Else
                If nIndex >= 0 Then lbLegs.Items.RemoveAt(nIndex) Else nIndex = lbLegs.SelectedIndex
                If nIndex <> -1 Then lbLegs.Items.Insert(nIndex, New LegList(leg))
            End If
            ' Setting Sorted to True sorts the existing items once, and resetting it lets later
            ' inserts keep their positions; this happens only when consolidating a leg that has a
            ' destination.
            If fConsolidate And leg(1) <> "" Then lbLegs.Sorted = True
            lbLegs.Refresh()
            lbLegs.Sorted = False

            'Make sure current leg can be found
            strCurrentLeg = strLeg
            If fSelect Then
                nIndex = lbLegs.FindString(strLeg)
                If nIndex <> -1 Then lbLegs.SelectedIndex = nIndex
            End If
        Else
            nIndex = -1
        End If
        Return nIndex
    End Function
    ''' <summary>
    ''' Returns an empty string for any out-of-range index, including -1 for no selection.
    ''' </summary>
    Private Function GetLegListStringByIndex(ByVal nIndex As Integer) As String
        If nIndex >= 0 And nIndex < lbLegs.Items.Count Then
            Return lbLegs.Items(nIndex).ToString
        End If
        Return ""
    End Function
    Private Function GetLegListStringSelected() As String
        Return GetLegListStringByIndex(lbLegs.SelectedIndex)
    End Function
    Private Function GetLegListIndexByStr(ByVal strLeg As String) As Integer
        Return lbLegs.FindString(strLeg)
    End Function
    ''' <summary>
    ''' Rebuilds the field array from the LegList's Leg string through MakeLegArray; an out-of-range
    ''' index gives Nothing, which GetLegListDestAPByIndex checks.
    ''' </summary>
    Private Function GetLegListItemByIndex(ByVal nIndex As Integer) As String()
        If nIndex >= 0 And nIndex < lbLegs.Items.Count Then
            Dim leg As LegList = lbLegs.Items(nIndex)
            Return MakeLegArray(leg.Leg)
        End If
        Return Nothing
    End Function
    Private Function GetLegListItemByStr(ByVal strLeg As String) As String()
        Return GetLegListItemByIndex(GetLegListIndexByStr(strLeg))
    End Function
    Private Function GetLegListItemSelected() As String()
        Return GetLegListItemByIndex(lbLegs.SelectedIndex)
    End Function
    Private Function GetLegListDestAPByIndex(ByVal nIndex As Integer) As String
        Dim leg() As String = GetLegListItemByIndex(nIndex)
        If leg IsNot Nothing Then Return leg(1)
        Return ""
    End Function
    ''' <summary>
    ''' Returns -1 on success and 0 on failure, the numeric forms of True and False.
    ''' </summary>
    Private Function SetLegListSelectedByIndex(ByVal nIndex As Integer) As Integer
        If nIndex >= 0 And nIndex < lbLegs.Items.Count Then
            lbLegs.SelectedIndex = nIndex
            Return -1
        Else
            Return 0
        End If
    End Function
    Private Function SetLegListSelectedByStr(ByVal strLeg As String) As Integer
        Return SetLegListSelectedByIndex(GetLegListIndexByStr(strLeg))
    End Function
#End Region

#Region "Flight Plan List Box Item Deletion"
    ''' <summary>
    ''' When the removed item was selected, the item now at that position is selected, or the new
    ''' last item if the removed one was last. Example: three items with index 2 selected; after the
    ''' delete two remain, so index 1 is selected and returned. An out-of-range index returns -1.
    ''' </summary>
    Private Function DeleteLegListItemByIndex(ByVal nIndex As Integer) As Integer
        Dim nSaved
        If nIndex >= 0 And nIndex < lbLegs.Items.Count Then
            nSaved = lbLegs.SelectedIndex
            lbLegs.Items.RemoveAt(nIndex)
            If nIndex = nSaved Then
                If nIndex = lbLegs.Items.Count Then nIndex -= 1
                If nIndex >= 0 Then lbLegs.SelectedIndex = nIndex
            End If
        Else
            nIndex = -1
        End If
        Return nIndex
    End Function
    Private Function DeleteLegListItemSelected() As Integer
        Return DeleteLegListItemByIndex(lbLegs.SelectedIndex)
    End Function
#End Region

#Region "Flight Plan List Box String-Array Conversion & Consolidation"
    ''' <summary>
    ''' EMPTY_LIST_ITEM becomes a new LEG_SIZE-element array with fields 0 to LEG_USER_ETA set to
    ''' empty strings and any higher elements left Nothing. Other text is split on tabs, so the
    ''' trailing tab from MakeLegString yields one extra empty element.
    ''' </summary>
    Private Function MakeLegArray(ByRef strLeg As String) As String()
        Dim leg() As String
        If strLeg = EMPTY_LIST_ITEM Then
            ReDim leg(LEG_SIZE - 1)
            Dim j As Integer
            For j = 0 To LEG_USER_ETA
                leg(j) = ""
            Next j
            Return leg
        End If
        Return Split(strLeg, vbTab)
    End Function
    ''' <summary>
    ''' Finds the first leg with equal fields 1, 3, 5 and 6 whose field-0 times, converted by
    ''' TimeValue with the repeat setting, differ by at most 2, and passes it to CombineLegDOW.
    ''' Returns -1 when no leg matches or when that call returns True, and returns the matching
    ''' index when it returns False.
    ''' </summary>
    Private Function ConsolidateLeg(ByVal leg() As String) As Integer
        Dim i As Integer, legCurrent() As String, lngRepeat
        lngRepeat = GetRepeatFromChk()
        For i = 0 To lbLegs.Items.Count - 1
            legCurrent = Split(lbLegs.Items(i).ToString, vbTab)
            ' And and AndAlso share one precedence level and are evaluated left to right, so the
            ' time comparison runs only when all the field comparisons are True.
            If legCurrent(1) = leg(1) And legCurrent(3) = leg(3) _
            And legCurrent(6) = leg(6) And legCurrent(5) = leg(5) _
            AndAlso (Math.Abs(TimeValue(legCurrent(0), lngRepeat) - TimeValue(leg(0), lngRepeat))) <= 2 Then
                If CombineLegDOW(leg, legCurrent, 7) Then i = -1
                Return i
            End If
        Next
        Return -1
    End Function
#End Region

#End Region

#Region "Airport List Manipulation"
#Region "Private Airport List Manipulation"
    Friend Sub ClearAPList()
        lbAP.Items.Clear()
    End Sub
    Friend Sub UpdateAPList()
        lbAP.Update()
    End Sub
    Friend Function GetAPListCount() As Integer
        Return lbAP.Items.Count
    End Function
    ''' <summary>
    ''' The first four characters, trimmed and upper-cased, are the airport code, the same rule that
    ''' FindinAPList applies inline.
    ''' </summary>
    Private Function ExtractICAO(ByVal strAP As String) As String
        Return UCase$(Trim$(Mid$(strAP, 1, 4)))
    End Function
    ''' <summary>
    ''' Returns the found index or -1, and leaves the selection unchanged when no airport matches.
    ''' </summary>
    Private Function SelectAPListItem(ByVal strAP) As Integer
        Dim nIndex As Integer
        nIndex = FindinAPList(strAP)
        If nIndex <> -1 Then
            lbAP.SelectedIndex = nIndex
        End If
        Return nIndex
    End Function
    ''' <summary>
    ''' Compares with each item's ICAO property, scanning from the end so the last duplicate wins;
    ''' when nothing matches, the For loop leaves i at -1, which is then returned.
    ''' </summary>
    Private Function FindinAPList(ByVal strAP As String) As Integer
        Dim i As Integer
        strAP = UCase$(Trim$(Mid$(strAP, 1, 4)))
        For i = lbAP.Items.Count - 1 To 0 Step -1
            If CType(lbAP.Items(i), AirportList).ICAO = strAP Then
                Return i
            End If
        Next
        Return i
    End Function
#End Region

#Region "Airport List Manipulation Subroutines"
#Region "AP List - Get Airport Data"
    ''' <summary>
    ''' Fills an 11-element array in the order used by GetAPListItemByIndex: 0 code, 1 city, 2 and 3
    ''' from detail fields 7 and 8, 4 and 5 the formatted position, 6 elevation, and 7 and 8 the
    ''' time values. Elements 9 and 10 are not set. For an unfound airport, 0 through 8 are empty
    ''' except for the code in 0.
    ''' </summary>
    Private Function GetAPListItemData(ByRef strAP As String, ByVal fUseMasterAPList As Boolean) As String()
        Dim AP_DETAILS() As String, strData() As String
        Dim strICAO As String = ""
        Dim strName As String = ""
        strData = New String(10) {}

        'Try to find airport in user airport database)
        strICAO = ExtractICAO(strAP)
        AP_DETAILS = GetAirportData(strICAO, Not fUseMasterAPList)
        If AP_DETAILS IsNot Nothing Then
            'Current airport found
            strData(0) = AP_DETAILS(9)
            strData(1) = AP_DETAILS(2)
            strData(4) = PosToTToolsFormat(AP_DETAILS(4))
            strData(5) = PosToTToolsFormat(AP_DETAILS(5))
            ' Detail field 6 is scaled by 3.28, and CInt rounds it to the nearest integer, with
            ' halves going to even.
            strData(6) = CStr(CInt(Val(AP_DETAILS(6)) * 3.28))
            strData(2) = AP_DETAILS(7)
            strData(3) = AP_DETAILS(8)
            ' Detail fields 0, 1 and 2 go in as country, region and city, and the standard and DST
            ' values come back ByRef into elements 7 and 8.
            GetLocalTime(AP_DETAILS(0), AP_DETAILS(1), _
                         AP_DETAILS(2), strData(7), strData(8))
        Else
            'Current airport not found
            Dim i As Integer
            For i = 0 To 8
                strData(i) = ""
            Next
            strData(0) = strICAO
        End If
        Return strData
    End Function
    ''' <summary>
    ''' Splits at the first space: the text before it, then "*", then the rest including that space,
    ''' then "'". Example: "22 09N" gives "22* 09N'". Without a space the appended sentinel makes
    ''' InStr return one past the end, so "*'" is added to the whole text.
    ''' </summary>
    Private Function PosToTToolsFormat(ByVal strPos As String) As String

        'T-Tools format: ##*##.##'(N,S,E,W)
        Dim intDeg As Integer = InStr(strPos & " ", " ")
        Return Mid$(strPos, 1, intDeg - 1) & "*" & Mid$(strPos, intDeg) & "'"
    End Function
#End Region

#Region "AP List - Add Airport"
    ''' <summary>
    ''' The AirportList constructor takes fields 4, 5 and 6 before fields 2 and 3, so its argument
    ''' order differs from the array order; UpdateAPListItem uses the same mapping.
    ''' </summary>
    Private Function MakeAPListItem(ByVal strAP As String, ByVal fUseMasterAPList As Boolean) As String()
        Dim strNewAP() As String = GetAPListItemData(strAP, fUseMasterAPList)
        lbAP.Items.Add(New AirportList(strNewAP(0), strNewAP(1), strNewAP(4), _
           strNewAP(5), strNewAP(6), strNewAP(2), strNewAP(3), _
           strNewAP(7), strNewAP(8)))
        Return strNewAP
    End Function
#End Region

#Region "AP List - Update Airport"
    ''' <summary>
    ''' Acts only on text with exactly four comma-separated fields for an airport already in the
    ''' list. It replaces fields 4 to 6, sets fields 1 to 3 to "*" and rebuilds the item in place.
    ''' </summary>
    Private Sub UpdateAPListItemFromText(ByVal strAP As String)
        'ICAO_CODE, T-TOOLS_FORMATTED_LAT, T-TOOLS_FORMATTED_LON, Airport Elevation ASL (ft)
        '"ZSAM,22.09*00'N,113.28*00'E,5",  '22.09.0000N,113.28.0000E
        Dim strItems() As String = Split(strAP, ",")
        Dim nIndex As Integer, strAPList() As String
        If strItems.GetUpperBound(0) = 3 Then
            nIndex = FindinAPList(strItems(0))
            strAPList = GetAPListItemByIndex(nIndex)
            If strAPList Is Nothing Then Exit Sub
            strAPList(4) = strItems(1)
            strAPList(5) = strItems(2)
            strAPList(6) = strItems(3)
            strAPList(1) = "*"
            strAPList(2) = "*"
            strAPList(3) = "*"
            UpdateAPListItem(nIndex, strAPList)
        End If
    End Sub
    ''' <summary>
    ''' Remove plus insert at the same index rebuilds the displayed text; nIndex must be in range or
    ''' RemoveAt throws.
    ''' </summary>
    Private Sub UpdateAPListItem(ByVal nIndex As Integer, ByRef aplist() As String)
        lbAP.Items.RemoveAt(nIndex)
        lbAP.Items.Insert(nIndex, New AirportList(aplist(0), aplist(1), _
            aplist(4), aplist(5), aplist(6), aplist(2), aplist(3), _
            aplist(7), aplist(8)))
    End Sub
    ''' <summary>
    ''' Looks up again only the items whose text is at most four characters long, and replaces an
    ''' item only when the lookup returned a position in field 4.
    ''' </summary>
    Private Sub UpdateAPListItems()
        Dim i As Integer, strAPList() As String, strAP As String
        For i = 0 To lbAP.Items.Count - 1
            strAP = lbAP.Items(i).ToString
            If Len(strAP) <= 4 Then
                strAPList = GetAPListItemData(strAP, fUseMasterAPList)
                If strAPList(4) <> "" Then
                    UpdateAPListItem(i, strAPList)
                End If
            End If
        Next i
    End Sub
#End Region

#Region "AP List - Get Airport Data"
    ''' <summary>
    ''' Returns the nine-field array in the order shared with GetAPListItemData, so it can be edited
    ''' and passed to UpdateAPListItem. Returns Nothing for an out-of-range index, including -1 from
    ''' a failed FindinAPList.
    ''' </summary>
    Public Function GetAPListItemByIndex(ByVal nIndex As Integer) As String()
        Dim strAPList() As String, obj As Object
        If nIndex >= 0 And nIndex < lbAP.Items.Count Then
            obj = lbAP.Items(nIndex)
            strAPList = New String() {CType(obj, AirportList).ICAO, CType(obj, AirportList).City, _
                                      CType(obj, AirportList).FS9, CType(obj, AirportList).FSX, _
                                      CType(obj, AirportList).Lat, CType(obj, AirportList).Lon, _
                                      CType(obj, AirportList).Elev, _
                                      CType(obj, AirportList).UTCOffset_Std, CType(obj, AirportList).UTCOffset_Sum}
            Return strAPList
        End If
        Return Nothing
    End Function
    Public Function GetAPListItemByStr(ByVal strAP As String) As String()
        Return GetAPListItemByIndex(FindinAPList(strAP))
    End Function
#End Region

#Region "AP List - Get Airport Text"
    Friend Function MakeAPListAirport(ByVal nIndex As Integer, ByVal bIncTZ As Boolean) As String
        Dim strAP As String
        If nIndex >= 0 And nIndex < lbAP.Items.Count Then
            strAP = lbAP.Items(nIndex).ToString
            ' Appending " - [" before the search makes InStr always succeed, so text without that
            ' marker is returned whole.
            If Not bIncTZ Then strAP = Mid$(strAP, 1, InStr(strAP & " - [", " - [") - 1)
            Return strAP
        End If
        Return ""
    End Function
    Public Function GetAPListAirportByIndex(ByVal nIndex As Integer) As String
        Return MakeAPListAirport(nIndex, False)
    End Function
    Public Function GetAPListAirportByStr(ByVal strAP As String) As String
        Return MakeAPListAirport(FindinAPList(strAP), False)
    End Function
#End Region

#Region "AP List - Search for Specific Airport"
    ''' <summary>
    ''' Unlike FindinAPList, this matches the start of the displayed text through FindString,
    ''' ignoring case, rather than the ICAO property.
    ''' </summary>
    Private Function AirportInAPList(ByVal strAP) As Boolean
        Return (lbAP.FindString(UCase(Trim(Mid(strAP, 1, 4)))) <> -1)
    End Function

    ''' <summary>
    ''' An airport is known when it is in the list with a non-empty field 4; TimeZoneKnown also
    ''' requires a standard UTC offset in field 7.
    ''' </summary>
    Private Function AirportKnown(ByVal strAP) As Boolean
        Dim strDetails() As String
        strDetails = GetAPListItemByStr(strAP)
        If strDetails Is Nothing Then
            Return False
        Else
            Return (strDetails(4) <> "")
        End If
    End Function
    Private Function TimeZoneKnown(ByVal strAP) As Boolean
        Dim strDetails() As String
        strDetails = GetAPListItemByStr(strAP)
        If strDetails Is Nothing Then
            Return False
        Else
            Return (strDetails(4) <> "" And strDetails(7) <> "")
        End If
    End Function
#End Region

#Region "AP List - Delete Airport"
    ''' <summary>
    ''' Returns True only when a matching item was found and removed.
    ''' </summary>
    Private Function DeleteAPListItem(ByVal strAP As String) As Boolean
        Dim nIndex As Integer
        nIndex = FindinAPList(strAP)
        If nIndex <> -1 Then
            lbAP.Items.RemoveAt(nIndex)
        End If
        Return (nIndex <> -1)
    End Function
#End Region

#Region "AP List"
    ''' <summary>
    ''' Assigning each item back to its own slot makes the list box refresh its text, and
    ''' BeginUpdate/EndUpdate hold repainting until the loop ends. Returns False if any airport
    ''' lacks a standard UTC offset.
    ''' </summary>
    Private Function DisplayLocalTimes() As Boolean
        Dim AP As AirportList, fMissing As Boolean
        fMissing = False
        lbAP.BeginUpdate()
        Dim i As Integer, strAP As Object
        For i = 0 To lbAP.Items.Count - 1
            strAP = lbAP.Items(i)
            If CType(strAP, AirportList).UTCOffset_Std = "" Then
                fMissing = True
            End If
            lbAP.Items(i) = strAP
        Next i
        lbAP.EndUpdate()
        Return Not fMissing
    End Function
#End Region

#Region "AP List - Time Zone Manipulation"
#Region "Get Local Time for Airports"

    ''' <summary>
    ''' Timezone.dat must be sorted so that a string comparison shows when a key has been passed.
    ''' Keys end in "|" and get narrower: country, then country with region "-" and the city, then
    ''' country and region, then country, region and city. Each matching record overwrites the ByRef
    ''' values from its fields 3 and 4, so the most specific match wins.
    ''' </summary>
    Public Function GetLocalTime(ByVal strCountry As String, ByVal strRegion As String, _
                                 ByVal strCity As String, _
                                 ByRef strStdTime As String, ByRef strDSTTime As String) As Boolean
        strCountry = strCountry & "|"
        strRegion = strRegion & "|"
        strCity = strCity & "|"
        Dim strRecord As String, strSplit() As String
        Dim aReader As System.IO.StreamReader = Nothing
        Dim intLine As Integer, fLoop As Boolean
        Dim strSearch As Object
        strSearch = strCountry
        intLine = 0
        strRecord = ""
        fLoop = True
        Try
            aReader = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\Timezone.dat")
            Do While aReader.EndOfStream = False
                ' A key change leaves fLoop False, so the same record is tested against the
                ' narrower key before the next line is read.
                If fLoop Then
                    intLine += 1
                    strRecord = aReader.ReadLine()
                    fLoop = False
                End If
                'Using the 'Timezone.dat' file, get the Standard Time, DST Time 
                If strRecord.StartsWith(strSearch) Then
                    strSplit = Split(strRecord, "|")
                    ' A matching record must have exactly five "|" fields; otherwise a message
                    ' names the line, and the search stops with whatever values were already set.
                    If strSplit.GetUpperBound(0) <> 4 Then
                        MsgBox("""Timezone.dat"" appears to be corrupt at " & intLine)
                        Exit Try
                    End If
                    strStdTime = strSplit(3)
                    strDSTTime = strSplit(4)
                    ' Example with country A, region R and city C: the first record starting "A|"
                    ' sets the defaults and the key becomes "A|-|C|". A later record sorting after
                    ' that key switches it to "A|R|", and a match there leads to "A|R|C|".
                    If strSearch = strCountry Then
                        strSearch &= "-|" & strCity
                    ElseIf strSearch = strCountry & strRegion Then
                        strSearch &= strCity
                    Else
                        Exit Do
                    End If
                ElseIf strRecord > strSearch Then
                    If strSearch = strCountry Or strSearch.startswith(strCountry & strRegion) Then
                        Exit Try
                    Else
                        strSearch = strCountry & strRegion
                    End If
                Else
                    fLoop = True
                End If

            Loop
        Catch ex As System.Exception
            ' Any exception, including a missing file, is reported with the line reached. Finally
            ' closes the reader on every path, including each Exit Try.
            MsgBox("Unable to read ""Timezone.dat"".  Error occured at line " & intLine & "." & vbCrLf & ex.Message)
        Finally
            If aReader IsNot Nothing Then aReader.Close()
        End Try
    End Function
    ''' <summary>
    ''' A single-pass variant keyed on the country text without "|". The first matching record gives
    ''' default values, and a match whose field 2 equals the city gives the final ones. The search
    ''' ends when a field 2 sorts after the city or a record sorts after the country.
    ''' </summary>
    Public Function xGetLocalTime(ByVal strCountry As String, ByVal strRegion As String, _
                                 ByVal strCity As String, _
                                 ByRef strStdTime As String, ByRef strDSTTime As String) As Boolean
        Dim strSplit() As String
        Dim aReader As System.IO.StreamReader = Nothing
        Dim intLine As Integer, strRecord As String
        Dim strSearch As Object
        strSearch = strCountry
        intLine = 0
        Dim fFirst As Boolean = False
        Try
            aReader = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\Timezone.dat")
            intLine = 1
            Do While aReader.EndOfStream = False
                'Using the 'Timezone.dat' file, get the Standard Time, DST Time 
                strRecord = aReader.ReadLine()
                If strRecord.StartsWith(strSearch) Then
                    strSplit = Split(strRecord, "|")
                    If strSplit.GetUpperBound(0) <> 4 Then
                        MsgBox("""Timezone.dat"" appears to be corrupt at " & intLine)
                        Exit Try
                    End If
                    If fFirst = False Then
                        strStdTime = strSplit(3)
                        strDSTTime = strSplit(4)
                        fFirst = True
                    End If
                    If strSplit(2) = strCity Then
                        strStdTime = strSplit(3)
                        strDSTTime = strSplit(4)
                        Exit Try
                    ElseIf strSplit(2) > strCity Then
                        Exit Try
                    End If
                ElseIf strRecord > strSearch Then
                    Exit Try
                End If
                intLine = intLine + 1
            Loop
        Catch ex As System.Exception
            MsgBox("Unable to read ""Timezone.dat"".  Error occured at line " & intLine & "." & vbCrLf & ex.Message)
        Finally
            If aReader IsNot Nothing Then aReader.Close()
        End Try
    End Function
#End Region
#End Region
#End Region
#End Region

#Region "Flight Plan List Manipulation"
#Region "Flight Plan List - Update Display"
    ''' <summary>
    ''' Draws each non-blank item with its one-based position first, e.g. "(3) " for index 2, using
    ''' the same selection colours as the leg list.
    ''' </summary>
    Private Sub OnDrawItem_FP(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbFP.DrawItem
        If e.Index < 0 Or e.Index >= lbFP.Items.Count Then Exit Sub
        Dim oldBrush As SolidBrush
        Dim rctItemBounds As Rectangle = e.Bounds
        Dim intItemLeft As Integer = rctItemBounds.X
        Dim intItemTop As Integer = rctItemBounds.Y

        If (e.State And DrawItemState.Selected) Then
            'highlight the item if it was selected  
            e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds)
            oldBrush = New SolidBrush(Color.FromName("White"))
        Else
            'If it was not selected, paint the original rectangle, so it  
            'shows up with state + style changes   
            e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
            oldBrush = New SolidBrush(Color.FromName("Black"))
        End If
        Dim strItem As String
        strItem = lbFP.Items(e.Index).ToString
        If Trim(strItem) <> "" Then
            e.Graphics.DrawString("(" & e.Index + 1 & ") " & strItem, e.Font, oldBrush, intItemLeft, intItemTop)
        End If
        oldBrush.Dispose()
    End Sub
#End Region

#Region "Flight Plan List - Save Flight Plan"
    ''' <summary>
    ''' Widens lbFP's horizontal scroll extent when the trimmed text is wider, and never shrinks it.
    ''' Then places the text by PlaceInLegList's index rule, except that with no selection a
    ''' negative index appends. An index at or past the count changes nothing and is returned
    ''' unchanged.
    ''' </summary>
    Friend Function SaveFPListItem(ByRef strFP As String, ByVal nIndex As Integer) As Integer
        Dim grfx As Graphics, lWidth As Object
        grfx = Me.CreateGraphics
        lWidth = grfx.MeasureString(Trim$(strFP), lbFP.Font).Width
        grfx.Dispose()
        If lWidth > lbFP.HorizontalExtent Then
            lbFP.HorizontalExtent = lWidth
        End If
        If nIndex < lbFP.Items.Count Then
            If nIndex = -1 Then
                nIndex = lbFP.Items.Add(strFP)
            Else
                If nIndex >= 0 Then lbFP.Items.RemoveAt(nIndex) Else nIndex = lbFP.SelectedIndex
                If nIndex <> -1 Then
                    lbFP.Items.Insert(nIndex, strFP)
                Else
                    nIndex = lbFP.Items.Add(strFP)
                End If
            End If
        End If
        Return nIndex
    End Function

#End Region

#Region "Flight Plan List - Check Subroutines"
    ''' <summary>
    ''' Returns -1 when more than one plan is selected, optionally with a message; otherwise it
    ''' returns SelectedIndex, which is also -1 when nothing is selected.
    ''' </summary>
    Private Function CheckMultFPListItemsSelected(ByVal fErrMsg As Boolean) As Integer
        If lbFP.SelectedIndices.Count > 1 Then
            If fErrMsg Then MsgBox("Multiple Flight Plan List items selected. Please select only one.")
            Return -1
        End If
        Return lbFP.SelectedIndex
    End Function
#End Region
#End Region

#Region "Aircraft List Manipulation"
#Region "Private Aircraft List Manipulation"
    Private Sub ClearACList()
        cbAC.Items.Clear()
    End Sub
    Private Function GetACListCount() As Integer
        Return cbAC.Items.Count
    End Function
    ''' <summary>
    ''' Strips a leading "AC#" without trimming, or else trims, then compares RefNo from the end;
    ''' the For loop leaves i at -1 when nothing matches. Example: "AC#12" and " 12 " both look up
    ''' "12".
    ''' </summary>
    Private Function GetACListIndexByRefNo(ByVal strRefNo As String) As Integer
        If strRefNo.StartsWith("AC#") Then
            strRefNo = Mid$(strRefNo, 4)
        Else
            strRefNo = Trim$(strRefNo)
        End If
        Dim i As Integer
        For i = cbAC.Items.Count - 1 To 0 Step -1
            If CType(cbAC.Items(i), AircraftList).RefNo = strRefNo Then
                Return i
            End If
        Next
        Return i
    End Function
    Friend Function AircraftInACListByRefNo(ByVal strRefNo As String) As Boolean
        Return (GetACListIndexByRefNo(strRefNo) <> -1)
    End Function
#End Region

#Region "Aircraft List Update Subroutines"
    ''' <summary>
    ''' Returns the selected index after the attempt, so when no aircraft matches the result is the
    ''' previous selection rather than -1.
    ''' </summary>
    Private Function SelectACListItemByRefNo(ByVal strRefNo As String) As Integer
        If strRefNo.StartsWith("AC#") Then
            strRefNo = Mid$(strRefNo, 4)
        Else
            strRefNo = Trim$(strRefNo)
        End If
        Dim nIndex As Integer

        nIndex = GetACListIndexByRefNo(strRefNo)
        If nIndex <> -1 Then cbAC.SelectedIndex = nIndex

        Return cbAC.SelectedIndex
    End Function
#End Region

#End Region

End Class
End Namespace
