' Collects AI aircraft folders, either from the FS9/FSX top folders or from folders the user ticks
' in a tree, and reads each folder's aircraft config for its AI titles and cruise speed. The
' results either fill a list the user can reorder, prune and save into the main AIFP aircraft
' list, or, in restore mode, write the scanned speeds back onto the aircraft already in that list.
' listAircraft holds sorted, de-duplicated "title,speed" strings that SendACItem looks up by
' title. A folder source must be picked before Scan is enabled, and Scan must run before anything
' can be saved or restored.
Namespace AIFP
Public Class CollectAircraft
#Region "'Module' Variables"
    Dim sACFolders As String = ""
    ''' <summary>
    ''' Folder paths filled by the source buttons; Scan stays disabled while this is empty.
    ''' </summary>
    Dim listACFolders As New List(Of String)
    ''' <summary>
    ''' Entries of the form "title,speed"; the speed follows the last comma.
    ''' </summary>
    Dim listAircraft As New List(Of String)

    ''' <summary>
    ''' Sets the shared flag before the dialog loads, because Load reads it to pick the caption and
    ''' Scan reads it to choose between restoring and listing.
    ''' </summary>
    Public Shared Sub Open(ByVal bRestore As Boolean)
        Dim dlg As CollectAircraft = New CollectAircraft
        bRestoreCruiseSpeed = bRestore

        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing
    End Sub
    Public Shared bRestoreCruiseSpeed As Boolean = False
#End Region


    Private Sub CollectAircraft_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If bRestoreCruiseSpeed = True Then
            Me.Text = "Restore Cruise Speeds"
        Else
            Me.Text = "Create New Aircraft List"
        End If

        ' Starting reference number for saved items; the LostFocus check keeps it in range.
        tbRefNo.Text = "1"
        EnableControls()
    End Sub
    ''' <summary>
    ''' Recomputes every control's enabled state from the current lists and selection, so each
    ''' handler calls it after changing them.
    ''' </summary>
    Private Sub EnableControls()
        Dim bv As Boolean
        Dim nIdx As Integer

        rbFS9.Enabled = (AIFP.sPath_FS9 <> "")
        rbFSX.Enabled = (AIFP.sPath_FSX <> "")
        btnScan.Enabled = (listACFolders.Count > 0)

        nIdx = lbAC.SelectedIndex
        bv = (lbAC.SelectedIndices.Count = 1)
        ' Up and Down need exactly one selected item that is not at that edge; with 3 items and
        ' index 2 selected, Down is off because 2 < 2 is false.
        btnUp.Enabled = bv AndAlso nIdx > 0
        btnDn.Enabled = bv AndAlso nIdx < lbAC.Items.Count - 1

        btnDelete.Enabled = (lbAC.SelectedIndices.Count > 0)

        bv = (lbAC.Items.Count > 0)
        lblRefNo.Enabled = bv
        tbRefNo.Enabled = bv
        lblSave.Enabled = bv
        btnSaveAll.Enabled = bv

        ' SelectedIndex is -1 when nothing is selected.
        btnSave.Enabled = (lbAC.SelectedIndex <> -1)
    End Sub

    ''' <summary>
    ''' Bound to Click, so clicking an already checked button rescans its source, after clearing
    ''' both earlier results.
    ''' </summary>
    Private Sub rbSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFS9.Click, rbSelect.Click, rbFSX.Click
        Dim sPath As String
        Dim listTopFolders As New List(Of String)

        'get aircraft folders
        lbAC.Items.Clear()
        listACFolders.Clear()

        If sender Is rbSelect Then
            TreeView.Initialize()
            TreeView.bTree_Path = True
            TreeView.bCheckboxes = True
            TreeView.bFolders = True
            TreeView.sTitle = "Select Aircraft Folders"
            TreeView.sBtnGo = "Continue"
            ' The tree offers only folders that pass the aircraft-folder test.
            TreeView.pQualify_Dir = AddressOf AircraftCfg.IsAircraftFolder
            TreeView.ShowTree()

            listACFolders.AddRange(TreeView.listSelected)

        Else
            If rbFS9.Checked Then sPath = "FS9" Else sPath = "FSX"
            GetAircraftTopFolders(sPath, listTopFolders)
            If listTopFolders.Count > 0 Then
                For Each f In listTopFolders
                    ' If any top folder fails, the whole folder list is dropped, which leaves Scan
                    ' disabled.
                    If Not GetAircraftFolders(f, listACFolders, False) Then
                        listACFolders.Clear()
                        Exit For
                    End If
                Next

            Else
                MsgBox("Unable to find " & sPath & ".cfg file (which holds location(s) of AI aircraft top folders)." & _
                       "  Please use the ""Select"" feature.")
            End If

        End If

        EnableControls()
    End Sub
    Private Sub btnScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScan.Click
        Dim listCfgs As New List(Of String)
        Dim bContinue As Boolean = True
        Dim listD As New List(Of String)
        Dim nPos As Integer
        Dim sCSpeed As String = ""
        Dim bDuplicates As Boolean = False
        Dim listDups As New List(Of String)
        Dim i As Integer
        Dim sAC As String
        Dim sMsg As String = ""
        Dim listNoMoves As New List(Of String)
        Dim sWk As String
        Dim listAC_Titles As New List(Of String)

        listAircraft.Clear()

        ' One progress step per folder; an abort ends the loop but keeps the entries gathered so
        ' far.
        ProgressBar.NewProgressBar_1(listACFolders.Count, "Scanning aircraft folders", "btnScan")
        For Each f In listACFolders
            If GetAircraftCfgByPath(f, listCfgs) Then
                If IsAircraft(listCfgs) Then
                    bContinue = True
                    sCSpeed = GetCruiseSpeed(listCfgs)
                    listAC_Titles.Clear()
                    GetAITitles(listCfgs, listAC_Titles)

                    For i = 0 To listAC_Titles.Count - 1
                        ' Every AI title in one config shares that config's cruise speed.
                        listAircraft.Add(listAC_Titles(i) & "," & sCSpeed)
                    Next

                End If

            End If

            ProgressBar.IncProgressBar_1(1)
            If AIFP.bAbort Then Exit For

        Next

        ' Sorting places equal titles next to each other for the duplicate pass below.
        listAircraft.Sort(New AIFP.AsciiCompare)

        ProgressBar.CloseProgressBar_1()

        listD.Clear()
        If listAircraft.Count > 1 Then
            ' Walking backwards lets RemoveAt(i) run without shifting entries not yet visited.
            For i = listAircraft.Count - 1 To 1 Step -1
                sAC = listAircraft.Item(i)

                'strip cruise speed
                sAC = sAC.Substring(0, sAC.LastIndexOf(","))

                ' For "A,120" at i-1 and "A,150" at i, sAC is "A", so "A,150" is removed and "A"
                ' is reported; the entry at the lower index stays.
                If listAircraft.Item(i - 1).StartsWith(sAC & ",", StringComparison.InvariantCultureIgnoreCase) Then
                    MakeUniqueList_Str(listD, sAC)
                    listAircraft.RemoveAt(i)
                End If

            Next

            If listD.Count > 0 Then
                sMsg = "The following aircraft are duplicated in the selected folders: " & UniqueListMsg(listD, True) & vbCrLf & vbCrLf & "The first-encountered has been saved."
            End If

        End If

        ' Restore mode passes each aircraft already in the main list to SendACItem with nAdd 0;
        ' any text it returns is gathered as the reason that aircraft was not restored.
        If bRestoreCruiseSpeed Then
            For i = 0 To AIFP.cbAC.Items.Count - 1
                sAC = AIFP.GetTitleByIndex_AC(i)
                sWk = SendACItem(AIFP.GetRefNoByIndex_AC(i), sAC, 0)
                If sWk <> "" Then
                    MakeUniqueList_Str(listNoMoves, sAC & " - " & sWk)
                End If
            Next

            If listNoMoves.Count > 0 Then
                MsgBox("Cruise speed was not restored for the following aircraft: " & UniqueListMsg(listNoMoves, True))
            Else
                MsgBox("Cruise speeds restored")

                ' The dialog closes only when every speed was restored; otherwise it stays open
                ' after the report.
                Me.Close()
            End If

        Else
            If listD.Count > 0 Then MsgBox(sMsg)

            lbAC.Items.Clear()
            For i = 0 To listAircraft.Count - 1
                sAC = listAircraft.Item(i)
                nPos = sAC.LastIndexOf(",")
                ' The list box shows titles only; the speeds stay in listAircraft for SendACItem.
                lbAC.Items.Add(sAC.Substring(0, nPos))
            Next

        End If

        ProgressBar.CloseProgressBar_1()
        EnableControls()
    End Sub

    Private Sub btnUpDn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click, btnDn.Click
        Dim nIdx As Integer = lbAC.SelectedIndex
        ' Relies on EnableControls allowing this only with one selected item that can move, so
        ' nIdx±1 stays in range.
        Dim sAC As String = lbAC.Items(nIdx).ToString

        lbAC.Items.RemoveAt(nIdx)
        If sender Is btnUp Then
            nIdx -= 1
        Else
            nIdx += 1
        End If
        lbAC.Items.Insert(nIdx, sAC)
        lbAC.SelectedIndex = nIdx

        EnableControls()
    End Sub
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim i As Integer
        Dim sic As ListBox.SelectedIndexCollection = lbAC.SelectedIndices

        If sic.Count = 0 Then Exit Sub

        'need to delete from the bottom up in order to not mess-up the selectedIndices collection
        For i = sic.Count - 1 To 0 Step -1
            lbAC.Items.RemoveAt(sic(i))
        Next

        EnableControls()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click, btnSaveAll.Click
        Dim i As Integer
        Dim sic As ListBox.SelectedIndexCollection
        Dim sAC As String
        ' Saving replaces the main list: it is cleared and its highest reference number is reset
        ' before the items are added.
        AIFP.ClearList_AC()

        AIFP.cbAC.BeginUpdate()
        AIFP.nACHighestRefNo = 0
        If sender Is btnSave Then
            'save only selected items
            sic = lbAC.SelectedIndices
            For i = 0 To sic.Count - 1
                sAC = lbAC.Items(sic(i)).ToString
                ' Numbers are consecutive from the start value: a start of 5 with three selected
                ' items gives 5, 6 and 7. Text that Val cannot read as a number gives 0.
                SendACItem(CInt(Val(tbRefNo.Text)) + i, sAC, 1)
            Next

        Else
            'save all items
            For i = 0 To lbAC.Items.Count - 1
                sAC = lbAC.Items(i).ToString
                SendACItem(CInt(Val(tbRefNo.Text)) + i, sAC, 1)
            Next
        End If

        AIFP.RefreshList_AC(-1)
        AIFP.cbAC.EndUpdate()
        Me.Close()
    End Sub
    Private Function SendACItem(ByVal nRefNo As Integer, ByRef sTitle As String, ByVal nAdd As Integer) As String
        Dim sMoves As String = ""
        ' Entries hold "title,speed", and a longer title that starts with this one and a blank can
        ' sort between the title and its entry, so the "title," entry is looked for in turn. If
        ' none is found, nIdx is left at Count.
        Dim nIdx As Integer = listAircraft.Count
        For i As Integer = 0 To listAircraft.Count - 1
            If listAircraft(i).StartsWith(sTitle & ",", StringComparison.InvariantCultureIgnoreCase) Then nIdx = i : Exit For
        Next

        ' A title with no scanned entry, such as an aircraft missing from the scanned folders in
        ' restore mode, returns "" and so is not reported.
        If nIdx < listAircraft.Count Then
            Dim sAC As String = listAircraft(nIdx)

            ' Val reads the number after "title,": for the title "B 737" the entry "B 737,450"
            ' gives 450.
            AIFP.MakeListItem_AC(nRefNo, CInt(Val(sAC.Substring((sTitle & ",").Length))), sTitle, nAdd, sMoves, bRestoreCruiseSpeed)

            Return sMoves
        Else
            Return ""
        End If

    End Function

    Private Sub lbAC_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbAC.SelectedIndexChanged
        EnableControls()
    End Sub
    ''' <summary>
    ''' Runs on LostFocus and returns focus to the box while the value is invalid.
    ''' </summary>
    Private Sub tbRefNo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRefNo.LostFocus
        Dim sMsg As String = "Starting Ref.No. must be "

        If Val(tbRefNo.Text) < 1 Then
            MsgBox(sMsg & "a positive number")

        ElseIf Val(tbRefNo.Text) > 65535 - lbAC.Items.Count Then
            MsgBox(sMsg & "less than 65535 - the number of items to be included")

        Else
            Exit Sub

        End If

        tbRefNo.Focus()
    End Sub
End Class
End Namespace
