Imports AIFP

''' <summary>
''' The Flight Plans menu, the plan list's context menu and their dialogs (Subset, Arr_Dep,
''' FPFindReplace, FPTextEditor), on a small file set loaded through the program's own loader.
''' </summary>
Public Class FlightPlansTests

    ''' <summary>
    ''' Six lines load as five list items: the FSXDAYS header does not become an item, but the
    ''' comment line does. The tests below rely on this order: 0 G-AAAA, 1 G-BBBB, 2 the comment, 3
    ''' G-CCCC (weekly, day-prefixed times), 4 N-DDDD. AC#9 is not in the aircraft file, and only
    ''' EGLL is in the airports file.
    ''' </summary>
    Private Shared ReadOnly PlanLines() As String = {
        "//FSXDAYS=FALSE",
        "AC#1,G-AAAA,100%,24Hr,IFR,08:00,09:00,310,F,100,EGLL,10:00,11:30,330,F,101,LFPG",
        "AC#2,G-BBBB,100%,24Hr,IFR,07:00,08:30,350,F,200,EHAM,09:30,11:00,350,F,201,WMKK,12:00,13:00,200,F,202,EGLL",
        "// comment line",
        "AC#1,G-CCCC,50%,Week,IFR,1/06:00,1/07:00,200,R,300,VHHX,1/23:00,2/01:00,200,R,301,KJFK",
        "AC#9,N-DDDD,100%,12Hr,VFR,02:00,03:00,50,F,400,EGKK,04:00,05:00,50,F,401,KLAX"}

    ''' <summary>Writes the file set and loads it as File / Reload does; returns the main form.</summary>
    Private Shared Function LoadSet() As Global.AIFP.AIFP
        Dim f = Ui.MainForm()
        ' The same temp folder is reused on every call, and WriteAllText/WriteAllLines overwrite
        ' the files, so each test starts from identical data.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "aifp-fp6")
        Directory.CreateDirectory(sDir)
        File.WriteAllText(Path.Combine(sDir, "Aircraft_T6.txt"), "AC#1,250,""Boeing Test""" & vbCrLf &
                          "AC#2,240,""Airbus Test""" & vbCrLf & "AC#3,120,""Cessna Test""" & vbCrLf)
        File.WriteAllText(Path.Combine(sDir, "Airports_T6.txt"), "EGLL,N51* 28.65000',W000* 27.68000',82" & vbCrLf)
        File.WriteAllLines(Path.Combine(sDir, "Flightplans_T6.txt"), PlanLines)
        ' A simulator path keeps GetPreferredVersion from asking; no aircraft.cfg is read.
        f.sPath_FSX = sDir
        f.bNoFSXcfg = True
        ' The path gets backslashes because GetTempPath returns forward slashes on Unix and this
        ' is the form the loader is given.
        f.GetDataFromFile(Path.Combine(sDir, "Flightplans_T6.txt").Replace("/", "\"), False, "", "", True)
        ' Pending messages from the load are pumped before the list count is checked.
        Application.DoEvents()
        Assert.Equal(5, f.lbFP.Items.Count)
        Return f
    End Function

    ''' <summary>Leaves the shared main form with empty, unchanged lists, no FSX path and no report open.</summary>
    Private Shared Sub Clean(ByVal f As Global.AIFP.AIFP)
        Ui.ClearLists(f)
        f.sPath_FSX = ""
        f.bNoFSXcfg = False
        For Each r In Application.OpenForms.OfType(Of Report).ToList()
            r.Close()
        Next
    End Sub

    ''' <summary>Opens the Flight Plans menu, as a user does before picking an item, then picks it.</summary>
    Private Shared Sub Pick(ByVal f As Global.AIFP.AIFP, ByVal item As ToolStripMenuItem)
        ' The drop-down is opened and closed first so that any enabling done on opening has run;
        ' PerformClick raises Click only on an enabled item.
        f.mnuFP.ShowDropDown()
        f.mnuFP.HideDropDown()
        item.PerformClick()
    End Sub

    Private Shared Function Plan(ByVal f As Global.AIFP.AIFP, ByVal n As Integer) As FPListItem
        Return CType(f.lbFP.Items(n), FPListItem)
    End Function

    ''' <summary>Answers the next modal message boxes in turn, from a timer on the UI thread; returns the timer.</summary>
    Private Shared Function Answer(ParamArray replies() As DialogResult) As Timer
        Dim n As Integer = 0
        Dim last As Form = Nothing
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   ' The last box answered is skipped in case it is still open on
                                   ' the next tick, so one box never uses up two replies.
                                   If frm.GetType().Name = "MessageBoxForm" AndAlso frm IsNot last Then
                                       last = frm
                                       frm.DialogResult = replies(n)
                                       n += 1
                                       ' The timer stops once all replies are used, so replies(n)
                                       ' cannot run past the array. If fewer boxes appear than
                                       ' replies, the timer keeps running.
                                       If n = replies.Length Then t.Stop()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>Waits for the non-modal report window and returns its text.</summary>
    Private Shared Function ReportText() As String
        ' The report is polled up to 100 times, about two seconds with the sleeps. An empty string
        ' is returned on timeout, so the Contains checks that follow fail instead of hanging.
        For i As Integer = 1 To 100
            Application.DoEvents()
            Dim r As Report = Application.OpenForms.OfType(Of Report).FirstOrDefault()
            If r IsNot Nothing Then Return r.tbReport.Text
            Threading.Thread.Sleep(20)
        Next
        Return ""
    End Function

    Private Shared Sub Invoke(ByVal target As Object, ByVal sMethod As String, ByVal sender As Object)
        ' A private event handler is called as if raised by sender. GetMethod returns Nothing for
        ' a misspelled name, and the call then throws NullReferenceException.
        target.GetType().GetMethod(sMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {sender, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub ClearAsksToSaveThenKeepsAircraft_NewClearsAll()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   ' The plan list is marked as changed, so Clear has unsaved work to ask about.
                   f.ListChanged_FP(1)
                   ' Cancel at the save prompt must leave all five plans in place.
                   Answer(DialogResult.Cancel)
                   Pick(f, f.mnuFP_Clear)
                   Assert.Equal(5, f.lbFP.Items.Count)
                   ' No discards without saving. Plans and airports go, but the three aircraft
                   ' from Aircraft_T6 stay.
                   Answer(DialogResult.No)
                   Pick(f, f.mnuFP_Clear)
                   Assert.Equal(0, f.lbFP.Items.Count)
                   Assert.Equal(0, f.lbAP.Items.Count)
                   Assert.Equal(3, f.cbAC.Items.Count)
                   ' The set is reloaded into the same main form, so New is tested against full
                   ' lists.
                   f = LoadSet()
                   f.lbFP.SelectedIndex = 1
                   ' The non-public parameterless OpenFPListItem is called with plan 1 selected,
                   ' so New is picked with that state in place.
                   f.GetType().GetMethod("OpenFPListItem", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing)
                   ' Unlike Clear, New must also empty the aircraft list.
                   Pick(f, f.mnuFP_New)
                   Assert.Equal(0, f.lbFP.Items.Count)
                   Assert.Equal(0, f.lbAP.Items.Count)
                   Assert.Equal(0, f.cbAC.Items.Count)
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub SubsetExcludesLegsToSelectedAirport()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   Dim frm As New Subset
                   frm.Show()
                   frm.rbAP.Checked = True
                   frm.lbSubset.SetSelected(frm.lbSubset.FindString("EHAM"), True)
                   frm.rbExc.Checked = True
                   ' The three message boxes that Continue raises are answered in order: OK, then
                   ' No twice.
                   Answer(DialogResult.OK, DialogResult.No, DialogResult.No)
                   frm.btnContinue.PerformClick()
                   Dim fp = Plan(f, 1)
                   Assert.Equal("G-BBBB", fp.ACReg)
                   ' G-BBBB ran EGLL, EHAM, WMKK, EGLL. Excluding EHAM drops the leg that ends
                   ' there, leaving legs to WMKK and EGLL.
                   Assert.Equal({"WMKK", "EGLL"}, fp.Legs.Select(Function(l) l.Dest_ICAO).ToArray())
                   ' EHAM must leave the airport list once no leg uses it. EGLL must stay because
                   ' other legs still reach it.
                   Assert.Equal(-1, f.GetListIndexByICAO_AP("EHAM"))
                   Assert.NotEqual(-1, f.GetListIndexByICAO_AP("EGLL"))
                   frm.Dispose()
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub SubsetKeepsOnlyPlansOfSelectedAircraftAndDeletesTheRest()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   Dim frm As New Subset
                   frm.Show()
                   frm.rbAC.Checked = True
                   ' List entries read like "1 - Boeing Test", so "2 -" picks aircraft 2.
                   frm.lbSubset.SetSelected(frm.lbSubset.FindString("2 -"), True)
                   frm.rbInc.Checked = True
                   ' Here the two follow-up questions are answered Yes, which also deletes the
                   ' aircraft and airports that the kept plans do not use.
                   Answer(DialogResult.OK, DialogResult.Yes, DialogResult.Yes)
                   frm.btnContinue.PerformClick()
                   Assert.Equal({"G-BBBB"}, f.lbFP.Items.Cast(Of FPListItem).Select(Function(p) p.ACReg).ToArray())
                   Assert.Equal({2}, f.cbAC.Items.Cast(Of ACListItem).Select(Function(a) a.RefNo).ToArray())
                   ' Only G-BBBB's airports remain. They are sorted first, since the list order is
                   ' not what is being checked.
                   Assert.Equal({"EGLL", "EHAM", "WMKK"}, f.lbAP.Items.Cast(Of APListItem).Select(Function(a) a.ICAO).OrderBy(Function(s) s).ToArray())
                   frm.Dispose()
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub SubsetSelectsAircraftByTypeFromAircraftCfg()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   Dim sFS9 As String = Path.Combine(Path.GetTempPath(), "aifp-fp6-fs9")
                   ' Two aircraft.cfg files are written, one with an airline and one with an empty
                   ' atc_airline. The Airbus gets no cfg at all.
                   For Each ac In {({"B737", "Boeing Test", "atc_airline=Speedbird"}), ({"C172", "Cessna Test", "atc_airline="})}
                       Directory.CreateDirectory(Path.Combine(sFS9, "Aircraft", ac(0)))
                       File.WriteAllText(Path.Combine(sFS9, "Aircraft", ac(0), "aircraft.cfg"),
                                         "[fltsim.0]" & vbCrLf & "title=" & ac(1) & vbCrLf & ac(2) & vbCrLf & "atc_parking_types=GATE" & vbCrLf)
                   Next
                   Dim sKeep As String = f.sPath_FS9
                   ' FS9 is made the target with a path to this tree, so the Subset form reads
                   ' these cfg files when the airline check is set.
                   f.sPath_FS9 = sFS9.Replace("/", "\")
                   f.chkTarget_FS9.Checked = True
                   Dim frm As New Subset
                   frm.Show()
                   frm.rbAC.Checked = True
                   frm.chkAC_Airline.Checked = True
                   ' The real FS9 path and target are put back straight after checking, because
                   ' the selection is made while the check is being handled.
                   f.sPath_FS9 = sKeep
                   f.chkTarget_FS9.Checked = False
                   ' Entries carry more text after the name. The first 15 characters ("1 - Boeing
                   ' Test") are compared, and only the aircraft with an airline may end up
                   ' selected.
                   Assert.Equal({"1 - Boeing Test"}, frm.lbSubset.SelectedItems.Cast(Of String).Select(Function(x) x.Trim.Substring(0, 15)).ToArray())
                   frm.Dispose()
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub SubsetByCountryOpensTheAirportTreeOnce()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   Dim frm As New Subset
                   frm.Show()
                   frm.rbAP.Checked = True
                   Dim nShown As Integer = 0
                   ' The timer closes every visible airport tree and counts it. Checking the
                   ' option blocks until the tree is closed, so the count is final when the timer
                   ' stops.
                   Dim tmr As New Timer With {.Interval = 50}
                   AddHandler tmr.Tick, Sub()
                                            ' The type is qualified as Global.AIFP.TreeView to
                                            ' keep it apart from the Windows Forms TreeView.
                                            For Each tv In Application.OpenForms.OfType(Of Global.AIFP.TreeView).Where(Function(x) x.Visible).ToList()
                                                nShown += 1
                                                tv.Close()
                                            Next
                                        End Sub
                   tmr.Start()
                   frm.rbOrderBy_2.Checked = True
                   tmr.Stop()
                   ' Exactly one tree must appear. A second tree opened by the same selection
                   ' would make the count 2.
                   Assert.Equal(1, nShown)
                   frm.Dispose()
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub SubsetContinueNeedsListTypeAndMode()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   Dim frm As New Subset
                   frm.Show()
                   ' Continue stays disabled until both a list type (airports or aircraft) and a
                   ' mode (include or exclude) are chosen.
                   Assert.False(frm.btnContinue.Enabled)
                   frm.rbAP.Checked = True
                   Assert.False(frm.btnContinue.Enabled)
                   frm.rbInc.Checked = True
                   Assert.True(frm.btnContinue.Enabled)
                   frm.Dispose()
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub ValidateReportsMissingAirportsAndAircraft()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   ' Two plans are added, each with one airport that is in no list, so that
                   ' Validate has missing airports to report.
                   For Each sLine In {"AC#1,G-EEEE,100%,24Hr,IFR,08:00,09:00,310,F,500,ZZZZ,10:00,11:00,310,F,501,EGLL",
                                      "AC#2,G-FFFF,100%,24Hr,IFR,08:00,09:00,310,F,600,EGLL,10:00,11:00,310,F,601,ZZZY"}
                       Dim fp As New FPListItem
                       f.FileLineToListItem_FP(sLine, "", fp, True)
                       f.PutItemIntoList_FP(fp, -1)
                   Next
                   Pick(f, f.mnuFP_Validate)
                   Dim s As String = ReportText()
                   Assert.Contains("""ZZZZ""", s)
                   Assert.Contains("""ZZZY""", s)
                   ' The report must also list N-DDDD's aircraft 9, which Aircraft_T6 (numbers 1
                   ' to 3) lacks. The \s* allows any spacing around the number.
                   Assert.Matches("not in the Aircraft List: \s*9\s", s)
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub ConvertForFsxIsOfferedOnLoadedSetAndReplacesRenamedAirports()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   f.mnuFP.ShowDropDown()
                   Assert.True(f.mnuFP_Convert.Enabled)
                   f.mnuFP.HideDropDown()
                   Pick(f, f.mnuFP_Convert)
                   Dim s As String = ReportText()
                   ' G-BBBB's second leg ended at WMKK and must now end at WMSA.
                   Assert.Equal("WMSA", Plan(f, 1).Legs(1).Dest_ICAO)
                   Assert.True(f.lblListChanged_FP.Visible)
                   ' VHHX has no replacement, so it is only reported, not changed.
                   Assert.Contains("""VHHX"" not available in FSX", s)
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub ArrivalsDeparturesBoardDumpAndDoubleClick()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   Dim sDump As String = Path.Combine(Application.StartupPath, "Work", "Arrivals and Departures.txt")
                   ' The old dump is deleted, so the check reads a file written by this run.
                   File.Delete(sDump)
                   Dim frm As New Arr_Dep
                   frm.Show()
                   frm.lbAirports.SelectedIndex = frm.lbAirports.FindString("EGLL")
                   ' EGLL is the end of G-AAAA's first leg and G-BBBB's last, and the start of the
                   ' legs that follow them. That gives two arrivals and two departures.
                   Assert.Equal(2, frm.lbArrivals.Items.Count)
                   Assert.Equal(2, frm.lbDepartures.Items.Count)
                   Ui.WithXdgOpen("", Sub() frm.btnDump.PerformClick())
                   Assert.Contains("Arrivals and departures for EGLL", File.ReadAllText(sDump))
                   frm.lbDepartures.SelectedIndex = 0
                   ' A double-click is simulated on the first departure, which must store that
                   ' entry's plan index in the shared Arr_Dep.nFPIndex.
                   Invoke(frm, "SelectFPFromArrDep", frm.lbDepartures)
                   Assert.Equal(CType(frm.lbDepartures.Items(0), ADList).FPIndex, Arr_Dep.nFPIndex)
                   frm.Dispose()
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub ArrivalsDeparturesClosedWithoutChoiceOpensNoPlan()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   ' A stale index from an earlier use is planted. Closing the board without a
                   ' pick must not select plan 1 from it.
                   Arr_Dep.nFPIndex = 1
                   f.lbFP.SelectedIndex = -1
                   Ui.WhenShown(Of Arr_Dep)()
                   Pick(f, f.mnuFP_ArrDep)
                   Assert.Equal(-1, f.lbFP.SelectedIndex)
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub FindReplaceOnOneField()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   Dim frm As New FPFindReplace
                   frm.Show()
                   ' With AC# chosen and nothing entered, Find All must select no plan that has an
                   ' aircraft number.
                   frm.cbField.SelectedIndex = 0                       ' AC#, with the find box never entered
                   frm.btnFindAll.PerformClick()
                   Assert.DoesNotContain(f.lbFP.SelectedItems.Cast(Of FPListItem), Function(p) p.ACRefNo > 0)
                   ' Greater than 330 on altitude: G-AAAA flies 310 and 330, and 330 is not
                   ' greater than 330. G-CCCC flies 200 and N-DDDD 50. Only G-BBBB at 350 matches,
                   ' giving index 1.
                   frm.cbField.SelectedIndex = 7                       ' Altitude, numeric
                   Assert.True(frm.rbGT.Enabled)
                   frm.rbGT.Checked = True
                   frm.tbFind.Text = "330"
                   frm.btnFindAll.PerformClick()
                   Assert.Equal({1}, f.lbFP.SelectedIndices.Cast(Of Integer).ToArray())
                   frm.cbField.SelectedIndex = 8                       ' ATC Callsign (F/R of a leg)
                   frm.rbEQ.Checked = True
                   frm.tbFind.Text = "r"
                   ' The lost-focus handler upper-cases the entry, so "r" becomes "R". Only
                   ' G-CCCC's legs use R.
                   Invoke(frm, "Field_LostFocus", frm.tbFind)
                   Assert.Equal("R", frm.tbFind.Text)
                   frm.btnFindAll.PerformClick()
                   Assert.Equal({3}, f.lbFP.SelectedIndices.Cast(Of Integer).ToArray())
                   frm.tbReplace.Text = "f"
                   Invoke(frm, "Field_LostFocus", frm.tbReplace)
                   ' The timer is disposed after Replace, so it cannot answer a later box in this
                   ' test.
                   Dim t As Timer = Answer(DialogResult.OK)   ' closes the message box of a plan that fails validation
                   frm.btnReplace.PerformClick()
                   t.Dispose()
                   ' Both legs of G-CCCC must change, so flight numbers 300 and 301 are each
                   ' checked with F.
                   Assert.Contains(",F,300,", f.ListItemToFileLine_FP(Plan(f, 3), False, False))
                   Assert.Contains(",1/23:00,2/01:00,200,F,301,", f.ListItemToFileLine_FP(Plan(f, 3), False, True))
                   frm.Dispose()
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub FindReplaceOffersOrderingOnlyForNumbersAndReplaceOnlyForOnePlan()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   f.lbFP.SelectedIndex = -1
                   Dim frm As New FPFindReplace
                   frm.Show()
                   frm.cbField.SelectedIndex = 1                       ' Tail/Reg #, text
                   Assert.False(frm.rbLT.Enabled)
                   Assert.False(frm.rbGT.Enabled)
                   Assert.True(frm.btnFind.Enabled)
                   Assert.False(frm.btnReplace.Enabled)
                   Assert.False(frm.btnFindNext.Enabled)
                   frm.Dispose()
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub TextEditorFormatUndoAddReplace()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   f.lbFP.SelectedIndex = 0
                   Dim frm As New FPTextEditor
                   frm.Show()
                   Dim sShown As String = frm.tbEdit.Text
                   ' The editor shows the plan's header fields on one line, then numbered lines
                   ' starting "(1)".
                   Assert.StartsWith("AC#1,G-AAAA,100%,24Hr,IFR" & vbCrLf & "(1)", sShown)
                   ' Each line end is turned into a trailing space plus a bare LF, to check that
                   ' Format restores the shown CRLF layout.
                   frm.tbEdit.Text = sShown.Replace(vbCrLf, " " & vbLf)    ' Enter gives a bare LF under Mono
                   frm.btnFormat.PerformClick()
                   Assert.Equal(sShown, frm.tbEdit.Text)
                   ' Undo must bring back the text exactly as it was before Format.
                   frm.btnUndo.PerformClick()
                   Assert.Equal(sShown.Replace(vbCrLf, " " & vbLf), frm.tbEdit.Text)
                   ' Add appends the edited plan as a new sixth item and leaves plan 0 alone.
                   frm.btnAdd.PerformClick()
                   Assert.Equal(6, f.lbFP.Items.Count)
                   Assert.Equal("G-AAAA", Plan(f, 5).ACReg)
                   f.lbFP.SelectedIndex = 0
                   frm.tbEdit.Text = sShown.Replace("G-AAAA", "G-ZZZZ")
                   ' Replace overwrites the selected plan in place, so the count stays at six.
                   frm.btnReplace.PerformClick()
                   Assert.Equal("G-ZZZZ", Plan(f, 0).ACReg)
                   Assert.Equal(6, f.lbFP.Items.Count)
                   ' A plan and a comment go in as two items, each with its own text.
                   frm.tbEdit.Text = sShown & vbCrLf & "// note"
                   frm.btnAdd.PerformClick()
                   Assert.Equal({"G-AAAA", "// note"}, {Plan(f, 6).ACReg, Plan(f, 7).ACReg})
                   frm.Dispose()
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub ContextMenuOpensTextEditorAndDeletesSelected()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   f.lbFP.SelectedIndex = 1
                   ' The context menu is shown and closed, so its enabling runs before the items
                   ' are clicked.
                   f.cmnuFP.Show(f.lbFP, New Drawing.Point(5, 5))
                   f.cmnuFP.Close()
                   Dim sShown As String = ""
                   Ui.WhenShown(Of FPTextEditor)(Sub(frm) sShown = frm.tbEdit.Text)
                   f.cmnuFP_TextEditor.PerformClick()
                   Assert.StartsWith("AC#2,G-BBBB", sShown)
                   ' OK confirms the delete prompt. Only the selected G-BBBB may go.
                   Answer(DialogResult.OK)
                   f.cmnuFP_Delete.PerformClick()
                   Assert.Equal(4, f.lbFP.Items.Count)
                   Assert.DoesNotContain(f.lbFP.Items.Cast(Of FPListItem), Function(p) p.ACReg = "G-BBBB")
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub SelectionJobsAreOfferedOnlyWithAPlanSelected()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   ' With no plan selected, Subset still works on the whole list, but delete and
                   ' the editor need a selection.
                   f.lbFP.SelectedIndex = -1
                   f.mnuFP.ShowDropDown()
                   Assert.True(f.mnuFP_Subset.Enabled)
                   Assert.False(f.mnuFP_DeleteSelected.Enabled)
                   Assert.False(f.mnuFP_TextEditor.Enabled)
                   f.mnuFP.HideDropDown()
                   f.cmnuFP.Show(f.lbFP, New Drawing.Point(5, 5))
                   Assert.False(f.cmnuFP_Delete.Enabled)
                   Assert.False(f.cmnuFP_TextEditor.Enabled)
                   f.cmnuFP.Close()
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub AdvanceAndRetardShiftTimesByTheAirportsSummerOffset()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   ' Times are minutes after midnight. EGLL's summer offset moves 08:00 to 09:00
                   ' back to 420 and 480.
                   Pick(f, f.mnuFP_Advance)
                   Dim leg = Plan(f, 0).Legs(0)
                   Assert.Equal({7 * 60, 8 * 60}, {leg.DepTime, leg.ArrTime})
                   Assert.True(f.lblListChanged_FP.Visible)
                   ' From KJFK (summer time) to VHHX (none): only the departure moves.
                   Assert.Contains("1/05:00,1/07:00,", f.ListItemToFileLine_FP(Plan(f, 3), False, True))
                   ' Retard must undo Advance exactly, back to 480 and 540.
                   Pick(f, f.mnuFP_Retard)
                   leg = Plan(f, 0).Legs(0)
                   Assert.Equal({8 * 60, 9 * 60}, {leg.DepTime, leg.ArrTime})
                   Clean(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub AdjustDayEncodingMovesWeeklyPlansBackADay()
        Ui.Run(Sub()
                   Dim f = LoadSet()
                   Pick(f, f.mnuFP_AdjustDays)
                   ' Weekly times include the day as minutes. Moving back a day takes 1/06:00,
                   ' which is 1440 + 360, down to 360.
                   Assert.Equal(6 * 60, Plan(f, 3).Legs(0).DepTime)
                   Assert.True(f.lblListChanged_FP.Visible)
                   ' The 24Hr plan has no day part and must keep 08:00.
                   Assert.Equal(8 * 60, Plan(f, 0).Legs(0).DepTime)
                   Clean(f)
               End Sub)
    End Sub
End Class
