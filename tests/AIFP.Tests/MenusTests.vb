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
