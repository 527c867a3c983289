Option Explicit On 

Namespace AIFP
Partial Public Class AIFP
    Inherits System.Windows.Forms.Form

    Public Class DDE
        Public Dist As Int32 = 0
        Public Duration As Int32 = 0
        Public ETA As Int32 = 0
    End Class

#Region "Flight Plan List management functions"
    Friend Function ListItemToFileLine_FP(ByRef fp As FPListItem, bUTCTimes As Boolean, bETADays As Boolean) As String
        Dim oDDE As New DDE
        Dim leg As FPListItem.Leg
        Dim i As Integer, j As Integer, nETA As Integer
        Dim nUTCOffset_Std As Integer, nUTCOffset_Sum As Integer
        Dim sTNG As String, sDestICAO As String
        Dim bWeekly As Boolean, nRepeat As Integer

        If Not fp Is Nothing Then
            ' A negative ACRefNo marks an item whose ACReg holds the whole file line. That text is
            ' written back unchanged.
            If fp.ACRefNo >= 0 Then
                ListItemToFileLine_FP = "AC#" & fp.ACRefNo & ","

                i = GetListIndexByRefNo_AC(fp.ACRefNo)
                If i <> -1 Then
                    j = CType(cbAC.Items(i), ACListItem).Cruise
                Else
                    j = 0
                End If

                'Registration, Level, Repeat Period and IFR/VFR status
                Dim sReg As String = fp.ACReg, sIFRVFR As String
                ListItemToFileLine_FP = ListItemToFileLine_FP & sReg & "," & fp.Level & "%,"
                nRepeat = fp.Repeat
                ' 7*24*60 = 10080 minutes is written as "Week". Any other period is written in
                ' whole hours with minutes truncated, e.g. 1440 gives "24Hr" and 90 gives "1Hr".
                If nRepeat = 7 * 24 * 60 Then
                    ListItemToFileLine_FP = ListItemToFileLine_FP & "Week,"
                    bWeekly = True
                Else
                    ListItemToFileLine_FP = ListItemToFileLine_FP & (fp.Repeat \ 60) & "Hr,"
                    bWeekly = False
                End If

                ' A negative IFR value leaves sIFRVFR as Nothing, which concatenates as an empty
                ' field.
                If fp.IFR > 0 Then
                    sIFRVFR = "IFR"
                ElseIf fp.IFR = 0 Then
                    sIFRVFR = "VFR"
                End If
                ListItemToFileLine_FP = ListItemToFileLine_FP & sIFRVFR

                'Waypoint list
                j = fp.Legs.Count
                If j >= 1 Then
                    ' The first leg departs from the airport where the last leg arrives, so its
                    ' local departure time uses the last leg's destination offsets.
                    sDestICAO = fp.Legs.Item(j - 1).Dest_ICAO       'For the occasional leg with no destination
                    nUTCOffset_Std = fp.Legs.Item(j - 1).Dest_UTCOffset_Std  'that has the same departure airport
                    nUTCOffset_Sum = fp.Legs.Item(j - 1).Dest_UTCOffset_Sum
                    For i = 0 To fp.Legs.Count - 1
                        leg = fp.Legs.Item(i)
                        sTNG = ""
                        sDestICAO = leg.Dest_ICAO
                        If sDestICAO <> "" Then         'Ignore blank destinations
                            If leg.TNG Then
                                sTNG = "TNG"
                            End If
                            'Times should be determined by real world not local wintime selection
                            If leg.DepTime = INVALID_TIME Then
                                leg.DepTime = 0
                                leg.Duration = fp.Repeat \ 4
                            End If
                            nETA = leg.DepTime + leg.Duration
                            If nETA >= fp.Repeat Then
                                nETA = nETA - fp.Repeat
                            End If

                            ' In local mode the departure time uses the departure airport's
                            ' offsets and the arrival uses the destination's. Arrival days are
                            ' written only for weekly plans when bETADays is set.
                            If bUTCTimes Then
                                'Come here to calculate UTC dep and NETA times
                                ListItemToFileLine_FP = ListItemToFileLine_FP & "," & FormatTime(leg.DepTime, Nothing, Nothing, Nothing, fp.Repeat, bWeekly) & "," & sTNG & FormatTime(leg.DepTime + leg.Duration, Nothing, Nothing, Nothing, fp.Repeat, bWeekly And bETADays)
                            Else
                                'Come here to calculate local dep and ETO times
                                ListItemToFileLine_FP = ListItemToFileLine_FP & "," & FormatTime(leg.DepTime, Nothing, nUTCOffset_Std, nUTCOffset_Sum, fp.Repeat, bWeekly) & "," & sTNG & FormatTime(leg.DepTime + leg.Duration, Nothing, leg.Dest_UTCOffset_Std, leg.Dest_UTCOffset_Sum, fp.Repeat, bWeekly And bETADays)
                            End If
                            Dim sFN As String = ""

                            ' A negative UseFN leaves the F/R field empty.
                            If leg.UseFN > 0 Then
                                sFN = "F"
                            ElseIf leg.UseFN = 0 Then
                                sFN = "R"
                            End If

                            ' A flight number of -1 is written as 0, and the leg itself is updated
                            ' to 0.
                            If leg.FN = -1 Then
                                leg.FN = 0
                            End If

                            ListItemToFileLine_FP = ListItemToFileLine_FP & "," & leg.Alt & "," & sFN & "," & leg.FN & "," & leg.Dest_ICAO
                            ' The destination just handled becomes the departure airport for the next
                            ' leg's local time.
                            nUTCOffset_Std = leg.Dest_UTCOffset_Std
                            nUTCOffset_Sum = leg.Dest_UTCOffset_Sum
                        Else
                            'nUTCOffset already contains offset value used for
                            'the previous departure time, which is used as default
                        End If

                    Next i
                End If

            Else
                ListItemToFileLine_FP = fp.ACReg
            End If
        Else
            ListItemToFileLine_FP = ""
        End If
    End Function

    'Returns the listindex of the specified item. -1 if not in the list
    Private Function GetListItemIndexByItem_FP(ByRef fp As FPListItem) As Integer
        Dim fpInList As FPListItem
        Dim i As Integer, j As Integer
        If Not fp Is Nothing Then
            'we search backwards to speed up searches during import
            For i = lbFP.Items.Count - 1 To 0 Step -1
                fpInList = CType(lbFP.Items(i), FPListItem)
                If fpInList.ACRefNo = fp.ACRefNo _
                AndAlso fpInList.ACReg = fp.ACReg _
                AndAlso fpInList.Level = fp.Level _
                AndAlso fpInList.Repeat = fp.Repeat _
                AndAlso fpInList.IFR = fp.IFR Then

                    'Search backwards through the legs for a match, as typically the
                    'middle sections of two routings are often the same 
                    For j = fp.Legs.Count - 1 To 0 Step -1
                        ' Legs are compared by reference with IsNot, not by content, and from the
                        ' last leg backwards. j drops below zero only when all of fp's legs are
                        ' the same objects.
                        If j >= fpInList.Legs.Count OrElse fpInList.Legs(j) IsNot fp.Legs(j) Then Exit For
                    Next j
                    ' This is reached only when every leg matched by reference. If no list item
                    ' matches, the outer loop runs out and leaves i at -1, which is the not-found
                    ' return value.
                    If j < 0 Then Exit For
                End If
            Next i
            GetListItemIndexByItem_FP = i
        Else
            GetListItemIndexByItem_FP = -1
        End If
    End Function

    Friend Function AddToList_FP(ByRef fp As FPListItem, ByRef listUsedACs As List(Of Integer), ByRef listUsedAPs As List(Of String)) As String
        Dim sMsg As String = ""
        Dim leg As FPListItem.Leg
        Dim j As Integer

        ' Validation runs before each destination's UTC offsets and IATA code are filled in. Legs
        ' with a blank destination are skipped.
        ValidateFP(fp, sMsg, "", listUsedACs, listUsedAPs)

        For j = 0 To fp.Legs.Count - 1
            leg = fp.Legs.Item(j)
            If leg.Dest_ICAO <> "" Then
                GetUTCOffsetByICAO(leg.Dest_ICAO, leg.Dest_UTCOffset_Std, leg.Dest_UTCOffset_Sum, leg.Dest_HasUTCOffset)
                leg.Dest_IATA = GetAirportIATAByICAO(leg.Dest_ICAO)
            End If
        Next j
        PutItemIntoList_FP(fp, -1)
        Return sMsg
    End Function

    Friend Function PutItemIntoList_FP(ByRef fp As FPListItem, ByVal nIndex As Integer) As Integer
        ' nIndex = -1 appends. nIndex >= 0 replaces the item at that position. Any value below -1
        ' (Insert) inserts before the selected item, or appends if nothing is selected.
        If nIndex < lbFP.Items.Count Then
            If nIndex = -1 Then
                'simple add
                nIndex = lbFP.Items.Add(fp)
            Else
                'replace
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

        'Dynamically increase the horizontal extent for the flight plan list.
        'It is never reduced however.  Perhaps it should be when the list is
        'sorted to get the minimum extent (which may reduce it), or for the
        'currently selected item (which should increase it).
        Dim g As Graphics, n As Integer
        g = Me.CreateGraphics
        ' The extent is the measured text width plus 25 pixels. It only ever grows.
        n = CInt(g.MeasureString(lbFP.Items(nIndex).ToString, lbFP.Font).Width) + 25
        If n > lbFP.HorizontalExtent Then
            lbFP.HorizontalExtent = n
        End If
        g.Dispose()

        Return nIndex
    End Function

    Private Sub RefreshList_FP()
        'Will refresh the current list to reflect any changes to the composition of the title in the flight list
        Dim i As Integer
        lbFP.BeginUpdate()
        For i = 0 To lbFP.Items.Count - 1
            ' Assigning an item to itself makes the ListBox call ToString again, so changed
            ' display settings show up.
            lbFP.Items(i) = lbFP.Items(i)
        Next i
        lbFP.EndUpdate()
    End Sub

    'Tests for multiple selected items in the list
    Private Function CheckMultListItemsSelected_FP(ByVal bErrMsg As Boolean) As Integer
        'Returns the list index of the selected item.  -1 if multiple items were selected
        'bErrMsg = True if a message box is to be displayed in the case of mult items selected
        If lbFP.SelectedIndices.Count > 1 Then
            If bErrMsg Then
                Dim s As String = "Multiple Flight Plan List items selected. Please select only one."
                MsgBox(s)
            End If
            Return -1
        End If
        Return lbFP.SelectedIndex
    End Function

    Private Function AnySub24HrFPs() As Boolean
        Dim i As Integer
        For i = 0 To lbFP.Items.Count - 1
            Dim FP As FPListItem = CType(lbFP.Items(i), FPListItem)
            ' Only real plans (ACRefNo >= 0) are counted. 1440 minutes is 24 hours.
            If FP.ACRefNo >= 0 AndAlso FP.Repeat < MINS_DAY Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub DeleteSelectedListItem_FP()
        Dim SelectedIndices As ListBox.SelectedIndexCollection
        Dim i As Integer
        Dim sMsg As String = "the selected Flight Plan List item is"

        SelectedIndices = lbFP.SelectedIndices
        If SelectedIndices.Count = 0 Then
            MsgBox("No item is selected in the Flight Plan List.")
        Else
            If SelectedIndices.Count > 1 Then
                sMsg = "all selected Flight Plans List items are"
            End If
            If MsgBox("Please confirm that " & sMsg & " be deleted.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                'Now we have to go in reverse order to avoid altering the index of subsequent items to be deleted
                For i = SelectedIndices.Count - 1 To 0 Step -1
                    ' If the plan shown in the maintenance form is among those deleted, the form
                    ' is cleared first.
                    If SelectedIndices.Item(i) = GetListItemIndexByItem_FP(currentFP) Then
                        ClearBaseData()   'Clear the maintenance form if this flight is being viewed
                    End If
                    lbFP.Items.RemoveAt(SelectedIndices.Item(i))
                Next i
                ListChanged_FP(1)
            End If
        End If
    End Sub

#End Region

#Region "Aircraft list management functions"
    Friend Sub ClearList_AC()
        cbAC.Items.Clear()
        cbAC.Text = ""
    End Sub

    Friend Function FileLineToListItem_AC(ByRef sAC As String, ByRef ac As ACListItem, ByRef sMsg As String) As Boolean
        Dim sLine() As String
        Dim nLine As Integer
        Dim sInvalid As String = ""
        Dim i As Integer

        ' A title containing commas is split across several fields, which are rejoined with their
        ' commas.
        sLine = Split(sAC, ",")
        If sLine(0).StartsWith("AC#", StringComparison.InvariantCultureIgnoreCase) Then
            'Create a new aircraft to add to the list
            ac = New ACListItem
            ' Appending a space lets Substring(3) work on a bare "AC#". Val then returns 0 for a
            ' missing or non-numeric refno.
            ac.RefNo = Val((sLine(0) & " ").Substring(3).Trim)
            ac.Cruise = Val(sLine(1).Trim)

            'Some aircraft titles have commas in them.  The
            'following code will join a comma separated title
            'together.
            nLine = sLine.GetUpperBound(0)
            If nLine >= 3 Then
                For i = 3 To nLine
                    sLine(2) = sLine(2) & "," & sLine(i)
                Next i
            End If

            ac.Title = sLine(2).Trim
            ' One leading quote and one trailing quote are stripped from the title.
            If ac.Title.StartsWith("""") Then
                ac.Title = (ac.Title & " ").Substring(1).Trim
                If ac.Title.EndsWith("""") Then
                    ac.Title = ac.Title.Substring(0, ac.Title.Length - 1)
                End If
            End If
        Else
            sInvalid = "Invalid in an AI traffic aircraft file"
        End If
        ac.Valid = sInvalid = ""
        sMsg = sMsg & sInvalid
        Return sInvalid = ""
    End Function

    'Converts the list item to a string for writing to the AI traffic file
    Friend Function ListItemToFileLine_AC(ByVal ac As ACListItem) As String
        Dim i As Integer
        ' A refno of 0 or below produces an empty line. The title is always written inside double
        ' quotes.
        If ac.RefNo > 0 Then
            i = ac.Cruise
            'Using FS9 file format which has 0 cruise speeds for jets
            'without altitude constraints at lower levels.  Some jets
            'in FS2004 traffic files also seem to have 0 cruise speeds

            ListItemToFileLine_AC = "AC#" & ac.RefNo & "," & i & ",""" & ac.Title & """"
        Else
            ListItemToFileLine_AC = ""
        End If
    End Function

    'Add a new item to the list.  Returns the message from the add
    Private Function AddToList_AC(ByVal ac As ACListItem) As String
        Dim ss As String = ""

        MakeListItem_AC(ac.RefNo, ac.Cruise, ac.Title, -1, ss, False)
        Return ss
    End Function

    'Returns the listindex of the specified item. -1 if not in the list
    Private Function GetListIndexByRefNo_AC(ByVal nRefNo As Integer) As Integer
        Dim i As Integer

        GetListIndexByRefNo_AC = -1
        For i = 0 To cbAC.Items.Count - 1
            If CType(cbAC.Items(i), ACListItem).RefNo = nRefNo Then
                GetListIndexByRefNo_AC = i
                Exit For
            End If
        Next i
    End Function

    'Returns the AC item with the specified refno.  Nothing if not in the list
    Private Function GetListItemByRefNo_AC(ByVal nRefNo As Integer) As ACListItem
        Dim i As Integer
        GetListItemByRefNo_AC = Nothing
        i = GetListIndexByRefNo_AC(nRefNo)
        If i <> -1 Then
            GetListItemByRefNo_AC = CType(cbAC.Items(i), ACListItem)
        End If
    End Function

    Private Function GetDefaultRegNo_AC() As String
        Dim sVersion As String

        sVersion = GetPreferredVersion()
        ' And binds tighter than Or here. The test means (FS9 with a config) or (FSX with a
        ' config).
        If sVersion = "FS9" And Not bNoFS9cfg Or sVersion = "FSX" And Not bNoFSXcfg Then
            Return AircraftCfg.GetRegNo(GetSelectedTitle_AC(), sVersion)
        Else
            Return ""
        End If
    End Function

    'return selected aircraft cruise speed as an Integer or zero if not specified
    Public Function GetSelectedCruiseSpeed_AC() As Integer
        Dim i As Integer
        i = cbAC.SelectedIndex
        If i <> -1 Then
            GetSelectedCruiseSpeed_AC = CType(cbAC.Items(i), ACListItem).Cruise
        End If
    End Function

    'return aircraft cruise speed by refno as an Integer or zero if missing
    Public Function GetCruiseSpeedByRefNo_AC(ByVal nRefNo As Integer) As Integer
        Dim i As Integer
        i = GetListIndexByRefNo_AC(nRefNo)
        If i <> -1 Then
            GetCruiseSpeedByRefNo_AC = CType(cbAC.Items(i), ACListItem).Cruise
        End If
    End Function

    'return aircraft cruise speed by index as an Integer or zero if missing
    Public Function GetCruiseSpeedByIndex_AC(ByVal nIndex As Integer) As Integer
        If nIndex <> -1 Then
            GetCruiseSpeedByIndex_AC = CType(cbAC.Items(nIndex), ACListItem).Cruise
        End If
    End Function

    'return aircraft title by index, or an empty string if no index is given
    Public Function GetTitleByIndex_AC(ByVal nIndex As Integer) As String
        GetTitleByIndex_AC = ""
        If nIndex <> -1 Then
            GetTitleByIndex_AC = CType(cbAC.Items(nIndex), ACListItem).Title
        End If
    End Function

    'return selected aircraft title as a String
    Public Function GetSelectedTitle_AC() As String
        GetSelectedTitle_AC = GetTitleByIndex_AC(cbAC.SelectedIndex)
    End Function

    Public Function GetRefNoByTitle_AC(ByVal sTitle As String) As Integer
        Dim i As Integer

        For i = 0 To cbAC.Items.Count - 1
            ' The match is case-insensitive and returns the first matching title, or -1 if there
            ' is none.
            If CType(cbAC.Items(i), ACListItem).Title.Equals(sTitle, StringComparison.InvariantCultureIgnoreCase) Then
                Return CType(cbAC.Items(i), ACListItem).RefNo
            End If
        Next
        Return -1
    End Function

    Private Function SelectListItemByRefNo_AC(ByVal sRefNo As String) As Integer
        ' Accepts either "AC#12" or "12".
        Return SelectListItemByRefNo_AC(ExtractACRefNo(sRefNo))
    End Function

    Private Function SelectListItemByRefNo_AC(ByVal nRefNo As Integer) As Integer
        Dim i As Integer
        i = GetListIndexByRefNo_AC(nRefNo)
        If i <> -1 Then
            cbAC.SelectedIndex = i
        End If
        ' If the refno is not found the selection is left as it was, and that selection is
        ' returned.
        Return cbAC.SelectedIndex
    End Function

    Public Function MakeListItem_AC(ByVal nRefNo As Integer, ByVal nCruise As Integer, ByVal sTitle As String, ByVal nAdd As Integer, ByRef sMsg As String, ByVal bRestoreCruiseSpeed As Boolean) As Integer
        'Create and add or replace a list item.  Returns the index
        'of the resulting list entry, -1 if no change results, or failure reported by a non-null sMsg
        'nAdd = -1 : Atempt to add; if a different entry with the same RefNo is encountered in the search a failure (-1) is returned
        'nadd = 0: Collision with any other entry returns failure
        'nAdd = +1 : Always add the new entry; Do not check if the new or old title is duplicated;  Do not check collision with old entries

        Dim ac As New ACListItem
        Dim ss As String = ""
        Dim bMatchTitle As Boolean, bIsNewAircraft As Boolean
        Dim i As Object
        Dim nIndex As Integer = -1
        Dim nSelected As Integer

        ' Reference numbers are limited to 1..65535. Zero or negative numbers are rejected, as is
        ' any number above 65535.
        If (nRefNo <= 0) Or (nRefNo > 65535) Then
            ss = "Aircraft reference numbers must be between 1 and 65535"
            GoTo ExitProc
        ElseIf sTitle = "" Then
            '
            '* an empty title is equivalent to a blank line in an AIAircraft file.
            ss = "Aircraft must have a title"
            GoTo ExitProc
        ElseIf nCruise <= 0 Then
            ss = "Invalid or missing cruise speed"
            GoTo ExitProc
        Else
            'The following code is complex.  cbItems.SelectedIndex is
            'not necessarily the same as the listindex due to the dropdown
            'always displaying the entire list.  Aircraft cruise speed can
            'be changed, easily resulting in a property update that overwrites
            'the existing entry.  Duplicate reference numbers are not easily
            'detecable when the list is sorted.  For this reason we don't sort
            'until the last item is replaced.

            'if no collisions are found in the input list, we add a new entry.
            'Otherwise:
            'When a collision occurs we check whether both the name and cruise speed are also a match.
            'In the case where this invariant holds, and where nAdd <> 0 the existing
            'entry is modified with the new input.  If the invariant doesn't hold we have an
            'error.

            'In the case where the the refno matches in some other entry, we have a simple
            'collision.  In this case, if nAdd <> 0 the message is returned:  no add, no
            'replace.  In the the nadd = 0 case a failure, message error results.

            'The possibility that the list may have more than one entry with the same title
            'is handled by continuing the search to the head of the list regardless of any error condition.

            'If no failure condition has been found, the item is appended to the list.

            ac.RefNo = nRefNo
            sTitle = sTitle.Trim
            ac.Title = sTitle
            ac.Cruise = nCruise

            'Search for a match.  We search backwards through the list to minimise inport times when
            'the previously viewed title is being imported.
            nIndex = cbAC.Items.Count
            nSelected = cbAC.SelectedIndex
            GoTo CheckExit
CheckNext:
            nIndex = nIndex - 1
CheckExit:
            ' nIndex counts down from Items.Count and looks at the item at nIndex - 1. The search
            ' reaches SearchDone with nIndex = 0 only if nothing collided. Any other value is
            ' treated as a failure below, including the "same aircraft again" case.
            If nIndex <= 0 Then GoTo SearchDone
            i = cbAC.Items(nIndex - 1)
            bMatchTitle = sTitle.Equals(CType(i, ACListItem).Title, StringComparison.InvariantCultureIgnoreCase)
            If bMatchTitle Then
                ' When bRestoreCruiseSpeed is set, a title match moves the replace target to that
                ' entry. A later replace then overwrites the matched entry rather than the
                ' selected one.
                If bRestoreCruiseSpeed Then
                    nSelected = nIndex - 1
                End If
            End If
            ' With nAdd = 0 the entry at nSelected is the one being replaced, so it is exempt from
            ' the refno and title checks. Only the other entries can collide with it.
            bIsNewAircraft = (nAdd = 0 AndAlso nIndex = nSelected + 1)
            If (nRefNo <> CType(i, ACListItem).RefNo) OrElse bIsNewAircraft Then
                GoTo CheckTitle
            End If

            'refno match.
            If bMatchTitle AndAlso (nCruise = CType(i, ACListItem).Cruise) AndAlso nAdd <> 0 Then
                'The same aircraft is being entered again: no change
                GoTo SearchDone
            Else
                'This is a fail condition: a refno collision
                ss = "AC#" & nRefNo & " already exists in the Aircraft List"

                'A refno collision halts the search so as not to obscure the cause of failure
                GoTo SearchDone
            End If

CheckTitle:
            'last in, first out for matching titles ..
            If bMatchTitle AndAlso Not bIsNewAircraft Then
                ss = "An aircraft with the title """ & sTitle & """ is already in the Aircraft List"
                ' With nAdd = 1 a duplicate title fails at once with -1. Otherwise the message is
                ' kept and the search goes on, so the add can still succeed while returning the
                ' warning in sMsg.
                If nAdd = 1 Then
                    'error return code
                    nIndex = -1
                    GoTo ExitProc       'We exit here
                End If
            End If
            GoTo CheckNext
SearchDone:
        End If

        'This list item is completely acceptable.  Add or replace it.
        If nIndex = 0 Then
            'No collisions; we can just append to the end of the list
            If nAdd Then
                'no attempt at replace; This is an attempt to add a new one at the end of the list
                nIndex = cbAC.Items.Add(ac)
            Else
                'This is a replace.
                If nSelected <> -1 Then
                    'potentially the simplest case.  The controlling list entry hasn't changed since it was last viewed
                    cbAC.Items(nSelected) = ac
                    nIndex = nSelected          'cross-the-fly cruise displays need this property
                End If
            End If
            ' A larger highest refno can add a digit to the padding in ACListItem.ToString. For
            ' example, going from 99 to 100 changes the width, so every entry is re-rendered.
            If ac.RefNo > nACHighestRefNo Then
                nACHighestRefNo = ac.RefNo
                RefreshList_AC()
            End If
            bACListChanged = True
        Else
            'presence of a fail condition
            nIndex = -1
        End If
ExitProc:
        ' A caller passing Nothing for sMsg gets no message back, and sMsg stays Nothing.
        If sMsg IsNot Nothing Then
            sMsg = ss
        End If
        Return nIndex
    End Function

    Friend Function RefreshList_AC(ByVal nACList As Integer) As Integer
        'Will refresh the current list to reflect any changes to the composition of the title in the AC list
        Dim s As String
        If nACList = -1 Then
            nACList = cbAC.SelectedIndex
        End If
        If (nACList >= 0) AndAlso (nACList < cbAC.Items.Count) Then
            s = cbAC.Items(nACList).ToString
        Else
            ' "*" stands in when there is no valid selection to restore.
            s = "*"
        End If

        ' Turning Sorted off and on again forces a re-sort. The selection is then restored by
        ' finding the text recorded before the sort.
        cbAC.Sorted = False
        cbAC.Sorted = True

        'Highlight the list entry that refers to the aircraft currently being displayed in maint form
        If nACList <> -1 Then
            ' FindString matches by prefix and returns the first item whose text starts with s.
            nACList = cbAC.FindString(s)
            cbAC.SelectedIndex = nACList
        End If

        Return nACList
    End Function

    Private Function ExtractACRefNo(ByVal sRefNo As String) As Integer
        If sRefNo.StartsWith("AC#", StringComparison.InvariantCultureIgnoreCase) Then
            ' The appended space keeps Substring(3) valid when the text is exactly "AC#".
            sRefNo = (sRefNo & " ").Substring(3).Trim
        Else
            sRefNo = sRefNo.Trim
        End If
        Return Val(sRefNo)
    End Function

    Private Sub DeleteListItemByIndex_AC(ByVal nACList As Integer)
        'Removes list item nACList from the list.
        'Does nothing if nACList is an invalid index
        If (nACList < 0) OrElse (nACList >= cbAC.Items.Count) Then Exit Sub
        cbAC.Items.RemoveAt(nACList)
    End Sub

    'Deletes list item whose refno is nRefNo. Does nothing if this doesn't exist
    Private Sub DeleteListItemByRefNo_AC(ByVal nRefNo As Integer)
        Dim i As Integer

        For i = 0 To cbAC.Items.Count - 1
            If CType(cbAC.Items(i), ACListItem).RefNo = nRefNo Then
                cbAC.Items.RemoveAt(i)
                Exit For
            End If
        Next i
    End Sub

    'Removes all entries in the ac list whose refnos are or aren't in the input list of refnos, depending upon bInList
    Friend Sub DeleteListItemByList_AC(ByRef listAC As List(Of Integer), ByVal bInList As Boolean)
        Dim i As Integer
        Dim ac As ACListItem
        ' The loop walks backwards so that RemoveAt does not shift the indices still to be
        ' visited.
        For i = cbAC.Items.Count - 1 To 0 Step -1
            ac = cbAC.Items(i)
            ' BinarySearch requires listAC to be sorted ascending. With bInList True the refnos
            ' found in the list are removed; with False the refnos not found are removed.
            If bInList Xor (listAC.BinarySearch(ac.RefNo) < 0) Then
                cbAC.Items.RemoveAt(i)
            End If
        Next i
    End Sub

    Private Sub DeleteSelectedListItem_AC()
        Dim nRefNo As Integer

        nRefNo = GetSelectedRefNo_AC()
        If nRefNo = -1 Then
            MsgBox("No aircraft is currently selected")
        Else
            If MsgBox("Please confirm AC#" & nRefNo & " is to be deleted", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                DeleteListItemByRefNo_AC(nRefNo)
                ListChanged_AC(1)
            End If
        End If
    End Sub

    Public Function GetRefNoByIndex_AC(ByVal nIndex As Integer) As Integer
        If (nIndex >= 0) AndAlso (nIndex < cbAC.Items.Count) Then
            Return CType(cbAC.Items(nIndex), ACListItem).RefNo
        Else
            Return -1
        End If
    End Function

    Public Function GetSelectedRefNo_AC() As Integer
        Dim i As Integer = cbAC.SelectedIndex
        If i <> -1 Then
            Return CType(cbAC.Items(i), ACListItem).RefNo
        End If
        Return -1
    End Function

    Friend Sub SwapACRefNo(ByVal sOld As String, ByVal sNew As String)
        Dim nOld As Integer
        Dim nNew As Integer
        Dim nCount As Integer = 0
        Dim fp As FPListItem
        Dim i As Integer

        nOld = Val(sOld)
        nNew = Val(sNew)

        For i = 0 To lbFP.Items.Count - 1
            fp = CType(lbFP.Items(i), FPListItem)
            If fp.ACRefNo = nOld Then

                'We cant just change FPListItem.ACRefNo because the list
                'index could change if the list is sorted.  We remove and
                'then re-add the item to avoid all of possible references
                'to the ac by list index
                'The compexities of rehighlighting the list entry being
                'viewed in maintform is dealt with by setting
                'lbFP.Items(i) = lbFP.Items(i).  
                'We dont actually need to ever sort the list so long as
                'the list is scrolled as appropriate
                fp.ACRefNo = nNew
                ' Reassigning the item refreshes its displayed text after ACRefNo has changed.
                lbFP.Items(i) = fp
                nCount = nCount + 1
            End If
        Next i
        MsgBox(nCount & " other replacements made.")
    End Sub

    Private Sub ClearListSelection_AC()
        cbAC.SelectedIndex = -1
        cbAC.Text = ""
    End Sub

    Private Sub SetListTextBoxText_AC(ByVal sText As String)
        ' Text set here stays red until the dropdown is opened.
        cbAC.ForeColor = Color.Red
        cbAC.Text = sText
    End Sub

    Public Sub cbAC_Dropdown(ByVal sender As Object, ByVal e As EventArgs) Handles cbAC.DropDown
        cbAC.ForeColor = Color.Black
    End Sub

    Public Function GetNextACRefNo() As Integer
        Return nACHighestRefNo + 1
    End Function

    Private Sub RefreshList_AC()
        Dim i As Integer
        For i = 0 To cbAC.Items.Count - 1
            cbAC.Items(i) = cbAC.Items(i)
        Next i
    End Sub

    Public Sub ListChanged_AC(ByVal nUpdated As Integer)
        If nUpdated <> 0 Then
            ' A positive value marks the list as changed and a negative one clears the mark. Zero
            ' only refreshes the label.
            bACListChanged = nUpdated > 0
        End If
        lblACListChanged.Visible = bACListChanged
    End Sub

#End Region

#Region "Timezone selection"

    Private Sub TimeZoneChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
   rbSumTime.CheckedChanged, rbStdTime.CheckedChanged, chkLocalTime.CheckedChanged, cbTimeZone.SelectedIndexChanged

        Dim bLocalTime As Boolean

        bLocalTime = chkLocalTime.Checked

        rbStdTime.Enabled = bLocalTime
        rbSumTime.Enabled = bLocalTime
        ' The time zone list can only be used while times are shown in UTC.
        cbTimeZone.Enabled = Not bLocalTime


        If sender IsNot cbTimeZone Then
            If sender Is chkLocalTime Then
                If bLocalTime Then
                    Dim ss As String = ""

                    ' The warning only informs the user; local time is still switched on.
                    If UnknownLocalTimeInList_AP() Then
                        ss = "refer to one or more airports that are not known to the system or for which the time zone cannot be determined"
                    ElseIf AnySub24HrFPs() Then
                        ss = "use a sub-24hr repeat period"
                    End If
                    If ss <> "" Then
                        MsgBox("One or more flight plans in the Flight Plan List " & ss & ".  You will not be able to edit these flight plans using local time.")
                    End If

                    ' Entering local time always leaves one of standard or summer time checked,
                    ' with standard as the default.
                    If Not rbSumTime.Checked Then
                        rbStdTime.Checked = True
                    End If
                End If
            Else
                ' A radio button change fires for both the button being unchecked and the one
                ' being checked. Only the checked one falls through, so RefreshAll runs once.
                Dim rb As RadioButton = CType(sender, RadioButton)
                bLocalTime = rb.Checked
                If Not bLocalTime Then
                    Exit Sub
                End If
                ' A change to a disabled button does not refresh the lists.
                If Not rb.Enabled Then
                    Exit Sub
                End If
            End If
        End If
        RefreshAll()

    End Sub

    Private Sub EnableTimeZoneSelection()

        ' Local time can be chosen only when every entry checked by UnknownLocalTimeInList_LG has
        ' a known offset.
        chkLocalTime.Enabled = Not UnknownLocalTimeInList_LG()
        Dim bLocalTime As Boolean = (chkLocalTime.Enabled) AndAlso (chkLocalTime.Checked)

        rbStdTime.Enabled = bLocalTime
        rbSumTime.Enabled = bLocalTime
        cbTimeZone.Enabled = Not chkLocalTime.Checked


    End Sub
#End Region

    'String comparer.  Allows us to sort a string array using a StringComparision (used for Title sorting in aircraft combobox)
    Public Class AsciiCompare
        Implements IComparer(Of String)
        Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
            ' Titles are compared without regard to case, using the invariant culture.
            Return String.Compare(x & " ", y & " ", StringComparison.InvariantCultureIgnoreCase)
        End Function
    End Class

End Class

Public Class APListItem
    Public ICAO As String = ""
    Public IATA As String = ""
    Public City As String = ""
    Public HasUTCOffset As Boolean = False
    Public UTCOffset_Std As Integer = 0
    Public UTCOffset_Sum As Integer = 0
    Public Latitude As Double = 0
    Public Longitude As Double = 0
    Public Elevation As Double = 0
    Public PositionKnown As Boolean = False
    Public Flag_FS9 As String = ""
    Public Flag_FSX As String = ""
    Public NoAsk As Boolean = False
    Public Valid As Boolean = False

    Public Overrides Function ToString() As String
        Dim sICAOIATA As String
        Dim nUTCOffset As Single
        Dim sUTCOffset As String = ""

        'Create the standard display format name
        If AIFP.bUseIATA Then
            If IATA <> "" Then
                sICAOIATA = IATA
            Else
                ' A missing IATA code falls back to the ICAO code prefixed with "*".
                sICAOIATA = "*" & ICAO
            End If
        Else
            sICAOIATA = ICAO
        End If

        If City <> "" Then
            sICAOIATA = sICAOIATA & " (" & City & ")"
        End If

        'See whether we've got to add the local time string
        If AIFP.chkLocalTime.Checked AndAlso HasUTCOffset Then
            If AIFP.rbStdTime.Checked Then
                nUTCOffset = UTCOffset_Std
            Else
                nUTCOffset = UTCOffset_Sum
            End If
            ' A zero offset shows as "[UTC]" with no sign or number.
            If nUTCOffset <> 0 Then
                If nUTCOffset > 0 Then
                    sUTCOffset = "+"
                End If
                ' Offsets are held in minutes and shown in hours. For example, 330 shows as "+5.5"
                ' and -300 as "-5".
                sUTCOffset = sUTCOffset & Format(nUTCOffset / 60, "#0.##")
            End If
            sUTCOffset = " - [UTC" & sUTCOffset & "]"
        End If
        Return sICAOIATA & sUTCOffset
    End Function
End Class

Public Class ACListItem
    Public RefNo As Integer = 0
    Public Title As String = ""
    Public Cruise As Integer = 0
    Public Valid As Boolean = False

    Public Overrides Function ToString() As String
        Dim s As String
        Dim reflen As Integer
        Dim padlen As Integer
        If AIFP.rbRefNo.Checked Then
            s = RefNo
            reflen = s.Length
            padlen = AIFP.nACHighestRefNo.ToString.Length - reflen
            If padlen > 0 Then
                ' Each missing digit adds two spaces. With a highest refno of 1234, RefNo 5 has
                ' padlen 3 and is padded to width 7.
                s = s.PadLeft(padlen + padlen + reflen, " "c)
            End If
            Return s & " - " & Title & " (" & Cruise & " kts)"
        Else
            Return Title & " (AC#" & RefNo & " - " & Cruise & " kts)"
        End If
    End Function
End Class
End Namespace
