Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' The jobs that reach outside hosts, run against the stand-ins in stubs/: the FS9/FSX trees, the
''' add-on scenery, xdg-open and the update server. Modal folder trees are driven by a timer.
''' </summary>
Public Class HostTests
    ''' <summary>
    ''' Resolved five folders above the test binary's folder, so it depends on the build output
    ''' layout. The FS9, FSX and Addon roots and the PATH entry used below are all built from it.
    ''' </summary>
    Private Shared ReadOnly sStubs As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "../../../../../stubs"))

    ''' <summary>Once the program's folder/airport tree is open, runs work on it, then closes it if still open.</summary>
    Private Shared Sub OnTree(ByVal work As Action(Of Global.AIFP.TreeView))
        ' Ui.WhenShown runs the callback once a TreeView form appears. OnTree must therefore be
        ' called before the step that opens the modal tree, or that tree would block with nothing
        ' driving it.
        Ui.WhenShown(Of Global.AIFP.TreeView)(Sub(tree)
                                                  ' Exceptions from work are swallowed, so a node that
                                                  ' First cannot find ends the callback quietly. The
                                                  ' test's own assertions then report the outcome.
                                                  Try
                                                      work(tree)
                                                  Catch
                                                  End Try
                                              End Sub)
    End Sub

    ''' <summary>Opens the nodes down a "/" path below the root node, then checks the last and presses the Go button.</summary>
    Private Shared Sub CheckFolder(ByVal tree As Global.AIFP.TreeView, ByVal sPath As String)
        ' Nodes(0) is taken as the root. If its text is not "/", the path cannot be walked, so
        ' nothing is checked and Go is not pressed.
        Dim tvn As TreeNode = tree.tv.Nodes(0)
        If tvn.Text <> "/" Then Exit Sub
        ' Empty parts from a leading slash or doubled slashes are dropped. For example,
        ' "/a/b/Addon" walks a, then b, then Addon.
        For Each sPart As String In sPath.Split("/"c).Where(Function(s) s <> "")
            ' Each node is expanded before its children are searched, so children added on
            ' expansion are present. First throws when a part is absent, and OnTree swallows that.
            tvn.Expand()
            tvn = tvn.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = sPart)
        Next
        ' Only the final node of the path is checked. The nodes above it are only expanded.
        tvn.Checked = True
        tree.btnGo.PerformClick()
    End Sub

    <Fact>
    Public Sub CollectAirportsFromStandInSceneryAndAddonSavesAirportList()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sList As String = Path.Combine(Application.StartupPath, "AirportList.dat")
                   ' btnSave overwrites AirportList.dat below, so its earlier text is kept here
                   ' and written back in Finally.
                   Dim sOld As String = File.ReadAllText(sList)
                   ' The main form's FS9 and FSX roots point into the fixture trees for the scan.
                   ' They are blanked again in Finally.
                   f.sPath_FS9 = sStubs & "/FS9"
                   f.sPath_FSX = sStubs & "/FSX"
                   Dim dlg As New Global.AIFP.CollectAirports
                   Try
                       dlg.Show()
                       ' The base list is unchecked, so the collected list depends on the scanned
                       ' folders. The assertions below expect exactly 9 entries.
                       dlg.chkUseBase.Checked = False
                       dlg.chkFS9.Checked = True
                       dlg.chkFSX.Checked = True
                       ' Armed before chkAddons_FSX is checked, because checking it opens the
                       ' modal folder tree where the Addon folder is picked.
                       OnTree(Sub(tree) CheckFolder(tree, sStubs & "/Addon"))
                       dlg.chkAddons_FSX.Checked = True
                       dlg.btnCollect.PerformClick()
                       Dim items = dlg.lbAirportList.Items.Cast(Of String)().ToList()
                       Assert.Equal(9, items.Count)
                       ' Each entry is one pipe-separated line. These four differ in the "*" and
                       ' "+" columns and in whether the last field is filled.
                       Assert.Contains("Malaysia|Selangor|Kuala Lumpur|Sultan Abdul Aziz Shah|N03* 07.8300'|E101* 32.9280'|27.00M|WMSA||WMKK|", items)
                       Assert.Contains("Hong Kong|-|Hong Kong|Kai Tak|N22* 18.9300'|E114* 12.1680'|5.00M|*||VHHX|", items)
                       Assert.Contains("Hong Kong|-|Hong Kong|Chek Lap Kok|N22* 18.5298'|E113* 54.9000'|9.00M||*|VHHH|HKG", items)
                       Assert.Contains("United States|Washington|Seattle|Boeing Field King Co Intl|N47* 31.8000'|W122* 18.1164'|5.00M||+|KBFI|", items)
                       dlg.btnSave.PerformClick()
                       ' Saving must write the listbox items one per line, in the same order, so
                       ' the file read back equals the captured list.
                       Assert.Equal(items, File.ReadAllLines(sList).ToList())
                   Finally
                       dlg.Dispose()
                       ' Restoring the file and clearing both paths returns the program folder and
                       ' the shared main form to their earlier state.
                       File.WriteAllText(sList, sOld)
                       f.sPath_FS9 = ""
                       f.sPath_FSX = ""
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub AirportInformationTreeOpensCountryToAirport()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sAirport As String = ""
                   ' The tree callback is armed before mnuAP_Find is clicked, because that menu
                   ' opens the tree modally.
                   OnTree(Sub(tree)
                              Dim tvn As TreeNode = tree.tv.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "United Kingdom")
                              ' "London " keeps its trailing space, because node texts are matched
                              ' exactly.
                              For Each sLevel As String In {"England", "London "}
                                  tvn.Expand()
                                  tvn = tvn.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = sLevel)
                              Next
                              tvn.Expand()
                              ' The airport read is the last child under the city node. Its text
                              ' is the airport name followed by its ICAO code in parentheses.
                              sAirport = tvn.Nodes.Cast(Of TreeNode)().Last().Text
                          End Sub)
                   f.mnuAP_Find.PerformClick()
                   ' sAirport stays "" if the callback failed, so this assertion catches both a
                   ' wrong node and a missing one.
                   Assert.StartsWith("Heathrow  (EGLL", sAirport)
               End Sub)
    End Sub

    <Fact>
    Public Sub CreateNewAircraftListFromSelectedStandInFolders()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim dlg As New Global.AIFP.CollectAircraft
                   Try
                       dlg.Show()
                       ' Armed before rbSelect is clicked, since that opens the folder tree for
                       ' choosing the aircraft folders to scan.
                       OnTree(Sub(tree) CheckFolder(tree, sStubs & "/FS9/Aircraft"))
                       dlg.rbSelect.PerformClick()
                       dlg.btnScan.PerformClick()
                       ' The three titles found under the checked Aircraft folder are expected in
                       ' exactly this order.
                       Assert.Equal({"Boeing 737-800 Stand-in Air", "Boeing 737-800 Stand-in Cargo", "Dash 8-100 Stand-in Air"}, dlg.lbAC.Items.Cast(Of String)())
                       dlg.btnSaveAll.PerformClick()
                       ' Save All moves the scanned titles into the main form's aircraft box, so
                       ' index 2 holds the third title.
                       Assert.Equal(3, f.cbAC.Items.Count)
                       Assert.Contains("Dash 8-100 Stand-in Air", f.cbAC.Items(2).ToString)
                   Finally
                       dlg.Dispose()
                       ' ClearList_AC empties the shared main form's aircraft list, so later tests
                       ' start with none.
                       f.ClearList_AC()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub UserManualGoesToXdgOpenOnPath()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   ' The log file is deleted first, so its appearance below can only come from
                   ' this click.
                   Dim sLog As String = Path.Combine(Path.GetTempPath(), "aifp-host-tests-xdg-open.log")
                   Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
                   File.Delete(sLog)
                   ' The xdg-open script in the fixture folder writes its command line to the file
                   ' named by XDG_OPEN_LOG. Putting that folder first on PATH, with Unix ":"
                   ' separators, makes it found before any system xdg-open.
                   Environment.SetEnvironmentVariable("XDG_OPEN_LOG", sLog)
                   Environment.SetEnvironmentVariable("PATH", sStubs & ":" & sPath)
                   Try
                       f.mnuHelp_Help.PerformClick()
                       ' The script runs in a separate process. The test polls up to 10 s, in 50
                       ' ms steps, for the log to appear.
                       Dim dtEnd As DateTime = DateTime.Now.AddSeconds(10)
                       While Not File.Exists(sLog) AndAlso DateTime.Now < dtEnd
                           Thread.Sleep(50)
                       End While
                       ' A further 100 ms lets the script finish writing after the file is
                       ' created, before the file is read.
                       Thread.Sleep(100)
                       Assert.Equal("xdg-open " & Application.StartupPath & "/AI Flight Planner.htm", File.ReadAllText(sLog).Trim())
                   Finally
                       ' PATH and XDG_OPEN_LOG are process-wide, so both are put back for the
                       ' tests that follow.
                       Environment.SetEnvironmentVariable("PATH", sPath)
                       Environment.SetEnvironmentVariable("XDG_OPEN_LOG", Nothing)
                       File.Delete(sLog)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub UpdateCheckAgainstStandInServerOffersNothingForSameVersion()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sRoot As String = Path.Combine(Path.GetTempPath(), "aifp-host-tests-updates")
                   Directory.CreateDirectory(Path.Combine(sRoot, "aifp"))
                   ' The update server serves files under sRoot. This .dat names version 1.6.00
                   ' and a zip, and the test expects that entry to cause no download.
                   File.WriteAllText(Path.Combine(sRoot, "aifp", "Update_" & Reflection.Assembly.GetEntryAssembly.GetName.Name & ".dat"), "1.6.00|AIFP_1.6.00.zip")
                   ' Port 0 lets the OS pick a free port, which is read back from LocalEndpoint to
                   ' build the proxy address.
                   Dim listener As New TcpListener(IPAddress.Loopback, 0)
                   listener.Start()
                   Dim server As New Thread(Sub() UpdateServer.Serve(listener, sRoot, 20))
                   ' A background thread cannot keep the test process alive if Serve never
                   ' returns.
                   server.IsBackground = True
                   server.Start()
                   Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
                   ' Every WebRequest now goes through the local listener as a proxy, so the
                   ' update check reaches it whatever host it names. The old proxy is restored in
                   ' Finally.
                   WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port)
                   Try
                       ' nServed is sampled before the check starts, so the wait below can detect
                       ' exactly one new request.
                       Dim nServed As Integer = UpdateServer.nServed
                       Dim bNoUpdates As Boolean = f.bNoAutoUpdates
                       Global.AIFP.AutoUpdate.Start()
                       Dim dtEnd As DateTime = DateTime.Now.AddSeconds(15)
                       ' Messages are pumped while waiting up to 15 s, since AutoUpdate may report
                       ' back on the UI thread.
                       While UpdateServer.nServed = nServed AndAlso DateTime.Now < dtEnd
                           Application.DoEvents()
                           Thread.Sleep(20)
                       End While
                       ' About 0.5 s more of pumping (25 × 20 ms) gives any follow-up request or
                       ' download a chance to happen before the counts are checked.
                       For i As Integer = 1 To 25
                           Application.DoEvents()
                           Thread.Sleep(20)
                       Next
                       ' One request, an unchanged auto-update setting and no zip in the program
                       ' folder together mean nothing was offered or fetched.
                       Assert.Equal(nServed + 1, UpdateServer.nServed)
                       Assert.Equal(bNoUpdates, f.bNoAutoUpdates)
                       Assert.False(File.Exists(Path.Combine(Application.StartupPath, "AIFP_1.6.00.zip")))
                   Finally
                       WebRequest.DefaultWebProxy = proxy
                       Directory.Delete(sRoot, True)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub FilePathsSplitOnSlashAsOnBackslash()
        Dim sDir As String = "", sName As String = "", sType As String = ""
        ' Paths are split at the last "/" and the last ".", as shown by
        ' "/d/x/Flightplans_Stub.txt" giving "/d/x", "Flightplans_Stub" and "txt".
        Global.AIFP.Utilities.ParseFilePath("/d/x/Flightplans_Stub.txt", sDir, sName, sType)
        Assert.Equal({"/d/x", "Flightplans_Stub", "txt"}, {sDir, sName, sType})
        ' The folder and the given "Flightplans" prefix are stripped from the file name, leaving
        ' "_Stub.txt".
        Assert.Equal("_Stub.txt", Global.AIFP.Utilities.UniquePartOfFilename("/d/x/Flightplans_Stub.txt", "Flightplans", True))
        Assert.Equal("NAMW", Global.AIFP.Utilities.GetLastElement("/fs9/Scenery/NAMW"))
    End Sub
End Class
