Namespace WindowsApplication1
Partial Class FlightPlanner
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lbFP = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tbLevel = New System.Windows.Forms.TextBox
        Me.lblLevel = New System.Windows.Forms.Label
        Me.tbTailNumber = New System.Windows.Forms.TextBox
        Me.lblTailNumber = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbOrig = New System.Windows.Forms.TextBox
        Me.tbDest = New System.Windows.Forms.TextBox
        Me.tbDepTime = New System.Windows.Forms.TextBox
        Me.tbUserETA = New System.Windows.Forms.TextBox
        Me.lblOrig = New System.Windows.Forms.Label
        Me.lblDest = New System.Windows.Forms.Label
        Me.lblDepTime = New System.Windows.Forms.Label
        Me.lblArrTime = New System.Windows.Forms.Label
        Me.lblAlt = New System.Windows.Forms.Label
        Me.tbAlt = New System.Windows.Forms.TextBox
        Me.tbFN = New System.Windows.Forms.TextBox
        Me.lblFN = New System.Windows.Forms.Label
        Me.lbLegs = New System.Windows.Forms.ListBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.lbAP = New System.Windows.Forms.ListBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.btnFPSave = New System.Windows.Forms.Button
        Me.btnFPTextEdit = New System.Windows.Forms.Button
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.chkSun = New System.Windows.Forms.CheckBox
        Me.chkMon = New System.Windows.Forms.CheckBox
        Me.chkTue = New System.Windows.Forms.CheckBox
        Me.chkWed = New System.Windows.Forms.CheckBox
        Me.chkThu = New System.Windows.Forms.CheckBox
        Me.chkFri = New System.Windows.Forms.CheckBox
        Me.chkSat = New System.Windows.Forms.CheckBox
        Me.lblDOW = New System.Windows.Forms.Label
        Me.rbR = New System.Windows.Forms.RadioButton
        Me.rbF = New System.Windows.Forms.RadioButton
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.btnFPNew = New System.Windows.Forms.Button
        Me.btnLegSave = New System.Windows.Forms.Button
        Me.btnLegDelete = New System.Windows.Forms.Button
        Me.btnLegAdd = New System.Windows.Forms.Button
        Me.cbAC = New System.Windows.Forms.ComboBox
        Me.btnFPInsert = New System.Windows.Forms.Button
        Me.btnFPAdd = New System.Windows.Forms.Button
        Me.btnFPDelete = New System.Windows.Forms.Button
        Me.btnAPSelectAll = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.rbFSXDays = New System.Windows.Forms.RadioButton
        Me.rbFS9Days = New System.Windows.Forms.RadioButton
        Me.btnNewFPFile = New System.Windows.Forms.Button
        Me.btnLegInsert = New System.Windows.Forms.Button
        Me.rb1Hr = New System.Windows.Forms.RadioButton
        Me.rb2Hr = New System.Windows.Forms.RadioButton
        Me.rb4Hr = New System.Windows.Forms.RadioButton
        Me.rb6Hr = New System.Windows.Forms.RadioButton
        Me.rb8Hr = New System.Windows.Forms.RadioButton
        Me.rb12Hr = New System.Windows.Forms.RadioButton
        Me.rb24Hr = New System.Windows.Forms.RadioButton
        Me.rbWeek = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbIFR = New System.Windows.Forms.RadioButton
        Me.rbVFR = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.btnChgDayCode = New System.Windows.Forms.Button
        Me.lblFPListChanged = New System.Windows.Forms.Label
        Me.lblLegListChanged = New System.Windows.Forms.Label
        Me.lblACListChanged = New System.Windows.Forms.Label
        Me.tbDist = New System.Windows.Forms.TextBox
        Me.tbETA = New System.Windows.Forms.TextBox
        Me.lblETA = New System.Windows.Forms.Label
        Me.lblDist = New System.Windows.Forms.Label
        Me.tbDuration = New System.Windows.Forms.TextBox
        Me.lblDuration = New System.Windows.Forms.Label
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_New = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Open = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Append = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_OpenTrafficBGL = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_AppendTrafficBGL = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Reload = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Validate = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_SubsetInc = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_SubsetExc = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Save = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_SaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Compile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_CompileUnprotected = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_CompileAgain = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_ConvertFP = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Exit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_Load = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_Append = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAircraft_Add = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_Modify = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_TextEditor = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAircraft_Delete = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_DeleteUnused = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_Clear = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAircraft_Save = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_SaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAirports = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAirports_Find = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAirports_ArrDep = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAirports_LocalTime = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAirports_Edit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAirport_BulkUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAirports_GetAirports = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAirports_Subset = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAirport_UseMaster = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAirports_SaveList = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAirports_SelList = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_Help = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_About = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.rbRefNo = New System.Windows.Forms.RadioButton
        Me.rbTitle = New System.Windows.Forms.RadioButton
        Me.Label16 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.chkLocalTime = New System.Windows.Forms.CheckBox
        Me.rbStdTime = New System.Windows.Forms.RadioButton
        Me.rbSumTime = New System.Windows.Forms.RadioButton
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.lblCallSign = New System.Windows.Forms.Label
        Me.tbFindFP = New System.Windows.Forms.TextBox
        Me.btnFindFP_Find = New System.Windows.Forms.Button
        Me.btnFindFP_Next = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.cbFindFP = New System.Windows.Forms.ComboBox
        Me.rbFindFP_LT = New System.Windows.Forms.RadioButton
        Me.rbFindFP_EQ = New System.Windows.Forms.RadioButton
        Me.rbFindFP_GT = New System.Windows.Forms.RadioButton
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.lblFindFP_Field = New System.Windows.Forms.Label
        Me.lblFindFP_Value = New System.Windows.Forms.Label
        Me.lblReplace = New System.Windows.Forms.Label
        Me.tbReplace = New System.Windows.Forms.TextBox
        Me.btnReplaceAll = New System.Windows.Forms.Button
        Me.btnReplace = New System.Windows.Forms.Button
        Me.chkConsolidate = New System.Windows.Forms.CheckBox
        Me.lblCons1 = New System.Windows.Forms.Label
        Me.lblCons2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lbCity = New System.Windows.Forms.ListBox
        Me.chkTNG = New System.Windows.Forms.CheckBox
        Me.lblTNG = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnFindFP_All = New System.Windows.Forms.Button
        Me.cbTimeZone = New WindowsApplication1.BetterComboBox
        Me.mnuFile_ConvertTraffic = New System.Windows.Forms.ToolStripMenuItem
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbFP
        '
        Me.lbFP.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lbFP.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbFP.FormattingEnabled = True
        Me.lbFP.HorizontalExtent = -1
        Me.lbFP.HorizontalScrollbar = True
        Me.lbFP.Location = New System.Drawing.Point(22, 69)
        Me.lbFP.Name = "lbFP"
        Me.lbFP.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbFP.Size = New System.Drawing.Size(209, 355)
        Me.lbFP.TabIndex = 30
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(73, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(118, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "FLIGHT PLAN LIST"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(478, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(199, 13)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "LEG LIST/FLIGHT PLAN EDITOR"
        '
        'tbLevel
        '
        Me.tbLevel.Location = New System.Drawing.Point(502, 160)
        Me.tbLevel.Name = "tbLevel"
        Me.tbLevel.Size = New System.Drawing.Size(24, 20)
        Me.tbLevel.TabIndex = 37
        '
        'lblLevel
        '
        Me.lblLevel.AutoSize = True
        Me.lblLevel.Location = New System.Drawing.Point(415, 163)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(83, 13)
        Me.lblLevel.TabIndex = 36
        Me.lblLevel.Text = "Active Level (%)"
        '
        'tbTailNumber
        '
        Me.tbTailNumber.Location = New System.Drawing.Point(720, 89)
        Me.tbTailNumber.Name = "tbTailNumber"
        Me.tbTailNumber.Size = New System.Drawing.Size(55, 20)
        Me.tbTailNumber.TabIndex = 48
        '
        'lblTailNumber
        '
        Me.lblTailNumber.AutoSize = True
        Me.lblTailNumber.Location = New System.Drawing.Point(690, 92)
        Me.lblTailNumber.Name = "lblTailNumber"
        Me.lblTailNumber.Size = New System.Drawing.Size(30, 13)
        Me.lblTailNumber.TabIndex = 47
        Me.lblTailNumber.Text = "Reg."
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(779, 38)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(99, 13)
        Me.Label8.TabIndex = 45
        Me.Label8.Text = "AIRCRAFT LIST"
        '
        'tbOrig
        '
        Me.tbOrig.Location = New System.Drawing.Point(475, 267)
        Me.tbOrig.Name = "tbOrig"
        Me.tbOrig.Size = New System.Drawing.Size(110, 20)
        Me.tbOrig.TabIndex = 1
        '
        'tbDest
        '
        Me.tbDest.Location = New System.Drawing.Point(677, 267)
        Me.tbDest.Name = "tbDest"
        Me.tbDest.Size = New System.Drawing.Size(110, 20)
        Me.tbDest.TabIndex = 3
        '
        'tbDepTime
        '
        Me.tbDepTime.AllowDrop = True
        Me.tbDepTime.Location = New System.Drawing.Point(599, 267)
        Me.tbDepTime.Name = "tbDepTime"
        Me.tbDepTime.Size = New System.Drawing.Size(65, 20)
        Me.tbDepTime.TabIndex = 2
        '
        'tbUserETA
        '
        Me.tbUserETA.Location = New System.Drawing.Point(800, 267)
        Me.tbUserETA.Name = "tbUserETA"
        Me.tbUserETA.Size = New System.Drawing.Size(64, 20)
        Me.tbUserETA.TabIndex = 4
        '
        'lblOrig
        '
        Me.lblOrig.AutoSize = True
        Me.lblOrig.Location = New System.Drawing.Point(513, 251)
        Me.lblOrig.Name = "lblOrig"
        Me.lblOrig.Size = New System.Drawing.Size(30, 13)
        Me.lblOrig.TabIndex = 53
        Me.lblOrig.Text = "From"
        '
        'lblDest
        '
        Me.lblDest.AutoSize = True
        Me.lblDest.Location = New System.Drawing.Point(717, 251)
        Me.lblDest.Name = "lblDest"
        Me.lblDest.Size = New System.Drawing.Size(20, 13)
        Me.lblDest.TabIndex = 56
        Me.lblDest.Text = "To"
        '
        'lblDepTime
        '
        Me.lblDepTime.AutoSize = True
        Me.lblDepTime.Location = New System.Drawing.Point(592, 251)
        Me.lblDepTime.Name = "lblDepTime"
        Me.lblDepTime.Size = New System.Drawing.Size(80, 13)
        Me.lblDepTime.TabIndex = 54
        Me.lblDepTime.Text = "Departure Time"
        '
        'lblArrTime
        '
        Me.lblArrTime.AutoSize = True
        Me.lblArrTime.Location = New System.Drawing.Point(796, 251)
        Me.lblArrTime.Name = "lblArrTime"
        Me.lblArrTime.Size = New System.Drawing.Size(71, 13)
        Me.lblArrTime.TabIndex = 57
        Me.lblArrTime.Text = "Override ETA"
        '
        'lblAlt
        '
        Me.lblAlt.AutoSize = True
        Me.lblAlt.Location = New System.Drawing.Point(874, 251)
        Me.lblAlt.Name = "lblAlt"
        Me.lblAlt.Size = New System.Drawing.Size(49, 13)
        Me.lblAlt.TabIndex = 66
        Me.lblAlt.Text = "Alt.('00's)"
        '
        'tbAlt
        '
        Me.tbAlt.Location = New System.Drawing.Point(876, 267)
        Me.tbAlt.Name = "tbAlt"
        Me.tbAlt.Size = New System.Drawing.Size(42, 20)
        Me.tbAlt.TabIndex = 5
        '
        'tbFN
        '
        Me.tbFN.Location = New System.Drawing.Point(408, 267)
        Me.tbFN.Name = "tbFN"
        Me.tbFN.Size = New System.Drawing.Size(52, 20)
        Me.tbFN.TabIndex = 0
        '
        'lblFN
        '
        Me.lblFN.AutoSize = True
        Me.lblFN.Location = New System.Drawing.Point(408, 251)
        Me.lblFN.Name = "lblFN"
        Me.lblFN.Size = New System.Drawing.Size(52, 13)
        Me.lblFN.TabIndex = 52
        Me.lblFN.Text = "Flight No."
        '
        'lbLegs
        '
        Me.lbLegs.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.lbLegs.FormattingEnabled = True
        Me.lbLegs.HorizontalExtent = 500
        Me.lbLegs.Location = New System.Drawing.Point(407, 316)
        Me.lbLegs.Name = "lbLegs"
        Me.lbLegs.Size = New System.Drawing.Size(477, 173)
        Me.lbLegs.TabIndex = 71
        Me.lbLegs.TabStop = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(508, 39)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(75, 13)
        Me.Label17.TabIndex = 49
        Me.Label17.Text = "TIME ZONE"
        '
        'lbAP
        '
        Me.lbAP.FormattingEnabled = True
        Me.lbAP.HorizontalScrollbar = True
        Me.lbAP.Location = New System.Drawing.Point(247, 303)
        Me.lbAP.Name = "lbAP"
        Me.lbAP.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbAP.Size = New System.Drawing.Size(138, 186)
        Me.lbAP.Sorted = True
        Me.lbAP.TabIndex = 70
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(276, 268)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(87, 13)
        Me.Label20.TabIndex = 67
        Me.Label20.Text = "AIRPORTS IN"
        '
        'btnFPSave
        '
        Me.btnFPSave.Location = New System.Drawing.Point(415, 503)
        Me.btnFPSave.Name = "btnFPSave"
        Me.btnFPSave.Size = New System.Drawing.Size(120, 28)
        Me.btnFPSave.TabIndex = 22
        Me.btnFPSave.Text = "&Update FP in List"
        Me.btnFPSave.UseVisualStyleBackColor = True
        '
        'btnFPTextEdit
        '
        Me.btnFPTextEdit.Location = New System.Drawing.Point(22, 466)
        Me.btnFPTextEdit.Name = "btnFPTextEdit"
        Me.btnFPTextEdit.Size = New System.Drawing.Size(96, 29)
        Me.btnFPTextEdit.TabIndex = 27
        Me.btnFPTextEdit.Text = "&Open Text Editor"
        Me.btnFPTextEdit.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(560, 300)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(32, 13)
        Me.Label23.TabIndex = 75
        Me.Label23.Text = "Flight"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(404, 300)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(44, 13)
        Me.Label24.TabIndex = 72
        Me.Label24.Text = "Departs"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(465, 300)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(20, 13)
        Me.Label25.TabIndex = 73
        Me.Label25.Text = "To"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(504, 300)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(39, 13)
        Me.Label26.TabIndex = 74
        Me.Label26.Text = "Arrives"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(660, 300)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(22, 13)
        Me.Label27.TabIndex = 76
        Me.Label27.Text = "Alt."
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(681, 300)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(32, 13)
        Me.Label28.TabIndex = 77
        Me.Label28.Text = "  F/R"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(726, 300)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(142, 13)
        Me.Label29.TabIndex = 78
        Me.Label29.Text = "S     M     T    W   T     F     S"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(99, 51)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(82, 13)
        Me.Label30.TabIndex = 31
        Me.Label30.Text = "(times are GMT)"
        '
        'chkSun
        '
        Me.chkSun.AllowDrop = True
        Me.chkSun.AutoSize = True
        Me.chkSun.Location = New System.Drawing.Point(414, 224)
        Me.chkSun.Name = "chkSun"
        Me.chkSun.Size = New System.Drawing.Size(15, 14)
        Me.chkSun.TabIndex = 59
        Me.chkSun.UseVisualStyleBackColor = True
        '
        'chkMon
        '
        Me.chkMon.AutoSize = True
        Me.chkMon.Location = New System.Drawing.Point(431, 224)
        Me.chkMon.Name = "chkMon"
        Me.chkMon.Size = New System.Drawing.Size(15, 14)
        Me.chkMon.TabIndex = 60
        Me.chkMon.UseVisualStyleBackColor = True
        '
        'chkTue
        '
        Me.chkTue.AutoSize = True
        Me.chkTue.Location = New System.Drawing.Point(449, 224)
        Me.chkTue.Name = "chkTue"
        Me.chkTue.Size = New System.Drawing.Size(15, 14)
        Me.chkTue.TabIndex = 61
        Me.chkTue.UseVisualStyleBackColor = True
        '
        'chkWed
        '
        Me.chkWed.AutoSize = True
        Me.chkWed.Location = New System.Drawing.Point(465, 224)
        Me.chkWed.Name = "chkWed"
        Me.chkWed.Size = New System.Drawing.Size(15, 14)
        Me.chkWed.TabIndex = 62
        Me.chkWed.UseVisualStyleBackColor = True
        '
        'chkThu
        '
        Me.chkThu.AutoSize = True
        Me.chkThu.Location = New System.Drawing.Point(480, 224)
        Me.chkThu.Name = "chkThu"
        Me.chkThu.Size = New System.Drawing.Size(15, 14)
        Me.chkThu.TabIndex = 63
        Me.chkThu.UseVisualStyleBackColor = True
        '
        'chkFri
        '
        Me.chkFri.AutoSize = True
        Me.chkFri.Location = New System.Drawing.Point(496, 224)
        Me.chkFri.Name = "chkFri"
        Me.chkFri.Size = New System.Drawing.Size(15, 14)
        Me.chkFri.TabIndex = 64
        Me.chkFri.UseVisualStyleBackColor = True
        '
        'chkSat
        '
        Me.chkSat.AutoSize = True
        Me.chkSat.Location = New System.Drawing.Point(511, 224)
        Me.chkSat.Name = "chkSat"
        Me.chkSat.Size = New System.Drawing.Size(15, 14)
        Me.chkSat.TabIndex = 65
        Me.chkSat.UseVisualStyleBackColor = True
        '
        'lblDOW
        '
        Me.lblDOW.AutoSize = True
        Me.lblDOW.Location = New System.Drawing.Point(416, 207)
        Me.lblDOW.Name = "lblDOW"
        Me.lblDOW.Size = New System.Drawing.Size(109, 13)
        Me.lblDOW.TabIndex = 58
        Me.lblDOW.Text = "S   M   T  W  T   F   S"
        '
        'rbR
        '
        Me.rbR.AutoSize = True
        Me.rbR.Location = New System.Drawing.Point(7, 24)
        Me.rbR.Name = "rbR"
        Me.rbR.Size = New System.Drawing.Size(48, 17)
        Me.rbR.TabIndex = 1
        Me.rbR.TabStop = True
        Me.rbR.Text = "Reg."
        Me.rbR.UseVisualStyleBackColor = True
        '
        'rbF
        '
        Me.rbF.AutoSize = True
        Me.rbF.Location = New System.Drawing.Point(7, 8)
        Me.rbF.Name = "rbF"
        Me.rbF.Size = New System.Drawing.Size(39, 17)
        Me.rbF.TabIndex = 0
        Me.rbF.TabStop = True
        Me.rbF.Text = "FN"
        Me.rbF.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rbF)
        Me.GroupBox4.Controls.Add(Me.rbR)
        Me.GroupBox4.Location = New System.Drawing.Point(932, 259)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(60, 45)
        Me.GroupBox4.TabIndex = 51
        Me.GroupBox4.TabStop = False
        '
        'btnFPNew
        '
        Me.btnFPNew.Location = New System.Drawing.Point(785, 502)
        Me.btnFPNew.Name = "btnFPNew"
        Me.btnFPNew.Size = New System.Drawing.Size(86, 29)
        Me.btnFPNew.TabIndex = 16
        Me.btnFPNew.Text = "Start &New FP"
        Me.btnFPNew.UseVisualStyleBackColor = True
        '
        'btnLegSave
        '
        Me.btnLegSave.Location = New System.Drawing.Point(900, 325)
        Me.btnLegSave.Name = "btnLegSave"
        Me.btnLegSave.Size = New System.Drawing.Size(95, 29)
        Me.btnLegSave.TabIndex = 6
        Me.btnLegSave.Text = "&Save Edits "
        Me.btnLegSave.UseVisualStyleBackColor = True
        '
        'btnLegDelete
        '
        Me.btnLegDelete.Location = New System.Drawing.Point(900, 445)
        Me.btnLegDelete.Name = "btnLegDelete"
        Me.btnLegDelete.Size = New System.Drawing.Size(95, 29)
        Me.btnLegDelete.TabIndex = 47
        Me.btnLegDelete.Text = "&Delete Leg"
        Me.btnLegDelete.UseVisualStyleBackColor = True
        '
        'btnLegAdd
        '
        Me.btnLegAdd.Location = New System.Drawing.Point(900, 365)
        Me.btnLegAdd.Name = "btnLegAdd"
        Me.btnLegAdd.Size = New System.Drawing.Size(95, 29)
        Me.btnLegAdd.TabIndex = 45
        Me.btnLegAdd.Text = "&Add Leg"
        Me.btnLegAdd.UseVisualStyleBackColor = True
        '
        'cbAC
        '
        Me.cbAC.DropDownHeight = 250
        Me.cbAC.FormattingEnabled = True
        Me.cbAC.IntegralHeight = False
        Me.cbAC.Location = New System.Drawing.Point(692, 59)
        Me.cbAC.Name = "cbAC"
        Me.cbAC.Size = New System.Drawing.Size(299, 21)
        Me.cbAC.TabIndex = 44
        '
        'btnFPInsert
        '
        Me.btnFPInsert.Location = New System.Drawing.Point(666, 502)
        Me.btnFPInsert.Name = "btnFPInsert"
        Me.btnFPInsert.Size = New System.Drawing.Size(99, 29)
        Me.btnFPInsert.TabIndex = 23
        Me.btnFPInsert.Text = "Insert &FP in List"
        Me.btnFPInsert.UseVisualStyleBackColor = True
        '
        'btnFPAdd
        '
        Me.btnFPAdd.Location = New System.Drawing.Point(554, 503)
        Me.btnFPAdd.Name = "btnFPAdd"
        Me.btnFPAdd.Size = New System.Drawing.Size(94, 29)
        Me.btnFPAdd.TabIndex = 21
        Me.btnFPAdd.Text = "Add FP To &List"
        Me.btnFPAdd.UseVisualStyleBackColor = True
        '
        'btnFPDelete
        '
        Me.btnFPDelete.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.btnFPDelete.Location = New System.Drawing.Point(21, 504)
        Me.btnFPDelete.Name = "btnFPDelete"
        Me.btnFPDelete.Size = New System.Drawing.Size(97, 28)
        Me.btnFPDelete.TabIndex = 26
        Me.btnFPDelete.Text = "Delete &Item(s)"
        Me.btnFPDelete.UseVisualStyleBackColor = True
        '
        'btnAPSelectAll
        '
        Me.btnAPSelectAll.Location = New System.Drawing.Point(268, 502)
        Me.btnAPSelectAll.Name = "btnAPSelectAll"
        Me.btnAPSelectAll.Size = New System.Drawing.Size(95, 29)
        Me.btnAPSelectAll.TabIndex = 24
        Me.btnAPSelectAll.Text = "Select All"
        Me.btnAPSelectAll.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label34)
        Me.GroupBox2.Controls.Add(Me.rbFSXDays)
        Me.GroupBox2.Controls.Add(Me.rbFS9Days)
        Me.GroupBox2.Location = New System.Drawing.Point(22, 426)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(209, 34)
        Me.GroupBox2.TabIndex = 29
        Me.GroupBox2.TabStop = False
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(11, 13)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(77, 13)
        Me.Label34.TabIndex = 0
        Me.Label34.Text = "Day Encoding:"
        '
        'rbFSXDays
        '
        Me.rbFSXDays.AutoSize = True
        Me.rbFSXDays.Location = New System.Drawing.Point(144, 11)
        Me.rbFSXDays.Name = "rbFSXDays"
        Me.rbFSXDays.Size = New System.Drawing.Size(45, 17)
        Me.rbFSXDays.TabIndex = 2
        Me.rbFSXDays.Text = "FSX"
        Me.rbFSXDays.UseVisualStyleBackColor = True
        '
        'rbFS9Days
        '
        Me.rbFS9Days.AutoSize = True
        Me.rbFS9Days.Location = New System.Drawing.Point(94, 11)
        Me.rbFS9Days.Name = "rbFS9Days"
        Me.rbFS9Days.Size = New System.Drawing.Size(44, 17)
        Me.rbFS9Days.TabIndex = 1
        Me.rbFS9Days.Text = "FS9"
        Me.rbFS9Days.UseVisualStyleBackColor = True
        '
        'btnNewFPFile
        '
        Me.btnNewFPFile.Location = New System.Drawing.Point(124, 503)
        Me.btnNewFPFile.Name = "btnNewFPFile"
        Me.btnNewFPFile.Size = New System.Drawing.Size(107, 28)
        Me.btnNewFPFile.TabIndex = 25
        Me.btnNewFPFile.Text = "Start New File"
        Me.btnNewFPFile.UseVisualStyleBackColor = True
        '
        'btnLegInsert
        '
        Me.btnLegInsert.Location = New System.Drawing.Point(900, 405)
        Me.btnLegInsert.Name = "btnLegInsert"
        Me.btnLegInsert.Size = New System.Drawing.Size(95, 29)
        Me.btnLegInsert.TabIndex = 46
        Me.btnLegInsert.Text = "&Insert Leg"
        Me.btnLegInsert.UseVisualStyleBackColor = True
        '
        'rb1Hr
        '
        Me.rb1Hr.AutoSize = True
        Me.rb1Hr.Location = New System.Drawing.Point(6, 9)
        Me.rb1Hr.Name = "rb1Hr"
        Me.rb1Hr.Size = New System.Drawing.Size(46, 17)
        Me.rb1Hr.TabIndex = 0
        Me.rb1Hr.TabStop = True
        Me.rb1Hr.Text = "1 hr."
        Me.rb1Hr.UseVisualStyleBackColor = True
        '
        'rb2Hr
        '
        Me.rb2Hr.AutoSize = True
        Me.rb2Hr.Location = New System.Drawing.Point(52, 9)
        Me.rb2Hr.Name = "rb2Hr"
        Me.rb2Hr.Size = New System.Drawing.Size(46, 17)
        Me.rb2Hr.TabIndex = 3
        Me.rb2Hr.TabStop = True
        Me.rb2Hr.Text = "2 hr."
        Me.rb2Hr.UseVisualStyleBackColor = True
        '
        'rb4Hr
        '
        Me.rb4Hr.AutoSize = True
        Me.rb4Hr.Location = New System.Drawing.Point(98, 9)
        Me.rb4Hr.Name = "rb4Hr"
        Me.rb4Hr.Size = New System.Drawing.Size(46, 17)
        Me.rb4Hr.TabIndex = 4
        Me.rb4Hr.TabStop = True
        Me.rb4Hr.Text = "4 hr."
        Me.rb4Hr.UseVisualStyleBackColor = True
        '
        'rb6Hr
        '
        Me.rb6Hr.AutoSize = True
        Me.rb6Hr.Location = New System.Drawing.Point(143, 9)
        Me.rb6Hr.Name = "rb6Hr"
        Me.rb6Hr.Size = New System.Drawing.Size(46, 17)
        Me.rb6Hr.TabIndex = 6
        Me.rb6Hr.TabStop = True
        Me.rb6Hr.Text = "6 hr."
        Me.rb6Hr.UseVisualStyleBackColor = True
        '
        'rb8Hr
        '
        Me.rb8Hr.AutoSize = True
        Me.rb8Hr.Location = New System.Drawing.Point(190, 9)
        Me.rb8Hr.Name = "rb8Hr"
        Me.rb8Hr.Size = New System.Drawing.Size(46, 17)
        Me.rb8Hr.TabIndex = 1
        Me.rb8Hr.TabStop = True
        Me.rb8Hr.Text = "8 hr."
        Me.rb8Hr.UseVisualStyleBackColor = True
        '
        'rb12Hr
        '
        Me.rb12Hr.AutoSize = True
        Me.rb12Hr.Location = New System.Drawing.Point(236, 9)
        Me.rb12Hr.Name = "rb12Hr"
        Me.rb12Hr.Size = New System.Drawing.Size(49, 17)
        Me.rb12Hr.TabIndex = 2
        Me.rb12Hr.TabStop = True
        Me.rb12Hr.Text = "12 hr"
        Me.rb12Hr.UseVisualStyleBackColor = True
        '
        'rb24Hr
        '
        Me.rb24Hr.AutoSize = True
        Me.rb24Hr.Location = New System.Drawing.Point(285, 8)
        Me.rb24Hr.Name = "rb24Hr"
        Me.rb24Hr.Size = New System.Drawing.Size(46, 17)
        Me.rb24Hr.TabIndex = 5
        Me.rb24Hr.TabStop = True
        Me.rb24Hr.Text = "24hr"
        Me.rb24Hr.UseVisualStyleBackColor = True
        '
        'rbWeek
        '
        Me.rbWeek.AutoSize = True
        Me.rbWeek.Location = New System.Drawing.Point(332, 8)
        Me.rbWeek.Name = "rbWeek"
        Me.rbWeek.Size = New System.Drawing.Size(54, 17)
        Me.rbWeek.TabIndex = 7
        Me.rbWeek.TabStop = True
        Me.rbWeek.Text = "Week"
        Me.rbWeek.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbWeek)
        Me.GroupBox1.Controls.Add(Me.rb24Hr)
        Me.GroupBox1.Controls.Add(Me.rb12Hr)
        Me.GroupBox1.Controls.Add(Me.rb8Hr)
        Me.GroupBox1.Controls.Add(Me.rb6Hr)
        Me.GroupBox1.Controls.Add(Me.rb4Hr)
        Me.GroupBox1.Controls.Add(Me.rb2Hr)
        Me.GroupBox1.Controls.Add(Me.rb1Hr)
        Me.GroupBox1.Location = New System.Drawing.Point(540, 152)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(387, 30)
        Me.GroupBox1.TabIndex = 39
        Me.GroupBox1.TabStop = False
        '
        'rbIFR
        '
        Me.rbIFR.AutoSize = True
        Me.rbIFR.Location = New System.Drawing.Point(6, 8)
        Me.rbIFR.Name = "rbIFR"
        Me.rbIFR.Size = New System.Drawing.Size(42, 17)
        Me.rbIFR.TabIndex = 0
        Me.rbIFR.TabStop = True
        Me.rbIFR.Text = "IFR"
        Me.rbIFR.UseVisualStyleBackColor = True
        '
        'rbVFR
        '
        Me.rbVFR.AutoSize = True
        Me.rbVFR.Location = New System.Drawing.Point(6, 25)
        Me.rbVFR.Name = "rbVFR"
        Me.rbVFR.Size = New System.Drawing.Size(46, 17)
        Me.rbVFR.TabIndex = 1
        Me.rbVFR.TabStop = True
        Me.rbVFR.Text = "VFR"
        Me.rbVFR.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbVFR)
        Me.GroupBox3.Controls.Add(Me.rbIFR)
        Me.GroupBox3.Location = New System.Drawing.Point(940, 137)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(55, 45)
        Me.GroupBox3.TabIndex = 42
        Me.GroupBox3.TabStop = False
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(268, 282)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(95, 13)
        Me.Label19.TabIndex = 69
        Me.Label19.Text = "FLIGHT PLANS"
        '
        'btnChgDayCode
        '
        Me.btnChgDayCode.Location = New System.Drawing.Point(124, 466)
        Me.btnChgDayCode.Name = "btnChgDayCode"
        Me.btnChgDayCode.Size = New System.Drawing.Size(107, 29)
        Me.btnChgDayCode.TabIndex = 28
        Me.btnChgDayCode.Text = "Change Day Code"
        Me.btnChgDayCode.UseVisualStyleBackColor = True
        '
        'lblFPListChanged
        '
        Me.lblFPListChanged.AutoSize = True
        Me.lblFPListChanged.ForeColor = System.Drawing.Color.Red
        Me.lblFPListChanged.Location = New System.Drawing.Point(187, 39)
        Me.lblFPListChanged.Name = "lblFPListChanged"
        Me.lblFPListChanged.Size = New System.Drawing.Size(28, 13)
        Me.lblFPListChanged.TabIndex = 33
        Me.lblFPListChanged.Text = "###"
        '
        'lblLegListChanged
        '
        Me.lblLegListChanged.AutoSize = True
        Me.lblLegListChanged.ForeColor = System.Drawing.Color.Red
        Me.lblLegListChanged.Location = New System.Drawing.Point(870, 300)
        Me.lblLegListChanged.Name = "lblLegListChanged"
        Me.lblLegListChanged.Size = New System.Drawing.Size(28, 13)
        Me.lblLegListChanged.TabIndex = 44
        Me.lblLegListChanged.Text = "###"
        '
        'lblACListChanged
        '
        Me.lblACListChanged.AutoSize = True
        Me.lblACListChanged.ForeColor = System.Drawing.Color.Red
        Me.lblACListChanged.Location = New System.Drawing.Point(884, 38)
        Me.lblACListChanged.Name = "lblACListChanged"
        Me.lblACListChanged.Size = New System.Drawing.Size(28, 13)
        Me.lblACListChanged.TabIndex = 46
        Me.lblACListChanged.Text = "###"
        '
        'tbDist
        '
        Me.tbDist.Location = New System.Drawing.Point(688, 218)
        Me.tbDist.Name = "tbDist"
        Me.tbDist.ReadOnly = True
        Me.tbDist.Size = New System.Drawing.Size(40, 20)
        Me.tbDist.TabIndex = 50
        '
        'tbETA
        '
        Me.tbETA.AcceptsTab = True
        Me.tbETA.Location = New System.Drawing.Point(871, 217)
        Me.tbETA.Name = "tbETA"
        Me.tbETA.ReadOnly = True
        Me.tbETA.Size = New System.Drawing.Size(50, 20)
        Me.tbETA.TabIndex = 54
        '
        'lblETA
        '
        Me.lblETA.AutoSize = True
        Me.lblETA.Location = New System.Drawing.Point(839, 220)
        Me.lblETA.Name = "lblETA"
        Me.lblETA.Size = New System.Drawing.Size(28, 13)
        Me.lblETA.TabIndex = 53
        Me.lblETA.Text = "ETA"
        '
        'lblDist
        '
        Me.lblDist.AutoSize = True
        Me.lblDist.Location = New System.Drawing.Point(610, 221)
        Me.lblDist.Name = "lblDist"
        Me.lblDist.Size = New System.Drawing.Size(72, 13)
        Me.lblDist.TabIndex = 49
        Me.lblDist.Text = "Distance (nm)"
        '
        'tbDuration
        '
        Me.tbDuration.Location = New System.Drawing.Point(785, 217)
        Me.tbDuration.Name = "tbDuration"
        Me.tbDuration.ReadOnly = True
        Me.tbDuration.Size = New System.Drawing.Size(40, 20)
        Me.tbDuration.TabIndex = 52
        '
        'lblDuration
        '
        Me.lblDuration.AutoSize = True
        Me.lblDuration.Location = New System.Drawing.Point(734, 221)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(47, 13)
        Me.lblDuration.TabIndex = 51
        Me.lblDuration.Text = "Duration"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile_New, Me.mnuFile_Open, Me.mnuFile_Append, Me.ToolStripSeparator3, Me.mnuFile_OpenTrafficBGL, Me.mnuFile_AppendTrafficBGL, Me.ToolStripSeparator4, Me.mnuFile_Reload, Me.ToolStripSeparator7, Me.mnuFile_Validate, Me.ToolStripSeparator15, Me.mnuFile_SubsetInc, Me.mnuFile_SubsetExc, Me.ToolStripSeparator8, Me.mnuFile_Save, Me.mnuFile_SaveAs, Me.ToolStripSeparator2, Me.mnuFile_Compile, Me.mnuFile_CompileUnprotected, Me.mnuFile_CompileAgain, Me.ToolStripSeparator6, Me.mnuFile_ConvertFP, Me.mnuFile_ConvertTraffic, Me.ToolStripSeparator14, Me.mnuFile_Exit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(85, 20)
        Me.mnuFile.Text = "Flight Plans"
        '
        'mnuFile_New
        '
        Me.mnuFile_New.Name = "mnuFile_New"
        Me.mnuFile_New.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_New.Text = "Start New File Set"
        '
        'mnuFile_Open
        '
        Me.mnuFile_Open.Name = "mnuFile_Open"
        Me.mnuFile_Open.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_Open.Text = "&Open           """
        '
        'mnuFile_Append
        '
        Me.mnuFile_Append.Name = "mnuFile_Append"
        Me.mnuFile_Append.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_Append.Text = "&Append        """
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(269, 6)
        '
        'mnuFile_OpenTrafficBGL
        '
        Me.mnuFile_OpenTrafficBGL.Name = "mnuFile_OpenTrafficBGL"
        Me.mnuFile_OpenTrafficBGL.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_OpenTrafficBGL.Text = "Open &Traffic .bgl"
        '
        'mnuFile_AppendTrafficBGL
        '
        Me.mnuFile_AppendTrafficBGL.Name = "mnuFile_AppendTrafficBGL"
        Me.mnuFile_AppendTrafficBGL.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_AppendTrafficBGL.Text = "Append    """
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(269, 6)
        '
        'mnuFile_Reload
        '
        Me.mnuFile_Reload.Name = "mnuFile_Reload"
        Me.mnuFile_Reload.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_Reload.Text = "&Reload Last File (Set)"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(269, 6)
        '
        'mnuFile_Validate
        '
        Me.mnuFile_Validate.Name = "mnuFile_Validate"
        Me.mnuFile_Validate.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_Validate.Text = "&Validate Flight Plan File"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(269, 6)
        '
        'mnuFile_SubsetInc
        '
        Me.mnuFile_SubsetInc.Name = "mnuFile_SubsetInc"
        Me.mnuFile_SubsetInc.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_SubsetInc.Text = "Create Subset - Inclusive"
        '
        'mnuFile_SubsetExc
        '
        Me.mnuFile_SubsetExc.Name = "mnuFile_SubsetExc"
        Me.mnuFile_SubsetExc.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_SubsetExc.Text = "Create Subset - Exclusive"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(269, 6)
        '
        'mnuFile_Save
        '
        Me.mnuFile_Save.Name = "mnuFile_Save"
        Me.mnuFile_Save.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_Save.Text = "&Save File Set"
        '
        'mnuFile_SaveAs
        '
        Me.mnuFile_SaveAs.Name = "mnuFile_SaveAs"
        Me.mnuFile_SaveAs.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_SaveAs.Text = "Save As . . ."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(269, 6)
        '
        'mnuFile_Compile
        '
        Me.mnuFile_Compile.Name = "mnuFile_Compile"
        Me.mnuFile_Compile.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_Compile.Text = "&Compile Traffic .bgl"
        '
        'mnuFile_CompileUnprotected
        '
        Me.mnuFile_CompileUnprotected.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.mnuFile_CompileUnprotected.Name = "mnuFile_CompileUnprotected"
        Me.mnuFile_CompileUnprotected.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_CompileUnprotected.Text = "Compile Raw"
        '
        'mnuFile_CompileAgain
        '
        Me.mnuFile_CompileAgain.Name = "mnuFile_CompileAgain"
        Me.mnuFile_CompileAgain.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_CompileAgain.Text = "Compile Again"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(269, 6)
        '
        'mnuFile_ConvertFP
        '
        Me.mnuFile_ConvertFP.Name = "mnuFile_ConvertFP"
        Me.mnuFile_ConvertFP.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_ConvertFP.Text = "Convert FS9 FP to FSX"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(269, 6)
        '
        'mnuFile_Exit
        '
        Me.mnuFile_Exit.Name = "mnuFile_Exit"
        Me.mnuFile_Exit.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_Exit.Text = "Exit"
        '
        'mnuAircraft
        '
        Me.mnuAircraft.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAircraft_Load, Me.mnuAircraft_Append, Me.ToolStripSeparator1, Me.mnuAircraft_Add, Me.mnuAircraft_Modify, Me.mnuAircraft_TextEditor, Me.ToolStripSeparator9, Me.mnuAircraft_Delete, Me.mnuAircraft_DeleteUnused, Me.mnuAircraft_Clear, Me.ToolStripSeparator5, Me.mnuAircraft_Save, Me.mnuAircraft_SaveAs})
        Me.mnuAircraft.Name = "mnuAircraft"
        Me.mnuAircraft.Size = New System.Drawing.Size(62, 20)
        Me.mnuAircraft.Text = "Aircraft"
        '
        'mnuAircraft_Load
        '
        Me.mnuAircraft_Load.Name = "mnuAircraft_Load"
        Me.mnuAircraft_Load.Size = New System.Drawing.Size(268, 22)
        Me.mnuAircraft_Load.Text = "&Load New Aircraft File"
        '
        'mnuAircraft_Append
        '
        Me.mnuAircraft_Append.Name = "mnuAircraft_Append"
        Me.mnuAircraft_Append.Size = New System.Drawing.Size(268, 22)
        Me.mnuAircraft_Append.Text = "&Append Aircraft File"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(265, 6)
        '
        'mnuAircraft_Add
        '
        Me.mnuAircraft_Add.Name = "mnuAircraft_Add"
        Me.mnuAircraft_Add.Size = New System.Drawing.Size(268, 22)
        Me.mnuAircraft_Add.Text = "Add &New Aircraft"
        '
        'mnuAircraft_Modify
        '
        Me.mnuAircraft_Modify.Name = "mnuAircraft_Modify"
        Me.mnuAircraft_Modify.Size = New System.Drawing.Size(268, 22)
        Me.mnuAircraft_Modify.Text = "&Modify Selected Aircraft"
        '
        'mnuAircraft_TextEditor
        '
        Me.mnuAircraft_TextEditor.Name = "mnuAircraft_TextEditor"
        Me.mnuAircraft_TextEditor.Size = New System.Drawing.Size(268, 22)
        Me.mnuAircraft_TextEditor.Text = "Send Aircraft List to Text &Editor"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(265, 6)
        '
        'mnuAircraft_Delete
        '
        Me.mnuAircraft_Delete.Name = "mnuAircraft_Delete"
        Me.mnuAircraft_Delete.Size = New System.Drawing.Size(268, 22)
        Me.mnuAircraft_Delete.Text = "&Delete Selected Aircraft"
        '
        'mnuAircraft_DeleteUnused
        '
        Me.mnuAircraft_DeleteUnused.Name = "mnuAircraft_DeleteUnused"
        Me.mnuAircraft_DeleteUnused.Size = New System.Drawing.Size(268, 22)
        Me.mnuAircraft_DeleteUnused.Text = "Delete &Unused Aircraft"
        '
        'mnuAircraft_Clear
        '
        Me.mnuAircraft_Clear.Name = "mnuAircraft_Clear"
        Me.mnuAircraft_Clear.Size = New System.Drawing.Size(268, 22)
        Me.mnuAircraft_Clear.Text = "&Clear Aircraft List"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(265, 6)
        '
        'mnuAircraft_Save
        '
        Me.mnuAircraft_Save.Name = "mnuAircraft_Save"
        Me.mnuAircraft_Save.Size = New System.Drawing.Size(268, 22)
        Me.mnuAircraft_Save.Text = "&Save Aircraft File"
        '
        'mnuAircraft_SaveAs
        '
        Me.mnuAircraft_SaveAs.Name = "mnuAircraft_SaveAs"
        Me.mnuAircraft_SaveAs.Size = New System.Drawing.Size(268, 22)
        Me.mnuAircraft_SaveAs.Text = "Save As . . ."
        '
        'mnuAirports
        '
        Me.mnuAirports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAirports_Find, Me.ToolStripSeparator10, Me.mnuAirports_ArrDep, Me.ToolStripSeparator11, Me.mnuAirports_LocalTime, Me.mnuAirports_Edit, Me.mnuAirport_BulkUpdate, Me.ToolStripSeparator12, Me.mnuAirports_GetAirports, Me.mnuAirports_Subset, Me.mnuAirport_UseMaster, Me.ToolStripSeparator13, Me.mnuAirports_SaveList, Me.mnuAirports_SelList})
        Me.mnuAirports.Name = "mnuAirports"
        Me.mnuAirports.Size = New System.Drawing.Size(65, 20)
        Me.mnuAirports.Text = "Airports"
        '
        'mnuAirports_Find
        '
        Me.mnuAirports_Find.Name = "mnuAirports_Find"
        Me.mnuAirports_Find.Size = New System.Drawing.Size(242, 22)
        Me.mnuAirports_Find.Text = "&Get Airport Information"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(239, 6)
        '
        'mnuAirports_ArrDep
        '
        Me.mnuAirports_ArrDep.Name = "mnuAirports_ArrDep"
        Me.mnuAirports_ArrDep.Size = New System.Drawing.Size(242, 22)
        Me.mnuAirports_ArrDep.Text = "&Arrivals / Departures"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(239, 6)
        '
        'mnuAirports_LocalTime
        '
        Me.mnuAirports_LocalTime.Name = "mnuAirports_LocalTime"
        Me.mnuAirports_LocalTime.Size = New System.Drawing.Size(242, 22)
        Me.mnuAirports_LocalTime.Text = "Change Local &Time Offset"
        '
        'mnuAirports_Edit
        '
        Me.mnuAirports_Edit.Name = "mnuAirports_Edit"
        Me.mnuAirports_Edit.Size = New System.Drawing.Size(242, 22)
        Me.mnuAirports_Edit.Text = "&Edit/Add Airport"
        '
        'mnuAirport_BulkUpdate
        '
        Me.mnuAirport_BulkUpdate.Name = "mnuAirport_BulkUpdate"
        Me.mnuAirport_BulkUpdate.Size = New System.Drawing.Size(242, 22)
        Me.mnuAirport_BulkUpdate.Text = "&Bulk Airport Update"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(239, 6)
        '
        'mnuAirports_GetAirports
        '
        Me.mnuAirports_GetAirports.Name = "mnuAirports_GetAirports"
        Me.mnuAirports_GetAirports.Size = New System.Drawing.Size(242, 22)
        Me.mnuAirports_GetAirports.Text = "&Collect Airports"
        '
        'mnuAirports_Subset
        '
        Me.mnuAirports_Subset.Name = "mnuAirports_Subset"
        Me.mnuAirports_Subset.Size = New System.Drawing.Size(242, 22)
        Me.mnuAirports_Subset.Text = "Customize AirportList.dat"
        '
        'mnuAirport_UseMaster
        '
        Me.mnuAirport_UseMaster.Name = "mnuAirport_UseMaster"
        Me.mnuAirport_UseMaster.Size = New System.Drawing.Size(242, 22)
        Me.mnuAirport_UseMaster.Text = "Use &Master Airport List"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(239, 6)
        '
        'mnuAirports_SaveList
        '
        Me.mnuAirports_SaveList.BackColor = System.Drawing.SystemColors.Control
        Me.mnuAirports_SaveList.Name = "mnuAirports_SaveList"
        Me.mnuAirports_SaveList.Size = New System.Drawing.Size(242, 22)
        Me.mnuAirports_SaveList.Text = "&Save Selected Airports List"
        '
        'mnuAirports_SelList
        '
        Me.mnuAirports_SelList.Name = "mnuAirports_SelList"
        Me.mnuAirports_SelList.Size = New System.Drawing.Size(242, 22)
        Me.mnuAirports_SelList.Text = "Select Airports from List"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelp_Help, Me.mnuHelp_About})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(45, 20)
        Me.mnuHelp.Text = "Help"
        '
        'mnuHelp_Help
        '
        Me.mnuHelp_Help.Name = "mnuHelp_Help"
        Me.mnuHelp_Help.Size = New System.Drawing.Size(160, 22)
        Me.mnuHelp_Help.Text = "User Manual"
        '
        'mnuHelp_About
        '
        Me.mnuHelp_About.Name = "mnuHelp_About"
        Me.mnuHelp_About.Size = New System.Drawing.Size(160, 22)
        Me.mnuHelp_About.Text = "About"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuAircraft, Me.mnuAirports, Me.mnuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1015, 24)
        Me.MenuStrip1.TabIndex = 56
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'rbRefNo
        '
        Me.rbRefNo.AutoSize = True
        Me.rbRefNo.Location = New System.Drawing.Point(127, 11)
        Me.rbRefNo.Name = "rbRefNo"
        Me.rbRefNo.Size = New System.Drawing.Size(62, 17)
        Me.rbRefNo.TabIndex = 80
        Me.rbRefNo.TabStop = True
        Me.rbRefNo.Text = "Ref No."
        Me.rbRefNo.UseVisualStyleBackColor = True
        '
        'rbTitle
        '
        Me.rbTitle.AutoSize = True
        Me.rbTitle.Location = New System.Drawing.Point(79, 10)
        Me.rbTitle.Name = "rbTitle"
        Me.rbTitle.Size = New System.Drawing.Size(45, 17)
        Me.rbTitle.TabIndex = 79
        Me.rbTitle.TabStop = True
        Me.rbTitle.Text = "Title"
        Me.rbTitle.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 12)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(73, 13)
        Me.Label16.TabIndex = 81
        Me.Label16.Text = "Sequence by:"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label16)
        Me.GroupBox5.Controls.Add(Me.rbRefNo)
        Me.GroupBox5.Controls.Add(Me.rbTitle)
        Me.GroupBox5.Location = New System.Drawing.Point(801, 80)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(190, 31)
        Me.GroupBox5.TabIndex = 82
        Me.GroupBox5.TabStop = False
        '
        'chkLocalTime
        '
        Me.chkLocalTime.AutoSize = True
        Me.chkLocalTime.Location = New System.Drawing.Point(12, 10)
        Me.chkLocalTime.Name = "chkLocalTime"
        Me.chkLocalTime.Size = New System.Drawing.Size(86, 17)
        Me.chkLocalTime.TabIndex = 85
        Me.chkLocalTime.Text = " Local Times"
        Me.chkLocalTime.UseVisualStyleBackColor = True
        '
        'rbStdTime
        '
        Me.rbStdTime.AutoSize = True
        Me.rbStdTime.Location = New System.Drawing.Point(104, 9)
        Me.rbStdTime.Name = "rbStdTime"
        Me.rbStdTime.Size = New System.Drawing.Size(68, 17)
        Me.rbStdTime.TabIndex = 86
        Me.rbStdTime.TabStop = True
        Me.rbStdTime.Text = "Standard"
        Me.rbStdTime.UseVisualStyleBackColor = True
        '
        'rbSumTime
        '
        Me.rbSumTime.AutoSize = True
        Me.rbSumTime.Location = New System.Drawing.Point(177, 9)
        Me.rbSumTime.Name = "rbSumTime"
        Me.rbSumTime.Size = New System.Drawing.Size(63, 17)
        Me.rbSumTime.TabIndex = 87
        Me.rbSumTime.TabStop = True
        Me.rbSumTime.Text = "Summer"
        Me.rbSumTime.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbSumTime)
        Me.GroupBox6.Controls.Add(Me.rbStdTime)
        Me.GroupBox6.Controls.Add(Me.chkLocalTime)
        Me.GroupBox6.Location = New System.Drawing.Point(416, 82)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(243, 30)
        Me.GroupBox6.TabIndex = 88
        Me.GroupBox6.TabStop = False
        '
        'lblCallSign
        '
        Me.lblCallSign.AutoSize = True
        Me.lblCallSign.Location = New System.Drawing.Point(925, 251)
        Me.lblCallSign.Name = "lblCallSign"
        Me.lblCallSign.Size = New System.Drawing.Size(67, 13)
        Me.lblCallSign.TabIndex = 89
        Me.lblCallSign.Text = "ATC Callsign"
        '
        'tbFindFP
        '
        Me.tbFindFP.Location = New System.Drawing.Point(299, 122)
        Me.tbFindFP.Name = "tbFindFP"
        Me.tbFindFP.Size = New System.Drawing.Size(72, 20)
        Me.tbFindFP.TabIndex = 90
        '
        'btnFindFP_Find
        '
        Me.btnFindFP_Find.Location = New System.Drawing.Point(247, 152)
        Me.btnFindFP_Find.Name = "btnFindFP_Find"
        Me.btnFindFP_Find.Size = New System.Drawing.Size(45, 30)
        Me.btnFindFP_Find.TabIndex = 94
        Me.btnFindFP_Find.Text = "Find"
        Me.btnFindFP_Find.UseVisualStyleBackColor = True
        '
        'btnFindFP_Next
        '
        Me.btnFindFP_Next.Location = New System.Drawing.Point(299, 152)
        Me.btnFindFP_Next.Name = "btnFindFP_Next"
        Me.btnFindFP_Next.Size = New System.Drawing.Size(45, 30)
        Me.btnFindFP_Next.TabIndex = 95
        Me.btnFindFP_Next.Text = "Next"
        Me.btnFindFP_Next.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(264, 38)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(117, 13)
        Me.Label5.TabIndex = 96
        Me.Label5.Text = "FP FIND/REPLACE"
        '
        'cbFindFP
        '
        Me.cbFindFP.FormattingEnabled = True
        Me.cbFindFP.Location = New System.Drawing.Point(293, 60)
        Me.cbFindFP.MaxDropDownItems = 11
        Me.cbFindFP.Name = "cbFindFP"
        Me.cbFindFP.Size = New System.Drawing.Size(89, 21)
        Me.cbFindFP.TabIndex = 97
        '
        'rbFindFP_LT
        '
        Me.rbFindFP_LT.AutoSize = True
        Me.rbFindFP_LT.Location = New System.Drawing.Point(6, 9)
        Me.rbFindFP_LT.Name = "rbFindFP_LT"
        Me.rbFindFP_LT.Size = New System.Drawing.Size(31, 17)
        Me.rbFindFP_LT.TabIndex = 98
        Me.rbFindFP_LT.TabStop = True
        Me.rbFindFP_LT.Text = "<"
        Me.rbFindFP_LT.UseVisualStyleBackColor = True
        '
        'rbFindFP_EQ
        '
        Me.rbFindFP_EQ.AutoSize = True
        Me.rbFindFP_EQ.Location = New System.Drawing.Point(49, 9)
        Me.rbFindFP_EQ.Name = "rbFindFP_EQ"
        Me.rbFindFP_EQ.Size = New System.Drawing.Size(31, 17)
        Me.rbFindFP_EQ.TabIndex = 99
        Me.rbFindFP_EQ.TabStop = True
        Me.rbFindFP_EQ.Text = "="
        Me.rbFindFP_EQ.UseVisualStyleBackColor = True
        '
        'rbFindFP_GT
        '
        Me.rbFindFP_GT.AutoSize = True
        Me.rbFindFP_GT.Location = New System.Drawing.Point(90, 9)
        Me.rbFindFP_GT.Name = "rbFindFP_GT"
        Me.rbFindFP_GT.Size = New System.Drawing.Size(31, 17)
        Me.rbFindFP_GT.TabIndex = 100
        Me.rbFindFP_GT.TabStop = True
        Me.rbFindFP_GT.Text = ">"
        Me.rbFindFP_GT.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.rbFindFP_GT)
        Me.GroupBox7.Controls.Add(Me.rbFindFP_EQ)
        Me.GroupBox7.Controls.Add(Me.rbFindFP_LT)
        Me.GroupBox7.Location = New System.Drawing.Point(257, 82)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(125, 29)
        Me.GroupBox7.TabIndex = 101
        Me.GroupBox7.TabStop = False
        '
        'lblFindFP_Field
        '
        Me.lblFindFP_Field.AutoSize = True
        Me.lblFindFP_Field.Location = New System.Drawing.Point(258, 64)
        Me.lblFindFP_Field.Name = "lblFindFP_Field"
        Me.lblFindFP_Field.Size = New System.Drawing.Size(29, 13)
        Me.lblFindFP_Field.TabIndex = 102
        Me.lblFindFP_Field.Text = "Field"
        '
        'lblFindFP_Value
        '
        Me.lblFindFP_Value.AutoSize = True
        Me.lblFindFP_Value.Location = New System.Drawing.Point(264, 125)
        Me.lblFindFP_Value.Name = "lblFindFP_Value"
        Me.lblFindFP_Value.Size = New System.Drawing.Size(27, 13)
        Me.lblFindFP_Value.TabIndex = 103
        Me.lblFindFP_Value.Text = "Find"
        '
        'lblReplace
        '
        Me.lblReplace.AutoSize = True
        Me.lblReplace.Location = New System.Drawing.Point(247, 194)
        Me.lblReplace.Name = "lblReplace"
        Me.lblReplace.Size = New System.Drawing.Size(69, 13)
        Me.lblReplace.TabIndex = 110
        Me.lblReplace.Text = "Replace with"
        '
        'tbReplace
        '
        Me.tbReplace.Location = New System.Drawing.Point(320, 191)
        Me.tbReplace.Name = "tbReplace"
        Me.tbReplace.Size = New System.Drawing.Size(73, 20)
        Me.tbReplace.TabIndex = 109
        '
        'btnReplaceAll
        '
        Me.btnReplaceAll.Location = New System.Drawing.Point(324, 219)
        Me.btnReplaceAll.Name = "btnReplaceAll"
        Me.btnReplaceAll.Size = New System.Drawing.Size(70, 30)
        Me.btnReplaceAll.TabIndex = 112
        Me.btnReplaceAll.Text = "Replace All"
        Me.btnReplaceAll.UseVisualStyleBackColor = True
        '
        'btnReplace
        '
        Me.btnReplace.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.btnReplace.Location = New System.Drawing.Point(248, 219)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(70, 30)
        Me.btnReplace.TabIndex = 111
        Me.btnReplace.Text = "Replace"
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'chkConsolidate
        '
        Me.chkConsolidate.AutoSize = True
        Me.chkConsolidate.Location = New System.Drawing.Point(907, 505)
        Me.chkConsolidate.Name = "chkConsolidate"
        Me.chkConsolidate.Size = New System.Drawing.Size(15, 14)
        Me.chkConsolidate.TabIndex = 114
        Me.chkConsolidate.UseVisualStyleBackColor = True
        '
        'lblCons1
        '
        Me.lblCons1.AutoSize = True
        Me.lblCons1.Location = New System.Drawing.Point(925, 497)
        Me.lblCons1.Name = "lblCons1"
        Me.lblCons1.Size = New System.Drawing.Size(62, 13)
        Me.lblCons1.TabIndex = 115
        Me.lblCons1.Text = "Consolidate"
        '
        'lblCons2
        '
        Me.lblCons2.AutoSize = True
        Me.lblCons2.Location = New System.Drawing.Point(925, 512)
        Me.lblCons2.Name = "lblCons2"
        Me.lblCons2.Size = New System.Drawing.Size(64, 13)
        Me.lblCons2.TabIndex = 116
        Me.lblCons2.Text = "Weekly FPs"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(675, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(178, 13)
        Me.Label3.TabIndex = 117
        Me.Label3.Text = "(times based on Time Zone selector)"
        '
        'lbCity
        '
        Me.lbCity.FormattingEnabled = True
        Me.lbCity.Location = New System.Drawing.Point(476, 339)
        Me.lbCity.Name = "lbCity"
        Me.lbCity.Size = New System.Drawing.Size(120, 95)
        Me.lbCity.TabIndex = 118
        Me.lbCity.Visible = False
        '
        'chkTNG
        '
        Me.chkTNG.AutoSize = True
        Me.chkTNG.Location = New System.Drawing.Point(554, 224)
        Me.chkTNG.Name = "chkTNG"
        Me.chkTNG.Size = New System.Drawing.Size(15, 14)
        Me.chkTNG.TabIndex = 119
        Me.chkTNG.UseVisualStyleBackColor = True
        '
        'lblTNG
        '
        Me.lblTNG.AutoSize = True
        Me.lblTNG.Location = New System.Drawing.Point(544, 207)
        Me.lblTNG.Name = "lblTNG"
        Me.lblTNG.Size = New System.Drawing.Size(30, 13)
        Me.lblTNG.TabIndex = 120
        Me.lblTNG.Text = "TNG"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(618, 300)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(30, 13)
        Me.Label6.TabIndex = 121
        Me.Label6.Text = "TNG"
        '
        'btnFindFP_All
        '
        Me.btnFindFP_All.Location = New System.Drawing.Point(350, 152)
        Me.btnFindFP_All.Name = "btnFindFP_All"
        Me.btnFindFP_All.Size = New System.Drawing.Size(45, 30)
        Me.btnFindFP_All.TabIndex = 122
        Me.btnFindFP_All.Text = "All"
        Me.btnFindFP_All.UseVisualStyleBackColor = True
        '
        'cbTimeZone
        '
        Me.cbTimeZone.FormattingEnabled = True
        Me.cbTimeZone.Location = New System.Drawing.Point(416, 60)
        Me.cbTimeZone.Name = "cbTimeZone"
        Me.cbTimeZone.Size = New System.Drawing.Size(238, 21)
        Me.cbTimeZone.TabIndex = 84
        '
        'mnuFile_ConvertTraffic
        '
        Me.mnuFile_ConvertTraffic.Name = "mnuFile_ConvertTraffic"
        Me.mnuFile_ConvertTraffic.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_ConvertTraffic.Text = "Convert FS9 Traffic Files to FSX"
        '
        'FlightPlanner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1015, 546)
        Me.Controls.Add(Me.btnFindFP_All)
        Me.Controls.Add(Me.lbCity)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblTNG)
        Me.Controls.Add(Me.chkTNG)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblCons2)
        Me.Controls.Add(Me.lblCons1)
        Me.Controls.Add(Me.chkConsolidate)
        Me.Controls.Add(Me.btnReplaceAll)
        Me.Controls.Add(Me.btnReplace)
        Me.Controls.Add(Me.lblReplace)
        Me.Controls.Add(Me.tbReplace)
        Me.Controls.Add(Me.cbTimeZone)
        Me.Controls.Add(Me.lblFindFP_Value)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.lblFindFP_Field)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.cbFindFP)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnFindFP_Next)
        Me.Controls.Add(Me.btnFindFP_Find)
        Me.Controls.Add(Me.tbFindFP)
        Me.Controls.Add(Me.lblCallSign)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.lblDuration)
        Me.Controls.Add(Me.tbDuration)
        Me.Controls.Add(Me.lblDist)
        Me.Controls.Add(Me.lblETA)
        Me.Controls.Add(Me.tbETA)
        Me.Controls.Add(Me.tbDist)
        Me.Controls.Add(Me.lblACListChanged)
        Me.Controls.Add(Me.lblLegListChanged)
        Me.Controls.Add(Me.lblFPListChanged)
        Me.Controls.Add(Me.btnChgDayCode)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnLegInsert)
        Me.Controls.Add(Me.btnNewFPFile)
        Me.Controls.Add(Me.btnAPSelectAll)
        Me.Controls.Add(Me.btnFPDelete)
        Me.Controls.Add(Me.btnFPAdd)
        Me.Controls.Add(Me.btnFPInsert)
        Me.Controls.Add(Me.btnLegAdd)
        Me.Controls.Add(Me.btnLegDelete)
        Me.Controls.Add(Me.btnLegSave)
        Me.Controls.Add(Me.btnFPNew)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.chkWed)
        Me.Controls.Add(Me.chkSat)
        Me.Controls.Add(Me.lblDOW)
        Me.Controls.Add(Me.chkFri)
        Me.Controls.Add(Me.chkThu)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.chkTue)
        Me.Controls.Add(Me.chkMon)
        Me.Controls.Add(Me.chkSun)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.btnFPTextEdit)
        Me.Controls.Add(Me.btnFPSave)
        Me.Controls.Add(Me.lbAP)
        Me.Controls.Add(Me.lbLegs)
        Me.Controls.Add(Me.lblFN)
        Me.Controls.Add(Me.tbFN)
        Me.Controls.Add(Me.tbAlt)
        Me.Controls.Add(Me.lblDepTime)
        Me.Controls.Add(Me.lblOrig)
        Me.Controls.Add(Me.lblAlt)
        Me.Controls.Add(Me.lblArrTime)
        Me.Controls.Add(Me.lblDest)
        Me.Controls.Add(Me.tbDepTime)
        Me.Controls.Add(Me.tbUserETA)
        Me.Controls.Add(Me.tbDest)
        Me.Controls.Add(Me.tbOrig)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblTailNumber)
        Me.Controls.Add(Me.tbTailNumber)
        Me.Controls.Add(Me.lblLevel)
        Me.Controls.Add(Me.tbLevel)
        Me.Controls.Add(Me.cbAC)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbFP)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FlightPlanner"
        Me.Text = "AI Flight Planner"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
