Namespace WindowsApplication1
Public Class ConvertTrafficFiles

    ''' <summary>
    ''' Owning form; it supplies the progress bar, the abort flag, ConvertFP9ToX, the airport list
    ''' lbAP and the report output. Nothing in this class assigns it.
    ''' </summary>
    Public myCaller As FlightPlanner
    ''' <summary>
    ''' Full paths of matching .bgl files, appended to by GetCheckedNodes and ExpandDir and cleared
    ''' at the start of each Convert click.
    ''' </summary>
    Friend alTrafficFiles As New ArrayList

    Private Sub ConvertTrafficFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim strDrvPath As String
            Dim Drv As IO.DriveInfo
            Dim tvNode As TreeNode

            ' Each drive gets a root node plus an empty-text placeholder child, so the expand
            ' glyph shows and AfterExpand knows the node still needs filling.
            For Each Drv In IO.DriveInfo.GetDrives
                ' Drops the trailing backslash, e.g. "C:\" becomes "C:", so GetPath can join node
                ' texts with "\" without doubling it.
                strDrvPath = Mid(Drv.Name, 1, Len(Drv.Name) - 1)

                tvNode = TreeView1.Nodes.Add(strDrvPath)
                tvNode.Nodes.Add("")
            Next Drv
        Catch ex As Exception
            MsgBox("Unable to populate the Airport list treeview." & vbCrLf & ex.Message)
        End Try

        ' Nothing is checked yet, so both Convert buttons stay off until the click handler finds a
        ' checked node.
        btnConvert_All.Enabled = False
        btnConvert_APs.Enabled = False

    End Sub


    ''' <summary>
    ''' Walks up to the root, prefixing each ancestor's text and a backslash. E.g. node "Traffic"
    ''' under "Scenery" under "C:" gives "C:\Scenery\Traffic"; a drive root yields only "C:", and
    ''' callers add the slash.
    ''' </summary>
    Private Function GetPath(ByVal tvn As TreeNode) As String
        Dim strPath As String = tvn.Text

        While (tvn.Parent IsNot Nothing)
            tvn = tvn.Parent
            strPath = tvn.Text & "\" & strPath
        End While

        Return strPath
    End Function


    Private Sub TreeView1_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        Dim tvNode As TreeNode
        Dim tvChild As TreeNode
        Dim strPath, strLastItemOfPath As String
        Dim fIsTrafficFolder As Boolean


        Try
            tvNode = e.Node

            ' The placeholder marks a node not yet filled; removing it first means any later
            ' expansion skips this whole block.
            If tvNode.FirstNode.Text = "" Then
                tvNode.FirstNode.Remove()

                strPath = GetPath(tvNode)

                ' A bare drive such as "C:" refers to the current directory on that drive, so the
                ' slash is added to reach the root.
                If Len(strPath) = 2 Then
                    strPath = strPath & "\"
                End If

                ' A missing or unreadable path, such as an empty drive, is greyed and left with no
                ' children.
                If Not My.Computer.FileSystem.DirectoryExists(strPath) Then
                    tvNode.ForeColor = Color.Gray
                    Exit Sub
                End If

                'First add every child folder that has child folder(s) of its own or contains FS9 traffic files
                For Each strFolderSpec As String In My.Computer.FileSystem.GetDirectories(strPath)
                    ' Prefixing "\" guarantees InStrRev finds a match, and the position in the
                    ' prefixed string is the index just after the last slash in the original. E.g.
                    ' "C:\A\B" gives 6, and Mid from 6 yields "B".
                    strLastItemOfPath = Mid(strFolderSpec, InStrRev("\" & strFolderSpec, "\"))
                    'Skip System Volume Information and RECYCLER folders
                    If strLastItemOfPath = "System Volume Information" Or strLastItemOfPath = "RECYCLER" Then GoTo CheckNextFolder

                    'Include folder if has a child folder
                    Try
                    ' A folder qualifies if it has any subfolder at all, without looking inside
                    ' it; otherwise it qualifies only if one of its top-level .bgl files passes
                    ' IsFS9TrafficFile.
                    fIsTrafficFolder = (My.Computer.FileSystem.GetDirectories(strFolderSpec).Count > 0)

                    If Not fIsTrafficFolder Then
                        For Each strFileSpec As String In My.Computer.FileSystem.GetFiles(strFolderSpec, FileIO.SearchOption.SearchTopLevelOnly, "*.bgl")
                            fIsTrafficFolder = IsFS9TrafficFile(strFileSpec)
                            If fIsTrafficFolder Then Exit For
                        Next strFileSpec
                    End If
                    Catch exDir As UnauthorizedAccessException
                        ' A folder that can't be read is left out instead of ending the whole
                        ' expansion.
                        fIsTrafficFolder = False
                    End Try

                    If fIsTrafficFolder Then
                        tvChild = tvNode.Nodes.Add(strLastItemOfPath)
                        tvChild.Nodes.Add("")
                    End If
CheckNextFolder:
                Next strFolderSpec

                If tvNode.GetNodeCount(False) = 0 Then tvNode.ForeColor = Color.Gray

                strLastItemOfPath = Mid(strPath, InStrRev("\" & strPath, "\"))
                'Skip System Volume Information and RECYCLER folders
                If strLastItemOfPath = "System Volume Information" Or strLastItemOfPath = "RECYCLER" Then Exit Sub

                'include child files that are FS9 traffic files
                For Each strFileSpec As String In My.Computer.FileSystem.GetFiles(strPath, FileIO.SearchOption.SearchTopLevelOnly, "*.bgl")
                    ' Files are added as plain children with no placeholder; GetCheckedNodes
                    ' relies on that to tell a file node from an unexpanded folder.
                    If IsFS9TrafficFile(strFileSpec) Then tvNode.Nodes.Add(Mid(strFileSpec, InStrRev("\" & strFileSpec, "\")))
                Next strFileSpec

            End If
        Catch ex As Exception
            MsgBox("Unable to populate the Traffic Folder treeview." & vbCrLf & ex.Message)
            ' Any other error closes the dialog after the message is shown.
            Me.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Handles NodeMouseClick and works from e.Node.Checked as it stands when the event fires. It
    ''' fixes ancestors first, then the node's own children, then the button state.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        Dim tvn As TreeNode = Nothing
        Dim i As Integer
        Dim fAnyNodesChecked As Boolean

        '*** Checked states of parents and children must go hand in hand ***
        '1. If a child was checked, ensure that all of its ultimate parents are also checked.
        '2. If a parent was checked, ensure that all of its children are also checked.


        '***************************************************************************************
        '1. If a child was checked, ensure that all of its ultimate parents are also marked
        '***************************************************************************************
        If Not e.Node.Checked Then
            ' Only unchecking reaches this block; checking a child leaves its parents as they are.
            If e.Node.Parent IsNot Nothing Then
                ' e.Node is one of the siblings and is unchecked here, so the loop always ends
                ' False and the parent gets unchecked. Every higher ancestor is unchecked as well.
                Dim strSibling As Boolean = False

                'check for any unchecked siblings
                tvn = e.Node.Parent.FirstNode
                While tvn IsNot Nothing
                    strSibling = tvn.Checked
                    If Not strSibling Then Exit While
                    tvn = tvn.NextNode
                End While

                'Set parent's checked state to that of child's siblings
                e.Node.Parent.Checked = strSibling
                ' Ancestors above the parent take the same value, so unchecking any node clears
                ' its whole chain up to the root.
                tvn = e.Node.Parent.Parent
                While tvn IsNot Nothing
                    tvn.Checked = strSibling
                    tvn = tvn.Parent
                End While

            End If
        End If


        '***************************************************************************************
        '2. If a parent was checked, ensure that all of its children are also checked.
        '***************************************************************************************
        tvn = e.Node.FirstNode
        If tvn IsNot Nothing Then
            ' A node still holding only the placeholder is left alone; ExpandDir covers that
            ' folder's contents at convert time.
            If tvn.Text <> "" Then
                Do
                    tvn.Checked = e.Node.Checked
                    tvn = tvn.NextNode
                Loop While tvn IsNot Nothing
            End If
        End If


        '***************************************************************************************
        '3. Disable the Convert buttons if nothing is checked
        '***************************************************************************************
        For i = 0 To TreeView1.Nodes.Count - 1
            ' Stops at the first root whose subtree contains a checked node.
            fAnyNodesChecked = AnyNodesChecked(TreeView1.Nodes(i))
            If fAnyNodesChecked Then Exit For
        Next

        btnConvert_All.Enabled = fAnyNodesChecked
        btnConvert_APs.Enabled = fAnyNodesChecked

    End Sub


    ''' <summary>
    ''' Depth-first search that returns True as soon as this node or any descendant is checked.
    ''' </summary>
    Private Function AnyNodesChecked(ByVal rootNode) As Boolean
        If rootNode.Checked Then
            Return True
        End If

        For Each childNode As TreeNode In rootNode.Nodes
            If AnyNodesChecked(childNode) = True Then
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Walks the tree in pre-order without descending into checked nodes: a checked node is handled
    ''' as a whole and the walk moves on to its next sibling, while an unchecked node is entered.
    ''' strChecked gathers only commas, one per checked node; the caller tests the result only for
    ''' "*", which means the user cancelled a whole-drive search.
    ''' </summary>
    Private Function GetCheckedNodes(ByVal tvn As TreeNode, ByVal strChecked As String) As String
        Dim tvnNext As TreeNode

        If tvn Is Nothing Then Return ""

        If tvn.Checked Then

            strChecked = strChecked & ","

            ' A checked node with no children is treated as a file if a file exists at its path. An
            ' unexpanded folder still has its placeholder, so it goes to ExpandDir instead.
            If tvn.FirstNode Is Nothing AndAlso My.Computer.FileSystem.FileExists(GetPath(tvn)) Then
                If IsFS9TrafficFile(GetPath(tvn)) Then
                    alTrafficFiles.Add(GetPath(tvn))
                End If
            Else
                ' A checked folder, expanded or not, is searched on disk recursively; declining
                ' the drive prompt aborts the walk with "*".
                If Not ExpandDir(GetPath(tvn)) Then Return "*"
            End If

            tvnNext = tvn.NextNode

        ElseIf tvn.FirstNode IsNot Nothing Then

            tvnNext = tvn.FirstNode

        Else

            tvnNext = tvn.NextNode

        End If

        ' With no sibling left, climbs to the nearest ancestor that has a next sibling; climbing
        ' above a root ends the walk.
        While tvnNext Is Nothing
            tvn = tvn.Parent

            If tvn Is Nothing Then
                Return strChecked
            Else
                tvnNext = tvn.NextNode
            End If
        End While

        ' Each visited node adds one level of recursion, so depth grows with the number of nodes
        ' walked, not with tree depth.
        Return GetCheckedNodes(tvnNext, strChecked)

    End Function


    ''' <summary>
    ''' Adds every matching .bgl file under strDir, subfolders first and then the folder's own
    ''' files. Returns False only when the user declines the whole-drive prompt; nested calls ignore
    ''' the result.
    ''' </summary>
    Private Function ExpandDir(ByVal strDir As String) As Boolean

        If Len(strDir) = 2 Then strDir = strDir & "\"

        ' Once the slash is added, a length of 3 or less means a drive root such as "C:\".
        If Len(strDir) <= 3 Then
            If MsgBox("Searching the entire logical disk may take a while.  Continue?", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Return False
        End If

        Dim strLastItemOfPath As String

        ' An access-denied error anywhere in this folder silently ends the rest of this folder's
        ' scan, and the call still returns True.
        Try
        For Each strSubDir As String In My.Computer.FileSystem.GetDirectories(strDir)
            strLastItemOfPath = Mid(strSubDir, InStrRev("\" & strSubDir, "\"))
            'Skip System Volume Information and RECYCLER folders
            If strLastItemOfPath = "System Volume Information" Or strLastItemOfPath = "RECYCLER" Then GoTo CheckNextFolder
            ExpandDir(strSubDir)
CheckNextFolder:
        Next

        strLastItemOfPath = Mid(strDir, InStrRev("\" & strDir, "\"))

        'Skip System Volume Information and RECYCLER folders
        If strLastItemOfPath = "System Volume Information" Or strLastItemOfPath = "RECYCLER" Then
            Return True
        End If

        For Each strFile As String In My.Computer.FileSystem.GetFiles(strDir, FileIO.SearchOption.SearchTopLevelOnly, "*.bgl")
            If IsFS9TrafficFile(strFile) Then alTrafficFiles.Add(strFile)
        Next strFile
        Catch exDir As UnauthorizedAccessException
        End Try

        Return True

    End Function


    ''' <summary>
    ''' Reads the start of the file and requires an 18-byte signature plus two marker bytes, at
    ''' offsets 184 and 224; all three tests must pass.
    ''' </summary>
    Private Function IsFS9TrafficFile(ByVal strPath) As Boolean
        Dim bytRefID() As Byte = {&H1, &H0, &H56, &H9D, &H98, &H0, &HAA, &H62, &H67, &HFF, _
                                  &HFF, &HFF, &HFF, &HFF, &H0, &H0, &H0, &H0}
        ' A 225-byte buffer (indexes 0 to 224), just large enough to hold the last marker.
        Dim byts(255 - 31) As Byte

        'Read the first 225 bytes from the traffic file
        Dim fi As New System.IO.FileInfo(strPath)
        Dim fstream As IO.FileStream = fi.OpenRead()
        ' For a file shorter than 225 bytes the rest of the buffer stays zero, so the marker tests
        ' then fail.
        fstream.Read(byts, 0, 225)
        fstream.Close()

        'Look at the first 18 bytes for the traffic File Refernce ID
        Dim i As Integer
        For i = 0 To 17
            If byts(i) <> bytRefID(i) Then Exit For
        Next

        ' i passes 17 only when the loop ran to completion without Exit For, that is, when all 18
        ' bytes matched.
        Return (i > 17 And byts(184) = 1 And byts(224) = 3)

    End Function


    Private Sub btnConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConvert_All.Click, btnConvert_APs.Click

        Dim AFile As IO.StreamReader = Nothing
        Dim Afile1 As IO.StreamWriter = Nothing
        Dim astrFiles() As String

        ' Rebuilt on every click so files from an earlier run are not processed again.
        alTrafficFiles.Clear()
        ' Starts at the first root; the walk reaches the other roots through NextNode.
        Dim strChecked As String = GetCheckedNodes(TreeView1.Nodes(0), "")

        If strChecked = "*" Then Exit Sub

        If alTrafficFiles.Count > 0 Then

            Dim MyAC As New AIFPC_DLL.AIFPC
            Dim fAny, fDaysSpecifiedInFP As Boolean
            Dim LC, LC3 As Integer
            Dim strfile, strFlightPlanFile, strFPTextFile, strTrafficFrom, strFileName, strAircraftFile, strLine, strTrafficTo As String
            Dim lstMissingAirports As New ArrayList
            Dim strMsg As String = ""
            Dim strErr As String = ""
            Dim strFSXTraffic As String = ""

            fAny = False

            myCaller.NewProgressBar(alTrafficFiles.Count, "Converting traffic files", "Convert")

            For Each strfile In alTrafficFiles
                Application.DoEvents()
                ' Abort is checked before and after each file, so a stop takes effect between
                ' files and the report is still shown.
                If myCaller.fAbort Then GoTo GetOut

                ' LC points just after the last backslash. E.g. "D:\T\traffic_x.bgl" gives LC 6,
                ' strTrafficFrom "D:\T" and strFileName "traffic_x.bgl".
                LC = InStrRev("\" + strfile, "\")
                strTrafficFrom = strfile.Substring(0, LC - 1)
                strFileName = Mid(strfile, LC)

                ' Names starting with "Traffic" are used in place with the prefix dropped, e.g.
                ' "Traffic_x.bgl" becomes "_x.bgl". Other files are copied into Work as "Traffic_"
                ' plus the name, so strFileName starts with "_" either way.
                If UCase(strFileName).StartsWith("TRAFFIC") Then
                    strFileName = strFileName.Substring(7)

                    strFlightPlanFile = strfile
                Else
                    strFileName = "_" & strFileName
                    strFlightPlanFile = Application.StartupPath & "\Work\Traffic" & strFileName
                    My.Computer.FileSystem.CopyFile(strfile, strFlightPlanFile, True)
                End If


                ' Appending "." guarantees a match; the name is cut at its first dot, e.g.
                ' "_x.bgl" becomes "_x.txt".
                LC = InStr(strFileName & ".", ".")
                strFileName = strFileName.Substring(0, LC - 1) + ".txt"

                strFPTextFile = Application.StartupPath + "\Work\Flightplans" + strFileName

                strTrafficTo = Application.StartupPath & "\Work\Airports" + strFileName

                If My.Computer.FileSystem.FileExists(strFPTextFile) Then
                    My.Computer.FileSystem.DeleteFile(strFPTextFile)
                End If

                If Not MyAC.DecompileBGL(strFlightPlanFile, Application.StartupPath + "\Work", True) And My.Computer.FileSystem.FileExists(strFPTextFile) Then

                    AFile = My.Computer.FileSystem.OpenTextFileReader(strFPTextFile, System.Text.Encoding.ASCII)
                    LC = 1
                    fAny = False
                    fDaysSpecifiedInFP = False

                    lstMissingAirports.Clear()

                    Afile1 = My.Computer.FileSystem.OpenTextFileWriter(strFPTextFile + ".new", False, System.Text.Encoding.ASCII)

                    Do Until AFile.EndOfStream
                        Application.DoEvents()

                        strLine = AFile.ReadLine
                        If LC = 1 Then
                            ' Only the very first line can be the days header; it is consumed and
                            ' not copied to the .new file.
                            If strLine = "//FSXDAYS=TRUE" Then
                                fDaysSpecifiedInFP = True
                                strLine = AFile.ReadLine
                            End If
                        End If

                        ' Only AC# lines are converted and written, so every other line is dropped
                        ' from the .new file.
                        If strLine.StartsWith("AC#") Then
                            strErr = ""


                            ' The seventh argument is True only for the Convert All button and
                            ' only when no days header was read. A False return leaves the line
                            ' out and adds strErr under a heading naming the file, written once
                            ' per file.
                            If myCaller.ConvertFP9ToX(strLine, LC, strErr, strTrafficTo, lstMissingAirports, False, ((Not fDaysSpecifiedInFP) And sender Is btnConvert_All), True) Then
                                Afile1.WriteLine(strLine)
                            Else

                                If Not fAny Then
                                    strMsg = strMsg & vbCrLf & vbCrLf & UCase(strfile) & vbCrLf
                                End If
                                strMsg = strMsg & strErr
                                fAny = True
                            End If
                        End If
                        LC = LC + 1
                    Loop


                    If lstMissingAirports.Count > 0 Then
                        strMsg = strMsg & vbCrLf & "Airport(s): " & myCaller.UniqueListMsg(lstMissingAirports) & " is/are either not available in FSX or no positional information could be found."
                    End If
                    AFile.Close()
                    Afile1.Close()

                    ' A single failed line leaves the original file untouched and skips
                    ' recompiling; the scratch files are still deleted below.
                    If Not fAny Then

                        If My.Computer.FileSystem.FileExists(strfile & ".bak") = True Then
                            My.Computer.FileSystem.DeleteFile(strfile & ".bak")
                        End If

                        ' RenameFile takes a bare new name, so the original becomes name.bak in
                        ' its own folder. An older .bak is deleted first because a rename can't
                        ' overwrite an existing file.
                        My.Computer.FileSystem.RenameFile(strfile, Mid(strfile, InStrRev("\" & strfile, "\")) & ".bak")

                        My.Computer.FileSystem.DeleteFile(strFPTextFile)

                        ' The .new file takes over the Flightplans name, which is the path
                        ' CompileFP is given.
                        My.Computer.FileSystem.RenameFile(strFPTextFile + ".new", ("Flightplans" + strFileName))

                        My.Computer.FileSystem.DeleteFile(strTrafficTo)

                        ' Rewrites the Airports file from every lbAP entry whose fifth field is
                        ' non-empty: the name plus three values with a period as decimal
                        ' separator.
                        Afile1 = My.Computer.FileSystem.OpenTextFileWriter(strTrafficTo, False, System.Text.Encoding.ASCII)

                        For LC3 = 0 To myCaller.lbAP.Items.Count - 1
                            astrFiles = myCaller.GetAPListItemByIndex(LC3)
                            If astrFiles(4) <> "" Then Afile1.WriteLine(astrFiles(0) & "," & myCaller.PeriodAsDecSeperator(astrFiles(4)) & "," & myCaller.PeriodAsDecSeperator(astrFiles(5)) & "," & myCaller.PeriodAsDecSeperator(astrFiles(6)))
                        Next

                        Afile1.Close()

                        ' A False return counts as success, and the report then lists Traffic plus
                        ' the base name plus "_FSX.bgl".
                        If Not MyAC.CompileFP(strFPTextFile, strTrafficFrom, True, False, False, True, True) Then
                            strFSXTraffic = strFSXTraffic + "Traffic" + Mid(strFileName, 1, InStr(strFileName, ".") - 1) + "_FSX.bgl" + vbCrLf
                            strErr = ""
                        Else
                            strMsg = strMsg & vbCrLf & vbCrLf & UCase(strfile) & vbCrLf & "Failed to re-compile"
                        End If
                    End If

                    ' Only the Work copy is deleted; a file used in place is never removed here.
                    If strFlightPlanFile <> strfile Then
                        If My.Computer.FileSystem.FileExists(strFlightPlanFile) Then
                            My.Computer.FileSystem.DeleteFile(strFlightPlanFile)
                        End If
                    End If

                    If My.Computer.FileSystem.FileExists(strFPTextFile) = True Then
                        My.Computer.FileSystem.DeleteFile(strFPTextFile)
                    End If

                    If My.Computer.FileSystem.FileExists(strTrafficTo) Then
                        My.Computer.FileSystem.DeleteFile(strTrafficTo)
                    End If

                    strAircraftFile = Application.StartupPath + "\Work\Aircraft" + strFileName
                    If My.Computer.FileSystem.FileExists(strAircraftFile) Then
                        My.Computer.FileSystem.DeleteFile(strAircraftFile)
                    End If
                Else
                    strMsg = strMsg & vbCrLf & vbCrLf & UCase(strfile) & vbCrLf & "Unable to decompile"
                End If
                myCaller.IncProgressBar(1)
                Application.DoEvents()

                If myCaller.fAbort Then GoTo GetOut
            Next

GetOut:
            ' The report lists converted files first, then errors, and each heading is added only
            ' when its part has content.
            If strFSXTraffic <> "" Then strFSXTraffic = vbCrLf & vbCrLf & "The following traffic files were successfully converted for use with FSX:" & vbCrLf & vbCrLf & strFSXTraffic
            If strMsg <> "" Then strMsg = vbCrLf & vbCrLf & "The following errors arose during conversion:" & strMsg
            myCaller.OutputLongMsg(strFSXTraffic & strMsg, "CONVERSION REPORT")
        Else
            MsgBox("No FS9 traffic files found.")
        End If

        ' Also reached after an abort, since GetOut falls through to this line.
        myCaller.CloseProgressBar("Convert")

    End Sub


    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

End Class
End Namespace
