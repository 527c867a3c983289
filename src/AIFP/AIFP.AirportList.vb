' Maintains the form's airport data. It builds sorted ICAO and IATA lookup lists over the
' pipe-separated airport table, tracks airports missing from that table in Airport_Temp.dat beside
' the executable, and converts between comma-separated airport file lines and APListItem objects.
' It also manages the lbAP list box of airports in use, which the lookup helpers scan linearly and
' AddToList_AP fills from the table or from the caller's data. MakeTempAirport binary-searches
' listAirports_Temp, so it depends on MakeAPIndicesLists having filled and sorted that list first.
' The flight-plan part draws numbered lbFP rows and parses "AC#" lines into header fields and
' six-field legs.
Option Strict On
Option Explicit On

Imports System
Imports System.IO
Imports System.Math
Imports System.Environment
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports System.Drawing
Imports System.Windows.Forms
Imports AIFP.Utilities

Namespace AIFP
Partial Public Class AIFP
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sentinel stored in a leg's Alt when its altitude field fails validation.
    ''' </summary>
    Public Const INVALID_ALT As Integer = -1000
    ''' <summary>
    ''' Sentinel stored in a leg's DepTime or ArrTime when the field is missing or invalid.
    ''' </summary>
    Public Const INVALID_TIME As Integer = -2500
    ''' <summary>
    ''' 7 × 1440 minutes; used as the repeat period when the repeat field contains "W".
    ''' </summary>
    Public Const WEEK_IN_MINUTES As Integer = 10080
    Public Const MINS_DAY As Integer = 1440
    Public Const MINS_HOUR As Integer = 60
    Public Const LONG_MSG_LENGTH As Integer = 256
    ''' <summary>
    ''' The text LGListItem.ToString gives an empty leg.
    ''' </summary>
    Public Const EMPTY_LIST_ITEM As String = "   "

    Public listEntriesToIgnore_AP As New List(Of String)

#Region "AIRPORT LIST"

    ''' <summary>
    ''' Rebuilds listICAOIndex and listIATAIndex as "code,row" strings, where row is the position in
    ''' listAirportList. It then reloads Airport_Temp.dat: each line whose ICAO is still unknown to
    ''' the table is kept in listAirports_Temp. Each line whose ICAO is now found is removed, and
    ''' the file is rewritten only if something was removed. If the file cannot be read,
    ''' listAirports_Temp stays empty.
    ''' </summary>
    Friend Sub MakeAPIndicesLists()

        Dim sAP, sIndex, sPath As String
        Dim asAP() As String
        Dim bLinesDropped As Boolean
        Dim i As Integer

        Dim listIndices_Temp As New List(Of String)

        listICAOIndex.Clear()
        listIATAIndex.Clear()

        For i = 0 To listAirportList.Count - 1

            ' For example, row 12 holding ICAO EGLL adds "EGLL,12"; airports with an empty IATA
            ' field get no IATA entry.
            sIndex = CStr(i)
            sAP = listAirportList.Item(i)
            asAP = Split(sAP, "|")
            listICAOIndex.Add(asAP(9) & "," & sIndex)

            If asAP(APLIST_IATA) <> "" Then listIATAIndex.Add(asAP(APLIST_IATA) & "," & sIndex)

        Next i

        ' Both lists are ordered by AsciiCompare, so any search over them must use the same
        ' comparer.
        listICAOIndex.Sort(New AsciiCompare())
        listIATAIndex.Sort(New AsciiCompare())

        sPath = Application.StartupPath & "\Airport_Temp.dat"

        listAirports_Temp.Clear()
        If ReadTextFile_List(sPath, listIndices_Temp) Then

            bLinesDropped = False

            ' Walks backwards so RemoveAt(i) cannot shift lines that have not been visited yet.
            For i = listIndices_Temp.Count - 1 To 0 Step -1

                sAP = listIndices_Temp(i)
                ' Appending "," guarantees IndexOf finds a comma, so "KJFK,N40..." gives "KJFK"
                ' and a bare "KJFK" line gives the whole line.
                sAP = sAP.Substring(0, (sAP & ",").IndexOf(",")).Trim

                ' Airports still missing from AirportList stay temporary; the others are confirmed
                ' and their lines dropped.
                If sAP <> "" Then
                    If GetAirportIndexByICAO(sAP) = -1 Then
                        listAirports_Temp.Add(sAP)
                    Else
                        listIndices_Temp.RemoveAt(i)
                        bLinesDropped = True

                    End If

                End If

            Next

            ' MakeTempAirport binary-searches this list with AsciiCompare, so it must be sorted
            ' the same way.
            listAirports_Temp.Sort(New AsciiCompare())

            If bLinesDropped Then

                WriteTextFile_List(sPath, listIndices_Temp)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Records ap in Airport_Temp.dat as a line from ListItemToFileLine_AP and rewrites the whole
    ''' file on each call. If the ICAO is already listed in listAirports_Temp, every file line
    ''' starting with "ICAO," (case-insensitive) is replaced. Otherwise the ICAO is inserted into
    ''' the in-memory list at its sorted position and the line is appended. ap itself is not
    ''' modified.
    ''' </summary>
    Private Sub MakeTempAirport(ByRef ap As APListItem)

        ' Add or update airport in Temp file and list

        Dim i As Integer

        Dim listAirport_Temp As New List(Of String)

        ReadTextFile_List(Application.StartupPath & "\Airport_Temp.dat", listAirport_Temp)

        Dim sAirport_Temp As String = ListItemToFileLine_AP(ap)

        ' BinarySearch returns the bitwise complement of the insertion point when the value is
        ' absent. For example, -3 means insert at index 2, which is what -i - 1 recovers.
        i = listAirports_Temp.BinarySearch(ap.ICAO, New AsciiCompare())

        If i >= 0 Then
            ' The loop reuses i; the search result is no longer needed once the ICAO is known to
            ' be present.
            For i = 0 To listAirport_Temp.Count - 1
                If listAirport_Temp(i).StartsWith(ap.ICAO & ",", StringComparison.InvariantCultureIgnoreCase) Then listAirport_Temp(i) = sAirport_Temp
            Next i

        Else
            ' (ICAO is stored as is, matching the entries built in MakeAPIndicesLists and the search above,
            ' so that a later search finds it).
            listAirports_Temp.Insert(-i - 1, ap.ICAO)
            listAirport_Temp.Add(sAirport_Temp)

        End If

        WriteTextFile_List(Application.StartupPath & "\Airport_Temp.dat", listAirport_Temp)

    End Sub

    ''' <summary>
    ''' Builds an airport-table record from ap, starting from EmptyAirport(""). Only field 9 (ICAO),
    ''' the IATA field, field 2 (city), fields 4–6 (position) and fields 7–8 (flags) are set. An
    ''' item with an empty ICAO yields the empty record unchanged.
    ''' </summary>
    Friend Function MakeAirportListItemFromAPListItem(ByRef ap As APListItem) As String()

        Dim asAP() As String

        asAP = EmptyAirport("")

        If ap.ICAO <> "" Then

            asAP(9) = ap.ICAO
            asAP(APLIST_IATA) = ap.IATA
            asAP(2) = ap.City

            ' A blank city is stored as "-"; MakeListItemFromAirport_AP turns "-" back into "".
            If asAP(2).Trim = "" Then asAP(2) = "-"

            If ap.PositionKnown Then
                ' Coordinates come out as, for example, "N51* 33.97209'", the form
                ' PosToTToolsFormat leaves untouched.
                asAP(4) = RadiansToDDMMmm(ap.Latitude, True)
                asAP(5) = RadiansToDDMMmm(ap.Longitude, False)
                ' The "M" suffix is harmless on reading back: Val("120M") gives 120 in
                ' MakeListItemFromAirport_AP.
                asAP(6) = CStr(ap.Elevation) & "M"

            End If

            asAP(7) = ap.Flag_FS9
            asAP(8) = ap.Flag_FSX

        End If

        Return asAP

    End Function

    ''' <summary>
    ''' Reads an airport text file of four-field comma lines, skipping blank lines and lines
    ''' starting with ";" or "//". The line whose first field matches sICAO case-insensitively is
    ''' parsed into ap and converted by MakeAirportListItemFromAPListItem. If several lines match,
    ''' the last one wins; if none matches, ap stays as newly constructed. Each line with a
    ''' different field count shows its own message box.
    ''' </summary>
    Friend Function MakeAirportListItemFromAPFile(ByRef sPath As String, sICAO As String) As String()

        Dim asAP() As String

        Dim listAirports As New List(Of String)

        Dim ap As New APListItem

        If ReadTextFile_List(sPath, listAirports) Then

            For i As Integer = 0 To listAirports.Count - 1

                If (listAirports.Item(i) = "") Or listAirports.Item(i).StartsWith(";") Or listAirports.Item(i).StartsWith("//") Then Continue For

                asAP = Split(listAirports.Item(i), ",")

                If asAP.GetUpperBound(0) = 3 Then
                    If asAP(0).Equals(sICAO, StringComparison.InvariantCultureIgnoreCase) Then FileLineToListItem_AP(listAirports.Item(i), ap)
                Else
                    MsgBox("This does not appear to be a valid Airport text file")
                End If
            Next

        End If

        Return MakeAirportListItemFromAPListItem(ap)

    End Function

    ''' <summary>
    ''' Returns the first space-delimited token in upper case, e.g. "egll (London)" gives "EGLL".
    ''' The appended space means a string without spaces is returned whole.
    ''' </summary>
    Friend Function ExtractAPDes(ByVal sAP As String) As String
        Return sAP.Substring(0, (sAP & " ").IndexOf(" ")).Trim.ToUpper
    End Function

    ''' <summary>
    ''' Reassigning each item makes the list box re-read its ToString text. Toggling Sorted then
    ''' re-sorts by that new text. BeginUpdate/EndUpdate hold off repainting until both steps are
    ''' done.
    ''' </summary>
    Private Sub RefreshList_AP()

        lbAP.BeginUpdate()

        For i As Integer = 0 To lbAP.Items.Count - 1 ' Refreshing each item in the list beats the method lbAP.Items.Remove
            '                                       followed by lbAP.Items.Add every time a value is changed
            lbAP.Items(i) = lbAP.Items(i)

        Next

        ' Setting Sorted to True while it is already True has no effect, so it is cleared first to
        ' force the re-sort.
        lbAP.Sorted = False
        lbAP.Sorted = True

        lbAP.EndUpdate()

    End Sub

#Region "Airport File Functions"

    ''' <summary>
    ''' Parses "ICAO,lat,long,elev" into ap after stripping anything from "//" or ";" onward. A
    ''' blank or comment-only line is not an error: it returns True and sets ap.Valid without
    ''' touching other fields. A line with other than four fields returns False and sets ap.Valid
    ''' False.
    ''' </summary>
    Friend Function FileLineToListItem_AP(ByVal sAP As String, ByRef ap As APListItem, Optional ByRef sMsg As String = Nothing) As Boolean

        Dim i As Integer
        Dim asAPData() As String
        Dim sErrMsg As String = ""

        i = sAP.IndexOf("//")
        If i >= 0 Then sAP = sAP.Substring(0, i)
        i = sAP.IndexOf(";")
        If i >= 0 Then sAP = sAP.Substring(0, i)

        If sAP.Trim() <> "" Then
            asAPData = Split(sAP, ",")
            ' An upper bound of 3 means exactly four fields.
            If asAPData.GetUpperBound(0) = 3 Then


                ap.ICAO = asAPData(0).Trim()
                ap.Latitude = DDMMmmToRadians(asAPData(1).Trim())
                ap.Longitude = DDMMmmToRadians(asAPData(2).Trim())
                ' The file elevation is divided by 3.28 (e.g. 328 gives 100);
                ' ListItemToFileLine_AP multiplies by 3.28 to reverse this. Val turns non-numeric
                ' text into 0.
                ap.Elevation = CDbl(Val(asAPData(3).Trim) / 3.28)
                ap.PositionKnown = True

            Else
                sErrMsg = "Incorrect number of data fields"

            End If

        End If

        ap.Valid = (sErrMsg = "")

        ' Passing Nothing means the caller wants no message; otherwise any error text is appended
        ' to what sMsg already holds.
        If sMsg IsNot Nothing Then sMsg = sMsg & sErrMsg

        Return (sErrMsg = "")

    End Function

    ''' <summary>
    ''' Inverse of FileLineToListItem_AP. The coordinate text goes through PeriodAsDecSeperator so a
    ''' comma decimal separator cannot be read as a field separator. Elevation is multiplied back by
    ''' 3.28.
    ''' </summary>
    Friend Function ListItemToFileLine_AP(ByVal ap As APListItem) As String

        Return ap.ICAO & "," &
               PeriodAsDecSeperator(RadiansToDDMMmm(ap.Latitude, True)) & "," &
               PeriodAsDecSeperator(RadiansToDDMMmm(ap.Longitude, False)) & "," &
               Format(ap.Elevation * 3.28, "#####.")

    End Function

#End Region

#Region "List Control Functions - Airports (lbAP)"

    ''' <summary>
    ''' Searches lbAP by the first token, upper-cased. When bUseIATA is set, a "*" prefix means the
    ''' rest is an ICAO, matching the "*ICAO" labels built by GetAirportNameByIndex_AP; any other
    ''' token is matched against IATA. For example, "*EGLL x" searches ICAO EGLL and "LHR" searches
    ''' IATA. The comparison against stored codes is case-sensitive, and the first match or -1 is
    ''' returned.
    ''' </summary>
    Private Function GetListIndexByDes_AP(ByVal sAP As String) As Integer

        Dim bSearchIATA As Boolean = False

        sAP = sAP.Substring(0, (sAP & " ").IndexOf(" ")).Trim.ToUpper

        If bUseIATA Then

            If sAP.StartsWith("*", StringComparison.InvariantCultureIgnoreCase) Then
                sAP = sAP.Substring(1)

            Else
                bSearchIATA = True

            End If

        End If

        For i As Integer = 0 To lbAP.Items.Count - 1

            If bSearchIATA Then
                If CType(lbAP.Items(i), APListItem).IATA = sAP Then Return i
            Else
                If CType(lbAP.Items(i), APListItem).ICAO = sAP Then Return i
            End If

        Next

        Return -1

    End Function

    ''' <summary>
    ''' Case-insensitive linear search on ICAO; -1 when absent, which GetListItemByIndex_AP then
    ''' turns into Nothing.
    ''' </summary>
    Friend Function GetListIndexByICAO_AP(ByVal sICAO As String) As Integer

        sICAO = sICAO.Substring(0, (sICAO & " ").IndexOf(" ")).Trim.ToUpper

        For i As Integer = 0 To lbAP.Items.Count - 1
            If CType(lbAP.Items(i), APListItem).ICAO.Equals(sICAO, StringComparison.InvariantCultureIgnoreCase) Then Return i
        Next

        Return -1

    End Function

    ''' <summary>
    ''' Any out-of-range index, including -1 from a failed lookup, yields Nothing, so the
    ''' ByICAO/ByDes wrappers need no separate check.
    ''' </summary>
    Public Function GetListItemByIndex_AP(ByVal nIndex As Integer) As APListItem

        If (nIndex >= 0) AndAlso (nIndex < lbAP.Items.Count) Then
            Return CType(lbAP.Items.Item(nIndex), APListItem)
        Else
            Return Nothing
        End If

    End Function

    Public Function GetListItemByICAO_AP(ByVal sAP As String) As APListItem
        Return GetListItemByIndex_AP(GetListIndexByICAO_AP(sAP))
    End Function

    ''' <summary>
    ''' Builds the display label "code (City)". The city part is left out when empty or "-". The
    ''' code is the IATA when bUseIATA is set and an IATA exists, otherwise "*" plus the ICAO, e.g.
    ''' "*EGLL (London)". An out-of-range index gives "".
    ''' </summary>
    Public Function GetAirportNameByIndex_AP(ByVal nIndex As Integer) As String

        Dim ap As New APListItem
        Dim msg As String = ""

        If (nIndex >= 0) AndAlso (nIndex < lbAP.Items.Count) Then

            ap = GetListItemByIndex_AP(nIndex)

            If (ap.City <> "") AndAlso (ap.City <> "-") Then
                msg = " (" & ap.City & ")" & msg
            End If

            If bUseIATA Then

                If ap.IATA <> "" Then
                    msg = ap.IATA & msg

                Else
                    msg = "*" & ap.ICAO & msg

                End If

            Else
                msg = ap.ICAO & msg

            End If

            Return msg

        End If

        Return ""

    End Function

    ''' <summary>
    ''' Adds ap to lbAP unless its ICAO is already listed, in which case nothing changes and the
    ''' result is True. With bUpdateAPList, an airport known to the table is replaced by the table's
    ''' data (IATA, city, UTC offsets). If the two positions fall in different sectors, ap's own
    ''' data is used with city "-", sErrMsg is set and False is returned, although the item is still
    ''' added. An airport unknown to the table is written to the temp file first. Without
    ''' bUpdateAPList, ap is added as given.
    ''' </summary>
    Public Function AddToList_AP(ByVal ap As APListItem, ByRef sErrMsg As String,
                                 ByVal bUpdateAPList As Boolean) As Boolean

        Dim apNew As New APListItem
        Dim nIndex As Integer

        sErrMsg = ""

        nIndex = GetListIndexByICAO_AP(ap.ICAO)

        If nIndex = -1 Then

            If bUpdateAPList Then

                ' ********************* AIRPORT - DOES NOT EXIST - ADD THE AIRPORT TO THE AIRPORT LIST *****************

                nIndex = GetAirportIndexByICAO(ap.ICAO)

                If nIndex >= 0 Then
                    ' ****************************** AIRPORT LIST ITEM EXISTS IN Airport.dat **********************************

                    apNew = MakeListItemFromAirport_AP(GetAirportDataByICAO(ap.ICAO))

                    ' SectorFromPosition is compared rather than raw coordinates, so small
                    ' position differences within one sector keep the table data.
                    If SectorFromPosition(apNew.Latitude, apNew.Longitude) <> SectorFromPosition(ap.Latitude, ap.Longitude) Then

                        ' Position stored in AirportList.dat is in a different sector, so won't be correctly detected / calculated
                        sErrMsg = "is in a different sector than " & ap.ICAO & " in AirportList.dat.  " &
                                  "The data from the file being loaded has been used"
                        apNew = ap

                        apNew.City = "-"

                    End If

                Else ' The airport data does not exist
                    MakeTempAirport(ap)
                    apNew = ap

                End If

            Else
                apNew = ap

            End If

            PlaceItemInList_AP(apNew)

        End If

        Return (sErrMsg = "")

    End Function

    ''' <summary>
    ''' True as soon as any listed airport lacks an IATA code; False for an empty list.
    ''' </summary>
    Private Function UnknownIATAInList_AP() As Boolean

        Dim ap As APListItem

        For i As Integer = 0 To lbAP.Items.Count - 1
            ap = CType(lbAP.Items(i), APListItem)
            If ap.IATA = "" Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' True if any listed airport has no UTC offset; False for an empty list.
    ''' </summary>
    Private Function UnknownLocalTimeInList_AP() As Boolean

        For i As Integer = 0 To lbAP.Items.Count - 1
            If Not CType(lbAP.Items(i), APListItem).HasUTCOffset Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' True only when the ICAO is in lbAP and that item has a known position.
    ''' </summary>
    Friend Function PositionKnownByICAO_AP(ByVal sICAO As String) As Boolean

        Dim ap As APListItem = GetListItemByICAO_AP(sICAO)

        If ap Is Nothing Then
            Return False

        ElseIf Not ap.PositionKnown Then
            Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' Converts an airport-table record into an APListItem, the inverse of
    ''' MakeAirportListItemFromAPListItem. A city of "-" becomes "". The position is parsed only
    ''' when field 4 is non-empty. UTC offsets come from GetLocalTimeOffsets using fields 0–2.
    ''' </summary>
    Private Function MakeListItemFromAirport_AP(ByVal aplist() As String) As APListItem

        Dim ap As New APListItem

        Dim sHrsStd As String = ""
        Dim sHrsSum As String = ""

        ap.ICAO = aplist(9)
        ap.IATA = aplist(APLIST_IATA)
        ap.City = aplist(2)

        If ap.City = "-" Then ap.City = ""

        If aplist(4) <> "" Then
            ' PosToTToolsFormat inserts the "*" that DDMMmmToRadians parsing expects when the
            ' stored text lacks it.
            ap.Latitude = DDMMmmToRadians(PosToTToolsFormat(aplist(4)))
            ap.Longitude = DDMMmmToRadians(PosToTToolsFormat(aplist(5)))
            ap.Elevation = CInt(Val(aplist(6)))
            ap.PositionKnown = True

        End If

        GetLocalTimeOffsets(aplist(0), aplist(1), aplist(2), sHrsStd, sHrsSum)

        ' An empty standard-offset string marks the offset unknown; the offsets themselves then
        ' become 0 via Val.
        ap.HasUTCOffset = (sHrsStd <> "")
        ' Hours are converted to minutes, e.g. "5.5" gives 330 and "-3" gives -180.
        ap.UTCOffset_Std = CInt(Val(sHrsStd) * 60)
        ap.UTCOffset_Sum = CInt(Val(sHrsSum) * 60)
        ap.Flag_FS9 = aplist(7)
        ap.Flag_FSX = aplist(8)

        Return ap

    End Function

    ''' <summary>
    ''' Replaces only the first comma with a period, e.g. "51,5" gives "51.5"; text without a comma
    ''' is returned unchanged. Padding with a space keeps Substring in range when the comma is the
    ''' last character, and Trim removes that space again.
    ''' </summary>
    Friend Function PeriodAsDecSeperator(ByVal sNum As String) As String

        Dim i As Integer = sNum.IndexOf(",")

        If i = -1 Then
            Return sNum
        Else
            Return sNum.Substring(0, i) & "." & (sNum & " ").Substring(i + 1).Trim
        End If

    End Function

    ''' <summary>
    ''' Converts radians to a hemisphere letter, whole degrees (at least two digits), "* ", decimal
    ''' minutes and "'". Zero counts as N or E. For example, latitude 0.9 rad is 51.5662° and gives
    ''' "N51* 33.97209'".
    ''' </summary>
    Private Function RadiansToDDMMmm(ByVal nPos As Double, ByVal bLat As Boolean) As String

        Dim nWhole As Double
        Dim sPos As String

        If bLat Then
            If nPos < 0 Then
                sPos = "S"
            Else
                sPos = "N"
            End If
        Else
            If nPos < 0 Then
                sPos = "W"
            Else
                sPos = "E"
            End If
        End If

        ' Tools displays to only 5 Dec pl (~ 10M) so I think we should too.
        nPos = Math.Abs(nPos * 57.29577951308232)

        ' The multiplier is 180/π, converting radians to degrees. Because nPos is already
        ' non-negative, Int simply drops the fraction, which becomes the minutes.
        nWhole = Int(nPos)
        Return (sPos & Format(nWhole, "#00") & "* " & Format(((nPos - nWhole) * 60), "00.00000") & "'")

    End Function

    Friend Function PosToTToolsFormat(ByVal sPos As String) As String

        ' Airport.xml can contain lat and long without the "*" e.g. N01 16.25
        ' In this case, the first space is changed to a "*"

        Dim i As Integer

        ' Text already containing "*" is returned unchanged. Otherwise "N01 16.25" becomes
        ' "N01*16.25 '", because the padded remainder keeps its trailing space before the "'".
        If sPos.IndexOf("*") <> -1 Then Return sPos

        i = (sPos & " ").IndexOf(" ")

        Return (sPos.Substring(0, i) & "*" & (sPos & " ").Substring(i + 1) & "'")

    End Function

    ''' <summary>
    ''' The default -1 appends, and Items.Add returns the index where the item landed, which in a
    ''' sorted list box is its sorted position. Any other value replaces the item at that index, and
    ''' the same index is returned.
    ''' </summary>
    Public Function PlaceItemInList_AP(ByVal ap As APListItem, Optional ByVal nIndex As Integer = -1) As Integer

        ' If no index supplied, add the item to the end of the listbox, else replace the current item
        If nIndex = -1 Then
            nIndex = lbAP.Items.Add(ap)
        Else
            lbAP.Items(nIndex) = ap
        End If

        Return nIndex

    End Function

    ''' <summary>
    ''' Returns -1 when several airports are selected, showing a message only if bErrMsg is set.
    ''' Otherwise it returns SelectedIndex, which is also -1 when nothing is selected, so callers
    ''' cannot tell those two cases apart by the result.
    ''' </summary>
    Private Function CheckMultListItemsSelected_AP(bErrMsg As Boolean) As Integer

        If lbAP.SelectedIndices.Count > 1 Then
            If bErrMsg Then MsgBox("Multiple Airports selected. Please select only one.")
            Return -1

        Else
            Return lbAP.SelectedIndex

        End If

    End Function

    ''' <summary>
    ''' False for an out-of-range index (including -1 from a failed lookup) or for an airport
    ''' without a UTC offset.
    ''' </summary>
    Private Function TimeZoneKnownByIndex_AP(nIndex As Integer) As Boolean

        Dim ap As APListItem = GetListItemByIndex_AP(nIndex)

        If ap Is Nothing OrElse Not ap.HasUTCOffset Then Return False

        Return True

    End Function

    Private Function TimeZoneKnownByDes_AP(ByVal sAP As String) As Boolean
        Return TimeZoneKnownByIndex_AP(GetListIndexByDes_AP(sAP))
    End Function

    Private Function TimeZoneKnownByICAO_AP(ByVal sAP As String) As Boolean
        Return TimeZoneKnownByIndex_AP(GetListIndexByICAO_AP(sAP))
    End Function

    ''' <summary>
    ''' Copies the item's offset data into the ByRef arguments. When no item exists, it writes False
    ''' and zeros so the outputs are never stale, and it returns whether an item was found.
    ''' </summary>
    Private Function GetUTCOffsetsByIndex_AP(ByVal nIndex As Integer, ByRef bHasUTCOffsets As Boolean,
                                             ByRef nUTCOffset_Std As Integer, ByRef nUTCOffset_Sum As Integer) As Boolean

        Dim ap As New APListItem

        ap = GetListItemByIndex_AP(nIndex)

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

    Private Function GetUTCOffsetsByICAO_AP(ByVal sICAO As String, ByRef bHasUTCOffsets As Boolean,
                                            ByRef nUTCOffset_Std As Integer, ByRef nUTCOffset_Sum As Integer) As Boolean

        Return GetUTCOffsetsByIndex_AP(GetListIndexByICAO_AP(sICAO), bHasUTCOffsets, nUTCOffset_Std, nUTCOffset_Sum)

    End Function

    Private Function GetUTCOffsetsByDes_AP(ByVal sDes As String, ByRef bHasUTCOffsets As Boolean,
                                           ByRef nUTCOffset_Std As Integer, ByRef nUTCOffset_Sum As Integer) As Boolean

        Return GetUTCOffsetsByIndex_AP(GetListIndexByDes_AP(sDes), bHasUTCOffsets, nUTCOffset_Std, nUTCOffset_Sum)

    End Function

    ''' <summary>
    ''' Out-of-range indices are ignored, so passing -1 from a failed lookup does nothing.
    ''' </summary>
    Friend Sub DeleteListItemByIndex_AP(ByVal nIndex As Integer)
        If (nIndex >= 0) AndAlso (nIndex < lbAP.Items.Count) Then lbAP.Items.RemoveAt(nIndex)
    End Sub

    Friend Function DeleteListItemByICAO_AP(ByVal sAP As String) As Boolean
        DeleteListItemByIndex_AP(GetListIndexByICAO_AP(sAP))
    End Function

    ''' <summary>
    ''' Case-sensitive ICAO match. A listed airport returns its IATA, which may be ""; an unlisted
    ''' ICAO returns "*" plus the ICAO, the same marker GetListIndexByDes_AP accepts.
    ''' </summary>
    Private Function IATAFromListICAO_AP(ByVal sICAO As String) As String

        For i As Integer = 0 To lbAP.Items.Count - 1

            With CType(lbAP.Items.Item(i), APListItem)
                If .ICAO = sICAO Then Return .IATA
            End With
        Next

        Return ("*" & sICAO)

    End Function

    ''' <summary>
    ''' Clears listAP and copies lbAP's items into it in display order, so RestoreList_AP can
    ''' rebuild the list box later.
    ''' </summary>
    Public Sub SaveList_AP(ByRef listAP As List(Of APListItem))

        ' Store the current list locally

        listAP.Clear()

        For i As Integer = 0 To lbAP.Items.Count - 1
            listAP.Add(CType(lbAP.Items.Item(i), APListItem))
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds lbAP through PlaceItemInList_AP's append path; if the list box is sorted, the final
    ''' order follows the sort rather than listAP.
    ''' </summary>
    Public Sub RestoreList_AP(ByRef listAP As List(Of APListItem))

        lbAP.Items.Clear()

        For i As Integer = 0 To listAP.Count - 1
            PlaceItemInList_AP(CType(listAP.Item(i), APListItem))

        Next

    End Sub

#End Region

#End Region

#Region "LIST CONTROL FUNCTIONS - Flight Plans (lbFP)"

#Region "lbFP Form Handlers"

    ''' <summary>
    ''' Owner-draw handler for lbFP. It paints the row background and text itself, prefixing each
    ''' plan with its one-based number padded to the width of the largest number.
    ''' </summary>
    Private Sub OnDrawItem_FP(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbFP.DrawItem

        Dim nLen As Integer
        Dim sIndex As String
        Dim sPadding As String
        Dim TextBrush As System.Drawing.SolidBrush

        ' the numbering displayed by the list is one-relative to avoid clash with error numbering throughout -
        ' 0 is reserved for general errors.  .NET listbox is zero based so (Index + 1) after blanking out previous line

        If e.Index >= 0 Then

            ' Selected rows get the system highlight background with white text; others get the
            ' window background with black text.
            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds)
                TextBrush = New System.Drawing.SolidBrush(Color.FromName("White"))

            Else
                e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
                TextBrush = New System.Drawing.SolidBrush(Color.FromName("Black"))

            End If

            sIndex = CStr(e.Index + 1)
            ' Two spaces are added per missing digit. For example, with 120 items, row index 4
            ' shows "(5)" after four spaces.
            nLen = CStr(lbFP.Items.Count).Length - sIndex.Length
            sPadding = "".PadLeft(nLen + nLen, CChar(" "))

            e.Graphics.DrawString(sPadding & "(" & sIndex & ") " & lbFP.Items(e.Index).ToString(), e.Font, TextBrush, e.Bounds)

            ' A new brush is created on every draw call, so it is disposed here to release it.
            TextBrush.Dispose()

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Parses one flight-plan line into fp and returns True only when the header and every leg
    ''' validate. Each problem is collected with a "Leg NN: " prefix, appended to sMsg and sets
    ''' fp.Valid False. Lines starting with "//" or ";" become comment items and return False, as
    ''' does any other line not starting with "AC#". An exception shows a message and returns False.
    ''' </summary>
    Friend Function FileLineToListItem_FP(ByRef sFP As String, ByRef sMsg As String, ByRef fp As FPListItem,
                                          ByVal bAdjustTimeAndAPs As Boolean) As Boolean

        ' Initialise ListItem
        ' Return False is result is not absolutely certain to be correct, else True.
        '
        ' Header     : AC#,Reg,Level,Repeat,FR
        ' Flight leg : DepTime,ArrTime,Alt,Flag,FltNum,Dest (one or more, following the header)

        Dim anLVL(), anRPT() As Integer

        Dim asLeg() As String
        Dim asAPData() As String

        Dim sFirstICAO As String
        Dim bValid As Boolean
        Dim sLeg As String
        Dim sRepeatNthTime As String

        Dim i, j, nLegItems, nErrNo, nLegCount As Integer
        Dim sPos, sData1, sData2 As String

        Dim bDerivDepTimeMTs As Boolean
        Dim nAdjRepeat As Integer

        Dim nUTCOffset_Std, nUTCOffset_Sum As Integer
        Dim bHasUTCOffset As Boolean

        fp.Valid = True
        fp = New FPListItem

        ' Paired tables map the repeat field in hours to minutes, e.g. "24" gives 1440; a value
        ' not in anLVL is an invalid repeat period.
        anLVL = {1, 2, 4, 6, 8, 12, 24}
        anRPT = {60, 120, 240, 360, 480, 720, 1440}

        ReDim asAPData(APLIST_SIZE - 1)

        sLeg = ""

        If sFP.StartsWith("AC#", StringComparison.InvariantCultureIgnoreCase) Then

            Try
                sRepeatNthTime = ""
                sFirstICAO = ""

                asLeg = Split(sFP, ",")

                nLegItems = asLeg.GetUpperBound(0)

                ' Five header fields plus six per leg means the field count minus five must divide
                ' by 6. An upper bound below 16 (fewer than 17 fields) would allow fewer than two
                ' legs; for example, 23 fields give three legs.
                If nLegItems < 16 Or (nLegItems - 5 + 1) Mod 6 <> 0 Then
                    sLeg = "Format is invalid."
                    fp.Valid = False

                Else

                    ' ************************ HEADER *************************************
                    sPos = CStr(asLeg(0) & " ").Substring(3).Trim

                    fp.ACRefNo = CInt(Val(sPos))

                    If CStr(fp.ACRefNo) <> sPos Then ' The RefNo is not a number, or the ACRefNo is incorrect
                        sLeg = sLeg & sRepeatNthTime & "Invalid aircraft reference number"

                    End If

                    fp.ACReg = asLeg(1).Trim
                    If fp.ACReg = "0" Then fp.ACReg = ""

                    sPos = asLeg(2).Trim
                    fp.Level = CInt(Val(sPos))

                    ' The level must be an integer immediately followed by "%", e.g. "50%".
                    If CStr(fp.Level) & "%" <> sPos Then sLeg = sLeg & sRepeatNthTime & "Invalid activity level"

                    If asLeg(3).IndexOf("W", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                        fp.Repeat = WEEK_IN_MINUTES

                    Else

                        nErrNo = CInt(Val(asLeg(3).Trim))

                        For i = 0 To UBound(anLVL)

                            If nErrNo = anLVL(i) Then
                                fp.Repeat = anRPT(i)
                                Exit For

                            End If

                        Next

                        ' i exceeds UBound only when the loop ran to the end without a match.
                        If i > UBound(anLVL) Then _
                            sLeg = sLeg & sRepeatNthTime & "Invalid repeat period"

                    End If

                    sPos = asLeg(4).Trim

                    If sPos.Equals("IFR", StringComparison.InvariantCultureIgnoreCase) Then
                        fp.IFR = 1

                    ElseIf sPos.Equals("VFR", StringComparison.InvariantCultureIgnoreCase) Then
                        fp.IFR = 0

                    Else
                        sLeg = sLeg & sRepeatNthTime & "Invalid IFR/VFR indicator"
                        fp.IFR = -1

                    End If

                    bDerivDepTimeMTs = False

                    ' The first leg's origin is taken to be the last leg's destination, and its
                    ' offsets convert the first departure time.
                    sFirstICAO = asLeg(nLegItems)
                    GetUTCOffsetByICAO(sFirstICAO, nUTCOffset_Std, nUTCOffset_Sum, bHasUTCOffset)

                    nLegCount = 0
                    j = 5

                    ' ************************ LEG LOOP *************************************
                    While j < nLegItems

                        sRepeatNthTime = vbCrLf & "Leg " & Format(nLegCount + 1, "00") & ": "

                        Dim leg As New FPListItem.Leg

                        ' Field j+5 is the leg's destination; its IATA and UTC offsets are looked
                        ' up from the airport table.
                        sData2 = asLeg(j + 5).Trim
                        leg.Dest_ICAO = sData2

                        If sData2 <> "" Then
                            asAPData = GetUTCOffsetByICAO(sData2, leg.Dest_UTCOffset_Std, leg.Dest_UTCOffset_Sum, leg.Dest_HasUTCOffset)

                            leg.Dest_IATA = asAPData(APLIST_IATA)

                        Else
                            sLeg = sLeg & sRepeatNthTime & "Destination airport missing"

                        End If

                        sPos = asLeg(j).Trim
                        If sPos = "" Then
                            sLeg = sLeg & sRepeatNthTime & "Departure time missing"
                            leg.DepTime = INVALID_TIME

                        ElseIf ValidateDayTime(sPos, False) <> "" Then

                            ' The departure time is converted with TimeValue against the repeat
                            ' period. With bAdjustTimeAndAPs, it is also shifted by the origin's
                            ' offsets and normalized into the period.
                            leg.DepTime = TimeValue(sPos, fp.Repeat)

                            If bAdjustTimeAndAPs Then _
                                leg.DepTime = NormalizeTime(AdjustForTimeZone_Time(leg.DepTime, True, nUTCOffset_Std, nUTCOffset_Sum), fp.Repeat)

                        Else
                            sLeg = sLeg & sRepeatNthTime & "Invalid departure time"
                            leg.DepTime = INVALID_TIME

                        End If

                        sData1 = asLeg(j + 1).Trim

                        ' Arrival text may carry an "@" prefix and a "TNG" marker; both are
                        ' removed, so "@3:16TNG" leaves "3:16" with TNG set.
                        If sData1.StartsWith("@", StringComparison.InvariantCultureIgnoreCase) Then
                            sData1 = (sData1 & " ").Substring(1).Trim

                        End If

                        ' Samples of possible inputs: 2:15TNG, TNG, @3:16, @3:16TNG
                        nErrNo = sData1.IndexOf("TNG", StringComparison.InvariantCultureIgnoreCase)
                        If nErrNo >= 0 Then
                            leg.TNG = True
                            sData1 = sData1.Substring(0, nErrNo) & sData1.Substring(nErrNo + 3)

                        End If

                        If sData1 = "" Then ' Legacy Flight Plan - DDE not present
                            ' With no arrival time, the duration comes from CalcDDE between origin
                            ' and destination at the aircraft's cruise speed, and the arrival is
                            ' the departure plus that duration.
                            leg.Duration = CalcDDE(sFirstICAO, sData2, GetCruiseSpeedByRefNo_AC(fp.ACRefNo), leg.DepTime).Duration
                            leg.ArrTime = leg.DepTime + leg.Duration

                        ElseIf ValidateDayTime(sData1, False) <> "" Then
                            leg.ArrTime = TimeValue(sData1, fp.Repeat)

                            If bAdjustTimeAndAPs Then _
                                leg.ArrTime = NormalizeTime(AdjustForTimeZone_Time(leg.ArrTime, True, leg.Dest_UTCOffset_Std, leg.Dest_UTCOffset_Sum), fp.Repeat)

                            ' An arrival past the repeat period is pulled back by one period, and
                            ' the flag adds a note to any error report.
                            If leg.ArrTime > fp.Repeat Then
                                leg.ArrTime -= fp.Repeat
                                If leg.ArrTime < fp.Repeat Then bDerivDepTimeMTs = True

                            End If

                            leg.Duration = leg.ArrTime - leg.DepTime

                            ' A non-positive duration means the arrival fell in the next cycle. A
                            ' full repeat period is added if the period is at most a day or the
                            ' text contains "/", otherwise one day. For example, with repeat 1440,
                            ' departure 1380 and arrival 60, -1320 + 1440 gives 120.
                            If leg.Duration <= 0 Then
                                If (fp.Repeat <= MINS_DAY) OrElse sData1.IndexOf("/") >= 0 Then
                                    nAdjRepeat = fp.Repeat

                                Else
                                    nAdjRepeat = MINS_DAY

                                End If

                                leg.Duration += nAdjRepeat

                            End If

                        Else
                            sLeg = sLeg & sRepeatNthTime & "Invalid arrival time"
                            leg.ArrTime = INVALID_TIME

                        End If

                        sPos = asLeg(j + 2).Trim
                        leg.Alt = CInt(Val(sPos))
                        ' The field must end with the parsed number; for example, "12a" parses as
                        ' 12 but does not end in "12", so it is flagged and set to INVALID_ALT.
                        If Not sPos.EndsWith(CStr(leg.Alt)) Then sLeg = sLeg & sRepeatNthTime & "Invalid altitude" : leg.Alt = INVALID_ALT

                        sPos = asLeg(j + 3).Trim

                        ' "F" stores 1, "R" stores 0, and anything else stores -1 and is reported.
                        If sPos.Equals("F", StringComparison.InvariantCultureIgnoreCase) Then
                            leg.UseFN = 1

                        ElseIf sPos.Equals("R", StringComparison.InvariantCultureIgnoreCase) Then
                            leg.UseFN = 0

                        Else
                            leg.UseFN = -1
                            sLeg = sLeg & sRepeatNthTime & "Invalid F/R indicator"

                        End If

                        sPos = asLeg(j + 4).Trim
                        ' An empty flight number is allowed and stored as 0; text failing the same
                        ' end-with check as altitude stores -1.
                        If sPos <> "" Then
                            leg.FN = CInt(Val(sPos))
                            If Not sPos.EndsWith(CStr(leg.FN)) Then sLeg = sLeg & sRepeatNthTime & "Invalid flight number" : leg.FN = -1
                        Else
                            leg.FN = 0
                        End If

                        fp.Legs.Add(leg)

                        ' This destination becomes the next leg's origin. With adjustment, its
                        ' offsets are then used for the next departure time.
                        sFirstICAO = sData2

                        If bAdjustTimeAndAPs Then
                            nUTCOffset_Std = leg.Dest_UTCOffset_Std
                            nUTCOffset_Sum = leg.Dest_UTCOffset_Sum

                        End If

                        j += 6
                        nLegCount += 1

                    End While

                End If

                ' Validity is decided before the wrap note is added, so a wrap alone does not
                ' invalidate the plan, and the note reaches sMsg only alongside errors.
                bValid = (sLeg = "")

                ' Report the case where one or more arrival times were beyond the repeat period
                If bDerivDepTimeMTs Then sLeg = sLeg & vbCrLf & "One or more sub-24 Hr arrival times were ""wrapped"" so as to be valid for the specified repeat period."

                If Not bValid Then
                    sMsg = sMsg & sLeg & vbCrLf & vbCrLf & "It was not possible to fully validate this flight Plan. There may be additional errors."
                    fp.Valid = False
                End If

            Catch ex As Exception
                MsgBox("This flight plan contains invalid information." & vbCrLf & ex.Message)
                fp.Valid = False
                Return False

            End Try


        ElseIf sFP.StartsWith("//") Or sFP.StartsWith(";") Then
            ' This is a comment line at indicated by FS Tools
            fp.ACRefNo = -1
            ' The whole comment text is kept in ACReg, with ACRefNo -1 marking the item as a
            ' comment rather than a plan.
            fp.ACReg = sFP
            bValid = False

        End If

        Return bValid

    End Function

#End Region

End Class
End Namespace
