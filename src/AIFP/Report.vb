' Shows a text report in a window with a title bar, a heading label and a body box. ShowReport
' appends notes on missing aircraft and airports, trims the title and body, and passes the three
' strings through the Tag of a 10 ms timer. OpenReport then builds and shows a new window from
' them, which lays itself out on load and on resize and disposes itself when closed.
Namespace AIFP
Public Class Report
    Private Shared frmReport As Report = Nothing
    Private Shared sTitle_Bar As String = ""
    Private Shared sTitle_Report As String = ""
    Private Shared sReport As String = ""
    Private Shared tmrReport As Timer

    Public Shared Sub ShowReport(ByRef sMsg As String, ByRef sTitle As String, ByRef sTitleBar As String, _
                                 ByRef listMissingACs As List(Of Int32), ByRef listMissingAPs As List(Of String), _
                                 ByRef sAP As String)

        sTitle_Bar = sTitleBar
        sTitle_Report = sTitle
        ' vbNewLine is the two-character CR LF pair, so each pass strips one trailing line break.
        While sTitle_Report.EndsWith(vbNewLine)
            sTitle_Report = sTitle_Report.Substring(0, sTitle_Report.Length - 2)
        End While
        ' sMsg is ByRef, so the appended text also changes the caller's string.
        If listMissingACs IsNot Nothing AndAlso listMissingACs.Count > 0 Then
            sMsg &= vbNewLine & "The following aircraft required for the flight plans are not in the Aircraft List: " & _
                                 UniqueListMsg(listMissingACs, True)
        End If
        If listMissingAPs IsNot Nothing AndAlso listMissingAPs.Count > 0 Then
            sMsg &= vbNewLine & "The following airport(s): " & UniqueListMsg(listMissingAPs, False) & _
                                " are not in ""AirportList.dat"".  " & sAP
        End If
        ' Remove leading newlines
        sReport = sMsg
        While sReport.StartsWith(vbNewLine)
            sReport = sReport.Substring(2)
        End While
        tmrReport = New Timer
        AddHandler tmrReport.Tick, AddressOf OpenReport
        ' The strings travel with the timer, so OpenReport reads them from the Tag rather than the
        ' shared fields.
        tmrReport.Tag = New String() {sTitle_Bar, sTitle_Report, sReport}
        tmrReport.Interval = 10
        tmrReport.Start()

    End Sub

    Private Shared Sub OpenReport(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tmr As Timer = DirectCast(sender, Timer)
        Dim sData() As String = DirectCast(tmr.Tag, String())
        ' Stopping and disposing at once makes each ShowReport open exactly one window.
        tmr.Stop()
        tmr.Dispose()
        frmReport = New Report
        frmReport.Text = sData(0)
        frmReport.lblReport.Text = sData(1)
        frmReport.tbReport.Text = sData(2)
        frmReport.Show()

    End Sub

    Private Sub Report_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ResizeReport(Nothing, Nothing)
    End Sub

    Private Sub ResizeReport(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim ptTitle As Point
        Dim ptReport As Point
        Dim nHgt As Integer
        Dim sizeReport As Size

        ptTitle.X = (Me.Size.Width - Me.lblReport.Size.Width) / 2
        ptTitle.Y = 10
        Me.lblReport.Location = ptTitle
        nHgt = Me.lblReport.Size.Height
        ptReport = tbReport.Location
        ' The body box starts 20 pixels below the label's height and fills the rest less margins:
        ' a 600 by 500 form with a 30-pixel label gives a box at Y = 50, 570 wide and 400 high.
        ptReport.Y = nHgt + 20
        tbReport.Location = ptReport
        sizeReport = Me.Size
        sizeReport.Height -= ptReport.Y + 50
        sizeReport.Width -= 30
        tbReport.Size = sizeReport

    End Sub


    Private Sub Report_closed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) _
    Handles Me.FormClosed

        ' Frees the form once closed; OpenReport makes a fresh one each time.
        Dispose()

    End Sub
End Class
End Namespace
