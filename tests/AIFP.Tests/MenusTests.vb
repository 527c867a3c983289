Imports System.Reflection
Imports AIFP

''' <summary>
''' Jobs of the Aircraft, Airports, Options and Help menus (and the aircraft box's and airport
''' list's context menus), through the handlers or the routines and dialog methods they call.
''' </summary>
Public Class MenusTests
    Private Const ALL As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Calls a (private) method of the program's form or dialog.</summary>
    Private Shared Function Invoke(ByVal o As Object, ByVal sName As String, ByVal ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(sName, ALL).Invoke(o, args)
    End Function

    Private Shared Function Field(ByVal o As Object, ByVal sName As String) As Object
        Return o.GetType().GetField(sName, ALL).GetValue(o)
    End Function

    ''' <summary>
    ''' Runs a body that shows modal message boxes: a timer answers each one with the button
    ''' named sAnswer (or closes it) and the texts shown are returned.
    ''' </summary>
    Private Shared Function Answering(ByVal sAnswer As String, ByVal body As Action) As List(Of String)
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each fm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If fm.GetType().Name = "MessageBoxForm" AndAlso fm.Visible Then
                                       seen.Add(CStr(Field(fm, "msgbox_text")))
                                       Dim b = fm.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Text.Replace("&", "") = sAnswer)
                                       If b IsNot Nothing Then b.PerformClick() Else fm.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            body()
        Finally
            t.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>A tiny FS9 root with one aircraft folder (two titles), as the jobs read it.</summary>
    Private Shared Function MakeFS9() As String
        Dim sRoot As String = Path.Combine(Path.GetTempPath(), "aifp7_" & Guid.NewGuid().ToString("N"))
        Dim sAC As String = Path.Combine(sRoot, "Aircraft", "B737")
        Directory.CreateDirectory(Path.Combine(sAC, "model"))
        Directory.CreateDirectory(Path.Combine(sAC, "texture"))
        File.WriteAllText(Path.Combine(sAC, "aircraft.cfg"), String.Join(vbCrLf, {
            "[fltsim.0]", "title=Test B737 Alpha", "atc_id=N100", "atc_heavy=0", "atc_airline=ALPHA",
            "atc_parking_types=GATE", "atc_parking_codes=AAA",
            "[fltsim.1]", "title=Test B737 Beta", "atc_id=N200", "atc_parking_types=GATE",
            "[general]", "atc_model=B737", "atc_type=BOEING",
            "[reference speeds]", "cruise_speed=450", ""}))
        File.WriteAllText(Path.Combine(sAC, "model", "Model.cfg"), "[models]" & vbCrLf & "normal=b737" & vbCrLf)
        Dim mdl(31) As Byte
        mdl(28) = 20
        File.WriteAllBytes(Path.Combine(sAC, "model", "b737.mdl"), mdl)
        Return sRoot
    End Function

    ''' <summary>Fills the main form's aircraft list from lines of an aircraft text file.</summary>
    Private Shared Function LoadAircraft(ByVal f As Global.AIFP.AIFP, ByVal bAppend As Boolean, ByVal ParamArray lines() As String) As String
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "Aircraft_" & Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllLines(sFile, lines)
        Invoke(f, "GetAircraftFile", sFile, bAppend)
        Return sFile
    End Function

    <Fact>
    Public Sub AircraftListLoadsAppendsAndSaves()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sFile = LoadAircraft(f, False, "AC#1,450,""Test B737 Alpha""")
                   LoadAircraft(f, True, "AC#2,300,""Test Dash 8""")
                   Assert.Equal(2, f.cbAC.Items.Count)
                   Assert.Equal(2, f.GetRefNoByTitle_AC("Test Dash 8"))
                   f.sCurrentACFile = sFile
                   Invoke(f, "mnuAC_SaveAs_Click", f.mnuAC_Save, EventArgs.Empty)
                   Assert.Contains("AC#2,300,""Test Dash 8""", File.ReadAllText(sFile))
                   f.ClearList_AC()
               End Sub)
    End Sub

    <Fact>
    Public Sub AircraftEditorShowsWritesAndAddsAircraft()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sRoot = MakeFS9(), sOldFS9 = f.sPath_FS9
                   Dim sAC = Path.Combine(sRoot, "Aircraft", "B737")
                   f.sPath_FS9 = sRoot
                   f.bBackupFiles = True
                   AircraftEditor.bModifyAircraft = False
                   Dim ed As New AircraftEditor
                   ed.Show()
                   Try
                       ed.tbFolder.Text = sAC
                       Assert.True(CBool(Invoke(ed, "GetAircraftData")))
                       ed.cbAircraft.SelectedIndex = 0
                       Assert.Equal("N100", ed.tbTailNo.Text)
                       Assert.Equal("450", ed.tbCruiseSpeed.Text)
                       Assert.Equal("20", ed.tbSize.Text)
                       ed.tbTailNo.Text = "N999"
                       ed.tbSize.Text = "40"
                       Assert.True(CBool(Invoke(ed, "SaveAircraftData")))
                       Assert.Contains("atc_id = N999", File.ReadAllText(Path.Combine(sAC, "aircraft.cfg")))
                       Assert.Equal(40, File.ReadAllBytes(Path.Combine(sAC, "model", "b737.mdl"))(28))
                       Assert.NotEmpty(Directory.GetFiles(sAC, "*.bak"))
                       ed.btnUseAC.PerformClick()
                       ed.btnAddAll.PerformClick()
                       Assert.NotEqual(-1, f.GetRefNoByTitle_AC("Test B737 Alpha"))
                       Assert.NotEqual(-1, f.GetRefNoByTitle_AC("Test B737 Beta"))
                   Finally
                       ed.Dispose()
                       MessageBox_NonModal.CloseMsgBox()
                       f.sPath_FS9 = sOldFS9
                       f.bBackupFiles = False
                       f.ClearList_AC()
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
                       Assert.EndsWith("B737", AircraftCfg.GetAircraftCfgByTitle(list, "Test B737 Beta", "FS9"))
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
                   CollectAircraft.bRestoreCruiseSpeed = False
                   Dim dlg As New CollectAircraft
                   dlg.Show()
                   Try
                       dlg.rbFS9.Checked = True
                       dlg.rbFS9.PerformClick()
                       dlg.btnScan.PerformClick()
                       Assert.Equal(2, dlg.lbAC.Items.Count)
                       dlg.tbRefNo.Text = "5"
                       dlg.btnSaveAll.PerformClick()
                       Assert.Equal(5, f.GetRefNoByTitle_AC("Test B737 Alpha"))
                       Assert.Equal(6, f.GetRefNoByTitle_AC("Test B737 Beta"))
                       Assert.Equal(450, f.GetCruiseSpeedByRefNo_AC(6))
                   Finally
                       dlg.Dispose()
                       f.sPath_FS9 = sOldFS9
                       f.ClearList_AC()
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
                   LoadAircraft(f, False, "AC#7,123,""Test B737 Beta""")
                   CollectAircraft.bRestoreCruiseSpeed = True
                   Dim dlg As New CollectAircraft
                   dlg.Show()
                   Try
                       dlg.rbFS9.Checked = True
                       dlg.rbFS9.PerformClick()
                       Assert.Equal({"Cruise speeds restored"}, Answering("OK", Sub() dlg.btnScan.PerformClick()))
                       Assert.Equal(450, f.GetCruiseSpeedByRefNo_AC(7))
                   Finally
                       dlg.Dispose()
                       f.sPath_FS9 = sOldFS9
                       f.ClearList_AC()
                       Directory.Delete(sRoot, True)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub TimezoneEditorSavesToTimezoneDat()
        Ui.Run(Sub()
                   Dim f = Ui.MainForm()
                   Dim sDat As String = Path.Combine(Application.StartupPath, "Timezone.dat")
                   Dim sOld As String = File.ReadAllText(sDat)
                   Dim nOld As Integer = f.listUTCOffsets.Count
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
                       Assert.Contains(File.ReadAllLines(sDat), Function(s) s.EndsWith("|3|1") OrElse s.Contains("|3|"))
                       Assert.False(CBool(Field(tz, "bFileChanged")))
                   Finally
                       File.WriteAllText(sDat, sOld)
                       f.listUTCOffsets.Clear()
                       Utilities.ReadTextFile_List(sDat, f.listUTCOffsets)
                       f.listUTCOffsets.Sort(New Global.AIFP.AIFP.AsciiCompare)
                       tz.Dispose()
                   End Try
               End Sub)
    End Sub
End Class
