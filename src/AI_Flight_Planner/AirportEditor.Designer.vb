Namespace AI_Flight_Planner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AirportEditor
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
        Me.tbICAO = New System.Windows.Forms.TextBox
        Me.tbCity = New System.Windows.Forms.TextBox
        Me.tbLat = New System.Windows.Forms.TextBox
        Me.tbLon = New System.Windows.Forms.TextBox
        Me.tbElev = New System.Windows.Forms.TextBox
        Me.rbDDdd = New System.Windows.Forms.RadioButton
        Me.rbDDMM = New System.Windows.Forms.RadioButton
        Me.rbDMS = New System.Windows.Forms.RadioButton
        Me.rbFeet = New System.Windows.Forms.RadioButton
        Me.rbMeters = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnOpen_ICAO = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.BtnNew = New System.Windows.Forms.Button
        Me.tbName = New System.Windows.Forms.TextBox
        Me.tbRegion = New System.Windows.Forms.TextBox
        Me.tbCountry = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnExit = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.rbCustom = New System.Windows.Forms.RadioButton
        Me.rbMaster = New System.Windows.Forms.RadioButton
        Me.lblUpdateFile = New System.Windows.Forms.Label
        Me.lblAPFile = New System.Windows.Forms.Label
        Me.btnSelect = New System.Windows.Forms.Button
        Me.tbAPFile = New System.Windows.Forms.TextBox
        Me.chkReplace = New System.Windows.Forms.CheckBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.btnDoAll = New System.Windows.Forms.Button
        Me.btnPrevious = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.chkFS9 = New System.Windows.Forms.CheckBox
        Me.chkFSX = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.tbFSXRef = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.btnOpen_IATA = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.tbIATA = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbICAO
        '
        Me.tbICAO.Location = New System.Drawing.Point(121, 160)
        Me.tbICAO.Name = "tbICAO"
        Me.tbICAO.Size = New System.Drawing.Size(57, 20)
        Me.tbICAO.TabIndex = 0
        '
        'tbCity
        '
        Me.tbCity.Location = New System.Drawing.Point(121, 262)
        Me.tbCity.Name = "tbCity"
        Me.tbCity.Size = New System.Drawing.Size(233, 20)
        Me.tbCity.TabIndex = 2
        '
        'tbLat
        '
        Me.tbLat.Location = New System.Drawing.Point(72, 15)
        Me.tbLat.Name = "tbLat"
        Me.tbLat.Size = New System.Drawing.Size(132, 20)
        Me.tbLat.TabIndex = 1
        '
        'tbLon
        '
        Me.tbLon.Location = New System.Drawing.Point(72, 55)
        Me.tbLon.Name = "tbLon"
        Me.tbLon.Size = New System.Drawing.Size(132, 20)
        Me.tbLon.TabIndex = 2
        '
        'tbElev
        '
        Me.tbElev.Location = New System.Drawing.Point(69, 13)
        Me.tbElev.Name = "tbElev"
        Me.tbElev.Size = New System.Drawing.Size(73, 20)
        Me.tbElev.TabIndex = 0
        '
        'rbDDdd
        '
        Me.rbDDdd.AutoSize = True
        Me.rbDDdd.Location = New System.Drawing.Point(229, 12)
        Me.rbDDdd.Name = "rbDDdd"
        Me.rbDDdd.Size = New System.Drawing.Size(80, 17)
        Me.rbDDdd.TabIndex = 5
        Me.rbDDdd.TabStop = True
        Me.rbDDdd.Text = "DD.dddddd"
        Me.rbDDdd.UseVisualStyleBackColor = True
        '
        'rbDDMM
        '
        Me.rbDDMM.AutoSize = True
        Me.rbDDMM.Location = New System.Drawing.Point(229, 35)
        Me.rbDDMM.Name = "rbDDMM"
        Me.rbDDMM.Size = New System.Drawing.Size(97, 17)
        Me.rbDDMM.TabIndex = 6
        Me.rbDDMM.TabStop = True
        Me.rbDDMM.Text = "DD:MM.mmmm"
        Me.rbDDMM.UseVisualStyleBackColor = True
        '
        'rbDMS
        '
        Me.rbDMS.AutoSize = True
        Me.rbDMS.Location = New System.Drawing.Point(229, 58)
        Me.rbDMS.Name = "rbDMS"
        Me.rbDMS.Size = New System.Drawing.Size(92, 17)
        Me.rbDMS.TabIndex = 7
        Me.rbDMS.TabStop = True
        Me.rbDMS.Text = "DD:MM:SS.ss"
        Me.rbDMS.UseVisualStyleBackColor = True
        '
        'rbFeet
        '
        Me.rbFeet.AutoSize = True
        Me.rbFeet.Location = New System.Drawing.Point(172, 13)
        Me.rbFeet.Name = "rbFeet"
        Me.rbFeet.Size = New System.Drawing.Size(46, 17)
        Me.rbFeet.TabIndex = 8
        Me.rbFeet.TabStop = True
        Me.rbFeet.Text = "Feet"
        Me.rbFeet.UseVisualStyleBackColor = True
        '
        'rbMeters
        '
        Me.rbMeters.AutoSize = True
        Me.rbMeters.Location = New System.Drawing.Point(237, 13)
        Me.rbMeters.Name = "rbMeters"
        Me.rbMeters.Size = New System.Drawing.Size(57, 17)
        Me.rbMeters.TabIndex = 9
        Me.rbMeters.TabStop = True
        Me.rbMeters.Text = "Meters"
        Me.rbMeters.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(50, 163)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "ICAO Code"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(87, 265)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "City"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Latitude"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 58)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Longitude"
        '
        'btnOpen_ICAO
        '
        Me.btnOpen_ICAO.Location = New System.Drawing.Point(197, 155)
        Me.btnOpen_ICAO.Name = "btnOpen_ICAO"
        Me.btnOpen_ICAO.Size = New System.Drawing.Size(69, 29)
        Me.btnOpen_ICAO.TabIndex = 14
        Me.btnOpen_ICAO.Text = "&Open"
        Me.btnOpen_ICAO.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(18, 595)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(107, 35)
        Me.btnApply.TabIndex = 10
        Me.btnApply.Text = "Apply &Update"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(157, 595)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(109, 35)
        Me.btnSave.TabIndex = 16
        Me.btnSave.Text = "&Save File and Exit"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(51, 13)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Elevation"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.rbDMS)
        Me.GroupBox1.Controls.Add(Me.rbDDMM)
        Me.GroupBox1.Controls.Add(Me.rbDDdd)
        Me.GroupBox1.Controls.Add(Me.tbLon)
        Me.GroupBox1.Controls.Add(Me.tbLat)
        Me.GroupBox1.Location = New System.Drawing.Point(49, 404)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(338, 86)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.rbMeters)
        Me.GroupBox2.Controls.Add(Me.rbFeet)
        Me.GroupBox2.Controls.Add(Me.tbElev)
        Me.GroupBox2.Location = New System.Drawing.Point(52, 497)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(334, 41)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        '
        'BtnNew
        '
        Me.BtnNew.Location = New System.Drawing.Point(287, 155)
        Me.BtnNew.Name = "BtnNew"
        Me.BtnNew.Size = New System.Drawing.Size(68, 29)
        Me.BtnNew.TabIndex = 20
        Me.BtnNew.Text = "New"
        Me.BtnNew.UseVisualStyleBackColor = True
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(122, 231)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(232, 20)
        Me.tbName.TabIndex = 1
        '
        'tbRegion
        '
        Me.tbRegion.Location = New System.Drawing.Point(121, 292)
        Me.tbRegion.Name = "tbRegion"
        Me.tbRegion.Size = New System.Drawing.Size(233, 20)
        Me.tbRegion.TabIndex = 3
        '
        'tbCountry
        '
        Me.tbCountry.Location = New System.Drawing.Point(122, 323)
        Me.tbCountry.Name = "tbCountry"
        Me.tbCountry.Size = New System.Drawing.Size(232, 20)
        Me.tbCountry.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(47, 234)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 13)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Airport Name"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 295)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(101, 13)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Prov./State/Region"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(66, 326)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(43, 13)
        Me.Label8.TabIndex = 26
        Me.Label8.Text = "Country"
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(298, 595)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(97, 35)
        Me.btnExit.TabIndex = 27
        Me.btnExit.Text = "&Cancel"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbCustom)
        Me.GroupBox3.Controls.Add(Me.rbMaster)
        Me.GroupBox3.Controls.Add(Me.lblUpdateFile)
        Me.GroupBox3.Location = New System.Drawing.Point(100, 547)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(202, 32)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        '
        'rbCustom
        '
        Me.rbCustom.AutoSize = True
        Me.rbCustom.Location = New System.Drawing.Point(133, 9)
        Me.rbCustom.Name = "rbCustom"
        Me.rbCustom.Size = New System.Drawing.Size(60, 17)
        Me.rbCustom.TabIndex = 9
        Me.rbCustom.TabStop = True
        Me.rbCustom.Text = "Custom"
        Me.rbCustom.UseVisualStyleBackColor = True
        '
        'rbMaster
        '
        Me.rbMaster.AutoSize = True
        Me.rbMaster.Location = New System.Drawing.Point(70, 9)
        Me.rbMaster.Name = "rbMaster"
        Me.rbMaster.Size = New System.Drawing.Size(57, 17)
        Me.rbMaster.TabIndex = 8
        Me.rbMaster.TabStop = True
        Me.rbMaster.Text = "Master"
        Me.rbMaster.UseVisualStyleBackColor = True
        '
        'lblUpdateFile
        '
        Me.lblUpdateFile.AutoSize = True
        Me.lblUpdateFile.Location = New System.Drawing.Point(3, 11)
        Me.lblUpdateFile.Name = "lblUpdateFile"
        Me.lblUpdateFile.Size = New System.Drawing.Size(61, 13)
        Me.lblUpdateFile.TabIndex = 7
        Me.lblUpdateFile.Text = "Update File"
        '
        'lblAPFile
        '
        Me.lblAPFile.AutoSize = True
        Me.lblAPFile.Location = New System.Drawing.Point(72, 20)
        Me.lblAPFile.Name = "lblAPFile"
        Me.lblAPFile.Size = New System.Drawing.Size(153, 13)
        Me.lblAPFile.TabIndex = 31
        Me.lblAPFile.Text = "Update from TTools Airport File"
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(278, 31)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(52, 28)
        Me.btnSelect.TabIndex = 30
        Me.btnSelect.Text = "Select"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'tbAPFile
        '
        Me.tbAPFile.Location = New System.Drawing.Point(22, 36)
        Me.tbAPFile.Name = "tbAPFile"
        Me.tbAPFile.Size = New System.Drawing.Size(242, 20)
        Me.tbAPFile.TabIndex = 0
        '
        'chkReplace
        '
        Me.chkReplace.AutoSize = True
        Me.chkReplace.Location = New System.Drawing.Point(12, 82)
        Me.chkReplace.Name = "chkReplace"
        Me.chkReplace.Size = New System.Drawing.Size(100, 17)
        Me.chkReplace.TabIndex = 32
        Me.chkReplace.Text = "Update Existing"
        Me.chkReplace.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnDoAll)
        Me.GroupBox4.Controls.Add(Me.btnPrevious)
        Me.GroupBox4.Controls.Add(Me.btnNext)
        Me.GroupBox4.Controls.Add(Me.chkReplace)
        Me.GroupBox4.Controls.Add(Me.lblAPFile)
        Me.GroupBox4.Controls.Add(Me.btnSelect)
        Me.GroupBox4.Controls.Add(Me.tbAPFile)
        Me.GroupBox4.Location = New System.Drawing.Point(28, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(357, 129)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Bulk Update"
        '
        'btnDoAll
        '
        Me.btnDoAll.Location = New System.Drawing.Point(278, 69)
        Me.btnDoAll.Name = "btnDoAll"
        Me.btnDoAll.Size = New System.Drawing.Size(60, 40)
        Me.btnDoAll.TabIndex = 36
        Me.btnDoAll.Text = "&All"
        Me.btnDoAll.UseVisualStyleBackColor = True
        '
        'btnPrevious
        '
        Me.btnPrevious.Location = New System.Drawing.Point(138, 69)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(60, 40)
        Me.btnPrevious.TabIndex = 35
        Me.btnPrevious.Text = "&Previous Airport"
        Me.btnPrevious.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(208, 69)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(60, 40)
        Me.btnNext.TabIndex = 34
        Me.btnNext.Text = "&Next Airport"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'chkFS9
        '
        Me.chkFS9.AutoSize = True
        Me.chkFS9.Location = New System.Drawing.Point(160, 361)
        Me.chkFS9.Name = "chkFS9"
        Me.chkFS9.Size = New System.Drawing.Size(45, 17)
        Me.chkFS9.TabIndex = 5
        Me.chkFS9.Text = "FS9"
        Me.chkFS9.UseVisualStyleBackColor = True
        '
        'chkFSX
        '
        Me.chkFSX.AutoSize = True
        Me.chkFSX.Location = New System.Drawing.Point(160, 382)
        Me.chkFSX.Name = "chkFSX"
        Me.chkFSX.Size = New System.Drawing.Size(46, 17)
        Me.chkFSX.TabIndex = 6
        Me.chkFSX.Text = "FSX"
        Me.chkFSX.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(64, 361)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(84, 13)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "Airport exists for:"
        '
        'tbFSXRef
        '
        Me.tbFSXRef.Enabled = False
        Me.tbFSXRef.Location = New System.Drawing.Point(272, 358)
        Me.tbFSXRef.Name = "tbFSXRef"
        Me.tbFSXRef.Size = New System.Drawing.Size(53, 20)
        Me.tbFSXRef.TabIndex = 38
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(214, 362)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(52, 13)
        Me.Label12.TabIndex = 39
        Me.Label12.Text = "FSX X-ref"
        '
        'btnOpen_IATA
        '
        Me.btnOpen_IATA.Location = New System.Drawing.Point(197, 190)
        Me.btnOpen_IATA.Name = "btnOpen_IATA"
        Me.btnOpen_IATA.Size = New System.Drawing.Size(69, 29)
        Me.btnOpen_IATA.TabIndex = 42
        Me.btnOpen_IATA.Text = "&Open"
        Me.btnOpen_IATA.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(50, 198)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 13)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "IATA Code"
        '
        'tbIATA
        '
        Me.tbIATA.Location = New System.Drawing.Point(121, 195)
        Me.tbIATA.Name = "tbIATA"
        Me.tbIATA.Size = New System.Drawing.Size(57, 20)
        Me.tbIATA.TabIndex = 40
        '
        'AirportEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(413, 650)
        Me.Controls.Add(Me.btnOpen_IATA)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.tbIATA)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.tbFSXRef)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.chkFSX)
        Me.Controls.Add(Me.chkFS9)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.tbCountry)
        Me.Controls.Add(Me.tbRegion)
        Me.Controls.Add(Me.tbName)
        Me.Controls.Add(Me.BtnNew)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOpen_ICAO)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbCity)
        Me.Controls.Add(Me.tbICAO)
        Me.Name = "AirportEditor"
        Me.Text = "Airport Editor"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbICAO As System.Windows.Forms.TextBox
    Friend WithEvents tbCity As System.Windows.Forms.TextBox
    Friend WithEvents tbLat As System.Windows.Forms.TextBox
    Friend WithEvents tbLon As System.Windows.Forms.TextBox
    Friend WithEvents tbElev As System.Windows.Forms.TextBox
    Friend WithEvents rbDDdd As System.Windows.Forms.RadioButton
    Friend WithEvents rbDDMM As System.Windows.Forms.RadioButton
    Friend WithEvents rbDMS As System.Windows.Forms.RadioButton
    Friend WithEvents rbFeet As System.Windows.Forms.RadioButton
    Friend WithEvents rbMeters As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnOpen_ICAO As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnNew As System.Windows.Forms.Button
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents tbRegion As System.Windows.Forms.TextBox
    Friend WithEvents tbCountry As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbCustom As System.Windows.Forms.RadioButton
    Friend WithEvents rbMaster As System.Windows.Forms.RadioButton
    Friend WithEvents lblUpdateFile As System.Windows.Forms.Label
    Friend WithEvents lblAPFile As System.Windows.Forms.Label
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents tbAPFile As System.Windows.Forms.TextBox
    Friend WithEvents chkReplace As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents chkFS9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFSX As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tbFSXRef As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnDoAll As System.Windows.Forms.Button
    Friend WithEvents btnOpen_IATA As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbIATA As System.Windows.Forms.TextBox
End Class
End Namespace
