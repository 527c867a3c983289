Namespace AIFP
Partial Public Class AIFP
    Inherits System.Windows.Forms.Form

#Region "Generic Procedures"
    ''' <summary>
    ''' Returns the string value holding the path to be used when comparing or validating CAM Node tags.
    ''' </summary>
    ''' <returns>String value identifying the preferred version of MSFS in order to determine the 
    ''' correct CAM path to be used</returns>
    ''' <remarks>Replaces code in various procedures to deal with the differences between the CAM path in
    ''' FS9 and FSX and to determine the preferred version of MSFS if both FS9 and FSX have been 
    ''' selected and exist.</remarks>
    Friend Function GetPreferredVersion() As String
        ' Precedence: ticked target boxes first (FSX before FS9), then the "Default Version is
        ' FSX" option, then whichever base path is set, FSX first. A version is returned only if
        ' its base path is not empty. Callers must handle the empty-string result, which comes
        ' after the user has already been shown a message.
        If chkTarget_FSX.Checked AndAlso sPath_FSX <> "" Then
            Return "FSX"
        ElseIf chkTarget_FS9.Checked AndAlso sPath_FS9 <> "" Then
            Return "FS9"
        ElseIf bDefaultToFSX AndAlso sPath_FSX <> "" Then
            Return "FSX"
        ElseIf Not bDefaultToFSX AndAlso sPath_FS9 <> "" Then
            Return "FS9"
        ElseIf sPath_FSX <> "" Then
            Return "FSX"
        ElseIf sPath_FS9 <> "" Then
            Return "FS9"
        Else
            MsgBox("Unable to perform this function because the version of Microsoft " & _
                "Flight Simulator to be used cannot be determined.  Please check the " & _
                """Default Version is FSX"" item under the Options menu or one of the " & _
                """Target Version"" checkboxes.")
            Return ""
        End If
    End Function
#End Region

#Region "Control-Update Procedures"
    Public Sub ListChanged_FP(ByVal nUpdated As Integer)
        ' Sign convention: a positive value marks the list as changed, a negative value marks it
        ' unchanged, and zero leaves the flag alone and only refreshes the label and buttons.
        If nUpdated <> 0 Then bListChanged_FP = nUpdated > 0
        lblListChanged_FP.Visible = bListChanged_FP
        EnableSaveFPControls()
    End Sub

    Private Sub BaseDataChanged()
        bBaseDataChanged = True
        ListChanged_LG(0)
    End Sub

    Private Sub ListChanged_LG(ByVal nUpdated As Integer)
        ' Same sign convention as ListChanged_FP. Any non-zero call also drops the pending-edit
        ' flag of the current leg.
        If nUpdated <> 0 Then
            bListChanged_LG = nUpdated > 0
            bCurrentLegChanged = False
        End If
        lblListChanged_LG.Visible = bListChanged_LG
        Dim nLegCt As Integer = lbLegs.Items.Count
        Dim bLegSelected As Boolean = (lbLegs.SelectedIndex <> -1)
        btnLegDelete.Enabled = bLegSelected
        ' An empty destination on the current leg means it is still being filled in. Insert and
        ' Add stay disabled until it has one, so only one incomplete leg can exist at a time.
        Dim bFPIncomplete As Boolean = (currentLeg.Dest_ICAO = "")
        btnLegInsert.Enabled = (bLegSelected AndAlso Not bFPIncomplete)
        btnLegAdd.Enabled = (nLegCt > 0 AndAlso Not bFPIncomplete)
        ' A new flight plan may be started when there are no legs, or when the current leg is
        ' complete.
        btnFPNew.Enabled = (nLegCt = 0) Or Not bFPIncomplete
        EnableSaveFPControls()
        EnableBaseFields()
        EnableLegFields()
        EnableLegSaveButton()
        EnableConsControls()
    End Sub

    ''' <summary>
    ''' Clears the base flight plan data from the base 'Flight Plan' tab and 'Legs' tab.
    ''' </summary>
    ''' <remarks>Calls ClearLegData to clear the leg-specific data from the 'Legs' tab.
    ''' Executed when mnuFP_New is selected from the toolstrip menu.</remarks>
    Private Sub ClearBaseData()
        ClearListSelection_AC()
        tbTailNumber.Text = ""
        ChkRepeat(False, -2)
        bCurrentFPWeekRepeat = False
        currentFP = Nothing
        sStartsAtAirport_ICAO = ""
        tbLevel.Text = "1"
        ClearLegData()
        lbLegs.Items.Clear()
        ListChanged_LG(-1)
    End Sub

    ''' <summary>
    ''' Clears all leg-specific data from the Legs tab.
    ''' </summary>
    ''' <remarks>Executed when one of the "New Leg" buttons on the flight plan or legs pages is selected.</remarks>
    Private Sub ClearLegData()
        tbFN.Text = ""
        tbDepTime.Text = ""
        tbOrig.Text = ""
        tbDest.Text = ""
        tbUserETA.Text = ""
        tbAlt.Text = ""
        chkTNG.Checked = False
        ChkDOWFromDay(False, -1)
        GetLegDistanceAndETA(False)
    End Sub

    ''' <summary>
    ''' Determines whether the Save or Add Flight Plan buttons should be enabled.
    ''' </summary>
    ''' <remarks>Executed when a leg is used to create the start of a new flight plan.</remarks>
    Private Sub EnableSaveFPControls()
        Dim nLegCt As Integer = lbLegs.Items.Count
        ' A plan is savable when the current leg has a destination and there are either two or
        ' more legs or a single leg whose origin box equals its destination box. For example, one
        ' leg A→A qualifies, but one leg A→B does not.
        Dim bFPFieldsPopulated As Boolean = _
            (currentLeg.Dest_ICAO <> "" AndAlso (nLegCt > 1 Or _
                (tbOrig.Text = tbDest.Text And tbDest.Text <> "")))
        btnFPAdd.Enabled = bFPFieldsPopulated
        btnFPInsert.Enabled = _
            (CheckMultListItemsSelected_FP(False) <> -1 AndAlso bFPFieldsPopulated)
        ' Overwriting the plan also needs a plan loaded in the editor and an unsaved change to its
        ' legs or base data.
        btnFPSave.Enabled = _
            (bFPFieldsPopulated AndAlso Not currentFP Is Nothing _
            AndAlso (bListChanged_LG Or bBaseDataChanged))
    End Sub

    ''' <summary>
    ''' Enables or disables the day-of-week checkboxes and label.
    ''' </summary>
    ''' <param name="bEnable">Boolean value indicating whether the day-of-week controls are 
    ''' enabled (True) or disabled (False)</param>
    ''' <remarks>Executed when a new leg tag is selected.</remarks>
    Private Sub EnableAllDOW(ByVal bEnable As Boolean)
        lblDOW.Enabled = bEnable
        chkSun.Enabled = bEnable
        chkMon.Enabled = bEnable
        chkTue.Enabled = bEnable
        chkWed.Enabled = bEnable
        chkThu.Enabled = bEnable
        chkFri.Enabled = bEnable
        chkSat.Enabled = bEnable
    End Sub

    ''' <summary>
    ''' Enables or disables base flight plan data fields.
    ''' </summary>
    ''' <remarks>Executed when the ListChanged_LG subroutine is called.</remarks>
    Private Sub EnableBaseFields()
        ' Base fields become editable once at least one leg exists. The tail number also needs an
        ' aircraft chosen.
        bBaseFieldsEnabled = (lbLegs.Items.Count > 0)
        tbLevel.Enabled = bBaseFieldsEnabled
        lblLevel.Enabled = bBaseFieldsEnabled
        tbTailNumber.Enabled = (bBaseFieldsEnabled AndAlso cbAC.SelectedIndex <> -1)
        lblTailNumber.Enabled = (bBaseFieldsEnabled AndAlso cbAC.SelectedIndex <> -1)
        rbIFR.Enabled = bBaseFieldsEnabled
        rbVFR.Enabled = bBaseFieldsEnabled
        rb1Hr.Enabled = bBaseFieldsEnabled
        rb2Hr.Enabled = bBaseFieldsEnabled
        rb4Hr.Enabled = bBaseFieldsEnabled
        rb6Hr.Enabled = bBaseFieldsEnabled
        rb8Hr.Enabled = bBaseFieldsEnabled
        rb12Hr.Enabled = bBaseFieldsEnabled
        rb24Hr.Enabled = bBaseFieldsEnabled
        rbWeek.Enabled = bBaseFieldsEnabled
        chkTarget_FS9.Enabled = bBaseFieldsEnabled
        chkTarget_FSX.Enabled = bBaseFieldsEnabled
    End Sub

    ''' <summary>
    ''' Enables or disables leg-specific data fields.
    ''' </summary>
    ''' <remarks>Executed when the ListChanged_LG subroutine is called.</remarks>
    Private Sub EnableLegFields()
        Dim bLegFrequencySet As Boolean = rb1Hr.Checked Or rb2Hr.Checked Or rb4Hr.Checked Or rb6Hr.Checked _
            Or rb8Hr.Checked Or rb12Hr.Checked Or rb24Hr.Checked
        ' Leg fields need a level, a repeat period (hourly choices or weekly), a flight rule and
        ' an aircraft. The day-of-week boxes apply only to weekly plans.
        bLegFieldsEnabled = (bBaseFieldsEnabled AndAlso tbLevel.Text.Trim <> "" _
            AndAlso (bLegFrequencySet Or rbWeek.Checked) AndAlso (rbVFR.Checked Or rbIFR.Checked) _
            AndAlso cbAC.SelectedIndex <> -1)
        rbF.Enabled = bLegFieldsEnabled
        rbR.Enabled = bLegFieldsEnabled
        lblCallSign.Enabled = bLegFieldsEnabled
        tbFN.Enabled = bLegFieldsEnabled
        lblFN.Enabled = bLegFieldsEnabled
        tbDepTime.Enabled = bLegFieldsEnabled
        lblDepTime.Enabled = bLegFieldsEnabled
        tbUserETA.Enabled = bLegFieldsEnabled
        lblArrTime.Enabled = bLegFieldsEnabled
        tbDest.Enabled = bLegFieldsEnabled
        lblDest.Enabled = bLegFieldsEnabled
        tbOrig.Enabled = bLegFieldsEnabled
        lblOrig.Enabled = bLegFieldsEnabled
        tbAlt.Enabled = bLegFieldsEnabled
        lblAlt.Enabled = bLegFieldsEnabled
        chkTNG.Enabled = bLegFieldsEnabled
        lblTNG.Enabled = bLegFieldsEnabled
        EnableAllDOW((bLegFieldsEnabled AndAlso rbWeek.Checked))
    End Sub

    ''' <summary>
    ''' Determines whether or not the consolidation controls should be enabled and 
    ''' sets the appropriate controls as enabled or disabled.
    ''' </summary>
    Private Sub EnableConsControls()
        ' Consolidation is offered only for weekly plans.
        Dim bEnableConsControls As Boolean = rbWeek.Checked
        chkConsolidate.Enabled = bEnableConsControls
        lblCons1.Enabled = bEnableConsControls
        lblCons2.Enabled = bEnableConsControls
    End Sub

    ''' <summary>
    ''' Determines whether the data currently entered on the Legs tab in the application constitutes 
    ''' a valid tag and enables the 'Save' button if it does. 
    ''' </summary>
    ''' <remarks>Executed when the ListChanged_LG subroutine is called.</remarks>
    Private Sub EnableLegSaveButton()
        ' The call-sign source must be filled: the flight number when rbF is chosen, the tail
        ' number when rbR is chosen. An arrival time is needed, either the computed one or a
        ' user-entered one. Weekly plans need at least one day ticked.
        btnLegSave.Enabled = (bLegFieldsEnabled AndAlso _
            ((rbF.Checked AndAlso tbFN.Text.Trim <> "") Or _
            (rbR.Checked AndAlso tbTailNumber.Text.Trim <> "")) AndAlso _
            tbDepTime.Text.Trim <> "" AndAlso tbDest.Text.Trim <> "" AndAlso _
            (tbETA.Text.Trim <> "" Or tbUserETA.Text.Trim <> "") AndAlso _
            (Not rbWeek.Checked Or (chkSun.Checked Or chkMon.Checked Or chkTue.Checked Or _
            chkWed.Checked Or chkThu.Checked Or chkFri.Checked Or chkSat.Checked)) AndAlso _
            tbAlt.Text.Trim <> "")
    End Sub

    Private Sub RefreshAll()
        RefreshList_AP()
        RefreshList_FP()
        RefreshList_LG()
        ParseLeg()
        GetOrigAP(lbLegs.SelectedIndex)
    End Sub

#End Region

#Region "Click-Event Procedures"

    ''' <summary>
    ''' Runs on every CheckedChanged, including the uncheck done at NoPath. That re-entry takes the
    ''' Else branch and clears the path again. bStartUp stops the folder dialog from opening while
    ''' settings are being loaded.
    ''' </summary>
    Private Sub chkFS9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVer_FS9.CheckedChanged
        If Not bStartUp Then
            If chkVer_FS9.Checked Then
                Dim sDefaultFolder As String = sBaseFolder_FS9
Browse:
                sPath_FS9 = Utilities.BrowseFolders(sDefaultFolder, "Please identify the FS9 base folder.")
                ' A cancelled dialog returns an empty path, which unticks the box.
                If sPath_FS9 = "" Then GoTo NoPath
                ' The folder is accepted only if FS9.exe sits directly in it. Otherwise the dialog
                ' reopens at the rejected folder until a valid folder is picked or the dialog is
                ' cancelled.
                If My.Computer.FileSystem.FileExists(sPath_FS9 & "\FS9.exe") Then   ' Added sanity check.
                    sBaseFolder_FS9 = sPath_FS9
                    ' Leaves before NoPath so a valid path keeps the box ticked.
                    Exit Sub
                Else
                    MsgBox("The selected folder does not contain FS9.  Please select another folder")
                    sDefaultFolder = sPath_FS9
                    GoTo Browse
                End If
            Else
                sPath_FS9 = ""
            End If
        End If
NoPath:
        ' Also reached while starting up, so a ticked box with no stored path is unticked.
        If sPath_FS9 = "" Then chkVer_FS9.Checked = False
    End Sub

    ''' <summary>
    ''' Same flow as the FS9 handler, checking for FSX.exe.
    ''' </summary>
    Private Sub chkFSX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVer_FSX.CheckedChanged
        If Not bStartUp Then
            If chkVer_FSX.Checked Then
                Dim sDefaultFolder As String = sBaseFolder_FSX
Browse:
                sPath_FSX = Utilities.BrowseFolders(sDefaultFolder, "Please identify the FSX9 base folder.")
                If sPath_FSX = "" Then GoTo NoPath
                If My.Computer.FileSystem.FileExists(sPath_FSX & "\FSX.exe") Then   ' Added sanity check.
                    sBaseFolder_FSX = sPath_FSX
                    Exit Sub
                Else
                    MsgBox("The selected folder does not contain FSX.  Please select another folder")
                    sDefaultFolder = sPath_FSX
                    GoTo Browse
                End If
            Else
                sPath_FSX = ""
            End If
        End If
NoPath:
        If sPath_FSX = "" Then chkVer_FSX.Checked = False
    End Sub

    Private Sub chkUseIATA_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseIATA.CheckedChanged
        bUseIATA = chkUseIATA.Checked
        RefreshAll()
        ' The warning is shown only when switching to IATA codes with plans already loaded.
        If lbFP.Items.Count > 0 AndAlso bUseIATA Then
            If UnknownIATAInList_AP() Then MsgBox("One or more flight plans in the Flight Plan List refer " & _
                                                  "to airports that do not have IATA codes.")
        End If
    End Sub

    ''' <summary>
    ''' Executed when the 'Save' button is clicked on the Legs tab.
    ''' </summary>
    Private Sub btnLegSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLegSave.Click
        Dim sThisLeg As String = lbLegs.Items(0).ToString
        ' The leg is found by its item rather than by the current selection, so the save goes to
        ' the leg being edited even if the user has selected other rows.
        Dim nIndex As Integer = GetListItemIndexByItem_LG(currentLeg)
        If nIndex <> -1 Then
            SaveLeg(nIndex)
        Else
            MsgBox("Unable to locate the leg currently being edited in the Leg List.")
        End If
    End Sub

    ''' <summary>
    ''' Executed when any of the 'Insert', 'Add' or 'New' buttons are clicked.
    ''' </summary>
    ''' <param name="sender">Button used to create a new leg</param>
    Private Sub btnLegNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLegInsert.Click, btnLegAdd.Click, btnFPNew.Click
        If sender Is btnFPNew Then
            ' Unsaved edits are settled first; if the user cancels, nothing is cleared.
            If Not SaveCurrentChanges(False) Then Exit Sub
            ClearBaseData()
            If cbAC.Items.Count = 0 Then
                MsgBox("There are no aircraft in the Aircraft List.")
                Exit Sub
            ElseIf cbAC.SelectedIndex = -1 Then
                ' A lone aircraft is picked automatically; otherwise the user is prompted to
                ' choose one.
                If cbAC.Items.Count = 1 Then
                    cbAC.SelectedIndex = 0
                Else
                    SetListTextBoxText_AC("Select Aircraft")
                End If
            End If
        End If
        ' Single-selection mode is held while the new leg goes in, then multi-select is restored.
        ' -2 is passed for Insert and -1 for Add and New; a -1 result means no leg was added.
        lbLegs.SelectionMode = SelectionMode.One
        Dim nListActionType As Integer
        If sender Is btnLegInsert Then
            nListActionType = -2
        Else
            nListActionType = -1
        End If
        If PutItemIntoList_LG(New LGListItem, nListActionType, True) <> -1 Then
            ParseLeg()
            ListChanged_LG(1)
        End If
        lbLegs.SelectionMode = SelectionMode.MultiExtended
        ' The first leg of a plan starts at the level box, because base fields must be set before
        ' leg fields unlock.
        If sender Is btnFPNew Or lbLegs.Items.Count = 1 Then
            tbLevel.Focus()
        Else
            tbFN.Focus()
        End If
    End Sub

    Private Sub btnLegDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLegDelete.Click
        Dim indexCol As ListBox.SelectedIndexCollection = lbLegs.SelectedIndices
        If indexCol.Count <> 0 Then
            Dim nListItem As Integer = indexCol.Item(0)
            Dim sLegOrLegs As String = "the selected leg is"
            If indexCol.Count > 1 Then sLegOrLegs = "all selected legs are"
            If MsgBox("Please confirm that " & sLegOrLegs & " be deleted.", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok _
                Then Exit Sub
            Dim i, nCurrentLegIndex As Integer
            nCurrentLegIndex = GetListItemIndexByItem_LG(currentLeg)
            ' Removes from the last selected index to the first, so each removal leaves the lower
            ' indices still to be removed unchanged. If the leg being edited is deleted, the
            ' editor fields are cleared.
            bParsingLeg = True  ' Mono raises SelectedIndexChanged before a removed row is gone
            For i = indexCol.Count - 1 To 0 Step -1
                If indexCol.Item(i) = nCurrentLegIndex Then
                    ClearLegData()
                End If
                lbLegs.Items.RemoveAt(indexCol.Item(i))
            Next
            bParsingLeg = False
            ' Selection moves to the row that took the place of the first deleted leg, or to the
            ' new last row. An emptied list gives index -1, which means no selection.
            lbLegs.SelectedIndex = -1
            If nListItem >= lbLegs.Items.Count Then
                lbLegs.SelectedIndex = lbLegs.Items.Count - 1
            Else
                lbLegs.SelectedIndex = nListItem
            End If
            ListChanged_LG(1)
            ParseLeg()
        Else
            MsgBox("No item is selected in the Leg List.")
        End If
    End Sub

    Private Sub btnFPSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFPAdd.Click, btnFPInsert.Click, btnFPSave.Click
        Dim nListActionType As Integer
        If sender Is btnFPAdd Then
            nListActionType = 1
        ElseIf sender Is btnFPSave Then
            nListActionType = 0
        Else
            nListActionType = -1
        End If
        SaveFP(FormatFPforSave(True), nListActionType)
        ParseFP()
    End Sub

    Private Sub chkConsolidate_Checked(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkConsolidate.MouseClick
        ' MouseClick runs after the box has toggled. Cancelling the save prompt toggles it back,
        ' so the option and the loaded plan stay consistent.
        If SaveCurrentChanges(True) Then
            bConsolidate = chkConsolidate.Checked
            GetCurrentFP()
            EnableConsControls()
        Else    ' User elected to cancel the current action.  Preventing a change in consolidate option.
            chkConsolidate.Checked = Not chkConsolidate.Checked
        End If
    End Sub
#End Region

#Region "Finished and To Be Tested"

    Private Sub OpenFPListItem()
        If Not SaveCurrentChanges(False) Then Exit Sub
        currentFP = Nothing
        GetCurrentFP()
    End Sub

    Public Sub OpenFPTextEditor()
        If CheckMultListItemsSelected_FP(True) <> -1 Then FPTextEditor.Open()
    End Sub

    ''' <summary>
    ''' Executed when the File menu in the main menu bar is opened.
    ''' </summary>
    Private Sub mnuFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile.DropDownOpening
        Dim bFPListPopulated As Boolean = (lbFP.Items.Count > 0)
        ' Saving to the current file is allowed only for a .txt plan file with unsaved changes.
        ' Other files must go through Save As.
        mnuFile_Save.Enabled = (bFPListPopulated AndAlso (bListChanged_FP Or bACListChanged Or _
                                                          bListChanged_LG Or bNewACList) AndAlso _
                                                          sCurrentFPFile <> "" AndAlso _
                                                          sCurrentFPFile.EndsWith("txt", StringComparison.InvariantCultureIgnoreCase))
        mnuFile_Append.Enabled = bFPListPopulated
        mnuFile_Append.Enabled = bFPListPopulated
        mnuFile_SaveAs.Enabled = bFPListPopulated
        mnuFile_AppendTrafficBGL.Enabled = bFPListPopulated
        ' Compiling also needs at least one airport in the airport list.
        bFPListPopulated = bFPListPopulated AndAlso lbAP.Items.Count > 0
        mnuFile_Compile.Enabled = bFPListPopulated
        mnuFile_CompileRaw.Enabled = bFPListPopulated
        ' Compile Again also needs an earlier compile path.
        mnuFile_CompileAgain.Enabled = (bFPListPopulated AndAlso CompileDialog.sLastCompile_FPPath <> "")
    End Sub

    ''' <summary>
    ''' Executed when the 'Open Flight Plan' or 'Append Flight Plan' options are selected.
    ''' </summary>
    ''' <remarks>Executes the GetDataFromFile function using the last file path and the
    ''' flight plan template.</remarks>
    Private Sub mnuFile_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        mnuFile_Open.Click, mnuFile_Append.Click
        GetDataFromFile(sLastFPDir, sender Is mnuFile_Append, TEMPLATE_FLIGHTPLANS, "", False)
    End Sub

    ''' <summary>
    ''' Executed when the 'Reload Flight Plans' option is selected.
    ''' </summary>
    ''' <remarks>Calls the ReloadLastFile subroutine.</remarks>
    Private Sub mnuFile_Reload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Reload.Click
        ReloadLastFile()
    End Sub

    ''' <summary>
    ''' Executed when either the 'Save to Current File' or 'Save to Select Flight Plan File'
    ''' options are selected.
    ''' </summary>
    ''' <remarks>Executes the SaveToFile subroutine, either with the current file name or with 
    ''' an empty one, depending on which option was selected.</remarks>
    Private Sub mnuFile_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        mnuFile_Save.Click, mnuFile_SaveAs.Click
        Dim sSaveToFile As String
        If sender Is mnuFile_Save Then
            sSaveToFile = sCurrentFPFile
        Else
            sSaveToFile = ""
        End If
        If ValidateListsForSave(Nothing, Nothing, "") Then SaveToFile(sSaveToFile, Nothing, Nothing, False)
    End Sub

    ''' <summary>
    ''' Executed when either of the 'Open Traffic BGL' or 'Append Traffic BGL' options are selected.
    ''' </summary>
    ''' <remarks>Executes the GetDataFromFile function using the last traffic BGL file path and the 
    ''' traffic BGL template.</remarks>
    Private Sub mnuFile_OpenTrafficbgl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        mnuFile_OpenTrafficBGL.Click, mnuFile_AppendTrafficBGL.Click
        GetDataFromFile(sLastTfcFileDir, sender Is mnuFile_AppendTrafficBGL, TEMPLATE_TRAFFIC, "", False)
    End Sub

    ''' <summary>
    ''' Executed when one of the compilation options is selected.
    ''' </summary>
    ''' <remarks>Opens the compile dialog.</remarks>
    Private Sub mnuFile_Compile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        mnuFile_Compile.Click, mnuFile_CompileRaw.Click, mnuFile_CompileAgain.Click
        If sender Is mnuFile_CompileRaw Then
            bCompileRaw = True
        ElseIf sender Is mnuFile_Compile Then
            bCompileRaw = False
        End If
        mnuFile_CompileRaw.Checked = bCompileRaw
        ' CompileRaw is left unchanged when Compile Again is used, so the last raw/normal choice
        ' is reused.
        bCompileAgain = (sender Is mnuFile_CompileAgain)
        CompileDialog.Open()
    End Sub

    Private Sub mnuFile_TrafficFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        mnuFile_ValidateFiles.Click, mnuFile_ConvertTraffic.Click, mnuFile_FindFS9Files.Click
        TrafficFiles.ProcessTrafficFiles(sender)
    End Sub

    Private Sub mnuFile_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Exit.Click
        ' The form closes only when pending changes have been handled and not cancelled.
        If CheckForChange() Then Me.Close()
    End Sub
#End Region

#Region "Flight Plan Menu"
    Private Sub mnuFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP.DropDownOpening
        Dim bFPListPopulated As Boolean = (lbFP.Items.Count > 0)
        mnuFP_New.Enabled = bFPListPopulated
        mnuFP_Clear.Enabled = bFPListPopulated
        mnuFP_Convert.Enabled = bFPListPopulated
        mnuFP_Validate.Enabled = bFPListPopulated
        mnuFP_Advance.Enabled = bFPListPopulated
        mnuFP_Retard.Enabled = bFPListPopulated
        mnuFP_AdjustDays.Enabled = bFPListPopulated
        mnuFP_Subset.Enabled = bFPListPopulated
        mnuFP_ArrDep.Enabled = bFPListPopulated
        mnuFP_FindReplace.Enabled = bFPListPopulated
        bFPListPopulated = (lbFP.SelectedIndex <> -1)
        mnuFP_DeleteSelected.Enabled = bFPListPopulated
        mnuFP_TextEditor.Enabled = bFPListPopulated
    End Sub

    Private Sub mnuFP_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_New.Click, mnuFP_Clear.Click
        If CheckForChange() Then
            If sender Is mnuFP_New Then
                ClearList_AC()
                ListChanged_AC(-1)
            End If
            ' Clearing the file name makes the next Save act as Save As.
            sCurrentFPFile = ""
            lbFP.Items.Clear()
            ' A cleared list counts as unchanged.
            ListChanged_FP(-1)
            ClearBaseData()
            ' Cleared after the editor, which puts the open plan's start airport back while it clears.
            lbAP.Items.Clear()
        End If
    End Sub

    Private Sub mnuFP_ConvertFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Convert.Click
        ConvertFPList9ToX()
    End Sub

    Private Sub mnuFP_Validate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Validate.Click
        Dim MissingACs As New List(Of Integer)
        Dim MissingAPs As New List(Of String)
        Dim listUnknownAC_Index As New List(Of Integer)
        Dim listUnknownAP_ICAO As New List(Of String)

        Dim nFP As Integer
        Dim sLeg, sMsg As String
        Dim FP As FPListItem

        nFP = 1
        sMsg = ""
        For Each FP In lbFP.Items
            sLeg = ""
            ' General validation.
            ValidateFP(FP, sLeg, "", MissingACs, MissingAPs)
            If sLeg <> "" Then sMsg = sMsg & Utilities.MsgNewLine(nFP, "Flight Plan ") & sLeg
            nFP = nFP + 1
        Next
        ListMissingACsAndAPs(MissingACs, MissingAPs, listUnknownAC_Index, listUnknownAP_ICAO)
        If sMsg <> "" Then
            Utilities.OutputLongMsg(sMsg, "The Flight Plan List contains the following errors", "Validation Report", _
                        listUnknownAC_Index, listUnknownAP_ICAO, "")
        Else
            MsgBox("Flight Plan List validates without error.")
        End If
    End Sub

    Private Sub mnuFP_Subset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Subset.Click
        Subset.Open()
        sCurrentFPFile = ""  ' Ensures Save command under File menu will do SaveAs instead.
    End Sub

    Private Sub mnuFP_ArrDep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_ArrDep.Click
        Dim nIndex As Integer = Arr_Dep.Open
        ' Any index outside the list is treated as nothing chosen.
        If nIndex >= 0 AndAlso nIndex < lbFP.Items.Count Then
            lbFP.SelectedIndex = nIndex
            OpenFPListItem()
        End If
    End Sub

    Private Sub mnuFP_FindReplace_click_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_FindReplace.Click
        FPFindReplace.Open()
    End Sub

    Private Sub mnuFP_DeleteSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_DeleteSelected.Click
        DeleteSelectedListItem_FP()
    End Sub

    Private Sub mnuFP_TextEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_TextEditor.Click
        OpenFPTextEditor()
    End Sub

    Private Sub mnuFP_AdjustTime(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_Advance.Click, mnuFP_Retard.Click
        Dim FP As New FPListItem
        Dim leg As New FPListItem.Leg
        Dim nUTCOffset As Integer
        Dim nAdjustmentInMinutes As Integer
        If sender Is mnuFP_Advance Then
            ' Advance passes -60 and Retard +60. Airports with UTC offsets use their own offsets
            ' instead, as worked out below.
            nAdjustmentInMinutes = -60
        Else
            nAdjustmentInMinutes = 60
        End If
        ProgressBar.NewProgressBar_1(lbFP.Items.Count, "Adjusting flight plans times", "Adjust")
        Dim nACLegCt, nListItemCt As Integer
        Dim nCurrentLeg As Integer
        Dim nCurrentListItem As Integer = lbFP.SelectedIndex
        ' Each plan is read by selecting it in turn, so single selection is forced and repainting
        ' is suspended. Only a single previous selection is restored afterwards.
        lbFP.SelectionMode = SelectionMode.One
        lbFP.BeginUpdate()
        nListItemCt = 1
        For nListItem = 0 To lbFP.Items.Count - 1
            lbFP.SelectedIndex = nListItem
            FP = CType(lbFP.SelectedItem, FPListItem)
            ' Plans whose aircraft reference is not positive are skipped, but they still advance
            ' the progress bar.
            If FP.ACRefNo > 0 Then
                ' The first departure is shifted by the offset of the last leg's destination, the
                ' airport the plan cycles back from.
                nACLegCt = FP.Legs.Count - 1
                leg = FP.Legs(nACLegCt)
                If leg.Dest_HasUTCOffset Then
                    ' At an airport with UTC offsets, the shift is the difference between its
                    ' summer and standard offsets, not a flat hour. Like the flat hour, advancing
                    ' uses standard minus summer, and retarding uses the reverse.
                    If nAdjustmentInMinutes > 0 Then
                        nUTCOffset = leg.Dest_UTCOffset_Sum - leg.Dest_UTCOffset_Std
                    Else
                        nUTCOffset = leg.Dest_UTCOffset_Std - leg.Dest_UTCOffset_Sum
                    End If
                Else
                    nUTCOffset = nAdjustmentInMinutes
                End If
                For nCurrentLeg = 0 To nACLegCt
                    leg = FP.Legs(nCurrentLeg)
                    ' Repeat is added before Mod because VB's Mod keeps the sign of the dividend.
                    ' For example, with Repeat 1440, DepTime 30 and an offset of -60: (30 - 60 +
                    ' 1440) Mod 1440 = 1410. This holds only while the offset is no larger than
                    ' Repeat, and Repeat must not be zero.
                    leg.DepTime = (leg.DepTime + nUTCOffset + FP.Repeat) Mod FP.Repeat
                    ' The offset worked out here from this leg's destination shifts this arrival
                    ' and is carried into the next iteration, where it shifts the next departure
                    ' from that same airport.
                    If leg.Dest_HasUTCOffset Then
                        If nAdjustmentInMinutes > 0 Then
                            nUTCOffset = leg.Dest_UTCOffset_Sum - leg.Dest_UTCOffset_Std
                        Else
                            nUTCOffset = leg.Dest_UTCOffset_Std - leg.Dest_UTCOffset_Sum
                        End If
                    Else
                        nUTCOffset = nAdjustmentInMinutes
                    End If
                    leg.ArrTime = (leg.ArrTime + nUTCOffset + FP.Repeat) Mod FP.Repeat
                    leg.Duration = (leg.ArrTime - leg.DepTime + FP.Repeat) Mod FP.Repeat
                    ' The leg is stored back explicitly so the change reaches the plan whether Leg
                    ' is a structure or a class.
                    FP.Legs.Item(nCurrentLeg) = leg
                Next
                ' Writes the adjusted plan back at its own index.
                PutItemIntoList_FP(FP, nListItem)
            End If
            ProgressBar.IncProgressBar_1(1)
            ' Abort is checked after the current plan is finished. Plans already adjusted stay
            ' adjusted.
            If bAbort Then Exit For
            nListItemCt = nListItemCt + 1
        Next
        ProgressBar.CloseProgressBar_1()
        lbFP.EndUpdate()
        lbFP.SelectionMode = SelectionMode.MultiExtended
        If nCurrentListItem <> -1 Then lbFP.SelectedIndex = nCurrentListItem
        RefreshList_FP()
        GetCurrentFP()
        ListChanged_FP(1)
    End Sub

    Private Sub mnuFP_AdjustFSXDays_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFP_AdjustDays.Click
        ' The focused plan is recorded before the day codes change, so it can be reselected
        ' afterwards.
        Dim nFocus As Integer = CheckMultListItemsSelected_FP(False)
        Dim FP As FPListItem
        If SaveCurrentChanges(False) Then
            For Each FP In lbFP.Items
                ' Only plans with a positive aircraft reference are changed.
                If FP.ACRefNo > 0 Then ChangeDayCode(FP, -1)
            Next
            If nFocus <> -1 Then lbFP.SelectedIndex = nFocus
            RefreshList_FP()
            GetCurrentFP()
            ListChanged_FP(1)
        End If
    End Sub
#End Region

#Region "Airport Menu"

    ''' <summary>
    ''' Executed when the Airport menu on the toolstrip menu is selected.  Enables all options
    ''' if eligible and disables all options that are ineligible.
    ''' </summary>
    ''' <remarks>Enables the option to confirm temporary airports in the airport list if any temporary
    ''' airports are stored in the global temporary airport list.</remarks>
    Private Sub mnuAirports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAirports.DropDownOpening
        mnuAP_ConfirmTemp.Enabled = (listAirports_Temp.Count > 0)
    End Sub

    ''' <summary>
    ''' Opens the Airport Editor.
    ''' </summary>
    ''' <param name="listAPs">String list containing the ICAO codes belonging to airports to
    ''' be updated via the form</param>
    ''' <remarks>Calls the AirportEditor form and refreshes the airport list.</remarks>
    Private Sub OpenAirportEditor(ByRef listAPs As List(Of String))
        AirportEditor.Open(listAPs)
        MakeAPIndicesLists()
        RefreshList_AP()
    End Sub

    ''' <summary>
    ''' Opens the Airport Editor.
    ''' </summary>
    ''' <param name="sAP">String consisting of a single airport ICAO identifier</param>
    ''' <remarks>Calls the AirportEditor form and refreshes the airport list.</remarks>
    Private Sub OpenAirportEditor(ByVal sAP As String)
        Dim listAPs As New List(Of String)
        listAPs.Add(sAP)
        OpenAirportEditor(listAPs)
    End Sub

    ''' <summary>
    ''' Opens the Airport Editor.
    ''' </summary>
    Private Sub mnuAP_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAP_Edit.Click
        OpenAirportEditor("")
    End Sub

    ''' <summary>
    ''' Opens the Airport Editor with the temporary airport list.
    ''' </summary>
    Private Sub mnuAP_ConfirmTemp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAP_ConfirmTemp.Click
        ' A copy: saving in the editor removes confirmed airports from listAirports_Temp.
        OpenAirportEditor(New List(Of String)(listAirports_Temp))
    End Sub

    ''' <summary>
    ''' Opens the Airport Editor to the Bulk Update mode.
    ''' </summary>
    Private Sub mnuAP_BulkUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAP_BulkUpdate.Click
        ' "*" opens the editor in bulk-update mode; the empty string on Edit opens it with no
        ' airport preselected.
        OpenAirportEditor("*")
    End Sub


    ''' <summary>
    ''' Opens the Airport Info form.
    ''' </summary>
    ''' <remarks>Executed when the 'Find Airport Information' option is clicked.  Calls the OpenGetAirportInfo subroutine.</remarks>
    Private Sub mnuAP_Find_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAP_Find.Click
        OpenGetAirportInfo(-1)
    End Sub

    ''' <summary>
    ''' Retrieves the index for the selected airport and opens the Airport Information form.
    ''' </summary>
    ''' <param name="nIndex">Integer variable containing the index of the current airport.</param>
    ''' <remarks>Executed when the Airport Information form is opened.  Opens the Airport Editor 
    ''' if an airport entry is double-clicked.</remarks>
    Private Sub OpenGetAirportInfo(ByVal nIndex As Integer)
        Dim ListAPs As New List(Of String)   ' Holds the airport selected on the Airport Information form.
        sLastICAOSelected = ""
        TreeView.Initialize()
        TreeView.bTree_Airport = True
        TreeView.sTitle = "Airport Information"
        TreeView.pCheckedNode_AP = AddressOf tv_AfterCheck
        TreeView.pAirportNameNodeText = AddressOf tv_MakeNodeText
        TreeView.nOpenAtIndex_AP = nIndex
        TreeView.sInstructions = "Double-click on an airport to open the Airport Editor"
        TreeView.bExitOnDblClick = True
        TreeView.ShowTree()
        If sLastICAOSelected <> "" Then    ' This will be "" if the Cancel | Done button were closed or the PictureBox (exit) button was clicked.
            ListAPs.Add(sLastICAOSelected)
            OpenAirportEditor(ListAPs)
        End If
    End Sub

    ''' <summary>
    ''' Defines the text to be displayed for each node on the Airport TreeView.
    ''' </summary>
    ''' <param name="aplist">String array containing the airport information, including ICAO identifier and name.</param>
    ''' <returns>String value containing elements of the airport array to be displayed in the nodes.</returns>
    ''' <remarks>Called by the Airport TreeView for each airport node.</remarks>
    Private Function tv_MakeNodeText(ByRef aplist() As String) As String
        Dim sText, sName, sStdOffset, sSumOffset As String
        Dim ap(APLIST_SIZE - 1) As String
        sStdOffset = ""
        sSumOffset = ""
        ' A "-" in the first field means the location data is missing, so no time offsets are
        ' looked up.
        If aplist(0) <> "-" Then
            GetLocalTimeOffsets(aplist(0), aplist(1), aplist(2), sStdOffset, sSumOffset)
            ' An airport without a summer offset shows "n/a".
            If sSumOffset = "" Then sSumOffset = "n/a"
            sText = " - Standard: " & sStdOffset & "  Summer: " & sSumOffset
        Else
            sText = " - insufficient information"
        End If
        sName = aplist(9)
        If aplist(APLIST_IATA) <> "" Then sName = sName & "/" & aplist(APLIST_IATA)
        Return " - Pos: " & aplist(4) & EMPTY_LIST_ITEM & aplist(5) & "    Alt: " & _
            aplist(6) & "    UTC Offset (hr)" & sText
    End Function
#End Region
End Class
End Namespace
