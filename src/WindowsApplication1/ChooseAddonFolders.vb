' Lets the user tick add-on folders in a lazily loaded folder tree and hands the chosen paths back
' to the calling CollectAirports form. Each tree node holds one path segment, so GetPath rebuilds
' a full path by walking up through the parents. A blank child node marks a folder whose children
' are not loaded yet: the expand handler swaps it for real subfolders, and the click handler stops
' at it. On exit, GetCheckedNodes turns the ticks into a comma-separated path list in
' myCaller.strAddons.
Namespace WindowsApplication1
Public Class ChooseAddonFolders
    Public myCaller As CollectAirports
    Private Sub ChooseAddonFolders_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim drv As IO.DriveInfo
        Dim nod As TreeNode

        'Add drives to form
        Try
            For Each drv In IO.DriveInfo.GetDrives()
                ' Drops the last character of the drive name, so "C:\" becomes "C:". The blank
                ' child gives every drive an expand button before anything is read from disk.
                nod = TreeView1.Nodes.Add(Mid(drv.Name, 1, Len(drv.Name) - 1))
                nod.Nodes.Add("")
            Next drv

        Catch ex As Exception
            MsgBox("Unable to populate the Airport list treeview." & vbCrLf & ex.Message)
        End Try
    End Sub
    Private Function GetPath(ByVal tvn As TreeNode) As String
        Dim strNodePath As String
        strNodePath = tvn.Text
        Do While Not tvn.Parent Is Nothing
            ' Example: the chain "C:" > "Addons" > "Foo" gives "C:\Addons\Foo".
            strNodePath = tvn.Parent.Text & "\" & strNodePath
            tvn = tvn.Parent
        Loop
        Return strNodePath
    End Function

    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        Dim st As String
        Dim strDirPart As String
        Try
            Dim nod As TreeNode = e.Node
            If nod.FirstNode.Text = "" Then
                nod.FirstNode.Remove()
                Dim strPath As String = GetPath(nod)
                ' A bare drive text such as "C:" gets a backslash so the drive's root folder is
                ' listed.
                If Len(strPath) = 2 Then
                    strPath &= "\"
                End If
                For Each st In My.Computer.FileSystem.GetDirectories(strPath)
                    ' Putting "\" in front shifts InStrRev's result by one, so Mid starts just
                    ' after the last backslash: for "C:\Addons" it returns "Addons".
                    strDirPart = Mid(st, InStrRev("\" & st, "\"))
                    If strDirPart = "System Volume Information" Then

                    ElseIf strDirPart = "RECYCLER" Then
                    Else
                        Dim n As TreeNode = nod.Nodes.Add(strDirPart)
                        Dim blAdd As Boolean = False
                        Try
                            For Each str As String In My.Computer.FileSystem.GetDirectories(st)
                                strDirPart = UCase(Mid(str, InStrRev("\" & str, "\")))
                                ' A placeholder is added only if some subfolder is named something
                                ' other than SCENERY or TEXTURE. A folder with no subfolders keeps
                                ' blAdd False and gets no expand button.
                                blAdd = strDirPart <> "SCENERY" And strDirPart <> "TEXTURE"
                                If blAdd Then
                                    Exit For
                                End If
                            Next
                        Catch exDenied As UnauthorizedAccessException
                            ' A folder that cannot be read gets no expand button instead of
                            ' aborting the whole listing.
                            blAdd = False
                        End Try
                        If blAdd Then
                            n.Nodes.Add("")
                        End If

                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Unable to populate the Addon Directory treeview." & vbCrLf & ex.Message)
            Me.Close()
        End Try
    End Sub
    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        Dim node As TreeNode = Nothing

        If (e.Node.Checked = False) Then
            If (e.Node.Parent IsNot Nothing) Then
                ' Stays True only if every sibling, the clicked node included, is checked. The
                ' loop stops at the first unchecked one.
                Dim allBrothersChecked As Boolean = False
                node = e.Node.Parent.FirstNode

                Do Until (node Is Nothing)
                    allBrothersChecked = node.Checked
                    If Not (allBrothersChecked) Then Exit Do
                    node = node.NextNode
                Loop
                Dim anc As TreeNode = e.Node.Parent
                Do Until (anc Is Nothing)
                    anc.Checked = allBrothersChecked
                    anc = anc.Parent
                Loop
            End If
        End If

        node = e.Node.FirstNode
        If node IsNot Nothing Then
            ' Children that have not been loaded yet, shown by the blank placeholder, are left
            ' alone.
            If node.Text = "" Then Exit Sub
            Do While Not node Is Nothing
                node.Checked = e.Node.Checked
                node = node.NextNode
            Loop
        End If
    End Sub

    Private Function GetCheckedNodes(ByVal tvn As TreeNode, ByVal strAddons As String) As String
        If tvn Is Nothing Then
            Return ""
        Else
            Dim t As TreeNode

            ' A checked node stands for its whole subtree, so its path is recorded and its
            ' children are skipped.
            If tvn.Checked Then
                strAddons &= "," & GetPath(tvn)
                t = tvn.NextNode
            Else
                If tvn.FirstNode Is Nothing Then
                    t = tvn.NextNode
                Else
                    t = tvn.FirstNode
                End If
            End If

            ' Climbs to the nearest ancestor that has a next sibling. Running past the top-level
            ' nodes ends the walk.
            Do While t Is Nothing
                tvn = tvn.Parent
                If tvn Is Nothing Then
                    Return strAddons
                End If
                t = tvn.NextNode
            Loop
            strAddons = GetCheckedNodes(t, strAddons)
        End If

        Return strAddons
    End Function
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        myCaller.strAddons = GetCheckedNodes(TreeView1.Nodes(0), "")
        If myCaller.strAddons = "" Then
            If MsgBox("You have not specified any add-on folders. Exit anyway?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
        Else
            ' Removes the leading comma, so ",C:,D:\Games" becomes "C:,D:\Games".
            myCaller.strAddons = Mid(myCaller.strAddons, 2)
        End If
        Me.Close()
    End Sub
End Class
End Namespace
