''' <summary>
''' Checks that showing the main form loads its airport list, UTC offsets and a UTC time-zone
''' choice.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainFormLoadsShippedData()
        Ui.Run(Sub()
                   ' Only the first call shows, and so loads, the form.
                   Dim f = Ui.MainForm()
                   Assert.True(f.listAirportList.Count >= 12)
                   Assert.Contains(f.listAirportList, Function(s) s.EndsWith("|EGLL|LHR"))
                   Assert.StartsWith("[UTC]", f.cbTimeZone.Text)
                   Assert.True(f.listUTCOffsets.Count > 0)
               End Sub)
    End Sub
End Class
