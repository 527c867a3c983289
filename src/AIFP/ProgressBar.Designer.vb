Namespace AIFP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressBar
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
        Me.pbPB = New System.Windows.Forms.ProgressBar
        Me.lblInform = New System.Windows.Forms.Label
        Me.btnAbort = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'pbPB
        '
        Me.pbPB.Location = New System.Drawing.Point(55, 21)
        Me.pbPB.Name = "pbPB"
        Me.pbPB.Size = New System.Drawing.Size(343, 28)
        Me.pbPB.TabIndex = 0
        '
        'lblInform
        '
        Me.lblInform.AutoSize = True
        Me.lblInform.Location = New System.Drawing.Point(197, 67)
        Me.lblInform.Name = "lblInform"
        Me.lblInform.Size = New System.Drawing.Size(46, 13)
        Me.lblInform.TabIndex = 1
        Me.lblInform.Text = "lblInform"
        '
        'btnAbort
        '
        Me.btnAbort.Location = New System.Drawing.Point(189, 98)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(80, 27)
        Me.btnAbort.TabIndex = 2
        Me.btnAbort.Text = "Abort"
        Me.btnAbort.UseVisualStyleBackColor = True
        '
        'ProgressBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(459, 137)
        Me.Controls.Add(Me.btnAbort)
        Me.Controls.Add(Me.lblInform)
        Me.Controls.Add(Me.pbPB)
        Me.Name = "ProgressBar"
        Me.Text = "AI Flight Planner"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbPB As System.Windows.Forms.ProgressBar
    Friend WithEvents lblInform As System.Windows.Forms.Label
    Friend WithEvents btnAbort As System.Windows.Forms.Button
End Class
End Namespace
