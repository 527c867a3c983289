' Event handlers for the planner's main form: menu commands that save and restore airport
' selections, load, append, edit and delete the aircraft list, and open help; list-box clicks;
' airport search and validation in the origin and destination boxes; and checks on repeat period,
' level, tail number, times and altitude. Several flags are shared by these handlers, notably
' bParsingLeg, which silences field handlers while a leg is loaded into the editor, and
' bACListChanged, which is checked after each aircraft dialog closes. Dialog forms are created on
' demand, shown modally, then disposed and set to Nothing, so each opening gets a fresh instance.
Imports System.IO

Namespace AI_Flight_Planner
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------
    '   MENU
    '-------------------------------------------------------

    Private Sub mnuAirports_SaveList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAirports_SaveList.Click

        Dim objWriter As StreamWriter = Nothing
        Dim sFileName As String
        Dim iIndex As Integer

        ' Writes the ICAO code of each selected airport, one per line, in ASCII; if nothing is
        ' selected the file is created empty.
        sFileName = GetFileForSave(Application.StartupPath, False, "", "AirportList", True, Nothing)
        If sFileName <> "" Then
            objWriter = My.Computer.FileSystem.OpenTextFileWriter(sFileName, False, System.Text.Encoding.ASCII)
            For iIndex = 0 To lbAP.Items.Count - 1
                If lbAP.GetSelected(iIndex) Then
                    objWriter.WriteLine(GetListItemByIndex_AP(iIndex).ICAO)
                End If
            Next
            objWriter.Close()
            objWriter.Dispose()
        End If

    End Sub

    Private Sub mnuAirports_SelList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAirports_SelList.Click

        Dim objReader As StreamReader = Nothing
        Dim sFileName As String
        Dim sLine As String
        Dim iIndex As Integer

        sFileName = GetFileToOpen(Application.StartupPath, False, "AirportList")
        If sFileName <> "" Then
            ' Each line of the file is matched against every airport in the list; lines with no
            ' match are ignored, and selections already made are not cleared first.
            objReader = My.Computer.FileSystem.OpenTextFileReader(sFileName, System.Text.Encoding.ASCII)
            ' BeginUpdate holds back repainting while items are selected one by one; EndUpdate
            ' below repaints once.
            lbAP.BeginUpdate()
            Do While Not objReader.EndOfStream
                sLine = objReader.ReadLine() & "|"
                For iIndex = 0 To lbAP.Items.Count - 1
                    If sLine = GetListItemByIndex_AP(iIndex).ICAO & "|" Then
                        lbAP.SelectedIndex = iIndex
                    End If
                Next
            Loop
            lbAP.EndUpdate()
            objReader.Close()
            objReader.Dispose()
        End If

    End Sub

    Private Sub mnuAirport_UseMaster_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAirport_UseMaster.Click

        ' Switches between the master and custom airport lists. If the load fails, the flag is
        ' flipped back and the previous list is reloaded. For example, false becomes true,
        ' GetAirportList(True) fails, so the flag returns to false and GetAirportList(False) runs
        ' again.
        bUseMasterAirportList = Not bUseMasterAirportList
        If Not GetAirportList(bUseMasterAirportList) Then
            bUseMasterAirportList = Not bUseMasterAirportList
            GetAirportList(bUseMasterAirportList)
        End If
        ' Index lists are rebuilt whichever list ended up loaded.
        MakeAPIndicesLists()

    End Sub

    ''' <summary>
    ''' Runs on DropDownOpening, so item states are recomputed each time the Aircraft menu opens.
    ''' </summary>
    Private Sub mnuAircraft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAircraft.DropDownOpening

        Dim bItems As Boolean = (cbAC.Items.Count > 0)

        ' Save needs unsaved changes and is held off while bDisableACSave is set, which the
        ' Load/Append handler sets after an Append.
        mnuAircraft_Save.Enabled = bACListChanged AndAlso Not bDisableACSave
        ' GetSelectedRefNo_AC returns -1 when no aircraft is selected.
        mnuAircraft_Delete.Enabled = bItems AndAlso GetSelectedRefNo_AC() <> -1
        ' Deleting unused aircraft only makes sense when there are flight plans to check usage
        ' against.
        mnuAircraft_DeleteUnused.Enabled = bItems AndAlso lbFP.Items.Count > 0
        mnuAircraft_Clear.Enabled = bItems
        mnuAircraft_Modify.Enabled = bItems
        mnuAircraft_Append.Enabled = bItems
        mnuAircraft_SaveAs.Enabled = bItems
        mnuAircraft_TextEditor.Enabled = bItems
        mnuAircraft_RestoreCruise.Enabled = bItems

    End Sub

    Private Sub mnuAircraft_Load_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAircraft_Load.Click, mnuAircraft_Append.Click

        Dim sFileName As String
        Dim clACList As New List(Of ACListItem)

        sFileName = GetFileToOpen(sLastACDir, True, "Aircraft")
        If sFileName <> "" Then
            ' Shared by Load and Append: the sender decides whether the file replaces the list or
            ' is added to it, and an Append also disables plain Save.
            bDisableACSave = (sender Is mnuAircraft_Append)
            GetAircraftFile(sFileName, clACList, True)
            LoadACList(clACList, sender Is mnuAircraft_Append, True, True)
            bACCompanion = False
            bNewACList = True
        End If

    End Sub

    Private Sub mnuAircraft_Collect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAircraft_Create.Click, mnuAircraft_RestoreCruise.Click

        ' Create and Restore Cruise share one dialog; this flag tells the dialog which mode it was
        ' opened in.
        bRestoreCruiseSpeed = (sender Is mnuAircraft_RestoreCruise)

        If frmCollectAircraft Is Nothing Then
            frmCollectAircraft = New CollectAircraft
        End If
        frmCollectAircraft.myCaller = Me
        frmCollectAircraft.ShowDialog()
        frmCollectAircraft.Dispose()
        frmCollectAircraft = Nothing

        ' The list-changed refresh runs only if bACListChanged is set once the modal dialog has
        ' returned.
        If bACListChanged Then
            ListChanged_AC(1)
        End If

    End Sub

    Private Sub mnuAircraft_AddModify_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAircraft_Add.Click, mnuAircraft_Modify.Click

        bModifyAircraft = (sender Is mnuAircraft_Modify)
        ' Modify needs a selected aircraft; Add does not.
        If bModifyAircraft AndAlso GetSelectedRefNo_AC() = -1 Then
            MsgBox("No aircraft is currently selected")
            Exit Sub
        End If
        If frmAircraftEditor Is Nothing Then
            frmAircraftEditor = New AircraftEditor
        End If
        frmAircraftEditor.myCaller = Me
        frmAircraftEditor.ShowDialog()
        frmAircraftEditor.Dispose()
        frmAircraftEditor = Nothing

        If bACListChanged Then
            ListChanged_AC(1)
        End If

    End Sub

    Private Sub mnuAircraft_TextEditor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAircraft_TextEditor.Click

        Dim prcTextEditor As New Process
        Dim clACList As New List(Of ACListItem)
        Dim sFileName As String = Application.StartupPath & "\Work\Aircraft_TE.txt"
        Dim iACRef As Integer = GetSelectedRefNo_AC()

        ' The whole aircraft list is written to a work file so it can be edited as plain text.
        SaveAircraftFile(sFileName, Nothing, Nothing, "")

        prcTextEditor.EnableRaisingEvents = True
        prcTextEditor.StartInfo.FileName = sFileName
        prcTextEditor.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        ' Starting a process on a .txt file name opens it in the program associated with that file
        ' type.
        prcTextEditor.Start()
        ' Blocks the form until the editor process exits, so the file is read back only after
        ' editing.
        prcTextEditor.WaitForExit()

        ' If the file no longer exists, the list is left as it was; otherwise it replaces the list
        ' (Append is False) and the work file is deleted.
        If My.Computer.FileSystem.FileExists(sFileName) Then
            GetAircraftFile(sFileName, clACList, True)
            LoadACList(clACList, False, True, True)
            My.Computer.FileSystem.DeleteFile(sFileName)
        End If

        ' The reference number saved before editing restores the selection after the list has been
        ' reloaded.
        SelectListItemByRefNo_AC(iACRef)
        prcTextEditor.Dispose()

    End Sub

    Private Sub mnuAircraft_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAircraft_Delete.Click

        ' This is an aircraft reference number, not a list position, and it is shown to the user
        ' in the confirmation prompt.
        Dim iIndex As Integer = GetSelectedRefNo_AC()

        If iIndex = -1 Then
            MsgBox("No aircraft is currently selected")
            Exit Sub
        End If

        If MsgBox("Please confirm AC#" & iIndex & " is to be deleted", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            DeleteListItemByRefNo_AC(iIndex)
            ListChanged_AC(1)
        End If

    End Sub


    Private Sub mnuAircraft_DeleteUnused_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAircraft_DeleteUnused.Click

        Dim clDeleteList As New List(Of Integer)

        If MsgBox("Please confirm all unused aircraft are to be deleted from the Aircraft List", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            ' CheckACandAPSave is called for every flight plan with the same list, so entries
            ' collect across all plans before a single delete call.
            For Each clFP As FPListItem In lbFP.Items
                CheckACandAPSave(clFP, clDeleteList, Nothing)
            Next
            DeleteListItemByList_AC(clDeleteList, True)
        End If
    End Sub

    Private Sub mnuAircraft_DeleteAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAircraft_Clear.Click

        If MsgBox("Please confirm all aircraft are to be deleted from the Aircraft List", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            ClearList_AC()
        End If

    End Sub

    Private Sub mnuAircraft_Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAircraft_Save.Click

        ' With no aircraft folder remembered yet, the flight plan folder is used.
        If sLastACDir = "" Then
            sLastACDir = sLastFPDir
        End If
        SaveAircraftFile(sCurrentACFile, Nothing, Nothing, "")

    End Sub

    Private Sub mnuAircraft_SaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAircraft_SaveAs.Click

        ' The dialog's result is passed straight to SaveAircraftFile, with the current file
        ' offered as the default name.
        SaveAircraftFile(GetFileForSave(sLastACDir, True, sCurrentACFile, "Aircraft", True, Nothing), Nothing, Nothing, "")

    End Sub

    Private Sub mnuHelp_Help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp_Help.Click

        Dim sFileName As String = Application.StartupPath & "\AI Flight Planner.htm"

        Try
            ' Opens the help page in the program registered for .htm files; any failure, such as a
            ' missing file, is reported in a message box.
            Process.Start(sFileName)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub mnuHelp_About_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelp_About.Click

        If frmAboutBox Is Nothing Then
            frmAboutBox = New AboutBox
        End If
        frmAboutBox.ShowDialog()
        frmAboutBox.Dispose()
        frmAboutBox = Nothing

    End Sub

    '-------------------------------------------------------
    '   LIST BOXES
    '-------------------------------------------------------

    Private Sub lbAP_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim sICAO As String = GetListItemByIndex_AP(lbAP.SelectedIndex).ICAO

        ' Opens the airport list editor positioned on the double-clicked airport's ICAO code.
        OpenEditAirportList("", GetListItemByIndex_AP(lbAP.SelectedIndex).ICAO)

    End Sub

    Private Sub lbFP_DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbFP.MouseDoubleClick

        ' Nothing happens when the list is empty or CheckMultListItemsSelected_FP reports -1.
        If lbFP.Items.Count = 0 OrElse CheckMultListItemsSelected_FP(True) = -1 Then
            Exit Sub
        End If

        ' Plans with a positive aircraft reference open in the structured editor; all others open
        ' in the text editor.
        If CType(lbFP.SelectedItem, FPListItem).ACRefNo > 0 Then
            OpenFPListItem()
        Else
            OpenFPTextEditor()
        End If

    End Sub

    Private Sub lbFP_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbFP.SelectedIndexChanged

        ListChanged_FP(0)

    End Sub

    Private Sub lbLegs_DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Loads the double-clicked leg into the editor fields and moves focus to the flight number
        ' box.
        If lbLegs.Items.Count > 0 AndAlso CheckMultListItemsSelected_LG(True) <> -1 Then
            ParseLeg()
            tbFN.Focus()
        End If

    End Sub

    Private Sub lbLegs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim iIndex As Integer

        ' A blank placeholder leg may not stay unselected. When the selection moves off it, the
        ' user is asked whether to save the editor into it, which is offered only while the save
        ' button is enabled. A successful save sets iIndex to -1 so the leg is kept; otherwise the
        ' placeholder is deleted and whatever is now selected is parsed.
        If sCurrentLeg = EMPTY_LIST_ITEM Then
            iIndex = GetListItemIndexByStr_LG(sCurrentLeg)
            If iIndex <> lbLegs.SelectedIndex Then
                ' AndAlso short-circuits, so the prompt appears only when saving is possible, and
                ' SaveLeg runs only after a Yes with a valid index.
                If btnLegSave.Enabled AndAlso MsgBox("A blank leg may not be left unselected in the Leg List.  Do you want to save to it from the editor?  Otherwise, it will be deleted.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes AndAlso _
                    iIndex <> -1 AndAlso SaveLeg(iIndex) Then
                    iIndex = -1
                End If
                If iIndex <> -1 Then
                    DeleteListItemByIndex_LG(iIndex)
                    If lbLegs.SelectedIndex <> -1 Then
                        ParseLeg()
                    End If
                End If
                ListChanged_LG(1)
            End If
        Else
            ' Any ordinary leg selection just refreshes the leg list state.
            ListChanged_LG(0)
        End If

    End Sub

    '-------------------------------------------------------
    '   AIRPORTS
    '-------------------------------------------------------

    Private Sub tbAirport_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Shared by the origin and destination boxes; sender decides which box is read and
        ' written.
        Dim oTextBox As TextBox = CType(sender, TextBox)
        Dim bFound As Boolean, bSearchByCode As Boolean
        Dim clGraphics As Graphics
        Dim objReader As StreamReader = Nothing
        Dim clSize As New Size
        Dim clDest As Point = Nothing
        Dim iASCIIIndex As Integer
        Dim iLength As Integer
        Dim sLine() As String
        Dim sDestination As String, sDestFile As String

        sDestination = oTextBox.Text.Trim
        ' Text set by ParseLeg must not start searches.
        If bParsingLeg = True Then
            Exit Sub
        End If

        If sDestination = "?" Then
            ' A lone "?" opens the airport info dialog. sLastICAOSelected is cleared first, so
            ' cancelling leaves the box empty.
            sLastICAOSelected = ""
            OpenGetAirportInfo()
            oTextBox.Text = sLastICAOSelected
        ElseIf sDestination.EndsWith("?") Then

            ' Text ending in "?" is a search whose matches appear in a drop-down list placed 30
            ' pixels below the box, starting 100 wide and 200 high.
            clGraphics = Me.CreateGraphics
            clSize.Width = 100
            clSize.Height = 200
            clDest.X = oTextBox.Location.X
            clDest.Y = oTextBox.Location.Y + 30

            sDestination = sDestination.Substring(0, sDestination.Length - 1).ToUpper
            ' A ">" makes this a name search, and the ">" is removed. For example, "PAR>?" becomes
            ' "PAR" and is matched against place names. Without ">", "EG?" becomes "EG" and is
            ' matched as a code prefix.
            iASCIIIndex = sDestination.IndexOf(">")
            bSearchByCode = (iASCIIIndex = -1)

            If Not bSearchByCode Then
                sDestination = sDestination.Substring(0, iASCIIIndex) & (sDestination & " ").Substring(iASCIIIndex + 1).Trim
            End If

            Try
                ' The custom list is searched only when the master list is off and the custom file
                ' exists.
                If Not bUseMasterAirportList AndAlso My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Custom.dat") Then
                    sDestFile = "AirportList-custom.dat"
                Else
                    sDestFile = "AirportList.dat"
                End If
                lbCity.Items.Clear()
                objReader = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\" & sDestFile)
                Do While Not objReader.EndOfStream
                    ' Each record is pipe-delimited: field 9 holds the code matched by code
                    ' searches, and fields 2 and 3 hold the names matched by name searches.
                    sLine = Split(objReader.ReadLine(), "|")

                    If bSearchByCode Then
                        bFound = sLine(9).StartsWith(sDestination)
                    Else
                        ' Joining the two names with "|" keeps a search term from matching across
                        ' the boundary between them.
                        bFound = (sLine(2).ToUpper & "|" & sLine(3).ToUpper).IndexOf(sDestination) >= 0
                    End If

                    If bFound Then
                        sDestFile = sLine(1).Trim
                        If sDestFile <> "" Then
                            sDestFile = sDestFile & ", "
                        End If
                        ' Builds "code - field3 (field2, field1, field0)", leaving out field 1 and
                        ' its comma when blank. The code comes first because the selection handler
                        ' takes the first four characters.
                        sDestFile = sLine(9) & " - " & sLine(3).Trim & " (" & sLine(2).Trim & ", " & sDestFile & sLine(0) & ")"
                        lbCity.Items.Add(sDestFile)
                        ' The list widens to the longest entry, up to 950 pixels, and shifts left
                        ' so its right edge stays within 1000. For example, X=700 with an entry
                        ' 400 wide gives X=600.
                        iLength = CInt(clGraphics.MeasureString(sDestFile, lbCity.Font).Width)
                        If iLength > clSize.Width Then
                            If iLength > 950 Then
                                iLength = 950
                            End If
                            clSize.Width = iLength
                            If clDest.X + iLength > 1000 Then
                                clDest.X = 1000 - iLength
                            End If
                        End If
                    End If
                Loop
                ' The list is shown only when something matched.
                If lbCity.Items.Count > 0 Then
                    lbCity.Size = clSize
                    lbCity.Location = clDest
                    lbCity.Visible = True
                Else
                    MsgBox("No airports meeting this criteria.")
                End If
            Catch ex As Exception
                MsgBox("Unable to read airport list." & Chr(13) & Chr(10) & ex.Message)
            Finally
                If Not objReader Is Nothing Then
                    objReader.Close()
                    objReader.Dispose()
                End If
            End Try

            ' Exit Sub skips the save-button update, since a search does not change the leg.
            clGraphics.Dispose()
            Exit Sub
        End If

        ' Plain edits in the destination box update the leg save button.
        If sender Is tbDest Then
            EnableLegSaveButton()
        End If

    End Sub

    ''' <summary>
    ''' Wired to DoubleClick despite its name.
    ''' </summary>
    Private Sub lbCity_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbCity.DoubleClick

        Dim oTextBox As TextBox

        lbCity.Visible = False
        ' Whichever box still ends with "?" started the search; the origin box is checked first.
        If tbOrig.Text.EndsWith("?") Then
            oTextBox = tbOrig
        Else
            oTextBox = tbDest
        End If
        ' Padding to at least four characters and trimming gives the code from the start of the
        ' entry: "EGLL - ..." gives "EGLL", and "LHR - ..." gives "LHR".
        oTextBox.Text = (lbCity.SelectedItem.ToString & "    ").Substring(0, 4).Trim
        oTextBox.Focus()
        ' Moving focus away and back raises LostFocus on the box with the chosen code before focus
        ' returns to it.
        tbDepTime.Focus()
        oTextBox.Focus()

    End Sub

    '-------------------------------------------------------
    '   FLIGHT PLAN TYPE AND BASE FP DATA
    '-------------------------------------------------------

    Private Sub rbFPType_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rbVFR.MouseClick, rbIFR.MouseClick

        BaseDataChanged()

    End Sub

    Private Sub tbLevel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        BaseDataChanged()

    End Sub

    ''' <summary>
    ''' Handles MouseClick despite its name, so only user clicks reach it.
    ''' </summary>
    Private Sub rbRepeat_CheckedChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rbWeek.MouseClick, rb24Hr.MouseClick, rb12Hr.MouseClick, rb8Hr.MouseClick, rb6Hr.MouseClick, rb4Hr.MouseClick, rb2Hr.MouseClick, rb1Hr.MouseClick

        Dim bAbandon As Boolean
        Dim iInc As Integer

        ' A click that leaves the button unchecked is ignored.
        If CType(sender, RadioButton).Checked = False Then
            Exit Sub
        End If

        bAbandon = False
        ' A weekly plan with more than one leg cannot switch to a shorter period; Weekly is
        ' checked again and the change is abandoned.
        If sender IsNot rbWeek AndAlso bCurrentFPWeekRepeat Then
            If lbLegs.Items.Count > 1 Then
                MsgBox("You are currently editing a weekly flight plan.  Daily or sub-daily repeat periods are not applicable.")
                rbWeek.Checked = True
                bAbandon = True
            End If
        ElseIf sender Is rbWeek Then
            bCurrentFPWeekRepeat = True
            chkConsolidate.Checked = bConsolidate
        Else
            If bLegFieldsEnabled Then
                ChkDOWFromDay(True, -1)
            End If
            ' The repeat period in minutes is divided by 60 to get hours, and Val reads the
            ' leading hour of each time. For example, a 12-hour repeat gives 12, and a departure
            ' of "14:30" gives 14, which is at least 12 and so is rejected.
            iInc = GetRepeatFromChk() \ 60
            If Val(tbDepTime.Text) >= iInc Or Val(tbUserETA.Text) >= iInc Then
                MsgBox("Arrival and/or departure times are not valid for this repeat period.")
                bAbandon = True
            Else
                GetOrigAP(-1)
            End If
        End If

        If Not bAbandon Then
            BaseDataChanged()
            RefreshList_LG()
            ' Refreshing the list can rewrite the leg text, so sCurrentLeg is updated to match the
            ' selected item.
            If lbLegs.SelectedIndex <> -1 Then
                sCurrentLeg = lbLegs.SelectedItem.ToString
            End If
        End If

    End Sub

    Private Sub tbLevel_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim sMsg As String = tbLevel.Text
        Dim iLevel As Integer

        If sMsg <> "" Then
            ' Val ignores trailing non-numeric text. An empty result from ValidateLevel means the
            ' level is valid; otherwise focus is returned to the box.
            iLevel = CInt(Val(sMsg))
            sMsg = ValidateLevel(iLevel)
            If sMsg <> "" Then
                MsgBox(sMsg)
                tbLevel.Focus()
            End If
        End If

        ' Base data is marked changed even when validation failed.
        BaseDataChanged()

    End Sub


    Private Sub tbTailNumber_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        BaseDataChanged()

    End Sub

    Private Sub tbTailNumber_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim sMsg As String = tbTailNumber.Text
        If sMsg <> "" Then
            ' ValidateACReg returns an empty string when the registration is valid; otherwise
            ' focus stays on the box.
            sMsg = ValidateACReg(sMsg)
            If sMsg <> "" Then
                MsgBox(sMsg)
                tbTailNumber.Focus()
            End If
        End If

    End Sub

    '-------------------------------------------------------
    '   FLIGHT LEGS
    '-------------------------------------------------------

    Private Sub tbLeg_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Text set by ParseLeg must not enable the save button.
        If Not bParsingLeg Then
            EnableLegSaveButton()
        End If

    End Sub

    Private Sub tbFN_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim sMsg As String = tbFN.Text

        If sMsg <> "" Then
            ' ValidateFN returns an error message, or an empty string when the flight number is
            ' valid.
            sMsg = ValidateFN(sMsg)
            If sMsg <> "" Then
                MsgBox(sMsg)
                tbFN.Focus()
            End If
        End If

    End Sub

    Private Sub rbATC_CheckChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        EnableLegSaveButton()

    End Sub

    Private Sub chkDOW_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTNG.CheckedChanged

        EnableLegSaveButton()
        ' Changing chkTNG also recomputes the origin airport.
        GetOrigAP(-1)

    End Sub

    Private Sub tbAirports_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim objTB As TextBox = CType(sender, TextBox)
        Dim bAbandon As Boolean = False
        Dim sMsg As String, sDes As String = objTB.Text.Trim
        Dim bConfirm As Boolean
        Dim iIndex As Integer

        ' Skipped while a leg is being parsed, when the box is empty, and while a "?" search is
        ' pending.
        If bParsingLeg = True Then
            Exit Sub
        ElseIf sDes = "" OrElse sDes.IndexOf("?") <> -1 Then
            Exit Sub
        End If

        ' bConfirm records whether the airport is missing from the loaded list; it decides whether
        ' the time-zone warning is shown.
        bConfirm = (GetListIndexByDes_AP(sDes) = -1)

        If chkIATA.Checked Then
            iIndex = GetAirportIndexByIATA(sDes)
        Else
            iIndex = GetAirportIndexByICAO(sDes)
        End If

        If iIndex = -1 Then
            ' In IATA mode, an entry that is not a known IATA code may be an ICAO code, which the
            ' user is asked to confirm. If it is neither, a leading "*" strips the asterisk and
            ' lets the code through validation; otherwise the entry is rejected.
            If chkIATA.Checked Then
                ' An ICAO code was entered, but we want to see IATA
                iIndex = GetAirportIndexByICAO(sDes)
                If iIndex <> -1 Then
                    If MsgBox("Do you mean ICAO code """ & sDes & """?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                        bAbandon = True
                    End If
                Else
                    If sDes.StartsWith("*") Then
                        sDes = sDes.Substring(1)
                    Else
                        MsgBox("No airport in AirportList.dat uses that IATA code.")
                        bAbandon = True
                    End If
                End If
            Else
                ' In ICAO mode, a confirmed IATA code is refused, since IATA codes require IATA
                ' mode.
                If GetAirportIndexByIATA(sDes) <> -1 Then
                    If MsgBox("Do you mean IATA code """ & sDes & """?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        MsgBox("You must be in the IATA mode to use IATA codes.")
                        bAbandon = True
                    End If
                End If
            End If
        ElseIf chkIATA.Checked Then
            ' A recognised IATA code is converted to its ICAO code before validation.
            sDes = GetAirportICAO(sDes)
        End If

        If Not bAbandon Then
            ' ValidateAirport returns "*" or "" on failure, and otherwise the code to show;
            ' bAbandon forces "*" so focus goes back to the box.
            sMsg = ValidateAirport(sDes, True, False, "*")
        Else
            sMsg = "*"
        End If

        If sMsg = "*" Or sMsg = "" Then
            objTB.Focus()
        Else
            objTB.Text = sMsg
            ' The origin of the first leg also sets sStartsAtAirport.
            If sender Is tbOrig AndAlso lbLegs.SelectedIndex = 0 Then
                sStartsAtAirport = tbOrig.Text
            End If

            If tbOrig.Text <> "" AndAlso tbOrig.Text = tbDest.Text Then
                MsgBox("Same departure and destination airport.")
            Else
                ' With a known time zone the ETA is computed directly. Otherwise it is computed
                ' only for airports found in the list, with the argument depending on whether
                ' local time is in use.
                If TimeZoneKnownByDes_AP(sMsg) Then
                    GetLegDistanceAndETA(True)
                Else
                    If bConfirm AndAlso chkLocalTime.Checked Then
                        MsgBox("Unknown airports or those for which the time zone is unavailable will be handled as if local time is UTC.")
                    End If
                    If GetAirportIndexByDes(sMsg) <> -1 Then
                        GetLegDistanceAndETA(Not chkLocalTime.Checked)
                    End If
                End If
                If sender Is tbDest AndAlso tbOrig.Text = "" Then
                    MsgBox("Distance, duration andalso ETA cannot be calculated until starting airport is specified.")
                End If
            End If
        End If

        EnableLegSaveButton()

    End Sub

    Private Sub tbDepTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim sTime As String = tbDepTime.Text
        Dim iTime As Integer
        Dim iRepeatMins As Integer

        ' Runs only for user edits outside leg parsing; ValidateUserEnteredTime returns "" for
        ' invalid input and focus then returns to the box.
        If Not bParsingLeg AndAlso tbDepTime.Modified Then
            sTime = ValidateUserEnteredTime(sTime, False)
            If sTime <> "" Then
                tbDepTime.Text = sTime
                iRepeatMins = GetRepeatFromChk()
                iTime = TimeValue(sTime, iRepeatMins)
                ' The time in minutes must fit the repeat period. For example, with a 12-hour
                ' repeat (720 minutes), 13:00 gives 780, which is rejected.
                If iTime > iRepeatMins Then
                    MsgBox("Departure time is invalid for the current repeat period")
                    tbDepTime.Focus()
                Else
                    GetLegDistanceAndETA(True)
                End If
            Else
                tbDepTime.Focus()
            End If
        End If

    End Sub


    Private Sub tbArrTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim sTALT As String = tbUserETA.Text.Trim
        Dim iTime As Integer, iRepeatMins As Integer
        Dim iTimeLimit As Integer, iTimeETA As Integer
        Dim bAbandon As Boolean

        ' Arrival checks run only on a user-edited, non-empty entry, and only once a computed ETA
        ' exists.
        If sTALT <> "" AndAlso tbUserETA.Modified Then
            sTALT = ValidateUserEnteredTime(sTALT, True)
            If sTALT <> "" Then
                If tbETA.Text <> "" Then
                    bAbandon = False
                    iRepeatMins = GetRepeatFromChk()
                    ' The format limit is the repeat period, capped at one day (1440 minutes).
                    If iRepeatMins <= 1440 Then
                        iTimeLimit = iRepeatMins
                    Else
                        iTimeLimit = 1440
                    End If
                    iTime = TimeValue(sTALT, iRepeatMins)
                    ' An arrival past the period is wrapped once, and rejected if still too late.
                    ' For example, with 720 minutes, 13:30 gives 810, which wraps to 90 (01:30).
                    If iTime > iRepeatMins Then
                        iTime = iTime - iRepeatMins
                        If iTime > iRepeatMins Then
                            MsgBox("Arrival time is invalid for the current repeat period")
                            tbUserETA.Focus()
                            bAbandon = True
                        Else
                            tbUserETA.Text = FormatTime(iTime, iTimeLimit, 0, 0, iRepeatMins, False)
                            MsgBox("System has ""wrapped"" arrival time for selected repeat period")
                        End If
                    ElseIf iTime < TimeValue(tbDepTime.Text, iRepeatMins) Then
                        tbUserETA.Text = FormatTime(iTime, iTimeLimit, 0, 0, iRepeatMins, False)
                    Else
                        tbUserETA.Text = FormatTime(iTime, 0, 0, 0, iRepeatMins, False)
                    End If
                    If Not bAbandon Then
                        iTimeETA = TimeValue(tbETA.Text, iRepeatMins)
                        iTime = TimeValue(tbUserETA.Text, iRepeatMins)
                        ' Warns when the computed ETA is more than 20 minutes later than the
                        ' entered arrival.
                        If iTimeETA - iTime > 20 Then
                            MsgBox("Entered arrival time may not be realizable at the cruising speed of the selected aircraft.")
                        End If
                    End If
                End If
            Else
                tbUserETA.Focus()
            End If
        End If

    End Sub

    Private Sub lbFP_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Static keeps one ToolTip for the form, so it is not created again on every mouse move.
        Static clTip As New ToolTip
        Dim clHitPoint As New Point(e.X, e.Y)
        Dim iIndex As Integer

        ' IndexFromPoint returns -1 when the pointer is not over an item.
        iIndex = lbFP.IndexFromPoint(clHitPoint)
        If iIndex > -1 Then
            Dim sText As String = lbFP.Items.Item(iIndex).ToString
            Dim g As Graphics = lbFP.CreateGraphics
            Dim stringSize As SizeF = g.MeasureString(sText, lbFP.Font)

            ' The tooltip shows the full text only when the item is wider than the list's client
            ' area; otherwise it is cleared.
            If (stringSize.Width > lbFP.ClientRectangle.Width) Then
                clTip.SetToolTip(lbFP, sText)
            Else
                clTip.SetToolTip(lbFP, "")
            End If
            g.Dispose()
        End If

    End Sub

    Private Sub tbAlt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim sMsg As String
        Dim iVal As Integer

        If tbAlt.Text <> "" Then
            iVal = CInt(Val(tbAlt.Text))
            ' An invalid altitude only raises a message; focus is not returned to the box.
            sMsg = ValidateAltitude(iVal)
            If sMsg <> "" Then
                MsgBox(sMsg)
            End If
            Exit Sub
        End If

    End Sub

    '-------------------------------------------------------
    '   LIST OPTIONS
    '-------------------------------------------------------

    Private Sub rbTitle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbRefNo.CheckedChanged, rbTitle.CheckedChanged

        ' Switching between the two buttons raises CheckedChanged on each, so the list is
        ' refreshed for both events.
        RefreshList_AC(-1)

    End Sub

    Private Sub cbAC_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        BaseDataChanged()
        ' A different aircraft can change the leg's duration and ETA, so they are recomputed.
        GetLegDistanceAndETA(True)

    End Sub

    Private Sub FindFPControls_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFindFP.SelectedIndexChanged, tbFindFP.TextChanged

        ' Runs whenever the find field or the search text changes, so the find controls are
        ' updated on each edit.
        EnableFPFindControls()

    End Sub

    Private Sub RefreshAll()

        ' The current leg is parsed into the editor before all three lists are refreshed.
        ParseLeg()
        RefreshList_AP()
        RefreshList_FP()
        RefreshList_LG()

    End Sub

End Class
End Namespace
