Imports System.IO
Imports System.ComponentModel       ' needed for CancelEventArgs

Namespace AIFP
Partial Public Class AIFP
    Inherits System.Windows.Forms.Form

    Private Sub tv_AfterCheck(nIndex As Integer)
        ' Element 9 of the airport record is the field matched as the ICAO code in the airport
        ' search below.
        sLastICAOSelected = GetAirportDataByIndex(nIndex)(9)
    End Sub

    ' *********************
    '    Airport Menu
    ' *********************

    Private Sub mnuAP_GetAirports_Click(sender As Object, e As EventArgs) Handles mnuAP_GetAirports.Click
        CollectAirports.Open()                                      ' Open Collect Airports form
        GetAirportList()                                            ' get full list of airports from collected data
        MakeAPIndicesLists()                                        ' create lists of indices by first letter of ICAO
    End Sub

    Private Sub OpenTimeZoneEditor(ByVal sICAO As String)
        TimezoneEditor.Open(sICAO)                                  ' open Time Zone Editor form
    End Sub

    Private Sub mnuAP_LocalTime_Click(sender As Object, e As EventArgs) Handles mnuAP_LocalTime.Click
        OpenTimeZoneEditor("")                                       ' open Time Zone Editor form
    End Sub


    ' *********************
    '   Aircraft Menu
    ' *********************

    Private Sub mnuAC_Click(sender As Object, e As EventArgs) Handles mnuAircraft.DropDownOpening
        Dim bEnable As Boolean

        ' True when the list has items.
        bEnable = (cbAC.Items.Count > 0)                           ' disable "Clear", etc. if no aircraft
        ' Save needs both an unsaved change and a list that did not come from appending.
        mnuAC_Save.Enabled = (bACListChanged AndAlso (NOT bDisableACSave))
        ' Deleting unused aircraft also needs at least one flight plan to check against.
        mnuAC_DeleteUnused.Enabled = (bEnable AndAlso (lbFP.Items.Count > 0))
        mnuAC_Clear.Enabled = bEnable
        mnuAC_Append.Enabled = bEnable
        mnuAC_SaveAs.Enabled = bEnable
        mnuAC_TextEditor.Enabled = bEnable
        mnuAC_RestoreCruise.Enabled = bEnable

        bEnable = (GetSelectedRefNo_AC() <> -1)                    ' disable other menu items if no aircraft selected
        mnuAC_Modify.Enabled = bEnable
        mnuAC_DeleteSelected.Enabled = bEnable
        mnuAC_FindACInTraffic.Enabled = bEnable
    End Sub

    Private Sub mnuAC_Load_Click(sender As Object, e As EventArgs) Handles mnuAC_Load.Click, mnuAC_Append.Click
        Dim bAppend As Boolean = (sender Is mnuAC_Append)           ' same code for Load or Append

        ' Replacing the aircraft list while flight plans are loaded can leave their aircraft
        ' reference numbers pointing at other entries. Appending skips this prompt.
        If (lbFP.Items.Count > 0 AndAlso (NOT bAppend)) Then        ' if flight plans loaded and not appending
            If (MsgBox("WARNING!  The reference numbers in the Aircraft List may no longer match those in the Flight Plan List.  Continue?", vbOKCancel) = vbCancel) Then Exit Sub
        End If
        ' Appending sets this flag, which keeps Save disabled in the Aircraft menu, so Save cannot
        ' write back to the file the appended list came from. A cancelled Load leaves it as it was.
        If GetDataFromFile(sLastACDir, bAppend, TEMPLATE_AIRCRAFT, "", False) OrElse bAppend Then bDisableACSave = bAppend ' do not prompt to re-save if appending
        bNewACList = True                                           ' must reload this list
    End Sub

    Private Sub mnuAC_Collect_Click(sender As Object, e As EventArgs) Handles mnuAC_Create.Click, mnuAC_RestoreCruise.Click
        ' True only when called from Restore Cruise.
        CollectAircraft.Open(sender Is mnuAC_RestoreCruise)
        ' The list is refreshed only when the form reports a change.
        If (bACListChanged) Then
            ListChanged_AC(1)
        End If
    End Sub

    Private Sub mnuAC_AddModify_Click(sender As Object, e As EventArgs) Handles mnuAC_Modify.Click, mnuAC_OpenEditor.Click
        Dim nIndex As Integer

        If (sender Is mnuAC_Modify) Then                            ' if Modify clicked, open current AC in editor
            nIndex = cbAC.SelectedIndex
        Else
            ' -1 opens the editor with no aircraft selected.
            nIndex = -1
        End If
        AircraftEditor.Open(nIndex)                                 ' open Aircraft Editor form
        If (bACListChanged) Then
            ListChanged_AC(1)
        End If
    End Sub

    Private Sub OpenAircraftTextEditor()
        Dim tp As Process                                           ' process that opens the file with its associated program
        Dim sPath As String                                         ' file path
        Dim nRefNo As Integer                                       ' starting reference no.

        sPath = Application.StartupPath & "\Work\Aircraft_TE.txt"   ' put temp file in work subdir
        ' The reference number is captured before the reload because list indices may change.
        ' Selection is then restored by reference number, not by index.
        nRefNo = GetSelectedRefNo_AC()                              ' get currently selected ref no.

        SaveToFile(sPath, Nothing, Nothing, True)                   ' save current list to temp file
        ' The temp .txt file is opened by the shell with its associated program, not by this form.
        tp = Utilities.ShellOpen(sPath)                             ' open new Text Editor
        tp.WaitForExit()                                            ' wait until the edit is done

        ' If the temp file still exists, it is read back as the new list and then deleted.
        If (My.Computer.FileSystem.FileExists(sPath)) Then          ' when we get back, read the results in
            GetAircraftFile(sPath, False)
            bNewACList = True                                       ' must reload this list
            My.Computer.FileSystem.DeleteFile(sPath)                ' delete temporary file
        End If
        SelectListItemByRefNo_AC(nRefNo)                            ' reselect pre-edit selection
        tp.Dispose()
    End Sub

    Private Sub mnuAC_TextEditor_Click(sender As Object, e As EventArgs) Handles mnuAC_TextEditor.Click
        OpenAircraftTextEditor()                                    ' open text editor for AC list
    End Sub

    Private Sub mnuAC_DeleteSelected_Click(sender As Object, e As EventArgs) Handles mnuAC_DeleteSelected.Click
        DeleteSelectedListItem_AC()
    End Sub

    Private Sub mnuAC_DeleteUnused_Click(sender As Object, e As EventArgs) Handles mnuAC_DeleteUnused.Click
        Dim nRefNo_AC As New List(Of Integer)                       ' list of unused reference numbers

        ' Cancelling leaves the list untouched. Every loaded flight plan feeds the same reference
        ' list.
        If (MsgBox("Please confirm all unused aircraft are to be deleted from the Aircraft List", vbOKCancel) = vbOK) Then
            For Each FP As FPListItem In lbFP.Items                 ' find unused reference numbers
                ListUsedACandAP(FP, nRefNo_AC, Nothing)
            Next
            DeleteListItemByList_AC(nRefNo_AC, False)               ' delete them from list
            ListChanged_AC(1)
        End If
    End Sub

    Private Sub mnuAC_DeleteAll_Click(sender As Object, e As EventArgs) Handles mnuAC_Clear.Click
        If (MsgBox("Please confirm all aircraft are to be deleted from the Aircraft List", vbOKCancel) = vbOK) Then
            ClearList_AC()
            ListChanged_AC(1)
        End If
    End Sub

    Private Sub mnuAC_SaveAs_Click(sender As Object, e As EventArgs) Handles mnuAC_Save.Click, mnuAC_SaveAs.Click
        Dim sPath As String                                         ' full save file path

        If (sender Is mnuAC_Save) Then
            sPath = sCurrentACFile
        Else                                                        ' initialize folder if empty
            ' With no aircraft folder yet, the save dialog starts in the flight-plan folder.
            If (sLastACDir = "") Then sLastACDir = sLastFPDir
            sPath = GetFileForSave(sLastACDir, True, sCurrentACFile, TEMPLATE_AIRCRAFT, "txt", True, Nothing, "Specify File Name for Aircraft List")
        End If
        ' An empty path, from a cancelled dialog or no current file, saves nothing.
        If (sPath <> "") Then
            ' Remembers the folder of the file just saved.
            ParseFilePath(sPath, sLastACDir, Nothing, Nothing)          ' get the path (but not the file spec)
            If SaveToFile(sPath, Nothing, Nothing, True) Then ListChanged_AC(-1) ' save current list to the file
        End If
    End Sub

    Private Sub mnuAC_FindAC_Click(sender As Object, e As EventArgs) Handles mnuAC_FindACInTraffic.Click
        If (cbAC.SelectedIndex <> -1) Then
            TrafficFiles.ProcessTrafficFiles(sender)                           ' find traffic files by selected a/c type
        Else
            MsgBox("No aircraft selected.")
        End If
    End Sub

    ' ***********************
    '      Options Menu
    ' ***********************

    Private Sub mnuOptions_Click(sender As Object, e As EventArgs) Handles mnuOptions.DropDownOpening
        ' The default-simulator choice is offered only when both the FS9 and FSX paths are set.
        mnuOptions_DefaultFSX.Visible = ((sPath_FS9 <> "") AndAlso (sPath_FSX <> ""))
        mnuOptions_DefaultFSX.Checked = bDefaultToFSX
        mnuOptions_Reload.Checked = bReloadOnStartup
        ' The menu item is the inverse of the stored flag.
        mnuOptions_NoBackup.Checked = (NOT bBackupFiles)
        mnuOptions_SuppressWarnings.Checked = bSuppressWarnings
        mnuOptions_IDNonStockAPs.Checked = bIDNonStockAPs
        mnuOptions_AllDrives.Checked = bAccessAllDrives
        mnuOptions_NoUpdates.Checked = bNoAutoUpdates
    End Sub

    Private Sub mnuOptions_DefaultFSX_Click(sender As Object, e As EventArgs) Handles mnuOptions_DefaultFSX.Click
        bDefaultToFSX = mnuOptions_DefaultFSX.Checked               ' save selected option to INI file later
    End Sub

    Private Sub mnuOptions_Reload_Click(sender As Object, e As EventArgs) Handles mnuOptions_Reload.Click
        bReloadOnStartup = mnuOptions_Reload.Checked                ' save selected option to INI file later
    End Sub

    Private Sub mnuOptions_NoBackup_Click(sender As Object, e As EventArgs) Handles mnuOptions_NoBackup.Click
        bBackupFiles = (NOT mnuOptions_NoBackup.Checked)            ' save selected option to INI file later
    End Sub

    Private Sub mnuOptions_SuppressWarnings_Click(sender As Object, e As EventArgs) Handles mnuOptions_SuppressWarnings.Click
        bSuppressWarnings = mnuOptions_SuppressWarnings.Checked     ' save selected option to INI file later
    End Sub

    Private Sub mnuOptions_IDNonStockAPs_Click(sender As Object, e As EventArgs) Handles mnuOptions_IDNonStockAPs.Click
        bIDNonStockAPs = mnuOptions_IDNonStockAPs.Checked           ' save selected option to INI file later
    End Sub

    Private Sub mnuOptions_AllDrives_Click(sender As Object, e As EventArgs) Handles mnuOptions_AllDrives.Click
        bAccessAllDrives = mnuOptions_AllDrives.Checked             ' save selected option to INI file later
    End Sub

    Private Sub mnuOptions_NoUpdates_Click(sender As Object, e As EventArgs) Handles mnuOptions_NoUpdates.Click
        bNoAutoUpdates = mnuOptions_NoUpdates.Checked               ' save selected option to INI file later
        ' Turning updates back on starts AutoUpdate at once.
        If (NOT bNoAutoUpdates) Then AutoUpdate.Start()
    End Sub

    ' ***********************
    '       Help Menu
    ' ***********************

    Private Sub mnuHelp_Help_Click(sender As Object, e As EventArgs) Handles mnuHelp_Help.Click
        Dim sPath As String = Application.StartupPath & "\AI Flight Planner.htm"  ' path of the HTML file

        Try                                                         ' new process
            ' The help page opens through its file association. Any failure, such as a missing
            ' file, is shown as a message.
            Utilities.ShellOpen(sPath)                              ' try default opener
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub mnuHelp_About_Click(sender As Object, e As EventArgs) Handles mnuHelp_About.Click
        AboutBox.Open()                                                 ' open About dialog
    End Sub

    ' **********************
    '  Flight Plan Context
    ' **********************

    Private Sub cmnuFP_Opening(sender As Object, e As CancelEventArgs) Handles cmnuFP.Opening
        Dim bSelect As Boolean = (lbFP.SelectedIndex <> -1)

        cmnuFP_TextEditor.Enabled = bSelect
        cmnuFP_Delete.Enabled = bSelect
    End Sub

    Private Sub cmnuFP_TextEditor_Click(sender As Object, e As EventArgs) Handles cmnuFP_TextEditor.Click
        OpenFPTextEditor()
    End Sub

    Private Sub cmnuFP_Delete_Click(sender As Object, e As EventArgs) Handles cmnuFP_Delete.Click
        DeleteSelectedListItem_FP()
    End Sub

    ' **********************
    '   Airport Context
    ' **********************

    Private Sub cmnuAP_Opening(sender As Object, e As CancelEventArgs) Handles cmnuAP.Opening
        Dim bSelect As Boolean = (lbAP.SelectedIndex <> -1)

        cmnuAP_AirportEditor.Enabled = bSelect
        cmnuAP_TimeOffset.Enabled = bSelect
    End Sub

    Private Sub cmnuAP_AirportEditor_Click(sender As Object, e As EventArgs) Handles cmnuAP_AirportEditor.Click
        ' This item is enabled only while an airport is selected.
        OpenAirportEditor(GetListItemByIndex_AP(lbAP.SelectedIndex).ICAO)   ' open Airport Editor form
    End Sub

    Private Sub cmnuAP_TimeOffset_Click(sender As Object, e As EventArgs) Handles cmnuAP_TimeOffset.Click
        OpenTimeZoneEditor(GetListItemByIndex_AP(lbAP.SelectedIndex).ICAO)
    End Sub

    Private Sub cmnuAP_AirportTree_Click(sender As Object, e As EventArgs) Handles cmnuAP_AirportTree.Click
        Dim nIndex As Integer

        ' The airport tree opens at a specific airport only when exactly one is selected.
        ' Otherwise -1 is passed.
        If (lbAP.SelectedIndices.Count = 1) Then
            nIndex = GetAirportIndexByICAO(GetListItemByIndex_AP(lbAP.SelectedIndex).ICAO)
        Else
            nIndex = -1
        End If

        OpenGetAirportInfo(nIndex)              ' open Get Airport Info form
    End Sub

    ' **********************
    '  Aircraft Context
    ' **********************

    ' Code to disable or enable items in context menu based on state

    Private Sub cmnuAC_Opening(sender As Object, e As CancelEventArgs) Handles cmnuAC.Opening
        Dim bSelect As Boolean = (cbAC.SelectedIndex <> -1)

        cmnuAC_Delete.Enabled = bSelect
        cmnuAC_AircraftEditor.Enabled = bSelect
    End Sub

    Private Sub cmnuAC_AircraftEditor_Click(sender As Object, e As EventArgs) Handles cmnuAC_AircraftEditor.Click
        AircraftEditor.Open(cbAC.SelectedIndex)  ' open Aircraft Editor form
        If (bACListChanged) Then
            ListChanged_AC(1)
        End If
    End Sub

    Private Sub cmnuAC_Delete_Click(sender As Object, e As EventArgs) Handles cmnuAC_Delete.Click
        DeleteSelectedListItem_AC()
    End Sub

    Private Sub cmnuAC_TextEditor_Click(sender As Object, e As EventArgs) Handles cmnuAC_TextEditor.Click
        OpenAircraftTextEditor()                                    ' open text editor for AC list
    End Sub


    ' **************************
    '  Main Form Event Handlers
    ' **************************

    ' Execute code when dropdown lists' selected index changes

    Private Sub cbAC_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbAC.SelectedIndexChanged

        BaseDataChanged()                           ' base data may have changed
        ' Runs after BaseDataChanged so the distance and ETA use the newly selected aircraft.
        GetLegDistanceAndETA(True)                  ' get distance info for selected A/C
        ' Every aircraft change overwrites the tail number with that aircraft's default.
        tbTailNumber.Text = GetDefaultRegNo_AC()    ' set default tail number to selected airliner
    End Sub

    ' Execute code if listboxes' selections change, either from keyboard, mouse clicks or programatically

    Private Sub lbAP_MouseDown(sender As Object, e As MouseEventArgs) Handles lbAP.MouseDown
        Dim nIndex As Integer

        If (e.Button = Windows.Forms.MouseButtons.Right) Then       ' if right-click
            ' IndexFromPoint returns -1 when the click is below the last item.
            nIndex = lbAP.IndexFromPoint(e.X, e.Y)                  ' get current item index
            If (nIndex <> -1) Then                                  ' if clicked on an item, select it, even if multiple selections
                lbAP.SelectedIndex = nIndex
            End If
        End If
    End Sub

    Private Sub lbFP_MouseDown(sender As Object, e As MouseEventArgs) Handles lbFP.MouseDown
        Dim nIndex As Integer

        If (e.Button = Windows.Forms.MouseButtons.Right) Then       ' if right-click
            nIndex = lbFP.IndexFromPoint(e.X, e.Y)                  ' get current item index
            If (nIndex <> -1) Then                                  ' if clicked on an item, select it, even if multiple selections
                ' The other selections are cleared first so the context menu acts on the clicked
                ' plan alone.
                lbFP.SelectedIndices.Clear()
                lbFP.SelectedIndex = nIndex
            End If
        End If
    End Sub

    ' Execute code if listboxes dbl-clicked

    Private Sub lbAP_DoubleClick(sender As Object, e As EventArgs) Handles lbAP.DoubleClick
        Dim AP As APListItem                            ' listbox item
        Dim sMsg As String                              ' message to display
        Dim asAP_Data() As String                       ' data from Airport xref file by ICAO
        Dim nIndex As Integer                           ' index in xref list

        If (lbAP.Items.Count > 0) AndAlso (CheckMultListItemsSelected_AP(True) <> -1) Then
            AP = GetListItemByIndex_AP(lbAP.SelectedIndex)  ' get selected list item
            If (AP IsNot Nothing) Then
                sMsg = "Airport Designator(s) - ICAO: " & AP.ICAO   ' build description of airport
                If (AP.IATA <> "") Then sMsg &= "   IATA: " & AP.IATA
                sMsg &= vbNewLine & "City - "
                If (AP.City <> "") Then
                    sMsg &= AP.City
                Else
                    sMsg &= "unknown"
                End If

                If (AP.PositionKnown) Then
                    sMsg &= vbNewLine & "Position - Lat: " & RadiansToDDMMmm(AP.Latitude, True) & "   Lon: " & RadiansToDDMMmm(AP.Longitude, False)
                    ' Elevation is held in metres; 100 m shows as 328 ft.
                    sMsg &= vbNewLine & "Elevation - " & Format(AP.Elevation, "#.0") & "m.   " & CStr(CInt(AP.Elevation * 3.28)) & "ft."
                    If (AP.HasUTCOffset) Then
                        ' Offsets are held in minutes and shown in hours; -330 shows as -5.5.
                        sMsg &= vbNewLine & "UTC Offsets - Standard: " & Format(AP.UTCOffset_Std / 60, "#.#") & "   Summer: " & Format(AP.UTCOffset_Sum / 60, "#.#")
                    Else
                        sMsg &= vbNewLine & "UTC Offsets - not available"
                    End If
                Else
                    sMsg &= vbNewLine & "Position, Elevation and  Time Offsets - unknown"
                End If

                nIndex = GetAirportIndexByICAO(AP.ICAO)
                If (nIndex = -1) Then
                    If (MsgBox(sMsg & vbNewLine & vbNewLine & "This airport is not in ""AirportList.dat"".  Do you wish to add it?", vbYesNo) = vbYes) Then
                        OpenAirportEditor(AP.ICAO)          ' open airport editor if requested
                    End If
                Else
                    asAP_Data = GetAirportDataByIndex(nIndex)
                    ' When field 2 of the stored record matches the item's City (case ignored),
                    ' only the details are shown. Otherwise the user may replace the list item.
                    If (AP.City.Equals(asAP_Data(2), StringComparison.InvariantCultureIgnoreCase)) Then
                        MsgBox(sMsg)                        ' otherwise, simply IDd the airport from the item
                    Else
                        If (MsgBox(sMsg & vbNewLine & vbNewLine & "This airport is in ""AirportList.dat"" but its position is different. Do you want to use the one in ""AirportList.dat""?", vbYesNo) = vbYes) Then
                            ' The replacement goes in at the same list position.
                            PlaceItemInList_AP(MakeListItemFromAirport_AP(asAP_Data), lbAP.SelectedIndex)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ' Execute code if listboxes dbl-clicked

    Private Sub lbFP_DoubleClick(sender As Object, e As MouseEventArgs) Handles lbFP.MouseDoubleClick
        If (lbFP.Items.Count > 0) AndAlso (CheckMultListItemsSelected_FP(True) <> -1) Then
            ' A flight plan with a positive aircraft reference opens in the leg builder. Any other
            ' plan opens in the text editor.
            If (CType(lbFP.SelectedItem, FPListItem).ACRefNo > 0) Then
                OpenFPListItem()
            Else
                OpenFPTextEditor()
            End If
        End If
    End Sub

    ' Execute code when listboxes' selected index changes

    Private Sub lbFP_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbFP.SelectedIndexChanged
        ListChanged_FP(0)
    End Sub

    Private Sub lbFP_MouseMove(sender As Object, e As MouseEventArgs) Handles lbFP.MouseMove
        Dim nHoverIndex As Integer
        Dim oHoverPoint As New Point(e.X, e.Y)
        Static ToolTipFP As New ToolTip

        nHoverIndex = lbFP.IndexFromPoint(oHoverPoint)

        If (nHoverIndex > -1) Then
            ' A tooltip is set only when the item is wider than the list. An empty string clears
            ' it.
            Dim sFP As String = lbFP.Items(nHoverIndex).ToString()
            Dim oGraphics As Graphics = lbFP.CreateGraphics()

            ' show the full text as a tooltip if it is wider than the list
            If oGraphics.MeasureString(sFP, lbFP.Font).Width > lbFP.ClientRectangle.Width Then
                ToolTipFP.SetToolTip(lbFP, sFP)
            Else
                ToolTipFP.SetToolTip(lbFP, "")
            End If

            ' Graphics from CreateGraphics must be disposed here.
            oGraphics.Dispose()
        End If
    End Sub

    Private Sub lbLegs_DoubleClick(sender As Object, e As MouseEventArgs) Handles lbLegs.MouseDoubleClick
        If (lbLegs.Items.Count > 0) AndAlso (CheckMultListItemsSelected_LG(True) <> -1) Then
            ParseLeg()                                          ' open selected leg in editor
            tbFN.Focus()
        End If
    End Sub

    Private Sub lbLegs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbLegs.SelectedIndexChanged
        Dim nCurrentLegIndex As Integer                         ' index of current leg in list

        ' An empty destination ICAO marks the leg being edited as blank.
        If (currentLeg.Dest_ICAO = "" AndAlso Not bParsingLeg) Then   ' if currently processing a blank leg and you unselected it from the list
            nCurrentLegIndex = GetListItemIndexByItem_LG(currentLeg)
            ' Acts only when the selection has moved off the blank leg.
            If (Not nCurrentLegIndex = lbLegs.SelectedIndex) Then
                If (btnLegSave.Enabled AndAlso (MsgBox("A blank leg may not be left unselected in the Leg List.  Do you want to save to it from the editor?  Otherwise, it will be deleted.", vbYesNo) = vbYes)) Then
                    If (nCurrentLegIndex <> -1) Then
                        If (SaveLeg(nCurrentLegIndex)) Then
                            ' A successful save sets the index to -1, which skips the delete
                            ' below.
                            nCurrentLegIndex = -1
                        End If
                    End If
                End If
                ' A blank leg that was not saved is removed from the list.
                If (nCurrentLegIndex <> -1) Then        ' not saved (or no blank leg in list) -- delete this leg
                    DeleteListItemByIndex_LG(nCurrentLegIndex, True)
                    If (lbLegs.SelectedIndex <> -1) Then ParseLeg() ' open selected leg in editor
                End If
                ListChanged_LG(1)                               ' refresh list, if we just deleted a leg
            End If
        Else
            ListChanged_LG(0)                                   ' refresh other controls and display to reflect which airliner and airports are now selected
        End If
    End Sub

    '   Leg Builder Form listboxes' code

    Private Sub lbCity_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbCity.DoubleClick
        Dim tb As System.Windows.Forms.TextBox

        lbCity.Visible = False                                  ' make list invisible, insert data back in corresponding text box
        ' The origin box still ends in "?" if the search started there. Otherwise the destination
        ' box receives the result.
        If (tbOrig.Text.EndsWith("?")) Then
            tb = tbOrig
        Else
            tb = tbDest
        End If
        ' lbCity entries begin with the code from element 9 (see the list build below), so the
        ' first four characters are copied back. The four padding spaces keep Substring(0, 4) in
        ' range for shorter entries; "K1A - ..." gives "K1A".
        tb.Text = (lbCity.SelectedItem.ToString & "    ").Substring(0, 4).Trim
        tb.Focus()                                              ' move focus out to get back to starting state
        tbDepTime.Focus()
        tb.Focus()
    End Sub

    ' Execute code if text box values changed by user

    ' Current Aircraft Panel

    Private Sub rbTitle_CheckedChanged(sender As Object, e As EventArgs) Handles rbRefNo.CheckedChanged, rbTitle.CheckedChanged
        RefreshList_AC(-1)                                          ' refresh the A/C list in new format
    End Sub

    Private Sub tbTailNumber_TextChanged(sender As Object, e As EventArgs) Handles tbTailNumber.TextChanged
        BaseDataChanged()
    End Sub

    Private Sub tbTailNumber_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbTailNumber.LostFocus
        Dim sMsg As String = tbTailNumber.Text

        If (Not sMsg = "") Then
            sMsg = ValidateACReg(sMsg)
            ' An empty result means the registration is valid. Any other result is the message
            ' shown, and focus returns to the box.
            If (Not sMsg = "") Then
                MsgBox(sMsg)
                BeginInvoke(New MethodInvoker(Sub() tbTailNumber.Focus()))
                Exit Sub
            End If
        End If
    End Sub

    Private Sub tbLevel_TextChanged(sender As Object, e As EventArgs) Handles tbLevel.TextChanged
        BaseDataChanged()
    End Sub

    Private Sub tbLevel_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbLevel.LostFocus
        Dim nLevel As Integer
        Dim sMsg As String = tbLevel.Text

        If (Not sMsg = "") Then
            ' Val yields 0 for text with no leading number, and CInt then rounds the result.
            nLevel = CInt(Val(sMsg))
            sMsg = ValidateLevel(nLevel)
            If (Not sMsg = "") Then
                MsgBox(sMsg)
                BeginInvoke(New MethodInvoker(Sub() tbLevel.Focus()))
            End If
        End If
        ' Runs whether or not the level passed validation.
        BaseDataChanged()                                   ' must reset the origin airport to full level
    End Sub

    ' Leg Builder Form text boxes' code

    Private Sub chkDOW_TNG_CheckedChanged(sender As Object, e As EventArgs) Handles chkTNG.CheckedChanged, chkWed.CheckedChanged, chkSat.CheckedChanged, chkFri.CheckedChanged, chkThu.CheckedChanged, chkSun.CheckedChanged, chkMon.CheckedChanged, chkTue.CheckedChanged
        EnableLegSaveButton()                               ' adding day affects distance calc and change tracking
        GetOrigAP(-1)                                       ' changing days needs to update destination list
    End Sub

    Private Sub chkDOW_Click(sender As Object, e As EventArgs) Handles chkWed.Click, chkSat.Click, chkFri.Click, chkThu.Click, chkSun.Click, chkMon.Click, chkTue.Click
        Dim i As Integer = -1

        ' With consolidation on, dropped days are handled elsewhere, so nothing is selected here.
        If (NOT bConsolidate) Then                          ' dropping days handled on consolidation
            ' Maps the clicked box to day 0 (Sun) through 6 (Sat), only when it has just become
            ' checked. The leg copy for that day is then selected if it is already listed.
            If ((sender Is chkSun) And chkSun.Checked) Then i = 0
            If ((sender Is chkMon) And chkMon.Checked) Then i = 1
            If ((sender Is chkTue) And chkTue.Checked) Then i = 2
            If ((sender Is chkWed) And chkWed.Checked) Then i = 3
            If ((sender Is chkThu) And chkThu.Checked) Then i = 4
            If ((sender Is chkFri) And chkFri.Checked) Then i = 5
            If ((sender Is chkSat) And chkSat.Checked) Then i = 6
            If (i >= 0) Then
                i = GetListItemIndexByItem_LG(MakeCopyOfItem_LG(currentLeg, i))
                If (i <> -1) Then lbLegs.SelectedIndex = i
            End If
        End If
    End Sub

    Private Sub rbFPType_MouseClick(sender As Object, e As MouseEventArgs) Handles rbVFR.MouseClick, rbIFR.MouseClick
        BaseDataChanged()   ' VFR restrict certain altitudes and enabled level entries
    End Sub

    Private Sub rbRepeat_CheckedChanged(sender As Object, e As MouseEventArgs) Handles rbWeek.MouseClick, rb24Hr.MouseClick, rb12Hr.MouseClick, rb8Hr.MouseClick, rb6Hr.MouseClick, rb4Hr.MouseClick, rb2Hr.MouseClick, rb1Hr.MouseClick
        Dim nMinutes As Integer
        Dim bError As Boolean = False

        ' MouseClick also fires on an already-checked button, so work is done only when the
        ' clicked button ends up checked.
        If (CType(sender, RadioButton).Checked) Then
            ' Switching a weekly plan with more than one leg to a shorter period is refused, and
            ' weekly is re-checked.
            If ((sender IsNot rbWeek) AndAlso bCurrentFPWeekRepeat) Then    ' if switching from a weekly flight plan to daily or less
                If (lbLegs.Items.Count > 1) Then            ' if there are multiple legs
                    MsgBox("You are currently editing a weekly flight plan.  Daily or sub-daily repeat periods are not applicable.")
                    rbWeek.Checked = True
                    bError = True
                End If
            ElseIf (sender Is rbWeek) Then                  ' if changed to weekly, restore weekly consolidation setting
                bCurrentFPWeekRepeat = True
                chkConsolidate.Checked = bConsolidate
            Else
                If (bLegFieldsEnabled) Then ChkDOWFromDay(True, -1)     ' update leg days of week
                nMinutes = GetRepeatFromChk()
                ' Either time at or beyond the new repeat period rejects the change. Val reads
                ' only the leading number of each box.
                If ((Val(tbDepTime.Text) >= nMinutes) Or (Val(tbUserETA.Text) >= nMinutes)) Then
                    MsgBox("Arrival and/or departure times are not valid for this repeat period.")
                    bError = True
                Else
                    GetOrigAP(-1)                           ' change repeat param -> update destinations list
                End If
            End If

            If (NOT bError) Then
                BaseDataChanged()                           ' do before Refresh so leg count is correct
                RefreshList_LG()
                ' RefreshList_LG rebuilds the list, so currentLeg is re-pointed at the item now
                ' selected.
                If (lbLegs.SelectedIndex <> -1) Then currentLeg = CType(lbLegs.SelectedItem, LGListItem)    ' pick up the refreshed selected leg
            End If
        End If
    End Sub

    Private Sub tbLeg_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbFN.TextChanged, tbDepTime.TextChanged, tbUserETA.TextChanged, tbAlt.TextChanged
        If (Not bParsingLeg) Then                       ' ignore changes from code that causes text change
            EnableLegSaveButton()                       ' if changed, can save to list from editor
        End If
    End Sub

    Private Sub tbDepTime_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbDepTime.LostFocus
        Dim nDepTime As Integer
        Dim nRepeat As Integer                              ' repeat period
        Dim sMsg As String = tbDepTime.Text                 ' message to display

        ' Setting Text from code clears Modified, so only the user's own edits are validated here.
        If (Not bParsingLeg AndAlso tbDepTime.Modified) Then   ' anything to check, not triggered by storing existing leg
            ' Unlike the tail-number and level validators, this returns the normalised time on
            ' success and "" on failure.
            sMsg = ValidateUserEnteredTime(sMsg, False)
            If (Not sMsg = "") Then
                ' The normalised form replaces what the user typed.
                tbDepTime.Text = sMsg
                nRepeat = GetRepeatFromChk()
                nDepTime = TimeValue(sMsg, nRepeat)
                ' Here a time equal to the repeat period is accepted. The repeat-button check only
                ' allows times below it.
                If (nDepTime > nRepeat) Then
                    MsgBox("Departure time is invalid for the current repeat period")
                    BeginInvoke(New MethodInvoker(Sub() tbDepTime.Focus()))
                    Exit Sub
                End If
                GetLegDistanceAndETA(True)      ' inside the checks to avoid rechecking valid time on move
            Else
                BeginInvoke(New MethodInvoker(Sub() tbDepTime.Focus()))
            End If
        End If
    End Sub

    Private Sub tbUserETAe_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbUserETA.LostFocus
        Dim sEnt As String = tbUserETA.Text.Trim    ' message to display/user entered time
        Dim nCheck As Integer                       ' position of "+" or "-" suffix, if present
        Dim nMax As Integer                         ' max legal time, 1440 for weekly repeat flights
        Dim nETA As Integer                         ' ETA
        Dim nETAInv As Integer                      ' ETA without day suffix
        Dim nRepeat As Integer                      ' repeat period
        Dim bError As Boolean = False               ' does it pass error checks?

        If ((Not sEnt = "") AndAlso tbUserETA.Modified) Then   ' if blank or unchanged, ignore
            sEnt = ValidateUserEnteredTime(sEnt, True)  ' operation valid?
            If (Not sEnt = "") Then
                ' The repeat-period and speed checks run only once a computed ETA is present in
                ' tbETA.
                If (Not tbETA.Text = "") Then           ' if distance/ETA obtained, check user entered ETA against time offset
                    bError = False                      ' set if entered time not valid for current repeat period
                    nRepeat = GetRepeatFromChk()        ' get current repeat period
                    ' Gives the latest allowed arrival: a weekly repeat of 10080 gives 1440, a
                    ' daily repeat of 1440 gives 1440, and a 120-minute repeat gives 120.
                    If (nRepeat <= MINS_DAY) Then           ' if weekly (10080), legal time is 1440; otherwise legal time = nRepeat
                        nMax = nRepeat                  ' if daily or less, entered ETA must be within repeat period
                    Else
                        nMax = MINS_DAY                     ' must be before midnight of start day
                    End If
                    nETA = TimeValue(sEnt, nRepeat)
                    If (nETA > nMax) Then               ' if entered arrival beyond the legal time
                        sEnt = tbUserETA.Text
                        ' Strips a "+" or "-" day suffix so the bare time can be checked. The
                        ' suffix is only stripped when nCheck > 0, meaning some text comes before
                        ' it.
                        nCheck = sEnt.IndexOf("+")
                        If (nCheck < 0) Then nCheck = sEnt.IndexOf("-")
                        If (nCheck > 0) Then sEnt = sEnt.Substring(0, nCheck)
                        nETAInv = TimeValue(sEnt, nRepeat)
                        ' Rejected if the time without its day suffix is beyond the repeat period,
                        ' or, for a repeat of a day or less, if a suffix was entered.
                        If ((nETAInv > nRepeat) OrElse ((nRepeat <= MINS_DAY) AndAlso (nCheck > 0) AndAlso (Not tbUserETA.Text.Trim = "+1"))) Then
                            MsgBox("ETA is invalid for the current repeat period")
                            BeginInvoke(New MethodInvoker(Sub() tbUserETA.Focus()))
                            bError = True
                        End If
                    ElseIf (nETA < TimeValue(tbDepTime.Text, nRepeat)) AndAlso (tbUserETA.Text.IndexOf("-") < 0) Then  ' if before depart time and not explicitly earlier, assume next day
                        tbUserETA.Text &= "+1"              ' add day extender
                    End If

                    If (NOT bError) Then
                        ' Warns when the entered arrival is more than 20 minutes earlier than the
                        ' computed ETA. With a computed value of 100 and an entered value of 75,
                        ' the difference is 25 and the warning shows.
                        If ((TimeValue(tbETA.Text, nRepeat) - TimeValue(tbUserETA.Text, nRepeat)) > 20) Then    ' if > 1/3 hr earlier, flight may not be doable
                            MsgBox("Entered arrival time may not be realizable at the cruising speed of the selected aircraft.")
                        End If
                    End If
                End If
            Else
                BeginInvoke(New MethodInvoker(Sub() tbUserETA.Focus()))
                Exit Sub
            End If
        End If
    End Sub

    Private Sub tbAirport_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbOrig.TextChanged, tbDest.TextChanged
        Dim sAirportList() As String
        Dim bMatch As Boolean
        Dim bMatchICAO As Boolean
        Dim tb As System.Windows.Forms.TextBox = CType(sender, TextBox)
        Dim nIndex As Integer
        Dim sAPList As String
        Dim sCity As String
        Dim sEntered As String = tb.Text.Trim
        Dim nAPListWidth As Integer
        Dim oGraphicsAPList As Graphics
        Dim oAPListSize As New Size
        Dim oAPListStart As New Point

        If (NOT bParsingLeg) Then                   ' ignore changes from code that causes text change
            If (sEntered = "?") Then                ' call up Get Airport Info form if question mark entered
                ' Cleared first so the box ends up empty if the form closes without a selection.
                sLastICAOSelected = ""              ' reset last selection
                OpenGetAirportInfo(-1)              ' open Get Airport Info form
                tb.Text = sLastICAOSelected         ' put selected airport (if any) in text box
            ElseIf (sEntered.EndsWith("?")) Then    ' search for ICAO/IATA, or city/country after ">"
                oGraphicsAPList = CreateGraphics()
                oAPListSize.Width = 100                         ' initialize airport listbox size and position
                oAPListSize.Height = 200
                oAPListStart = tb.Location
                ' The popup list is placed 30 pixels below the text box it serves.
                oAPListStart.Y = oAPListStart.Y + 30
                ' Drops the trailing "?" and uppercases the search text.
                sEntered = sEntered.Substring(0, sEntered.Length - 1).ToUpper
                nIndex = sEntered.IndexOf(">")
                bMatchICAO = (nIndex = -1)
                ' Removes the ">" and joins the text on either side into one search term;
                ' "LONDON>" gives "LONDON". The padding space keeps Substring(nIndex + 1) in range
                ' when ">" is the last character.
                If (Not bMatchICAO) Then sEntered = sEntered.Substring(0, nIndex) & (sEntered & " ").Substring(nIndex + 1).Trim
                lbCity.Items.Clear()                            ' search airport list for value (assumes list exists)
                For Each sAPList In listAirportList             ' pipe-delimited string
                    sAirportList = Split(sAPList, "|")          ' divide string into elements
                    If (bMatchICAO) Then
                        bMatch = (sAirportList(9).StartsWith(sEntered, StringComparison.InvariantCultureIgnoreCase) OrElse sAirportList(APLIST_IATA).StartsWith(sEntered, StringComparison.InvariantCultureIgnoreCase))
                    Else
                        ' The two fields are joined with "|", so a term matches text within either
                        ' field.
                        bMatch = ((sAirportList(2) & "|" & sAirportList(3)).IndexOf(sEntered, StringComparison.InvariantCultureIgnoreCase) >= 0)
                    End If
                    If (bMatch) Then                            ' does variable match entered value?
                        sCity = sAirportList(1).Trim                            ' if so, add entry to listbox
                        ' A value of "-" marks the field as unknown and is left out of the entry.
                        If (sCity <> "-") Then sCity &= ", " Else sCity = ""    ' omit unknown
                        sAPList = sAirportList(APLIST_IATA)                                     ' pick up IATA code
                        If (NOT sAPList = "") Then sAPList = "/" & sAPList                      ' if IATA exists, add to ICAO code
                        ' Each entry begins with the element-9 code, followed by "/IATA" when an
                        ' IATA code exists.
                        sAPList = sAirportList(9) & sAPList & " - " & sAirportList(3).Trim & " (" & sAirportList(2).Trim & ", " & sCity & sAirportList(0) & ")"
                        lbCity.Items.Add(sAPList)
                        ' The list widens to its widest entry, up to 950 pixels. Its left edge
                        ' moves so the right edge stays within 1000: a box at X = 300 with a width
                        ' of 800 gives X = 200.
                        nAPListWidth = CType(oGraphicsAPList.MeasureString(sAPList, lbCity.Font()).Width, Integer)
                        If (nAPListWidth > oAPListSize.Width) Then
                            If (nAPListWidth > 950) Then nAPListWidth = 950
                            oAPListSize.Width = nAPListWidth
                            If (oAPListStart.X + nAPListWidth > 1000) Then oAPListStart.X = 1000 - nAPListWidth
                        End If
                    End If
                Next
                If (lbCity.Items.Count > 0) Then
                    lbCity.Size = oAPListSize
                    lbCity.Location = oAPListStart
                    lbCity.Visible = True
                Else
                    MsgBox("No airports meeting this criteria.")
                End If
                oGraphicsAPList.Dispose()
                ' Leaving here keeps a search entry from enabling the leg Save button.
                Exit Sub
            End If
            ' Only destination edits enable Save here, since a leg is not fully reparsed into the
            ' text boxes.
            If (sender Is tbDest) Then EnableLegSaveButton()    ' make sure changed origin/airport triggers change, since not parsing all into txt bxs
        End If
    End Sub

End Class
End Namespace
