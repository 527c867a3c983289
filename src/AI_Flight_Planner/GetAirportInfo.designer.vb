Namespace AI_Flight_Planner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GetAirportInfo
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
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.btnSubset = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.Location = New System.Drawing.Point(27, 24)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(660, 378)
        Me.TreeView1.TabIndex = 0
        '
        'btnSubset
        '
        Me.btnSubset.Location = New System.Drawing.Point(298, 415)
        Me.btnSubset.Name = "btnSubset"
        Me.btnSubset.Size = New System.Drawing.Size(99, 32)
        Me.btnSubset.TabIndex = 1
        Me.btnSubset.Text = "Generate &Subset"
        Me.btnSubset.UseVisualStyleBackColor = True
        '
        'GetAirportInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(713, 463)
        Me.Controls.Add(Me.btnSubset)
        Me.Controls.Add(Me.TreeView1)
        Me.Name = "GetAirportInfo"
        Me.Text = "Get Airport Information"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents btnSubset As System.Windows.Forms.Button
End Class
End Namespace
