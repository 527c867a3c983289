' Shows a progress window that polls its caller. A 500 ms timer copies the caller's nPBSize,
' nPBPosition and strPBInform into the bar and the label, and a negative nPBSize closes the form.
' The abort button only sets the caller's fAbort flag, which Load clears, and the caller has to
' read it to stop.
Namespace WindowsApplication1
Public Class Progress_Bar
    Public myCaller As FlightPlanner
    Private tmrPB As New Timer

    Private Sub Progress_Bar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddHandler tmrPB.Tick, AddressOf UpdateProgressBar
        ' For the "GETAIRPORTS" owner, the window is moved down to 70% of the caller's height.
        If UCase(myCaller.strPBOwner) = "GETAIRPORTS" Then Me.Top = CInt(myCaller.Top + (myCaller.Bottom - myCaller.Top) * 0.7)
        tmrPB.Interval = 500 : tmrPB.Start() : pbPB.Minimum = 0 : pbPB.Value = 0
        lblInform.Text = myCaller.strPBInform : myCaller.fAbort = False
    End Sub

    Public Sub UpdateProgressBar(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The position is capped at the size; a size of 0 sets Maximum to 0 and leaves Value
        ' unchanged.
        If myCaller.nPBSize >= 0 Then pbPB.Maximum = myCaller.nPBSize
        If myCaller.nPBSize > 0 Then
            If myCaller.nPBPosition > myCaller.nPBSize Then
                pbPB.Value = myCaller.nPBSize
            Else
                pbPB.Value = myCaller.nPBPosition
            End If
        ElseIf myCaller.nPBSize < 0 Then
            tmrPB.Stop()
            Me.Close()
        End If
        lblInform.Text = myCaller.strPBInform
    End Sub

    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        myCaller.fAbort = True
    End Sub

    Private Sub Progress_Bar_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        tmrPB.Stop()
        tmrPB.Dispose()
    End Sub
End Class
End Namespace
