Namespace WindowsApplication1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AircraftEditor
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
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbRef = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbCruise = New System.Windows.Forms.TextBox()
        Me.lblAircraft = New System.Windows.Forms.Label()
        Me.lblAircraftFolder = New System.Windows.Forms.Label()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.tbFolder = New System.Windows.Forms.TextBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.cbAircraft = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tbAircraft = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(63, 162)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(28, 13)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "AC#"
        '
        'tbRef
        '
        Me.tbRef.Location = New System.Drawing.Point(97, 159)
        Me.tbRef.Name = "tbRef"
        Me.tbRef.Size = New System.Drawing.Size(50, 20)
        Me.tbRef.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(188, 162)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Cruise Speed"
        '
        'tbCruise
        '
        Me.tbCruise.Location = New System.Drawing.Point(268, 159)
        Me.tbCruise.Name = "tbCruise"
        Me.tbCruise.Size = New System.Drawing.Size(37, 20)
        Me.tbCruise.TabIndex = 3
        '
        'lblAircraft
        '
        Me.lblAircraft.AutoSize = True
        Me.lblAircraft.Location = New System.Drawing.Point(145, 105)
        Me.lblAircraft.Name = "lblAircraft"
        Me.lblAircraft.Size = New System.Drawing.Size(63, 13)
        Me.lblAircraft.TabIndex = 17
        Me.lblAircraft.Text = "Aircraft Title"
        '
        'lblAircraftFolder
        '
        Me.lblAircraftFolder.AutoSize = True
        Me.lblAircraftFolder.Location = New System.Drawing.Point(97, 20)
        Me.lblAircraftFolder.Name = "lblAircraftFolder"
        Me.lblAircraftFolder.Size = New System.Drawing.Size(72, 13)
        Me.lblAircraftFolder.TabIndex = 16
        Me.lblAircraftFolder.Text = "Aircraft Folder"
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(220, 198)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(107, 33)
        Me.btnExit.TabIndex = 15
        Me.btnExit.Text = "&Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(277, 30)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(50, 30)
        Me.btnSelect.TabIndex = 1
        Me.btnSelect.Text = "Select"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'tbFolder
        '
        Me.tbFolder.Location = New System.Drawing.Point(18, 36)
        Me.tbFolder.Name = "tbFolder"
        Me.tbFolder.Size = New System.Drawing.Size(243, 20)
        Me.tbFolder.TabIndex = 0
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(54, 198)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(111, 33)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "&Add"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'cbAircraft
        '
        Me.cbAircraft.FormattingEnabled = True
        Me.cbAircraft.Location = New System.Drawing.Point(35, 121)
        Me.cbAircraft.Name = "cbAircraft"
        Me.cbAircraft.Size = New System.Drawing.Size(309, 21)
        Me.cbAircraft.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblAircraftFolder)
        Me.GroupBox1.Controls.Add(Me.btnSelect)
        Me.GroupBox1.Controls.Add(Me.tbFolder)
        Me.GroupBox1.Location = New System.Drawing.Point(17, 24)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(345, 66)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Aircraft From Folder"
        '
        'tbAircraft
        '
        Me.tbAircraft.Location = New System.Drawing.Point(43, 96)
        Me.tbAircraft.Name = "tbAircraft"
        Me.tbAircraft.Size = New System.Drawing.Size(74, 20)
        Me.tbAircraft.TabIndex = 22
        '
        'AircraftEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 246)
        Me.Controls.Add(Me.tbAircraft)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbRef)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbCruise)
        Me.Controls.Add(Me.lblAircraft)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.cbAircraft)
        Me.Name = "EditAircraftList"
        Me.Text = "Aircraft Editor"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbRef As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbCruise As System.Windows.Forms.TextBox
    Friend WithEvents lblAircraft As System.Windows.Forms.Label
    Friend WithEvents lblAircraftFolder As System.Windows.Forms.Label
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents tbFolder As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents cbAircraft As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tbAircraft As System.Windows.Forms.TextBox
End Class
End Namespace
