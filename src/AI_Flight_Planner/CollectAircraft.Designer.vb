Namespace AI_Flight_Planner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CollectAircraft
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
        Me.lblExp = New System.Windows.Forms.Label
        Me.btnScan = New System.Windows.Forms.Button
        Me.lbAC = New System.Windows.Forms.ListBox
        Me.btnUp = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnDn = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.rbFS9 = New System.Windows.Forms.RadioButton
        Me.rbFSX = New System.Windows.Forms.RadioButton
        Me.rbSelect = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.btnCancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblExp
        '
        Me.lblExp.AutoSize = True
        Me.lblExp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExp.Location = New System.Drawing.Point(62, 48)
        Me.lblExp.Name = "lblExp"
        Me.lblExp.Size = New System.Drawing.Size(217, 13)
        Me.lblExp.TabIndex = 5
        Me.lblExp.Text = "Click on  (+) to expand a drive/folder"
        '
        'btnScan
        '
        Me.btnScan.Location = New System.Drawing.Point(333, 10)
        Me.btnScan.Name = "btnScan"
        Me.btnScan.Size = New System.Drawing.Size(76, 38)
        Me.btnScan.TabIndex = 4
        Me.btnScan.Text = "&Scan Folders"
        Me.btnScan.UseVisualStyleBackColor = True
        '
        'lbAC
        '
        Me.lbAC.FormattingEnabled = True
        Me.lbAC.HorizontalScrollbar = True
        Me.lbAC.Location = New System.Drawing.Point(12, 50)
        Me.lbAC.Name = "lbAC"
        Me.lbAC.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbAC.Size = New System.Drawing.Size(309, 576)
        Me.lbAC.TabIndex = 6
        '
        'btnUp
        '
        Me.btnUp.Location = New System.Drawing.Point(333, 184)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(78, 27)
        Me.btnUp.TabIndex = 7
        Me.btnUp.Text = "Move &Up"
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(333, 232)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(77, 38)
        Me.btnDelete.TabIndex = 8
        Me.btnDelete.Text = "&Delete Selected"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnDn
        '
        Me.btnDn.Location = New System.Drawing.Point(333, 290)
        Me.btnDn.Name = "btnDn"
        Me.btnDn.Size = New System.Drawing.Size(76, 26)
        Me.btnDn.TabIndex = 9
        Me.btnDn.Text = "&Move Down"
        Me.btnDn.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(332, 383)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(77, 42)
        Me.btnSave.TabIndex = 10
        Me.btnSave.Text = "&Save New Aircraft List"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'rbFS9
        '
        Me.rbFS9.AutoSize = True
        Me.rbFS9.Location = New System.Drawing.Point(7, 10)
        Me.rbFS9.Name = "rbFS9"
        Me.rbFS9.Size = New System.Drawing.Size(58, 17)
        Me.rbFS9.TabIndex = 11
        Me.rbFS9.TabStop = True
        Me.rbFS9.Text = "All FS9"
        Me.rbFS9.UseVisualStyleBackColor = True
        '
        'rbFSX
        '
        Me.rbFSX.AutoSize = True
        Me.rbFSX.Location = New System.Drawing.Point(80, 10)
        Me.rbFSX.Name = "rbFSX"
        Me.rbFSX.Size = New System.Drawing.Size(59, 17)
        Me.rbFSX.TabIndex = 12
        Me.rbFSX.TabStop = True
        Me.rbFSX.Text = "All FSX"
        Me.rbFSX.UseVisualStyleBackColor = True
        '
        'rbSelect
        '
        Me.rbSelect.AutoSize = True
        Me.rbSelect.Location = New System.Drawing.Point(152, 10)
        Me.rbSelect.Name = "rbSelect"
        Me.rbSelect.Size = New System.Drawing.Size(55, 17)
        Me.rbSelect.TabIndex = 13
        Me.rbSelect.TabStop = True
        Me.rbSelect.Text = "Select"
        Me.rbSelect.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Aircraft Folders:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbSelect)
        Me.GroupBox1.Controls.Add(Me.rbFSX)
        Me.GroupBox1.Controls.Add(Me.rbFS9)
        Me.GroupBox1.Location = New System.Drawing.Point(108, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(213, 32)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        '
        'TreeView1
        '
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Location = New System.Drawing.Point(12, 66)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(309, 560)
        Me.TreeView1.TabIndex = 16
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(332, 446)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(76, 27)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'CollectAircraft
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(423, 643)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnDn)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.lblExp)
        Me.Controls.Add(Me.btnScan)
        Me.Controls.Add(Me.lbAC)
        Me.Name = "CollectAircraft"
        Me.Text = "Collect Aircraft"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblExp As System.Windows.Forms.Label
    Friend WithEvents btnScan As System.Windows.Forms.Button
    Friend WithEvents lbAC As System.Windows.Forms.ListBox
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnDn As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents rbFS9 As System.Windows.Forms.RadioButton
    Friend WithEvents rbFSX As System.Windows.Forms.RadioButton
    Friend WithEvents rbSelect As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
