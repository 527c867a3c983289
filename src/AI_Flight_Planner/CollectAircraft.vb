' Builds the flight planner's aircraft list by scanning folders for aircraft.cfg files. The root
' folders come from one of three sources picked by radio button: an Aircraft folder under the
' rbFS9 path, the SimObjectPaths entries of a .cfg file found for rbFSX, or the nodes checked in
' TreeView1. btnScan walks those roots to find aircraft folders. It reads each aircraft.cfg for
' airplane or helicopter entries that have a cruise speed and stores them in listAircraft as
' "title,speed" strings. The titles are then shown in lbAC to reorder, delete and save, or, when
' FlightPlanner.bRestoreCruiseSpeed is set, matched against FlightPlanner.cbAC at once. Both
' routes go through SendACItem, so listAircraft must be filled by a scan first.
Namespace AI_Flight_Planner
Public Class CollectAircraft

    Public myCaller As FlightPlanner
    Private tvnTopNode As TreeNode = Nothing
    ''' <summary>
    ''' Comma-separated list of root folders to scan. btnScan resets it, and it is filled either
    ''' there or through SaveCheckedPath; a leading comma is stripped before use.
    ''' </summary>
    Private sACFolders As String = ""
    ''' <summary>
    ''' Holds one "title,speed" entry per aircraft found by the last scan. It is sorted and
    ''' deduplicated by title in btnScan_Click and read by SendACItem.
    ''' </summary>
    Private listAircraft As New List(Of String)
    ''' <summary>
    ''' Both paths are read once on load; an empty value disables the matching radio button in
    ''' EnableButtons.
    ''' </summary>
    Private sPath_FS9 As String = ""
    Private sPath_FSX As String = ""


    Private Sub CollectAircraft_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        sPath_FS9 = FlightPlanner.GetRegItem("9.0", "EXE Path", True)
        sPath_FSX = FlightPlanner.GetRegItem("10.0", "SetupPath", True)

        ' Starts in list mode: the folder tree is hidden and lbAC is visible.
        ShowControls(False)

    End Sub

    ''' <summary>
    ''' Toggles between folder-selection mode (tree and its label visible) and list mode (lbAC
    ''' visible), then refreshes which buttons are enabled.
    ''' </summary>
    Private Sub ShowControls(ByVal fSelect As Boolean)

        TreeView1.Visible = fSelect
        lblExp.Visible = fSelect
        lbAC.Visible = Not fSelect
        EnableButtons()

    End Sub

    Private Sub rbSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles rbSelect.Click

        ' Clears both views so the tree is rebuilt fresh and no earlier scan results stay visible
        ' while folders are picked.
        TreeView1.Nodes.Clear()
        lbAC.Items.Clear()
        ShowControls(True)
        FlightPlanner.Treeview_Populate_DirectoryTree(Me.TreeView1)

    End Sub

    Private Sub rbFS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles rbFS9.Click, rbFSX.Click

        ' Choosing a fixed source discards the shown results and returns to list mode; the actual
        ' scan waits for btnScan.
        lbAC.Items.Clear()
        ShowControls(False)

    End Sub

    ''' <summary>
    ''' Callback passed to FlightPlanner.TreeView_AfterExpand_DirectoryTree. It applies the same
    ''' aircraft-folder test as ExpandDir, but hidden and system subfolders are not filtered out
    ''' here.
    ''' </summary>
    Private Function ProcessExpandedNode_Dir(ByVal sDir As String) As Integer

        'Returns -1 if this folder is "aircraft", 1 to expand it

        Dim sFolder As String
        Dim fModel, fTexture As Boolean

        fModel = False : fTexture = False
        sDir = sDir.ToUpper
        ' Subfolder names are matched by prefix, so "MODEL.ALT" or "TEXTURE.BLUE" count as well.
        ' The loop stops once both kinds have been seen.
        For Each sThisDir As String In My.Computer.FileSystem.GetDirectories(sDir)
            sFolder = FlightPlanner.GetLastElement(sThisDir).ToUpper
            If sFolder.StartsWith("MODEL") Then
                fModel = True
            ElseIf sFolder.StartsWith("TEXTURE") Then
                fTexture = True
            End If
            If fModel And fTexture Then Exit For
        Next sThisDir

        If fModel Then
            If fTexture Then
                ' A folder qualifies only with both subfolder kinds and at least one of the two
                ' config files. For example, model and texture folders without a .cfg file still
                ' return 1.
                If My.Computer.FileSystem.FileExists(sDir & "\Aircraft.cfg") Or _
                        My.Computer.FileSystem.FileExists(sDir & "\Sim.cfg") Then
                    Return -1
                End If
            End If
        End If
        Return 1

    End Function

    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) _
            Handles TreeView1.AfterExpand

        ' The form closes when the helper reports failure for the expanded node.
        If FlightPlanner.TreeView_AfterExpand_DirectoryTree(e.Node, _
                AddressOf ProcessExpandedNode_Dir, Nothing) = False Then _
                Me.Close()

    End Sub

    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) _
            Handles TreeView1.NodeMouseClick

        ' Forwards each clicked node to the shared check handler, which keeps the node's checked
        ' state in step for TreeView_GetCheckedNodes later.
        FlightPlanner.TreeView_AfterCheck(e.Node)


    End Sub

    ''' <summary>
    ''' Finds "&lt;sVer&gt;\&lt;sVer&gt;.cfg" in at most two passes: first under the per-user
    ''' roaming folder derived from LocalUserAppDataPath, then under CommonAppDataPath. It returns
    ''' "" after a message when neither exists.
    ''' </summary>
    Private Function GetCfgFilePath(ByVal sVer As String) As String

        Dim sPath As String
        Dim fAllUsers As Boolean = False
        Dim nPos As Integer

        Do
            If fAllUsers = True Then
                sPath = Application.CommonAppDataPath.ToUpper
            Else
                sPath = Application.LocalUserAppDataPath.ToUpper
                ' Two layouts are handled. For "...\LOCAL SETTINGS\APPLICATION DATA\..." the
                ' 15-character "\LOCAL SETTINGS" is cut out, leaving "...\APPLICATION DATA\...".
                ' Otherwise "\APPDATA\LOCAL\" becomes "\APPDATA\ROAMING\".
                nPos = sPath.IndexOf("\LOCAL SETTINGS")
                If nPos >= 0 Then sPath = sPath.Substring(0, nPos) & (sPath & "").Substring(nPos + 15).Trim
                If nPos < 0 Then sPath = sPath.Replace("\APPDATA\LOCAL\", "\APPDATA\ROAMING\")
            End If
            ' The path is cut just after the last "\APPLICATION DATA\" (18 characters) or
            ' "\ROAMING\" (9 characters), keeping the trailing backslash. For example,
            ' "C:\USERS\U\APPDATA\ROAMING\A\B" becomes "C:\USERS\U\APPDATA\ROAMING\".
            nPos = sPath.LastIndexOf("\APPLICATION DATA\")
            If nPos >= 0 Then
                sPath = (sPath & "").Substring(0, nPos + 18).Trim
            Else
                nPos = sPath.LastIndexOf("\ROAMING\")
                sPath = (sPath & "").Substring(0, nPos + 9).Trim
            End If
            ' When neither marker was found, nPos is -1 and the truncated path is discarded as "".
            If nPos > 0 Then
                sPath = sPath & "Microsoft\" & sVer & "\" & sVer & ".cfg"
                If My.Computer.FileSystem.FileExists(sPath) Then
                    Return sPath
                Else
                    sPath = ""
                End If
            Else
                sPath = ""
            End If

            ' The message appears only after the all-users pass has also failed. The first failure
            ' just switches to that pass.
            If fAllUsers = True Then
                MsgBox("Unable to find .cfg file for " & sVer & _
                        ".  Please use the ""select"" feature.")
                Exit Do
            Else
                fAllUsers = True
            End If
        Loop
        Return sPath

    End Function

    ''' <summary>
    ''' Adds to nCount the number of leaf folders (folders with no subfolders) below sDir. For
    ''' example, a root with A (empty) and B (holding B1 and B2) adds 3. The result sizes the
    ''' progress bar before ExpandDir runs.
    ''' </summary>
    Private Sub CountFolders(ByVal sDir As String, ByRef nCount As Integer)

        Dim sSubDir As String

        If sDir = "" Then Exit Sub
        Try
            Dim coll As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = _
                    My.Computer.FileSystem.GetDirectories(sDir, FileIO.SearchOption.SearchTopLevelOnly)
            If coll.Count > 0 Then
                Application.DoEvents()
                Try
                    For Each sSubDir In coll
                        CountFolders(sSubDir, nCount)
                    Next
                    ' A folder with subfolders is not counted itself; only its leaves are.
                    Exit Sub
                Catch ex As System.UnauthorizedAccessException
                    ' An access-denied folder ends the count for the rest of that subtree instead
                    ' of failing the whole scan.
                    Exit Sub
                End Try
            End If
            nCount += 1
        Catch ex As System.UnauthorizedAccessException
        End Try

    End Sub

    Private Function SaveCheckedPath(ByRef tvn As TreeNode) As Boolean

        ' Callback for TreeView_GetCheckedNodes. It appends each checked node's path with a
        ' leading comma, which btnScan removes later, and returns True each time.
        sACFolders &= "," & FlightPlanner.TreeView_GetPath(tvn)
        Return True

    End Function

    ''' <summary>
    ''' Runs the whole scan: it gathers root folders from the chosen source, sizes a progress bar,
    ''' and collects aircraft folders into listSearch. It then parses each aircraft.cfg into
    ''' listAircraft, removes duplicate titles, and either restores cruise speeds or shows the
    ''' titles in lbAC.
    ''' </summary>
    Private Sub btnScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScan.Click

        Dim fError As Boolean = False
        Dim listSearch As New List(Of String)
        Dim listWarn As New List(Of String)
        Dim sWarn As String = ""
        Dim fStatus As Boolean = True
        Dim listDuplicates As New List(Of String)
        Dim sBoxTitle As String = ""

        Dim nPos, nPosName, nPosNameEnd As Integer
        Dim listCheck As New List(Of String)
        Dim nCount As Integer

        Dim sSimulator As String
        Dim sCfg As String
        Dim sInputFile As String
        Dim sSearchLine, sDisplayLine, sTitle, sCruiseSpeed As String
        Dim myReader As System.IO.StreamReader

        sACFolders = ""
        If rbFS9.Checked Then
            sACFolders = sPath_FS9 & "\Aircraft"

        ElseIf rbFSX.Checked Then
            sCfg = GetCfgFilePath("FSX")
            If sCfg <> "" Then
                sInputFile = ""
                ' The cfg is read line by line: first skip to a line equal to "[MAIN]" (case
                ' ignored), then take SimObjectPaths entries until the next line that starts with
                ' "[".
                myReader = My.Computer.FileSystem.OpenTextFileReader(sCfg)
                Do Until myReader.EndOfStream = True
                    If myReader.ReadLine.ToUpper = "[MAIN]" Then Exit Do
                Loop
                Do Until myReader.EndOfStream = True
                    sCfg = myReader.ReadLine
                    If sCfg.StartsWith("[") Then Exit Do

                    If sCfg.ToUpper.StartsWith("SIMOBJECTPATHS.") Then
                        ' Appending "= " means a line with no "=" yields " ", which trims to ""
                        ' and is skipped. For example, "SimObjectPaths.0=SimObjects\Airplanes //
                        ' note" gives sPath_FSX & "\SimObjects\Airplanes".
                        sCfg = sCfg.Substring((sCfg & "= ").IndexOf("=") + 1)
                        sCfg = sCfg.Substring(0, (sCfg & ControlChars.NewLine).IndexOf(ControlChars.NewLine))
                        sCfg = sCfg.Substring(0, (sCfg & "//").IndexOf("//")).Trim
                        If sCfg <> "" Then
                            sACFolders &= "," & sPath_FSX & "\" & sCfg
                        End If
                    End If
                Loop
                myReader.Close() : myReader.Dispose()
            End If

        Else
            'get the checked drives
            FlightPlanner.TreeView_GetCheckedNodes(Me.TreeView1.Nodes(0), AddressOf SaveCheckedPath)
        End If

        If sACFolders = "" Then
            ' With no roots, the user can leave the form; either way nothing is scanned.
            If MsgBox("You have not specified any aircraft folders. Exit?", _
                    MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then Me.Close()
            Exit Sub
        End If

        If sACFolders.StartsWith(",") Then
            sACFolders = sACFolders.Substring(1)
        End If

        FlightPlanner.NewProgressBar_1(1, "Scanning aircraft folders", "Aircraft")

        Try
            'expand the directories
            nCount = 0
            ' The first pass only counts leaf folders so that the progress bar can be created with
            ' a total before ExpandDir walks the same roots.
            For Each sDir As String In Split(sACFolders, ",")
                CountFolders(sDir, nCount)
            Next
            nCount *= 1
            FlightPlanner.NewProgressBar_1(nCount, "Scanning aircraft folders", "Aircraft")
            For Each sDir As String In Split(sACFolders, ",")
                ExpandDir(sDir, listSearch)
            Next
        Catch ex As Exception
            MsgBox("Unable to identify aircraft folders." & ControlChars.NewLine & _
                    ex.Message)
            fError = True
        End Try

        listAircraft.Clear()
        ' Parsing is skipped when folder discovery failed or the user aborted through the progress
        ' bar.
        If fError = False And FlightPlanner.bAbort = False Then

            Try
                For Each sRootSearchPath As String In listSearch
                    Application.DoEvents()
                    If FlightPlanner.bAbort Then Exit For

                    sCfg = sRootSearchPath & "\aircraft.cfg"
                    If My.Computer.FileSystem.FileExists(sCfg) Then
                        Try
                            sInputFile = My.Computer.FileSystem.ReadAllText(sCfg)
                            fStatus = True
                            ' The [general] section runs from its "[" up to just before the next
                            ' "["; appending "[" makes the last section end at the end of the
                            ' file. nPosNameEnd is measured from nPos+1, so Substring(nPos,
                            ' nPosNameEnd+1) spans exactly that section.
                            nPos = sInputFile.IndexOf("[general]", StringComparison.OrdinalIgnoreCase)
                            If nPos >= 0 Then
                                nPosNameEnd = (sInputFile & "[").Substring(nPos + 1).IndexOf("[")
                                sSearchLine = (sInputFile & " ").Substring(nPos, nPosNameEnd + 1)
                                nPosName = sSearchLine.IndexOf("category", StringComparison.OrdinalIgnoreCase)
                                If nPosName <> -1 Then nPosName += sSearchLine.Substring(nPosName).IndexOf("=")
                                If nPosName >= 0 Then
                                    ' The category value runs from after "=" to the end of its
                                    ' line, trimmed and lowercased, so "Category = Airplane" gives
                                    ' "airplane". Other categories are skipped.
                                    sSimulator = (sSearchLine & " ").Substring(nPosName + 1).Split(ControlChars.Cr, ControlChars.Lf)(0).Trim.ToLower
                                    If sSimulator = "airplane" Or sSimulator = "helicopter" Then
                                        sCruiseSpeed = ""
                                        nPos = sInputFile.IndexOf("[reference speeds]", StringComparison.OrdinalIgnoreCase)
                                        If nPos >= 0 Then
                                            nPosNameEnd = (sInputFile & "[").Substring(nPos + 1).IndexOf("[")
                                            sSearchLine = (sInputFile & " ").Substring(nPos, nPosNameEnd + 1)
                                            nPosName = sSearchLine.IndexOf("cruise_speed", StringComparison.OrdinalIgnoreCase)
                                            If nPosName <> -1 Then nPosName += sSearchLine.Substring(nPosName).IndexOf("=")
                                            If nPosName >= 0 Then
                                                ' Val reads only the leading number, so
                                                ' "cruise_speed=250 // kt" stores "250". Without a
                                                ' cruise_speed key the string stays "" and no
                                                ' entries are added for this file.
                                                sCruiseSpeed = Val((sSearchLine & " ").Substring(nPosName + 1).Trim)
                                                If sCruiseSpeed <> "" Then
                                                    nPos = 0
                                                    Do
                                                        ' Each pass searches from nPos, which is moved one
                                                        ' past the last "[fltsim." match, so every
                                                        ' [fltsim.N] section is visited in turn until none
                                                        ' remain.
                                                        nPosName = sInputFile.Substring(nPos).IndexOf("[fltsim.", StringComparison.OrdinalIgnoreCase)
                                                        If nPosName = -1 Then Exit Do
                                                        nPos += (nPosName + 1)
                                                        If sInputFile.Substring(nPos - 1, 8).ToLower <> "[fltsim." Then Exit Do
                                                        nPosNameEnd = (sInputFile & "[").Substring(nPos + 1).IndexOf("[")
                                                        sSearchLine = (sInputFile & "  ").Substring(nPos, nPosNameEnd + 1)
                                                        nCount = Val((sSearchLine & " ").Substring(8))
                                                        nPosName = sSearchLine.IndexOf("title", StringComparison.OrdinalIgnoreCase)
                                                        If nPosName <> -1 Then
                                                            nPosNameEnd = (sSearchLine.Substring(nPosName) & ControlChars.NewLine).IndexOf(ControlChars.NewLine) + nPosName
                                                            nPosName += sSearchLine.Substring(nPosName).IndexOf("=")
                                                        End If
                                                        ' The check that the character is "=" rejects the
                                                        ' case where IndexOf found no "=": nPosName then
                                                        ' points just before "title", not at an equals sign.
                                                        ' nPosNameEnd > nPosName guards against a missing
                                                        ' line end.
                                                        If nPosName >= 0 AndAlso sSearchLine(nPosName) = "=" AndAlso nPosNameEnd > nPosName Then
                                                            sTitle = sSearchLine.Substring(nPosName + 1, nPosNameEnd - nPosName - 1).Trim
                                                            ' Surrounding double quotes are dropped, so
                                                            ' title="Sample Jet" becomes Sample Jet. A lone
                                                            ' quote character is left as is.
                                                            If sTitle.StartsWith("""") And sTitle.EndsWith("""") And sTitle.Length > 1 Then
                                                                sTitle = sTitle.Substring(1, sTitle.Length - 2)
                                                            End If
                                                            ' Each livery section adds its own title with the
                                                            ' file's shared cruise speed.
                                                            listAircraft.Add(sTitle & "," & sCruiseSpeed)
                                                        End If
                                                    Loop
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            MsgBox("Unable to read file ""aircraft.cfg""." & ControlChars.NewLine & ex.Message)
                        End Try
                    End If
                    ' Advances the bar once per aircraft folder, whether or not its cfg yielded
                    ' entries.
                    FlightPlanner.IncProgressBar_1(1)
                    If FlightPlanner.bAbort Then Exit For
                Next
            Catch ex As Exception
                MsgBox("Unable to collect aircraft." & ControlChars.NewLine & ex.Message)
                fError = True
            End Try
        End If

        listAircraft.Sort()
        ' Clearing all three radio buttons disables btnScan until a source is chosen again.
        rbFS9.Checked = False : rbFSX.Checked = False : rbSelect.Checked = False
        FlightPlanner.CloseProgressBar_1("Aircraft")

        If listAircraft.Count > 1 Then
            ' After sorting, entries with the same title are adjacent. Walking backwards removes
            ' each entry whose predecessor has the same title, so the one that sorts first
            ' survives. For example, "Alpha,120" and "Alpha,95" keep "Alpha,120". The title is
            ' taken up to the last comma, so commas inside titles are kept.
            For nPos = listAircraft.Count - 1 To 1 Step -1
                sBoxTitle = listAircraft.Item(nPos)
                sBoxTitle = sBoxTitle.Substring(0, sBoxTitle.LastIndexOf(","))
                If listAircraft.Item(nPos - 1).StartsWith(sBoxTitle & ",") Then
                    FlightPlanner.MakeUniqueList(listDuplicates, sBoxTitle)
                    listAircraft.RemoveAt(nPos)
                End If
            Next
            If listDuplicates.Count > 0 Then sBoxTitle = "The following aircraft were duplicated in the selected folders: " & FlightPlanner.UniqueListMsg(listDuplicates, True) & ControlChars.NewLine & ControlChars.NewLine & "The first-encountered has been saved."
        End If
        If FlightPlanner.bRestoreCruiseSpeed Then
            ' Restore mode: every title already in cbAC is looked up in the new scan and sent back
            ' with its reference number. Titles not found are collected for the warning, and the
            ' form closes only when all were restored.
            For nPos = 0 To FlightPlanner.cbAC.Items.Count - 1
                sBoxTitle = FlightPlanner.GetTitleByIndex_AC(nPos)
                fStatus = SendACItem(FlightPlanner.GetRefNoByIndex_AC(nPos), sBoxTitle, False)
                If Not fStatus Then FlightPlanner.MakeUniqueList(listWarn, sBoxTitle)
            Next
            If listWarn.Count > 0 Then
                MsgBox("Cruise speed was not restored for the following aircraft: " & FlightPlanner.UniqueListMsg(listWarn, True))
            Else
                Me.Close()
            End If
        Else
            If listDuplicates.Count > 0 Then MsgBox(sBoxTitle)
            lbAC.Items.Clear()
            ' Only the title part of each entry is shown; the speed stays in listAircraft for
            ' SendACItem.
            For nPos = 0 To listAircraft.Count - 1
                sBoxTitle = listAircraft.Item(nPos)
                nPosName = sBoxTitle.LastIndexOf(",")
                lbAC.Items.Add(sBoxTitle.Substring(0, nPosName))
            Next nPos
            ShowControls(False)
        End If

    End Sub

    Private Sub ExpandDir(ByVal sDir As String, ByRef list As List(Of String))

        If sDir = "" Then Exit Sub

        Dim nAttr As Integer
        Dim sFolder As String
        Dim fModel, fTexture As Boolean
        Dim sSubDir As String
        Dim coll As System.Collections.ObjectModel.ReadOnlyCollection(Of String)

        Try
            coll = My.Computer.FileSystem.GetDirectories(sDir, FileIO.SearchOption.SearchTopLevelOnly)
        Catch ex As System.UnauthorizedAccessException
            Exit Sub
        End Try

        sDir = sDir.ToUpper
        If coll.Count > 0 Then
            Application.DoEvents()
            If FlightPlanner.bAbort Then Exit Sub
            Try
                fModel = False : fTexture = False
                For Each sSubDir In coll
                    FlightPlanner.IncProgressBar_1(1)
                    nAttr = My.Computer.FileSystem.GetDirectoryInfo(sSubDir).Attributes
                    If (nAttr And (IO.FileAttributes.Hidden + IO.FileAttributes.System)) = 0 Then
                        sFolder = FlightPlanner.GetLastElement(sSubDir).ToUpper
                        If sFolder.StartsWith("MODEL") Then
                            fModel = True
                        ElseIf sFolder.StartsWith("TEXTURE") Then
                            fTexture = True
                        End If
                        If fModel And fTexture Then Exit For
                    End If
                Next sSubDir

                If fModel Then
                    If fTexture Then
                        If My.Computer.FileSystem.FileExists(sDir & "\Aircraft.cfg") Or _
                                My.Computer.FileSystem.FileExists(sDir & "\Sim.cfg") Then
                            GoTo ClimbTree
                        End If
                    End If
                End If
                For Each sSubDir In My.Computer.FileSystem.GetDirectories(sDir, FileIO.SearchOption.SearchTopLevelOnly)
                    ExpandDir(sSubDir, list)
                Next
                Exit Sub

ClimbTree:      list.Add(sDir)
                Exit Sub

            Catch ex As System.UnauthorizedAccessException
                Exit Sub
            End Try
        End If
        FlightPlanner.IncProgressBar_1(1)

    End Sub

    ''' <summary>
    ''' Derives every button state from the current selection: up and down need exactly one selected
    ''' item that is not already at that edge, delete needs at least one, and save needs a non-empty
    ''' list.
    ''' </summary>
    Private Sub EnableButtons()

        rbFS9.Enabled = Not sPath_FS9 = ""
        rbFSX.Enabled = Not sPath_FSX = ""
        btnScan.Enabled = (rbFS9.Checked Or rbFSX.Checked Or rbSelect.Checked)
        Dim fOnlyOne As Boolean = (lbAC.SelectedIndices.Count = 1)
        btnUp.Enabled = (fOnlyOne AndAlso lbAC.SelectedIndex > 0)
        btnDn.Enabled = (fOnlyOne AndAlso lbAC.SelectedIndex < lbAC.Items.Count - 1)
        btnDelete.Enabled = (lbAC.SelectedIndices.Count > 0)
        btnSave.Enabled = lbAC.Items.Count > 0

    End Sub

    ''' <summary>
    ''' Relies on EnableButtons having enabled Up or Down only for a single selection away from the
    ''' relevant edge, so nPos±1 stays within the list.
    ''' </summary>
    Private Sub btnUpDn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click, btnDn.Click

        Dim nPos As Integer = lbAC.SelectedIndex
        Dim sList As String = lbAC.Items.Item(nPos).ToString
        lbAC.Items.RemoveAt(nPos)
        If sender Is btnUp Then
            nPos -= 1
        Else
            nPos += 1
        End If
        lbAC.Items.Insert(nPos, sList)
        lbAC.SelectedIndex = nPos
        EnableButtons()

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        Dim indexes As System.Windows.Forms.ListBox.SelectedIndexCollection = lbAC.SelectedIndices
        Dim i As Integer
        If indexes.Count = 0 Then Exit Sub
        ' Removing the highest indexes first keeps the lower selected indexes pointing at the same
        ' items.
        For i = indexes.Count - 1 To 0 Step -1
            lbAC.Items.RemoveAt(indexes.Item(i))
        Next
        EnableButtons()

    End Sub

    ''' <summary>
    ''' Replaces the planner's aircraft list with lbAC's contents in their shown order. Each title
    ''' gets reference number position+1, for example 1, 2, 3 from the top, and nACHighestRefNo is
    ''' reset first.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        FlightPlanner.ClearList_AC()
        FlightPlanner.cbAC.BeginUpdate()
        FlightPlanner.nACHighestRefNo = 0
        For nPos As Integer = 0 To lbAC.Items.Count - 1
            SendACItem(nPos + 1, lbAC.Items.Item(nPos).ToString, 1)
        Next
        FlightPlanner.RefreshList_AC(-1)
        FlightPlanner.cbAC.EndUpdate()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Finds sTitle in listAircraft, ignoring case, and sends its speed with nRefNo and nAdd to
    ''' FlightPlanner.MakeListItem_AC. It returns True only when the title was found and that call
    ''' did not return -1. The restore path passes False, which becomes 0 for nAdd.
    ''' </summary>
    Private Function SendACItem(ByVal nRefNo As Integer, ByRef sTitle As String, ByVal nAdd As Integer) As Boolean

        Dim nPos, nSpeed As Integer
        Dim sEntry As String

        SendACItem = False
        ' Every entry carries ",speed", so the first entry that starts with the title and a comma
        ' holds its speed. If none does, nPos is left at Count.
        nPos = listAircraft.Count
        For nIdx As Integer = 0 To listAircraft.Count - 1
            If listAircraft.Item(nIdx).StartsWith(sTitle & ",", StringComparison.OrdinalIgnoreCase) Then nPos = nIdx : Exit For
        Next
        If nPos < listAircraft.Count Then
            sEntry = listAircraft.Item(nPos)
            ' The prefix check confirms that the entry holds this title's speed.
            If sEntry.StartsWith(sTitle & ",", StringComparison.OrdinalIgnoreCase) Then
                ' The speed is the text after "title,"; for example, "Sample Jet,250" with title
                ' "Sample Jet" gives 250.
                nSpeed = Val(sEntry.Substring((sTitle & ",").Length))
                SendACItem = Not (FlightPlanner.MakeListItem_AC(nRefNo, nSpeed, "", nAdd, Nothing) = -1)
            End If
        End If

    End Function

    Private Sub lbAC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbAC.SelectedIndexChanged
        EnableButtons()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
End Namespace
