Imports System.Reflection

''' <summary>
''' Files menu: file sets, traffic .bgl files, compiling, the traffic-file tools and Exit.
''' </summary>
Public Class FilesTests
    Implements IDisposable
    ''' <summary>
    ''' Shared because xUnit makes a new instance of the class for each test and disposes it after
    ''' that test; every folder collected so far is deleted then.
    ''' </summary>
    Private Shared ReadOnly dirs As New List(Of String)

    ''' <summary>Deletes the temp folders the test made.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each d As String In dirs
            Directory.Delete(d, True)
        Next
        dirs.Clear()
    End Sub

    ''' <summary>A new temp folder, given with "\" separators as the program builds its paths.</summary>
    Private Shared Function NewDir() As String
        ' A GUID in the N format gives 32 hex digits without hyphens, so folders made by different
        ' tests do not clash.
        Dim d As String = Path.Combine(Path.GetTempPath(), "aifp4_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        dirs.Add(d)
        ' Where the test reads the files itself, with File.ReadAllBytes or Directory.GetFiles, it
        ' turns the separators back into "/".
        Return d.Replace("/", "\")
    End Function

    ''' <summary>Writes Flightplans/Aircraft/Airports&lt;sfx&gt;.txt; returns the flight plan path.</summary>
    Private Shared Function WriteSet(ByVal d As String, ByVal sfx As String, ByVal plans As String) As String
        File.WriteAllText(d & "\Aircraft" & sfx & ".txt", "AC#1,450,""Boeing 737-800 Test""" & vbCrLf & "AC#2,480,""Airbus A320 Test""" & vbCrLf)
        ' Four airports are written but the plans use at most three of them, and only the used
        ' ones reach the airport list and a saved airports file; VHHH is used only by the
        ' compile-again plan.
        File.WriteAllText(d & "\Airports" & sfx & ".txt", "EGLL,N51* 28.65000',W000* 27.68000',83" & vbCrLf & _
            "LFPG,N49* 00.58000',E002* 32.90000',390" & vbCrLf & "EHAM,N52* 18.50000',E004* 45.87000',-11" & vbCrLf & _
            "VHHH,N22* 18.53000',E113* 54.90000',30" & vbCrLf)
        ' The header line must survive a save, as the save test checks on the first line of the
        ' rewritten file.
        File.WriteAllText(d & "\Flightplans" & sfx & ".txt", "//FSXDAYS=FALSE" & vbCrLf & plans)
        Return d & "\Flightplans" & sfx & ".txt"
    End Function

    ''' <summary>
    ''' Two 24-hour plans of two legs each, one per aircraft, the first flying at 50%.
    ''' </summary>
    Private Const PLANS_X As String = _
        "AC#1,G-ABCD,50%,24Hr,IFR,08:00,09:10,350,F,100,LFPG,11:00,12:10,350,F,101,EGLL" & vbCrLf & _
        "AC#2,PH-XYZ,100%,24Hr,IFR,07:00,08:00,300,F,200,EGLL,10:00,11:00,300,F,201,EHAM" & vbCrLf
    ''' <summary>
    ''' A one-plan set that uses only EHAM and EGLL, loaded as an append.
    ''' </summary>
    Private Const PLANS_Z As String = _
        "AC#1,G-EFGH,100%,24Hr,IFR,13:00,14:00,300,F,300,EHAM,16:00,17:00,300,F,301,EGLL" & vbCrLf

    Private Shared Function OpenSet(ByVal f As Global.AIFP.AIFP, ByVal d As String) As String
        ' Loads in place of the current lists, not as an append.
        Dim sPath As String = WriteSet(d, "_x", PLANS_X)
        f.GetDataFromFile(sPath, False, "", "", True)
        Return sPath
    End Function

    Private Shared Function PlanLines(ByVal f As Global.AIFP.AIFP) As List(Of String)
        ' Each plan is rendered as the line the program writes to a file, so lists can be compared
        ' line by line after a save or a compile round trip.
        Return f.lbFP.Items.Cast(Of Global.AIFP.FPListItem)().Select(Function(fp) f.ListItemToFileLine_FP(fp, True, True)).ToList()
    End Function

    ''' <summary>
    ''' Runs body while a timer on the UI thread closes each modal window it finds, after handing
    ''' it to drive (which may act on it instead); returns the texts of the message boxes closed.
    ''' </summary>
    Private Shared Function WithDialogs(ByVal body As Action, Optional ByVal drive As Func(Of Form, Boolean) = Nothing) As List(Of String)
        ' A Tick event means the Windows Forms timer, whose ticks run on the UI thread's message
        ' loop; that loop keeps running inside ShowDialog and message boxes, so the handler
        ' reaches a modal window while body is still blocked in it.
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               ' The open forms are copied first because closing one changes
                               ' Application.OpenForms during the loop.
                               For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If Not frm.Modal OrElse Not frm.Visible Then Continue For
                                   ' A form with a private msgbox_text field is taken for a
                                   ' message box: its text is recorded and it is always closed;
                                   ' any other modal form goes to drive and is closed unless drive
                                   ' returns True.
                                   Dim fi As FieldInfo = frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   If fi IsNot Nothing Then seen.Add(CStr(fi.GetValue(frm)))
                                   If fi IsNot Nothing OrElse drive Is Nothing OrElse Not drive(frm) Then frm.Close()
                               Next
                           End Sub
        ' Started before body, because body's first modal window blocks this thread until a tick
        ' closes it; the Finally stops the timer even when body throws.
        t.Start()
        Try
            body()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function

    <Fact>
    Public Sub OpenFileSetFillsTheListsAndAppendAddsASecondSet()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim d As String = NewDir()
                   ' The first load replaces the lists: 2 plans, 2 aircraft and the 3 airports the
                   ' plans use.
                   Assert.True(f.GetDataFromFile(WriteSet(d, "_x", PLANS_X), False, "", "", True))
                   Assert.Equal(2, f.lbFP.Items.Count)
                   Assert.Equal(2, f.cbAC.Items.Count)
                   Assert.Equal(3, f.lbAP.Items.Count)
                   ' True appends: the one _z plan is added after the two, and LFPG stays in the
                   ' airport list after the second set comes in.
                   Assert.True(f.GetDataFromFile(WriteSet(d, "_z", PLANS_Z), True, "", "", True))
                   Assert.Equal(3, f.lbFP.Items.Count)
                   Assert.Contains("G-EFGH", PlanLines(f)(2))
                   Assert.NotEqual(-1, f.GetListIndexByICAO_AP("LFPG"))   ' used only by the first set
                   Ui.ClearLists(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub ReloadLastFileFromTheMenu()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   OpenSet(f, NewDir())
                   Ui.ClearLists(f)
                   ' Reload reads the last opened file again, here the _x set, after the lists
                   ' were emptied.
                   f.mnuFile_Reload.PerformClick()
                   Assert.Equal(2, f.lbFP.Items.Count)
                   Assert.Equal(2, f.cbAC.Items.Count)
                   Ui.ClearLists(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub ReloadWithoutCompanionAircraftFileLoadsNothing()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim d As String = NewDir()
                   Dim sPath As String = WriteSet(d, "_x", PLANS_X)
                   ' With the set's aircraft file gone the load brings in no plans at all rather
                   ' than a partial set.
                   File.Delete(d & "\Aircraft_x.txt")
                   f.GetDataFromFile(sPath, False, "", "", True)
                   Assert.Equal(0, f.lbFP.Items.Count)
                   Ui.ClearLists(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveFileSetWritesTheThreeFilesWithBackups()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim d As String = NewDir()
                   OpenSet(f, d)
                   Ui.WithXdgOpen("true" & vbLf, Sub() f.cmnuAC_TextEditor.PerformClick())  ' a new aircraft list, unedited
                   ' Marks both lists as changed; their changed labels are checked to be hidden
                   ' again once the save is done.
                   f.ListChanged_FP(1)
                   f.ListChanged_AC(1)
                   f.bBackupFiles = True
                   Try
                       ' Opening and closing the File menu lets it set its items' enabled state,
                       ' the same step by which Save is found disabled after the save below.
                       f.mnuFile.ShowDropDown()
                       f.mnuFile.HideDropDown()
                       f.mnuFile_Save.PerformClick()
                   Finally
                       f.bBackupFiles = False
                   End Try
                   ' With backups on, each of the three files gets a .bak copy beside it when it
                   ' is written over.
                   Assert.True(File.Exists(d & "\Flightplans_x.bak"))
                   Assert.True(File.Exists(d & "\Aircraft_x.bak"))
                   Assert.True(File.Exists(d & "\Airports_x.bak"))
                   Dim lines = File.ReadAllLines(d & "\Flightplans_x.txt")
                   ' The rewritten file keeps the header line and the first plan as it was loaded,
                   ' with times in hours and minutes.
                   Assert.Equal("//FSXDAYS=FALSE", lines(0))
                   Assert.StartsWith("AC#1,G-ABCD,50%,24Hr,IFR,08:00,09:10,350,F,100,LFPG", lines(1))
                   Assert.False(f.lblListChanged_FP.Visible)
                   Assert.False(f.lblACListChanged.Visible)
                   f.mnuFile.ShowDropDown()
                   f.mnuFile.HideDropDown()
                   Assert.False(f.mnuFile_Save.Enabled)
                   Ui.ClearLists(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsUnderANewNameMakesNoBackupsWhenTheyAreOff()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim d As String = NewDir()
                   OpenSet(f, d)
                   f.bBackupFiles = False
                   ' Saving under a new name derives the other two names from it, Flightplans_new
                   ' giving Aircraft_new and Airports_new; the plan file holds the header and two
                   ' plans, the airports file only the three airports in use.
                   Assert.True(f.SaveToFile(d & "\Flightplans_new.txt", Nothing, Nothing, False))
                   Assert.Equal(3, File.ReadAllLines(d & "\Flightplans_new.txt").Length)
                   Assert.Equal(2, File.ReadAllLines(d & "\Aircraft_new.txt").Length)
                   Assert.Equal(3, File.ReadAllLines(d & "\Airports_new.txt").Length)
                   Assert.Empty(Directory.GetFiles(d.Replace("\", "/"), "*.bak"))
                   ' The new name becomes the current plan file name.
                   Assert.Equal(d & "\Flightplans_new.txt", f.sCurrentFPFile)
                   Dim bSaved As Boolean = True
                   ' An empty path brings up a save dialog; WithDialogs closes it, which cancels
                   ' it, so SaveToFile returns False.
                   WithDialogs(Sub() bSaved = f.SaveToFile("", Nothing, Nothing, False))   ' the save dialog cancelled
                   Assert.False(bSaved)
                   Ui.ClearLists(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub CompiledTrafficFilesDecompileToTheSameListsAndAppend()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim d As String = NewDir()
                   OpenSet(f, d)
                   Dim before As List(Of String) = PlanLines(f)
                   Dim titles = f.cbAC.Items.Cast(Of Global.AIFP.ACListItem)().Select(Function(a) a.Title & "/" & a.Cruise).ToList()
                   Dim fps = f.lbFP.Items.Cast(Of Global.AIFP.FPListItem)().ToList()
                   Dim aps = f.lbAP.Items.Cast(Of Global.AIFP.APListItem)().ToList()
                   Dim acs = f.cbAC.Items.Cast(Of Global.AIFP.ACListItem)().ToList()
                   ' The same lists are compiled once in the FS9 form (False) and once in the FSX
                   ' form (True).
                   Assert.True(Global.AIFP.Compiler.CompileTrafficFile(d & "\Traffic_9.bgl", fps, aps, acs, False))
                   Assert.True(Global.AIFP.Compiler.CompileTrafficFile(d & "\Traffic_X.bgl", fps, aps, acs, True))
                   Ui.ClearLists(f)
                   Assert.True(f.GetDataFromFile(d & "\Traffic_9.bgl", False, "", "", True))
                   Assert.Equal(before, PlanLines(f))
                   Assert.Equal(titles, f.cbAC.Items.Cast(Of Global.AIFP.ACListItem)().Select(Function(a) a.Title & "/" & a.Cruise).ToList())
                   Assert.Equal(3, f.lbAP.Items.Count)
                   Assert.Equal("G-ABCD", CType(f.lbFP.Items(0), Global.AIFP.FPListItem).ACReg)
                   ' Appending the FSX file adds a second copy of every plan, and bFSX is left
                   ' True by the format of the last file read.
                   Assert.True(f.GetDataFromFile(d & "\Traffic_X.bgl", True, "", "", True))
                   Assert.True(Global.AIFP.Compiler.bFSX)
                   Assert.Equal(before.Concat(before).ToList(), PlanLines(f))
                   Ui.ClearLists(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub CompileAbortedInTheSectorTableKeepsTheOldTrafficFile()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim d As String = NewDir()
                   ' Long legs between London and Hong Kong give a sector table that takes a while.
                   Dim sPlans As String = ""
                   For i As Integer = 10 To 99
                       ' Ninety plans, i from 10 to 99, each with a leg to VHHH and a leg on to
                       ' EGLL; the departure minute is i Mod 60, so i = 75 leaves at 00:15.
                       sPlans &= "AC#1,G-AB" & i & ",100%,24Hr,IFR,00:" & i Mod 60 & ",12:00,350,F," & i & ",VHHH,13:00,23:00,350,F," & i & ",EGLL" & vbCrLf
                   Next
                   f.GetDataFromFile(WriteSet(d, "_a", sPlans), False, "", "", True)
                   Dim fps = f.lbFP.Items.Cast(Of Global.AIFP.FPListItem)().ToList()
                   Dim aps = f.lbAP.Items.Cast(Of Global.AIFP.APListItem)().ToList()
                   Dim acs = f.cbAC.Items.Cast(Of Global.AIFP.ACListItem)().ToList()
                   ' A first, uninterrupted compile writes the file whose bytes must survive the
                   ' aborted one.
                   Assert.True(Global.AIFP.Compiler.CompileTrafficFile(d & "\Traffic_a.bgl", fps, aps, acs, False))
                   Dim before() As Byte = File.ReadAllBytes(d.Replace("\", "/") & "/Traffic_a.bgl")
                   ' A thread stands in for the Abort button, pressed while the sector crossing table is built.
                   Dim phase As FieldInfo = GetType(Global.AIFP.ProgressBar).GetField("sPBInform_2", BindingFlags.NonPublic Or BindingFlags.Static)
                   ' Cleared so a phase text left from an earlier compile cannot set the abort
                   ' flag before this compile reaches that phase.
                   phase.SetValue(Nothing, "")
                   Dim running As New Threading.ManualResetEventSlim(False)
                   Dim done As New Threading.ManualResetEventSlim(False)
                   Dim abort As New Threading.Thread(Sub()
                                                         While Not done.IsSet
                                                             ' The thread sets the form's abort flag only once
                                                             ' the progress text names the sector table phase,
                                                             ' and keeps polling until the compile is over.
                                                             If CStr(phase.GetValue(Nothing)) = "Building Sector Crossing Table" Then f.bAbort = True
                                                             running.Set()
                                                         End While
                                                     End Sub)
                   abort.Start()
                   ' Waiting for the first pass of the loop makes sure the thread is running
                   ' before the compile starts.
                   running.Wait()
                   Dim bCompiled As Boolean
                   Try
                       bCompiled = Global.AIFP.Compiler.CompileTrafficFile(d & "\Traffic_a.bgl", fps, aps, acs, False)
                   Finally
                       ' Done is set and the thread joined even if the compile throws, so the
                       ' thread never outlives the test.
                       done.Set()
                       abort.Join()
                   End Try
                   Assert.False(bCompiled)
                   ' The aborted compile returns False and the file on disk still holds the first
                   ' compile's bytes.
                   Assert.Equal(before, File.ReadAllBytes(d.Replace("\", "/") & "/Traffic_a.bgl"))
                   ' The abort flag and the progress windows are reset so later compiles run
                   ' normally.
                   f.bAbort = False
                   Global.AIFP.ProgressBar.CloseProgressBars()
                   Ui.ClearLists(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub DecompileStopsWithFailureOnAnUnknownSection()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim d As String = NewDir()
                   OpenSet(f, d)
                   Dim fps = f.lbFP.Items.Cast(Of Global.AIFP.FPListItem)().ToList()
                   Dim aps = f.lbAP.Items.Cast(Of Global.AIFP.APListItem)().ToList()
                   Dim acs = f.cbAC.Items.Cast(Of Global.AIFP.ACListItem)().ToList()
                   Dim sBgl As String = d & "\Traffic_bad.bgl"
                   Assert.True(Global.AIFP.Compiler.CompileTrafficFile(sBgl, fps, aps, acs, False))
                   Dim b() As Byte = File.ReadAllBytes(sBgl.Replace("\", "/"))
                   b(232 + 12) = 9     ' last index record (the sector table): an unknown data ID
                   File.WriteAllBytes(sBgl.Replace("\", "/"), b)
                   Dim ok As Boolean = True
                   Dim seen = WithDialogs(Sub() ok = Global.AIFP.Compiler.DecompileTrafficBGL(sBgl, New List(Of Global.AIFP.APListItem), _
                                                          New List(Of Global.AIFP.ACListItem), New List(Of Global.AIFP.FPListItem)))
                   Assert.False(ok)
                   Assert.Contains("Unexpected data found in file", seen)
                   Ui.ClearLists(f)
               End Sub)
    End Sub

    ''' <summary>Fills the compile dialog once (target file, FS9/FSX) and presses Compile.</summary>
    Private Shared Function CompileDriver(ByVal sFile As String, ByVal bFSX As Boolean) As Func(Of Form, Boolean)
        ' Captured by the returned function, so the dialog is filled and Compile pressed on the
        ' first tick only; later ticks return True and so leave the dialog open while the compile
        ' runs.
        Dim bDone As Boolean = False
        Return Function(frm As Form)
                   Dim dlg = TryCast(frm, Global.AIFP.CompileDialog)
                   ' Any other modal window that is not a message box is left for WithDialogs to
                   ' close.
                   If dlg Is Nothing Then Return False
                   If bDone Then Return True
                   bDone = True
                   dlg.tbFile.Text = sFile
                   dlg.rbFS9.Checked = Not bFSX
                   dlg.rbFSX.Checked = bFSX
                   ' Clicked after this tick, so the tick that follows can close the message boxes.
                   dlg.BeginInvoke(New Action(Sub() dlg.btnCompile.PerformClick()))
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub CompileFromTheMenuWritesATrafficFileWithTheDummyAirport()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim d As String = NewDir()
                   OpenSet(f, d)
                   ' Points the compile dialog's remembered folder at this test's own folder.
                   Global.AIFP.CompileDialog.sLastCompile_Dir = d
                   Dim seen = WithDialogs(Sub() f.mnuFile_Compile.PerformClick(), CompileDriver(d & "\Traffic_c.bgl", True))
                   Assert.Contains("Compile successful", seen)
                   Dim b() As Byte = File.ReadAllBytes(d.Replace("\", "/") & "/Traffic_c.bgl")
                   Assert.Equal(4, BitConverter.ToInt32(b, 172))    ' 3 airports and the dummy
                   Assert.Equal(5, BitConverter.ToInt32(b, 212 + 12)) ' FSX flight plans
                   ' A normal compile leaves the raw-compile flag off.
                   Assert.False(f.bCompileRaw)
                   Ui.ClearLists(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub CompileRawLeavesOutTheDummyAirportAndKeepsCruiseSpeeds()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim d As String = NewDir()
                   OpenSet(f, d)
                   Global.AIFP.CompileDialog.sLastCompile_Dir = d
                   Try
                       ' The raw compile item runs with bCompileRaw set; the flag is reset
                       ' afterwards so later tests compile normally.
                       WithDialogs(Sub() f.mnuFile_CompileRaw.PerformClick(), CompileDriver(d & "\Traffic_r.bgl", False))
                   Finally
                       f.bCompileRaw = False
                   End Try
                   Dim b() As Byte = File.ReadAllBytes(d.Replace("\", "/") & "/Traffic_r.bgl")
                   ' Three airports here against four in the normal compile: no dummy airport is
                   ' added.
                   Assert.Equal(3, BitConverter.ToInt32(b, 172))
                   Dim acs As New List(Of Global.AIFP.ACListItem)
                   Assert.True(Global.AIFP.Compiler.DecompileTrafficBGL(d & "\Traffic_r.bgl", New List(Of Global.AIFP.APListItem), acs, New List(Of Global.AIFP.FPListItem)))
                   Assert.Equal({450, 480}, acs.Select(Function(a) CInt(a.Cruise)).ToArray())
                   Ui.ClearLists(f)
               End Sub)
    End Sub

    <Fact>
    Public Sub CompileAgainRepeatsTheLastCompileAndReportsNonStockAirports()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim d As String = NewDir()
                   ' A weekly plan whose return leg leaves VHHH on day 0 and arrives on day 1,
                   ' crossing midnight.
                   f.GetDataFromFile(WriteSet(d, "_h", "AC#1,G-HKHK,100%,WEEK,IFR,0/01:00,0/13:00,350,F,500,VHHH,0/15:00,1/03:00,350,F,501,EGLL" & vbCrLf), False, "", "", True)
                   ' Compile Again uses these remembered target, format and folder directly, with
                   ' no compile dialog to fill.
                   Global.AIFP.CompileDialog.sLastCompile_FPPath = d & "\Traffic_h.bgl"
                   Global.AIFP.CompileDialog.sLastCompile_FSVer = "FS9"
                   Global.AIFP.CompileDialog.sLastCompile_Dir = d
                   ' Asks for the list of airports that are not stock FS9 airports, which comes up
                   ' as a message box after the compile.
                   f.bIDNonStockAPs = True
                   f.bSuppressWarnings = True
                   Dim seen As List(Of String)
                   Try
                       seen = WithDialogs(Sub() f.mnuFile_CompileAgain.PerformClick())
                   Finally
                       f.bIDNonStockAPs = False
                       f.bSuppressWarnings = False
                   End Try
                   Assert.Contains("Compile successful", seen)
                   Assert.Contains(seen, Function(s) s.StartsWith("Airports that are not stock FS9 airports:VHHH" & vbCrLf) AndAlso Not s.Contains("EGLL"))
                   Dim b() As Byte = File.ReadAllBytes(d.Replace("\", "/") & "/Traffic_h.bgl")
                   Assert.Equal(3, BitConverter.ToInt32(b, 212 + 12))  ' FS9 flight plans
                   Ui.ClearLists(f)
               End Sub)
    End Sub

    ''' <summary>Runs a traffic-file tool with sFile chosen in its folder tree; returns the report text.</summary>
    Private Shared Function RunTool(ByVal item As ToolStripMenuItem, ByVal sFile As String, ByVal bDestOK As Boolean) As String
        WithDialogs(Sub() item.PerformClick(), Function(frm As Form)
                                                   ' The folder tree is handled by adding the file to
                                                   ' its shared selection list and closing it, and True
                                                   ' tells WithDialogs not to close it again.
                                                   If TypeOf frm Is Global.AIFP.TreeView Then
                                                       Global.AIFP.TreeView.listSelected.Add(sFile)
                                                       frm.Close()
                                                       Return True
                                                   ElseIf bDestOK AndAlso frm.GetType().Name = "DialogForm" Then   ' the folder browser
                                                       ' Setting DialogResult on a modal form closes it
                                                       ' with that result, so the destination browser
                                                       ' reports OK; with bDestOK False it is closed by
                                                       ' WithDialogs instead, which cancels it.
                                                       frm.DialogResult = DialogResult.OK
                                                       Return True
                                                   End If
                                                   Return False
                                               End Function)
        ' The report window is not modal, so a few message-loop passes give it time to appear
        ' before it is looked for.
        For i As Integer = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
        ' The last Report opened is the one this tool just made; with none, for example after a
        ' cancelled destination, the result is empty.
        Dim rep = Application.OpenForms.OfType(Of Global.AIFP.Report)().LastOrDefault()
        If rep Is Nothing Then Return ""
        Dim sText As String = rep.tbReport.Text
        rep.Close()
        Return sText
    End Function

    Private Shared Function CompileSet(ByVal f As Global.AIFP.AIFP, ByVal d As String, ByVal sFile As String) As String
        OpenSet(f, d)
        ' Compiled as FS9, then the lists are emptied so each tool starts with nothing loaded.
        Global.AIFP.Compiler.CompileTrafficFile(d & "\" & sFile, f.lbFP.Items.Cast(Of Global.AIFP.FPListItem)().ToList(), _
            f.lbAP.Items.Cast(Of Global.AIFP.APListItem)().ToList(), f.cbAC.Items.Cast(Of Global.AIFP.ACListItem)().ToList(), False)
        Ui.ClearLists(f)
        Return d & "\" & sFile
    End Function

    <Fact>
    Public Sub ValidateTrafficFilesReportsTheChosenFile()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sBgl As String = CompileSet(f, NewDir(), "Traffic_v.bgl")
                   Dim sReport As String = RunTool(f.mnuFile_ValidateFiles, sBgl, False)
                   Assert.Contains("were validated:", sReport)
                   Assert.Contains("Traffic_v.bgl", sReport)
                   ' Validating does not load the file's airports into the form's lists.
                   Assert.Equal(0, f.lbAP.Items.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub FindFS9TrafficFilesListsTheChosenFile()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sBgl As String = CompileSet(f, NewDir(), "Traffic_f.bgl")
                   Dim sReport As String = RunTool(f.mnuFile_FindFS9Files, sBgl, False)
                   Assert.Contains("were found:", sReport)
                   ' The report names the chosen file by its full path.
                   Assert.Contains(sBgl, sReport)
               End Sub)
    End Sub

    <Fact>
    Public Sub ConvertWritesAnFSXFileInTheDestinationFolder()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sBgl As String = CompileSet(f, NewDir(), "Traffic_k.bgl")
                   Dim sOut As String = NewDir()
                   ' With the browser answered OK, the converted file lands in this folder, named
                   ' after the input with _FSX added.
                   f.sLastTfcFileDir = sOut
                   Dim sReport As String = RunTool(f.mnuFile_ConvertTraffic, sBgl, True)
                   Assert.Contains("Traffic_k_FSX.bgl", sReport)
                   Dim fps As New List(Of Global.AIFP.FPListItem)
                   Assert.True(Global.AIFP.Compiler.DecompileTrafficBGL(sOut & "\Traffic_k_FSX.bgl", New List(Of Global.AIFP.APListItem), New List(Of Global.AIFP.ACListItem), fps))
                   Assert.True(Global.AIFP.Compiler.bFSX)
                   ' The converted file reads back as FSX with both plans.
                   Assert.Equal(2, fps.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub CancellingConvertDestinationLeavesOnlyTheJob()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim d As String = NewDir()
                   Dim sBgl As String = CompileSet(f, d, "Traffic_n.bgl")
                   f.sLastTfcFileDir = d
                   ' Closing the destination browser cancels the conversion: no report, no output
                   ' file, and the main window still shown.
                   Assert.Equal("", RunTool(f.mnuFile_ConvertTraffic, sBgl, False))
                   Assert.False(File.Exists(d & "\Traffic_n_FSX.bgl"))
                   Assert.True(f.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub ConvertWithNothingChosenAfterAnEarlierRunAsksForNoDestination()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sBgl As String = CompileSet(f, NewDir(), "Traffic_e.bgl")
                   ' A first tool run, with the file chosen in the tree.
                   RunTool(f.mnuFile_FindFS9Files, sBgl, False)
                   Dim forms As New List(Of String)
                   ' This drive only records each modal window's type and lets WithDialogs close
                   ' it, so nothing is chosen in the tree; the only window seen is the tree, with
                   ' no destination browser after it.
                   WithDialogs(Sub() f.mnuFile_ConvertTraffic.PerformClick(), Function(frm As Form)
                                                                                 forms.Add(frm.GetType().Name)
                                                                                 Return False
                                                                             End Function)
                   Assert.Equal({"TreeView"}, forms.ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub ExitAsksAboutChangesThenClosesAndWritesTheIniFile()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sIni As String = Path.Combine(Application.StartupPath, "AIFP.ini")
                   ' A changed plan list makes Exit ask first; closing that question cancels the
                   ' exit, so the form is not disposed.
                   f.ListChanged_FP(1)
                   Dim seen = WithDialogs(Sub() f.mnuFile_Exit.PerformClick())
                   Assert.Contains(seen, Function(s) s.Contains("has been changed"))
                   Assert.False(f.IsDisposed)
                   ' With the change mark cleared Exit closes at once; the ini file is deleted
                   ' first so its presence afterwards shows Exit wrote it, including the
                   ' Consolidate setting just turned on.
                   f.ListChanged_FP(-1)
                   f.chkConsolidate.Checked = True
                   File.Delete(sIni)
                   f.mnuFile_Exit.PerformClick()
                   Assert.True(f.IsDisposed)
                   Assert.Contains("Consolidate Weekly FPs=True", File.ReadAllLines(sIni))
               End Sub)
    End Sub
End Class
