Imports System.Collections.Concurrent
Imports System.Threading

''' <summary>
''' Runs test bodies on one UI thread, where the program's default form instance (My.Forms.AIFP)
''' lives, and opens that main form once with the shipped data files.
''' </summary>
Friend Module Ui
    Private ReadOnly queue As New BlockingCollection(Of Action)
    Private uiThread As Thread

    Public Sub Run(ByVal work As Action)
        If uiThread Is Nothing Then
            uiThread = New Thread(Sub()
                                      For Each a As Action In queue.GetConsumingEnumerable()
                                          a()
                                      Next
                                  End Sub)
            uiThread.IsBackground = True
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.Start()
        End If
        Dim err As Exception = Nothing
        Dim done As New ManualResetEventSlim
        queue.Add(Sub()
                      Try
                          work()
                      Catch ex As Exception
                          err = ex
                      Finally
                          done.Set()
                      End Try
                  End Sub)
        ' A body that never returns (an endless loop on the UI thread) fails rather than hangs the run.
        If Not done.Wait(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("The UI thread did not finish the test body.")
        If err IsNot Nothing Then Throw New Exception(err.ToString, err)
    End Sub

    ''' <summary>Once a (modal) form of type T is shown, runs work on it from a UI timer, then closes it if still open.</summary>
    Public Sub WhenShown(Of T As Form)(Optional ByVal work As Action(Of T) = Nothing)
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                 If frm Is Nothing OrElse Not frm.Visible Then Exit Sub
                                 tmr.Stop()
                                 If work IsNot Nothing Then work(frm)
                                 If frm.Visible Then frm.Close()
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>Runs body with an xdg-open made of the given shell lines first on PATH.</summary>
    Public Sub WithXdgOpen(ByVal sScript As String, ByVal body As Action)
        Dim sBin As String = Path.Combine(Path.GetTempPath(), "aifp-bin-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sBin)
        File.WriteAllText(Path.Combine(sBin, "xdg-open"), "#!/bin/sh" & vbLf & sScript)
        Process.Start("chmod", "+x """ & Path.Combine(sBin, "xdg-open") & """").WaitForExit()
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", sBin & ":" & sPath)
        Try
            body()
        Finally
            Environment.SetEnvironmentVariable("PATH", sPath)
            Directory.Delete(sBin, True)
        End Try
    End Sub

    ''' <summary>Leaves the shared main form with empty, unchanged flight-plan, airport and aircraft lists.</summary>
    Public Sub ClearLists(ByVal f As Global.AIFP.AIFP)
        f.lbFP.Items.Clear()
        f.lbAP.Items.Clear()
        f.ClearList_AC()
        f.ListChanged_FP(-1)
        f.ListChanged_AC(-1)
    End Sub

    ''' <summary>The program's main form, shown (and so loaded) on first use.</summary>
    Public Function MainForm() As Global.AIFP.AIFP
        Dim f As Global.AIFP.AIFP = Global.My.MyProject.Forms.AIFP
        If Not f.Visible Then
            File.WriteAllText(Path.Combine(Application.StartupPath, "AIFP.ini"), _
                "Last Version Run=1.6.00" & vbCrLf & "No Automatic Updates=True" & vbCrLf)
            f.Show()
        End If
        Application.DoEvents()
        Return f
    End Function
End Module
