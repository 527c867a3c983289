' Manages the aircraft list shown in cbAC through two parallel sets of routines. In the first set,
' cbAC.Items holds AircraftList objects directly and is searched and edited in place. In the
' x-prefixed set, Aircraft objects live in alAC and are bound to cbAC as its DataSource;
' RebindACList re-sorts them and restores the selection after every change. Both sets reject
' reference numbers outside 1–65535, check for duplicate numbers and titles, and write entries as
' AC#ref,cruise,"title". The shared flags fSortByTitle and fACListChanged connect sorting and the
' changed label to the rest of the form. LegList and AirportList are display wrappers whose text
' depends on form controls.
Imports Microsoft.VisualBasic.FileIO
Imports AIFPC_DLL
Imports System.Math

Namespace WindowsApplication1
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds one leg already formatted by MakeLegString to LEG_SIZE on the default form instance,
    ''' so the list shows exactly that text.
    ''' </summary>
    Public Class LegList
        Public Leg As String
        Public Sub New(ByRef _leg() As String)
            Leg = My.Forms.FlightPlanner.MakeLegString(_leg, LEG_SIZE)
        End Sub

        Public Overrides Function ToString() As String
            Return Leg
        End Function
    End Class

    ''' <summary>
    ''' Airport entry whose displayed text changes with the form's local-time options at the moment
    ''' ToString is called.
    ''' </summary>
    Public Class AirportList
        Public ICAO, City, Lat, Lon, Elev, FS9, FSX, UTCOffset_Std, UTCOffset_Sum As String

        Public Sub New(ByVal strICAO As String, ByVal strCity As String, ByVal strLat As String, _
                       ByVal strLon As String, ByVal strElev As String, ByVal strFS9 As String, _
                       ByVal strFSX As String, ByVal strUTCOffset_Std As String, ByVal strUTCOffset_Sum As String)
            ICAO = strICAO
            City = strCity
            Lat = strLat
            Lon = strLon
            Elev = strElev
            FS9 = strFS9
            FSX = strFSX
            UTCOffset_Std = strUTCOffset_Std
            UTCOffset_Sum = strUTCOffset_Sum
        End Sub

        Public Overrides Function ToString() As String
            Dim strTemp As String

            strTemp = ""
            ' With local time on, the summer or standard offset is chosen by rbSumTime. For
            ' example, ICAO "ABCD", City "Town" and offset "-8" give "ABCD (Town) - [UTC-8]". An
            ' empty offset adds nothing, and an empty city drops the parentheses.
            If My.Forms.FlightPlanner.chkLocalTime.Checked Then
                If My.Forms.FlightPlanner.rbSumTime.Checked Then
                    strTemp = UTCOffset_Sum
                Else
                    strTemp = UTCOffset_Std
                End If
                If strTemp <> "" Then strTemp = " - [UTC" & strTemp & "]"
            End If
            If City <> "" Then strTemp = " (" & City & ")" & strTemp
            Return ICAO & strTemp
        End Function

    End Class

    Public Class AircraftList
        Public RefNo, Title, Cruise As String

        Public Sub New(ByVal strRefNo As String, ByVal strTitle As String, ByVal strCruise As String)
            ' Values are trimmed here, so every later comparison against RefNo, Title or Cruise
            ' sees trimmed text.
            RefNo = Trim(strRefNo)
            Title = Trim(strTitle)
            Cruise = Trim(strCruise)
        End Sub

        Public Overrides Function ToString() As String
            Dim nSize As Integer
            Dim strTemp As String
            Dim grDC As Graphics

            ' When sorting by reference number, the number is left-padded with spaces until its
            ' measured width in cbAC's font reaches that of "1111", so titles line up in a
            ' proportional font. For example, "7" gets several spaces and "1234" gets none.
            If My.Forms.FlightPlanner.rbRefNo.Checked Then
                grDC = My.Forms.FlightPlanner.cbAC.CreateGraphics
                nSize = CInt(grDC.MeasureString("1111", My.Forms.FlightPlanner.cbAC.Font).Width)

                strTemp = RefNo
                Do While grDC.MeasureString(strTemp, My.Forms.FlightPlanner.cbAC.Font).Width < nSize
                    strTemp = " " & strTemp
                Loop
                grDC.Dispose()
                Return strTemp & " - " & Title
            Else
                Return Title & " (" & Trim(RefNo) & ")"
            End If
        End Function

    End Class

    ''' <summary>
    ''' Element type of alAC. Its CompareTo is what alAC.Sort uses, and it reads the shared
    ''' fSortByTitle flag, which RebindACList sets just before sorting.
    ''' </summary>
    Public Class Aircraft : Implements IComparable
        Private nRefNo As Integer
        Private strTitle As String
        Private strItem As String
        Private strCruise As String

        Public Property RefNo() As Integer
            Get
                Return nRefNo
            End Get
            Set(ByVal Value As Integer)
                nRefNo = Value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return strTitle
            End Get
            Set(ByVal Value As String)
                strTitle = Value
            End Set
        End Property

        ''' <summary>
        ''' Display text built by the four-argument xMakeACListItem and bound as cbAC's
        ''' DisplayMember.
        ''' </summary>
        Public Property Item() As String
            Get
                Return strItem
            End Get
            Set(ByVal Value As String)
                strItem = Value
            End Set
        End Property

        Public Property Cruise() As String
            Get
                Return strCruise
            End Get
            Set(ByVal Value As String)
                strCruise = Value
            End Set
        End Property

        Public Overridable Function CompareTo(ByVal objAC As Object) As Integer Implements IComparable.CompareTo

            If fSortByTitle Then
                ' The other object is accessed late-bound, so it must expose Title and RefNo
                ' members.
                Return strTitle.CompareTo(objAC.Title)
            Else
                Return nRefNo.CompareTo(objAC.RefNo)
            End If
        End Function

    End Class

    ''' <summary>
    ''' An nAdd of 0 replaces the selected item, and any other value adds a new one. Conflicts found
    ''' in the backward scan make the function return -1, with the reason in strErrMsg. Otherwise it
    ''' returns the index of the added or replaced item.
    ''' </summary>
    Public Function MakeACListItem(ByVal strRefNo As String, ByVal strCruise As String, _
                                   ByVal strTitle As String, ByVal nAdd As Integer, _
                                   ByRef strErrMsg As String) As Integer
        Dim fTitlesMatch, fNoMatch As Boolean
        Dim nIndex, nACRefNo, nSelect As Integer
        Dim AircraftLine As AircraftList

        nIndex = cbAC.Items.Count - 1
        strRefNo = Trim(strRefNo)
        ' Val reads only a leading number. For example, "12x" becomes 12 and "" becomes 0, which
        ' the range check rejects before the list is touched.
        nACRefNo = CInt(Val(strRefNo))
        If nACRefNo <= 0 Or nACRefNo > 65535 Then
            strErrMsg = "Aircraft reference numbers must be between 1 and 65535"
            Return nIndex
        End If
        strTitle = Trim(strTitle)
        nSelect = cbAC.SelectedIndex
        AircraftLine = New AircraftList(strRefNo, strTitle, strCruise)

        Dim objAircraft As Object
        Do While nIndex >= 0
            objAircraft = cbAC.Items(nIndex)
            fTitlesMatch = UCase(strTitle) = UCase(CType(objAircraft, AircraftList).Title)
            ' In replace mode, the selected row itself is skipped, so an item can keep its own
            ' number and title.
            fNoMatch = nAdd = 0 And nIndex = nSelect
            ' Reference numbers are compared as trimmed text, so "07" and "7" count as different.
            If strRefNo = CType(objAircraft, AircraftList).RefNo And Not fNoMatch Then
                ' A number clash always aborts. It is silent only in replace mode when the other
                ' row also has the same title (ignoring case) and the same cruise speed.
                If nAdd = 0 Or Not fTitlesMatch Or strCruise <> CType(objAircraft, AircraftList).Cruise Then
                    strErrMsg = "AC#" & strRefNo & " already exists in the Aircraft List."
                End If
                Exit Do
            End If
            If fTitlesMatch And Not fNoMatch Then
                strErrMsg = "An aircraft with the title """ & strTitle & """ is already in the Aircraft List"
                ' An nAdd of -1 tolerates a duplicate title. The message is still set, but nIndex
                ' becomes -1, so the item is added anyway.
                If nAdd <> -1 Then
                    Exit Do
                End If
                nIndex = -1
                Exit Do
            End If
            nIndex = nIndex - 1
        Loop

        If nIndex <> -1 Then Return -1
        If nAdd <> 0 Then
            nIndex = cbAC.Items.Add(AircraftLine)
            Return nIndex
        End If
        If nSelect <> -1 Then
            cbAC.Items(nSelect) = AircraftLine
            Return nSelect
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Variant that reports problems with message boxes and returns -1 on any failure. "0" gets its
    ''' own reserved-number message before the range check.
    ''' </summary>
    Public Function xMakeACListItem(ByVal strRefNo As String, ByVal strCruise As String, _
                                    ByVal strTitle As String, ByVal nAdd As Integer, _
                                    ByVal fSelect As Boolean, ByVal fRefresh As Boolean) As Integer
        Dim nIndex, nACRefNo, nSelect As Integer
        Dim fErrorInList As Boolean
        Dim AircraftLine As AircraftList

        Dim objAircraft As Object

        nIndex = cbAC.Items.Count - 1
        strRefNo = Trim(strRefNo)
        If strRefNo = "0" Then
            MsgBox("Aircraft reference number """ & strRefNo & """ is reserved for use by AI Flight Planner")
            Return -1
        End If
        nACRefNo = CInt(Val(strRefNo))
        If nACRefNo <= 0 Or nACRefNo > 65535 Then
            MsgBox("Aircraft reference numbers must be between 1 and 65535")
            Return -1
        End If

        strTitle = Trim(strTitle)
        nSelect = cbAC.SelectedIndex
        AircraftLine = New AircraftList(strRefNo, strTitle, strCruise)

        Try
            Do While nIndex >= 0
                objAircraft = cbAC.Items(nIndex)
                ' A duplicate number blocks only additions. In replace mode (nAdd = 0), number
                ' clashes are not checked at all.
                fErrorInList = strRefNo = Trim(CType(objAircraft, AircraftList).RefNo) And Not nAdd = 0
                If fErrorInList Then
                    MsgBox("""AC#" & strRefNo & """ already exists in the aircraft list.")
                    Exit Do
                End If
                ' Title matching here is case-sensitive. A negative nAdd leaves the loop without
                ' an error, so the add still goes ahead.
                If strTitle = CType(objAircraft, AircraftList).Title And Not nIndex = nSelect Then
                    fErrorInList = nAdd >= 0
                    If Not fErrorInList Then
                        Exit Do
                    End If
                    MsgBox("An aircraft with the title """ & strTitle & """ is already in the Aircraft List")
                    Exit Do
                End If
                nIndex -= 1
            Loop

            If Not fErrorInList Then
                If nAdd <> 0 Then
                    nIndex = cbAC.Items.Add(AircraftLine)
                Else
                    If nSelect <> -1 Then
                        cbAC.Items(nSelect) = AircraftLine
                        nIndex = nSelect
                    Else
                        fErrorInList = True
                        MsgBox("Currently selected aircraft not found in Aircraft List")
                    End If
                End If
            End If
        Catch e As Exception
            MsgBox("An error in the Aircraft List has occured." & vbCrLf & e.Message)
            fErrorInList = True
        End Try

        If fErrorInList Then
            nIndex = -1
        End If
        Return nIndex

    End Function

    ''' <summary>
    ''' Re-sorts cbAC while keeping the chosen item selected. The item's display text is captured
    ''' first, Sorted is toggled off and on to force a re-sort, and the item is found again by
    ''' FindString, which matches a case-insensitive prefix. The new index is returned. It is -1
    ''' when nothing was chosen or the text is not found.
    ''' </summary>
    Friend Function RefreshACList(ByVal nACList As Integer) As Object
        Dim strTemp As String

        strTemp = "*"
        If nACList >= 0 And nACList < cbAC.Items.Count Then
            strTemp = cbAC.Items(nACList).ToString
        Else
            nACList = cbAC.SelectedIndex
            If nACList <> -1 Then strTemp = cbAC.Items(nACList).ToString
        End If

        cbAC.Sorted = False
        cbAC.Sorted = True
        If nACList <> -1 Then
            nACList = cbAC.FindString(strTemp)
            cbAC.SelectedIndex = nACList
        End If
        Return nACList

    End Function

    Private Function MakeACFileItem(ByVal nACList As Integer, ByVal fHalve As Boolean) As String
        Dim strTemp As String
        Dim objAC As Object

        If nACList >= 0 And nACList < cbAC.Items.Count Then
            objAC = cbAC.Items(nACList)
            strTemp = CType(objAC, AircraftList).Cruise
            ' Halving uses CInt, which rounds to even. For example, "250" gives 125, "251" (125.5)
            ' gives 126, and "253" (126.5) gives 126.
            If fHalve Then
                strTemp = CStr(CInt(Val(strTemp) / 2))
            End If
            ' Produces, for example, AC#12,250,"Some Title". An out-of-range index yields "".
            Return "AC#" & Trim(CType(objAC, AircraftList).RefNo) & _
                                       "," & strTemp & _
                                       ",""" & CType(objAC, AircraftList).Title & """"
        Else
            Return ""
        End If
    End Function

    Private Sub DeleteACListItemByIndex(ByVal nACList As Integer)
        If nACList >= 0 And nACList < cbAC.Items.Count Then
            cbAC.Items.RemoveAt(nACList)
        End If
    End Sub

    Private Sub DeleteACListItemByRefNo(ByVal strRefNo As String)
        Dim nIndex As Integer

        If strRefNo.StartsWith("AC#") Then
            ' Deleting Aircraft: strRefNo = "AC#refno,cruisespeed,aircrafttitle " or "AC#refno"
            strRefNo = Trim(Split(Mid(strRefNo, 4), ",")(0))
        Else
            ' Deleting Aircraft: strRefNo = refno
            strRefNo = Trim(strRefNo)
        End If
        If strRefNo = "" Then Return

        nIndex = cbAC.Items.Count - 1
        Do While nIndex >= 0
            If Trim(CType(cbAC.Items(nIndex), AircraftList).RefNo) = strRefNo Then
                cbAC.Items.RemoveAt(nIndex)
                Exit Do
            End If
            nIndex = nIndex - 1
        Loop
    End Sub

    Private Sub DeleteACListItemByList(ByVal strRefNo As String, ByVal fNot As Boolean)
        Dim nIndex As Integer
        Dim strTemp As String

        If strRefNo <> "" Then
            nIndex = cbAC.Items.Count - 1
            Do While nIndex >= 0
                strTemp = Trim(CType(cbAC.Items(nIndex), AircraftList).RefNo)
                ' Both strings are wrapped in commas so that only whole entries match. For
                ' example, ",12,5," contains ",5," but not ",1,". A space beside an entry prevents
                ' its match. fNot removes every item not in the list; otherwise the listed items
                ' are removed.
                If (fNot And InStr("," & strRefNo & ",", "," & strTemp & ",") = 0) _
                Or (Not fNot And InStr("," & strRefNo & ",", "," & strTemp & ",") <> 0) Then
                    ' The scan runs from the end so that RemoveAt never shifts rows that have not
                    ' been visited yet.
                    cbAC.Items.RemoveAt(nIndex)
                End If
                nIndex = nIndex - 1
            Loop
        Else
            ' An empty list clears everything when fNot is set and does nothing otherwise.
            If fNot Then
                cbAC.Items.Clear()
            End If
        End If

    End Sub

    Public Function GetACRefNoByIndex(ByVal nIndex As Integer) As String
        If nIndex >= 0 And nIndex < cbAC.Items.Count Then
            Return CType(cbAC.Items(nIndex), AircraftList).RefNo
        Else
            Return ""
        End If
    End Function

    Public Function GetSelectedACRefNo() As String
        Dim nIndex As Integer

        nIndex = cbAC.SelectedIndex
        If nIndex <> -1 Then
            Return CType(cbAC.Items(nIndex), AircraftList).RefNo
        Else
            Return ""
        End If
    End Function

    Public Function GetSelectedACCruiseSpeed() As String
        Dim nIndex As Integer

        nIndex = cbAC.SelectedIndex
        If nIndex <> -1 Then
            Return CType(cbAC.Items(nIndex), AircraftList).Cruise
        Else
            Return ""
        End If
    End Function

    Public Function GetACCruiseSpeedByRefNo(ByVal strRefNo As Object) As String
        Dim nIndex As Integer

        ' The argument is late-bound. After "AC#", the rest is passed on untrimmed and unsplit, so
        ' it should hold only the number. A lookup result of -1 gives "".
        If strRefNo.StartsWith("AC#") Then
            strRefNo = Mid(CType(strRefNo, String), 4)
        Else
            strRefNo = Trim(CType(strRefNo, String))
        End If

        nIndex = GetACListIndexByRefNo(CType(strRefNo, String))
        If nIndex <> -1 Then
            Return CType(cbAC.Items(nIndex), AircraftList).Cruise
        Else
            Return ""
        End If
    End Function

    Public Function GetSelectedACTitle() As String
        Dim nIndex As Integer

        nIndex = cbAC.SelectedIndex
        If nIndex <> -1 Then
            Return CType(cbAC.Items(nIndex), AircraftList).Title
        Else
            Return ""
        End If
    End Function

    Private Sub NoACListSelection(ByVal strText As String)
        cbAC.SelectedIndex = -1
        cbAC.Text = ""
    End Sub

    Private Sub SetACListText(ByVal strText As String)
        cbAC.Text = strText
    End Sub

    Public Function GetNextACRefNo() As String
        Dim nIndex, nCurrentRefNo, nMaxRefNo As Integer

        nCurrentRefNo = CInt("0 ")
        With cbAC
            ' Returns one more than the highest Val(RefNo). An empty list gives "1".
            For nIndex = .Items.Count - 1 To 0 Step -1
                If Val(CType(.Items(nIndex), AircraftList).RefNo) > nCurrentRefNo Then
                    nCurrentRefNo = CInt(Val(CType(.Items(nIndex), AircraftList).RefNo))
                End If
            Next
        End With
        nMaxRefNo = CInt(Val(nCurrentRefNo)) + 1
        Return CStr(nMaxRefNo)
    End Function

    Public Sub ACListChanged(ByVal nUpdated As Integer)

        ' A positive value sets the changed flag, a negative value clears it, and 0 keeps it. In
        ' all three cases the label is refreshed.
        If nUpdated <> 0 Then
            fACListChanged = (nUpdated > 0)
        End If

        lblACListChanged.Visible = fACListChanged

    End Sub

    Private Sub xClearACList()
        ' Rebinding is needed after changing alAC, because cbAC shows alAC only through its data
        ' binding.
        alAC.Clear()
        RebindACList(False)
    End Sub

    Private Function xGetACListCount() As Integer
        Return alAC.Count
    End Function

    Private Function xSelectACListItem(ByVal strRefNo As Object) As Integer
        Dim nIndex As Integer

        If strRefNo.StartsWith("AC#") Then
            strRefNo = Mid(CType(strRefNo, String), 4)
        End If

        nIndex = xGetACListIndexStr(CType(strRefNo, String))
        If nIndex <> -1 Then
            cbAC.SelectedIndex = nIndex
        End If
        Return cbAC.SelectedIndex
    End Function

    Private Function xGetACListIndexRef(ByVal nRefNo As Integer) As Integer
        Dim nIndex As Integer

        ' Linear search from the end. With duplicate numbers the last one wins, and -1 means the
        ' number is absent.
        nIndex = alAC.Count - 1
        Do While nIndex >= 0
            If alAC(nIndex).RefNo = nRefNo Then
                Exit Do
            End If
            nIndex = nIndex - 1
        Loop
        Return nIndex
    End Function

    Private Function xGetACListIndexStr(ByVal strRefNo As String) As Integer
        Dim nIndex As Integer

        If strRefNo.StartsWith("AC#") Then
            strRefNo = Mid(strRefNo, 4)
        End If
        ' For example, "AC#12" gives 12. Zero or a non-numeric value returns -1 without searching.
        nIndex = CInt(Val(strRefNo))
        If nIndex > 0 Then
            nIndex = xGetACListIndexRef(nIndex)
        Else
            nIndex = -1
        End If
        Return nIndex
    End Function

    Public Function xMakeACListItem(ByVal strRefNo As String, ByVal strCruise As String, _
                                    ByVal strTitle As String, ByVal nAdd As Integer) As Integer
        Dim objAC As New Aircraft
        Dim grDC As Graphics

        grDC = cbAC.CreateGraphics
        objAC.RefNo = CInt(Val(Trim(strRefNo)))
        objAC.Title = Trim(strTitle)
        objAC.Cruise = strCruise

        Dim fErrorInList As Boolean
        Dim nIndex, nSelect, nLength As Integer
        Dim strItem As String

        ' Pads short numbers with two spaces per missing digit, since a space is narrower than a
        ' digit. For example, "7" lacks 2 digits, gets 4 spaces, and becomes "    7:  Title".
        nLength = 3 - Len(strRefNo)
        If nLength > 0 Then
            nLength = nLength + nLength
            Do While nLength > 0
                strRefNo = " " & strRefNo
                nLength = nLength - 1
            Loop
        End If
        objAC.Item = strRefNo & ":  " & strTitle
        nLength = CInt(grDC.MeasureString(objAC.Item, cbAC.Font).Width + 10)
        grDC.Dispose()
        ' DropDownWidth only ever grows, to the widest measured item plus 10 pixels.
        If nLength > cbAC.DropDownWidth Then cbAC.DropDownWidth = nLength

        fErrorInList = False
        If cbAC.SelectedIndex <> -1 Then
            ' SelectedValue is the reference number (ValueMember), so it must be mapped back to an
            ' index in alAC.
            nSelect = xGetACListIndexRef(CType(cbAC.SelectedValue, Integer))
        Else
            nSelect = -1
        End If

        nIndex = alAC.Count - 1
        Do While nIndex >= 0
            fErrorInList = (objAC.RefNo = alAC.Item(nIndex).RefNo And nAdd <> 0)
            If fErrorInList Then
                MsgBox("""AC#" & Trim(strRefNo) & """ already exists in the aircraft list.")
                Exit Do
            End If
            If objAC.Title = alAC.Item(nIndex).Title And nIndex <> nSelect Then
                strItem = alAC.Item(nIndex).Title
                ' The title-duplicate rule matches the other variants: it is an error unless nAdd
                ' is negative.
                fErrorInList = (nAdd >= 0)
                If Not fErrorInList Then
                    Exit Do
                End If
                MsgBox("An aircraft with the title """ & strTitle & """ is already in the Aircraft List")
                Exit Do
            End If
            nIndex = nIndex - 1
        Loop

        If Not fErrorInList Then
            If nAdd = 0 Then    ' Replace current item
                If nSelect <> -1 Then
                    alAC(nSelect) = objAC
                    nIndex = nSelect
                Else
                    MsgBox("Currently selected aircraft not found in aircraft records")
                End If
            Else
                nIndex = alAC.Add(objAC)
            End If
        End If

        ' The rebind also sorts, which makes the index returned by Add stale; IndexOf finds the
        ' item's new position.
        RebindACList(True)
        If Not fErrorInList And nIndex <> -1 Then nIndex = alAC.IndexOf(objAC)

        If fErrorInList Then nIndex = -1
        Return nIndex
    End Function

    Private Function xMakeACFileItem(ByVal nItem As Integer) As String
        If nItem <> -1 Then
            ' Assumes nItem is a valid alAC index; only -1 is screened out.
            Return "AC#" & alAC(nItem).RefNo & "," & _
                   alAC(nItem).Cruise & ",""" & alAC(nItem).Title & """"
        End If
        Return ""
    End Function

    Private Sub xDeleteACListItemRef(ByVal nRefNo As Integer)
        Dim nIndex As Integer

        nIndex = xGetACListIndexRef(nRefNo)
        If nIndex = -1 Then Exit Sub
        alAC.RemoveAt(nIndex)
        RebindACList(False)
        Exit Sub
    End Sub

    Private Sub xDeleteACListItemStr(ByVal strRefNo As String, ByVal fNot As Boolean)
        Dim nIndex As Integer
        Dim strTemp As String

        If strRefNo = "" Then
            If fNot Then
                alAC.Clear()
                RebindACList(False)
            End If
            Exit Sub
        End If

        Dim nResult As Integer

        nIndex = alAC.Count - 1
        Do While nIndex >= 0
            strTemp = alAC.Item(nIndex).RefNo
            ' Same whole-entry comma matching as DeleteACListItemByList, applied to alAC's numeric
            ' RefNo.
            nResult = InStr("," & strRefNo & ",", "," & alAC.Item(nIndex).RefNo & ",")
            If (fNot And nResult = 0) Or (Not fNot And nResult <> 0) Then
                alAC.RemoveAt(nIndex)
            End If
            nIndex = nIndex - 1
        Loop

        RebindACList(False)
        Exit Sub
    End Sub

    Public Function xGetSelectedACRefNo() As Integer
        If cbAC.SelectedValue IsNot Nothing Then
            ' SelectedValue holds the bound RefNo. The result is -1 when nothing is selected.
            Return CInt(cbAC.SelectedValue)
        Else
            Return -1
        End If
    End Function

    Private Function xGetSelectedACListItem() As String
        Dim nIndex As Integer

        nIndex = cbAC.SelectedIndex
        If nIndex <> -1 Then
            Return cbAC.SelectedItem.ToString
        Else
            Return ""
        End If
    End Function

    Public Function xGetACCruiseSpeedRef(ByVal nRefNo As Integer) As Integer
        Dim nResult As Integer

        nResult = xGetACListIndexRef(nRefNo)
        If nResult <> -1 Then
            ' An absent number leaves the function's default return value of 0. The Cruise text is
            ' converted to Integer on return.
            xGetACCruiseSpeedRef = alAC.Item(nResult).Cruise
        End If
        Exit Function
    End Function

    Public Function xGetSelectedACCruiseSpeed() As String
        Dim nIndex As Integer

        nIndex = cbAC.SelectedIndex
        If nIndex <> -1 Then
            nIndex = xGetACListIndexRef(CType(cbAC.SelectedValue, Integer))
            ' nIndex is reused to hold the cruise speed, so "-1" comes back when nothing is
            ' selected or the number is not found.
            If nIndex <> -1 Then nIndex = alAC(nIndex).Cruise
        End If
        Return CStr(nIndex)

    End Function

    Public Function xGetSelectedACTitle() As String
        Dim nIndex As Integer
        Dim strResult As String

        strResult = ""
        nIndex = cbAC.SelectedIndex
        If nIndex <> -1 Then
            nIndex = xGetACListIndexRef(CType(cbAC.SelectedValue, Integer))
            If nIndex <> -1 Then
                strResult = alAC.Item(nIndex).Title
            End If
        End If
        Return strResult

    End Function

    Private Sub xNoACListSelection(ByVal strText As String)
        cbAC.SelectedIndex = -1
        cbAC.Text = ""
    End Sub

    Private Sub xSetACListText(ByVal strText As String)
        cbAC.Text = strText
    End Sub

    Public Function xGetNextACRefNo() As String
        Dim nIndex, nCurrentRefNo, nMaxRefNo As Integer

        nCurrentRefNo = 0
        ' One more than the highest RefNo in alAC. An empty list gives "1".
        For nIndex = alAC.Count - 1 To 0 Step -1
            If alAC(nIndex).RefNo > nCurrentRefNo Then
                nCurrentRefNo = alAC(nIndex).RefNo
            End If
        Next
        nMaxRefNo = nCurrentRefNo + 1
        Return CStr(nMaxRefNo)
    End Function

    ''' <summary>
    ''' The selected reference number is saved first so it can be restored after rebinding. Binding
    ''' is suspended while sorting so cbAC does not react to the list's intermediate state.
    ''' fSortByTitle must be set from rbTitle before Sort, because Aircraft.CompareTo reads it.
    ''' Reassigning DataSource refreshes the display, and ValueMember is set only when there are
    ''' items to bind.
    ''' </summary>
    Private Sub RebindACList(ByVal fSort As Boolean)
        Dim BindingManager As BindingManagerBase
        Dim nCurrent As Integer

        If alAC.Count > 0 Then
            nCurrent = CType(cbAC.SelectedValue, Integer)
        End If

        BindingManager = Me.cbAC.BindingContext(alAC)
        BindingManager.SuspendBinding()
        If fSort Then
            fSortByTitle = rbTitle.Checked
            alAC.Sort()
        End If

        cbAC.DataSource = alAC
        cbAC.DisplayMember = "Item"
        If alAC.Count > 0 Then cbAC.ValueMember = "refno"

        BindingManager.ResumeBinding()
        If alAC.Count > 0 Then cbAC.SelectedValue = nCurrent

    End Sub

    Public Sub xACListChanged(ByVal nUpdated As Integer)

        ' Same flag rule as ACListChanged: positive sets, negative clears, 0 only refreshes the
        ' label.
        If nUpdated <> 0 Then
            fACListChanged = (nUpdated > 0)
        End If

        lblACListChanged.Visible = fACListChanged

    End Sub

End Class
End Namespace
