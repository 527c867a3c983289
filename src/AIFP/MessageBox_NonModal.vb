' Shows one shared non-modal message form centred over the main AIFP window. MsgBox_NonModal
' stores the message and options in shared fields and starts a one-shot timer, and that timer's
' tick opens the form, replacing any earlier one. A second shared timer can close the form after a
' set time, and the Abort button sets AIFP.bAbort. CloseMsgBox cancels a pending open and disposes
' the form.
Imports System.Windows.Forms

Namespace AIFP
''' <summary>
''' New Non-Modal Message Box
''' * so it can be a single reference point for future modifications
''' * so it's easier to find errors from the debug program.
''' </summary>
Public Class MessageBox_NonModal

    Private Shared frmMessageBox As MessageBox_NonModal = Nothing
    Private Shared tmrMessageBox As New Timer

    Private Shared sMBMessage As String = ""
    Private Shared nMBCloseAfter As Integer = -1
    Private Shared bAbortButton As Boolean = False
    Private Shared tmrMB As Timer

    Public Shared Sub MsgBox_NonModal(ByVal sMsg As String, ByVal nDelay As Integer, ByVal nClose As Integer, ByVal bAbortBtn As Boolean)
        sMBMessage = sMsg
        nMBCloseAfter = nClose
        bAbortButton = bAbortBtn
        ' A zero delay becomes 10 ms, because a Forms timer needs an interval of at least one.
        If nDelay = 0 Then nDelay = 10

        'open the form after a delay
        If Not tmrMB Is Nothing Then
            ' A call made before the previous delay has run out cancels that pending open, so only
            ' the latest message appears.
            tmrMB.Stop()
            tmrMB.Dispose()
        End If
        tmrMB = New Timer
        AddHandler tmrMB.Tick, AddressOf OpenMsgBox_NonModal
        tmrMB.Interval = nDelay
        tmrMB.Start()
    End Sub

    Private Shared Sub OpenMsgBox_NonModal(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Stopping here makes the delay timer fire only once.
        tmrMB.Stop()
        tmrMB.Dispose()

        OpenBox(sMBMessage, nMBCloseAfter, bAbortButton)
    End Sub

    Public Shared Sub CloseMsgBox()
        If Not tmrMB Is Nothing Then
            tmrMB.Stop()
            tmrMB.Dispose()
        End If

        CloseBox()
    End Sub

    Private Shared Sub OpenBox(ByVal sMsg As String, ByVal nCloseAfter As Integer, ByVal bAbortBtn As Boolean)
        ' Only one box exists at a time, so a new message replaces the old form.
        If Not frmMessageBox Is Nothing Then
            frmMessageBox.Close()
            frmMessageBox.Dispose()
        End If

        frmMessageBox = New MessageBox_NonModal

        'set title
        frmMessageBox.Text = "AI Flight Planner"
        frmMessageBox.lblMsg.Text = sMsg
        frmMessageBox.btnAbort.Visible = bAbortBtn

        'center over the main form
        frmMessageBox.Top = AIFP.Top + (AIFP.Size.Height - frmMessageBox.Size.Height) \ 2
        frmMessageBox.Left = AIFP.Left + (AIFP.Size.Width - frmMessageBox.Size.Width) \ 2

        ' Stopped first so that a close scheduled for an earlier box cannot close this one.
        tmrMessageBox.Stop()
        If nCloseAfter > 0 Then
            'start the close timer
            RemoveHandler tmrMessageBox.Tick, AddressOf CloseMessageBox
            AddHandler tmrMessageBox.Tick, AddressOf CloseMessageBox
            tmrMessageBox.Interval = nCloseAfter
            tmrMessageBox.Start()
        End If
        frmMessageBox.Show()
    End Sub

    Private Shared Sub CloseMessageBox(ByVal sender As Object, ByVal e As System.EventArgs)
        tmrMessageBox.Stop()
        If Not frmMessageBox Is Nothing Then
            frmMessageBox.Close()
        End If
    End Sub

    Private Shared Sub CloseBox()
        If Not frmMessageBox Is Nothing Then
            frmMessageBox.Close()
            frmMessageBox.Dispose()
            frmMessageBox = Nothing
        End If
    End Sub

    Private Sub MessageBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'center the message in the dialog
        Dim szMax As Size = ClientSize
        Dim pt As Point
        ' The label may grow to the client size less 50 pixels each way.
        szMax.Width -= 50
        szMax.Height -= 50
        lblMsg.MaximumSize = szMax
        pt.X = (ClientSize.Width - lblMsg.Size.Width) \ 2
        ' The label is centred in the space above the Abort button when it shows, otherwise in the
        ' whole client area.
        pt.Y = ((If(btnAbort.Visible, btnAbort.Location.Y, ClientSize.Height) - lblMsg.Size.Height) \ 2)
        lblMsg.Location = pt

    End Sub

    Private Sub btnAbort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        ' Stops a pending auto-close before closing the form itself.
        tmrMessageBox.Stop()
        AIFP.bAbort = True
        Me.Close()
    End Sub

End Class '< MessageBox
End Namespace
