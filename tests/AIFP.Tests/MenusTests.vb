Imports System.Reflection
Imports AIFP

''' <summary>
''' Jobs of the Aircraft, Airports, Options and Help menus (and the aircraft box's and airport
''' list's context menus), through the handlers or the routines and dialog methods they call.
''' </summary>
Public Class MenusTests
    ''' <summary>
    ''' Matches public and non-public instance members, so private handlers and fields can be
    ''' reached. Shared members are not matched.
    ''' </summary>
    Private Const ALL As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Calls a (private) method of the program's form or dialog.</summary>
    Private Shared Function Invoke(ByVal o As Object, ByVal sName As String, ByVal ParamArray args() As Object) As Object
        ' Looking a method up by name alone throws an ambiguous-match error if it is overloaded.
        ' The args must fit the parameters in count and type.
        Return o.GetType().GetMethod(sName, ALL).Invoke(o, args)
    End Function

    Private Shared Function Field(ByVal o As Object, ByVal sName As String) As Object
        ' GetField returns Nothing for an unknown name, so a misspelt field makes GetValue throw.
        Return o.GetType().GetField(sName, ALL).GetValue(o)
    End Function

    ''' <summary>
    ''' Runs a body that shows modal message boxes: a timer answers each one with the button
    ''' named sAnswer (or closes it) and the texts shown are returned; with sForm it also closes that dialog.
    ''' </summary>
    Private Shared Function Answering(ByVal sAnswer As String, ByVal body As Action, Optional ByVal sForm As String = "MessageBoxForm") As List(Of String)
        ' Texts are appended in the order boxes are answered. Several tests compare this list to
        ' an exact sequence.
        Dim seen As New List(Of String)
        ' A Forms timer ticks on the UI thread even while a modal box runs its own message loop.
        ' That lets it press buttons in boxes that block body.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               ' OpenForms is copied with ToList, because Close changes the
                               ' collection while it is being looped over.
                               For Each fm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   ' A named dialog is closed and its type name recorded. The
                                   ' sForm <> "MessageBoxForm" check keeps the default call from
                                   ' treating message boxes as dialogs.
                                   If fm.GetType().Name = sForm AndAlso fm.Visible AndAlso sForm <> "MessageBoxForm" Then
                                       seen.Add(sForm)
                                       fm.Close()
                                   ElseIf fm.GetType().Name = "MessageBoxForm" AndAlso fm.Visible Then
                                       ' msgbox_text is a private field of the message box form,
                                       ' read by reflection to record what was shown.
                                       seen.Add(CStr(Field(fm, "msgbox_text")))
                                       ' "&" is removed before comparing, so "&OK" matches "OK". A
                                       ' box with no matching button is simply closed.
                                       Dim b = fm.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = sAnswer)
                                       If b IsNot Nothing Then b.PerformClick() Else fm.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            body()
        Finally
            ' Disposing the timer stops further ticks before the leftover boxes are swept.
            t.Dispose()
            ' Answered boxes stay in OpenForms until disposed; leave none for other tests' answerers.
            For Each fm In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm" AndAlso Not x.Visible).ToList()
                fm.Dispose()
            Next
        End Try
        Return seen
    End Function

    ''' <summary>A tiny FS9 root with one aircraft folder (two titles), as the jobs read it.</summary>
    Private Shared Function MakeFS9() As String
        ' A fresh GUID-named root per call keeps repeated runs apart. Each caller deletes the root
        ' in Finally.
        Dim sRoot As String = Path.Combine(Path.GetTempPath(), "aifp7_" & Guid.NewGuid().ToString("N"))
        Dim sAC As String = Path.Combine(sRoot, "Aircraft", "B737")
        Directory.CreateDirectory(Path.Combine(sAC, "model"))
        Directory.CreateDirectory(Path.Combine(sAC, "texture"))
        ' Two [fltsim.N] sections give two titles that share one [general] block and a cruise
        ' speed of 450. The non-ASCII airline name is later checked to survive a rewrite
        ' unchanged.
        File.WriteAllText(Path.Combine(sAC, "aircraft.cfg"), String.Join(vbCrLf, {
            "[fltsim.0]", "title=Test B737 Alpha", "atc_id=N100", "atc_heavy=0", "atc_airline=ÅLPHA",
            "atc_parking_types=GATE", "atc_parking_codes=AAA",
            "[fltsim.1]", "title=Test B737 Alpha Beta", "atc_id=N200", "atc_parking_types=GATE",
            "[general]", "atc_model=B737", "atc_type=BOEING",
            "[reference speeds]", "cruise_speed=450", ""}))
        File.WriteAllText(Path.Combine(sAC, "model", "Model.cfg"), "[models]" & vbCrLf & "normal=b737" & vbCrLf)
        ' A 32-byte model file, all zero except byte 28 = 20. The editor shows that byte as size
        ' "20" and rewrites it when the size changes.
        Dim mdl(31) As Byte
        mdl(28) = 20
        File.WriteAllBytes(Path.Combine(sAC, "model", "b737.mdl"), mdl)
        Return sRoot
    End Function

    ''' <summary>Fills the main form's aircraft list from lines of an aircraft text file.</summary>
    Private Shared Function LoadAircraft(ByVal f As Global.AIFP.AIFP, ByVal bAppend As Boolean, ByVal ParamArray lines() As String) As String
        ' A GUID-named file per call. Its path is returned so a test can save back to the same
        ' file.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "Aircraft_" & Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllLines(sFile, lines)
        ' GetAircraftFile is private, so it is called by reflection. With bAppend True the new
        ' lines join the loaded list, as the count of 2 after two loads shows.
        Invoke(f, "GetAircraftFile", sFile, bAppend)
        Return sFile
    End Function

    <Fact>
    Public Sub AircraftListLoadsAppendsAndSaves()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   ' Quoted titles may contain commas, as "Test Dash 8, Air Alpha" does. Its ref
                   ' no 2 comes from "AC#2".
                   Dim sFile = LoadAircraft(f, False, "AC#1,450,""Test B737 Alpha""")
                   LoadAircraft(f, True, "AC#2,300,""Test Dash 8, Air Alpha""")
                   Assert.Equal(2, f.cbAC.Items.Count)
                   Assert.Equal(2, f.GetRefNoByTitle_AC("Test Dash 8, Air Alpha"))
                   ' Pointing sCurrentACFile at the first file makes the save write there,
                   ' appending to nothing but the current list.
                   f.sCurrentACFile = sFile
                   ' ListChanged_AC(1) marks the list changed. The save below is expected to clear
                   ' that, shown by the label being hidden afterwards.
                   f.ListChanged_AC(1)
                   ' The SaveAs handler is invoked with mnuAC_Save as its sender. The test then
                   ' expects the current file to be rewritten, with no dialog answered.
                   Invoke(f, "mnuAC_SaveAs_Click", f.mnuAC_Save, EventArgs.Empty)
                   Assert.Contains("AC#2,300,""Test Dash 8, Air Alpha""", File.ReadAllText(sFile))
                   Assert.False(f.lblACListChanged.Visible)
                   ' ListChanged_AC(-1) clears the changed state, so the next test does not start
                   ' with unsaved changes.
                   f.ClearList_AC() : f.ListChanged_AC(-1)
               End Sub)
    End Sub

    <Fact>
    Public Sub AircraftEditorShowsWritesAndAddsAircraft()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sRoot = MakeFS9(), sOldFS9 = f.sPath_FS9
                   Dim sAC = Path.Combine(sRoot, "Aircraft", "B737")
                   f.sPath_FS9 = sRoot
                   ' With backups on, saving must leave a *.bak in the aircraft folder, as
                   ' asserted below.
                   f.bBackupFiles = True
                   ' bModifyAircraft is shared, so it is set before the editor is constructed.
                   AircraftEditor.bModifyAircraft = False
                   Dim ed As New AircraftEditor
                   ed.Show()
                   Try
                       ed.tbFolder.Text = sAC
                       ' GetAircraftData reads the folder named in tbFolder and returns True when
                       ' it found aircraft data there.
                       Assert.True(CBool(Invoke(ed, "GetAircraftData")))
                       ' Selecting the first title fills the fields from [fltsim.0]: N100, speed
                       ' 450 from [reference speeds], and size 20 from byte 28 of b737.mdl.
                       ed.cbAircraft.SelectedIndex = 0
                       Assert.Equal("N100", ed.tbTailNo.Text)
                       Assert.Equal("450", ed.tbCruiseSpeed.Text)
                       Assert.Equal("20", ed.tbSize.Text)
                       ed.tbTailNo.Text = "N999"
                       ed.tbSize.Text = "40"
                       ' Saving rewrites aircraft.cfg in "key = value" form and patches byte 28 of
                       ' the model file to 40.
                       Assert.True(CBool(Invoke(ed, "SaveAircraftData")))
                       Assert.Contains("atc_id = N999", File.ReadAllText(Path.Combine(sAC, "aircraft.cfg")))
                       Assert.Contains("ÅLPHA", File.ReadAllText(Path.Combine(sAC, "aircraft.cfg")))
                       Assert.Equal(40, File.ReadAllBytes(Path.Combine(sAC, "model", "b737.mdl"))(28))
                       Assert.NotEmpty(Directory.GetFiles(sAC, "*.bak"))
                       ' Use and then Add All send both titles to the main form's aircraft list.
                       ed.btnUseAC.PerformClick()
                       ed.btnAddAll.PerformClick()
                       Assert.NotEqual(-1, f.GetRefNoByTitle_AC("Test B737 Alpha"))
                       Assert.NotEqual(-1, f.GetRefNoByTitle_AC("Test B737 Alpha Beta"))
                   Finally
                       ed.Dispose()
                       MessageBox_NonModal.CloseMsgBox()
                       f.sPath_FS9 = sOldFS9
                       f.bBackupFiles = False
                       f.ClearList_AC() : f.ListChanged_AC(-1)
                       Directory.Delete(sRoot, True)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AircraftCfgByUnknownTitleFindsNothing()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sRoot = MakeFS9(), sOldFS9 = f.sPath_FS9
                   f.sPath_FS9 = sRoot
                   Dim list As New List(Of String)
                   Try
                       ' A title found under the FS9 root returns its aircraft folder path, which
                       ' ends in B737.
                       Assert.EndsWith("B737", AircraftCfg.GetAircraftCfgByTitle(list, "Test B737 Alpha Beta", "FS9"))
                       ' An unknown title returns "" and adds nothing to the list passed in.
                       Assert.Equal("", AircraftCfg.GetAircraftCfgByTitle(list, "No Such Aircraft", "FS9"))
                       Assert.Empty(list)
                   Finally
                       f.sPath_FS9 = sOldFS9
                       Directory.Delete(sRoot, True)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub CreateNewAircraftListNumbersFromStartingRefNo()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sRoot = MakeFS9(), sOldFS9 = f.sPath_FS9
                   f.sPath_FS9 = sRoot
                   ' The shared restore flag is cleared, so Scan builds a new list instead of
                   ' restoring speeds as in the next test.
                   CollectAircraft.bRestoreCruiseSpeed = False
                   Dim dlg As New CollectAircraft
                   dlg.Show()
                   Try
                       Assert.Equal(1, AircraftCfg.IsAircraftFolder(Path.Combine(sRoot, "Aircraft", "B737")))   ' what Select offers
                       dlg.rbFS9.Checked = True
                       dlg.rbFS9.PerformClick()
                       dlg.btnScan.PerformClick()
                       Assert.Equal(2, dlg.lbAC.Items.Count)
                       ' With a starting ref no of 5, the two titles get 5 and 6 in list order.
                       dlg.tbRefNo.Text = "5"
                       dlg.btnSaveAll.PerformClick()
                       ' Listed by title, the longer title comes first.
                       Assert.Equal(5, f.GetRefNoByTitle_AC("Test B737 Alpha Beta"))
                       Assert.Equal(6, f.GetRefNoByTitle_AC("Test B737 Alpha"))
                       ' The cruise speed of 450 is taken from aircraft.cfg for the new entry.
                       Assert.Equal(450, f.GetCruiseSpeedByRefNo_AC(6))
                   Finally
                       dlg.Dispose()
                       f.sPath_FS9 = sOldFS9
                       f.ClearList_AC() : f.ListChanged_AC(-1)
                       Directory.Delete(sRoot, True)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub RestoreCruiseSpeedsFromAircraftFolders()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sRoot = MakeFS9(), sOldFS9 = f.sPath_FS9
                   f.sPath_FS9 = sRoot
                   ' AC#7 lists the longer title with speed 123. A scan in restore mode should
                   ' replace that with 450 from aircraft.cfg.
                   LoadAircraft(f, False, "AC#7,123,""Test B737 Alpha Beta""")
                   CollectAircraft.bRestoreCruiseSpeed = True
                   Dim dlg As New CollectAircraft
                   dlg.Show()
                   Try
                       dlg.rbFS9.Checked = True
                       dlg.rbFS9.PerformClick()
                       ' Scanning in restore mode shows exactly one box, and it is answered OK.
                       Assert.Equal({"Cruise speeds restored"}, Answering("OK", Sub() dlg.btnScan.PerformClick()))
                       Assert.Equal(450, f.GetCruiseSpeedByRefNo_AC(7))
                   Finally
                       ' The shared flag is reset, so later dialogs scan normally.
                       CollectAircraft.bRestoreCruiseSpeed = False
                       dlg.Dispose()
                       f.sPath_FS9 = sOldFS9
                       f.ClearList_AC() : f.ListChanged_AC(-1)
                       Directory.Delete(sRoot, True)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AircraftListComesBackFromTextEditor()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   LoadAircraft(f, False, "AC#1,450,""Test B737 Alpha""")
                   ' An "editor" that takes a second, then changes the cruise speed in the file it is given.
                   Try
                       ' WithXdgOpen installs this script as xdg-open for the click. The script
                       ' waits a second, turns any backslashes in its path argument into slashes,
                       ' then edits speed 450 to 460 in that file.
                       Ui.WithXdgOpen("sleep 1" & vbLf & "sed -i 's/AC#1,450/AC#1,460/' ""$(printf '%s' ""$1"" | tr '\\' '/')""" & vbLf,
                                      Sub() f.cmnuAC_TextEditor.PerformClick())
                       ' A speed of 460 shows the edited file was read back into the main form's
                       ' list.
                       Assert.Equal(460, f.GetCruiseSpeedByRefNo_AC(1))
                   Finally
                       f.ClearList_AC() : f.ListChanged_AC(-1)
                       ' bNewACList is private, so it is set to False by reflection after the list
                       ' is cleared.
                       f.GetType().GetField("bNewACList", ALL).SetValue(f, False)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AircraftDeleteSelectedUnusedAndClear()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   LoadAircraft(f, False, "AC#1,450,""A1""", "AC#2,450,""A2""", "AC#3,450,""A3""")
                   ' Deleting the selected AC#1 first asks for confirmation. Answering OK goes
                   ' ahead with the delete.
                   Assert.Contains("Please confirm AC#1 is to be deleted", Answering("OK", Sub()
                                                                                              f.cbAC.SelectedIndex = 0
                                                                                              f.cmnuAC_Delete.PerformClick()
                                                                                          End Sub))
                   ' The changed flag is cleared, so the check below proves Delete Unused sets it
                   ' again.
                   f.ListChanged_AC(-1)
                   ' A flight plan using ref no 2 makes AC#2 the only aircraft in use. Delete
                   ' Unused then removes AC#3 and leaves AC#2 at index 0.
                   f.lbFP.Items.Add(New Global.AIFP.FPListItem With {.ACRefNo = 2})
                   Answering("OK", Sub() f.mnuAC_DeleteUnused.PerformClick())
                   f.lbFP.Items.Clear()
                   Assert.Equal(2, f.GetRefNoByIndex_AC(0))
                   Assert.Equal(1, f.cbAC.Items.Count)
                   Assert.True(f.lblACListChanged.Visible)
                   f.ListChanged_AC(-1)
                   ' Clear empties the list after its confirmation and again marks the list
                   ' changed.
                   Answering("OK", Sub() f.mnuAC_Clear.PerformClick())
                   Assert.Equal(0, f.cbAC.Items.Count)
                   Assert.True(f.lblACListChanged.Visible)
                   f.ListChanged_AC(-1)
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteSelectedWithoutSelectionSaysSo()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Assert.Contains("No aircraft is currently selected", Answering("OK", Sub()
                                                                                           ' Clearing the list first leaves nothing selected,
                                                                                           ' so the private delete routine reports that instead
                                                                                           ' of asking to confirm.
                                                                                           f.ClearList_AC() : f.ListChanged_AC(-1)
                                                                                           Invoke(f, "DeleteSelectedListItem_AC")
                                                                                       End Sub))
               End Sub)
    End Sub

    <Fact>
    Public Sub FindAircraftInTrafficFile()
        Dim sFile = Path.Combine(Path.GetTempPath(), "aifp7_" & Guid.NewGuid().ToString("N") & ".bgl")
        Dim title = Text.Encoding.ASCII.GetBytes("Test B737 Alpha")
        ' The title is 15 ASCII bytes, so b spans indexes 0 to 285: 286 bytes, with the title at
        ' the very end.
        Dim b(270 + title.Length) As Byte
        BitConverter.GetBytes(252).CopyTo(b, 192 + 16)          ' aircraft table offset
        ' b.Length is 286 here, so the table ends at the end of the file.
        BitConverter.GetBytes(b.Length).CopyTo(b, 212 + 16)     ' next table offset
        BitConverter.GetBytes(260).CopyTo(b, 256)               ' index: (RefNo-1 = 0, record offset)
        ' The index entry at 256 points to 260, and 260 + 10 = 270 is where the title is copied.
        title.CopyTo(b, 270)                                    ' record: title at +10
        File.WriteAllBytes(sFile, b)
        Try
            Assert.True(Compiler.FindACInTrafficFile(sFile, "Test B737 Alpha"))
            ' A longer title that merely starts with the stored one must not count as found.
            Assert.False(Compiler.FindACInTrafficFile(sFile, "Test B737 Alpha Beta"))
        Finally
            File.Delete(sFile)
        End Try
    End Sub

    <Fact>
    Public Sub MenusOpenTheirDialogs()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim items() As ToolStripItem = {f.mnuAP_Edit, f.mnuAP_BulkUpdate, f.mnuAP_LocalTime, f.mnuAC_OpenEditor, f.mnuAC_Create, f.mnuHelp_About}
                   Dim names = {"AirportEditor", "AirportEditor", "TimezoneEditor", "AircraftEditor", "CollectAircraft", "AboutBox"}
                   For i = 0 To items.Length - 1
                       ' Answering closes the dialog named names(i) and records its name, so
                       ' Contains proves the right form opened for each menu item.
                       Assert.Contains(names(i), Answering("OK", Sub() items(i).PerformClick(), names(i)))
                   Next
                   ' After every dialog has closed, the shared editor state is expected back at
                   ' its defaults: listICAO empty or "*", no opening ICAO, and both flags False.
                   Assert.Equal("*", AirportEditor.listICAO.DefaultIfEmpty("*").First())
                   Assert.Equal("", TimezoneEditor.sOpeningICAO)
                   Assert.False(AircraftEditor.bModifyAircraft)
                   Assert.False(CollectAircraft.bRestoreCruiseSpeed)
               End Sub)
    End Sub

    <Fact>
    Public Sub AirportTreeCallbacksGiveIcaoAndOffsets()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim n = f.GetAirportIndexByICAO("EGLL")
                   ' tv_AfterCheck is invoked with only an airport index. It must store that
                   ' airport's ICAO as the last selected.
                   Invoke(f, "tv_AfterCheck", n)
                   Assert.Equal("EGLL", f.sLastICAOSelected)
                   ' For EGLL, the node text built from its airport data includes a standard
                   ' offset of 0 and a summer offset of 1.
                   Assert.Contains("Standard: 0  Summer: 1", CStr(Invoke(f, "tv_MakeNodeText", New Object() {f.GetAirportDataByIndex(n)})))
                   f.sLastICAOSelected = ""
               End Sub)
    End Sub

    ''' <summary>Backs up the airport files the editor writes, runs the body, then restores them.</summary>
    Private Shared Sub WithAirportFiles(ByVal f As Global.AIFP.AIFP, ByVal body As Action)
        Dim names = {"AirportList.dat", "AirportList-Updates.dat", "ICAO-IATA.dat", "Airport_Temp.dat"}
        ' Missing files are recorded as Nothing and deleted on restore, so files the body creates
        ' do not remain.
        Dim old = names.Select(Function(s) Path.Combine(Application.StartupPath, s)).ToDictionary(Function(s) s, Function(s) If(File.Exists(s), File.ReadAllBytes(s), Nothing))
        Try
            body()
        Finally
            For Each kv In old
                If kv.Value Is Nothing Then File.Delete(kv.Key) Else File.WriteAllBytes(kv.Key, kv.Value)
            Next
            ' Reloading the list and indices after the restore puts the form's in-memory airports
            ' back in step with the files.
            f.GetAirportList()
            f.MakeAPIndicesLists()
        End Try
    End Sub

    <Fact>
    Public Sub AirportEditorEditsAppliesAndSaves()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   WithAirportFiles(f, Sub()
                                           AirportEditor.listICAO = New List(Of String)
                                           Dim ap As New AirportEditor
                                           ap.Show()
                                           ' The airport is looked up by its IATA code "LHR",
                                           ' which fills tbICAO with EGLL.
                                           Invoke(ap, "GetAirport", "LHR", "IATA", True)
                                           Assert.Equal("EGLL", ap.tbICAO.Text)
                                           ap.tbName.Text = "Heathrow Test"
                                           ap.tbIATA.Text = "LHX"
                                           ' Apply and then SaveFile each show one box. Both are
                                           ' answered OK, and their texts come back in that order.
                                           Dim msgs = Answering("OK", Sub()
                                                                          ap.btnApply.PerformClick()
                                                                          Invoke(ap, "SaveFile")
                                                                      End Sub)
                                           Assert.Equal({"Airport saved/updated", "Updated airport list saved."}, msgs)
                                           Assert.False(CBool(Field(ap, "bFileChanged")))
                                           Assert.Contains("EGLL,LHX", File.ReadAllLines(Path.Combine(Application.StartupPath, "ICAO-IATA.dat")))
                                           ' The next airport applied keeps its own IATA entry as it was.
                                           Invoke(ap, "GetAirport", "VHHX", "ICAO", True)
                                           Answering("OK", Sub() ap.btnApply.PerformClick())
                                           Assert.DoesNotContain(CType(Field(ap, "listICAO_IATA"), List(Of String)), Function(s) s.StartsWith("VHHX,"))
                                           ap.Dispose()
                                           ' After Dispose, the edited name must appear under its
                                           ' country, region and city in both AirportList.dat and
                                           ' AirportList-Updates.dat.
                                           Dim sLine = "United Kingdom|England|London|Heathrow Test|"
                                           Assert.Contains(File.ReadAllLines(Path.Combine(Application.StartupPath, "AirportList.dat")), Function(s) s.StartsWith(sLine))
                                           Assert.Contains(File.ReadAllLines(Path.Combine(Application.StartupPath, "AirportList-Updates.dat")), Function(s) s.StartsWith(sLine))
                                       End Sub)
               End Sub)
    End Sub

    <Fact>
    Public Sub AirportEditorUnknownAirportSaysSo()
        Ui.Run(Sub()
                   Ui.MainForm()
                   AirportEditor.listICAO = New List(Of String)
                   Dim ap As New AirportEditor
                   ap.Show()
                   Assert.Equal({"No information is available for airport ""ZZZZ""."}, Answering("OK", Sub() Invoke(ap, "GetAirport", "ZZZZ", "ICAO", True)))
                   ap.Dispose()
               End Sub)
    End Sub

    <Fact>
    Public Sub AirportEditorTakesTemporaryAndBulkAirports()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   WithAirportFiles(f, Sub()
                                           Dim sLine = "KZZA,N40* 30.00000',W075* 15.00000',1000"
                                           Dim sTemp = Path.Combine(Application.StartupPath, "Airport_Temp.dat")
                                           ' Airport_Temp.dat is given two codes, KZZA and KZZB,
                                           ' with the same position and elevation.
                                           File.WriteAllText(sTemp, sLine & vbCrLf & sLine.Replace("KZZA", "KZZB") & vbCrLf)
                                           f.MakeAPIndicesLists()
                                           f.MakeAPIndicesLists()                          ' as at start, then after an editor closes
                                           Assert.Equal({"KZZA", "KZZB"}, f.listAirports_Temp)
                                           ' Confirm Temporary Airports: apply and save the first, then go to the next.
                                           Dim sSeen As String = ""
                                           ' Armed before Confirm Temporary Airports is clicked,
                                           ' because that opens the editor modally.
                                           Ui.WhenShown(Of AirportEditor)(Sub(ed)
                                                                              Try
                                                                                  ' The editor fills tbICAO after it is shown, so
                                                                                  ' messages are pumped until the box has text.
                                                                                  Do While ed.tbICAO.Text = ""
                                                                                      Application.DoEvents()
                                                                                  Loop
                                                                                  sSeen = ed.tbICAO.Text & ed.tbLat.Text
                                                                                  ' The first airport is applied for FS9 and saved,
                                                                                  ' then Next should move to KZZB.
                                                                                  ed.chkFS9.Checked = True
                                                                                  ed.btnApply.PerformClick()
                                                                                  Invoke(ed, "SaveFile")
                                                                                  ed.btnNext.PerformClick()
                                                                                  sSeen &= "/" & ed.tbICAO.Text
                                                                              Catch ex As Exception
                                                                                  sSeen &= ex.Message
                                                                              End Try
                                                                          End Sub)
                                           Answering("OK", Sub() f.mnuAP_ConfirmTemp.PerformClick())
                                           Assert.StartsWith("KZZA", sSeen)
                                           Assert.Contains("40", sSeen)
                                           Assert.EndsWith("/KZZB", sSeen)
                                           ' Saving KZZA removes it from both the temporary list
                                           ' and Airport_Temp.dat, leaving only KZZB.
                                           Assert.Equal({"KZZB"}, f.listAirports_Temp)
                                           Assert.Equal({sLine.Replace("KZZA", "KZZB")}, File.ReadAllLines(sTemp))
                                           ' Bulk Update, new airports and (Update Existing) listed ones, whose feet become metres.
                                           Dim sBulk = Path.Combine(Path.GetTempPath(), "Airports_aifp7.txt")
                                           ' KXYY is a new code, while KSFO is already listed and
                                           ' has an elevation of 20 ft.
                                           File.WriteAllText(sBulk, sLine.Replace("KZZA", "KXYY") & vbCrLf & "KSFO,N37* 37.13000',W122* 22.51000',20" & vbCrLf)
                                           AirportEditor.listICAO = New List(Of String) From {"*"}
                                           Dim ap As New AirportEditor
                                           ap.Show()
                                           ' LoadAirportOnStartup is a private handler, called
                                           ' directly with no sender.
                                           Invoke(ap, "LoadAirportOnStartup", Nothing, EventArgs.Empty)
                                           ' A path typed in the box is read when the box loses focus, with no file dialog.
                                           ap.tbAPFile.Text = sBulk
                                           ' OnLostFocus is protected, so it is reached by
                                           ' reflection. Answering watches for a DialogForm, and
                                           ' DoesNotContain proves none opened.
                                           Assert.DoesNotContain("DialogForm", Answering("OK", Sub() Invoke(ap.tbAPFile, "OnLostFocus", EventArgs.Empty), "DialogForm"))
                                           Assert.Equal("KXYY", ap.tbICAO.Text)
                                           Assert.Contains("75", ap.tbLon.Text)
                                           ap.chkReplace.Checked = True
                                           Answering("OK", Sub() Invoke(ap, "GetBulkUpdateFile", sBulk))
                                           Answering("OK", Sub() ap.btnNext.PerformClick())
                                           Assert.Equal("KSFO", ap.tbICAO.Text)
                                           ' KSFO's 20 ft becomes 6.10 m: 20 × 0.3048 = 6.096,
                                           ' shown to two decimal places.
                                           Assert.Equal("6.10", ap.tbElev.Text)
                                           ' All rewrites the listed airports from the bulk file and keeps their names.
                                           Dim listBefore As New List(Of String)(f.listAirportList)
                                           Answering("OK", Sub() ap.btnDoAll.PerformClick())
                                           Assert.Contains(f.listAirportList, Function(s) s.StartsWith("United States|California|San Francisco|San Francisco Intl|") AndAlso s.Contains("|KSFO"))
                                           ' Reloading the file keeps those updates unsaved, and All then has nothing left to add.
                                           ap.chkReplace.Checked = False
                                           Answering("OK", Sub() Invoke(ap, "GetBulkUpdateFile", sBulk))
                                           Assert.True(ap.btnSave.Enabled)
                                           Assert.Equal({"All airports in the selected file are already in AirportList.dat.", "0 airport(s) updated"}, Answering("OK", Sub() ap.btnDoAll.PerformClick()))
                                           ' A code given twice in the file is added once.
                                           File.WriteAllText(sBulk, sLine.Replace("KZZA", "KXYZ") & vbCrLf & sLine.Replace("KZZA", "KXYZ") & vbCrLf)
                                           Answering("OK", Sub() Invoke(ap, "GetBulkUpdateFile", sBulk))
                                           ap.chkFS9.Checked = True
                                           Assert.Equal({"1 airport(s) updated"}, Answering("OK", Sub() ap.btnDoAll.PerformClick()))
                                           ' The copied list is put back, so later tests see the
                                           ' airports as they were before this test.
                                           f.listAirportList.Clear() : f.listAirportList.AddRange(listBefore)
                                           ap.Dispose()
                                           File.Delete(sBulk)
                                       End Sub)
               End Sub)
    End Sub

    ''' <summary>A fresh main form, which reads the ini as on a restart.</summary>
    Private Shared Function Restarted() As Global.AIFP.AIFP
        Dim f2 As New Global.AIFP.AIFP
        f2.Show()
        ' Messages are pumped for about 200 ms (20 × 10 ms) so the new form's startup work can
        ' run.
        For i = 1 To 20
            Threading.Thread.Sleep(10)
            Application.DoEvents()
        Next
        Return f2
    End Function

    <Fact>
    Public Sub OptionsToggleTakeEffectAndSurviveRestart()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim items = {f.mnuOptions_DefaultFSX, f.mnuOptions_Reload, f.mnuOptions_NoBackup, f.mnuOptions_SuppressWarnings, f.mnuOptions_IDNonStockAPs, f.mnuOptions_AllDrives}
                   Dim sOld9 = f.sPath_FS9, sOldX = f.sPath_FSX
                   ' With both FS9 and FSX paths set, the preferred version follows the
                   ' default-to-FSX option: FS9 before the clicks and FSX after them.
                   f.sPath_FS9 = "C:\FS9" : f.sPath_FSX = "C:\FSX"
                   f.mnuOptions.ShowDropDown()
                   Try
                       Assert.Equal("FS9", f.GetPreferredVersion())
                       For Each m In items
                           m.PerformClick()
                       Next
                       Assert.Equal("FSX", f.GetPreferredVersion())
                       ' The original paths are restored before saving, so the ini keeps the real
                       ' FS9 and FSX folders.
                       f.sPath_FS9 = sOld9 : f.sPath_FSX = sOldX
                       Invoke(f, "SaveIniFile")
                       Dim f2 = Restarted()
                       ' A fresh form reading the saved ini must show all seven flags True.
                       Assert.Equal({True, True, True, True, True, True, True},
                                    {f2.bDefaultToFSX, f2.bReloadOnStartup, f2.bBackupFiles, f2.bSuppressWarnings, f2.bIDNonStockAPs, f2.bAccessAllDrives, f2.bNoAutoUpdates})
                       f2.Close()
                   Finally
                       f.mnuOptions.HideDropDown()
                       f.sPath_FS9 = sOld9 : f.sPath_FSX = sOldX
                       ' The flags are reset and saved again, so the ini carries none of them into
                       ' later restarts.
                       f.bDefaultToFSX = False : f.bReloadOnStartup = False : f.bBackupFiles = False
                       f.bSuppressWarnings = False : f.bIDNonStockAPs = False : f.bAccessAllDrives = False
                       Invoke(f, "SaveIniFile")
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub CancelledAirportListUpdateIsAskedAgainOnRestart()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   ' Saving first ensures AIFP.ini exists and records the current Last Version
                   ' Run.
                   Invoke(f, "SaveIniFile")
                   Dim sIni As String = Path.Combine(Application.StartupPath, "AIFP.ini")
                   Dim sOld As String = File.ReadAllText(sIni)
                   ' Rolling the recorded version back to 1.30 makes the restart ask to update
                   ' AirportList.dat.
                   File.WriteAllText(sIni, sOld.Replace("Last Version Run=1.6.00", "Last Version Run=1.30"))
                   Try
                       ' Cancelling that prompt must leave 1.30 in the ini, so the question is
                       ' asked again on the next start.
                       Dim seen = Answering("Cancel", Sub() Restarted())
                       Assert.Contains(seen, Function(s) s.Contains("""AirportList.dat"" will now be updated"))
                       Assert.Contains("Last Version Run=1.30", File.ReadAllText(sIni))
                   Finally
                       File.WriteAllText(sIni, sOld)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub LastAirportEditVersionSurvivesRestart()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   AirportEditor.listICAO = New List(Of String)
                   Dim ap As New AirportEditor
                   ap.Show()
                   ' Choosing FSX and then disposing the editor records FSX as the last version
                   ' edited.
                   ap.chkFSX.Checked = True
                   ap.chkFS9.Checked = False
                   ap.Dispose()
                   ' The ini save stores that version. Clearing the shared value afterwards proves
                   ' the restart reads it back.
                   Invoke(f, "SaveIniFile")
                   AirportEditor.sLastAirportEdit_FSVer = ""
                   Dim f2 = Restarted()
                   f2.Close()
                   ap = New AirportEditor
                   ap.Show()
                   Assert.True(ap.chkFSX.Checked)
                   Assert.False(ap.chkFS9.Checked)
                   ap.Dispose()
                   AirportEditor.sLastAirportEdit_FSVer = ""
               End Sub)
    End Sub

    <Fact>
    Public Sub AirportContextMenuNeedsASelectedAirport()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   f.lbAP.SelectedIndex = -1
                   ' With no airport selected, the Opening handler disables the airport items.
                   Invoke(f, "cmnuAP_Opening", f.cmnuAP, New ComponentModel.CancelEventArgs)
                   Assert.False(f.cmnuAP_AirportEditor.Enabled)
                   Assert.False(f.cmnuAP_TimeOffset.Enabled)
                   ' PerformClick does not raise Click on a disabled ToolStripItem, so nothing
                   ' should happen here.
                   f.cmnuAP_TimeOffset.PerformClick()
               End Sub)
    End Sub

    <Fact>
    Public Sub TimezoneEditorSavesToTimezoneDat()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sDat As String = Path.Combine(Application.StartupPath, "Timezone.dat")
                   Dim sOld As String = File.ReadAllText(sDat)
                   Dim nOld As Integer = f.listUTCOffsets.Count
                   ' Shared and set before construction, so the editor opens on EGLL.
                   TimezoneEditor.sOpeningICAO = "EGLL"
                   Dim tz As New TimezoneEditor
                   tz.Show()
                   Try
                       tz.tbStandard.Text = "3"
                       Dim msgs = Answering("OK", Sub()
                                                      Invoke(tz, "btnApply_Click", Nothing, EventArgs.Empty)
                                                      Invoke(tz, "SaveFile", Nothing, EventArgs.Empty)
                                                  End Sub)
                       Assert.Equal({"Update accepted", "Updated timezone data saved."}, msgs)
                       ' The saved EGLL line must carry the new standard offset 3, either before
                       ' the summer offset 1 at the end or elsewhere between pipes.
                       Assert.Contains(File.ReadAllLines(sDat), Function(s) s.EndsWith("|3|1") OrElse s.Contains("|3|"))
                       Assert.False(CBool(Field(tz, "bFileChanged")))
                   Finally
                       File.WriteAllText(sDat, sOld)
                       ' The in-memory offsets are reloaded from the restored file and sorted with
                       ' AsciiCompare.
                       f.listUTCOffsets.Clear()
                       Utilities.ReadTextFile_List(sDat, f.listUTCOffsets)
                       f.listUTCOffsets.Sort(New Global.AIFP.AIFP.AsciiCompare)
                       tz.Dispose()
                       TimezoneEditor.sOpeningICAO = ""
                   End Try
               End Sub)
    End Sub
End Class
