' Runs a dialog for adding an AI aircraft entry to the program's aircraft list, or changing one,
' and for editing the AI fields of that aircraft's aircraft.cfg. The shared Open method sets the
' add/modify mode and shows the form modally. A chosen folder, or the title of the existing entry,
' drives GetAircraftData, which loads the aircraft.cfg lines into listAircraftCfg and fills the
' title combo; selecting a title then runs DisplayAircraftData to fill the fields. Edits set dirty
' flags only when the edited control has focus, and CheckForChanges offers to save them through
' SaveAircraftData before a reload or close. List entries are written separately by SaveBtn_Click
' through AIFP's list routines.
Namespace AIFP
Public Class AircraftEditor

    ''' <summary>
    ''' Shown in red in the combo when the loaded titles do not include the starting title, so the
    ''' user must pick one; the dropdown handler turns the text black again.
    ''' </summary>
    Private Const SELECT_MESSAGE As String = "Select Aircraft"
    Private Const RADIUS_OFFSET As Integer = 28          'location of "aircraft radius" data in FS9's ".mdl" model files


    ''' <summary>
    ''' Shared rather than per-instance, because Open sets it before the form exists and the Load
    ''' handler reads it; True means an existing list entry is being changed.
    ''' </summary>
    Public Shared bModifyAircraft As Boolean = False
    ''' <summary>
    ''' In-memory lines of the loaded aircraft.cfg. Save*Item calls edit it, and SaveAircraftCfg
    ''' writes it back. An empty list means no aircraft.cfg is loaded, which disables most editing
    ''' controls and skips the unsaved-changes prompt.
    ''' </summary>
    Private listAircraftCfg As New List(Of String)
    ''' <summary>
    ''' Full path of the selected title's Thumbnail.jpg, or empty when none exists; btnImage is
    ''' enabled only when it is set.
    ''' </summary>
    Private sPath_Image As String = ""
    Private bCruiseSpeedChanged As Boolean = False
    ''' <summary>
    ''' Reference number the entry had when the dialog opened in modify mode; compared on save to
    ''' offer renumbering flight plan references.
    ''' </summary>
    Private sRefNo_Old As String = ""
    ''' <summary>
    ''' The three dirty flags are read together by CheckForChanges; data and size are cleared after
    ''' a successful save, and all three are cleared when the user declines to save.
    ''' </summary>
    Private bAircraftDataChanged As Boolean = False
    Private bAircraftTitleChanged As Boolean = False
    Private bAircraftSizeChanged As Boolean = False
    ''' <summary>
    ''' Title the edits apply to. Set on every combo selection and replaced on a rename, so
    ''' SaveAircraftData and the rename handler still know the title after the combo text has been
    ''' typed over.
    ''' </summary>
    Private sLastSelectedTitle As String = ""


    ''' <summary>
    ''' nIndex only decides the mode: -1 adds a new entry, and any other value modifies the entry
    ''' currently selected in the main list.
    ''' </summary>
    Public Shared Sub Open(ByVal nIndex As Integer)
        Dim aircraftEdit As New AircraftEditor

        bModifyAircraft = (nIndex <> -1)

        aircraftEdit.ShowDialog()

        aircraftEdit.Dispose()
        aircraftEdit = Nothing
    End Sub


    ''' <summary>
    ''' In modify mode, seeds the form from the selected list entry and loads its aircraft.cfg by
    ''' title; in add mode, the form starts empty until a folder is chosen.
    ''' </summary>
    Private Sub EditAircraftList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim listAircraftTitles As New List(Of String)
        Dim sTitleStart As String
        Dim nCount As Integer


        ' Checking a radio button fires rbPark_CheckedChanged, which runs DisplayAircraftData; at
        ' this point nothing is loaded, so it has no effect on the fields.
        rbM.Checked = True        'set default radius units

        If bModifyAircraft Then
            'obtain the aircraft list data before proceeding
            sRefNo_Old = AIFP.GetSelectedRefNo_AC()

            ' An empty reference number means no list entry was selected, and the form then
            ' behaves as in add mode with empty fields.
            If sRefNo_Old <> "" Then
                sTitleStart = AIFP.GetSelectedTitle_AC()

                tbRefNo.Text = sRefNo_Old
                tbCruiseSpeed_List.Text = AIFP.GetSelectedCruiseSpeed_AC()

                ' Setting SelectedIndex raises SelectedIndexChanged, which records
                ' sLastSelectedTitle before GetAircraftData reads the title through SelectedTitle.
                cbAircraft.Items.Add(sTitleStart)
                cbAircraft.SelectedIndex = 0
                nCount = cbAircraft.Items.Count
                GetAircraftData()
            End If
        End If

        EnableButtons()

    End Sub


    ''' <summary>
    ''' Recomputes every control's enabled state from the current form state; it is called after any
    ''' change that alters the title, the reference number or the loaded config.
    ''' </summary>
    Private Sub EnableButtons()
        Dim sTitle As String = SelectedTitle()
        Dim bHas_aircraft_cfg As Boolean

        ' Saving to the list needs a title, a reference number and a list cruise speed; their
        ' numeric validity is checked only when the button is clicked.
        btnSaveToList.Enabled = ((sTitle <> "") AndAlso (tbRefNo.Text <> "") AndAlso (tbCruiseSpeed_List.Text <> ""))
        btnAddAll.Enabled = (cbAircraft.Items.Count > 1)
        btnSaveToFile.Enabled = (cbAircraft.SelectedIndex <> -1)
        btnImage.Enabled = (sPath_Image <> "")

        bHas_aircraft_cfg = (listAircraftCfg.Count > 0)

        lblVersion.Enabled = bHas_aircraft_cfg
        rbFS9.Enabled = (AIFP.sPath_FS9 <> "")
        rbFSX.Enabled = (AIFP.sPath_FSX <> "")

        lblTailNo.Enabled = bHas_aircraft_cfg
        tbTailNo.Enabled = bHas_aircraft_cfg

        chkHeavy.Enabled = bHas_aircraft_cfg
        lblCruiseSpeed.Enabled = bHas_aircraft_cfg
        tbCruiseSpeed.Enabled = bHas_aircraft_cfg
        lblAirline.Enabled = bHas_aircraft_cfg
        tbAirline.Enabled = bHas_aircraft_cfg
        lblParkingTypes.Enabled = bHas_aircraft_cfg
        tbParkingTypes.Enabled = bHas_aircraft_cfg
        lblparkingCodes.Enabled = bHas_aircraft_cfg
        tbParkingCodes.Enabled = bHas_aircraft_cfg
        lblATCModel.Enabled = bHas_aircraft_cfg
        tbATCModel.Enabled = bHas_aircraft_cfg
        lblATCType.Enabled = bHas_aircraft_cfg
        tbATCType.Enabled = bHas_aircraft_cfg
        lblSize.Enabled = bHas_aircraft_cfg
        tbSize.Enabled = bHas_aircraft_cfg
        rbM.Enabled = bHas_aircraft_cfg
        rbFt.Enabled = bHas_aircraft_cfg
        lblParkRadius.Enabled = bHas_aircraft_cfg
        tbParkRadius.Enabled = bHas_aircraft_cfg
        lblFieldInform.Enabled = bHas_aircraft_cfg

        btnSaveToFile.Enabled = bHas_aircraft_cfg
        btnUseAC.Enabled = bHas_aircraft_cfg

        ' The flag is reused here for a different condition: the list fields stay disabled while
        ' the reference number is empty, so they are first filled through btnUseAC or an existing
        ' entry found by DisplayAircraftData.
        bHas_aircraft_cfg = (tbRefNo.Text <> "")

        lblRefNo.Enabled = bHas_aircraft_cfg
        tbRefNo.Enabled = bHas_aircraft_cfg
        lblCruiseSpeed_List.Enabled = bHas_aircraft_cfg
        tbCruiseSpeed_List.Enabled = bHas_aircraft_cfg
    End Sub


    ''' <summary>
    ''' Falls back in order: the selected item, then the only item when nothing is selected, then
    ''' the typed text (which may be the red prompt).
    ''' </summary>
    Private Function SelectedTitle() As String
        If cbAircraft.SelectedIndex <> -1 Then
            Return cbAircraft.SelectedItem.ToString()
        ElseIf cbAircraft.Items.Count = 1 Then
            Return cbAircraft.Items(0).ToString()
        Else
            Return cbAircraft.Text
        End If
    End Function


    ''' <summary>
    ''' Returns True only when titles were found and shown. It does nothing and returns False when
    ''' CheckForChanges reports that the user cancelled or a save failed.
    ''' </summary>
    Private Function GetAircraftData() As Boolean
        Dim listAircraftTitles As New List(Of String)
        Dim i As Integer
        Dim sTitleStart As String
        Dim sVersion_preferred As String

        ' The flag is cleared here because the fields are about to be replaced by freshly loaded
        ' data.
        If CheckForChanges() Then
            bAircraftDataChanged = False
            sTitleStart = SelectedTitle()

            ' The version comes from the checked radio button, or from AIFP's preference when
            ' neither is checked.
            If rbFS9.Checked Then
                sVersion_preferred = "FS9"
            ElseIf rbFSX.Checked Then
                sVersion_preferred = "FSX"
            Else
                sVersion_preferred = AIFP.GetPreferredVersion()
            End If

            'fetch the aircraft.cfg data if an aircraft.cfg file was found
            If tbFolder.Text = "" Then
                ' With no folder, the aircraft.cfg is looked up by title in the preferred version,
                ' and the folder found becomes the folder box text; with a folder, that folder's
                ' aircraft.cfg is loaded directly.
                tbFolder.Text = AircraftCfg.GetAircraftCfgByTitle(listAircraftCfg, sTitleStart, sVersion_preferred)
            Else
                AircraftCfg.GetAircraftCfgByPath(tbFolder.Text, listAircraftCfg)
            End If

            listAircraftTitles.Clear()

            ' These are provisional; DisplayAircraftData rechecks them from which simulator path
            ' the folder starts with. If the preference is neither FS9 nor FSX, both are left
            ' unchecked.
            rbFS9.Checked = (sVersion_preferred = "FS9")
            rbFSX.Checked = (sVersion_preferred = "FSX")

            If listAircraftCfg.Count > 0 Then
                AircraftCfg.GetAITitles(listAircraftCfg, listAircraftTitles)

                If listAircraftTitles.Count > 0 Then
                    'Have aircraft titles
                    cbAircraft.Items.Clear()

                    If listAircraftTitles.Count > 1 Then
                        'found at least 1 title, read each
                        For i = 0 To listAircraftTitles.Count - 1
                            ' The list is sorted before item i is read, so the combo receives the
                            ' titles in sorted order and index i in the combo matches position i
                            ' in the sorted list.
                            listAircraftTitles.Sort(New AIFP.AsciiCompare)
                            cbAircraft.Items.Add(listAircraftTitles(i))
                            If (listAircraftTitles(i).Equals(sTitleStart, StringComparison.InvariantCultureIgnoreCase)) Then
                                cbAircraft.SelectedIndex = i
                            End If
                        Next
                    Else
                        'found only 1 title
                        cbAircraft.Items.Add(listAircraftTitles(i))
                        ' i is still zero here because the loop did not run; selecting index 0
                        ' fires SelectedIndexChanged, which displays the data.
                        cbAircraft.SelectedIndex = 0
                    End If

                    ' No loaded title matched the starting title (for example, after picking a
                    ' folder in add mode), so the red prompt asks the user to choose one.
                    If cbAircraft.SelectedIndex = -1 Then
                        cbAircraft.ForeColor = Color.Red
                        cbAircraft.Text = SELECT_MESSAGE
                    End If

                    DisplayAircraftData()
                    ' Remembered so the folder browser next opens at this folder.
                    AIFP.sLastAIFolder = tbFolder.Text
                    Return True
                End If
            End If

            ' Reached when the config has no AI titles or no aircraft.cfg was found; the warning
            ' is shown only if a folder was named.
            If listAircraftTitles.Count = 0 And tbFolder.Text <> "" Then _
                MsgBox("The selected folder does not contain any AI aircraft.")

            EnableButtons()
        End If

        Return False
    End Function


    ''' <summary>
    ''' Fills the detail fields for the current title from listAircraftCfg. The programmatic changes
    ''' do not set dirty flags, because the Edited handlers act only on the focused control.
    ''' </summary>
    Private Sub DisplayAircraftData()
        Dim sTitle As String = SelectedTitle()
        Dim nRef As Integer
        Dim byRadius(1) As Byte

        If sTitle <> "" Then
            ' Only in add mode: an existing list entry with the same title supplies its reference
            ' number and cruise speed; otherwise both are blanked so btnUseAC can assign new ones.
            If Not bModifyAircraft And cbAircraft.SelectedIndex <> -1 Then
                'if new aircraft, create default ref. no. or retrieve already existing data
                nRef = AIFP.GetRefNoByTitle_AC(sTitle)

                If nRef <> -1 Then
                    ' nRef is converted implicitly to text.
                    tbRefNo.Text = nRef
                    tbCruiseSpeed_List.Text = AIFP.GetCruiseSpeedByRefNo_AC(nRef)
                Else
                    tbRefNo.Text = ""
                    tbCruiseSpeed_List.Text = ""
                End If
            End If

            'load the values found in the "aircraft_config" list
            If listAircraftCfg.Count > 0 Then
                ' The version follows where the folder lives: a folder under the FS9 path checks
                ' FS9, and a folder under the FSX path checks FSX.
                rbFS9.Checked = (AIFP.sPath_FS9 <> "" AndAlso tbFolder.Text.StartsWith(AIFP.sPath_FS9, StringComparison.InvariantCultureIgnoreCase))
                rbFSX.Checked = (AIFP.sPath_FSX <> "" AndAlso tbFolder.Text.StartsWith(AIFP.sPath_FSX, StringComparison.InvariantCultureIgnoreCase))

                tbTailNo.Text = AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "atc_id")

                chkHeavy.Checked = (AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "atc_heavy") = "1")
                tbCruiseSpeed.Text = AircraftCfg.GetAircraftCfgItem(listAircraftCfg, _
                                                        "[reference speeds]", "cruise_speed")
                tbAirline.Text = AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "atc_airline")
                tbParkingTypes.Text = AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "atc_parking_types")
                tbParkingCodes.Text = AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "atc_parking_codes")

                tbATCModel.Text = AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "atc_model")

                If tbATCModel.Text = "" Then
                    tbATCModel.Text = AircraftCfg.GetAircraftCfgItem(listAircraftCfg, "[general]", "atc_model")
                End If

                tbATCType.Text = AircraftCfg.GetAircraftCfgItem(listAircraftCfg, "[general]", "atc_type")

                tbSize.Text = ""

                If rbFS9.Checked Then
                    'for FS9 AI aircraft, the "size" information is contained in the model's ".mdl" file.
                    'This file is located in the aircraft's "model" folder
                    lblSize.Text = "Model Radius (m)"
                    ' byRadius has two elements, but only one byte is read at RADIUS_OFFSET, so
                    ' the shown radius ranges from 0 to 255 metres; on a failed read the size box
                    ' stays empty.
                    If ReadDataFile(GetModelFilePath(listAircraftCfg, sTitle), byRadius, RADIUS_OFFSET, 1) Then _
                        tbSize.Text = byRadius(0)
                ElseIf rbFSX.Checked Then
                    'for FSX AI aircraft, the "size" information is contained in aircraft.cfg under the selected title's
                    'corresponding "[airplane_geometry]" section.
                    lblSize.Text = "Wing Span (ft.)"
                    tbSize.Text = AircraftCfg.GetAircraftCfgItem(listAircraftCfg, "[airplane_geometry]", "wing_span")
                End If

                DisplayParkRadius()

                ' The loaded values are now the baseline; without this reset, reloading would
                ' count as an edit.
                bAircraftDataChanged = False
                sPath_Image = GetImageFilePath(listAircraftCfg, sTitle)
            Else
                sPath_Image = ""
            End If

        End If
    End Sub


    ''' <summary>
    ''' Derives the parking radius from the size box. For FS9 the value is already a model radius in
    ''' metres. For FSX the wing span in feet is divided by 6.56 (2 × 3.28 ft per metre, giving half
    ''' the span in metres), truncated and increased by one. For example, 117.5 ft / 6.56 = 17.91,
    ''' so Fix gives 17 and the result is 18.
    ''' </summary>
    Private Sub DisplayParkRadius()
        Dim nRadius As Double = Val(tbSize.Text)

        If nRadius > 0 Then
            If rbFSX.Checked Then
                nRadius = Fix(nRadius / 6.56) + 1
            End If

            ' Converts metres to feet. For example, the 18 m from an FSX span becomes 59.04, and
            ' an FS9 radius of 30 becomes 98.40.
            If rbFt.Checked Then
                nRadius *= 3.28
            End If

            ' Two decimals are always shown, so 18 appears as "18.00".
            tbParkRadius.Text = Format(nRadius, "#.00")
        Else
            ' A zero, negative or non-numeric size leaves the radius empty.
            tbParkRadius.Text = ""
        End If
    End Sub


    ''' <summary>
    ''' Builds the folder "&lt;folder&gt;\model[.&lt;model&gt;]\" from the title's model entry,
    ''' finds the first line of Model.cfg that starts with "normal" followed by optional spaces and
    ''' "=", and returns that folder plus the value after "=" plus ".mdl". On any failure it shows a
    ''' message and returns an empty string.
    ''' </summary>
    Private Function GetModelFilePath(ByRef listAircraftCfg As List(Of String), ByVal sTitle As String) As String
        Dim sFolder_Radius As String = ""
        Dim listModel As New List(Of String)
        Dim nLine As Integer
        Dim sFolder_model As String

        sFolder_Radius = AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "model")     'obtain model folder

        ' An empty model entry means the plain "model" folder; otherwise the entry becomes a
        ' dotted suffix on the folder name.
        If sFolder_Radius <> "" Then sFolder_Radius = "." & sFolder_Radius               'add the preceding dot
        sFolder_Radius = tbFolder.Text & "\model" & sFolder_Radius & "\"                 'form the model folder path

        If My.Computer.FileSystem.FileExists(sFolder_Radius & "Model.cfg") AndAlso _
                ReadTextFile_List(sFolder_Radius + "\Model.cfg", listModel) Then               'locate the radius data file (in text format)
            'find "model" section
            For nLine = 0 To listModel.Count - 1
                sFolder_model = listModel(nLine)

                'find first occurrence of "normal[= |=]"
                If sFolder_model.StartsWith("normal", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                    sFolder_model.Substring(6).TrimStart.StartsWith("=") Then
                    Exit For
                End If
            Next

            ' When the loop ends without Exit For, nLine equals Count, so this test fails and the
            ' error message follows.
            If nLine <= listModel.Count - 1 Then
                ' For example, the line "normal = b737" yields "<model folder>\b737.mdl"; the
                ' appended space keeps Substring within range when "=" is the last character.
                sFolder_model = sFolder_Radius & ((sFolder_model & " ").Substring(sFolder_model.IndexOf("=") + 1)).Trim & ".mdl"      'get radius data file (in binary format)

                If My.Computer.FileSystem.FileExists(sFolder_model) Then Return sFolder_model
            End If
        End If

        MsgBox("Unable to find or access associated "".mdl"" file to obtain aircraft radius.")
        Return ""
    End Function

    ''' <summary>
    ''' Uses the same dotted-suffix rule as the model folder, applied to the title's texture entry,
    ''' and returns an empty string when Thumbnail.jpg does not exist.
    ''' </summary>
    Private Function GetImageFilePath(ByRef listAircraftCfg As List(Of String), ByVal sTitle As String) As String
        Dim sPath_image As String = ""
        Dim listModel As New List(Of String)

        sPath_image = AircraftCfg.GetAIDataItem(listAircraftCfg, sTitle, "texture")   'obtain textures folder

        If sPath_image <> "" Then sPath_image = "." & sPath_image               'add the preceding dot
        sPath_image = tbFolder.Text & "\texture" & sPath_image & "\Thumbnail.jpg"                 'form the thumbnail image path

        If Not My.Computer.FileSystem.FileExists(sPath_image) Then sPath_image = ""

        Return sPath_image
    End Function

    ''' <summary>
    ''' This handles Click rather than CheckedChanged, so only a user choice clears the folder;
    ''' programmatic checks from the load code do not trigger a reload.
    ''' </summary>
    Private Sub rbVer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFS9.Click, rbFSX.Click
        'Do not allow changes to folder path between FS9 and FSX versions.  Each version has its own separate array of aircraft assignments.
        'Indexes to aircraft and to FS files will be in conflict
        tbFolder.Text = ""
        ' With the folder cleared, GetAircraftData looks up the current title in the newly chosen
        ' version.
        GetAircraftData()

    End Sub


    ''' <summary>
    ''' Both buttons' CheckedChanged events reach this handler, so one toggle runs it twice. It
    ''' redisplays every field from listAircraftCfg so that the park radius is shown in the new
    ''' units.
    ''' </summary>
    Private Sub rbPark_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbM.CheckedChanged, rbFt.CheckedChanged
        DisplayAircraftData()
    End Sub


    ''' <summary>
    ''' Assigns the next free reference number only when none is set, then copies the aircraft.cfg
    ''' cruise speed into the list's cruise speed.
    ''' </summary>
    Private Sub btnUseAC_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUseAC.Click
        If tbRefNo.Text = "" Then tbRefNo.Text = AIFP.GetNextACRefNo()
        tbCruiseSpeed_List.Text = tbCruiseSpeed.Text

        EnableButtons()
    End Sub


    ''' <summary>
    ''' The unsaved-changes prompt comes first, so cancelling it leaves the current aircraft in
    ''' place.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        If CheckForChanges() Then
            ' TreeView is configured through shared fields, so Initialize clears any settings left
            ' over from an earlier use before the new ones are set.
            TreeView.Initialize()

            TreeView.bTree_Path = True
            TreeView.sTitle = "Select Aircraft Folder"
            TreeView.sInstructions = "Double-click on the aircraft folder of interest"
            TreeView.bExitOnDblClick = True
            TreeView.sOpenAtPath = AIFP.sLastAIFolder

            TreeView.bFolders = True        'show "aircraft" folders
            ' Only folders that pass AircraftCfg.IsAircraftFolder are offered for selection.
            TreeView.pQualify_Dir = New TreeView.ProcessQualify_Dir(AddressOf AircraftCfg.IsAircraftFolder)
            TreeView.ShowTree()

            If TreeView.listSelected.Count > 0 Then
                tbFolder.Text = TreeView.listSelected(0)

                ' The folder box is now filled, so GetAircraftData loads that folder's
                ' aircraft.cfg by path.
                GetAircraftData()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Leaving the folder box reloads from its text each time, which also brings up the
    ''' unsaved-changes prompt if edits are pending.
    ''' </summary>
    Private Sub tbFolder_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbFolder.LostFocus
        GetAircraftData()
    End Sub


    ''' <summary>
    ''' The title is recorded before the display is refreshed, so later renames and saves apply to
    ''' this title.
    ''' </summary>
    Private Sub cbAircraft_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAircraft.SelectedIndexChanged
        sLastSelectedTitle = SelectedTitle()
        DisplayAircraftData()
        EnableButtons()
    End Sub

    Private Sub cbAircraft_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAircraft.TextChanged
        ' Only typing in the focused combo counts as a rename, and only when an item is selected
        ' and the text differs from it other than by letter case.
        If cbAircraft.Focused And (cbAircraft.SelectedIndex <> -1) AndAlso Not cbAircraft.Text.Equals(cbAircraft.SelectedItem.ToString, StringComparison.InvariantCultureIgnoreCase) Then bAircraftTitleChanged = True
    End Sub

    Private Sub cbAircraft_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAircraft.LostFocus
        Dim sTitleOLD As String
        Dim nIndex As Integer

        ' A rename replaces the old title both in the combo item and in the title entry of
        ' listAircraftCfg; the file itself is written later by SaveAircraftData.
        If bAircraftTitleChanged Then
            'if aircraft title was edited, save changes to the aircraft data list
            sTitleOLD = sLastSelectedTitle

            If sTitleOLD <> "" Then
                ' The item is found by the last selected title, because the combo text already
                ' holds the new name.
                nIndex = cbAircraft.FindStringExact(sTitleOLD)
                cbAircraft.Items(nIndex) = cbAircraft.Text
                sLastSelectedTitle = cbAircraft.Text

                If Not AircraftCfg.SaveAIDataItem(listAircraftCfg, sTitleOLD, "title", cbAircraft.Text) Then
                    bAircraftDataChanged = True
                    bAircraftTitleChanged = False
                End If
            Else
                MsgBox("No aircraft title selected.  Change cannot be saved")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Validates on leaving the box only; saving checks the value again.
    ''' </summary>
    Private Sub tbRef_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRefNo.LostFocus
        If tbRefNo.Text <> "" AndAlso Not IsNumeric(tbRefNo.Text) Then MsgBox("Please enter just the numeric portion of the ""AC#.."" reference number")
    End Sub


    ''' <summary>
    ''' A change to the reference number can make btnSaveToList usable and enable the list fields,
    ''' so the button states are recomputed.
    ''' </summary>
    Private Sub tb_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRefNo.TextChanged
        bCruiseSpeedChanged = True
        EnableButtons()
    End Sub


    ''' <summary>
    ''' The cruise speed is checked only once a reference number exists, because the list fields are
    ''' disabled before that.
    ''' </summary>
    Private Sub tbCruise_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbCruiseSpeed_List.LostFocus
        If tbRefNo.Text <> "" AndAlso Not IsNumeric(tbCruiseSpeed_List.Text) Then MsgBox("Please enter just the numeric portion of the aircraft cruising speed (in knots)")
    End Sub


    ''' <summary>
    ''' Restores the normal colour after the red SELECT_MESSAGE prompt.
    ''' </summary>
    Public Sub cbAC_Dropdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbAircraft.DropDown
        cbAircraft.ForeColor = Color.Black
    End Sub


    ''' <summary>
    ''' Serves both buttons: btnAddAll stores every title in the combo, and btnSaveToList stores
    ''' only the selected title.
    ''' </summary>
    Private Sub SaveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveToList.Click, btnAddAll.Click
        Dim nNewRef As Integer
        Dim sDataCopyIssue As String
        Dim i As Integer
        Dim sMsgs() As String
        Dim sTitle As String
        Dim listStr(0) As String

        listStr(0) = ""
        sMsgs = listStr
        sDataCopyIssue = ""


        ' Both values must be numeric before any list call, because they are passed through Val.
        If Not IsNumeric(tbCruiseSpeed_List.Text) Then
            MsgBox("The value of ""Cruise Speed"" is invalid.")
        ElseIf Not IsNumeric(tbRefNo.Text) Then
            MsgBox("The value of ""AC#"" is still invalid.")
        Else
            'add item to the "aircraft_data_list"
            'bModifyAircraft = mode adding or changing data?
            If sender Is btnAddAll Then
                'store ALL aircraft titles from the aircraft.cfg file to the aircraft list
                For i = 0 To cbAircraft.Items.Count - 1
                    ' The fourth argument is True when adding rather than modifying. Titles get
                    ' consecutive numbers: starting at 100 with three titles, they get 100, 101
                    ' and 102, and the box ends at 103.
                    nNewRef = AIFP.MakeListItem_AC(Val(tbRefNo.Text), Val(tbCruiseSpeed_List.Text), cbAircraft.Items(i).ToString(), Not bModifyAircraft, sDataCopyIssue, False)
                    ' The loop stops at the first title that cannot be stored; nNewRef then holds
                    ' -1 and the collected issue text is shown below.
                    If nNewRef = -1 Then Exit For
                    tbRefNo.Text = Val(tbRefNo.Text) + 1
                Next
            Else
                'Store only the selected AI title to the aircraft list
                sTitle = SelectedTitle()
                nNewRef = AIFP.MakeListItem_AC(Val(tbRefNo.Text), Val(tbCruiseSpeed_List.Text), sTitle, Not bModifyAircraft, sDataCopyIssue, False)
            End If

            ' After Add All, only the result of the last stored title is checked here.
            If nNewRef <> -1 Then
                If sDataCopyIssue <> "" Then MsgBox("Please note: " & sDataCopyIssue)

                'show the title in the "Produced" listbox on the main screen
                AIFP.RefreshList_AC(nNewRef)
                ' Refreshes the main screen's list and marks it as changed.
                AIFP.ListChanged_AC(1)


                If bModifyAircraft Then
                    'handle change of reference number for existing flight plan entries
                    If tbRefNo.Text <> sRefNo_Old Then
                        ' Offered only when the number differs from the one the dialog opened
                        ' with; AIFP.SwapACRefNo then rewrites the flight plan references.
                        If MsgBox("Would you like all flight plan references to AC#" & sRefNo_Old & " to be changed to AC#" & tbRefNo.Text & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then AIFP.SwapACRefNo(sRefNo_Old, tbRefNo.Text)
                    End If

                    ' A modified entry ends the dialog.
                    Me.Close()
                Else
                    'New item created.  Prepare to create next default AC number
                    tbRefNo.Text = AIFP.GetNextACRefNo()

                    ' In add mode, the dialog stays open with the next number ready and the title
                    ' cleared for another entry.
                    cbAircraft.Text = ""
                    cbAircraft.SelectedIndex = -1
                End If
            Else
                'couldn't save to list
                MsgBox(sDataCopyIssue)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Double-clicking a parking type appends it to the text box, separated by ", " unless the text
    ''' already ends with a comma.
    ''' </summary>
    Private Sub lbParkingTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbParkingTypes.DoubleClick
        Dim sNewItem As String
        sNewItem = lbParkingTypes.SelectedItem.ToString()

        ' The box text is upper-cased before the substring search, so an item already present is
        ' not appended again.
        If Not tbParkingTypes.Text.ToUpper.Contains(sNewItem) Then
            'avoid repetitious entries
            If tbParkingTypes.Text <> "" AndAlso Not tbParkingTypes.Text.TrimEnd.EndsWith(",") Then tbParkingTypes.Text &= ", "
            tbParkingTypes.Text &= lbParkingTypes.SelectedItem.ToString()
            tbParkingTypes.Focus()
        End If
    End Sub


    ''' <summary>
    ''' The list of parking types appears only while the text box is being edited.
    ''' </summary>
    Private Sub tbParkingTypes_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbParkingTypes.Click
        lbParkingTypes.Visible = True
    End Sub


    ''' <summary>
    ''' The list stays visible when focus moves into it, so its double-click can still append a
    ''' type.
    ''' </summary>
    Private Sub tbParkingTypes_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbParkingTypes.LostFocus
        If Not lbParkingTypes.Focused Then lbParkingTypes.Visible = False
    End Sub



    ''' <summary>
    ''' The focus guard in this and the following Edited handlers keeps the programmatic fills in
    ''' DisplayAircraftData from marking data as changed.
    ''' </summary>
    Private Sub tbTailNo_Edited(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbTailNo.TextChanged
        If tbTailNo.Focused Then bAircraftDataChanged = True
    End Sub


    Private Sub tbCruiseSpeed_Edited(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbCruiseSpeed.TextChanged
        If tbCruiseSpeed.Focused Then bAircraftDataChanged = True
    End Sub


    Private Sub tbAirline_Edited(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbAirline.TextChanged
        If tbAirline.Focused Then bAircraftDataChanged = True
    End Sub


    Private Sub tbATCModel_Edited(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbATCModel.TextChanged
        If tbATCModel.Focused Then bAircraftDataChanged = True
    End Sub


    Private Sub tbATCType_Edited(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbATCType.TextChanged
        If tbATCType.Focused Then bAircraftDataChanged = True
    End Sub


    ''' <summary>
    ''' Appends from the list happen while the list has focus, so that focus also counts as a user
    ''' edit.
    ''' </summary>
    Private Sub tbParkingTypes_Edited(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbParkingTypes.TextChanged
        If tbParkingTypes.Focused OrElse lbParkingTypes.Focused Then bAircraftDataChanged = True
    End Sub


    Private Sub tbParkingCodes_Edited(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbParkingCodes.TextChanged
        If tbParkingCodes.Focused Then bAircraftDataChanged = True
    End Sub


    Private Sub tbSize_Edited(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSize.TextChanged
        ' A size edit also sets the size flag, which CheckForChanges tests separately.
        If tbSize.Focused Then
            bAircraftDataChanged = True
            bAircraftSizeChanged = True
        End If
    End Sub


    Private Sub tbParkRadius_Edited(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbParkRadius.TextChanged
        If tbParkRadius.Focused Then bAircraftDataChanged = True
    End Sub


    Private Sub chkHeavy_Edited(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHeavy.CheckedChanged
        If chkHeavy.Focused Then bAircraftDataChanged = True
    End Sub


    ''' <summary>
    ''' Recomputes the parking radius from the newly typed size.
    ''' </summary>
    Private Sub tbSize_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSize.LostFocus
        DisplayParkRadius()
    End Sub


    Private Sub btnSaveToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveToFile.Click
        SaveAircraftData()
    End Sub


    ''' <summary>
    ''' Returns True when the caller may go on and replace or discard the current data. The user is
    ''' asked only when an aircraft.cfg is loaded and some dirty flag is set.
    ''' </summary>
    Private Function CheckForChanges() As Boolean
        If listAircraftCfg.Count > 0 Then
            If bAircraftDataChanged OrElse bAircraftTitleChanged OrElse bAircraftSizeChanged Then
                Select Case MsgBox("You have edited the aircraft data. Do you wish to save the changes?", MsgBoxStyle.YesNoCancel)
                    Case MsgBoxResult.Yes
                        ' Yes lets the caller proceed only if the save succeeded, so a failed save
                        ' keeps the current data in place.
                        If SaveAircraftData() Then
                            Return True
                        Else
                            Return False
                        End If
                    Case MsgBoxResult.No
                        ' No discards the edits by clearing the flags; the next reload overwrites
                        ' the fields.
                        bAircraftDataChanged = False
                        bAircraftTitleChanged = False
                        bAircraftSizeChanged = False
                        Return True
                    ' Cancel, or closing the message box, stops the caller.
                    Case Else
                        Return False
                End Select
            End If
        End If

        Return True
    End Function


    ''' <summary>
    ''' Validates the fields, writes each AI field into listAircraftCfg, writes the size either into
    ''' aircraft.cfg (FSX) or into the .mdl file (FS9), then saves aircraft.cfg to the folder.
    ''' Returns True only if every step succeeds.
    ''' </summary>
    Private Function SaveAircraftData() As Boolean
        Dim sMsg As String
        Dim nNewRadius As Integer
        Dim byRadius(1) As Byte
        Dim sTitle As String

        ' The result is returned through the function name; every exit except the success path
        ' leaves it False.
        SaveAircraftData = False
        ' Val's Double is converted to Integer here, so this value is used only for the range
        ' checks and the FS9 byte, not for the FSX wing span.
        nNewRadius = Val(tbSize.Text)

        If Val(tbCruiseSpeed.Text) <= 0 Then
            sMsg = "Cruise Speed must be a positive number"
        ElseIf nNewRadius <= 0 Then
            sMsg = "Aircraft wingspan/radius must be a positive number"
        ElseIf rbFS9.Checked And nNewRadius > 255 Then
            sMsg = "Aircraft radius is limited to 255 m."
        Else
            byRadius(0) = nNewRadius
            sMsg = """aircraft.cfg"" "
            ' The last selected title is used rather than the combo text, which may hold an
            ' unsaved rename or the prompt.
            sTitle = sLastSelectedTitle

            ' The chain of AndAlso calls stops at the first write into listAircraftCfg that fails,
            ' and that failure leads to the generic error message.
            If sTitle <> "" Then
                'data fields unique to the selected AI model title
                If AircraftCfg.SaveAIDataItem(listAircraftCfg, sTitle, "atc_id", tbTailNo.Text) AndAlso _
                    AircraftCfg.SaveAIDataItem(listAircraftCfg, sTitle, "atc_heavy", If(chkHeavy.Checked, "1", "0")) AndAlso _
                    AircraftCfg.SaveAircraftCfgItem(listAircraftCfg, "[reference speeds]", "cruise_speed", tbCruiseSpeed.Text) AndAlso _
                    AircraftCfg.SaveAIDataItem(listAircraftCfg, sTitle, "atc_airline", tbAirline.Text) AndAlso _
                    AircraftCfg.SaveAIDataItem(listAircraftCfg, sTitle, "atc_parking_types", tbParkingTypes.Text) AndAlso _
                    AircraftCfg.SaveAIDataItem(listAircraftCfg, sTitle, "atc_parking_codes", tbParkingCodes.Text) AndAlso _
                    AircraftCfg.SaveAircraftCfgItem(listAircraftCfg, "[general]", "atc_model", tbATCModel.Text) AndAlso _
                    AircraftCfg.SaveAircraftCfgItem(listAircraftCfg, "[general]", "atc_type", tbATCType.Text) Then

                    ' Only the branch for the checked version runs. With FS9, the .mdl file is
                    ' written here, before aircraft.cfg is saved, so a failure at the next step
                    ' leaves the model file already changed.
                    If (rbFSX.Checked AndAlso AircraftCfg.SaveAircraftCfgItem(listAircraftCfg, "[airplane_geometry]", "wing_span", tbSize.Text)) OrElse _
                           (rbFS9.Checked AndAlso WriteDataFile(GetModelFilePath(listAircraftCfg, sTitle), byRadius, RADIUS_OFFSET, 1)) Then

                        ' Only this call writes aircraft.cfg to disk; the earlier calls changed
                        ' only the in-memory lines.
                        If AircraftCfg.SaveAircraftCfg(tbFolder.Text, listAircraftCfg) Then
                            'prevent redundant save operations
                            bAircraftDataChanged = False
                            bAircraftSizeChanged = False
                            MessageBox_NonModal.MsgBox_NonModal("The ""aircraft.cfg"" file has been updated.", 0, 2000, False)
                            sMsg = ""
                            SaveAircraftData = True
                            Exit Function
                        End If
                    End If
                End If

                ' sMsg still holds the quoted file name, so the message reads: An unexpected error
                ' was encountered during the update of "aircraft.cfg" .
                sMsg = "An unexpected error was encountered during the update of " & sMsg
            Else
                sMsg = "No AI title selected"
            End If
        End If

        If sMsg <> "" Then MsgBox(sMsg & ".")

    End Function


    ''' <summary>
    ''' CheckForChanges' result is not used, so the form closes whatever the user answers; only Yes
    ''' saves the edits.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        CheckForChanges()

    End Sub


    ''' <summary>
    ''' The thumbnail is opened with the shell's default handler; the button is enabled only when
    ''' the file was found.
    ''' </summary>
    Private Sub btnImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImage.Click
        Utilities.ShellOpen(sPath_Image)
    End Sub

End Class
End Namespace
