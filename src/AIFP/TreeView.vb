Imports System.IO

Namespace AIFP
Public Class TreeView

#Region "Delegates"
    ''' <summary>
    ''' The function fills aplist with one airport's fields, or returns False to end the scan. With
    ''' bNext True, nIndex is advanced before reading. Callers loop until False.
    ''' </summary>
    Public Delegate Function GetAirportData(ByRef aplist() As String, ByRef nIndex As Integer, ByRef bNext As Boolean) As Boolean
    ''' <summary>
    ''' Qualifier result: below 0 stops the listing or search, 0 means not qualifying, and above 0
    ''' qualifies.
    ''' </summary>
    Public Delegate Function ProcessQualify_File(ByRef sPath As String) As Integer
    Public Delegate Function ProcessQualify_Dir(ByRef sPath As String) As Integer
    Public Delegate Sub ProcessCheckedNode_AP(ByVal nIndex As Integer)
    ''' <summary>
    ''' The returned text is appended after the codes. A leading "!" checks the node and is removed.
    ''' </summary>
    Public Delegate Function MakeAirportNameNodeText(ByRef sAirportData() As String) As String

    Public Delegate Function ProcessFormClosing() As Boolean
#End Region

#Region "Constants"
    Private Const NOCOUNTRY As String = "-Unspecified"

    Private Const APLIST_ICAO As Integer = 9
    Private Const APLIST_IATA As Integer = 10
    Private Const APLIST_NAME As Integer = 3
    Private Const APLIST_CITY As Integer = 2
    Private Const APLIST_REGION As Integer = 1         'maps to sAirportData() element holding state/province/canton information
    Private Const APLIST_COUNTRY As Integer = 0         'maps to sAirportData() element holding country 
    Public Const APLIST_SIZE As Integer = 11
#End Region

#Region "Interface variables"
    ' Set by user
    Public Shared bTree_Airport As Boolean = False            ' Switch: If TRUE, directs tree to treat data as airports.
    ''' <summary>
    ''' If both mode flags are set, the airport tree is used.
    ''' </summary>
    Public Shared bTree_Path As Boolean = False               ' Switch: If TRUE, directs tree to treat data as file paths.
    Public Shared sTitle As String = ""                       ' User-specified window title... 
    Public Shared sInstructions As String = ""                ' ... instructions text...
    Public Shared bCheckboxes As Boolean = False              ' ... display checkboxes?
    Public Shared bFiles As Boolean = False                   ' ... add files 
    Public Shared bFolders As Boolean = False                 ' ... add folders
    Public Shared bMultiSelect As Boolean = False             ' ... allow multiple selections?
    Public Shared sChkUser As String = ""                     ' ... checkbox text
    Public Shared sBtnGo As String = ""                       ' ... button text
    Public Shared bChkUser As Boolean = False                 ' ... value of checkbox
    Public Shared bExitOnDblClick As Boolean = False          ' ... double-click node triggers "Go" button and exit form?

    ' Returned arguments
    Public Shared listSelected As New List(Of String)        ' ... returns full paths for checked nodes
#End Region

#Region "Shared variables- Airport node selected and highlighted at opening"
    ' Airport
    Public Shared nOpenAtIndex_AP As Integer = -1               ' Sets AP index of airport in list of airports (AIFP.listAirportList) 
#End Region

#Region "Shared variables- Event handlers"
    ' Airport
    Public Shared pOnCheck_AP As ProcessCheckedNode_AP = Nothing    'Sets address to 'checked node' procedure for checked nodes, if any
    ''' <summary>
    ''' This receives the list index of every airport in the checked branches when Go is pressed.
    ''' </summary>
    Public Shared pCheckedNode_AP As ProcessCheckedNode_AP = Nothing    'Sets address to 'checked node' procedure 
    Public Shared pGetAirportData As GetAirportData = Nothing     'Sets address for airport data
    Public Shared pAirportNameNodeText As MakeAirportNameNodeText = Nothing      ' Sets address to prepare airport name for display in node
#End Region

#Region "Shared variables- Windows Explorer setup data"
    ''' <summary>
    ''' This is a shared scan cursor into the airport list used by Populate_tv_AP, OpenAtICAO,
    ''' Nodes_AP and GetCheckedNodes. Any new caller of Nodes_AP must set it first.
    ''' </summary>
    Private Shared nIndex_AP As Integer = -1                    ' Current index of object being worked on in object array
    Public Shared sOpenAtPath As String = ""                    ' If not nulls, path to be open at
    Public Shared sFileTemplate As String = ""                  ' Any file type in multiple selection
    Public Shared pQualify_File As ProcessQualify_Dir = Nothing    ' Sets address to procedure that qualifies files displayed under folders
    Public Shared pQualify_Dir As ProcessQualify_Dir = Nothing   ' Sets address to procedure that qualifies folders displayed
#End Region

#Region "Initialize- Set required values"
    ''' <summary>
    ''' All settings are shared across dialogs. Call this before setting them for a new dialog.
    ''' Multi-select defaults to True here.
    ''' </summary>
    Public Shared Sub Initialize()

        ' Tree type
        bTree_Airport = False
        bTree_Path = False

        ' Text and labels
        sTitle = ""
        sInstructions = ""
        bCheckboxes = False
        bFiles = False
        bFolders = False
        bMultiSelect = True
        sChkUser = ""
        sBtnGo = ""
        bExitOnDblClick = False
        bChkUser = False

        ' Returned values
        listSelected.Clear()

        ' Airport tree
        nOpenAtIndex_AP = -1               ' Set AP index of airport in list of airports (AIFP.listAirportList) 
        ' By default, airports are read from AIFP.listAirportList.
        pGetAirportData = AddressOf GetBaseAirportData

        ' Event handlers
        pAirportNameNodeText = Nothing
        pCheckedNode_AP = Nothing

        ' Windows Explorer setup
        sOpenAtPath = ""
        sFileTemplate = "*.*"
        pQualify_Dir = Nothing
        pQualify_File = Nothing
    End Sub
#End Region

#Region "Public Invoke- Treeview Constructor/Destructor"
    ''' <summary>
    ''' The dialog is modal and disposed on return. Callers read results from the shared fields
    ''' listSelected and bChkUser.
    ''' </summary>
    Public Shared Sub ShowTree()

        'Show tree window
        Dim tvDialog As New TreeView

        tvDialog.ShowDialog()

        'Destroy dialog and set value to nothing.
        tvDialog.Dispose()
        tvDialog = Nothing

    End Sub
#End Region

#Region "Intialize Form- Set labels and expand root node"
    Private Sub tv_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        Dim bPopulated As Boolean

        Dim size As New Size()
        Dim point As New Point()

        ' Set text and caption
        Me.Text = sTitle
        lblBase.Text = "Click on (+/-) to expand/compress a tree node."


        If pQualify_Dir IsNot Nothing OrElse pQualify_File IsNot Nothing Then
            lblBase.Text &= "  ("
            lblBase.Text &= "Folders that do not meet specified criteria or that do not hold files meeting specified criteria are shown dimmed."
            If pQualify_File IsNot Nothing Then
                lblBase.Text &= "  Files that do not meet specified criteria are not displayed."
            End If
            lblBase.Text &= ")"
        End If

        ' Set location of control
        '   X=Center of window
        point = lblBase.Location
        ' Centering rounds the half-difference. For example, a 446-pixel-wide form and a 200-pixel
        ' label give X = 123.
        point.X = ((Me.Size.Width - lblBase.Size.Width) / 2)
        lblBase.Location = point

        ' Controls are stacked downward with 10 pixels between them; hidden controls take no
        ' space.
        point.Y += lblBase.Size.Height + 10

        lblInstructions.Text = sInstructions
        If sInstructions <> "" Then
            point.X = ((Me.Size.Width - lblInstructions.Size.Width) / 2)
            lblInstructions.Location = point
            point.Y += lblInstructions.Size.Height + 10
        Else
            lblInstructions.Visible = False
        End If


        ' Move to top of tree.
        point.X = tv.Location.X
        tv.Location = point
        point.Y += tv.Size.Height + 10

        If sChkUser <> "" Then
            chkUser.Text = sChkUser
            Dim g As Graphics = Me.CreateGraphics()

            point.X = ((Me.Size.Width - g.MeasureString(sChkUser, chkUser.Font).Width - 25) / 2)
            g.Dispose()
            chkUser.Location = point

            point.Y += chkUser.Size.Height + 10
        Else
            chkUser.Visible = False
        End If


        ' Move to top of go button
        If sBtnGo <> "" Then
            btnGo.Text = sBtnGo
            point.X = btnGo.Location.X
            btnGo.Location = point
            point.Y += btnGo.Size.Height
        Else
            btnGo.Visible = False
        End If


        size = Me.Size
        ' The form ends 50 pixels below the last control. If Go's bottom is at 640, the height
        ' becomes 690.
        size.Height = point.Y + 50
        Me.Size = size

        ' Modify behavior to multi-select mode if required
        tv.CheckBoxes = bCheckboxes

        ' Populate Airport or FolderTree tree
        If bTree_Airport Then
            bPopulated = Populate_tv_AP()
        ElseIf bTree_Path Then
            bPopulated = Populate_tv_Path()
        End If

        If bPopulated Then
            EnableControls()
        Else
            ' Population failure, or neither mode flag set, closes the form at once, and
            ' ShowDialog returns with an empty list.
            Me.Close()
        End If


    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub
#End Region

    Private Sub EnableControls()
        ' Go is enabled only while at least one node is checked.
        btnGo.Enabled = (Me.GetFirstCheckedNode(Me.tv.Nodes, Nothing) IsNot Nothing)
    End Sub

    Private Sub chkUser_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkUser.CheckedChanged
        bChkUser = chkUser.Checked
    End Sub

#Region "Click events controls"
    ''' <summary>
    ''' These remember a node just toggled by its +/- glyph. The select or click handling of the
    ''' same mouse action then does not toggle it straight back.
    ''' </summary>
    Private tvnJustExpanded As TreeNode = Nothing
    Private tvnJustCollapsed As TreeNode = Nothing

    Private Sub tvAfterExpand(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterExpand

        Dim tvn As TreeNode

        tvnJustExpanded = e.Node
        tvnJustCollapsed = Nothing
        ' Clearing the selection makes the next click on any node go through BeforeSelect.
        tv.SelectedNode = Nothing

        If bTree_Airport Then
            Me.AfterExpand_AP(e.Node)
        ElseIf bTree_Path Then
            Me.AfterExpand_Path(e.Node)
        End If

        ' Population appends after the dummy, so the dummy stays first and is removed here once
        ' real children exist.
        If Not (e.Node.FirstNode Is Nothing) And (e.Node.FirstNode.Text = "") Then
            e.Node.FirstNode.Remove()
        End If


        If Me.bCheckboxes Then
            ' Check all children of a checked parent.
            ' Note: User has to click on parent node to change children.
            If e.Node.Checked Then
                tvn = e.Node.FirstNode
                If Not (tvn Is Nothing) AndAlso Not tvn.Text = "" Then
                    Do
                        If Not tvn.Checked AndAlso Not tvn.ImageKey.Equals("empty", StringComparison.InvariantCultureIgnoreCase) Then
                            tvn.Checked = True
                        End If
                        tvn = tvn.NextNode
                    Loop While tvn IsNot Nothing
                End If
            End If
        End If

    End Sub

    Private Sub tvAfterCollapse(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterCollapse
        tvnJustExpanded = Nothing
        tvnJustCollapsed = e.Node
    End Sub

    Private Sub tvAfterCheck(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterCheck

        Dim bCheck As Boolean
        Dim tvn_Child, tvn_Parent As TreeNode

        If e.Node.Checked Then


            ' Single-select: the other checked node is cleared. Its own AfterCheck cascade runs
            ' first.
            If Not Me.bMultiSelect Then
                ' Uncheck first checked node, if any
                tvn_Parent = Me.GetFirstCheckedNode(Me.tv.Nodes, e.Node)
                If tvn_Parent IsNot Nothing Then tvn_Parent.Checked = False
            End If

            Application.DoEvents()
        End If


        ' Check/uncheck all DIRECT children of parent node
        ' -----------------------------------------
        tvn_Child = e.Node.FirstNode
        ' An empty-text first child is the dummy for an unloaded branch, which has no real
        ' children to update.
        If tvn_Child IsNot Nothing AndAlso Not tvn_Child.Text = "" Then

            ' If ALL children are checked, uncheck all when the parent is unchecked, ...
            bCheck = e.Node.Checked
            ' A child that cascades up may uncheck the parent. Unchecking a parent clears its
            ' children only when all of them were checked, so the siblings of the child the user
            ' unchecked keep their state.
            If Not bCheck Then
                bCheck = True
                Do
                    If Not tvn_Child.Checked AndAlso Not tvn_Child.ImageKey.Equals("empty", StringComparison.InvariantCultureIgnoreCase) Then
                        bCheck = False
                        Exit Do
                    End If
                    tvn_Child = tvn_Child.NextNode
                Loop While tvn_Child IsNot Nothing
            End If

            If bCheck Then
                bCheck = e.Node.Checked
                tvn_Child = e.Node.FirstNode
                Do
                    If tvn_Child.Checked <> bCheck AndAlso Not tvn_Child.ImageKey.Equals("empty", StringComparison.InvariantCultureIgnoreCase) Then tvn_Child.Checked = bCheck
                    tvn_Child = tvn_Child.NextNode
                Loop While tvn_Child IsNot Nothing
            End If
        End If

        ' Check parent node if ALL children are checked or uncheck if the node is unchecked.
        ' ----------------------------------------
        If e.Node.Parent IsNot Nothing AndAlso Not e.Node.ImageKey.Equals("empty", StringComparison.InvariantCultureIgnoreCase) Then
            bCheck = e.Node.Checked
            If bCheck Then
                tvn_Child = e.Node.Parent.FirstNode
                Do
                    If Not tvn_Child.Checked AndAlso Not tvn_Child.ImageKey.Equals("empty", StringComparison.InvariantCultureIgnoreCase) Then
                        bCheck = tvn_Child.Parent.Checked
                        Exit Do
                    End If
                    tvn_Child = tvn_Child.NextNode
                Loop While tvn_Child IsNot Nothing
            End If

            If e.Node.Parent.Checked <> bCheck Then e.Node.Parent.Checked = bCheck
        End If


        ' Checks made by code above arrive with an Unknown action, so the tree callbacks run only
        ' for the node the user clicked.
        If e.Action = TreeViewAction.ByMouse Then


            ' Call to procedures that check end of tree, etc.
            ' -----------------------------------------------
            If bTree_Airport Then
                Me.AfterCheck_AP(e.Node)
            ElseIf bTree_Path Then
                Me.AfterCheck_Path(e.Node)
            End If

        End If

        EnableControls()
    End Sub

    Private Sub Expand_Collapse(tvn As TreeNode)
        If tvn.IsExpanded Then
            If (tvnJustExpanded Is Nothing) OrElse Not tvnJustExpanded.FullPath = tvn.FullPath Then
                tvn.Collapse()
                tvnJustCollapsed = tvn
            End If
            tvnJustExpanded = Nothing

        Else
            If (tvnJustCollapsed Is Nothing) OrElse Not tvnJustCollapsed.FullPath = tvn.FullPath Then
                tvn.Expand()
                tvnJustExpanded = tvn
            End If
            tvnJustCollapsed = Nothing
        End If
    End Sub


    Private Sub tv_BeforeSelect(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tv.BeforeSelect
        ' An Unknown action is a selection made by code, which does not toggle. Both flags are
        ' cleared so only one following event is suppressed.
        If (e.Action <> TreeViewAction.Unknown) AndAlso Not e.Node.ImageKey.Equals("empty", StringComparison.InvariantCultureIgnoreCase) Then Expand_Collapse(e.Node)
        tvnJustExpanded = Nothing
        tvnJustCollapsed = Nothing
    End Sub

    Private Sub tv_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tv.AfterSelect

        ' A node with a dummy child has a FirstNode, so only loaded leaves act as a pick. Mono
        ' raises this with no node after AfterExpand has cleared the selection.
        If (e.Node IsNot Nothing) AndAlso (e.Node.FirstNode Is Nothing) AndAlso Not e.Node.ImageKey.Equals("empty", StringComparison.InvariantCultureIgnoreCase) Then

            If bTree_Airport Then
                Me.AfterCheck_AP(e.Node)
            ElseIf bTree_Path Then
                Me.AfterCheck_Path(e.Node)
            End If

            EnableControls()
        End If
    End Sub
    Private Sub tv_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tv.NodeMouseClick
        ' Clicking the node that is already selected raises no BeforeSelect, so the toggle is done
        ' here.
        If (tv.SelectedNode Is e.Node) AndAlso Not e.Node.ImageKey.Equals("empty", StringComparison.InvariantCultureIgnoreCase) Then Expand_Collapse(e.Node)
    End Sub

    Private Sub Node_MouseDBlClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tv.NodeMouseDoubleClick

        ' The double-clicked node is passed to the pick callback, then Go runs and closes the
        ' form.
        If bExitOnDblClick Then
            If bTree_Airport Then
                Me.AfterCheck_AP(e.Node)
            ElseIf bTree_Path Then
                Me.AfterCheck_Path(e.Node)
            End If

            btnGo_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btnGo_Click(sender As System.Object, e As System.EventArgs) Handles btnGo.Click
        MessageBox_NonModal.MsgBox_NonModal("Looking for files/folders of interest in checked node(s).", 500, -1, True)
        GetCheckedNodes(Nothing)
        MessageBox_NonModal.CloseMsgBox()

        ' The form closes even when nothing was found; an empty listSelected tells the caller.
        If Me.listSelected.Count = 0 Then
            MessageBox_NonModal.MsgBox_NonModal("No files/folders found", 0, 2000, False)
            Beep()
        End If

        Me.Close()

    End Sub

#End Region


#Region "GetFirstCheckedNode- Find first checked node in tree."

    ''' <summary>
    ''' The search is depth first, parent before children. tvnIgnore itself is skipped but its
    ''' descendants are still searched.
    ''' </summary>
    Friend Function GetFirstCheckedNode(ByRef tvNodes As TreeNodeCollection, tvnIgnore As TreeNode) As TreeNode

        Dim tvnChild As TreeNode

        GetFirstCheckedNode = Nothing
        For Each tvn As TreeNode In tvNodes
            If tvn.Checked AndAlso Not tvn Is tvnIgnore Then Return tvn

            tvnChild = Me.GetFirstCheckedNode(tvn.Nodes, tvnIgnore)
            If tvnChild IsNot Nothing Then Return tvnChild
        Next
    End Function

    ''' <summary>
    ''' Nothing starts a fresh walk at the first root. The walk does not descend into checked nodes
    ''' (or into selected ones when there are no checkboxes) because their handler covers the whole
    ''' subtree. Each step moves on to the next node in a loop.
    ''' </summary>
    Friend Sub GetCheckedNodes(ByRef tvn As TreeNode)

        Dim tvnNext As TreeNode

        Application.DoEvents()
        If tvn Is Nothing Then
            Me.listSelected.Clear()
            tvn = Me.tv.Nodes(0)
            ' The walk reads the list only forward from here. Each checked branch continues where
            ' the previous one stopped.
            nIndex_AP = 0            ' Initialize nIndex_AP to start at the fist airport in aplist array
        End If

        Do
        ' If node is a Parent that is selected or checked or has children that checked, ...
        ' -------------------------------------------------------------------------------
        If (tvn.Checked) OrElse ((tvn.IsSelected) AndAlso Me.bCheckboxes = False) Then

            If Me.bTree_Airport Then
                ' A False result stops the walk and leaves listSelected partly filled.
                If Not Me.Nodes_AP(tvn, True) Then Exit Sub
            Else
                If Not Me.ProcessCheckedNode_Path(tvn) Then Exit Sub
            End If

            tvnNext = tvn.NextNode

        Else

            'If ANY node you call this on has children, then check that child until you find one that is not checked.
            ' -------------------------------------------------------------------------------
            If tvn.FirstNode IsNot Nothing Then

                tvnNext = tvn.FirstNode

            Else
                tvnNext = tvn.NextNode


            End If
        End If

        Do While tvnNext Is Nothing
            ' Move up to the parent and continue with its next sibling.
            ' -------------------------------------------------------------------------------
            tvn = tvn.Parent
            If tvn Is Nothing Then Exit Sub
            tvnNext = tvn.NextNode
        Loop

        tvn = tvnNext
        Application.DoEvents()
        Loop

    End Sub
#End Region

#Region "Airport Tree Populate"

    Friend Function Populate_tv_AP() As Boolean

        Dim aplist(APLIST_SIZE), aplist_Open(APLIST_SIZE), sICAO As String
        Dim bNext As Boolean
        Dim tvn As TreeNode

        ' If user wants to highlight and open to a particular airport, ...
        ' -----------------------------------------------------------------
        If nOpenAtIndex_AP <> -1 Then
            ' Get data by calling client procedure with airport index 
            ' and set first icao to search on depending on settings
            aplist_Open = AIFP.GetAirportDataByIndex(nOpenAtIndex_AP)

        Else
            aplist_Open(0) = ""
        End If

        Dim sICAO_first As String = "*"     ' Country or states/province to use for search.
        bNext = False
        nIndex_AP = 0


        ' Loop through list of airports
        While (pGetAirportData(aplist, nIndex_AP, bNext))          ' Given index nIndex_AP, return (ByRef) airport array aplist
            bNext = True

            ' A root is added only when the country differs from the previous record, so a country
            ' that reappears later gets a second node. The "*" start value forces a node for the
            ' first record.
            If Not aplist(0).Equals(sICAO_first, StringComparison.InvariantCultureIgnoreCase) Then


                ' Add new node to the tree based on ICAO field
                sICAO = aplist(0)
                sICAO_first = sICAO
                ' sICAO_first keeps the raw "-" for comparison; only the display text is replaced.
                ' Nodes_AP maps it back.
                If sICAO = "-" Then sICAO = NOCOUNTRY
                tvn = tv.Nodes.Add(sICAO)

                'Add a dummy child node so user knows to expand the node
                tvn.Nodes.Add("")


                ' If we are opening the tree with a specific airport already selected and we found it, ...
                ' display tree up to and including the airport record.
                ' ------------------------------------------------------------------------
                If sICAO_first.Equals(aplist_Open(0), StringComparison.InvariantCultureIgnoreCase) Then
                    OpenAtICAO(tvn, aplist_Open, 0, nIndex_AP)
                End If
            End If

        End While

        Return True

    End Function

    Private Sub OpenAtICAO(tvn As TreeNode, ByRef aplist_Open() As String, nLevel As Integer, nIndex As Integer)

        Dim tvnSub As TreeNode

        tvn.Expand()
        nLevel += 1
        ' A region of "-" has no tree level, so the search goes straight to the city.
        If nLevel = 1 And aplist_Open(1) = "-" Then nLevel += 1

        ' Set global index to highlight
        nIndex_AP = nIndex


        ' Only region and city levels are descended. TrimEnd is needed because city text ends in a
        ' space.
        If nLevel < 3 Then
            ' Do we already have a node for this icao below the current node?
            For Each tvnSub In tvn.Nodes
                If tvnSub.Text.TrimEnd.Equals(aplist_Open(nLevel), StringComparison.InvariantCultureIgnoreCase) Then
                    OpenAtICAO(tvnSub, aplist_Open, nLevel, nIndex)
                    Exit Sub
                End If
            Next
        End If

    End Sub

#End Region


#Region "AfterExpand_AP"

    Friend Sub AfterExpand_AP(ByRef tvn As TreeNode)
        ' The node is filled only while it still holds the dummy, so each branch is built once,
        ' scanning from the start.
        If (Not tvn.FirstNode Is Nothing) AndAlso tvn.FirstNode.Text = "" Then
            Me.nIndex_AP = 0
            Me.Nodes_AP(tvn, False)
        End If
    End Sub


#End Region

#Region "AfterCheck_AP"
    ''' <summary>
    ''' pOnCheck_AP only switches this on. The callback that receives the index is pCheckedNode_AP.
    ''' </summary>
    Friend Sub AfterCheck_AP(ByRef tvn As TreeNode)
        If pOnCheck_AP IsNot Nothing AndAlso tvn.FirstNode Is Nothing Then
            Me.nIndex_AP = 0
            Me.Nodes_AP(tvn, True)
        End If
    End Sub
#End Region

#Region "Nodes_AP- Build node branches based on airport data"
    Friend Function Nodes_AP(tvn As TreeNode, bGetChecked As Boolean) As Boolean

        Dim aplist(APLIST_SIZE), sICAO_First, sICAO_Last As String
        Dim tvnSearch, tvnNew As TreeNode
        Dim bNext, bChecked As Boolean
        Dim nLevel_1st, nLevel_Prev, nMinLevel_AP, nLevel_Curr As Integer
        Dim bPrev As Boolean
        Dim sICAO As String
        Dim searchnode(3) As String

        ' Build search node by retrieving icao from each icao level for current node 
        ' --------------------------------------------------------------------------
        Application.DoEvents()
        Try
            For nLevel_1st = 0 To 3
                searchnode(nLevel_1st) = "-"
            Next nLevel_1st


            ' level of current node. Build searchnode
            ' ----------------------------------------------------------------
            nLevel_Prev = 0     'search level to use (level of first ocurring parent which is displayed in searchnode())
            ' Levels absent from the path keep "-". A city shown directly under a country
            ' therefore still matches records whose region is "-".
            tvnSearch = tvn
            Do
                sICAO = tvnSearch.Text
                tvnSearch = tvnSearch.Parent
                If tvnSearch Is Nothing Then
                    searchnode(0) = sICAO
                    If searchnode(0) = NOCOUNTRY Then searchnode(0) = "-"             ' Country of "-Unspecified?
                    Exit Do
                End If

                ' The level is read back from trailing spaces: two for an airport, one for a city,
                ' none for a region. This must stay in step with the text built below; the root is
                ' always treated as the country.
                If sICAO.EndsWith("  ") Then
                    nLevel_Curr = 3             ' Airport
                ElseIf sICAO.EndsWith(" ") Then
                    nLevel_Curr = 2             ' City
                Else
                    nLevel_Curr = 1             ' State/Canton
                End If

                searchnode(nLevel_Curr) = sICAO.Trim
                If nLevel_Prev = 0 Then nLevel_Prev = nLevel_Curr

            Loop Until tvnSearch Is Nothing

            ' Process all child/grandchild... airports for this node
            ' ---------------------------------------------------------
            sICAO_Last = ""
            bPrev = False
            ' The scan starts at nIndex_AP without advancing and ends at the first record that
            ' sorts past this branch. The list must therefore be sorted by country, region, city
            ' and name. Afterwards nIndex_AP rests on that record, so a later call with the same
            ' cursor resumes there; GetCheckedNodes relies on this for the next checked branch in
            ' tree order.
            While (pGetAirportData(aplist, nIndex_AP, bPrev))           ' Given index nIndex_AP, get next airport (ByRef) airportdata array
                bPrev = True

                ' Compare the airport data with the search node at each level up to the current node's level.
                ' Stop processing this node if we've gone past the last airport in the branch.
                ' ------------------------------------------------------------------------------------
                For nMinLevel_AP = 0 To nLevel_Prev

                    ' A record belongs to the branch when fields 0 up to the node's level all
                    ' equal searchnode. Level 3 also matches when the node text starts with the
                    ' name, because airport text carries the codes after it. A record sorting
                    ' after the branch sets -1 and ends the scan; one sorting before it is
                    ' skipped.
                    If Not (aplist(nMinLevel_AP) & "|").Equals(searchnode(nMinLevel_AP) & "|", StringComparison.InvariantCultureIgnoreCase) AndAlso Not (nMinLevel_AP = 3 And searchnode(nMinLevel_AP).StartsWith(aplist(nMinLevel_AP), StringComparison.InvariantCultureIgnoreCase)) Then
                        If String.Compare((aplist(nMinLevel_AP) & "|"), (searchnode(nMinLevel_AP) & "|"), StringComparison.InvariantCultureIgnoreCase) > 0 Then
                            nMinLevel_AP = -1
                            Exit For
                        Else
                            Exit For
                        End If
                    End If

                Next nMinLevel_AP

                ' The For loop ends past nLevel_Prev only when every level matched, which means
                ' this record lies inside the branch.
                If nMinLevel_AP = -1 Then
                    Exit While 'Exit aplist loop if value in current searchnode is >
                ElseIf nMinLevel_AP > nLevel_Prev Then

                    ' Set sICAO_First to first level of a node (icao, city code, airport code) to create the tree nodes
                    ' ---------------------------------------------------------------------------
                    If bGetChecked Then
                        If pCheckedNode_AP IsNot Nothing Then pCheckedNode_AP.Invoke(nIndex_AP)

                    Else

                        ' Start at the first level below this node and skip "-" levels. With
                        ' region "-", city nodes appear directly under the country.
                        nLevel_1st = nLevel_Prev + 1      ' Start with the level (icao<city<airport code) to get data for
                        Do
                            sICAO_First = aplist(nLevel_1st).Trim
                            If (sICAO_First <> "-") Or nLevel_1st > 3 Then Exit Do

                            nLevel_1st += 1
                        Loop

                        ' If current icao for aplist is not the same as last icao for aplist, ...
                        ' then create new node for current level based on the next level
                        ' ----------------------------------------------------------------
                        If Not sICAO_First.Equals(sICAO_Last, StringComparison.InvariantCultureIgnoreCase) Then
                            sICAO_Last = sICAO_First

                            bChecked = False
                            ' The trailing spaces added here are what the level detection above
                            ' decodes; a region gets none.
                            If nLevel_1st = 2 Then
                                sICAO_First &= " "
                            ElseIf nLevel_1st >= 3 Then     ' If there is airport data, ...
                                sICAO_First &= "  (" & aplist(APLIST_ICAO)
                                If aplist(APLIST_IATA) <> "" Then
                                    sICAO_First &= " / " & aplist(APLIST_IATA)
                                End If
                                sICAO_First &= ")"

                                If pAirportNameNodeText IsNot Nothing Then
                                    Dim sText As String = pAirportNameNodeText(aplist)

                                    ' If string starts with "!", display airport name but set checked to TRUE
                                    ' ----------------------------------------------------------
                                    bChecked = sText.StartsWith("!")
                                    If bChecked Then

                                        sText = sText.Substring(1)

                                    End If
                                    sICAO_First &= sText

                                End If

                                sICAO_First &= "  "
                            End If

                            tvnNew = tvn.Nodes.Add(sICAO_First)

                            tvnNew.Checked = bChecked
                            ' Only region and city nodes get a dummy child; airport nodes are
                            ' leaves.
                            If nLevel_1st < 3 Then
                                'Add a dummy child node so user knows to expand the new node
                                tvnNew.Nodes.Add("")
                            End If


                        End If

                    End If


                End If

            End While


        Catch ex As Exception

            MsgBox("Unable to extract nodes from tree." & vbCrLf & ex.Message)
            Return False

        End Try

        Return True

    End Function

#End Region

#Region "GetBaseAirportData- Retrieves list of all airports considered a base for air carriage"
    Private Shared Function GetBaseAirportData(ByRef aplist() As String, ByRef nIndex As Integer, ByRef bNext As Boolean) As Boolean
        ' Retrieves all airports that should populate tree control.

        ' nIndex is incremented before reading when bNext is set.
        ' ---------------------------------------------------------------------------------

        ' Avoid index out of range at top of array.
        ' -----------------------------------------------------------------------------
        If If(bNext, nIndex + 1, nIndex) >= AIFP.listAirportList.Count Then Return False

        ' Convert data to string array
        ' -----------------------------------------------------------------
        If bNext Then nIndex += 1
        aplist = Split(AIFP.listAirportList(nIndex), "|")

        ' Fail if no airport data specified
        Return Not (aplist(APLIST_ICAO) = "")

    End Function

#End Region



#Region "Populate_tv_Path"

    Friend Function Populate_tv_Path() As Boolean
        Dim tvnParent As TreeNode

        Try

            ' LINK FOLDER TREE: Create trees for all drive letters.
            '----------------------------------------------------------
            tv.Nodes.Clear()
            tv.PathSeparator = IO.Path.DirectorySeparatorChar

            For Each objDrive As IO.DriveInfo In System.IO.DriveInfo.GetDrives()

                ' Fixed drives are always listed; other drives only when bAccessAllDrives is set
                ' and the drive is ready.
                If objDrive.DriveType = IO.DriveType.Fixed OrElse (AIFP.bAccessAllDrives AndAlso objDrive.IsReady) Then
                    ' Add the root nodes: "C:\" gives "C:"; a root of "/" alone (off Windows) stays "/".
                    tvnParent = tv.Nodes.Add(objDrive.Name.Substring(0, Math.Max(objDrive.Name.Length - 1, 1)))

                    tvnParent.Nodes.Add("")          ' Add dummy node so user can expand
                    tvnParent.ImageKey = "drive"
                    tvnParent.SelectedImageKey = "drive"

                    ' Open to specific path if highlighing & opening a specific path
                    If Me.sOpenAtPath <> "" Then
                        ' Once a drive matches, the path is cleared so later drives are not
                        ' tested.
                        If Me.OpenAtPath(tvnParent) Then Me.sOpenAtPath = ""
                    End If

                End If
            Next

            Return True

        Catch ex As Exception

            MsgBox("Unable to populate the directory tree." & vbCrLf & ex.Message)
            Return False

        End Try

    End Function


    Private Function OpenAtPath(tvn As TreeNode) As Boolean

        Dim tvnSub As TreeNode

        ' The path must continue past this node with a separator. For "C:\Data\Maps", C: and Data
        ' are expanded but Maps is not.
        If sOpenAtPath.StartsWith((tvn.FullPath & IO.Path.DirectorySeparatorChar).Replace("//", "/"), StringComparison.InvariantCultureIgnoreCase) Then

            ' Expand raises AfterExpand, which loads the children that the loop below visits.
            tvn.Expand()

            For Each tvnSub In tvn.Nodes
                If Not (tvnSub.FirstNode Is Nothing) Then
                    Me.OpenAtPath(tvnSub)
                End If

            Next

            Return True

        End If

        Return False

    End Function

#End Region


#Region "AfterExpand_Path"

    Friend Sub AfterExpand_Path(ByRef tvn As TreeNode)

        Dim nQualifyLevel As Integer = -1
        Dim strPath As String

        Try

            If (Not tvn.FirstNode Is Nothing) AndAlso tvn.FirstNode.Text = "" Then
                '  EXPAND FOLDER/FILE TREE: Create branch of files/folders under parent node when it is opened
                '-----------------------------------------------------------------------------------------------
                If tvn.ImageKey <> "drive" Then
                    tvn.ImageKey = "folder_open"
                    tvn.SelectedImageKey = "folder_open"
                End If

                ' Off Windows the root "/" and the separator join as "//": one is dropped.
                strPath = tvn.FullPath.Replace("//", "/")
                ' "C:" alone names the current directory on that drive, not its root. Setting
                ' CurrentDirectory to "C:\" makes the bare form resolve to the root. This changes
                ' the process-wide current directory, and the change outlasts the dialog.
                If strPath.Length = 2 Then My.Computer.FileSystem.CurrentDirectory = strPath & IO.Path.DirectorySeparatorChar


                Try

                    Dim listDir As ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(strPath, FileIO.SearchOption.SearchTopLevelOnly)
                    Dim listFiles As ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(strPath, FileIO.SearchOption.SearchTopLevelOnly, sFileTemplate)

                    Dim tvnChild As TreeNode

                    ' Loop through all SUBfolders in directory to get child folders (do not get subfolders' subfolders!) 
                    ' . Add node for each folder 
                    ' . If no subfolders for the folder, check the files in that folder
                    ' . If subfolders or files for a childnode/folder, add dummy node 
                    ' ------------------------------------------------------------------------------------------------------
                    ProgressBar.NewProgressBar_1(listDir.Count + listFiles.Count, "Expanding Node", "ExpandTreeview")
                    For Each dirName As String In listDir

                        Dim objAttributeHiddenSystem As FileAttributes = System.IO.FileAttributes.Hidden Or System.IO.FileAttributes.System
                        If (My.Computer.FileSystem.GetDirectoryInfo(dirName).Attributes And objAttributeHiddenSystem) <> 0 Then Continue For

                        If pQualify_Dir IsNot Nothing Then
                            nQualifyLevel = pQualify_Dir(dirName)
                            If nQualifyLevel < 0 Then Exit For
                        Else
                            nQualifyLevel = 0
                        End If

                        If nQualifyLevel >= 0 Then
                            tvnChild = tvn.Nodes.Add(Utilities.GetLastElement(dirName))

                            ' If current folder has no sub-folders, check the files in this folder.
                            ' ----------------------------------------------------------------------------------
                            If nQualifyLevel = 0 Then
                                If My.Computer.FileSystem.GetDirectories(dirName, FileIO.SearchOption.SearchTopLevelOnly).Count = 0 Then

                                    ' Check all files in folder
                                    Dim listFiles_sub As ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(dirName, FileIO.SearchOption.SearchTopLevelOnly, sFileTemplate)

                                    For Each fileName As String In listFiles_sub
                                        Dim objAttributeHiddenSystem_file As FileAttributes = System.IO.FileAttributes.Hidden Or System.IO.FileAttributes.System
                                        ' Hidden and system files never count. Without a file
                                        ' qualifier, the first visible file qualifies the folder
                                        ' and gives it a dummy child.
                                        If (My.Computer.FileSystem.GetFileInfo(fileName).Attributes And objAttributeHiddenSystem_file) = 0 Then
                                            If pQualify_File IsNot Nothing Then
                                                nQualifyLevel = Me.pQualify_File(fileName)
                                                If nQualifyLevel > 0 Then tvnChild.Nodes.Add("")
                                            Else
                                                nQualifyLevel = 1
                                                tvnChild.Nodes.Add("")
                                            End If
                                            If nQualifyLevel <> 0 Then Exit For
                                        End If
                                    Next

                                Else
                                    ' If there are child directories, add on dummy node
                                    nQualifyLevel = 1
                                    tvnChild.Nodes.Add("")

                                End If
                            End If


                            ' A folder still at 0 is dimmed with the "empty" key, which the check
                            ' cascade and click toggling skip.
                            If nQualifyLevel > 0 Then
                                tvnChild.ImageKey = "folder_closed"
                                tvnChild.SelectedImageKey = "folder_closed"

                                ' The new child takes the parent's check state. Setting Checked
                                ' raises AfterCheck again.
                                tvnChild.Checked = tvnChild.Parent.Checked		' Set immediate child's checkbox to state of parent.

                            Else
                                tvnChild.ForeColor = Color.Gray
                                tvnChild.ImageKey = "empty"
                                tvnChild.SelectedImageKey = "empty"
                            End If

                        End If

                        ' Update progress bar
                        '-----------------------
                        ProgressBar.IncProgressBar_1(1)

                        ' Update form
                        ' -------------
                        Application.DoEvents()

                        If nQualifyLevel < 0 Or AIFP.bAbort Then Exit For
                    Next

                    ' Loop through all files in directory to add file nodes
                    ' -------------------------------------------------------
                    If nQualifyLevel >= 0 Then
                        If bFiles OrElse Not pQualify_File Is Nothing Then

                            If listFiles.Count > 0 AndAlso Not AIFP.bAbort Then

                                For Each fileName As String In listFiles
                                    Dim objAttributeHiddenSystem As FileAttributes = System.IO.FileAttributes.Hidden Or System.IO.FileAttributes.System
                                    If (My.Computer.FileSystem.GetFileInfo(fileName).Attributes And objAttributeHiddenSystem) = 0 Then

                                        If pQualify_File IsNot Nothing Then
                                            nQualifyLevel = pQualify_File(fileName)
                                        Else
                                            nQualifyLevel = 1
                                        End If


                                        ' Files scoring 0 are omitted rather than dimmed.
                                        If nQualifyLevel > 0 Then
                                            tvnChild = tvn.Nodes.Add(Utilities.GetLastElement(fileName))
                                            tvnChild.ImageKey = "file"
                                            tvnChild.SelectedImageKey = "file"
                                            tvnChild.Checked = tvnChild.Parent.Checked
                                        End If


                                        ' Update progress bar
                                        '-----------------------
                                        ProgressBar.IncProgressBar_1(1)

                                        ' Update form
                                        ' -------------
                                        Application.DoEvents()
                                        If AIFP.bAbort Then Exit For
                                    End If
                                Next

                                ' If the node has no children left, then gray out parent node 
                                ' --------------------------------------------------------------------------------------
                                If tvn.Nodes.Count = 1 AndAlso tvn.FirstNode.Text = "" Then
                                    tvn.ForeColor = Color.Gray
                                    tvn.ImageKey = "empty"
                                    tvn.SelectedImageKey = "empty"
                                End If

                            End If
                        End If
                    End If

                Catch ex As UnauthorizedAccessException
                    MsgBox("The operating system refuses you access to the contents of this folder." & vbCrLf & ex.Message)

                End Try
            End If

        Catch ex As Exception

            MsgBox("Unable to expand the directory/file tree node." & vbCrLf & ex.Message)

        End Try

        ProgressBar.CloseProgressBar_1()

    End Sub


#End Region

#Region "AfterCheck_Path"
    Friend Sub AfterCheck_Path(ByRef tvn As TreeNode)
    End Sub
#End Region

#Region "ProcessCheckedNode_Path"
    Private Function ProcessCheckedNode_Path(tvn As TreeNode) As Boolean
        Dim nQualifyLevel As Integer
        Dim fullPath As String = ""

        ' Dimmed nodes add nothing but return True so the walk continues.
        If Not tvn.ImageKey.Equals("empty", StringComparison.InvariantCultureIgnoreCase) Then
            Try


                'If the node was never expanded, the files and folders below it are searched here
                ' ----------------------------------------------------------------------------------------
                fullPath = tvn.FullPath.Replace("//", "/")
                If Not (tvn.ImageKey.Equals("file", StringComparison.InvariantCultureIgnoreCase)) Then
                    ' The same drive-root handling applies as in AfterExpand_Path.
                    If fullPath.Length = 2 Then My.Computer.FileSystem.CurrentDirectory = fullPath & IO.Path.DirectorySeparatorChar
                    ' The disk is searched directly, so an unexpanded folder contributes
                    ' everything below it.
                    Me.GetFilesAndFolders(fullPath)
                    Return True

                ElseIf Me.bFiles Then
                    If pQualify_File IsNot Nothing Then
                        nQualifyLevel = pQualify_File(fullPath)
                        ' A negative result stops the whole GetCheckedNodes walk.
                        If nQualifyLevel < 0 Then Return False
                    Else
                        nQualifyLevel = 1
                    End If

                    If nQualifyLevel > 0 Then Me.listSelected.Add(fullPath)
                End If

            Catch ex As Exception

                MsgBox("Unable to process directory/file tree node """ & fullPath & """." & vbCrLf & ex.Message)
                Return False

            End Try
        End If


        Return True

    End Function

    Private Function GetFilesAndFolders(sPath As String) As Boolean

        ' An abort returns False without a message.
        If AIFP.bAbort Then Return False

        Dim bError As Boolean = False
        Dim sError As String = ""          'Holds system error message for errors encountered 

        Try

            ' Add current folder to list if user so specified.
            ' -------------------------------------------------------------------------------------------------------------
            If Me.bFolders AndAlso (pQualify_Dir IsNot Nothing) Then
                If pQualify_Dir(sPath) > 0 Then
                    Me.listSelected.Add(sPath)
                    Exit Try
                End If
            End If

            Application.DoEvents()


            Dim nQualifyLevel As Integer
            Dim fileName As String


            ' Add all qualified file paths in folder
            ' ------------------------------------------------------------------
            If Me.bFiles Then
                Dim objAttributeHiddenSystem As FileAttributes = System.IO.FileAttributes.Hidden Or System.IO.FileAttributes.System

                For Each fileName In My.Computer.FileSystem.GetFiles(sPath, FileIO.SearchOption.SearchTopLevelOnly, Me.sFileTemplate)
                    If (My.Computer.FileSystem.GetFileInfo(fileName).Attributes And objAttributeHiddenSystem) = 0 Then
                        If pQualify_File IsNot Nothing Then
                            nQualifyLevel = Me.pQualify_File(fileName)
                            ' A negative file result aborts the whole collection, after the
                            ' message below.
                            If nQualifyLevel < 0 Then
                                bError = True
                                Exit For
                            End If
                        Else
                            nQualifyLevel = 1
                        End If

                        If nQualifyLevel > 0 Then Me.listSelected.Add(fileName)

                    End If
                Next

            End If


            ' Process all subfolders
            ' ----------------------------------------------------------
            Dim listDir As ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(sPath, FileIO.SearchOption.SearchTopLevelOnly)

            If listDir.Count > 0 Then
                Application.DoEvents()
                Dim dirName As String
                For Each dirName In listDir
                    If Not (My.Computer.FileSystem.GetDirectoryInfo(dirName).Attributes And (System.IO.FileAttributes.Hidden Or System.IO.FileAttributes.System)) <> 0 Then
                        ' A failure anywhere below returns False up every level and stops the
                        ' walk.
                        If Not Me.GetFilesAndFolders(dirName) Then Return False
                    End If
                Next
            ElseIf Me.bFolders AndAlso (Me.pQualify_Dir Is Nothing) Then
                Me.listSelected.Add(sPath)
            End If

        Catch ex As Exception
            sError = vbCrLf & ex.Message
            bError = True
        End Try

        If bError Then
            MsgBox("Unable to expand the directory/file tree node." & sError)
            Return False
        End If

        Return True

    End Function
#End Region

End Class
End Namespace
