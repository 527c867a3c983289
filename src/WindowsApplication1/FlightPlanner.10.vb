' Runs find and replace over the flight plan list and sets which leg-entry, find and menu controls
' are enabled on the main planner form; it also handles the File, Airports and Aircraft menu
' commands. Events flow into shared form fields such as fFPListChanged, fLegFieldsEnabled,
' fNewACList and the last-used directories, and into helpers such as GetFPFile, ValidateFP and
' SaveFiles. Each child dialog is opened the same way: create it if Nothing, point myCaller at
' this form, show it modally, then drop the reference so the next open gets a fresh instance.
' EnableBaseFields has to run before EnableLegFields, and EnableLegFields before
' EnableLegSaveButton, because each one reads the flag set by the one before. Menu items are
' enabled only when their drop-down opens.
Imports System.IO
Namespace WindowsApplication1
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared handler for Find, Next, Find All, Replace and Replace All. Each list item is a
    ''' comma-separated record. Fields with index below 5 are checked once per record. Higher
    ''' indices repeat every 6 parts, once per leg. Three settings drive the scan: the sender picks
    ''' the mode and start row, the radio buttons pick equal, less-than or greater-than, and a
    ''' matched field is overwritten in a working array that is only written back in the replace
    ''' modes.
    ''' </summary>
    Private Sub btnFindFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindFP_Find.Click, btnFindFP_Next.Click, btnReplaceAll.Click, btnReplace.Click, btnFindFP_All.Click

        Dim fFound As Boolean
        Dim strHoldRecord As String
        Dim intCount As Integer
        Dim fFind As Boolean
        Dim arrParts() As String
        Dim intEndIndex As Integer
        Dim intFindDirection As Integer
        Dim intListItemIndex As Integer
        Dim intFieldIndex As Integer
        Dim intPartIndex As Integer
        Dim intUntilIndex As Integer
        'intUntilIndex is meaningless if sender = btnFindFP_All
        'If intUntilIndex = -2 Find and replace all
        'If intUntilIndex = -1 Find and replace one
        'If intUntilIndex >= 0 Find one
        Dim strFindFP As String
        Dim strReplace As String
        Dim strReplaceDescription As String
        Dim strActionDescription As String

        ' Replace needs a current row, because it only looks at the selected flight plan.
        If cbFindFP.SelectedIndex = -1 Then
            MsgBox("No flight plan field selected.")
        ElseIf sender Is btnReplace And lbFP.SelectedIndex = -1 Then
            MsgBox("No flight plan selected.")
        Else
            ' The search text is normalised the same way as the stored fields. Field 0 always
            ' carries an "AC#" prefix and field 2 a trailing "%", so typing "123" for field 0
            ' searches for "AC#123". The normalised text is written back to the box so the user
            ' sees what was searched.
            strFindFP = UCase(Trim(tbFindFP.Text))
            intFieldIndex = DirectCast(cbFindFP.SelectedItem, ValueDescriptionPair).Value
            If intFieldIndex = 0 And Not strFindFP.StartsWith("AC#") Then
                strFindFP = "AC#" + strFindFP
            ElseIf intFieldIndex = 2 And Not strFindFP.EndsWith("%") Then
                strFindFP += "%"
            End If
            tbFindFP.Text = strFindFP
            ' The equal radio button is never read directly. Any state other than less-than or
            ' greater-than gives 0, which means an exact match.
            If rbFindFP_LT.Checked Then intFindDirection = -1 Else If rbFindFP_GT.Checked Then intFindDirection = 1 Else intFindDirection = 0

            ' The current row is saved before the selection is cleared. Matches found below are
            ' re-selected, so after a search only the matching rows are highlighted.
            intListItemIndex = lbFP.SelectedIndex
            lbFP.SelectedIndex = -1
            strReplace = UCase(Trim(tbReplace.Text))

            ' The replacement text gets the same "AC#" or "%" normalisation as the search text, so
            ' that a replaced field keeps the stored format.
            If sender Is btnReplace Or sender Is btnReplaceAll Then
                If intFieldIndex = 0 And Not strReplace.StartsWith("AC#") Then
                    strReplace = "AC#" + strReplace
                ElseIf intFieldIndex = 2 And Not strReplace.EndsWith("%") Then
                    strReplace += "%"
                End If
                tbReplace.Text = strReplace

                If sender Is btnReplaceAll Then
                    strActionDescription = ""
                    strReplaceDescription = cbFindFP.SelectedItem.ToString()
                    If strFindFP = "" And cbFindFP.SelectedIndex = -1 Then
                        'Empty fields are filled with the replacement text
                        strActionDescription = "empty " + strReplaceDescription + " fields are to be filled with " + strReplace
                    ElseIf sender Is btnReplaceAll Then
                        ' Builds the confirmation text from the chosen field, the comparison and
                        ' both values, e.g. all flight plan X fields containing "A" are to be
                        ' replaced with "B".
                        strActionDescription = "all flight plan " + strReplaceDescription + " fields "
                        If intFindDirection < 0 Then
                            strActionDescription += "less than"
                        ElseIf intFindDirection > 0 Then
                            strActionDescription += "greater than"
                        Else
                            strActionDescription += "containing"
                        End If
                        strActionDescription += " """ + strFindFP + """ are to be replaced with """ + strReplace + """"
                    End If
                    If strActionDescription <> "" Then
                        ' On Cancel the method returns without changing any rows. The selection
                        ' was already cleared above, and the text boxes already hold the
                        ' normalised values.
                        If MsgBox("Please confirm " + strActionDescription + ". (The changes cannot be undone.)", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
                    End If
                    ' -2 scans every row from the top and replaces every match.
                    intUntilIndex = -2
                    intListItemIndex = 0
                Else
                    ' -1 starts at the selected row and stops after that one row, whether or not
                    ' it matched.
                    intUntilIndex = -1
                End If
            Else
                ' CInt(True) is -1 in Visual Basic. So Find All gives 1, which scans from row 0
                ' and selects every match, and Find or Next give 0, which stops at the first
                ' match.
                intUntilIndex = -CInt(sender Is btnFindFP_All)
                If intUntilIndex = 0 Then
                    ' Find and Next start one row after the current selection. With no selection
                    ' the saved index is -1, so the scan starts at row 0.
                    intListItemIndex += 1
                Else
                    intListItemIndex = 0
                End If
            End If

            ' The same trailing space is added to the stored field at the comparison below, so
            ' both sides are padded alike and an equal match still needs the whole field to be
            ' identical.
            strFindFP += " "

            For intCount = intListItemIndex To lbFP.Items.Count - 1
                arrParts = Split(CStr(lbFP.Items(intCount)), ",")
                intEndIndex = arrParts.GetUpperBound(0)
                intPartIndex = 0
                fFound = False
                ' Walks the record in 6-part leg steps. For field 7 in a record with upper bound
                ' 19, it checks parts 7, 13 and 19, then stops because 19 - 18 = 1 is less than 7.
                ' If the field index is past the upper bound, nothing is checked.
                Do While (intEndIndex - intPartIndex) >= intFieldIndex
                    strHoldRecord = UCase(arrParts(intPartIndex + intFieldIndex)) + " "
                    fFind = (intFindDirection = 0) And (strHoldRecord = strFindFP) _
                        Or (intFindDirection < 0) And (strHoldRecord < strFindFP) _
                        Or (intFindDirection > 0) And (strHoldRecord > strFindFP)
                    If fFind Then
                        fFound = True
                        ' In the find modes this overwrite only touches the local array and is
                        ' thrown away, because rows are written back only when intUntilIndex is
                        ' negative.
                        arrParts(intPartIndex + intFieldIndex) = strReplace
                    End If
                    ' In the find modes the first matching leg ends the record. Replace modes keep
                    ' going, so every matching leg in the record is replaced. Fields below 5 are
                    ' not repeated and are checked once.
                    If (fFound And intUntilIndex >= 0) Or intFieldIndex < 5 Then Exit Do
                    intPartIndex += 6
                Loop

                If fFound Then
                    ' In a multi-select list this adds to the selection, which is how Find All
                    ' highlights every match.
                    lbFP.SetSelected(intCount, True)
                    If intUntilIndex < 0 Then
                        ' The edited record is checked with ValidateFP before it is stored. A
                        ' non-empty result is an error message: it is shown, the row keeps its old
                        ' text, and the scan stops, so later rows are left unchanged.
                        strHoldRecord = ValidateFP(arrParts, "", Nothing, Nothing, False, False, -1, "*", False)
                        If strHoldRecord <> "" Then
                            MsgBox(strHoldRecord)
                            Exit For
                        Else
                            ' The row text is replaced with the rejoined record, and the row is
                            ' selected again afterwards so it stays highlighted.
                            lbFP.Items(intCount) = Join(arrParts, ",")
                            lbFP.SetSelected(intCount, True)
                        End If
                    End If
                    ' Single Replace and Find or Next end at the first row that matched.
                    If intUntilIndex = -1 Or intUntilIndex = 0 Then Exit For
                Else
                    ' Single Replace examines only the row that was selected, and ends even when
                    ' it has no match.
                    If intUntilIndex = -1 Then Exit For
                End If
            Next

            ' The list is marked as changed only in the replace modes, even if nothing matched.
            If intUntilIndex < 0 Then FPListChanged(1)
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' Turns the day-of-week label and all seven day check boxes on or off together.
    ''' </summary>
    Private Sub EnableAllDOW(ByVal fEnable As Boolean)

        lblDOW.Enabled = fEnable
        chkSun.Enabled = fEnable
        chkMon.Enabled = fEnable
        chkTue.Enabled = fEnable
        chkWed.Enabled = fEnable
        chkThu.Enabled = fEnable
        chkFri.Enabled = fEnable
        chkSat.Enabled = fEnable
    End Sub
    Private Sub EnableBaseFields()

        ' Stores the result in the shared fBaseFieldsEnabled flag. EnableLegFields reads this
        ' flag, so this method must run first. The base fields unlock only once the leg list has
        ' at least one entry.
        fBaseFieldsEnabled = lbLegs.Items.Count > 0
        tbLevel.Enabled = fBaseFieldsEnabled
        lblLevel.Enabled = fBaseFieldsEnabled
        rbIFR.Enabled = fBaseFieldsEnabled
        rbVFR.Enabled = fBaseFieldsEnabled
        rb1Hr.Enabled = fBaseFieldsEnabled
        rb2Hr.Enabled = fBaseFieldsEnabled
        rb4Hr.Enabled = fBaseFieldsEnabled
        rb6Hr.Enabled = fBaseFieldsEnabled
        rb8Hr.Enabled = fBaseFieldsEnabled
        rb12Hr.Enabled = fBaseFieldsEnabled
        rb24Hr.Enabled = fBaseFieldsEnabled
        rbWeek.Enabled = fBaseFieldsEnabled
    End Sub
    Private Sub EnableLegFields()

        Dim fIsDaily As Boolean

        ' Any of the hourly repeat periods counts as daily. Weekly is tested on its own, because
        ' only weekly plans use day-of-week boxes.
        fIsDaily = rb1Hr.Checked Or rb2Hr.Checked Or rb4Hr.Checked Or _
            rb6Hr.Checked Or rb8Hr.Checked Or rb12Hr.Checked Or rb24Hr.Checked

        ' Leg fields unlock only when all of these hold: the base fields are enabled, a level is
        ' entered, a repeat period is chosen, IFR or VFR is chosen, and an aircraft is selected.
        ' The result is kept in fLegFieldsEnabled for EnableLegSaveButton.
        fLegFieldsEnabled = fBaseFieldsEnabled And Not tbLevel.Text = "" _
            And (fIsDaily Or rbWeek.Checked) _
            And (rbVFR.Checked Or rbIFR.Checked) _
            And Not cbAC.SelectedIndex = -1
        rbF.Enabled = fLegFieldsEnabled
        rbR.Enabled = fLegFieldsEnabled
        lblCallSign.Enabled = fLegFieldsEnabled
        tbFN.Enabled = fLegFieldsEnabled
        lblFN.Enabled = fLegFieldsEnabled
        tbDepTime.Enabled = fLegFieldsEnabled
        lblDepTime.Enabled = fLegFieldsEnabled
        tbUserETA.Enabled = fLegFieldsEnabled
        lblArrTime.Enabled = fLegFieldsEnabled
        tbDest.Enabled = fLegFieldsEnabled
        lblDest.Enabled = fLegFieldsEnabled
        tbOrig.Enabled = fLegFieldsEnabled
        lblOrig.Enabled = fLegFieldsEnabled
        tbAlt.Enabled = fLegFieldsEnabled
        lblAlt.Enabled = fLegFieldsEnabled
        tbTailNumber.Enabled = fLegFieldsEnabled
        lblTailNumber.Enabled = fLegFieldsEnabled
        chkTNG.Enabled = fLegFieldsEnabled
        lblTNG.Enabled = fLegFieldsEnabled
        ' The day boxes are usable only for weekly plans, and only when the leg fields are usable.
        EnableAllDOW(fLegFieldsEnabled And rbWeek.Checked)
    End Sub
    Private Sub EnableConsControls()

        Dim fWeekly As Boolean

        ' Consolidation applies only to weekly plans, so its check box and both labels follow the
        ' weekly radio button.
        fWeekly = rbWeek.Checked
        chkConsolidate.Enabled = fWeekly
        lblCons1.Enabled = fWeekly
        lblCons2.Enabled = fWeekly
    End Sub
    Private Sub EnableLegSaveButton()

        ' And binds tighter than Or in Visual Basic. So the call-sign clause reads as (F and a
        ' flight number) or (R and a tail number). Saving also needs a departure time, a
        ' destination, at least one of the two arrival-time boxes, at least one day when weekly,
        ' and the field in tbAlt.
        btnLegSave.Enabled = fLegFieldsEnabled _
            And (rbF.Checked And Not tbFN.Text = "" _
            Or rbR.Checked And Not tbTailNumber.Text = "") _
            And Not tbDepTime.Text = "" _
            And Not tbDest.Text = "" _
            And (Not tbETA.Text = "" Or Not tbUserETA.Text = "") _
            And (Not rbWeek.Checked _
            Or chkSun.Checked Or chkMon.Checked Or chkTue.Checked _
            Or chkWed.Checked Or chkThu.Checked Or chkFri.Checked Or chkSat.Checked) _
            And Not tbAlt.Text = ""
    End Sub
    Public Sub EnableFPFindControls()

        Dim fEnableControls As Boolean

        ' First tier: the search inputs are usable whenever the flight plan list has items.
        fEnableControls = lbFP.Items.Count > 0
        tbFindFP.Enabled = fEnableControls
        lblFindFP_Value.Enabled = fEnableControls
        rbFindFP_LT.Enabled = fEnableControls
        rbFindFP_EQ.Enabled = fEnableControls
        rbFindFP_GT.Enabled = fEnableControls
        cbFindFP.Enabled = fEnableControls
        lblFindFP_Field.Enabled = fEnableControls
        lblReplace.Enabled = fEnableControls
        tbReplace.Enabled = fEnableControls

        ' Second tier: Find, Find All and Replace All also need search text and a chosen field.
        fEnableControls = fEnableControls And Not tbFindFP.Text = "" _
            And Not cbFindFP.SelectedIndex = -1
        btnFindFP_Find.Enabled = fEnableControls
        btnFindFP_All.Enabled = fEnableControls
        btnReplaceAll.Enabled = fEnableControls

        ' Third tier: Next and Replace also need exactly one selected row, because they work from
        ' that row.
        fEnableControls = fEnableControls And lbFP.SelectedIndices.Count = 1
        btnFindFP_Next.Enabled = fEnableControls
        btnReplace.Enabled = fEnableControls

    End Sub
    Public Sub OpenFPTextEditor()

        ' The editor opens only when CheckMultFPListItemsSelected(True) does not return -1.
        If CheckMultFPListItemsSelected(True) <> -1 Then
            If frmFPTextEditor Is Nothing Then frmFPTextEditor = New FPTextEditor
            frmFPTextEditor.myCaller = Me
            frmFPTextEditor.ShowDialog()
            ' The reference is cleared after the modal dialog closes, so each call builds a new
            ' editor.
            frmFPTextEditor = Nothing
        End If
    End Sub

    Private Sub mnuFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile.DropDownOpening

        Dim fFPListExists As Boolean

        fFPListExists = lbFP.Items.Count > 0
        ' Save needs a list, at least one change or newly loaded aircraft flag, and a current file
        ' name. After New the name is empty, so Save As has to be used.
        mnuFile_Save.Enabled = fFPListExists _
            And (fFPListChanged Or fACListChanged _
            Or fLegListChanged Or fNewACList) _
            And Not strCurrentFPFile = ""
        'mnuFile_SaveAs, mnuFile_SubsetInc, mnuFile_SubsetExc, mnuFile_Compile
        '		, mnuFile_AppendTrafficBGL,mnuFile_CompileUnprotected, mnuFile_CompileAgain enabled as a function
        'of fFPListExists
        mnuFile_New.Enabled = fFPListExists
        mnuFile_Append.Enabled = fFPListExists
        mnuFile_Append.Enabled = fFPListExists

        mnuFile_SaveAs.Enabled = fFPListExists
        mnuFile_SubsetInc.Enabled = fFPListExists
        mnuFile_SubsetExc.Enabled = fFPListExists
        mnuFile_AppendTrafficBGL.Enabled = fFPListExists
        mnuFile_Validate.Enabled = fFPListExists
        mnuFile_ConvertFP.Enabled = fFPListExists

        ' Compiling also needs a non-empty aircraft list. Compile Again also needs an earlier
        ' compile target in strLastCompile_File.
        fFPListExists = fFPListExists And GetACListCount() > 0
        mnuFile_Compile.Enabled = fFPListExists
        mnuFile_CompileUnprotected.Enabled = fFPListExists
        mnuFile_CompileAgain.Enabled = fFPListExists _
            And Not strLastCompile_File = ""
        ' Reload is offered only if the work copy of the last flight plans exists.
        mnuFile_Reload.Enabled = My.Computer.FileSystem.FileExists( _
            Application.StartupPath & "\Work\FlightPlans_Last.txt")
    End Sub
    Private Sub mnuFile_Open_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Open.Click, mnuFile_Append.Click

        Dim fAppend As Boolean
        Dim ofd As OpenFileDialog
        Dim strOpenFileName As String

        ' Open and Append share this handler. The only difference is the append flag passed to
        ' GetFPFile.
        fAppend = sender Is mnuFile_Append
        ofd = New OpenFileDialog
        ofd.InitialDirectory = strLastFPDir
        ofd.Filter = "TTools Flightplan files (Flightplans*.txt)|Flightplans*.txt|" _
            & "All .txt files (*.txt)|*.txt|All files (*.*)|*.*"

        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strOpenFileName = ofd.FileName
            ' The prefixed backslash makes InStrRev return the position just after the last
            ' backslash in the real path. For "C:\FP\a.txt", "\C:\FP\a.txt" has its last backslash
            ' at 7, and 7 - 2 = 5 gives "C:\FP", the folder without a trailing backslash.
            strLastFPDir = Mid(strOpenFileName, 1, InStrRev("\" + strOpenFileName, "\") - 2)
            GetFPFile(strOpenFileName, fAppend, False)
        End If
    End Sub
    Private Sub mnuFile_New_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_New.Click

        ' The list and base data are cleared only when CheckForChange returns True.
        If CheckForChange() Then
            strCurrentFPFile = ""
            lbAP.Items.Clear()
            lbFP.Items.Clear()
            ClearBaseData()
        End If
    End Sub
    Private Sub mnuFile_Reload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Reload.Click
        Dim strSourceFileName As String
        strSourceFileName = Application.StartupPath & "\Work\FlightPlans_Last.txt"
        If My.Computer.FileSystem.FileExists(strSourceFileName) Then
            GetFPFile(strSourceFileName, False, False)
        End If
    End Sub
    Private Sub mnuFile_Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Save.Click
        ' Saves under the current file name. Save As passes an empty name instead.
        SaveFiles(strCurrentFPFile, "", 0)
    End Sub
    Private Sub mnuFile_SaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_SaveAs.Click
        SaveFiles("", "", 0)
    End Sub
    Private Sub mnuFile_OpenTrafficbgl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_OpenTrafficBGL.Click, mnuFile_AppendTrafficBGL.Click

        Dim strFileNameSuffix As String
        Dim strTrafficFileName As String
        Dim strTrafficFilePathName As String
        Dim strDCFilePathName As String
        Dim fAppend As Boolean
        Dim objNullCheck As Object
        Dim ofd As OpenFileDialog
        Dim DC As AIFPC_DLL.AIFPC
        Dim sr As StreamReader
        Dim strInput As String

        strFileNameSuffix = ""
        strTrafficFileName = ""
        strTrafficFilePathName = ""
        strDCFilePathName = ""
        fAppend = sender Is mnuFile_AppendTrafficBGL

        ofd = New OpenFileDialog
        ofd.InitialDirectory = strLastTfcFileDir
        ofd.Filter = "Traffic files (traffic*.bgl)|traffic*.bgl|Other compiled files (*.bgl)|*.bgl"

        If ofd.ShowDialog() = DialogResult.OK Then

            strTrafficFilePathName = ofd.FileName
            ' With the prefixed backslash, the InStrRev result is where the file name starts in
            ' the real path. For "C:\FS\traffic_x.bgl" it is 7, and Mid returns "traffic_x.bgl".
            objNullCheck = InStrRev("\" + strTrafficFilePathName, "\")
            strFileNameSuffix = Mid(strTrafficFilePathName, CInt(objNullCheck))

            If UCase(strFileNameSuffix).StartsWith("TRAFFIC") Then
                strFileNameSuffix = Mid(strFileNameSuffix, 8)
                strDCFilePathName = strTrafficFilePathName
            Else 'Copy file to Work folder
                ' Any other name is copied into the Work folder as Traffic_<name>. For "my.bgl"
                ' the suffix becomes "_my.bgl" and the copy is Work\Traffic_my.bgl.
                strFileNameSuffix = "_" & strFileNameSuffix
                strDCFilePathName = Application.StartupPath & "\Work\Traffic" & strFileNameSuffix
                My.Computer.FileSystem.CopyFile(strTrafficFilePathName _
                    , strDCFilePathName, True)
            End If
        End If

        ' The suffix stays empty only when the dialog was cancelled, so nothing below runs.
        If strFileNameSuffix <> "" Then
            Try
                objNullCheck = InStr(strFileNameSuffix & ".", ".")
                strFileNameSuffix = Mid(strFileNameSuffix, 1, CInt(objNullCheck - 1)) & ".txt"
                strTrafficFileName = Application.StartupPath & "\Work\Flightplans" & strFileNameSuffix

                'Decompile the selected file
                DC = New AIFPC_DLL.AIFPC
                If Not DC.DecompileBGL(strDCFilePathName, Application.StartupPath & "\Work", True) Then

                    'Check for FSXDays header
                    sr = My.Computer.FileSystem.OpenTextFileReader( _
                        strTrafficFileName, System.Text.Encoding.ASCII)
                    strInput = sr.ReadLine
                    sr.Close()
                    If strInput <> "//FSXDAYS=TRUE" Then
                        FSXDaysHeader(strTrafficFileName, False)
                    End If

                    'Load the Flight Plan list
                    GetFPFile(strTrafficFileName, fAppend, True)
                    strCurrentCompiledFile = strTrafficFilePathName
                    objNullCheck = InStrRev("\" + strTrafficFilePathName, "\")
                    strLastTfcFileDir = Mid(strTrafficFilePathName, 1, CInt(objNullCheck - 2))
                Else
                    MsgBox("Unable to decompile file.")
                End If

                'Delete the files that are no longer needed
                If My.Computer.FileSystem.FileExists(strDCFilePathName) And Not strDCFilePathName = strTrafficFilePathName Then
                    My.Computer.FileSystem.DeleteFile(strDCFilePathName)
                End If
                If My.Computer.FileSystem.FileExists(strTrafficFileName) Then
                    My.Computer.FileSystem.DeleteFile(strTrafficFileName)
                End If
                strInput = Application.StartupPath & "\Work\Aircraft" & strFileNameSuffix
                If My.Computer.FileSystem.FileExists(strInput) Then
                    My.Computer.FileSystem.DeleteFile(strInput)
                End If
                strInput = Application.StartupPath & "\Work\Airports" & strFileNameSuffix
                If My.Computer.FileSystem.FileExists(strInput) Then
                    My.Computer.FileSystem.DeleteFile(strInput)
                End If

            Catch Ex As Exception
                MsgBox("The de-compiler was unable to decompile the selected file." + vbCrLf + Ex.Message)
            End Try
        End If
    End Sub
    Private Sub mnuFile_Compile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Compile.Click, mnuFile_CompileAgain.Click, mnuFile_CompileUnprotected.Click

        ' Compile Again does not change fCompileRaw, so it reuses the protection mode of the
        ' previous compile. The check mark shows that mode.
        If sender Is mnuFile_CompileUnprotected Then fCompileRaw = True Else If sender Is mnuFile_Compile Then fCompileRaw = False
        mnuFile_CompileUnprotected.Checked = fCompileRaw
        fCompileAgain = sender Is mnuFile_CompileAgain
        If frmCompileDialog Is Nothing Then frmCompileDialog = New CompileDialog
        frmCompileDialog.myCaller = Me
        frmCompileDialog.ShowDialog()
        frmCompileDialog = Nothing
    End Sub
    Private Sub mnuFile_Subset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_SubsetInc.Click, mnuFile_SubsetExc.Click

        Dim ListBoxIndex As Integer
        Dim strMsgText As String
        Dim strMsgDescription As String

        ' SelectedIndex is -1 only when no airport is selected. Otherwise the command goes on to
        ' the confirmation.
        ListBoxIndex = lbAP.SelectedIndex
        If ListBoxIndex <> -1 Then
            If sender Is mnuFile_SubsetExc Then
                strMsgDescription = ""
                strMsgText = "be removed from"
            Else : strMsgDescription = "only "
                strMsgText = "are to remain in"
            End If
            If MsgBox("Please confirm that " & strMsgDescription & "flight plans containing the airports selected in the Airport List " _
                & strMsgText & " the Flight Plan List.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                ' True keeps only the plans that use the selected airports. False removes those
                ' plans.
                CreateSubset(sender Is mnuFile_SubsetInc)
            End If
        Else
            MsgBox("No airports are selected in the Airport List")
        End If
    End Sub
    Private Sub mnuFile_ConvertFP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_ConvertFP.Click

        ConvertFPList9ToX()
    End Sub
    Private Sub mnuFile_ConvertTraffic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_ConvertTraffic.Click

        Dim strSourceFileName As String

        ' Converting replaces the loaded data, so it needs the same go-ahead from CheckForChange
        ' as New or Exit.
        If Not CheckForChange() Then Exit Sub
        ClearAPList()
        If frmConvertTrafficFiles Is Nothing Then frmConvertTrafficFiles = New ConvertTrafficFiles
        frmConvertTrafficFiles.myCaller = Me
        frmConvertTrafficFiles.ShowDialog()
        ' This dialog is disposed as well as released before the work file is reloaded.
        frmConvertTrafficFiles.Dispose()
        frmConvertTrafficFiles = Nothing
        strSourceFileName = Application.StartupPath & "\Work\FlightPlans_Last.txt"
        ' The result is loaded from the work copy of the last flight plans, if that file exists
        ' after the dialog closes.
        If My.Computer.FileSystem.FileExists(strSourceFileName) Then
            GetFPFile(strSourceFileName, False, False)
        End If
    End Sub
    Private Sub mnuFile_Validate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Validate.Click

        Dim strLegMessage As String

        Dim arrACList As New ArrayList()
        Dim arrAPList As New ArrayList()
        ' The row number passed to ValidateFP is 1-based, so messages match the list position the
        ' user sees.
        Dim intListCount As Integer = 1
        Dim strErrorMsgs As String = ""

        strLegMessage = ""
        For Each strLeg As String In lbFP.Items
            ' Each record is checked on its own. Unknown aircraft and airports are gathered in the
            ' two shared lists, so they are reported once, in summary, rather than once per row.
            strLegMessage = ValidateFP(Split(strLeg, ","), "", arrACList, arrAPList, False, False, intListCount, "*", False)
            If strLegMessage <> "" Then
                AddToMessage(strLegMessage, strErrorMsgs, "", True)
            End If
            intListCount += 1
        Next

        If arrACList.Count > 0 Then
            ' UniqueListMsg builds the summary text for each list of unknown codes.
            AddToMessage("The following aircraft: " & UniqueListMsg(arrACList) & " are not in Aircraft List.", strErrorMsgs, "", False)
        End If
        If arrAPList.Count > 0 Then
            AddToMessage("The following airport(s): " & UniqueListMsg(arrAPList) & " are not in ""AirportList.dat"".", strErrorMsgs, "", False)
        End If

        If strErrorMsgs <> "" Then
            OutputLongMsg(strErrorMsgs, "The Flight Plan List contains the following errors")
        Else : MsgBox("Flight Plan List validates without error.")
        End If
    End Sub
    Private Sub mnuFile_Exit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile_Exit.Click

        If CheckForChange() Then Close()
    End Sub

    Private Sub mnuAirports_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAirports.DropDownOpening

        ' Arrivals and departures need at least one airport in the list.
        mnuAirports_ArrDep.Enabled = lbAP.Items.Count > 0
    End Sub
    Private Sub mnuAirports_Edit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAirports_Edit.Click, mnuAirport_BulkUpdate.Click

        Dim strAP As String = ""
        ' Edit passes "*" as the first airport for the editor, and Bulk Update passes an empty
        ' string.
        If sender Is mnuAirports_Edit Then strAP = "*"
        OpenEditAirportList("", strAP)
    End Sub
    Private Sub mnuAirports_Find_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAirports_Find.Click, mnuAirports_Subset.Click

        ' The flag is set before the dialog opens, so the same dialog serves both Find and Subset.
        fTreeViewSubset = sender Is mnuAirports_Subset

        ' Only the subset action writes the custom airport list, so only it asks before replacing
        ' an existing one.
        If fTreeViewSubset And My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Custom.dat") Then
            If MsgBox("A custom airport list already exists.  Do you wish to replace it?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        OpenGetAirportInfo()
    End Sub
    Private Sub OpenGetAirportInfo()

        If frmGetAirportInfo Is Nothing Then frmGetAirportInfo = New GetAirportInfo
        frmGetAirportInfo.myCaller = Me
        frmGetAirportInfo.ShowDialog()
        frmGetAirportInfo = Nothing

    End Sub
    Private Sub mnuAirports_GetAirports_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAirports_GetAirports.Click

        If frmCollectAirports Is Nothing Then frmCollectAirports = New CollectAirports
        frmCollectAirports.myCaller = Me
        frmCollectAirports.ShowDialog()
        frmCollectAirports = Nothing
    End Sub
    Private Sub mnuAirports_ArrDep_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAirports_ArrDep.Click

        If frmAirport_ArrDep Is Nothing Then frmAirport_ArrDep = New Arr_Dep
        frmAirport_ArrDep.myCaller = Me
        frmAirport_ArrDep.ShowDialog()
        frmAirport_ArrDep = Nothing
    End Sub
    Private Sub mnuAirports_LocalTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAirports_LocalTime.Click

        If frmTimezoneEditor Is Nothing Then frmTimezoneEditor = New TimezoneEditor
        frmTimezoneEditor.myCaller = Me
        frmTimezoneEditor.ShowDialog()
        frmTimezoneEditor = Nothing
    End Sub
    Private Sub mnuAirports_SaveList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAirports_SaveList.Click

        Dim strOutputFileName As String
        Dim ListBoxIndex As Integer
        Dim SFD As SaveFileDialog

        strOutputFileName = ""

        SFD = New SaveFileDialog
        SFD.InitialDirectory = Application.StartupPath
        SFD.Filter = "Airport List files (AirportList*.txt)|AirportList*.txt|All .txt files (*.txt)|*.txt|All files (*.*)|*.*"
        SFD.OverwritePrompt = True
        If SFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strOutputFileName = SFD.FileName
        End If

        If strOutputFileName <> "" Then
            ' Uses the shared writer field and overwrites the file (append is False). Only the
            ' selected airports are written, each reduced to its ICAO code, one per line.
            fw = My.Computer.FileSystem.OpenTextFileWriter(strOutputFileName, False, System.Text.Encoding.ASCII)
            For ListBoxIndex = 0 To lbAP.Items.Count - 1
                If lbAP.GetSelected(ListBoxIndex) Then
                    fw.WriteLine(ExtractICAO(GetAPListAirportByIndex(ListBoxIndex)))
                End If
            Next
            fw.Close()
        End If
    End Sub
    Private Sub mnuAirports_SelList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAirports_SelList.Click

        Dim strInputFileName As String
        Dim ListBoxIndex As Integer
        Dim OFD As OpenFileDialog

        strInputFileName = ""

        OFD = New OpenFileDialog
        OFD.InitialDirectory = Application.StartupPath
        OFD.Filter = "Airport List files (AirportList*.txt)|AirportList*.txt|All .txt files (*.txt)|*.txt|All files (*.*)|*.*"
        If OFD.ShowDialog() = DialogResult.OK Then
            strInputFileName = OFD.FileName
        End If

        If strInputFileName <> "" Then
            fr = My.Computer.FileSystem.OpenTextFileReader(strInputFileName, System.Text.Encoding.ASCII)
            Do While Not fr.EndOfStream
                ' FindString returns the first list item that starts with the line's text,
                ' ignoring case, or -1 when there is none. Lines that match no airport are
                ' skipped.
                ListBoxIndex = lbAP.FindString(fr.ReadLine())
                If ListBoxIndex <> -1 Then lbAP.SelectedIndex = ListBoxIndex
            Loop
            fr.Close()
        End If
    End Sub
    Private Sub mnuAirport_UseMaster_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAirport_UseMaster.Click

        fUseMasterAPList = True
    End Sub
    Private Sub OpenEditAirportList(ByRef strPath As String, ByVal strAP As String)

        ' The editor reads its start values from these two fields, so they have to be set before
        ' ShowDialog.
        strAirportBulkFirstAP = strAP
        strAirportBulkPath = strPath
        If frmAirportEditor Is Nothing Then frmAirportEditor = New AirportEditor
        frmAirportEditor.myCaller = Me
        frmAirportEditor.ShowDialog()
        frmAirportEditor = Nothing
        ' The airport list is rebuilt only when the editor set fAirportListUpdated.
        If fAirportListUpdated Then
            UpdateAPListItems()
        End If
    End Sub


    Private Sub mnuAircraft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAircraft.DropDownOpening

        ' Save stays disabled after an append, because fDisableACSave is set in
        ' mnuAircraft_Load_Click.
        mnuAircraft_Save.Enabled = fACListChanged And Not fDisableACSave
        'mnuAircraft_Clear, mnuAircraft_Modify, mnuAircraft_Append, 
        'mnuAircraft_SaveAs, mnuAircraft_Delete, mnuAircraft_DeleteUnused enabled as a function
        'of fACListExists
        Dim fACListExists As Boolean = GetACListCount() > 0
        ' Delete also needs a selected aircraft. GetSelectedACRefNo returns an empty string when
        ' none is selected.
        mnuAircraft_Delete.Enabled = fACListExists And _
            Not GetSelectedACRefNo() = ""
        ' Deleting unused aircraft needs flight plans to check usage against.
        mnuAircraft_DeleteUnused.Enabled = fACListExists And lbFP.Items.Count > 0
        mnuAircraft_Clear.Enabled = fACListExists
        mnuAircraft_Modify.Enabled = fACListExists
        mnuAircraft_Append.Enabled = fACListExists
        mnuAircraft_SaveAs.Enabled = fACListExists
        mnuAircraft_TextEditor.Enabled = fACListExists
    End Sub
    Private Sub mnuAircraft_Load_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAircraft_Load.Click, mnuAircraft_Append.Click

        Dim strOpenFileName As String
        Dim ofd As OpenFileDialog

        ' An append leaves the Save menu item disabled until a plain Load resets this flag.
        fDisableACSave = sender Is mnuAircraft_Append

        ofd = New OpenFileDialog
        ofd.Filter = "TTools aircraft files (Aircraft*.txt)|Aircraft*.txt|" _
            & "All .txt files (*.txt)|*.txt|All files (*.*)|*.*"

        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strOpenFileName = ofd.FileName
            strLastACDir = Mid(strOpenFileName, 1, InStrRev("\" + strOpenFileName, "\") - 2)
            GetAircraftFile(strOpenFileName, sender Is mnuAircraft_Append, False)
            fACCompanion = False
            ' fNewACList also lets the File menu's Save item become enabled.
            fNewACList = True
        End If
    End Sub
    Private Sub OpenAircraftEditor()
        If frmAircraftEditor Is Nothing Then frmAircraftEditor = New AircraftEditor
        frmAircraftEditor.myCaller = Me
        frmAircraftEditor.ShowDialog()
        frmAircraftEditor = Nothing
        ' The change is reported through ACListChanged(1) only when the editor left fACListChanged
        ' set.
        If fACListChanged Then ACListChanged(1)
    End Sub
End Class
End Namespace
