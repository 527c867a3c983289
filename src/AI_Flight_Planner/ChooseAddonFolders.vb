' A form where the user ticks folders in a directory tree. On exit, the checked paths are joined
' with commas into the sAddons field of the calling CollectAirports. myCaller must be set before
' the exit button is clicked.
Namespace AI_Flight_Planner
Public Class ChooseAddonFolders
    Public myCaller As CollectAirports

    Private Sub ChooseAddonFolders_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FlightPlanner.Treeview_Populate_DirectoryTree(Me.TreeView1)
    End Sub

    ''' <summary>
    ''' Returns 1 at the first subdirectory whose name is not SCENERY or TEXTURE, in any letter
    ''' case. Returns -1 when every subdirectory has one of those names, or when there are none.
    ''' </summary>
    Private Function ProcessExpandedNode_Dir(ByVal sDir As String) As Integer
        For Each dirpath As String In My.Computer.FileSystem.GetDirectories(sDir)
            Dim strDir As String = FlightPlanner.GetLastElement(dirpath).ToUpper
            If strDir <> "SCENERY" AndAlso strDir <> "TEXTURE" Then
                ProcessExpandedNode_Dir = 1
                Exit Function
            End If
        Next
        ProcessExpandedNode_Dir = -1
    End Function

    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        ' The form closes whenever the helper returns False.
        If Not FlightPlanner.TreeView_AfterExpand_DirectoryTree(e.Node, AddressOf ProcessExpandedNode_Dir, Nothing) Then Me.Close()
    End Sub

    ''' <summary>
    ''' Wired to NodeMouseClick, so it runs on every click of a node.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        FlightPlanner.TreeView_AfterCheck(e.Node)
    End Sub

    Private Function SaveCheckedPath(ByRef tvn As TreeNode) As Boolean
        ' Each checked path is appended with a leading comma, for example ",A,B".
        myCaller.sAddons &= "," & FlightPlanner.TreeView_GetPath(tvn)
        Return True
    End Function

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        FlightPlanner.TreeView_GetCheckedNodes(Me.TreeView1.Nodes(0), AddressOf SaveCheckedPath)
        If myCaller.sAddons = "" Then
            ' Answering No leaves the form open.
            If MsgBox("You have not specified any add-on folders. Exit anyway?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
            Me.Close()
        Else
            ' Drops the first comma: ",A,B" becomes "A,B".
            myCaller.sAddons = myCaller.sAddons.Substring(1)
            Me.Close()
        End If
    End Sub

End Class
End Namespace
