Option Strict Off
Option Explicit On

Namespace AIFP
Module TrafficFiles
    ''' <summary>
    ''' Copy of the tree selection; only its count is read, to decide whether any processing or
    ''' report happens.
    ''' </summary>
    Dim listTrafficFiles As New List(Of String)
    ''' <summary>
    ''' Shared between ProcessTrafficFiles and the tree callback CheckTrafficFile, so it must be set
    ''' before TreeView.ShowTree runs; it is handed to IsTrafficFile for every candidate file.
    ''' </summary>
    Dim bFS9FilesOnly As Boolean = False

    ''' <summary>
    ''' Progress and abort state is read from AIFP.bAbort between files and flight plans, and all
    ''' results are gathered into two strings that form one report at the end.
    ''' </summary>
    Public Sub ProcessTrafficFiles(ByVal sender As Object)
        '*******************************************************************
        'PROCEDURE:     ProcessTrafficFiles
        'DESCRIPTION:   Validate, convert or scan selected traffic files
        'PARAMETERS:    sender - the menu item that was clicked, returns nothing
        'CALLS:         Utilities.BackupFile
        '               Utilities.BrowseFolders
        '               Utilities.GetLastElement
        '               Utilities.MakeUniqueList_Str
        '               Utilities.MsgNewLine
        '               Utilities.ParseFilePath
        '               Utilities.UniquePartOfFilename
        '               Utilities.UniqueListMsg
        '               Utilities.OutputLongMsg
        '               ProgressBar.CloseProgressBars
        '               ProgressBar.IncProgressBar_1
        '               ProgressBar.NewProgressBar_1
        '               ProgressBar.UpdateProgressBars_1
        '               AIFP.GetSelectedTitle_AC
        '               AIFP.AddToList_AP
        '               AIFP.ConvertFP9ToX
        '               AIFP.GetListItemByICAO_AP
        '               AIFP.ListUsedACandAP
        '               AIFP.ListMissingACsAndAPs
        '               AIFP.PositionKnownByICAO_AP
        '               AIFP.SaveList_AP
        '               AIFP.RestoreList_AP
        '               AIFP.ValidateFP
        '               Compiler.DecompileTrafficBGL
        '               Compiler.CompileTrafficFile
        '               Compiler.IsTrafficFile
        '               Compiler.FindACInTrafficFile
        '               TreeView.Initialize
        '               TreeView.ShowTree
        '*******************************************************************
        Dim listAP As New List(Of APListItem)
        Dim apListItem As APListItem
        Dim listDistinctAC As New List(Of ACListItem)
        ' Marks that the current file's upper-cased path heading is already in sMsgValidated, so
        ' each file gets one heading however many messages follow.
        Dim bDecompiled As Boolean
        Dim bValidating As Boolean
        Dim bTfcFound As Boolean
        Dim bConverting As Boolean
        Dim bSuccess As Boolean
        Dim bFSXTarget As Boolean
        Dim bSeriousError As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim sPath As String
        Dim sTemp As String
        Dim sName As String
        Dim sNumeral As String
        Dim flightPlanListItem As FPListItem
        Dim sMsgErr As String
        ' Despite its name, this collects the per-file result lines (found, matching, converted or
        ' validated files) that head the final report.
        Dim sMsgMissing As String
        ' Collects error and warning details, grouped under each file's upper-cased path.
        Dim sMsgValidated As String
        Dim sMsgActivity As String
        Dim sTitle As String
        Dim sPathDest As String
        Dim sPathFileBGL As String
        Dim sPathFileSPB As String
        Dim sPathFileDir As String
        Dim sAPListItem As String
        Dim colSelectedAC As New List(Of String)
        ' ICAO codes used by the current file's flight plans; this feeds both the missing-airport
        ' check and the airport list that is compiled.
        Dim lAirportICAOs As New List(Of String)
        Dim lMissingAirports As New List(Of String)
        Dim lFlightPlans As New List(Of String)
        ' Aircraft reference numbers used by the current file's flight plans; these are later used
        ' to drop unused aircraft before compiling.
        Dim listRefNos As New List(Of Integer)
        Dim listDistinctAP As New List(Of APListItem)
        Dim listFP9 As New List(Of FPListItem)
        Dim listAC As New List(Of ACListItem)

        '***** Initialize *****
        ' Prompt for a tree of files from which to select.
        bValidating = (sender Is AIFP.mnuFile_ValidateFiles)
        ' The mode is chosen by reference equality with the menu items; bSuccess marks the
        ' aircraft-scan mode.
        bTfcFound = (sender Is AIFP.mnuFile_FindFS9Files)
        bSuccess = (sender Is AIFP.mnuAC_FindACInTraffic)
        bConverting = (sender Is AIFP.mnuFile_ConvertTraffic)
        TreeView.Initialize()
        TreeView.bTree_Path = True
        ' Convert and find modes pass True through CheckTrafficFile to IsTrafficFile, while
        ' validation and aircraft scan pass False.
        bFS9FilesOnly = (bConverting Or bTfcFound)
        If bConverting Then
            TreeView.sTitle = "Traffic Files Conversion"
            TreeView.sInstructions = "Select FS9 traffic files/folders to convert"
            TreeView.sChkUser = "Add ""_FS9"" suffix to FS9 traffic files (if not already suffixed)"
            TreeView.sBtnGo = "&Convert"
        ElseIf bValidating Then
            TreeView.sTitle = "Traffic Files Validation"
            TreeView.sInstructions = "Select traffic files/folders for validation"
            TreeView.sChkUser = "Eliminate unused airports and aircraft"
            TreeView.sBtnGo = "&Validate"
        ElseIf bSuccess Then
            TreeView.sTitle = "Scan for Selected Aircraft"
            TreeView.sInstructions = "Select traffic files/folders for to be scanned"
            TreeView.sBtnGo = "&Find Aircraft"
        ElseIf bTfcFound Then
            TreeView.sTitle = "Find FS9 Traffic Files"
            TreeView.sInstructions = "Select traffic files/folders for to be scanned."
            TreeView.sBtnGo = "&Find Files"
        End If
        TreeView.sFileTemplate = "*.bgl"
        TreeView.bCheckboxes = True
        TreeView.bFiles = True
        ' Every candidate file offered by the tree is qualified by CheckTrafficFile before it can
        ' be listed.
        TreeView.pQualify_File = New TreeView.ProcessQualify_Dir(AddressOf CheckTrafficFile)
        TreeView.ShowTree()
        ' With nothing selected, the If below is skipped and the method ends without a report.
        listTrafficFiles = New List(Of String)(TreeView.listSelected)

        '***** Process Traffic Files *****
        If listTrafficFiles.Count > 0 Then
            If bValidating Then
                sNumeral = "Validating"
                sMsgActivity = "were validated:"
                sTitle = "VALIDATION REPORT"
            ElseIf bTfcFound Then
                sNumeral = "Listing"
                sMsgActivity = "were found:"
                sTitle = "FS9 TRAFFIC FILES"
            ElseIf bSuccess Then
                sNumeral = "Searching"
                sMsgActivity = "use the selected aircraft:"
                sTitle = "AIRCRAFT IN TRAFFIC FILES"
            Else
                sNumeral = "Converting"
                sMsgActivity = "were successfully converted for use with FSX:"
                sTitle = "CONVERSION REPORT"
            End If

            ' Prompt for the destination folder.
            sPathDest = ""
            If bConverting Then
                sPathDest = BrowseFolders(AIFP.sLastTfcFileDir, "Please select the destination folder for the FSX traffic files")
                ' An empty folder from BrowseFolders ends the method before the progress bar or
                ' the list snapshot exist, so there is nothing to undo.
                If sPathDest = "" Then Exit Sub
            End If

            ' Traffic files found or selected for conversion.
            ProgressBar.NewProgressBar_1(listTrafficFiles.Count, sNumeral & " traffic files", "Find/Validate/Convert")
            sMsgErr = ""
            sMsgValidated = ""
            sMsgMissing = ""
            bDecompiled = False
            lFlightPlans.Clear()
            sPathFileBGL = ""
            sPathFileDir = ""
            sPathFileSPB = ""
            ' The airport list box is cleared and refilled for every file, so its contents are
            ' snapshotted here and restored at Abort; BeginUpdate and EndUpdate bracket the same
            ' span.
            AIFP.lbAP.BeginUpdate()
            AIFP.SaveList_AP(listAP)
            For Each sPath In TreeView.listSelected
                ProgressBar.IncProgressBar_1(1)
                ' Jumping to Abort skips the remaining files but still restores the airport list
                ' and outputs whatever was gathered so far.
                If AIFP.bAbort Then GoTo Abort
                If bTfcFound Then
                    ' Simply list the find FS9 file.
                    sMsgMissing = sMsgMissing & sPath & vbNewLine
                ElseIf bSuccess Then
                    ' Check for using selected aircraft.
                    If FindACInTrafficFile(sPath, AIFP.GetSelectedTitle_AC()) Then _
                        sMsgMissing = sMsgMissing & sPath & vbNewLine
                Else
                    Try
                        ' ParseFilePath splits the path into folder, base name and a third part;
                        ' the base name has no extension, since ".bgl" and "_FS9.bgl" are appended
                        ' to it below.
                        ParseFilePath(sPath, sPathFileDir, sPathFileBGL, sPathFileSPB)
                        sName = UniquePartOfFilename(sPath, "Traffic", False)
                        ProgressBar.UpdateProgressBars_1(-1, -1, sNumeral & " " & sPathFileBGL)
                        If sName = "" Then sName = sPathFileBGL
                        ' Example: base name "Traffic_X_FS9" becomes "Traffic_X", so the converted
                        ' output is "Traffic_X_FSX.bgl" rather than "Traffic_X_FS9_FSX.bgl".
                        If sPathFileBGL.EndsWith("_FS9", StringComparison.InvariantCultureIgnoreCase) Then
                            ' Is already appended.
                            sPathFileBGL = sPathFileBGL.Substring(0, sPathFileBGL.Length - 4)
                        ElseIf bConverting AndAlso TreeView.bChkUser Then
                            ' Append "_FS9" if it doesn't really exist.
                            sTemp = sPathFileBGL & "_FS9.bgl"
                            My.Computer.FileSystem.RenameFile(sPath, sTemp)
                            sPath = sPathFileDir & "\" & sTemp
                        End If
                        listDistinctAP.Clear()
                        listFP9.Clear()
                        listAC.Clear()
                        ' Decompile the FS9 traffic file.
                        If DecompileTrafficBGL(sPath, listDistinctAP, listAC, listFP9) Then
                            ' If it's purely a traffic file, consider positional information in
                            ' the resulting .tfc file to be the airports we need to validate against
                            ' when decompiling traffic files.
                            ProgressBar.NewProgressBar_2(listDistinctAP.Count + listFP9.Count, "Loading traffic file data", "Convert")
                            AIFP.lbAP.Items.Clear()
                            For Each apListItem In listDistinctAP
                                ProgressBar.IncProgressBar_2(1)
                                If AIFP.bAbort Then Exit For
                                sMsgErr = ""
                                ' sMsgErr is reset before each call and again before the
                                ' flight-plan loop, so airport-loading messages never reach the
                                ' report.
                                AIFP.AddToList_AP(apListItem, sMsgErr, False)
                            Next
                            If AIFP.bAbort Then GoTo Abort

                            ' We need to build list of ac and ap used in all flight plans in the .tfc.
                            ProgressBar.UpdateProgressBars_2(-1, -1, "Validating and converting flight plans")
                            ' One-based flight plan counter used by MsgNewLine to label messages;
                            ' it advances for every plan, whether or not it has errors.
                            i = 1
                            bDecompiled = False
                            bSeriousError = False
                            listRefNos.Clear()
                            lAirportICAOs.Clear()
                            lMissingAirports.Clear()
                            For Each flightPlanListItem In listFP9
                                ProgressBar.IncProgressBar_2(1)
                                If AIFP.bAbort Then Exit For
                                Application.DoEvents()
                                sMsgErr = ""
                                ' The plan is presumed valid, and only ValidateFP or ConvertFP9ToX
                                ' can mark it otherwise.
                                flightPlanListItem.Valid = True
                                If bValidating Then
                                    AIFP.ValidateFP(flightPlanListItem, sMsgErr, "", listRefNos, lAirportICAOs)
                                Else
                                    ' Convert to FSX syntax.
                                    AIFP.ConvertFP9ToX(flightPlanListItem, sMsgErr, lAirportICAOs, False, True)
                                    ' The validate branch collects reference numbers through
                                    ' ValidateFP's listRefNos argument; the convert branch needs
                                    ' this separate call to fill the same list.
                                    AIFP.ListUsedACandAP(flightPlanListItem, listRefNos, Nothing)
                                End If
                                ' Each invalid plan raises its own message box, and a single
                                ' invalid plan stops the whole file from being recompiled below.
                                If Not flightPlanListItem.Valid Then
                                    MsgBox("""" & sPath & """ contains serious errors and cannot be converted/compiled.  Please refer to the consolidated report that will be output.")
                                    bSeriousError = True
                                End If
                                ' Example: errors in plans 2 and 5 give one path heading followed
                                ' by two labelled entries.
                                If sMsgErr <> "" Then
                                    ' Build consolidated message for all flight plans in this traffic file.
                                    If Not bDecompiled Then sMsgValidated = sMsgValidated & vbNewLine & vbNewLine & sPath.ToUpper()
                                    bDecompiled = True
                                    sMsgValidated = sMsgValidated & MsgNewLine(i, "Flight Plan ") & sMsgErr
                                End If
                                i = i + 1
                            Next
                            If AIFP.bAbort Then GoTo Abort

                            ' List any missing aircraft and airports.
                            AIFP.ListMissingACsAndAPs(Nothing, lAirportICAOs, Nothing, lMissingAirports)
                            If lMissingAirports.Count > 0 Then
                                ' The loop runs backwards because RemoveAt shifts later items down
                                ' and would otherwise skip entries.
                                For j = lMissingAirports.Count - 1 To 0 Step -1
                                    ' Assume ICAO codes that exist in the traffic file.
                                    sTemp = lMissingAirports(j)
                                    If AIFP.PositionKnownByICAO_AP(sTemp) Then
                                        lMissingAirports.RemoveAt(j)
                                        MakeUniqueList_Str(lFlightPlans, sTemp)
                                    End If
                                Next
                                If lMissingAirports.Count > 0 Then
                                    If Not bDecompiled Then _
                                        sMsgValidated = sMsgValidated & vbNewLine & vbNewLine & sPath.ToUpper()
                                    sMsgValidated = sMsgValidated & vbNewLine & vbNewLine & _
                                        "Airport(s): " & UniqueListMsg(lMissingAirports, False) & " are missing from the decompiled airport list."
                                End If
                            End If
                            ProgressBar.CloseProgressBar_2()

                            ' Re-compile the FS9 traffic file if necessary.
                            If (bConverting Or TreeView.bChkUser) And Not bSeriousError Then
                                If bConverting Then
                                    bFSXTarget = True
                                    ' Example: destination "D:\Out" and base "Traffic_X" give
                                    ' "D:\Out\Traffic_X_FSX.bgl".
                                    sPath = sPathDest & "\" & sPathFileBGL & "_FSX.bgl"
                                Else
                                    ' In validate mode sPath still names the source file, so it is
                                    ' recompiled in place, using the compiler's current FSX
                                    ' setting; BackupFile below runs first.
                                    bFSXTarget = Compiler.bFSX
                                End If
                                BackupFile(sPath)
                                listDistinctAP.Clear()
                                ' Only airports referenced by flight plans and found in the list
                                ' box are compiled, which is how unused airports are eliminated.
                                For Each sAPListItem In lAirportICAOs
                                    ' Build the airport list from the airports used by the flight plans.
                                    apListItem = AIFP.GetListItemByICAO_AP(sAPListItem)
                                    If apListItem IsNot Nothing Then listDistinctAP.Add(apListItem)
                                Next

                                ' Compile only purely a traffic file.  If the file is, for example,
                                ' the airport file for user submitted airports, we need to use the
                                ' airports from the .apt file and not positional information in the
                                ' decompiled .tfc file that we use when decompiling FS9 traffic files.
                                ' IMPORTANT: Only compile traffic items that use modeldef AC's.
                                For j = listAC.Count - 1 To 0 Step -1
                                    If Not listRefNos.Contains(listAC(j).RefNo) Then
                                        listAC.RemoveAt(j)
                                    End If
                                Next
                                If CompileTrafficFile(sPath, listFP9, listDistinctAP, listAC, bFSXTarget) Then
                                    ' On success only the file name, not the full path, is listed
                                    ' in the result section.
                                    sMsgMissing = sMsgMissing & GetLastElement(sPath) & vbNewLine
                                Else
                                    If bValidating Then
                                        ' The user is cleaning up his resources.  If it fails it could
                                        ' be because the model index contains references, but doesn't
                                        ' have the the .MDL specified in fsTraffic_ModelData.xml.  The
                                        ' solution is hand editing the .XML.
                                        sMsgMissing = sMsgMissing & GetLastElement(sPath) & " - Failed to re-compile" & vbNewLine
                                    Else
                                        sMsgValidated = sMsgValidated & vbNewLine & vbNewLine & sPath.ToUpper() & vbNewLine & "Failed to re-compile"
                                    End If
                                End If
                            Else
                                ' Aircraft and airport have been validated for this flight plan.
                                If bValidating Then sMsgMissing = sMsgMissing & GetLastElement(sPath) & vbNewLine
                            End If
                        End If
                    Catch ex As Exception
                        ' An exception is reported for this file only, and the For Each loop
                        ' carries on with the next selected file.
                        MsgBox("AI Flight Planner encountered unexpected difficulty " & sNumeral.ToLower() & " """ & sPath & """." & vbNewLine & vbNewLine & ex.Message)
                    End Try
                End If
            Next
' Reached both at the normal end of the loop and from any GoTo Abort.
Abort:
            AIFP.RestoreList_AP(listAP)
            AIFP.lbAP.EndUpdate()
            ProgressBar.CloseProgressBars()

            ' Output errors or advise of success if no errors.
            If sMsgMissing <> "" Then sMsgMissing = vbNewLine + "The following traffic files " + sMsgActivity + vbNewLine + vbNewLine + sMsgMissing
            If sMsgValidated <> "" Then sMsgValidated = "The following errors or other situations exist:" + sMsgValidated
            OutputLongMsg(sMsgMissing & vbNewLine & vbNewLine & sMsgValidated, sTitle, "Traffic File Processing Report", Nothing, _
                lFlightPlans, "The positional information from the decompiled FS9 traffic file has been used.")
        End If
    End Sub

    ''' <summary>
    ''' Tree qualifier callback: it returns IsTrafficFile's result unchanged, and a negative value
    ''' means the file could not be opened, which also triggers a message box.
    ''' </summary>
    Private Function CheckTrafficFile(ByRef sPath As String) As Integer
        ' Checks an FS9 traffic file to see if it contains traffic.
        Dim i As Integer

        i = IsTrafficFile(sPath, bFS9FilesOnly)
        If i < 0 Then MsgBox("Unable to access/open " + sPath)
        Return i
    End Function
End Module
End Namespace
