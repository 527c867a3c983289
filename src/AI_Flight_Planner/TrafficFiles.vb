' Lets the user tick folders or files in a directory tree, then gathers traffic .bgl files under
' the ticked nodes and, depending on FlightPlanner's shared mode flags, lists them, finds those
' that use the selected aircraft, validates them or converts them. The load handler adapts the
' caption and layout to the mode. The expand and click handlers pass this form's delegates into
' shared FlightPlanner tree routines. The Go handler fills listTrafficFiles through
' TreeView_GetCheckedNodes, SaveCheckedPath and the recursive ExpandDir, then processes each file
' and shows one combined report. FlightPlanner's airport list is backed up first and restored at
' the end, so its changes last only for the run.
Namespace AI_Flight_Planner
Public Class TrafficFiles

    ' ===========================================================================================================================
    ' Form to browse for folder or file and to find/convert/validate traffic files.
    ' NOTE: When browsing, only disks and folders are shown.
    'Exception is a handle to a drive that does not contain a disk.
    ' ===========================================================================================================================

    Public myCaller As FlightPlanner      'The Form that called us

    ''' <summary>
    ''' Full paths of the traffic files chosen for the current run; cleared at the start of each Go
    ''' click and filled by SaveCheckedPath and ExpandDir.
    ''' </summary>
    Private listTrafficFiles As New List(Of String)

    ''' <summary>
    ''' Reads the mode flags already set on FlightPlanner, so the caller must set exactly the mode
    ''' it wants before showing the form; conversion is the fallback when no other flag is set.
    ''' </summary>
    Private Sub TrafficFiles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Hide the conversion-only controls if this is a Validate/Find FS9 Files/Find AC operation
        Dim sizerec As New Size
        Dim pointrec As New Point
        Dim sCaption As String
        ' When several flags are set, Validate wins the caption over Find Aircraft, and Find
        ' Aircraft wins over Find FS9 Files.
        If FlightPlanner.bValidateFiles Or FlightPlanner.bFindFS9Files Or FlightPlanner.bFindACInTrafficFiles Then
            If FlightPlanner.bValidateFiles Then
                Me.Text = "Validate Traffic Files"
                btnGo.Text = "Validate"
            ElseIf FlightPlanner.bFindACInTrafficFiles Then
                Me.Text = "Find Aircraft in Traffic Files"
                btnGo.Text = "Find Aircraft"
            Else
                Me.Text = "Find FS9 Traffic Files"
                btnGo.Text = "Find Files"
            End If
            ' The rename option and the dimmed-folder note matter only for conversion, so they are
            ' hidden and the tree grows to 392x560 at (12,45) to fill their space.
            chkAdd_FS9.Visible = False
            lblDimmedFolders.Visible = False
            sizerec.Width = 392
            sizerec.Height = 560
            pointrec.X = 12
            pointrec.Y = 45
            TreeView1.Location = pointrec
            TreeView1.Size = sizerec
        Else
            sCaption = "Convert FS9 Traffic Files"
        End If

        'Populate treeview
        FlightPlanner.Treeview_Populate_DirectoryTree(TreeView1)

        'Disable goto button
        btnGo.Enabled = False
    End Sub

    ''' <summary>
    ''' Used as the folder test by FlightPlanner.TreeView_AfterExpand_DirectoryTree: a folder with
    ''' any subfolder counts at once, otherwise its top-level .bgl files are tested until one is a
    ''' traffic file.
    ''' </summary>
    Private Function ProcessExpandedNode_Dir(ByVal sDir As String) As Integer
        'Returns one of only two return codes to FlightPlanner.TreeView_AfterExpand_DirectoryTree:
        '1 if the folder contains subfolders or a traffic file, else 0.

        Dim bRet As Boolean

        bRet = (My.Computer.FileSystem.GetDirectories(sDir).Count > 0)
        If Not bRet Then
            'No subfolders, so the folder is of interest only if it contains a traffic file
            For Each sFile As String In My.Computer.FileSystem.GetFiles(sDir, _
                          Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.bgl")
                ' The second argument is True only in Find FS9 Files and Convert modes; every call
                ' in this form uses the same expression, so the tree shows the same files that a
                ' run would collect.
                bRet = Compiler.IsTrafficFile(sFile, Not (FlightPlanner.bValidateFiles Or FlightPlanner.bFindACInTrafficFiles))
                If bRet Then
                    Exit For
                End If
            Next
        End If
        ' VB converts True to -1, so negating gives 1 for a folder of interest and 0 otherwise.
        Return -CInt(bRet)
    End Function

    ''' <summary>
    ''' File test for the expanded tree, using the same mode-dependent check as the folder test.
    ''' </summary>
    Private Function ProcessExpandedNode_File(ByVal sFile As String) As Boolean

        Return (Compiler.IsTrafficFile(sFile, Not (FlightPlanner.bValidateFiles Or FlightPlanner.bFindACInTrafficFiles)))
    End Function

    ''' <summary>
    ''' When the shared expand routine reports a path it cannot read, the form closes instead of
    ''' showing a half-filled tree.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        If Not FlightPlanner.TreeView_AfterExpand_DirectoryTree(e.Node, AddressOf ProcessExpandedNode_Dir, _
                                                                AddressOf ProcessExpandedNode_File) Then
            Me.Close()
            'NOTE: Processing cannot continue due to an invalid path.  So exit form
            '      and leave it to the user to try again.
        End If
    End Sub

    ''' <summary>
    ''' Runs on NodeMouseClick despite its name: after the shared routine updates the clicked node's
    ''' check state, each top-level node is searched until any checked node is found, so Go is
    ''' enabled only while something is ticked; with no nodes it stays disabled.
    ''' </summary>
    Private Sub TreeView1_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        Dim bEnabled As Boolean
        Dim ip As Integer

        FlightPlanner.TreeView_AfterCheck(e.Node)

        For ip = 0 To TreeView1.Nodes.Count - 1
            bEnabled = FlightPlanner.TreeView_AnyNodesChecked(TreeView1.Nodes(ip))
            If bEnabled Then
                Exit For
            End If
        Next ip

        btnGo.Enabled = bEnabled
    End Sub

    ''' <summary>
    ''' Recursively adds every traffic file under sDir to listTrafficFiles; only the caller's
    ''' top-level call can return False, when the user cancels the whole-disk prompt.
    ''' </summary>
    Private Function ExpandDir(ByVal sDir As String) As Boolean
        'Returns FALSE if task is to be aborted

        Dim sPath As String

        ' A length of 3 or less means a drive root such as "C:\", so the prompt appears when a
        ' whole drive is ticked; deeper recursive calls have longer paths and never prompt.
        If sDir.Length <= 3 Then
            'Root directory
            If MsgBox("Searching the entire logical disk may take a while.  Continue?", MsgBoxStyle.OkCancel) = _
                                            vbCancel Then
                Return False
            End If
        End If

        ' Any nonzero result of the attribute And counts as True, so a folder with either Hidden
        ' or System set is skipped together with all its subfolders.
        For Each sPath In My.Computer.FileSystem.GetDirectories(sDir)
            'We want only to skip Hidden & System folders
            If My.Computer.FileSystem.GetDirectoryInfo(sPath).Attributes And (IO.FileAttributes.Hidden Or _
                                                                              IO.FileAttributes.System) Then
                'Skip Hidden and System folders, e.g., "Recycler" and "System Volume Information"
            Else
                'Recursive call
                ExpandDir(sPath)
                'NOTE: We ignore the ExpandDir return value
            End If
        Next

        ' Only this folder's own files are read here; deeper files are reached through the
        ' recursion above.
        For Each sPath In My.Computer.FileSystem.GetFiles(sDir, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.bgl")
            ' Here the flag uses the same test as the tree display.
            If Compiler.IsTrafficFile(sPath, Not (FlightPlanner.bValidateFiles Or FlightPlanner.bFindACInTrafficFiles)) Then
                'Only FS9 traffic files
                listTrafficFiles.Add(sPath)
            End If
        Next

        Return True
    End Function


    ''' <summary>
    ''' Callback for FlightPlanner.TreeView_GetCheckedNodes; a False return stops the walk and
    ''' cancels the run.
    ''' </summary>
    Private Function SaveCheckedPath(ByRef tvn As TreeNode) As Boolean
        'Returns FALSE if task is to be aborted

        Dim sPath As String

        ' A node without children is taken to be a file and is added only if it passes the traffic
        ' test; any other node is a folder searched on disk by ExpandDir, so every subfolder is
        ' included, not only those shown in the tree.
        If (tvn.FirstNode Is Nothing) Then
            'It is not a folder
            If Compiler.IsTrafficFile(FlightPlanner.TreeView_GetPath(tvn), Not (FlightPlanner.bValidateFiles Or FlightPlanner.bFindACInTrafficFiles)) Then
                listTrafficFiles.Add(FlightPlanner.TreeView_GetPath(tvn))
            End If
            Return True
        Else
            sPath = FlightPlanner.TreeView_GetPath(tvn)
            Return (ExpandDir(sPath))
        End If
    End Function

    ''' <summary>
    ''' Runs the chosen mode over every collected file, then restores FlightPlanner's airport state
    ''' and closes the form; each file's messages go into sReport_Errors and each finished file into
    ''' sReport_Files.
    ''' </summary>
    Private Sub btnConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click

        Dim listApBackup As New List(Of APListItem)
        Dim bHeaderWritten As Boolean   'So blank line may be output between messages for different files when necessary
        Dim bExists_File As Boolean
        Dim listAcBackup As List(Of ACListItem)
        Dim listAp As List(Of APListItem)
        Dim listConvertedFiles As New List(Of String)
        Dim listFp As List(Of FPListItem)
        Dim listMissingSidStar As New List(Of String)
        Dim listUnknownAirports As New List(Of String)

        listAp = New List(Of APListItem)
        listFp = New List(Of FPListItem)
        listAcBackup = New List(Of ACListItem)

        Dim iAP As Integer
        Dim ip As Integer

        Dim sFilename_File As String    'Filename Traffic??.bgl
        Dim sFilename_Output As String
        Dim sMsgProgressBar As String
        Dim sPath_File As String
        Dim sPath_Airport As String 'Airport's folder path
        Dim sPath_Output As String
        Dim sReport_Files As String     'Traffic files found, validated or converted
        Dim sReport_Errors As String
        Dim sReport_FP As String        'Messages for a single flight plan
        Dim sTitle_Airport As String
        Dim sTrafficFile As String
        Dim sTitle As String

        Dim apWork As APListItem
        Dim fpItem As FPListItem

        'Backup of AP data
        FlightPlanner.CopyListToArray_AP(listApBackup)

        'Replace master airport list if being used
        If Not FlightPlanner.bUseMasterAirportList Then
            ' With a separate airport list, the list is reloaded with True for the run and with
            ' False afterwards, both on cancel and at the end.
            FlightPlanner.GetAirportList(True)
            FlightPlanner.MakeAPIndicesLists()
        End If

        'Find & convert files
        listTrafficFiles.Clear()
        ' On cancel only the airport list is reset; no progress bar has been opened yet, and the
        ' form stays open so the user can change the ticks.
        If Not FlightPlanner.TreeView_GetCheckedNodes(TreeView1.Nodes(0), AddressOf SaveCheckedPath) Then
            If Not FlightPlanner.bUseMasterAirportList Then
                FlightPlanner.GetAirportList(False)
                FlightPlanner.MakeAPIndicesLists()
            End If
            Exit Sub
            '"Cancel" was selected
        End If

        If listTrafficFiles.Count > 0 Then
            If FlightPlanner.bValidateFiles Then
                sMsgProgressBar = "Validating"
            ElseIf FlightPlanner.bFindFS9Files Then
                sMsgProgressBar = "Listing"
            ElseIf FlightPlanner.bFindACInTrafficFiles Then
                sMsgProgressBar = "Searching"
            Else
                sMsgProgressBar = "Converting"
            End If
            FlightPlanner.NewProgressBar_1(listTrafficFiles.Count, sMsgProgressBar & " traffic files", _
                  "Find/Validate/Convert")

            'Initialise the messages
            sReport_FP = ""
            sReport_Errors = ""
            sReport_Files = ""

            'Decompile each FS9 traffic file and create a message with the airports of the FS9 traffic
            'files that are unknown.
            '        Loop through all the chosen FS9 traffic files.

            bHeaderWritten = False
            listUnknownAirports.Clear()
            sFilename_Output = ""
            sPath_Output = ""
            sPath_Airport = ""


            ' Find modes only record paths and never step the progress bar or check the abort
            ' flag; Validate and Convert do both and can stop early through bAbort.
            For Each sPath_File In listTrafficFiles
                If FlightPlanner.bFindFS9Files Then
                    sReport_Files += sPath_File & vbCrLf
                ElseIf FlightPlanner.bFindACInTrafficFiles Then
                    If Compiler.FindACInTrafficFile(sPath_File, _
                                                        FlightPlanner.GetSelectedTitle_AC) Then
                        sReport_Files += sPath_File & vbCrLf
                    End If
                Else
                    FlightPlanner.IncProgressBar_1(1)
                    Application.DoEvents()
                    If FlightPlanner.bAbort Then
                        Exit For
                    End If

                    ' ParseFilePath is relied on to fill the output folder, base filename and
                    ' airport folder, because the next lines read sFilename_Output and
                    ' sPath_Output.
                    FlightPlanner.ParseFilePath(sPath_File, sPath_Output, sFilename_Output, sPath_Airport)
                    sTitle_Airport = FlightPlanner.UniquePartOfFilename(sPath_File, "Traffic", False)
                    'sTitle_Airport used here as temp unique airport title
                    FlightPlanner.UpdateProgressBar_1(-1, sMsgProgressBar & " " & sFilename_Output)
                    FlightPlanner.lbAP.Items.Clear()

                    If sTitle_Airport = "" Then
                        sTitle_Airport = sFilename_Output
                    End If

                    ' A base name such as "TrafficEGLL_FS9" is cut by 4 characters to
                    ' "TrafficEGLL", and the airport title is cut by the same 4, so both are
                    ' assumed to carry the suffix.
                    If sFilename_Output.EndsWith("_FS9") Then
                        'Already suffixed
                        sTitle_Airport = sTitle_Airport.Substring(0, sTitle_Airport.Length - 4)
                        sFilename_Output = sFilename_Output.Substring(0, sFilename_Output.Length - 4)
                    ElseIf chkAdd_FS9.Checked Then
                        'FS9 format traffic file.  Rename by appending "_FS9". 
                        sTitle = sFilename_Output & "_FS9.bgl"
                        My.Computer.FileSystem.RenameFile(sPath_File, sTitle)
                        sPath_File = sPath_Output & "\" & sTitle
                    End If

                    'First time initialisation for different airport
                    sFilename_File = "Traffic" & sTitle_Airport & ".bgl"
                    sTrafficFile = sPath_Output & "\" & sFilename_File

                    Try
                        ' The work lists are reused for every file, so they are emptied to keep
                        ' one file's data out of the next.
                        listAp.Clear()
                        listFp.Clear()
                        listAcBackup.Clear()
                        If Compiler.DecompileTrafficBGL(sPath_File, listAp, listAcBackup, listFp) Then

                            'Traffic file
                            For Each apWork In listAp
                                FlightPlanner.PlaceItemInList_AP(apWork, -1)
                            Next
                            ' ip numbers the flight plans from 1 within each file for MsgNewLine.
                            ip = 1
                            bHeaderWritten = False
                            bExists_File = False 'Yet

                            listMissingSidStar.Clear()
                            For Each fpItem In listFp
                                Application.DoEvents()
                                sReport_FP = ""
                                ' Valid is reset before each plan so the checks below start from a
                                ' valid state.
                                fpItem.Valid = True
                                If FlightPlanner.bValidateFiles Then
                                    FlightPlanner.ValidateFP(fpItem, sReport_FP, "", Nothing, listMissingSidStar, Nothing, False)
                                Else
                                    FlightPlanner.ConvertFP9ToX(fpItem, sReport_FP, Nothing, listConvertedFiles, listMissingSidStar, False, True)
                                    If Not fpItem.Valid Then
                                        MsgBox("""" & sTrafficFile & """ contains serious errors and cannot be converted." & _
                                          "  Please refer to the consolidated report that will be output.")
                                    End If
                                End If
                                ' The uppercased file path is written as a header only before that
                                ' file's first message, so each file's messages appear in one
                                ' block.
                                If sReport_FP <> "" Then
                                    If Not bHeaderWritten Then
                                        sReport_Errors = sReport_Errors & vbCrLf & vbCrLf & sPath_File.ToUpper
                                    End If
                                    sReport_Errors = sReport_Errors & FlightPlanner.MsgNewLine(ip) & sReport_FP
                                    bHeaderWritten = True
                                End If
                                ip += 1
                            Next fpItem

                            'Add missing airports found
                            If listMissingSidStar.Count > 0 Then
                                ' The list is walked backwards so RemoveAt does not shift items
                                ' not yet visited. Airports with a known position move to
                                ' listUnknownAirports for the AirportList.dat note; the rest are
                                ' reported as missing for this file.
                                For iAP = listMissingSidStar.Count - 1 To 0 Step -1
                                    sTitle = listMissingSidStar(iAP)
                                    If FlightPlanner.PositionKnownByICAO_AP(sTitle) Then
                                        listMissingSidStar.RemoveAt(iAP)
                                        FlightPlanner.MakeUniqueList(listUnknownAirports, sTitle)
                                    End If
                                Next
                                If listMissingSidStar.Count > 0 Then
                                    If Not bHeaderWritten Then
                                        sReport_Errors = sReport_Errors & vbCrLf & vbCrLf & sPath_File.ToUpper
                                    End If
                                    sReport_Errors = sReport_Errors & _
                                               "Airport(s): " & FlightPlanner.UniqueListMsg(listMissingSidStar, False) & _
                                               " are missing from the decompiler airport list."
                                    bHeaderWritten = True
                                End If
                            End If

                            ' The converted file is written only when no message at all was
                            ' recorded for this file, so even one warning or missing airport stops
                            ' its output.
                            If Not FlightPlanner.bValidateFiles Then
                                'Where an FS9 traffic file has no valid flightplans it will 
                                '         produce a valid but empty file.

                                If Not bHeaderWritten Then
                                    'Compile and save the traffic file.
                                    sTitle = sPath_Output & "\" & sFilename_Output & "_FSX"
                                    ' An earlier _FSX.bgl is copied to .bak, overwriting any older
                                    ' backup, before compiling replaces it.
                                    If My.Computer.FileSystem.FileExists(sTitle & ".bgl") Then
                                        My.Computer.FileSystem.CopyFile(sTitle & ".bgl", sTitle & ".bak", True)
                                    End If
                                    listAp.Clear()
                                    FlightPlanner.SaveAirportFile(Nothing, listAp, Nothing, False)
                                    If Compiler.CompileTrafficFile(sTitle & ".bgl", listFp, listAp, listAcBackup, True) Then
                                        sReport_Files += FlightPlanner.GetLastElement(sPath_File) & vbCrLf
                                        sReport_FP = ""
                                    Else
                                        sReport_Errors += vbCrLf & vbCrLf & sPath_File.ToUpper & vbCrLf & "Failed to re-compile"
                                    End If
                                End If
                            Else
                                sReport_Files += FlightPlanner.GetLastElement(sPath_File) & vbCrLf
                                sReport_FP = ""
                            End If


                        End If

                    Catch ex As Exception
                        ' An exception ends the work on this file only: it is reported and the
                        ' loop moves on to the next file.
                        If FlightPlanner.bValidateFiles Then
                            sTitle = "validating"
                        Else
                            sTitle = "converting"
                        End If
                        MsgBox("AI Flight Planner encountered unexpected difficulty " & sTitle & " """ & sTrafficFile & _
                                    """." & vbCrLf & vbCrLf & ex.Message)
                    End Try
                End If
            Next

            If FlightPlanner.bValidateFiles Then
                sTitle = "were validated:"
            ElseIf FlightPlanner.bFindFS9Files Then
                sTitle = "were found:"
            ElseIf FlightPlanner.bFindACInTrafficFiles Then
                sTitle = "use the selected aircraft:"
            Else
                sTitle = "were successfully converted for use with FSX:"
            End If

            ' The section heading is added only when at least one file was listed, so an empty run
            ' shows only the other sections.
            If sReport_Files <> "" Then
                sReport_Files = vbCrLf & vbCrLf & "The following traffic files " & sTitle & vbCrLf & vbCrLf & sReport_Files
            End If

            If listUnknownAirports.Count > 0 Then
                sReport_Files = sReport_Files & vbCrLf & vbCrLf & "Airport(s): " & _
                                                                    FlightPlanner.UniqueListMsg(listUnknownAirports, False) & _
                                                                    " is/are not in AirportList.dat.  The " & _
                                                                    "positional information from the decompiled " & _
                                                                    "FS9 traffic file has been used."
            End If

            If sReport_Errors <> "" Then
                sReport_Errors = "The following errors or other situations exist:" & sReport_Errors
            End If

            If FlightPlanner.bValidateFiles Then
                sTitle = "VALIDATION REPORT"
            ElseIf FlightPlanner.bFindFS9Files Then
                sTitle = "FS9 TRAFFIC FILES"
            ElseIf FlightPlanner.bFindACInTrafficFiles Then
                sTitle = "AIRCRAFT IN TRAFFIC FILES"
            Else
                sTitle = "CONVERSION REPORT"
            End If
            ' Both sections go out as one message under a title chosen by the same mode precedence
            ' used when the form loads.
            FlightPlanner.OutputLongMsg(sReport_Files & vbCrLf & vbCrLf & sReport_Errors, sTitle)
        Else
            MsgBox("No FS9 traffic files found.")
        End If


        ' Called on both branches, including the one where no progress bar was opened.
        FlightPlanner.CloseProgressBar_1("Find/Validate/Convert")

        'Restore AP table entirely as it was before
        FlightPlanner.lbAP.Items.Clear()

        ' Rebuilds the shared airport list from the snapshot taken at the start, dropping every
        ' airport the files added.
        FlightPlanner.RestoreListFromArray(listApBackup)

        'Replace airport list if using separate list
        If Not FlightPlanner.bUseMasterAirportList Then
            FlightPlanner.GetAirportList(False)
            FlightPlanner.MakeAPIndicesLists()
        End If

        ' The form closes after every completed run; another run means opening it again.
        Me.Close()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

End Class
End Namespace
