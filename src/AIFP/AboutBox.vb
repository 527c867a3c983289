Namespace AIFP
''' <summary>
''' Help > About: the program's title and version, with an OK button.
''' </summary>
Public Class AboutBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblTitle As New Label
    Friend WithEvents btnOK As New Button

    ''' <summary>
    ''' Lays the dialog out in code: a fixed-size box centred on its owner, with the two-line title
    ''' and version label above a centred OK button.
    ''' </summary>
    Public Sub New()
        Me.Text = "About AI Flight Planner"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(300, 110)
        lblTitle.Text = "AI Flight Planner" & vbNewLine & "Version " & AIFP.AIFP_THIS_VERSION
        lblTitle.TextAlign = ContentAlignment.MiddleCenter
        lblTitle.SetBounds(10, 10, 280, 50)
        btnOK.Text = "OK"
        ' Giving OK a DialogResult makes its click close the modal dialog, and AcceptButton lets
        ' Enter do the same.
        btnOK.DialogResult = DialogResult.OK
        btnOK.SetBounds(112, 70, 75, 28)
        Me.AcceptButton = btnOK
        Me.Controls.Add(lblTitle)
        Me.Controls.Add(btnOK)
    End Sub

    Public Shared Sub Open()
        Dim aboutForm As New AboutBox
        aboutForm.ShowDialog()
        ' ShowDialog only hides the form when it closes, so it is disposed here once it returns.
        aboutForm.Dispose()
    End Sub
End Class
End Namespace
