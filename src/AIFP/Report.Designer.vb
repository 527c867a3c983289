Namespace AIFP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Report
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tbReport = New System.Windows.Forms.TextBox
        Me.lblReport = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'tbReport
        '
        Me.tbReport.Location = New System.Drawing.Point(12, 44)
        Me.tbReport.Multiline = True
        Me.tbReport.Name = "tbReport"
        Me.tbReport.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbReport.Size = New System.Drawing.Size(443, 508)
        Me.tbReport.TabIndex = 0
        '
        'lblReport
        '
        Me.lblReport.AutoSize = True
        Me.lblReport.Location = New System.Drawing.Point(90, 19)
        Me.lblReport.Name = "lblReport"
        Me.lblReport.Size = New System.Drawing.Size(49, 13)
        Me.lblReport.TabIndex = 1
        Me.lblReport.Text = "lblReport"
        '
        'Report
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(467, 564)
        Me.Controls.Add(Me.lblReport)
        Me.Controls.Add(Me.tbReport)
        Me.Name = "Report"
        Me.Text = "Reports"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbReport As System.Windows.Forms.TextBox
    Friend WithEvents lblReport As System.Windows.Forms.Label
End Class
End Namespace
