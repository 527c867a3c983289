Namespace AI_Flight_Planner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TrafficFiles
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnGo = New System.Windows.Forms.Button
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnExit = New System.Windows.Forms.Button
        Me.lblDimmedFolders = New System.Windows.Forms.Label
        Me.chkAdd_FS9 = New System.Windows.Forms.CheckBox
        Me.btnValidate = New System.Windows.Forms.Button
        Me.btnFind = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(90, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(225, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Click on  (+) to expand a drive/folder. "
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(89, 620)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(82, 37)
        Me.btnGo.TabIndex = 4
        Me.btnGo.Text = "&Convert"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.Location = New System.Drawing.Point(12, 67)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(392, 512)
        Me.TreeView1.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(86, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(229, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Check one or more files and/or folders."
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(248, 620)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(78, 37)
        Me.btnExit.TabIndex = 7
        Me.btnExit.Text = "Cancel"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'lblDimmedFolders
        '
        Me.lblDimmedFolders.AutoSize = True
        Me.lblDimmedFolders.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDimmedFolders.Location = New System.Drawing.Point(44, 43)
        Me.lblDimmedFolders.Name = "lblDimmedFolders"
        Me.lblDimmedFolders.Size = New System.Drawing.Size(338, 13)
        Me.lblDimmedFolders.TabIndex = 9
        Me.lblDimmedFolders.Text = "(Folders known not to contain FS9 traffic files are dimmed)"
        '
        'chkAdd_FS9
        '
        Me.chkAdd_FS9.AutoSize = True
        Me.chkAdd_FS9.Location = New System.Drawing.Point(55, 590)
        Me.chkAdd_FS9.Name = "chkAdd_FS9"
        Me.chkAdd_FS9.Size = New System.Drawing.Size(302, 17)
        Me.chkAdd_FS9.TabIndex = 10
        Me.chkAdd_FS9.Text = "Add ""_FS9"" suffix to FS9 traffic files (if not already suffixed)"
        Me.chkAdd_FS9.UseVisualStyleBackColor = True
        '
        'btnValidate
        '
        Me.btnValidate.Location = New System.Drawing.Point(167, 316)
        Me.btnValidate.Name = "btnValidate"
        Me.btnValidate.Size = New System.Drawing.Size(82, 37)
        Me.btnValidate.TabIndex = 11
        Me.btnValidate.Text = "&Validate"
        Me.btnValidate.UseVisualStyleBackColor = True
        Me.btnValidate.Visible = False
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(167, 381)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(82, 37)
        Me.btnFind.TabIndex = 12
        Me.btnFind.Text = "&Find"
        Me.btnFind.UseVisualStyleBackColor = True
        Me.btnFind.Visible = False
        '
        'ConvertTrafficFiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(417, 669)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.btnValidate)
        Me.Controls.Add(Me.chkAdd_FS9)
        Me.Controls.Add(Me.lblDimmedFolders)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.TreeView1)
        Me.Name = "ConvertTrafficFiles"
        Me.Text = "Convert Traffic Files"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents lblDimmedFolders As System.Windows.Forms.Label
    Friend WithEvents chkAdd_FS9 As System.Windows.Forms.CheckBox
    Friend WithEvents btnValidate As System.Windows.Forms.Button
    Friend WithEvents btnFind As System.Windows.Forms.Button
End Class
End Namespace
