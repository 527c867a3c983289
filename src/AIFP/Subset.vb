Namespace AIFP
''' <summary>
''' Works on the main form's lists: cbAC and lbAP supply the candidates, and lbFP is trimmed in
''' place. listAC and listAP hold one entry per candidate, with a Selected flag set by the list box,
''' the tree dialog or a loaded file.
''' </summary>
Public Class Subset

#Region "Constants"

    ''' <summary>
    ''' Positions within the airport data array returned by GetAirportDataByICAO and filled by
    ''' GetAirportData.
    ''' </summary>
    Private Const APLIST_ICAO As Integer = 9
    Private Const APLIST_IATA As Integer = 10
    Private Const APLIST_NAME As Integer = 3
    Private Const APLIST_CITY As Integer = 2
    Private Const APLIST_REGION As Integer = 1
    Private Const APLIST_COUNTRY As Integer = 0

    ''' <summary>
    ''' Default file names offered when saving or opening selection lists.
    ''' </summary>
    Private Const TEMPLATE_AIRCRAFTLIST As String = "AircraftList"
    Private Const TEMPLATE_AIRPORTLIST As String = "AirportList"

#End Region

#Region "Form data"

    Private bSelected As Boolean            'If new list of aircraft or airports is generated, one or more items are selected.
    Private bDisplayed As Boolean           'While the lists are sorted and displayed, set to avoid screen flash

    Private listAP As New List(Of APList_Sel)       'For airports, list of subset items
    Private listAC As New List(Of ACList_Sel)       'For aircraft, list of subset items

#End Region

#Region "Open, close, and control button status"

    ''' <summary>
    ''' ShowDialog blocks until the form closes. A form shown this way is not disposed on close,
    ''' hence the explicit Dispose.
    ''' </summary>
    Public Shared Sub Open()
        Dim frm As New Subset                               'create new instance of form

        frm.ShowDialog()                                    'and display modally
        frm.Dispose()                                       'release space
        frm = Nothing
    End Sub

    Private Sub Subset_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        EnableControls()                        'initialize control statuses

    End Sub

    Private Sub EnableControls()

        Dim bState As Boolean

        bState = rbAC.Checked                                               'enable/disable aircraft by type selection checkboxes
        lblAC.Enabled = bState
        chkAC_Airline.Enabled = bState
        chkAC_GA.Enabled = bState
        chkAC_Military.Enabled = bState
        chkAC_Cargo.Enabled = bState

        bState = rbAC.Checked Or rbAP.Checked                               'enable/disable functional buttons
        btnBase.Enabled = bState
        btnUseSaved.Enabled = bState

        bState = rbAC.Checked OrElse rbAP.Checked                           'enable/disable list order buttons
        lblOrderBy.Enabled = bState
        rbOrderBy_1.Enabled = bState
        rbOrderBy_2.Enabled = bState

        ' Continue needs a list type plus a mode of Inclusive or Exclusive.
        btnContinue.Enabled = bState AndAlso (rbInc.Checked Or rbExc.Checked)                   'enable continue if hit incl/exc selected

        btnSave.Enabled = bState AndAlso (lbSubset.SelectedIndex >= 0)      'enable save if there are selected items
    End Sub

    Private Sub ClearList()

        ' Clears only the list for the current type; when neither type is chosen, listAP is
        ' cleared.
        If rbAC.Checked Then                                'clear the list
            listAC.Clear()
        Else
            listAP.Clear()
        End If
    End Sub

#End Region

#Region "Make, display, save, and read list"

    ''' <summary>
    ''' Switching between the two radio buttons raises CheckedChanged on both; only the one now
    ''' checked runs. Each run rebuilds the list from the main form, dropping any selections
    ''' loaded from a file.
    ''' </summary>
    Private Sub ChooseACorAP(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBase.Click, rbAC.CheckedChanged, rbAP.CheckedChanged

        'When aircraft or airports radio button is selected or set,
        ' 1. create and display prelim lists, which are sorted by ref no. or location, respectively
        ' 2. enable other ctrls
        If TypeOf sender Is RadioButton AndAlso Not CType(sender, RadioButton).Checked Then Return
        MakeBaseList()                              'create aircraft or airport lists from existing entries in AP/AC list
        DisplayList()
        EnableControls()

    End Sub

    Private Sub rbOrderBy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOrderBy_1.CheckedChanged, rbOrderBy_2.CheckedChanged

        ' Both buttons raise this; only the one now checked redraws, so the country tree opens once.
        If Not CType(sender, RadioButton).Checked Then Return
        ' Reset so that DisplayList redraws in the new order.
        bDisplayed = False
        DisplayList()
    End Sub

    Private Sub MakeBaseList()
        Dim nIndex As Integer
        Dim sArray() As String
        Dim ACListItem As ACList_Sel
        Dim APListItem As APList_Sel

        ClearList()
        bDisplayed = False

        If rbAC.Checked Then                                'if choosing which types of aircraft to include in subset

            For nIndex = 0 To My.Forms.AIFP.cbAC.Items.Count - 1          'create list of combobox items with data
                ACListItem = New ACList_Sel
                ACListItem.RefNo = My.Forms.AIFP.GetRefNoByIndex_AC(nIndex)
                ACListItem.Cruise = My.Forms.AIFP.GetCruiseSpeedByIndex_AC(nIndex)
                ACListItem.Title = My.Forms.AIFP.GetTitleByIndex_AC(nIndex)
                listAC.Add(ACListItem)
            Next

            rbOrderBy_1.Text = "Ref. No."                           'change labels of listbox order buttons
            rbOrderBy_2.Text = "Title"
            ' Keeps Title ordering if the user chose it, otherwise falls back to Ref. No. Changing
            ' either button raises rbOrderBy_CheckedChanged, which redraws from the list built
            ' above.
            If Not rbOrderBy_2.Checked Then rbOrderBy_1.Checked = True

        ElseIf rbAP.Checked Then                                'if choosing which airports to include in subset

            For nIndex = 0 To My.Forms.AIFP.lbAP.Items.Count - 1         'create list of listbox items and data
                APListItem = New APList_Sel
                APListItem.ICAO = My.Forms.AIFP.GetListItemByIndex_AP(nIndex).ICAO
                sArray = My.Forms.AIFP.GetAirportDataByICAO(APListItem.ICAO)  'get other data for ICAO
                ' An airport with no data at APLIST_ICAO is skipped, so listAP can hold fewer
                ' items than lbAP.
                If sArray(APLIST_ICAO) <> "" Then                   'should never happen, there should be data, but...
                    APListItem.IATA = sArray(APLIST_IATA)
                    APListItem.Name = sArray(APLIST_NAME)
                    APListItem.City = sArray(APLIST_CITY)
                    APListItem.Region = sArray(APLIST_REGION)
                    APListItem.Country = sArray(APLIST_COUNTRY)
                    listAP.Add(APListItem)
                End If
            Next

            rbOrderBy_1.Text = "ICAO"                           'change labels of listbox order buttons
            rbOrderBy_2.Text = "Country"
            ' Airports default to the country ordering, which uses the tree dialog, when there are
            ' more than 100 of them.
            rbOrderBy_2.Checked = My.Forms.AIFP.lbAP.Items.Count > 100
            If Not rbOrderBy_2.Checked Then rbOrderBy_1.Checked = True

        End If
    End Sub 'MakeBaseList

    Private Sub DisplayList()

        Dim nIndex, nRefNo, nLen, nFront As Integer
        Dim sArray As String
        Dim ACListItem As New ACList_Sel
        Dim APListItem As New APList_Sel
        If Not bDisplayed Then
            bDisplayed = True
            lbSubset.Items.Clear()  'displays list

            'display list

            If rbAC.Checked Or rbOrderBy_1.Checked Then         'ordered by ref no. or title

                If rbAC.Checked Then
                    If rbOrderBy_1.Checked Then             'order by ref no.
                        listAC.Sort(New Compare_Sel_RefNo)
                        For nIndex = 0 To listAC.Count - 1                  'display list
                            ACListItem = listAC(nIndex)                         'get a name from object (which is what's in arraylist)
                            sArray = CStr(ACListItem.RefNo)                     'ref no. string
                            nLen = sArray.Length
                            nFront = CStr(My.Forms.AIFP.nACHighestRefNo).Length - nLen        'no. of digits missing in front of ref no. to make all same digits
                            ' Each missing digit gets two spaces so that ref nos. line up with the
                            ' widest one in a proportional font. For a highest ref no. of 1234 and
                            ' a ref no. of 7, nFront is 3 and the text is padded to 7 characters:
                            ' six spaces, then "7".
                            If nFront > 0 Then sArray = sArray.PadLeft(nFront + nFront + nLen, " "c) 'add add'l white space to account for setting proportional font to bold (bold round capital font width = lower case font width)
                            sArray = sArray & " - " & ACListItem.Title & " (" & CStr(ACListItem.Cruise) & " kts)"
                            nRefNo = lbSubset.Items.Add(sArray)
                            If ACListItem.Selected Then lbSubset.SelectedIndex = nRefNo
                        Next

                    Else                                                'order by title
                        listAC.Sort(New Compare_Sel_Title)
                        For nIndex = 0 To listAC.Count - 1
                            ACListItem = listAC(nIndex)
                            sArray = ACListItem.Title & " (AC#" & CStr(ACListItem.RefNo) & " - " & CStr(ACListItem.Cruise) & " kts)"
                            nRefNo = lbSubset.Items.Add(sArray)
                            If ACListItem.Selected Then lbSubset.SelectedIndex = nRefNo
                        Next
                    End If
                Else                                                'airports

                    If rbOrderBy_1.Checked Then             'order by ICAO
                        listAP.Sort(New Compare_Sel_ICAO)
                        For nIndex = 0 To listAP.Count - 1
                            APListItem = listAP(nIndex)
                            ' When IATA codes are preferred, a "*" before the ICAO marks an
                            ' airport with no IATA code.
                            If My.Forms.AIFP.bUseIATA Then                                    'should user see prefer IATA codes?...
                                If APListItem.IATA <> "" Then                       'if IATA exists, use it
                                    sArray = APListItem.IATA
                                Else
                                    sArray = "*" & APListItem.ICAO                  'mark airport as missing IATA
                                End If
                            Else
                                sArray = APListItem.ICAO                    'if not preferring IATA, use ICAO
                            End If
                            If APListItem.City <> "" Then
                                sArray = sArray & " (" & APListItem.City & ")"
                            End If
                            nRefNo = lbSubset.Items.Add(sArray)

                            If APListItem.Selected Then lbSubset.SelectedIndex = nRefNo

                        Next
                    End If
                End If
            ElseIf rbAP.Checked Then
                ' order by country, region, city, and name
                listAP.Sort(New Compare_Sel_Location)
                ' Airports ordered by country are picked in a tree dialog instead of the list box.
                ' Checked nodes come back through NodeChecked as indices into listAP in this
                ' location-sorted order.
                TreeView.Initialize()
                TreeView.bTree_Airport = True
                TreeView.sTitle = "Airport Subset"
                TreeView.sInstructions = "Please check the airports of interest"
                TreeView.sBtnGo = "Continue"
                TreeView.bCheckboxes = True
                TreeView.pCheckedNode_AP = New TreeView.ProcessCheckedNode_AP(AddressOf NodeChecked)
                TreeView.pGetAirportData = New TreeView.GetAirportData(AddressOf GetAirportData)
                TreeView.ShowTree()
            End If

            EnableControls()
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim ACListItem As New ACList_Sel                        'actual listed aircraft item
        Dim APListItem As New APList_Sel                        'actual airport item
        Dim sList As New List(Of String)
        Dim sTitleFull As String
        Dim sListName As String                                       'for message
        Dim nIndex, nNoOfItems As Integer

        If lbSubset.SelectedIndex >= 0 Then                                             'make sure at least one item has been selected

            If rbAC.Checked Then                                                        'which list -- aircraft or airport?
                sListName = TEMPLATE_AIRCRAFTLIST
                nNoOfItems = listAC.Count
            Else
                sListName = TEMPLATE_AIRPORTLIST
                nNoOfItems = listAP.Count
            End If

            If nNoOfItems > 0 Then                                                      'make sure there is at least one item in list

                sTitleFull = Utilities.GetFileForSave(Application.StartupPath, False, "", sListName, "txt", True, Nothing, "Specify Name for Subset List File")

                If sTitleFull <> "" Then                                                'continue unless user cancels or blank file name

                    ' Refreshes the Selected flags from the list box, so only the lines
                    ' highlighted now are saved.
                    GetSelected()                                                       'make sure bSelected is correct for each item

                    If rbAC.Checked Then
                        For nIndex = 0 To listAC.Count - 1              'if marked, save
                            If listAC(nIndex).Selected Then
                                ACListItem = listAC(nIndex)
                                ' Field order and count must match what btnUseSaved_Click parses:
                                ' three fields here, six for airports below.
                                sList.Add(ACListItem.RefNo & "|" & ACListItem.Title & "|" & ACListItem.Cruise)
                            End If
                        Next
                    Else
                        For nIndex = 0 To listAP.Count - 1              'if marked, save
                            If listAP(nIndex).Selected Then
                                APListItem = listAP(nIndex)
                                sList.Add(APListItem.ICAO & "|" & APListItem.IATA & "|" & APListItem.Name & "|" & APListItem.City & "|" & APListItem.Region & "|" & APListItem.Country)
                            End If
                        Next
                    End If
                    Utilities.WriteTextFile_List(sTitleFull, sList)
                End If

            End If

        Else
            MsgBox("No items selected in list.")
        End If

    End Sub

    Private Sub btnUseSaved_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUseSaved.Click

        Dim sListItem, sTitleFull As String
        Dim sArray(), sListName As String
        Dim ACListItem As ACList_Sel                    'actual listed aircraft item
        Dim APListItem As APList_Sel
        Dim sList As New List(Of String)
        Dim bInvalidItem As Boolean

        'Read from filename.txt 
        'If the file holds an item in the wrong format, display error, else add item to list

        If rbAC.Checked Then
            sListName = TEMPLATE_AIRCRAFTLIST
        Else
            sListName = TEMPLATE_AIRPORTLIST
        End If

        sTitleFull = Utilities.GetFileToOpen(Application.StartupPath, False, sListName, "txt", "Select Subset List File")

        If sTitleFull <> "" Then

            bInvalidItem = False

            ' The current list is emptied before reading, so an invalid file leaves no list.
            ClearList()

            Utilities.ReadTextFile_List(sTitleFull, sList)

            For Each sListItem In sList

                sArray = Split(sListItem, "|")                              'delimits each item in listitem

                If rbAC.Checked Then                                        'if aircraft list, get ref no., title, & cruise speed
                    ACListItem = New ACList_Sel
                    ACListItem.RefNo = CInt(Val(sArray(0)))
                    ' Rejects a line unless it has exactly three fields and a ref no. from 0 to
                    ' 65535. Non-numeric text reads as 0 under Val and still passes this check.
                    bInvalidItem = sArray.GetUpperBound(0) <> 2 Or ACListItem.RefNo < 0 Or ACListItem.RefNo > 65535
                    If bInvalidItem Then Exit For
                    ACListItem.Title = sArray(1)
                    ACListItem.Cruise = CInt(Val(sArray(2)))
                    ' A cruise speed of zero or less rejects the line.
                    bInvalidItem = ACListItem.Cruise <= 0
                    If bInvalidItem Then Exit For
                    ACListItem.Selected = True
                    listAC.Add(ACListItem)
                Else
                    ' Airport lines need exactly six fields; their contents are taken as they are.
                    bInvalidItem = sArray.GetUpperBound(0) <> 5         'not valid airport list format
                    If bInvalidItem Then Exit For
                    APListItem = New APList_Sel
                    APListItem.ICAO = sArray(0)
                    APListItem.IATA = sArray(1)
                    APListItem.Name = sArray(2)
                    APListItem.City = sArray(3)
                    APListItem.Region = sArray(4)
                    APListItem.Country = sArray(5)
                    APListItem.Selected = True
                    listAP.Add(APListItem)
                End If
            Next

            ' One bad line discards every item read so far, not just that line.
            If bInvalidItem Then
                If rbAC.Checked Then
                    sListName = "aircraft"
                Else
                    sListName = "airport"
                End If
                MsgBox("Selected file does not appear to be a valid " & sListName & " selection list")
                ClearList()
                lbSubset.Items.Clear()
                ' With neither type chosen, EnableControls below disables the list buttons.
                rbAC.Checked = False
                rbAP.Checked = False
            Else
                bDisplayed = False
                DisplayList()
            End If

            EnableControls()
        End If
    End Sub

#End Region

#Region "Mark selected items"

    'user clicks (or unclicks) items in listbox
    Private Sub ItemSelect(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbSubset.Click

        EnableControls()
    End Sub

    ''' <summary>
    ''' Tree callback that fills the slots named by the APLIST_ constants, so sReturn needs at least
    ''' 11 entries. With bNext set, nIndex is advanced before reading; returns False when that would
    ''' read past the last item.
    ''' </summary>
    Private Function GetAirportData(ByRef sReturn() As String, ByRef nIndex As Integer, ByRef bNext As Boolean) As Boolean

        If If(bNext, nIndex + 1, nIndex) < listAP.Count Then
            If bNext Then nIndex = nIndex + 1
            sReturn(0) = listAP(nIndex).Country
            sReturn(1) = listAP(nIndex).Region
            sReturn(2) = listAP(nIndex).City
            sReturn(3) = listAP(nIndex).Name
            sReturn(9) = listAP(nIndex).ICAO
            sReturn(10) = listAP(nIndex).IATA
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' nIndex is a listAP index in the order set by Compare_Sel_Location. Out-of-range indices are
    ''' ignored, and a node only ever sets Selected, never clears it.
    ''' </summary>
    Private Sub NodeChecked(ByVal nIndex As Integer)

        'user selected element on tree
        If nIndex < listAP.Count Then
            listAP(nIndex).Selected = True
            bSelected = True
        End If
    End Sub

    Private Sub GetSelected()

        Dim anSelected As ListBox.SelectedIndexCollection
        Dim nList, nListItem, nRefNo As Integer
        Dim sArray As String
        Dim ACListItem As ACList_Sel
        Dim APListItem As APList_Sel
        Dim sICAO As String

        ' Only the list-box modes are read here; airports ordered by country are selected through
        ' the tree dialog. With no list-box selection the method returns early and keeps the
        ' existing Selected flags, such as those set by a loaded list.
        If rbAC.Checked Or rbOrderBy_1.Checked Then
            anSelected = lbSubset.SelectedIndices
            If anSelected.Count = 0 Then Return

            If rbAC.Checked Then    'aircraft
                For nList = 0 To listAC.Count - 1
                    listAC(nList).Selected = False
                Next
                For nListItem = 0 To anSelected.Count - 1
                    sArray = lbSubset.Items.Item(anSelected(nListItem)).ToString
                    If rbOrderBy_1.Checked Then     'ordered by ref no.
                        ' Works because the ref no. leads the line and the padding is only spaces.
                        ' Val stops at the " - " separator.
                        nRefNo = CInt(Val(sArray.Trim))
                    Else
                        ' The ref no. follows the "(AC#" marker written by DisplayList, and
                        ' appending the marker keeps the Substring start within the string. For
                        ' "Cessna (AC#12 - 140 kts)" Val reads 12 and stops at the dash.
                        nRefNo = CInt(Val((sArray & "(AC#").Substring(sArray.IndexOf("(AC#", System.StringComparison.InvariantCultureIgnoreCase) + 4)))
                    End If
                    For nList = 0 To listAC.Count - 1
                        ACListItem = listAC(nList)
                        If ACListItem.RefNo = nRefNo Then
                            listAC(nList).Selected = True
                            bSelected = True
                            Exit For
                        End If
                    Next
                Next
            Else    'This time it's airports...
                For nList = 0 To listAP.Count - 1
                    listAP(nList).Selected = False
                Next
                For nListItem = 0 To anSelected.Count - 1
                    sICAO = My.Forms.AIFP.GetAirportICAO(lbSubset.Items.Item(anSelected(nListItem)).ToString)
                    For nList = 0 To listAP.Count - 1
                        APListItem = listAP(nList)
                        If APListItem.ICAO.Equals(sICAO, System.StringComparison.InvariantCultureIgnoreCase) Then
                            listAP(nList).Selected = True
                            bSelected = True
                            Exit For
                        End If
                    Next
                Next
            End If
        End If
    End Sub

#End Region

#Region "Create new list"

    'User selects either include or exclude and the button, ...
    Private Sub rbMode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbInc.CheckedChanged, rbExc.CheckedChanged

        EnableControls()
    End Sub 'rbMode_CheckedChanged

    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click

        Dim bExcluded, bDeleted As Boolean
        Dim bDeleteUnused_AC, bDeleteComments, bOkay As Boolean
        Dim nFPItem, nLeg, nNoOfLegs, nIndex, nNewIndex As Integer
        Dim FPItem As New FPListItem
        Dim sInclusive, sAction, sSelected As String
        Dim sListOfICAO As New List(Of String)
        Dim nListOfRefNo As New List(Of Integer)
        Dim nListOfItemsUsed_FP As New List(Of Integer)
        Dim sListOfItemsUsed_AP As New List(Of String)

        ' Syncs the Selected flags from the list box. In airport-by-country mode the list box is
        ' empty, and the flags come from NodeChecked instead.
        GetSelected()                           'list is already sorted
        bOkay = False

        If rbAC.Checked Then

            For nIndex = 0 To listAC.Count - 1  'for selected aircraft...
                If listAC(nIndex).Selected Then  'find matching fp items, then delete/flag legs 
                    ' BinarySearch in the plan loop relies on this list being sorted ascending.
                    Utilities.MakeUniqueList_Int(nListOfRefNo, listAC(nIndex).RefNo)
                    bOkay = True
                End If
            Next
            sSelected = "using aircraft reference numbers: " & Utilities.UniqueListMsg(nListOfRefNo, False)
        Else
            For nIndex = 0 To listAP.Count - 1  'for selected airports...
                If listAP(nIndex).Selected Then  'find matching fp items, then delete/flag legs 
                    Utilities.MakeUniqueList_Str(sListOfICAO, listAP(nIndex).ICAO)
                    bOkay = True
                End If
            Next
            sSelected = "with destinations at ICAO airports: " & Utilities.UniqueListMsg(sListOfICAO, False)
        End If

        If bOkay Then

            sInclusive = "flight plans "
            If rbInc.Checked Then
                sInclusive = "only " & sInclusive
                sAction = "remain in"
            Else
                sAction = "be removed from"
                If rbAP.Checked Then
                    sInclusive = "legs "
                    sAction = sAction & " flight plans in"
                End If
            End If
            ' Inclusive gives "only flight plans ... are to remain in the Flight Plan List".
            ' Exclusive with airports gives "legs with destinations at ... are to be removed from
            ' flight plans in the Flight Plan List". Cancel leaves everything unchanged.
            If MsgBox("Please confirm that " & sInclusive & sSelected & " are to " & sAction & " the Flight Plan List.", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Return

            bDeleteUnused_AC = MsgBox("Delete unused aircraft from Aircraft List?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes
            bDeleteComments = MsgBox("Delete comments?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes
            ProgressBar.NewProgressBar_1(My.Forms.AIFP.lbFP.Items.Count, "Removing  flight plans/legs from Flight Plan List", "FP file subset")

            ' Walks the Flight Plan List from the end because RemoveAt shifts every later item
            ' down one. Going backwards keeps the indices still to be visited valid.
            For nFPItem = My.Forms.AIFP.lbFP.Items.Count - 1 To 0 Step -1

                ProgressBar.IncProgressBar_1(1)
                ' The abort flag is checked once per plan, so an abort stops between plans, never
                ' in the middle of one.
                If My.Forms.AIFP.bAbort Then Exit For

                FPItem = My.Forms.AIFP.lbFP.Items.Item(nFPItem)
                ' Items with an ACRefNo of 0 or less are handled as comments, not flight plans.
                ' Here they are removed only when the user chose to delete comments.
                If FPItem.ACRefNo > 0 Then

                    If rbAP.Checked Then
                        nNoOfLegs = FPItem.Legs.Count
                        For nLeg = 0 To nNoOfLegs - 1
                            ' sListOfICAO holds bare ICAOs in AsciiCompare order, so it is
                            ' searched with that comparer.
                            If sListOfICAO.BinarySearch(FPItem.Legs.Item(nLeg).Dest_ICAO, New AIFP.AsciiCompare) >= 0 Then Exit For
                        Next
                        ' After a For loop that ends without Exit For, nLeg equals nNoOfLegs, so
                        ' this is true only if some leg's destination is selected. nLeg is then
                        ' the first such leg, and the leg loop below starts there.
                        bExcluded = nLeg < nNoOfLegs    'true if this fp has a matching airport
                    Else                            'aircraft or fp
                        bExcluded = (nListOfRefNo.BinarySearch(FPItem.ACRefNo) >= 0)     'true if this fp has a matching aircraft ref no 
                    End If

                    bDeleted = False

                    ' Inclusive with no match, or Exclusive with a match, means the plan cannot
                    ' stay as it is. Inclusive with a match, or Exclusive with no match, leaves it
                    ' untouched.
                    If rbInc.Checked Xor bExcluded Then                                 'test if fp item should be deleted or left alone

                        ' fp item should not remain in list -- remove it or delete one or more legs

                        If rbExc.Checked And rbAP.Checked Then          'if excluding, checking for matching apts, and match is found...

                            'if no. legs >1, delete leg(s) then combine departure/arrival times and alt at apt
                            'if only one leg in fp and it's deleted, or if all legs are deleted, necessarily, delete fp

                            nIndex = nLeg
                            ' Count is re-read on each pass because legs are removed inside the
                            ' loop. After a removal nIndex is not advanced, since the following
                            ' leg has shifted into that slot.
                            Do While nIndex <= FPItem.Legs.Count - 1
                                If sListOfICAO.BinarySearch(FPItem.Legs.Item(nIndex).Dest_ICAO, New AIFP.AsciiCompare) >= 0 Then      'find next destination in list

                                    'if leg is a dest to be excluded, give altitude and dep. time to next leg, then delete leg 
                                    If nIndex < FPItem.Legs.Count - 1 Then    'if it's not the last leg in the fp, note index for following leg
                                        nNewIndex = nIndex + 1
                                    Else                                    'if it's the last leg in the fp, following leg is the first 
                                        ' Removing the last leg passes its data on to leg 0, so
                                        ' the plan's legs are treated as a cycle.
                                        nNewIndex = 0
                                    End If

                                    ' The surviving leg keeps the higher of the two cruise
                                    ' altitudes.
                                    If FPItem.Legs.Item(nIndex).Alt > FPItem.Legs(nNewIndex).Alt Then     'if needed, give higher cruise alt. to next leg 
                                        FPItem.Legs.Item(nNewIndex).Alt = FPItem.Legs.Item(nIndex).Alt
                                    End If

                                    FPItem.Legs.Item(nNewIndex).DepTime = FPItem.Legs.Item(nIndex).DepTime                'give earlier departure time to next leg 
                                    ' The surviving leg takes over the removed leg's departure, so
                                    ' it now spans both. For example, a removed leg departing at
                                    ' 10 and a next leg arriving at 14 give a duration of 4, in
                                    ' whatever unit the times use.
                                    FPItem.Legs.Item(nNewIndex).Duration = FPItem.Legs.Item(nNewIndex).ArrTime - FPItem.Legs.Item(nNewIndex).DepTime       'and recalc next leg duration 

                                    FPItem.Legs.RemoveAt(nIndex)                                                          'then delete leg 
                                Else
                                    nIndex = nIndex + 1                                                                         'if leg is not to be excl., bump to next leg
                                End If

                            Loop

                            ' A plan left with one leg or none is removed whole rather than kept.
                            If FPItem.Legs.Count <= 1 Then                                                      'if fp has no more legs or only one, delete fp 
                                My.Forms.AIFP.lbFP.Items.RemoveAt(nFPItem)
                                bDeleted = True
                            Else
                                My.Forms.AIFP.PutItemIntoList_FP(FPItem, nFPItem)
                            End If
                        Else

                            'if Exc = selected and we're not checking airport data OR if inclusive is selected, delete the fp
                            My.Forms.AIFP.lbFP.Items.RemoveAt(nFPItem)
                            bDeleted = True
                        End If
                    End If

                    If Not bDeleted Then                                        'if we're keeping the fp, note its aircraft and airports
                        ' Aircraft and airports are recorded only for plans that survive, so the
                        ' cleanup after this loop sees only what the trimmed list still uses.
                        My.Forms.AIFP.ListUsedACandAP(FPItem, nListOfItemsUsed_FP, sListOfItemsUsed_AP)
                    End If

                ElseIf bDeleteComments Then                                         'if this is a comment and have been asked to delete all comments

                    My.Forms.AIFP.lbFP.Items.RemoveAt(nFPItem)
                End If
            Next

            My.Forms.AIFP.ListChanged_FP(1)
            ' The trimmed list is no longer tied to a file name.
            My.Forms.AIFP.sCurrentFPFile = ""

            ' After an abort, the plans and legs already removed stay removed, but the cleanup of
            ' unused aircraft and airports is skipped.
            If Not My.Forms.AIFP.bAbort Then

                ' When the used list is empty, no aircraft are deleted here, even if the user
                ' chose to delete them.
                If nListOfItemsUsed_FP.Count > 0 Then
                    If bDeleteUnused_AC Then
                        ProgressBar.UpdateProgressBars_1(-1, -1, "Deleting unused aircraft")
                        My.Forms.AIFP.DeleteListItemByList_AC(nListOfItemsUsed_FP, False)
                        My.Forms.AIFP.sCurrentACFile = ""
                        My.Forms.AIFP.ListChanged_AC(1)
                    End If
                End If

                ProgressBar.UpdateProgressBars_1(-1, -1, "Deleting unused airports")

                For nIndex = My.Forms.AIFP.lbAP.Items.Count - 1 To 0 Step -1

                    ' In Inclusive or aircraft mode, an airport is removed when no kept plan uses
                    ' it. In Exclusive airport mode, it is removed when it is one of the selected
                    ' airports. Both lists hold bare ICAOs in AsciiCompare order, so both lookups
                    ' search by ICAO with that comparer. The loop runs backwards for the same
                    ' reason as the plan loop.
                    If ((rbInc.Checked Or rbAC.Checked) AndAlso sListOfItemsUsed_AP.BinarySearch(My.Forms.AIFP.GetListItemByIndex_AP(nIndex).ICAO, New AIFP.AsciiCompare) < 0) Or (rbExc.Checked AndAlso sListOfICAO.BinarySearch(My.Forms.AIFP.GetListItemByIndex_AP(nIndex).ICAO, New AIFP.AsciiCompare) >= 0) Then
                        My.Forms.AIFP.DeleteListItemByIndex_AP(nIndex)
                    End If
                Next
            End If
            ProgressBar.CloseProgressBar_1()
        Else
            If MsgBox("No items are selected.  Do you wish to exit?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Return
        End If

        Me.Close()
    End Sub 'btnContinue_Click

#End Region

#Region "Choose aircraft by type"

    Private Sub chkAC_Type_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAC_Military.CheckedChanged, chkAC_GA.CheckedChanged, chkAC_Cargo.CheckedChanged, chkAC_Airline.CheckedChanged

        Dim bOkay As Boolean
        Dim sAllFolders, sPathList, sCfgFileList1 As New List(Of String)
        Dim sAITitles As New List(Of String)
        Dim nIndex As Integer
        Dim AITitle, sCfgFile, sParkType, sAirline, sPrefVersion As String

        sCfgFile = ""
        sParkType = ""
        sAirline = ""

        ' Setting -1 clears every selection, so each checkbox change rescans from scratch and the
        ' selection reflects only the boxes now checked.
        lbSubset.SelectedIndex = -1                                     'first, clear list of any previous aircraft selections

        sPrefVersion = My.Forms.AIFP.GetPreferredVersion()
        If sPrefVersion <> "" Then                                      'if preferred FS version is defined or selected

            ' An empty path list means the .cfg file was not found; the user may then pick the top
            ' folders by hand.
            AircraftCfg.GetAircraftTopFolders(sPrefVersion, sPathList)  'get the top folders from .cfg file


            If sPathList.Count = 0 Then                                 'if we can't find this file

                If MsgBox("Unable to find " & sPrefVersion & ".cfg file (which holds location(s) of AI aircraft top folders).  Do you want to select them?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    '...get them then add them to our one list

                    TreeView.Initialize()
                    TreeView.bTree_Path = True
                    TreeView.bCheckboxes = True
                    TreeView.bFolders = True
                    TreeView.sTitle = "Select Aircraft Top Folders (i.e., the folders that hold the aircraft folders)"
                    TreeView.sBtnGo = "Continue"
                    TreeView.pQualify_Dir = New TreeView.ProcessQualify_Dir(AddressOf CheckACTopFolder)
                    TreeView.ShowTree()
                    sPathList.AddRange(TreeView.listSelected)
                End If
            End If

            If sPathList.Count > 0 Then
                ProgressBar.NewProgressBar_1(1, "", "AC Type subset")
                For Each sPath As String In sPathList                                                   'for every name in current top folder list

                    AircraftCfg.GetAircraftFolders(sPath, sAllFolders, False)                          'get list of all potential aircraft folder names from existing list of folder names
                    ' The progress bar is reset for each top folder, with that folder's count of
                    ' candidate aircraft folders as its maximum.
                    ProgressBar.UpdateProgressBars_1(sAllFolders.Count, -1, "Scanning Aircraft in """ & sPath & """.")

                    For Each sAircraftFolder As String In sAllFolders                                               'for every folder in list

                        If AircraftCfg.GetAircraftCfgByPath(sAircraftFolder, sCfgFileList1) Then

                            If AircraftCfg.GetAITitles(sCfgFileList1, sAITitles) Then           'for list of titles

                                For Each AITitle In sAITitles
                                    ' Titles are compared ignoring case, and only the first
                                    ' matching listAC entry is selected.
                                    For nIndex = 0 To listAC.Count - 1
                                        If listAC(nIndex).Title.Equals(AITitle, System.StringComparison.InvariantCultureIgnoreCase) Then                            'for every title in aircraft list...
                                            bOkay = False
                                            ' Precedence is military, then cargo, then airline (a
                                            ' non-empty atc_airline), then GA. A title whose
                                            ' parking types contain both MIL_ and CARGO counts as
                                            ' military only.
                                            sParkType = AircraftCfg.GetAIDataItem(sCfgFileList1, AITitle, "atc_parking_types").ToUpper
                                            'Military - first
                                            If sParkType.IndexOf("MIL_", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                                bOkay = chkAC_Military.Checked
                                            Else
                                                'Cargo
                                                If sParkType.IndexOf("CARGO", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then 'if parktypes = cargo, add to cargo list
                                                    bOkay = chkAC_Cargo.Checked
                                                Else
                                                    'Airline  
                                                    sAirline = AircraftCfg.GetAIDataItem(sCfgFileList1, AITitle, "atc_airline")
                                                    If sAirline <> "" Then
                                                        bOkay = chkAC_Airline.Checked
                                                    Else
                                                        bOkay = chkAC_GA.Checked
                                                    End If
                                                End If
                                            End If
                                            ' The listAC index is used directly as a list-box
                                            ' index. This holds because DisplayList adds one line
                                            ' per listAC item, in listAC's current order.
                                            If bOkay Then lbSubset.SelectedIndex = nIndex
                                            Exit For
                                        End If
                                        ' DoEvents keeps the progress bar and form responsive
                                        ' during the scan and lets the abort flag be set
                                        ' meanwhile.
                                        System.Windows.Forms.Application.DoEvents()
                                        If My.Forms.AIFP.bAbort Then Exit For
                                    Next
                                    System.Windows.Forms.Application.DoEvents()
                                    If My.Forms.AIFP.bAbort Then Exit For
                                Next
                            End If
                        End If

                        ProgressBar.IncProgressBar_1(1)
                        ' Each loop level checks bAbort, so an abort leaves the whole scan.
                        If My.Forms.AIFP.bAbort Then Exit For
                    Next

                    If My.Forms.AIFP.bAbort Then Exit For
                Next
                ProgressBar.CloseProgressBar_1()
            End If
        End If

    End Sub 'chkAC_Type_CheckedChanged

    ''' <summary>
    ''' Returns the first non-zero IsAircraftFolder result among the visible subfolders, 0 when none
    ''' qualify, and -1 when the folder cannot be read.
    ''' </summary>
    Private Function CheckACTopFolder(ByRef sPath As String) As Integer

        Try
            For Each sItem As String In My.Computer.FileSystem.GetDirectories(sPath, FileIO.SearchOption.SearchTopLevelOnly)

                ' Hidden and system folders are never checked.
                If (My.Computer.FileSystem.GetDirectoryInfo(sItem).Attributes And (IO.FileAttributes.Hidden Or IO.FileAttributes.System)) = 0 Then        'ignore hidden or system folders

                    Dim nAICF As Integer = AircraftCfg.IsAircraftFolder(sItem)

                    If nAICF <> 0 Then                                          'look for aircraft folder

                        CheckACTopFolder = nAICF                                'if found
                        Exit Function                                           'leave search and return

                    End If
                End If

            Next

            CheckACTopFolder = 0

        Catch ex As Exception

            MsgBox("Unable to access aircraft folders." & vbCrLf & ex.Message)      'if the folder isn't found or can't be accessed
            CheckACTopFolder = -1
        End Try
    End Function

#End Region
End Class
End Namespace
