Namespace AI_Flight_Planner
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    Private bACListChanged As Boolean

    Friend WithEvents cbAC As System.Windows.Forms.ComboBox
    Friend WithEvents lbFP As System.Windows.Forms.ListBox
    Friend WithEvents cbTimeZone As System.Windows.Forms.ComboBox

    'AC list management functions below
    Private Sub DeleteListItemByRefNo_AC(ByVal nRefNo As Integer)
        Dim a As Integer

        For a = 0 To cbAC.Items.Count - 1
            ' Only the first item with this RefNo is removed.
            If DirectCast(cbAC.Items(a), ACListItem).RefNo = nRefNo Then
                Call cbAC.Items.RemoveAt(a)
                Return
            End If
        Next a
    End Sub

    Private Sub DeleteListItemByList_AC(ByRef listAC As List(Of Integer), ByVal bNot As Boolean)
        Dim nFound As Integer
        Dim a As Integer = 0

        ' The index only advances when nothing was removed, because RemoveAt shifts the next item
        ' into slot a.
        Do Until a >= cbAC.Items.Count
            ' BinarySearch requires listAC to be sorted ascending, or matches can be missed. When
            ' bNot is True, items NOT in listAC are removed; when False, items in listAC are
            ' removed.
            nFound = listAC.BinarySearch(DirectCast(cbAC.Items(a), ACListItem).RefNo)

            If ((bNot AndAlso nFound < 0) Or (Not bNot AndAlso nFound >= 0)) Then
                Call cbAC.Items.RemoveAt(a)
            Else
                a += 1
            End If
        Loop
    End Sub

    Public Function GetRefNoByIndex_AC(ByVal nIndex As Integer) As Integer
        If nIndex >= 0 AndAlso nIndex < cbAC.Items.Count Then Return DirectCast(cbAC.Items(nIndex), ACListItem).RefNo
        Return -1
    End Function

    Public Function GetSelectedRefNo_AC() As Integer
        Dim nIndex As Integer

        nIndex = cbAC.SelectedIndex
        If nIndex <> -1 Then Return DirectCast(cbAC.Items(nIndex), ACListItem).RefNo
        Return -1
    End Function

    Friend Sub SwapACRefNo(ByVal sOld As String, ByVal sNew As String)
        Dim a As Integer
        Dim nCount As Integer = 0
        Dim nOldRefNo As Integer
        Dim nNewRefNo As Integer
        Dim LI_FP As FPListItem

        ' Val reads the leading number of each string, so non-numeric text becomes 0.
        nOldRefNo = CInt(Val(sOld))
        nNewRefNo = CInt(Val(sNew))

        For a = 0 To lbFP.Items.Count - 1
            LI_FP = DirectCast(lbFP.Items(a), FPListItem)

            If LI_FP.ACRefNo = nOldRefNo Then
                LI_FP.ACRefNo = nNewRefNo
                ' Re-assigning the item makes the ListBox call ToString again and show the new
                ' reference number.
                lbFP.Items(a) = LI_FP
                nCount += 1
            End If
        Next a

        MsgBox(nCount & " other replacements made.")
    End Sub

    Public Function GetSelectedCruiseSpeed_AC() As Integer
        Dim nIndex As Integer

        nIndex = cbAC.SelectedIndex
        If nIndex <> -1 Then Return DirectCast(cbAC.Items(nIndex), ACListItem).Cruise
        Return 0
    End Function

    Public Function GetCruiseSpeedByRefNo_AC(ByVal nRefNo As Integer) As Integer
        Dim nIndex As Integer

        nIndex = GetListIndexByRefNo_AC(nRefNo)
        If nIndex <> -1 Then Return DirectCast(cbAC.Items(nIndex), ACListItem).Cruise
        Return 0
    End Function

    Public Function GetTitleByIndex_AC(ByVal nIndex As Integer) As String
        'can return "" if index = -1 or aircraft not in list or aircraft in list
        'has unknown title ("?") or title blank ("")
        If nIndex <> -1 Then Return DirectCast(cbAC.Items(nIndex), ACListItem).Title
        Return ""
    End Function

    Public Function GetSelectedTitle_AC() As String
        'can return "" if no aircraft selected or aircraft in list has unknown
        'title ("?") or title blank ("")
        Return GetTitleByIndex_AC(cbAC.SelectedIndex)
    End Function

    Private Sub ClearListSelection_AC()
        cbAC.SelectedIndex = -1
        cbAC.Text = ""
    End Sub

    Private Sub SetListTextBoxText_AC(ByVal sText As String)
        ' The red text shows typed or set text that is not a list entry. cbAC_Dropdown turns it
        ' back to black.
        cbAC.ForeColor = Color.Red
        cbAC.Text = sText
    End Sub

    Public Sub cbAC_Dropdown(ByVal sender As Object, ByVal e As EventArgs)
        cbAC.ForeColor = Color.Black
    End Sub

    Public Function GetNextACRefNo() As Integer
        ' This does not raise nACHighestRefNo. Two calls return the same number unless the caller
        ' stores the new highest value in between.
        Return nACHighestRefNo + 1
    End Function

    Private Sub RefreshList_AC()
        Dim a As Integer

        'kludge - refresh listbox items
        For a = 0 To cbAC.Items.Count - 1
            ' Re-assigning each item forces the ComboBox to redraw its text. ToString output
            ' depends on rbRefNo and other form settings that may have changed.
            cbAC.Items(a) = cbAC.Items(a)
        Next a
    End Sub

    Public Sub ListChanged_AC(ByVal nUpdated As Integer)
        'if nUpdated = 0 then don't change value of bACListChanged
        'if nUpdated <> 0, then set bACListChanged True if nUpdated > 0
        'if nUpdated <> 0, then set bACListChanged False if nUpdated <= 0
        If nUpdated <> 0 Then bACListChanged = (nUpdated > 0)
        lblACListChanged.Visible = bACListChanged
    End Sub

    ''' <summary>
    ''' This one handler serves four controls. Each branch either jumps to RefreshAll or returns
    ''' early, so the display is rebuilt at most once per event.
    ''' </summary>
    Private Sub TimeZoneChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSumTime.CheckedChanged, rbStdTime.CheckedChanged, cbTimeZone.SelectedIndexChanged, chkLocalTime.CheckedChanged
        Dim bEnable As Boolean

        bEnable = chkLocalTime.Checked

        rbStdTime.Enabled = bEnable
        rbSumTime.Enabled = bEnable
        cbTimeZone.Enabled = Not bEnable

        ' Picking a fixed time zone only needs a redraw. The enable states above already follow
        ' chkLocalTime.
        If sender Is cbTimeZone Then GoTo RefreshDisplays

        If sender Is chkLocalTime Then
            If bEnable Then
                Dim sMsg As String = ""

                If UnknownLocalTimeInList_AP() Then
                    sMsg = "refer to one or more airports that are not known to the system or for which the time zone cannot be determined"
                ElseIf AnySub24HrFPs() Then
                    sMsg = "use a sub-24hr repeat period"
                End If

                If sMsg <> "" Then MsgBox("One or more flight plans in the Flight Plan List " & sMsg & ".  You will not be able to edit these flight plans using local time.")

                ' Keeps exactly one of standard or summer time selected once local time is on,
                ' because the list items read rbStdTime to choose the offset.
                If Not rbSumTime.Checked Then rbStdTime.Checked = True
            End If

            bEnable = True
            GoTo RefreshDisplays
        End If

        Dim rb As RadioButton

        ' Only the two radio buttons reach this point. The other senders have already jumped or
        ' returned.
        rb = DirectCast(sender, RadioButton)
        bEnable = rb.Checked
        If Not rb.Enabled Then Return 'exit on event because another control was changed

        ' Switching radios raises CheckedChanged for both of them. Ignoring the one being
        ' unchecked avoids a second RefreshAll.
        If Not bEnable Then Return 'exit on event if item now unchecked or disabled

RefreshDisplays:
        RefreshAll()
    End Sub

    ''' <summary>
    ''' Searches listUTCOffsets, which must be sorted ascending, for the entry that matches country,
    ''' region and city. Each entry has exactly five "|"-separated fields: country, region, city,
    ''' standard offset, summer offset. It returns the index of the last entry looked at, or -1 for
    ''' an empty list, and fills sStdTime and sDSTTime only when an entry prefix-matched.
    ''' </summary>
    Public Function GetLocalTime(ByVal sCountry As String, ByVal sRegion As String, ByVal sCity As String, ByRef sStdTime As String, ByRef sDSTTime As String) As Integer
        Dim sCurr As String
        Dim sTimeZone As String = ""
        Dim bIncrement As Boolean = False
        Dim nCt As Integer = 0
        Dim a As Integer = 0
        Dim sTest As String

        sStdTime = ""
        sDSTTime = ""

        ' A trailing "|" makes StartsWith and the comparisons stop at a field boundary. For
        ' example, "Washington|" is not a prefix of "Washington DC|".
        sCountry = sCountry & "|"
        sRegion = sRegion & "|"
        sCity = sCity & "|"
        sTest = sCountry

        ' sTimeZone starts as "", so the first pass always takes the bIncrement branch before any
        ' entry is compared.
        Do Until a >= listUTCOffsets.Count - 1
            'check start by country then region then city
            If bIncrement Then
                a += 1
                sTimeZone = listUTCOffsets(a)
                bIncrement = False
            End If

            ' Entries that sort below the current test key are skipped. This only works if the
            ' list order agrees with the > and < used here.
            If sTimeZone > sTest Then
                Dim TZ() As String = Split(sTimeZone, "|")
                Dim sCtryCity As String

                If TZ.GetUpperBound(0) <> 4 Then
                    MsgBox("""Timezone.dat"" appears to be corrupt at " & nCt)
                    Exit Do
                End If

                If sTimeZone.StartsWith(sTest) Then
                    'the time zone has RAW and SUM components
                    'if the SUM component is not blank then it is used for summer time
                    sStdTime = TZ(3)
                    ' The summer value falls back to the standard value when the fifth field is
                    ' blank, so both outputs are set together.
                    sDSTTime = TZ(3)
                    If TZ(4) <> "" Then sDSTTime = TZ(4)

                    If sTest = sCountry Then
                        'then check to see if the local region is - or not - or in this time zone
                        'if - then look for city listed first under next region
                        'if not then look for city listed under any region (next or the same)
                        If sTimeZone.StartsWith(sCountry & "-|") Then
                            sTest &= "-|" & sCity
                        Else
                            sTest &= sRegion
                        End If
                    ElseIf sTest = sCountry & sRegion Then
                        'look for the city under the region matching the current leg
                        sTest &= sCity
                    Else
                        'else if the test was the region matched with the next city
                        'which failed, then one of these things happened:
                        '1. we were looking to see if the leg's city is listed
                        '   under the next region
                        '2. we are now looking to see if the leg's city is NOT
                        '   listed under any region OR we have already gone through
                        '   every possible region
                        Exit Do
                    End If
                Else
                    'this time zone is not a match
                    'check to see if the leg's city is in the next time zone
                    'as the first listed item
                    If sTest = sCountry & "-|" & sCity Then
                        'stop first city check after we find an equivalent
                        'listed region that the aircraft is currently in
                        If sRegion = "-" Then GoTo NotMatch

                        'now stop region check after we loop through all regions
                        'as we find out that the city is not listed under the currently
                        'listed region
                        If sRegion = "-|" Then Exit Do

                        ' The check without a region failed, so the loop retries with the leg's
                        ' real region.
                        sTest = sCountry & sRegion
                    Else 'it is not necessary to check whether the region is equivalent
                        'to the currently listed region as this was done in the first
                        'step (immediate TZ is a match and is exact)
NotMatch:
                        'then check whether the country for this time zone is in alphabetical
                        'order before or after the country for the leg

                        If TZ(0) > sCountry Then
                            'country is after the leg's; stop searching
                            Exit Do
                        ElseIf (TZ(0) & "|") < sCountry Then
                            'stop this time zone; iterate to next time zone
                            bIncrement = True
                        Else
                            'the countries are equivalent; so check regions
                            'that do not exactly match (use "|" delimiter
                            'to avoid matching subnational regions with the
                            'same prefix - such as Washington DC and Washington)

                            If (TZ(1) & "|") > sRegion Then
                                'stop the search
                                Exit Do
                            ElseIf (TZ(1) & "|") < sRegion Then
                                'stop this time zone; iterate to next time zone
                                bIncrement = True
                            Else
                                'regions are equivalent; so check cities
                                'that do not exactly match (uses "|" delimiter
                                'for the same reason as above).

                                sCtryCity = TZ(2) & "|"
                                If sCtryCity > sCity Then
                                    sCurr = sCountry & sRegion & sCity

                                    ' Re-testing the same key would match nothing new and loop
                                    ' forever, so the search ends here.
                                    If sTest = sCurr Then
                                        'do not iterate to the next time zone (if we did,
                                        'we would get an infinite loop because the sub-loop
                                        'looks for the same time zone only because it was not
                                        'able to match the leg city to any city in this time
                                        'zone
                                        Exit Do
                                    End If

                                    'iterate the sub-check to the next time zone
                                    'to see if it includes the same city as this one
                                    sTest = sCurr
                                Else
                                    'stop this time zone; iterate to next time zone
                                    bIncrement = True
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                'if the time zone is less than "country", then iterate to the
                'next time zone in the list
                bIncrement = True
            End If
        Loop

        ' With an empty list the loop never runs, and this turns the starting 0 into the "not
        ' found" value.
        If a >= listUTCOffsets.Count Then a = -1

        Return a
    End Function

    Private Sub EnableTimeZoneSelection()
        'turn off ability to choose local time because some Orig. and/or Dest.
        'were not exactly matched or matched at all to any time zone in the table
        'user must instead choose time for each place by selecting a time zone
        'from the Time Zone combobox
        chkLocalTime.Enabled = Not UnknownLocalTimeInList_LG()
        ' The radio buttons only stay enabled while local time is both available and chosen. The
        ' combobox follows the checkbox's checked state alone.
        Dim bEnable As Boolean = chkLocalTime.Enabled AndAlso chkLocalTime.Checked
        rbStdTime.Enabled = bEnable
        rbSumTime.Enabled = bEnable
        cbTimeZone.Enabled = Not chkLocalTime.Checked
    End Sub

    Friend Function Treeview_Populate_DirectoryTree(ByRef tv As TreeView) As Boolean
        Try
            Dim x As IO.DriveInfo
            Dim tvn As TreeNode

            For Each x In IO.DriveInfo.GetDrives
                ' Drive names such as "C:\" are stored as "C:". TreeView_GetPath then adds the "\"
                ' separators itself.
                tvn = tv.Nodes.Add(x.Name.Substring(0, x.Name.Length - 1))
                ' This empty child is a placeholder, so the node shows an expand button.
                ' TreeView_AfterExpand_DirectoryTree replaces it and also uses it to recognise a
                ' node that has not been filled yet.
                tvn.Nodes.Add("")
            Next x

            Return True
        Catch ex As Exception
            MsgBox("Unable to populate the directory tree." & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

    Friend Function TreeView_GetPath(ByVal tvn As TreeNode) As String
        Dim sPath As String = tvn.Text

        Do Until tvn.Parent Is Nothing
            sPath = tvn.Parent.Text & "\" & sPath
            tvn = tvn.Parent
        Loop

        Return sPath
    End Function

    Friend Function TreeView_AnyNodesChecked(ByVal rootNode As TreeNode) As Boolean
        If rootNode.Checked Then Return True
        For Each childNode As TreeNode In rootNode.Nodes
            If TreeView_AnyNodesChecked(childNode) Then Return True
        Next childNode
        Return False
    End Function

    Friend Sub TreeView_AfterCheck(ByRef tvnNode As TreeNode)
        Dim bChecked As Boolean
        Dim tvn As TreeNode = Nothing

        ' Unchecking a child leaves its parent checked only if all siblings are still checked.
        ' Since this node itself is now unchecked, the parent always ends up unchecked.
        If Not tvnNode.Checked AndAlso Not tvnNode.Parent Is Nothing Then
            bChecked = False
            tvn = tvnNode.Parent.FirstNode
            Do Until tvn Is Nothing
                bChecked = tvn.Checked
                If Not bChecked Then Exit Do
                tvn = tvn.NextNode
            Loop
            tvnNode.Parent.Checked = bChecked
        End If

        tvn = tvnNode.FirstNode
        ' The new state is pushed down to children, except under an unexpanded node whose only
        ' child is the "" placeholder.
        If Not tvn Is Nothing AndAlso tvn.Text <> "" Then
            Do
                tvn.Checked = tvnNode.Checked
                tvn = tvn.NextNode
            Loop While Not tvn Is Nothing
        End If
    End Sub

    Friend Function TreeView_AfterExpand_DirectoryTree(ByRef tvn As TreeNode, ByRef callProcess_Dir As ProcessExpandedNode_Dir, ByRef callProcess_File As ProcessExpandedNode_File) As Boolean
        Try
            Dim sDir As String
            Dim tvnNew As TreeNode
            Dim nExpand As Integer

            ' Only nodes that still hold the placeholder are filled. The placeholder is removed
            ' first, so a later expand will not list the folder again.
            If Not tvn.FirstNode Is Nothing AndAlso tvn.FirstNode.Text = "" Then
                tvn.FirstNode.Remove()

                sDir = TreeView_GetPath(tvn)
                ' A bare "C:" would mean the current folder on that drive, so a drive root gets
                ' its trailing "\".
                If sDir.Length = 2 Then sDir &= "\"

                Try
                    For Each tvnChild As String In My.Computer.FileSystem.GetDirectories(sDir)
                        'only show a folder to the user if that folder is not hidden
                        'do not check if the user has rights to view the folder though
                        If (My.Computer.FileSystem.GetDirectoryInfo(tvnChild).Attributes And (IO.FileAttributes.Hidden Or IO.FileAttributes.System)) <> 0 Then Continue For

                        If Not callProcess_Dir Is Nothing Then
                            ' The callback decides per folder: 0 hides it, a positive value adds
                            ' it with a placeholder so it can be expanded, and a negative value
                            ' adds it as a leaf.
                            nExpand = callProcess_Dir(tvnChild)
                            If nExpand <> 0 Then
                                tvnNew = tvn.Nodes.Add(GetLastElement(tvnChild))
                                If nExpand > 0 Then tvnNew.Nodes.Add("")
                            End If
                        End If
                    Next tvnChild

                    ' Only top-level *.bgl files are listed. Each one is shown only if
                    ' callProcess_File returns True.
                    For Each tvnChild As String In My.Computer.FileSystem.GetFiles(sDir, FileIO.SearchOption.SearchTopLevelOnly, "*.bgl")
                        If Not callProcess_File Is Nothing AndAlso callProcess_File(tvnChild) Then tvn.Nodes.Add(GetLastElement(tvnChild))
                    Next tvnChild
                Catch ex As UnauthorizedAccessException
                End Try
            End If

            Return True
        Catch ex As Exception
            MsgBox("Unable to populate the directory/file tree." & vbCrLf & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Walks the tree depth-first from tvn and hands each checked node to callProcess without
    ''' descending into it. It returns False when callProcess returns False or when the walk runs
    ''' past the last node.
    ''' </summary>
    Friend Function TreeView_GetCheckedNodes(ByRef tvn As TreeNode, ByRef callProcess As ProcessCheckedNode) As Boolean
        Dim tvnNext As TreeNode

        If tvn Is Nothing Then Return False

        If tvn.Checked Then
            If Not callProcess(tvn) Then Return False
            tvnNext = tvn.NextNode
        ElseIf tvn.FirstNode Is Nothing Then
            tvnNext = tvn.NextNode
        Else
            tvnNext = tvn.FirstNode
        End If

        ' When there is no next node at this level, the walk climbs to the first ancestor that has
        ' a next sibling.
        Do Until tvnNext IsNot Nothing
            tvn = tvn.Parent
            If tvn Is Nothing Then Return False

            tvnNext = tvn.NextNode
        Loop

        ' Each visited node adds one level of recursion, so stack depth grows with the number of
        ' nodes walked.
        Call TreeView_GetCheckedNodes(tvnNext, callProcess)
        Return True
    End Function

    Private Sub mnuFile_Click_1(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Public Delegate Function ProcessCheckedNode(ByRef tvnNode As TreeNode) As Boolean
    Public Delegate Function ProcessExpandedNode_Dir(ByVal sPath As String) As Integer
    Public Delegate Function ProcessExpandedNode_File(ByVal sPath As String) As Boolean
    Public Delegate Function CheckFileName(ByVal sFile As String) As String

    Public Class AsciiCompare : Implements IComparer(Of String)
        Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
            ' the standard comparison of strings in .NET uses culture-specific
            ' values, and not just ASCII values.  Thus, the queue would order
            ' things like "-" and "." with the letters (e.g.- "A", "B", etc)
            ' when these characters are typically less than ASCII character "A".
            ' Thus, for sorting, we have to use this odd comparison method.

            Return String.Compare(x, y, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    Public Class DDE
        Public Dist As Integer = 0
        Public Duration As Integer = 0
        Public ETA As Integer = 0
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
    Public Elevation As Integer = 0
    Public PositionKnown As Boolean = False
    Public Flag_FS9 As String = ""
    Public Flag_FSX As String = ""
    Public NoAsk As Boolean = False
    Public Valid As Boolean = False

    Public Overrides Function ToString() As String
        Dim sICAO As String
        Dim sRet As String

        ' These reads use the default FlightPlanner form instance. The text therefore depends on
        ' the state of that form's controls.
        If FlightPlanner.chkIATA.Checked Then
            'show the IATA code for the airport if it is available
            sICAO = IATA
            ' The "*" marks an ICAO code shown because no IATA code is known.
            If sICAO = "" Then sICAO = "*" & ICAO
        Else
            sICAO = ICAO
        End If

        sRet = sICAO
        If City <> "" Then sRet &= " (" & City & ")"

        'show the time zone offset if it is known
        Dim sUTC As String = ""
        Dim nOffset As Single

        If FlightPlanner.chkLocalTime.Checked AndAlso HasUTCOffset Then
            If FlightPlanner.rbStdTime.Checked Then
                nOffset = UTCOffset_Std
            Else
                nOffset = UTCOffset_Sum
            End If
            If nOffset <> 0 Then
                If nOffset > 0 Then sUTC = "+"
                ' Offsets are in minutes. For example, 330 shows as "+5.5", -300 as "-5", and 0 as
                ' just "[UTC]".
                sUTC &= Format(nOffset / 60, "#0.##")
            End If
            sUTC = " - [UTC" & sUTC & "]"
        End If

        Return sRet & sUTC
    End Function
End Class

Public Class ACListItem
    Public RefNo As Integer = 0
    Public Title As String = ""
    Public Cruise As Integer = 0
    Public Valid As Boolean = False
    Public Shared fSortByTitle As Boolean = False

    Public Overrides Function ToString() As String
        Dim sRet() As String
        Dim sSort As String
        Dim nLen As Integer
        Dim nDif As Integer

        If FlightPlanner.rbRefNo.Checked Then
            'SORT BY REFERENCE NUMBER

            sSort = CStr(RefNo)
            nLen = sSort.Length
            nDif = CStr(FlightPlanner.nACHighestRefNo).Length - nLen
            ' Short reference numbers are left-padded with twice the missing digit count. For
            ' example, with a highest number of 1234, RefNo 7 gets nDif 3 and is padded to 7
            ' characters.
            If nDif > 0 Then sSort = sSort.PadLeft(nDif + nDif + nLen, CChar(" "))

            'display string is REF # then title
            sRet = {sSort, " - ", Title, " (", CStr(Cruise), " kts)"}
        Else
            'SORT BY AIRCRAFT TITLE

            'display string is title then ref #
            sRet = {Title, " (AC#", CStr(RefNo), " - ", CStr(Cruise), " kts)"}
        End If

        Return String.Concat(sRet)
    End Function
End Class

Public Class LGListItem
    Public Orig_ICAO As String = ""
    Public Orig_HasUTCOffset As Boolean = False
    Public Orig_UTCOffset_Std As Integer = 0
    Public Orig_UTCOffset_Sum As Integer = 0
    Public DepTime As Integer = 0
    Public Dest_ICAO As String = ""
    Public Dest_IATA As String = ""
    Public Dest_HasUTCOffset As Boolean = False
    Public Dest_UTCOffset_Std As Integer = 0
    Public Dest_UTCOffset_Sum As Integer = 0
    Public ArrTime As Integer = 0
    Public FN As Integer = 0
    Public TNG As Boolean = False
    Public Alt As Integer = 0
    Public UseFN As Integer = 0
    Public IsUserETA As Boolean = False
    ''' <summary>
    ''' DOW holds seven days, indices 0 to 6.
    ''' </summary>
    Public DOW(6) As Boolean
    Public Duration As Integer = 0

    Public Sub New()
        Dim a As Integer

        For a = 0 To UBound(DOW)
            DOW(a) = False
        Next a
    End Sub

    Public Overrides Function ToString() As String
        Dim sDstICAO As String              'destination ICAO
        Dim sTNG As String                  'touch and go
        Dim nRpt As Integer                 'repeat minutes
        Dim bIsWk As Boolean                'is weekly flight plan
        Dim sAlt As String = ""             'altitude
        Dim sUseFN As String = ""           'use of FN flag

        If Dest_ICAO <> "" Then
            If FlightPlanner.chkIATA.Checked Then
                'show the IATA code for the destination if it is available
                sDstICAO = Dest_IATA
                If sDstICAO = "" Then sDstICAO = "*" & Dest_ICAO
            Else
                sDstICAO = Dest_ICAO
            End If
        Else
            ' A leg without a destination shows as three spaces, and no times are formatted for
            ' it.
            Return "   "
        End If

        If TNG Then sTNG = "x" Else sTNG = ""

        ' Alt 0-9 gets four leading spaces, 10-98 gets two, and 99 or more gets none.
        If Alt <= 9 Then
            sAlt = "    "
        ElseIf Alt < 99 Then
            sAlt = "  "
        Else
            sAlt = ""
        End If
        sAlt &= Alt

        ' Negative UseFN shows no flag at all.
        If UseFN > 0 Then
            sUseFN = "F"
        ElseIf UseFN = 0 Then
            sUseFN = "R"
        End If

        bIsWk = (FlightPlanner.rbWeek.Checked AndAlso Not FlightPlanner.chkConsolidate.Checked)
        nRpt = FlightPlanner.GetRepeatFromChk()
        ' A repeat of 0 or less is shown with a one-day (1440 minute) period.
        If nRpt <= 0 Then nRpt = 1440

        'last part: if a repeating event (weekly) then display day of week(s)
        Return FlightPlanner.FormatTime(DepTime, 0, Orig_UTCOffset_Std, Orig_UTCOffset_Sum, nRpt, bIsWk) & vbTab & _
                sDstICAO & vbTab & _
                FlightPlanner.FormatTime(DepTime, Duration, Dest_UTCOffset_Std, Dest_UTCOffset_Sum, nRpt, False) & vbTab & _
                FN & vbTab & sTNG & vbTab & sAlt & vbTab & sUseFN & _
                FlightPlanner.FormatDOW(DepTime, 0, Orig_UTCOffset_Std, Orig_UTCOffset_Sum, nRpt, DOW)
    End Function
End Class

Public Class FPListItem
    Public ACRefNo As Integer = 0           'reference number or
    Public ACReg As String = ""             '"0" if "user select"
    Public Level As Integer = 0
    Public Repeat As Integer = 0
    Public IFR As Integer = 0             'IFR1/VFR0/VFR;time/IFR;time
    Public Legs As New List(Of FPListItem.Leg)
    Public Valid As Boolean = False
    Public Cruise As Double

    Public Overrides Function ToString() As String
        Dim sAC As String
        Dim bIsWk As Boolean
        Dim sLI As String = ""
        Dim sICAO As String

        If ACRefNo <> -1 Then
            Dim nLegs As Integer
            Dim nCtr As Integer
            Dim LI_LG As FPListItem.Leg
            Dim nDistSTD As Integer, nDistSUM As Integer

            sAC = "AC#" & ACRefNo & ","
            sICAO = ACReg
            If sICAO = "0" Then sICAO = ""
            sAC &= sICAO & "," & Level & "%,"

            ' 10080 minutes is one week. Any other repeat is shown in whole hours, so 1440 gives
            ' "24Hr" and 90 gives "1Hr".
            If Repeat = 10080 Then
                sAC &= "Week,"
                bIsWk = True
            Else
                sAC &= (Repeat \ 60) & "Hr,"
                bIsWk = False
            End If

            ' IFR values other than 0 or 1 add no flight-rule text.
            If IFR = 1 Then
                sAC &= "IFR"
            ElseIf IFR = 0 Then
                sAC &= "VFR"
            End If

            If Not Legs Is Nothing Then
                nLegs = Legs.Count
                If nLegs > 0 Then
                    ' The first departure uses the last leg's destination offsets, treating the
                    ' plan as a loop back to where it ended. After that, each leg departs from the
                    ' previous leg's destination.
                    nDistSTD = Legs(nLegs - 1).Dest_UTCOffset_Std
                    nDistSUM = Legs(nLegs - 1).Dest_UTCOffset_Sum

                    For nCtr = 0 To nLegs - 1
                        If Legs(nCtr).Dest_ICAO <> "" Then
                            LI_LG = Legs(nCtr)

                            ' -2500 marks an unset time, -1000 an unset altitude, and FN -1 an
                            ' unset number. Each of these shows as an empty field.
                            If LI_LG.DepTime <> -2500 Then
                                sLI = FlightPlanner.FormatTime(LI_LG.DepTime, 0, nDistSTD, nDistSUM, Me.Repeat, bIsWk) & ","
                            Else
                                sLI = ","
                            End If
                            If LI_LG.TNG Then sLI &= "TNG"
                            If LI_LG.ArrTime <> -2500 Then
                                sLI &= FlightPlanner.FormatTime(LI_LG.DepTime, LI_LG.Duration, LI_LG.Dest_UTCOffset_Std, LI_LG.Dest_UTCOffset_Sum, Me.Repeat, bIsWk) & ","
                            Else
                                sLI = ","
                            End If
                            If LI_LG.Alt <> -1000 Then
                                sLI &= LI_LG.Alt & ","
                            Else
                                sLI &= ","
                            End If
                            If LI_LG.UseFN = 1 Then
                                sLI &= "F,"
                            ElseIf LI_LG.UseFN = 0 Then
                                sLI &= "R,"
                            End If
                            If LI_LG.FN <> -1 Then
                                sLI &= LI_LG.FN & ","
                            Else
                                sLI &= ","
                            End If
                            sLI &= LI_LG.FN & ","
                            If FlightPlanner.chkIATA.Checked Then
                                'show the IATA code for the airport if it is available
                                sICAO = LI_LG.Dest_IATA
                                If sICAO = "" Then sICAO = "*" & LI_LG.Dest_ICAO
                            Else
                                sICAO = LI_LG.Dest_ICAO
                            End If
                            sLI &= sICAO

                            nDistSTD = LI_LG.Dest_UTCOffset_Std
                            nDistSUM = LI_LG.Dest_UTCOffset_Sum

                            sAC &= "," & sLI
                        End If
                    Next nCtr
                End If
            End If
        Else
            ' With ACRefNo -1, the line is ACReg as it stands.
            sAC = ACReg
        End If

        Return sAC
    End Function

    Public Class Leg
        Public DepTime As Integer
        Public Dest_ICAO As String = ""
        Public Dest_IATA As String = ""
        Public Duration As Integer = 0
        Public ArrTime As Integer = 0
        Public FN As Integer = 0
        Public TNG As Boolean = False
        Public Alt As Integer = 0
        Public UseFN As Integer = 0
        Public Dest_HasUTCOffset As Boolean = False
        Public Dest_UTCOffset_Std As Integer = 0
        Public Dest_UTCOffset_Sum As Integer = 0
    End Class
End Class

Public Class TimeZone
    Public Offset As Integer
    Public Description As String

    Public Sub New(ByVal nOffset As Integer, ByVal sDescription As String)
        Offset = nOffset
        Description = sDescription
    End Sub

    Public Overrides Function ToString() As String
        ' The description is what the time zone combobox displays.
        Return Description
    End Function
End Class

Public Class FindInFP
    Public Field As Integer
    Public Name As String

    Public Sub New(ByVal nField As Integer, ByRef sName As String)
        Field = nField
        Name = sName
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
End Namespace
