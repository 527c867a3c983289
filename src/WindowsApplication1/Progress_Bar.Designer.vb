Namespace WindowsApplication1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Progress_Bar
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pbPB = New System.Windows.Forms.ProgressBar()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblInform = New System.Windows.Forms.Label()
        Me.btnAbort = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(151, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(121, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "AI Flight Planner"
        '
        'pbPB
        '
        Me.pbPB.Location = New System.Drawing.Point(27, 72)
        Me.pbPB.Name = "pbPB"
        Me.pbPB.Size = New System.Drawing.Size(381, 45)
        Me.pbPB.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(161, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Execution Progress"
        '
        'lblInform
        '
        Me.lblInform.AutoSize = True
        Me.lblInform.Location = New System.Drawing.Point(51, 131)
        Me.lblInform.Name = "lblInform"
        Me.lblInform.Size = New System.Drawing.Size(46, 13)
        Me.lblInform.TabIndex = 4
        Me.lblInform.Text = "lblInform"
        '
        'btnAbort
        '
        Me.btnAbort.Location = New System.Drawing.Point(175, 160)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(84, 32)
        Me.btnAbort.TabIndex = 5
        Me.btnAbort.Text = "&Abort"
        Me.btnAbort.UseVisualStyleBackColor = True
        '
        'Progress_Bar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 210)
        Me.Controls.Add(Me.btnAbort)
        Me.Controls.Add(Me.lblInform)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.pbPB)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Progress_Bar"
        Me.Text = "AI Flight Planner"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pbPB As System.Windows.Forms.ProgressBar
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblInform As System.Windows.Forms.Label
    Friend WithEvents btnAbort As System.Windows.Forms.Button
End Class
End Namespace
