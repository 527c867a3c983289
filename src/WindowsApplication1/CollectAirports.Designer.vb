Namespace WindowsApplication1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CollectAirports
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
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkAddons_FS9 = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkFSX = New System.Windows.Forms.CheckBox()
        Me.chkFS9 = New System.Windows.Forms.CheckBox()
        Me.chkUpdate = New System.Windows.Forms.CheckBox()
        Me.chkAddons_FSX = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbCountry = New System.Windows.Forms.TextBox()
        Me.tbCount = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.lbAirportList = New System.Windows.Forms.ListBox()
        Me.btnSelect_FSX = New System.Windows.Forms.Button()
        Me.btnSelect_FS9 = New System.Windows.Forms.Button()
        Me.tbFolder_FSX = New System.Windows.Forms.TextBox()
        Me.tbFolder_FS9 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(170, 799)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(154, 34)
        Me.btnSave.TabIndex = 46
        Me.btnSave.Text = "Save ""AirportList.dat"""
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(69, 141)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(130, 13)
        Me.Label7.TabIndex = 45
        Me.Label7.Text = "and/or add-on airports for:"
        '
        'chkAddons_FS9
        '
        Me.chkAddons_FS9.AutoSize = True
        Me.chkAddons_FS9.Location = New System.Drawing.Point(205, 140)
        Me.chkAddons_FS9.Name = "chkAddons_FS9"
        Me.chkAddons_FS9.Size = New System.Drawing.Size(45, 17)
        Me.chkAddons_FS9.TabIndex = 44
        Me.chkAddons_FS9.Text = "FS9"
        Me.chkAddons_FS9.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(73, 115)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(126, 13)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "Include stock airports for:"
        '
        'chkFSX
        '
        Me.chkFSX.AutoSize = True
        Me.chkFSX.Location = New System.Drawing.Point(255, 115)
        Me.chkFSX.Name = "chkFSX"
        Me.chkFSX.Size = New System.Drawing.Size(46, 17)
        Me.chkFSX.TabIndex = 42
        Me.chkFSX.Text = "FSX"
        Me.chkFSX.UseVisualStyleBackColor = True
        '
        'chkFS9
        '
        Me.chkFS9.AutoSize = True
        Me.chkFS9.Location = New System.Drawing.Point(205, 114)
        Me.chkFS9.Name = "chkFS9"
        Me.chkFS9.Size = New System.Drawing.Size(45, 17)
        Me.chkFS9.TabIndex = 41
        Me.chkFS9.Text = "FS9"
        Me.chkFS9.UseVisualStyleBackColor = True
        '
        'chkUpdate
        '
        Me.chkUpdate.AutoSize = True
        Me.chkUpdate.Location = New System.Drawing.Point(326, 137)
        Me.chkUpdate.Name = "chkUpdate"
        Me.chkUpdate.Size = New System.Drawing.Size(123, 17)
        Me.chkUpdate.TabIndex = 40
        Me.chkUpdate.Text = "Update from Add-On"
        Me.chkUpdate.UseVisualStyleBackColor = True
        '
        'chkAddons_FSX
        '
        Me.chkAddons_FSX.AutoSize = True
        Me.chkAddons_FSX.Location = New System.Drawing.Point(256, 138)
        Me.chkAddons_FSX.Name = "chkAddons_FSX"
        Me.chkAddons_FSX.Size = New System.Drawing.Size(46, 17)
        Me.chkAddons_FSX.TabIndex = 39
        Me.chkAddons_FSX.Text = "FSX"
        Me.chkAddons_FSX.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(243, 193)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(43, 13)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "Country"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(243, 167)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(94, 13)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Airports processed"
        '
        'tbCountry
        '
        Me.tbCountry.Location = New System.Drawing.Point(292, 190)
        Me.tbCountry.Name = "tbCountry"
        Me.tbCountry.Size = New System.Drawing.Size(138, 20)
        Me.tbCountry.TabIndex = 36
        '
        'tbCount
        '
        Me.tbCount.Location = New System.Drawing.Point(343, 164)
        Me.tbCount.Name = "tbCount"
        Me.tbCount.Size = New System.Drawing.Size(87, 20)
        Me.tbCount.TabIndex = 35
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(176, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 13)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "MSFS Folders"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(105, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(27, 13)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "FSX"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(106, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(26, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "FS9"
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(92, 176)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(70, 34)
        Me.btnGo.TabIndex = 31
        Me.btnGo.Text = "&Go"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'lbAirportList
        '
        Me.lbAirportList.FormattingEnabled = True
        Me.lbAirportList.HorizontalScrollbar = True
        Me.lbAirportList.Location = New System.Drawing.Point(20, 227)
        Me.lbAirportList.Name = "lbAirportList"
        Me.lbAirportList.Size = New System.Drawing.Size(477, 563)
        Me.lbAirportList.TabIndex = 30
        '
        'btnSelect_FSX
        '
        Me.btnSelect_FSX.Location = New System.Drawing.Point(307, 70)
        Me.btnSelect_FSX.Name = "btnSelect_FSX"
        Me.btnSelect_FSX.Size = New System.Drawing.Size(50, 30)
        Me.btnSelect_FSX.TabIndex = 29
        Me.btnSelect_FSX.Text = "Select"
        Me.btnSelect_FSX.UseVisualStyleBackColor = True
        '
        'btnSelect_FS9
        '
        Me.btnSelect_FS9.Location = New System.Drawing.Point(307, 32)
        Me.btnSelect_FS9.Name = "btnSelect_FS9"
        Me.btnSelect_FS9.Size = New System.Drawing.Size(51, 30)
        Me.btnSelect_FS9.TabIndex = 28
        Me.btnSelect_FS9.Text = "Select"
        Me.btnSelect_FS9.UseVisualStyleBackColor = True
        '
        'tbFolder_FSX
        '
        Me.tbFolder_FSX.Location = New System.Drawing.Point(142, 76)
        Me.tbFolder_FSX.Name = "tbFolder_FSX"
        Me.tbFolder_FSX.Size = New System.Drawing.Size(150, 20)
        Me.tbFolder_FSX.TabIndex = 27
        '
        'tbFolder_FS9
        '
        Me.tbFolder_FS9.Location = New System.Drawing.Point(142, 37)
        Me.tbFolder_FS9.Name = "tbFolder_FS9"
        Me.tbFolder_FS9.Size = New System.Drawing.Size(150, 20)
        Me.tbFolder_FS9.TabIndex = 26
        '
        'getAirports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 849)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.chkAddons_FS9)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.chkFSX)
        Me.Controls.Add(Me.chkFS9)
        Me.Controls.Add(Me.chkUpdate)
        Me.Controls.Add(Me.chkAddons_FSX)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.tbCountry)
        Me.Controls.Add(Me.tbCount)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.lbAirportList)
        Me.Controls.Add(Me.btnSelect_FSX)
        Me.Controls.Add(Me.btnSelect_FS9)
        Me.Controls.Add(Me.tbFolder_FSX)
        Me.Controls.Add(Me.tbFolder_FS9)
        Me.Name = "getAirports"
        Me.Text = "Collect Airport Data"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkAddons_FS9 As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkFSX As System.Windows.Forms.CheckBox
    Friend WithEvents chkFS9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddons_FSX As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbCountry As System.Windows.Forms.TextBox
    Friend WithEvents tbCount As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents lbAirportList As System.Windows.Forms.ListBox
    Friend WithEvents btnSelect_FSX As System.Windows.Forms.Button
    Friend WithEvents btnSelect_FS9 As System.Windows.Forms.Button
    Friend WithEvents tbFolder_FSX As System.Windows.Forms.TextBox
    Friend WithEvents tbFolder_FS9 As System.Windows.Forms.TextBox
End Class
End Namespace
