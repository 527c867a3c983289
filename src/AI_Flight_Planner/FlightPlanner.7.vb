' Menu commands, find-and-replace over the flight plan list, and the enable/disable rules for the
' main form's editing controls, all in one part of the FlightPlanner form. Handlers that change
' data first call SaveCurrentChanges or CheckForChange and stop if it returns False. They then
' change the lists and reload the current plan with GetCurrentFP or a RefreshList routine.
' Secondary windows are created if needed, given this form as myCaller, shown modally, then
' disposed and set to Nothing, so each opening gets a new instance. The enable routines pass state
' through the bBaseFieldsEnabled and bLegFieldsEnabled fields, so EnableBaseFields must run before
' EnableLegFields, and EnableLegFields before EnableLegSaveButton.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Collections.Generic
Imports System.IO

Namespace AI_Flight_Planner
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    Private Sub OpenFPListItem()

        ' Pending edits must be saved or resolved first. Clearing currentFP makes GetCurrentFP
        ' load the plan now selected in lbFP rather than keep the old one.
        If Not SaveCurrentChanges(False) Then Exit Sub
        currentFP = Nothing
        GetCurrentFP()

    End Sub

    ''' <summary>
    ''' One handler serves five buttons. The sender picks a mode code in nStartPos: 0 for Find and
    ''' Next (stop at first hit), 1 for All (select every hit), -1 for Replace (only the selected
    ''' plan), and -2 for Replace All (rewrite every hit).
    ''' </summary>
    Private Sub btnFindFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindFP_Find.Click, btnFindFP_All.Click, btnReplace.Click, btnReplaceAll.Click, btnFindFP_Next.Click

        Dim nListIndex As Integer = lbFP.SelectedIndex
        If cbFindFP.SelectedIndex = -1 Then
            MsgBox("No flight plan field selected.", , )
            Exit Sub
        ElseIf sender Is btnReplace AndAlso lbFP.SelectedIndex = -1 Then
            MsgBox("No flight plan selected.", , )
            Exit Sub
        End If
        Dim s As String = tbFindFP.Text.Trim.ToUpper
        Dim nField As Integer = CType(Me.cbFindFP.SelectedItem, FindInFP).Field
        ' Search values are normalised to how the field is stored in the file line: field 0
        ' carries an "AC#" prefix and field 2 a trailing "%". For example, "12" becomes "AC#12"
        ' for field 0. The normalised text is written back to the text box.
        If nField = 0 AndAlso Not s.StartsWith("AC#") Then
            s = "AC#" & s
        ElseIf nField = 2 AndAlso Not s.EndsWith("%") Then
            s &= "%"
        End If
        tbFindFP.Text = s
        Dim nLtEqGt As Integer
        If rbFindFP_LT.Checked Then
            nLtEqGt = -1
        ElseIf rbFindFP_GT.Checked Then
            nLtEqGt = 1
        Else
            nLtEqGt = 0
        End If
        Dim sMsg As String = ""
        nListIndex = lbFP.SelectedIndex
        ' The selection is cleared so that only the plans matched in this pass end up selected.
        lbFP.SelectedIndex = -1
        Dim sReplace As String = tbReplace.Text.Trim.ToUpper
        Dim nStartPos As Integer
        Dim sField As String
        If sender Is btnReplace Or sender Is btnReplaceAll Then
            If nField = 0 AndAlso Not sReplace.StartsWith("AC#") Then
                sReplace = "AC#" & sReplace
            ElseIf nField = 2 AndAlso Not sReplace.EndsWith("%") Then
                sReplace &= "%"
            End If
            tbReplace.Text = sReplace
            If sender Is btnReplaceAll Then
                sField = cbFindFP.SelectedItem.ToString
                If s = "" AndAlso cbFindFP.SelectedIndex = -1 Then
                    sMsg = "empty " & sField & " fields are to be filled with " & sReplace
                ElseIf sender Is btnReplaceAll Then
                    sMsg = "all flight plan " & sField & " fields "
                    If nLtEqGt < 0 Then
                        sMsg &= "less than"
                    ElseIf nLtEqGt > 0 Then
                        sMsg &= "greater than"
                    Else
                        sMsg &= "containing"
                    End If
                    sMsg &= " """ & s & """ are to be replaced with """ & sReplace & """"
                End If
                If sMsg <> "" Then
                    If MsgBox("Please confirm " & sMsg & ". (The changes cannot be undone.)", MsgBoxStyle.OkCancel, Nothing) = MsgBoxResult.Cancel Then Exit Sub
                End If
                ' Replace All always scans from the top of the list after the user confirms. A
                ' single Replace keeps nListIndex at the selected plan.
                nStartPos = -2
                nListIndex = 0
            Else
                ' find for replacement
                nStartPos = -1
            End If
        Else
            ' find matching entries
            nStartPos = -CInt(sender Is btnFindFP_All)
            ' CInt(True) is -1 in VB, so All gives nStartPos 1 and the other find buttons give 0.
            ' Find and Next resume one past the current selection, or at 0 when nothing is
            ' selected (-1 + 1). All restarts at 0.
            If nStartPos = 0 Then nListIndex += 1 Else nListIndex = 0
        End If
        s &= " "
        Dim fileLine() As String
        For nListIndex = nListIndex To lbFP.Items.Count - 1
            ' Each plan is turned into its comma-separated file line, and fields are addressed by
            ' column position.
            fileLine = Split(ListItemToFileLine_FP(CType(lbFP.Items(nListIndex), FPListItem), False), ",")
            Dim x, xx As Integer
            xx = fileLine.GetUpperBound(0)
            x = 0
            Dim b As Boolean = False
            ' Columns below 5 are checked once. Higher columns repeat every 6 columns, once per
            ' leg. For example, with nField 7 and upper bound 19, columns 7, 13 and 19 are tested,
            ' and then the loop stops because 19 - 18 < 7.
            Do While xx - x >= nField
                sField = fileLine(x + nField).ToUpper & " "
                Dim bMatch As Boolean = nLtEqGt = 0 AndAlso sField = s _
                        Or nLtEqGt < 0 AndAlso sField < s _
                        Or nLtEqGt > 0 AndAlso sField > s
                If bMatch Then
                    b = True
                    ' The matched column is overwritten in every mode. Only the replace modes
                    ' (nStartPos < 0) turn the edited line back into a list item.
                    fileLine(x + nField) = sReplace
                End If
                ' And binds tighter than Or here. Find modes stop at the first matching leg, and
                ' replace modes go on to rewrite every matching leg. Fields below 5 always stop
                ' after the first pass.
                If b AndAlso nStartPos >= 0 Or nField < 5 Then Exit Do
                x += 6
            Loop
            If b Then
                lbFP.SetSelected(nListIndex, True)
                If nStartPos < 0 Then
                    Dim fpLI As New FPListItem
                    Dim nNewListIndex As Integer = nListIndex + 1
                    sMsg = ""
                    ' The edited line is parsed and validated before it replaces the list item. A
                    ' parse or validation message is shown. If the rebuilt item is not Valid, the
                    ' loop ends before anything is stored.
                    If Not (FileLineToListItem_FP(Join(fileLine, ","), sMsg, fpLI, False) AndAlso ValidateFP(fpLI, sMsg, "", Nothing, Nothing, "*", False)) Then
                        MsgBox(sMsg)
                        If Not fpLI.Valid Then Exit For
                    End If
                    lbFP.Items(nListIndex) = fpLI
                    lbFP.SetSelected(nListIndex, True)
                End If
                ' Single Replace, Find and Next stop after the first hit. All and Replace All keep
                ' going, and each further SetSelected adds to the selection.
                If nStartPos = -1 Or nStartPos = 0 Then Exit For
            ElseIf nStartPos = -1 Then
                Exit For
            End If
        Next
        ' Only the replace modes report a change to the list.
        If nStartPos < 0 Then ListChanged_FP(1)
        Beep()

    End Sub

    ''' <summary>
    ''' This runs on MouseClick, so the check box has already toggled. If SaveCurrentChanges
    ''' refuses, the box is flipped back so it still matches bConsolidate.
    ''' </summary>
    Private Sub chkConsolidate_Checked(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkConsolidate.MouseClick

        If SaveCurrentChanges(True) Then
            bConsolidate = chkConsolidate.Checked
            GetCurrentFP()

            ' Consolidation controls are enabled only for weekly plans, so their state is
            ' refreshed after the reload.
            EnableConsControls()

        Else
            chkConsolidate.Checked = Not chkConsolidate.Checked
        End If

    End Sub

    ''' <summary>
    ''' The day-of-week boxes and their label are enabled or disabled together.
    ''' </summary>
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

    Private Sub EnableBaseFields()

        ' Base fields are usable only while the current plan has at least one leg. The flag is
        ' kept for EnableLegFields.
        bBaseFieldsEnabled = (lbLegs.Items.Count > 0)
        tbLevel.Enabled = bBaseFieldsEnabled
        lblLevel.Enabled = bBaseFieldsEnabled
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

        chkFS9.Enabled = bBaseFieldsEnabled
        chkFSX.Enabled = bBaseFieldsEnabled

    End Sub

    Private Sub EnableLegFields()

        ' Leg fields need the base fields, a level value, one repeat-period button, IFR or VFR,
        ' and a chosen aircraft. The result is stored for EnableLegSaveButton.
        bLegFieldsEnabled = bBaseFieldsEnabled AndAlso tbLevel.Text <> "" _
                AndAlso (rb1Hr.Checked Or rb2Hr.Checked Or rb4Hr.Checked Or _
                rb6Hr.Checked Or rb8Hr.Checked Or rb12Hr.Checked Or _
                rb24Hr.Checked Or rbWeek.Checked) _
                AndAlso (rbVFR.Checked Or rbIFR.Checked) _
                AndAlso cbAC.SelectedIndex <> -1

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
        tbTailNumber.Enabled = bLegFieldsEnabled
        lblTailNumber.Enabled = bLegFieldsEnabled
        chkTNG.Enabled = bLegFieldsEnabled
        lblTNG.Enabled = bLegFieldsEnabled
        ' Day-of-week choices apply only to weekly plans.
        EnableAllDOW(bLegFieldsEnabled AndAlso rbWeek.Checked)

    End Sub

    ''' <summary>
    ''' Consolidation is offered only when the weekly repeat period is selected.
    ''' </summary>
    Private Sub EnableConsControls()

        Dim bEnable As Boolean = rbWeek.Checked
        chkConsolidate.Enabled = bEnable
        lblCons1.Enabled = bEnable
        lblCons2.Enabled = bEnable

    End Sub

    Private Sub EnableLegSaveButton()

        ' Saving a leg needs a flight number (rbF) or a tail number (rbR). It also needs a
        ' departure time, a destination, and either the computed ETA or a user ETA. A weekly plan
        ' needs at least one day, and tbAlt must not be empty.
        btnLegSave.Enabled = bLegFieldsEnabled _
                AndAlso (rbF.Checked AndAlso tbFN.Text <> "" _
                Or rbR.Checked AndAlso tbTailNumber.Text <> "") _
                AndAlso tbDepTime.Text <> "" _
                AndAlso tbDest.Text <> "" _
                AndAlso (tbETA.Text <> "" Or tbUserETA.Text <> "") _
                AndAlso (Not rbWeek.Checked _
                Or (chkSun.Checked Or chkMon.Checked Or chkTue.Checked _
                Or chkWed.Checked Or chkThu.Checked Or chkFri.Checked _
                Or chkSat.Checked)) _
                AndAlso tbAlt.Text <> ""

    End Sub

    ''' <summary>
    ''' Enabling happens in three tiers. The input fields need a non-empty list. Find, All and
    ''' Replace All also need a search value and a field. Next and Replace also need exactly one
    ''' selected plan.
    ''' </summary>
    Public Sub EnableFPFindControls()

        Dim bEnable As Boolean = lbFP.Items.Count > 0
        tbFindFP.Enabled = bEnable
        lblFindFP_Value.Enabled = bEnable
        rbFindFP_LT.Enabled = bEnable
        rbFindFP_EQ.Enabled = bEnable
        rbFindFP_GT.Enabled = bEnable
        cbFindFP.Enabled = bEnable
        lblFindFP_Field.Enabled = bEnable
        lblReplace.Enabled = bEnable
        tbReplace.Enabled = bEnable

        bEnable = bEnable AndAlso tbFindFP.Text <> "" AndAlso cbFindFP.SelectedIndex <> -1

        btnFindFP_Find.Enabled = bEnable
        btnFindFP_All.Enabled = bEnable
        btnReplaceAll.Enabled = bEnable

        bEnable = bEnable AndAlso lbFP.SelectedIndices.Count = 1

        btnFindFP_Next.Enabled = bEnable
        btnReplace.Enabled = bEnable

    End Sub

    Public Sub OpenFPTextEditor()

        ' The editor opens only if CheckMultListItemsSelected_FP does not return -1.
        If CheckMultListItemsSelected_FP(True) = -1 Then
            Exit Sub
        End If
        If frmFPTextEditor Is Nothing Then
            frmFPTextEditor = New FPTextEditor
        End If
        frmFPTextEditor.myCaller = Me
        frmFPTextEditor.ShowDialog()
        frmFPTextEditor.Dispose()
        frmFPTextEditor = Nothing

    End Sub

    Private Sub mnuFile_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)

        Dim bEnableAll As Boolean = lbFP.Items.Count > 0
        ' Save needs a non-empty list, at least one changed list, and a current file whose name
        ' ends in "txt". Otherwise only Save As is available.
        mnuFile_Save.Enabled = bEnableAll AndAlso (bListChanged_FP Or bACListChanged Or bListChanged_LG Or bNewACList) _
                AndAlso sCurrentFPFile <> "" AndAlso sCurrentFPFile.ToLower.EndsWith("txt")
        mnuFile_New.Enabled = bEnableAll
        mnuFile_Append.Enabled = bEnableAll
        mnuFile_Append.Enabled = bEnableAll
        mnuFile_SaveAs.Enabled = bEnableAll
        mnuFile_SubsetInc.Enabled = bEnableAll
        mnuFile_SubsetExc.Enabled = bEnableAll
        mnuFile_AppendTrafficBGL.Enabled = bEnableAll
        mnuFile_ValidateList.Enabled = bEnableAll
        mnuFile_ConvertFP.Enabled = bEnableAll
        ' Compiling also needs airports in lbAP. Compile Again also needs the path from an earlier
        ' compile.
        bEnableAll = bEnableAll AndAlso lbAP.Items.Count > 0
        mnuFile_Compile.Enabled = bEnableAll
        mnuFile_CompileUnprotected.Enabled = bEnableAll
        mnuFile_CompileAgain.Enabled = bEnableAll AndAlso sLastCompile_FPPath <> ""
        ' Reload depends only on whether the working copy of the last flight plan file exists, not
        ' on the list contents.
        mnuFile_Reload.Enabled = My.Computer.FileSystem.FileExists(Application.StartupPath & "\Work\FlightPlans_Last.txt")

    End Sub

    Private Sub mnuFile_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sPath As String = GetFileToOpen(sLastFPDir, True, "FlightPlans")
        If sPath <> "" Then
            ' When the sender is the Append item, the chosen file set is added to the current
            ' lists instead of replacing them.
            GetFPFileSet(sPath, sender Is mnuFile_Append)
        End If

    End Sub

    Private Sub mnuFile_New_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs)

        If CheckForChange() Then
            sCurrentFPFile = ""
            lbAP.Items.Clear()
            lbFP.Items.Clear()
            ClearList_AC()
            ' After the lists are cleared, the flight plan and aircraft lists are given -1 through
            ' their ListChanged routines.
            ListChanged_FP(-1)
            ListChanged_AC(-1)
            ClearBaseData()
        End If

    End Sub

    Private Sub mnuFile_Reload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Reload.Click

        ' The working copy must exist before the file set at sLastPath is loaded again, replacing
        ' the current lists.
        If Not My.Computer.FileSystem.FileExists(Application.StartupPath & "\Work\FlightPlans_Last.txt") Then Exit Sub
        GetFPFileSet(sLastPath, False)

    End Sub

    Private Sub mnuFile_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Save.Click

        SaveFiles(sCurrentFPFile, Nothing, Nothing, Nothing, "", 0, True)

    End Sub

    Private Sub mnuFile_SaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_SaveAs.Click

        ' Unlike Save, an empty path is passed instead of sCurrentFPFile.
        SaveFiles("", Nothing, Nothing, Nothing, "", 0, True)

    End Sub

    Private Sub mnuFile_OpenTrafficbgl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_OpenTrafficBGL.Click, mnuFile_AppendTrafficBGL.Click

        Dim fp As StreamReader = Nothing
        Dim apListLocal As New List(Of APListItem)
        Dim sPath As String = ""
        Dim bAppend As Boolean = (sender Is mnuFile_AppendTrafficBGL)
        sPath = GetFileToOpen(sLastTfcFileDir, True, "Traffic")

        If sPath = "" Then
            Exit Sub
        Else
            Dim acListLocal As New List(Of ACListItem)
            Dim fpListLocal As New List(Of FPListItem)
            ' The traffic file is decoded into local lists first. If decoding fails, the form's
            ' lists are left untouched.
            If Not Compiler.DecompileTrafficBGL(sPath, apListLocal, acListLocal, fpListLocal) Then Exit Sub
            Try
                sCurrentCompiledFile = sPath
                Dim sTfc As String = UniquePartOfFilename(sPath, "Traffic", False)
                Dim sDir As String
                If sTfc = "" Then
                    sDir = ""
                    ParseFilePath(sPath, Nothing, sTfc, sDir)
                End If
                If Not sTfc.StartsWith("_") Then sTfc = "_" & sTfc
                sTfc &= ".txt"
                ' The append flag depends on which menu item was clicked, so one handler both
                ' opens and appends.
                LoadLists(fpListLocal, apListLocal, acListLocal, (sender Is mnuFile_AppendTrafficBGL), True, sPath, True)
                ' The folder of the chosen file is remembered as the starting folder for the next
                ' traffic file dialog.
                ParseFilePath(sPath, sLastTfcFileDir, Nothing, Nothing)
            Catch ex As Exception
                MsgBox("Unable to save decompiled file-set." & vbNewLine & ex.Message)
            End Try
        End If

    End Sub

    Private Sub mnuFile_Compile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Compile.Click, mnuFile_CompileAgain.Click, mnuFile_CompileUnprotected.Click

        ' bCompileRaw changes only for the two plain compile items. Compile Again reuses whichever
        ' mode was used last, and the menu check mark shows that mode.
        If sender Is mnuFile_CompileUnprotected Then
            bCompileRaw = True
        ElseIf sender Is mnuFile_Compile Then
            bCompileRaw = False
        End If
        mnuFile_CompileUnprotected.Checked = bCompileRaw

        bCompileAgain = (sender Is mnuFile_CompileAgain)
        If frmCompileDialog Is Nothing Then
            frmCompileDialog = New CompileDialog
        End If
        frmCompileDialog.myCaller = Me
        frmCompileDialog.ShowDialog()
        frmCompileDialog.Dispose()
        frmCompileDialog = Nothing

    End Sub

    Private Sub mnuFile_Subset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_SubsetInc.Click, mnuFile_SubsetExc.Click

        Dim n As Integer = lbAP.SelectedIndex
        ' A subset needs at least one airport selected in lbAP.
        If n <> -1 Then
            Dim sRemove As String, s As String
            If sender Is mnuFile_SubsetExc Then
                sRemove = ""
                s = "be removed from"
            Else
                sRemove = "only "
                s = "are to remain in"
            End If
            If MsgBox("Please confirm that " & sRemove & "flight plans containing the airports selected in the Airport List " & s & " the Flight Plan List.", _
                            MsgBoxStyle.OkCancel, Nothing) = MsgBoxResult.Ok Then
                ' Include mode (True) keeps only plans that use the selected airports. Exclude
                ' mode removes them.
                CreateSubset(CBool(sender Is mnuFile_SubsetInc))
            End If
        Else
            MsgBox("No airports are selected in the Airport List", , )
        End If

    End Sub

    Private Sub mnuFile_ConvertFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_ConvertFP.Click

        ConvertFPList9ToX()

    End Sub

    Private Sub mnuFile_ConvertTraffic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_ConvertTraffic.Click, mnuFile_FindFS9Files.Click, mnuFile_ValidateFiles.Click, mnuAircraft_FindACInTraffic.Click

        ' At most one of these flags is True, and they are set before the dialog opens. The plain
        ' Convert item leaves all three False.
        bValidateFiles = (sender Is mnuFile_ValidateFiles)
        bFindFS9Files = (sender Is mnuFile_FindFS9Files)
        bFindACInTrafficFiles = (sender Is mnuAircraft_FindACInTraffic)
        If frmConvertTrafficFiles Is Nothing Then
            frmConvertTrafficFiles = New TrafficFiles
        End If
        frmConvertTrafficFiles.myCaller = Me
        frmConvertTrafficFiles.ShowDialog()
        frmConvertTrafficFiles.Dispose()
        frmConvertTrafficFiles = Nothing


    End Sub

    Private Sub mnuFile_Validate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_ValidateList.Click

        Dim lMissingACs As New List(Of String)
        Dim lMissingAPs As New List(Of String)
        Dim fp As New FPListItem
        Dim nListNo As Integer = 1
        Dim sMsg As String
        Dim sMsgBase As String = ""

        For Each fp In lbFP.Items
            sMsg = ""
            ' Each plan is validated in turn. Messages are numbered by the plan's 1-based position
            ' in the list, and missing aircraft and airports are collected across the whole list.
            ValidateFP(fp, sMsg, "", lMissingACs, lMissingAPs, "*", False)
            If sMsg <> "" Then
                sMsgBase = sMsgBase & MsgNewLine(nListNo) & sMsg
            End If
            nListNo += 1
        Next

        If lMissingACs.Count > 0 Then
            ' The summaries are placed in front of the per-plan messages. The airport summary is
            ' added last, so the output reads airports, then aircraft, then the per-plan errors.
            sMsgBase = vbNewLine & vbNewLine & "The following aircraft are not in Aircraft List: " & _
                    UniqueListMsg(lMissingACs, True) & sMsgBase
        End If

        If lMissingAPs.Count > 0 Then
            sMsgBase = vbNewLine & vbNewLine & "The following airport(s): " & _
                    UniqueListMsg(lMissingAPs, False) & " are not in ""AirportList.dat""." & sMsgBase
        End If

        If sMsgBase <> "" Then
            OutputLongMsg(sMsgBase, "The Flight Plan List contains the following errors")
        Else
            MsgBox("Flight Plan List validates without error.")
        End If

    End Sub

    Private Sub mnuFile_AdjustTime(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Advance.Click, mnuFile_Retard.Click

        Dim fp As New FPListItem
        Dim leg As New FPListItem.Leg
        Dim nAdj, nDir As Integer
        ' Advance shifts times by -60 and Retard by +60, unless a destination has a UTC offset. In
        ' that case the difference between its Sum and Std offsets is used instead.
        If sender Is mnuFile_Advance Then
            nDir = -60
        Else
            nDir = 60
        End If

        NewProgressBar_1(lbFP.Items.Count, "Adjusting flight plans times", "Adjust")

        Dim nList As Integer
        Dim i, nNoLegs As Integer

        Dim nListIndex As Integer = lbFP.SelectedIndex
        ' Single selection mode lets SelectedIndex pick one plan per pass. BeginUpdate holds back
        ' redrawing until the loop ends.
        lbFP.SelectionMode = Windows.Forms.SelectionMode.One
        lbFP.BeginUpdate()

        nList = 1
        For i = 0 To lbFP.Items.Count - 1
            lbFP.SelectedIndex = i
            fp = CType(lbFP.SelectedItem, FPListItem)
            ' Only plans with an ACRefNo above 0 are changed.
            If fp.ACRefNo > 0 Then
                nNoLegs = fp.Legs.Count - 1
                ' The first leg's departure uses the last leg's destination offset, because a
                ' repeating plan starts again from where its last leg ends.
                leg = fp.Legs.Item(nNoLegs)
                If leg.Dest_HasUTCOffset Then
                    If nDir < 0 Then
                        nAdj = leg.Dest_UTCOffset_Sum - leg.Dest_UTCOffset_Std
                    Else
                        nAdj = leg.Dest_UTCOffset_Std - leg.Dest_UTCOffset_Sum
                    End If
                Else
                    nAdj = nDir
                End If
                Dim n As Integer
                For n = 0 To nNoLegs
                    leg = fp.Legs.Item(n)
                    ' Adding Repeat before Mod keeps the time in [0, Repeat) when a shift crosses
                    ' zero. With Repeat 1440, DepTime 30 and nAdj -60, (30 - 60 + 1440) Mod 1440
                    ' gives 1410.
                    leg.DepTime = (leg.DepTime + nAdj + fp.Repeat) Mod fp.Repeat
                    ' Each arrival is shifted by its own destination's offset. That same nAdj then
                    ' carries into the next leg's departure, which leaves from that destination.
                    If leg.Dest_HasUTCOffset Then
                        If nDir < 0 Then
                            nAdj = leg.Dest_UTCOffset_Sum - leg.Dest_UTCOffset_Std
                        Else
                            nAdj = leg.Dest_UTCOffset_Std - leg.Dest_UTCOffset_Sum
                        End If
                    Else
                        nAdj = nDir
                    End If
                    leg.ArrTime = (leg.ArrTime + nAdj + fp.Repeat) Mod fp.Repeat
                    ' The changed leg is written back into Legs so the plan keeps the new times.
                    fp.Legs.Item(n) = leg
                Next
                PutItemIntoList_FP(fp, i)
            End If
            ' DoEvents keeps the form responsive so bAbort can be set during the loop. If the loop
            ' ends early, the remaining plans keep their old times.
            Application.DoEvents()
            If bAbort Then Exit For
            IncProgressBar_1(1)
            nList += 1
        Next

        CloseProgressBar_1("Adjust")

        lbFP.EndUpdate()
        ' Multi-selection is restored after the loop, and the earlier single selection is
        ' reapplied if there was one.
        lbFP.SelectionMode = Windows.Forms.SelectionMode.MultiExtended
        If nListIndex <> -1 Then lbFP.SelectedIndex = nListIndex
        RefreshList_FP()
        GetCurrentFP()

    End Sub

    Private Sub mnuFile_AdjustFSXDays_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_AdjustFSXDays.Click

        ' The selection is read before saving so it can be restored after the day codes change.
        Dim n As Integer = CheckMultListItemsSelected_FP(False)

        If SaveCurrentChanges(False) Then
            Dim fp As FPListItem
            For Each fp In lbFP.Items
                If fp.ACRefNo > 0 Then
                    ' ChangeDayCode is applied with -1 to every plan whose ACRefNo is above 0.
                    ChangeDayCode(fp, -1)
                End If
            Next
            If n <> -1 Then
                lbFP.SelectedIndex = n
            End If
            RefreshList_FP()
            GetCurrentFP()
        End If

    End Sub

    Private Sub mnuFile_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFile_Exit.Click

        ' The form closes only when CheckForChange allows it.
        If CheckForChange() Then Me.Close()

    End Sub

    Private Sub mnuAirports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAirports.DropDownOpening

        ' The menu is refreshed each time it drops down. Arrivals/Departures needs a non-empty
        ' airport list, and the check mark mirrors bUseMasterAirportList.
        mnuAirports_ArrDep.Enabled = lbAP.Items.Count > 0
        mnuAirport_UseMaster.Checked = bUseMasterAirportList

    End Sub

    Private Sub OpenEditAirportList(ByRef sPath As String, ByVal sAP As String)

        sAirportEditFirstDes = sAP
        ' A path of "*" means bulk update from the working airports file. Any other value,
        ' including "", is passed to the editor as given.
        If sPath = "*" Then
            sAirportEditBulkPath = Application.StartupPath & "\Work\Airports_Last.txt"
        Else
            sAirportEditBulkPath = sPath
        End If

        If frmAirportEditor Is Nothing Then
            frmAirportEditor = New AirportEditor
        End If
        frmAirportEditor.myCaller = Me
        frmAirportEditor.ShowDialog()
        frmAirportEditor.Dispose()
        frmAirportEditor = Nothing

        ' The airport list is refreshed after the editor closes to show any edits.
        RefreshList_AP()

    End Sub

    Private Sub mnuAirports_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAirports_Edit.Click, mnuAirport_BulkUpdate.Click

        If sender Is mnuAirports_Edit Then
            OpenEditAirportList("", "")
        Else
            OpenEditAirportList("*", "")
        End If

    End Sub

    Private Sub mnuAirports_Find_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAirports_Find.Click, mnuAirports_Subset.Click

        bTreeViewSubset = (sender Is mnuAirports_Subset)

        ' A custom list can only be built while the master airport list is in use. An existing
        ' custom file is replaced only if the user says Yes.
        If bTreeViewSubset AndAlso Not bUseMasterAirportList Then
            MsgBox("You must be using the master Airport List in order to generate a new custom list. Please select it from the Airports Menu.")
            Exit Sub
        End If

        If bTreeViewSubset AndAlso My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Custom.dat") AndAlso _
                        MsgBox("A custom airport list already exists.  Do you wish to replace it?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.No Then
            Exit Sub
        End If

        OpenGetAirportInfo()
        ' After the dialog, the airport list is reloaded from whichever source is selected, and
        ' the indices are rebuilt from it.
        GetAirportList(bUseMasterAirportList)
        MakeAPIndicesLists()

    End Sub

    Private Sub OpenGetAirportInfo()

        If frmGetAirportInfo Is Nothing Then
            frmGetAirportInfo = New GetAirportInfo
        End If
        frmGetAirportInfo.myCaller = Me
        frmGetAirportInfo.ShowDialog()
        frmGetAirportInfo.Dispose()
        frmGetAirportInfo = Nothing

    End Sub

    Private Sub mnuAirports_GetAirports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAirports_GetAirports.Click

        ' The flag is reset before the dialog, so a True afterwards means the airport data changed
        ' during this session. In that case the user is told to rebuild the custom list.
        bAirportListUpdated = False
        If frmCollectAirports Is Nothing Then
            frmCollectAirports = New CollectAirports
        End If
        frmCollectAirports.myCaller = Me
        frmCollectAirports.ShowDialog()
        frmCollectAirports.Dispose()
        frmCollectAirports = Nothing
        GetAirportList(True)
        MakeAPIndicesLists()
        If bAirportListUpdated AndAlso My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Custom.dat") Then
            MsgBox("You should re-generate your custom airport list to ensure all changes are reflected in it.")
        End If

    End Sub

    Private Sub mnuAirports_ArrDep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAirports_ArrDep.Click

        If frmAirport_ArrDep Is Nothing Then
            frmAirport_ArrDep = New Arr_Dep
        End If
        frmAirport_ArrDep.myCaller = Me
        frmAirport_ArrDep.ShowDialog()
        frmAirport_ArrDep.Dispose()
        frmAirport_ArrDep = Nothing
        ' The dialog may leave a flight plan index behind, and it is used only if it is inside the
        ' list. Setting -1 first clears any multi-selection, so only that plan is selected before
        ' it is opened.
        If nFPIndexFromArrDep >= 0 AndAlso nFPIndexFromArrDep < lbFP.Items.Count Then
            lbFP.SelectedIndex = -1
            lbFP.SelectedIndex = nFPIndexFromArrDep
            OpenFPListItem()
        End If

    End Sub

    Private Sub mnuAirports_LocalTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAirports_LocalTime.Click

        If frmTimezoneEditor Is Nothing Then
            frmTimezoneEditor = New TimezoneEditor
        End If
        frmTimezoneEditor.myCaller = Me
        frmTimezoneEditor.ShowDialog()
        frmTimezoneEditor.Dispose()
        frmTimezoneEditor = Nothing

    End Sub

End Class
End Namespace
