Namespace AI_Flight_Planner
Partial Class FlightPlanner
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkIATA = New System.Windows.Forms.CheckBox
        Me.btnFindFP_All = New System.Windows.Forms.Button
        Me.lbCity = New System.Windows.Forms.ListBox
        Me.lblTNG = New System.Windows.Forms.Label
        Me.chkTNG = New System.Windows.Forms.CheckBox
        Me.lblCons2 = New System.Windows.Forms.Label
        Me.lblCons1 = New System.Windows.Forms.Label
        Me.chkConsolidate = New System.Windows.Forms.CheckBox
        Me.btnReplaceAll = New System.Windows.Forms.Button
        Me.btnReplace = New System.Windows.Forms.Button
        Me.lblReplace = New System.Windows.Forms.Label
        Me.tbReplace = New System.Windows.Forms.TextBox
        Me.lblFindFP_Value = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.lblFindFP_Field = New System.Windows.Forms.Label
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.rbFindFP_GT = New System.Windows.Forms.RadioButton
        Me.rbFindFP_EQ = New System.Windows.Forms.RadioButton
        Me.rbFindFP_LT = New System.Windows.Forms.RadioButton
        Me.cbFindFP = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.btnFindFP_Next = New System.Windows.Forms.Button
        Me.btnFindFP_Find = New System.Windows.Forms.Button
        Me.tbFindFP = New System.Windows.Forms.TextBox
        Me.lblCallSign = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.rbSumTime = New System.Windows.Forms.RadioButton
        Me.rbStdTime = New System.Windows.Forms.RadioButton
        Me.chkLocalTime = New System.Windows.Forms.CheckBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.rbRefNo = New System.Windows.Forms.RadioButton
        Me.rbTitle = New System.Windows.Forms.RadioButton
        Me.lblDuration = New System.Windows.Forms.Label
        Me.tbDuration = New System.Windows.Forms.TextBox
        Me.lblDist = New System.Windows.Forms.Label
        Me.lblETA = New System.Windows.Forms.Label
        Me.tbETA = New System.Windows.Forms.TextBox
        Me.tbDist = New System.Windows.Forms.TextBox
        Me.lblACListChanged = New System.Windows.Forms.Label
        Me.lblListChanged_LG = New System.Windows.Forms.Label
        Me.lblListChanged_FP = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.rbVFR = New System.Windows.Forms.RadioButton
        Me.rbIFR = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbWeek = New System.Windows.Forms.RadioButton
        Me.rb24Hr = New System.Windows.Forms.RadioButton
        Me.rb12Hr = New System.Windows.Forms.RadioButton
        Me.rb8Hr = New System.Windows.Forms.RadioButton
        Me.rb6Hr = New System.Windows.Forms.RadioButton
        Me.rb4Hr = New System.Windows.Forms.RadioButton
        Me.rb2Hr = New System.Windows.Forms.RadioButton
        Me.rb1Hr = New System.Windows.Forms.RadioButton
        Me.btnLegInsert = New System.Windows.Forms.Button
        Me.btnAPSelectAll = New System.Windows.Forms.Button
        Me.btnFPDelete = New System.Windows.Forms.Button
        Me.btnFPAdd = New System.Windows.Forms.Button
        Me.btnFPInsert = New System.Windows.Forms.Button
        Me.btnLegAdd = New System.Windows.Forms.Button
        Me.btnLegDelete = New System.Windows.Forms.Button
        Me.btnLegSave = New System.Windows.Forms.Button
        Me.btnFPNew = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.rbF = New System.Windows.Forms.RadioButton
        Me.rbR = New System.Windows.Forms.RadioButton
        Me.chkWed = New System.Windows.Forms.CheckBox
        Me.chkSat = New System.Windows.Forms.CheckBox
        Me.lblDOW = New System.Windows.Forms.Label
        Me.chkFri = New System.Windows.Forms.CheckBox
        Me.chkThu = New System.Windows.Forms.CheckBox
        Me.chkTue = New System.Windows.Forms.CheckBox
        Me.chkMon = New System.Windows.Forms.CheckBox
        Me.chkSun = New System.Windows.Forms.CheckBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.btnFPTextEdit = New System.Windows.Forms.Button
        Me.btnFPSave = New System.Windows.Forms.Button
        Me.lbAP = New System.Windows.Forms.ListBox
        Me.lbLegs = New System.Windows.Forms.ListBox
        Me.lblFN = New System.Windows.Forms.Label
        Me.tbFN = New System.Windows.Forms.TextBox
        Me.tbAlt = New System.Windows.Forms.TextBox
        Me.lblDepTime = New System.Windows.Forms.Label
        Me.lblOrig = New System.Windows.Forms.Label
        Me.lblAlt = New System.Windows.Forms.Label
        Me.lblArrTime = New System.Windows.Forms.Label
        Me.lblDest = New System.Windows.Forms.Label
        Me.tbDepTime = New System.Windows.Forms.TextBox
        Me.tbUserETA = New System.Windows.Forms.TextBox
        Me.tbDest = New System.Windows.Forms.TextBox
        Me.tbOrig = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblTailNumber = New System.Windows.Forms.Label
        Me.tbTailNumber = New System.Windows.Forms.TextBox
        Me.lblLevel = New System.Windows.Forms.Label
        Me.tbLevel = New System.Windows.Forms.TextBox
        Me.cbAC = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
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
        Me.mnuFile_SubsetInc = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_SubsetExc = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Save = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_SaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Compile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_CompileUnprotected = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_CompileAgain = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_ValidateList = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_ValidateFiles = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_SuppressWarnings = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_ConvertFP = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_ConvertTraffic = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_FindFS9Files = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Advance = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_Retard = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFile_AdjustFSXDays = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFile_Exit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_Load = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_Append = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAircraft_Create = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_Add = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_Modify = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_RestoreCruise = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_TextEditor = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAircraft_Delete = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_DeleteUnused = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_Clear = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAircraft_Save = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAircraft_SaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAircraft_FindACInTraffic = New System.Windows.Forms.ToolStripMenuItem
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
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAirports_IDNonStockAPs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_Help = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp_About = New System.Windows.Forms.ToolStripMenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.lbFP = New System.Windows.Forms.ListBox
        Me.cbTimeZone = New System.Windows.Forms.ComboBox
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.chkFS9 = New System.Windows.Forms.CheckBox
        Me.chkFSX = New System.Windows.Forms.CheckBox
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkIATA
        '
        Me.chkIATA.AutoSize = True
        Me.chkIATA.Location = New System.Drawing.Point(267, 301)
        Me.chkIATA.Name = "chkIATA"
        Me.chkIATA.Size = New System.Drawing.Size(105, 17)
        Me.chkIATA.TabIndex = 217
        Me.chkIATA.Text = "Use IATA Codes"
        Me.chkIATA.UseVisualStyleBackColor = True
        '
        'btnFindFP_All
        '
        Me.btnFindFP_All.Location = New System.Drawing.Point(347, 151)
        Me.btnFindFP_All.Name = "btnFindFP_All"
        Me.btnFindFP_All.Size = New System.Drawing.Size(45, 30)
        Me.btnFindFP_All.TabIndex = 216
        Me.btnFindFP_All.Text = "All"
        Me.btnFindFP_All.UseVisualStyleBackColor = True
        '
        'lbCity
        '
        Me.lbCity.FormattingEnabled = True
        Me.lbCity.Location = New System.Drawing.Point(473, 342)
        Me.lbCity.Name = "lbCity"
        Me.lbCity.Size = New System.Drawing.Size(120, 95)
        Me.lbCity.TabIndex = 212
        Me.lbCity.Visible = False
        '
        'lblTNG
        '
        Me.lblTNG.AutoSize = True
        Me.lblTNG.Location = New System.Drawing.Point(541, 210)
        Me.lblTNG.Name = "lblTNG"
        Me.lblTNG.Size = New System.Drawing.Size(30, 13)
        Me.lblTNG.TabIndex = 214
        Me.lblTNG.Text = "TNG"
        '
        'chkTNG
        '
        Me.chkTNG.AutoSize = True
        Me.chkTNG.Location = New System.Drawing.Point(551, 227)
        Me.chkTNG.Name = "chkTNG"
        Me.chkTNG.Size = New System.Drawing.Size(15, 14)
        Me.chkTNG.TabIndex = 213
        Me.chkTNG.UseVisualStyleBackColor = True
        '
        'lblCons2
        '
        Me.lblCons2.AutoSize = True
        Me.lblCons2.Location = New System.Drawing.Point(922, 511)
        Me.lblCons2.Name = "lblCons2"
        Me.lblCons2.Size = New System.Drawing.Size(64, 13)
        Me.lblCons2.TabIndex = 210
        Me.lblCons2.Text = "Weekly FPs"
        '
        'lblCons1
        '
        Me.lblCons1.AutoSize = True
        Me.lblCons1.Location = New System.Drawing.Point(922, 496)
        Me.lblCons1.Name = "lblCons1"
        Me.lblCons1.Size = New System.Drawing.Size(62, 13)
        Me.lblCons1.TabIndex = 209
        Me.lblCons1.Text = "Consolidate"
        '
        'chkConsolidate
        '
        Me.chkConsolidate.AutoSize = True
        Me.chkConsolidate.Location = New System.Drawing.Point(901, 504)
        Me.chkConsolidate.Name = "chkConsolidate"
        Me.chkConsolidate.Size = New System.Drawing.Size(15, 14)
        Me.chkConsolidate.TabIndex = 208
        Me.chkConsolidate.UseVisualStyleBackColor = True
        '
        'btnReplaceAll
        '
        Me.btnReplaceAll.Location = New System.Drawing.Point(321, 218)
        Me.btnReplaceAll.Name = "btnReplaceAll"
        Me.btnReplaceAll.Size = New System.Drawing.Size(70, 30)
        Me.btnReplaceAll.TabIndex = 207
        Me.btnReplaceAll.Text = "Replace All"
        Me.btnReplaceAll.UseVisualStyleBackColor = True
        '
        'btnReplace
        '
        Me.btnReplace.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.btnReplace.Location = New System.Drawing.Point(245, 218)
        Me.btnReplace.Name = "btnReplace"
        Me.btnReplace.Size = New System.Drawing.Size(70, 30)
        Me.btnReplace.TabIndex = 206
        Me.btnReplace.Text = "Replace"
        Me.btnReplace.UseVisualStyleBackColor = True
        '
        'lblReplace
        '
        Me.lblReplace.AutoSize = True
        Me.lblReplace.Location = New System.Drawing.Point(244, 193)
        Me.lblReplace.Name = "lblReplace"
        Me.lblReplace.Size = New System.Drawing.Size(69, 13)
        Me.lblReplace.TabIndex = 205
        Me.lblReplace.Text = "Replace with"
        '
        'tbReplace
        '
        Me.tbReplace.Location = New System.Drawing.Point(317, 190)
        Me.tbReplace.Name = "tbReplace"
        Me.tbReplace.Size = New System.Drawing.Size(73, 20)
        Me.tbReplace.TabIndex = 204
        '
        'lblFindFP_Value
        '
        Me.lblFindFP_Value.AutoSize = True
        Me.lblFindFP_Value.Location = New System.Drawing.Point(261, 126)
        Me.lblFindFP_Value.Name = "lblFindFP_Value"
        Me.lblFindFP_Value.Size = New System.Drawing.Size(27, 13)
        Me.lblFindFP_Value.TabIndex = 203
        Me.lblFindFP_Value.Text = "Find"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(505, 42)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(75, 13)
        Me.Label17.TabIndex = 160
        Me.Label17.Text = "TIME ZONE"
        '
        'lblFindFP_Field
        '
        Me.lblFindFP_Field.AutoSize = True
        Me.lblFindFP_Field.Location = New System.Drawing.Point(255, 67)
        Me.lblFindFP_Field.Name = "lblFindFP_Field"
        Me.lblFindFP_Field.Size = New System.Drawing.Size(29, 13)
        Me.lblFindFP_Field.TabIndex = 202
        Me.lblFindFP_Field.Text = "Field"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.rbFindFP_GT)
        Me.GroupBox7.Controls.Add(Me.rbFindFP_EQ)
        Me.GroupBox7.Controls.Add(Me.rbFindFP_LT)
        Me.GroupBox7.Location = New System.Drawing.Point(254, 85)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(125, 29)
        Me.GroupBox7.TabIndex = 201
        Me.GroupBox7.TabStop = False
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
        'cbFindFP
        '
        Me.cbFindFP.FormattingEnabled = True
        Me.cbFindFP.Location = New System.Drawing.Point(290, 63)
        Me.cbFindFP.MaxDropDownItems = 11
        Me.cbFindFP.Name = "cbFindFP"
        Me.cbFindFP.Size = New System.Drawing.Size(89, 21)
        Me.cbFindFP.TabIndex = 200
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(261, 41)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(117, 13)
        Me.Label5.TabIndex = 199
        Me.Label5.Text = "FP FIND/REPLACE"
        '
        'btnFindFP_Next
        '
        Me.btnFindFP_Next.Location = New System.Drawing.Point(296, 151)
        Me.btnFindFP_Next.Name = "btnFindFP_Next"
        Me.btnFindFP_Next.Size = New System.Drawing.Size(45, 30)
        Me.btnFindFP_Next.TabIndex = 198
        Me.btnFindFP_Next.Text = "Next"
        Me.btnFindFP_Next.UseVisualStyleBackColor = True
        '
        'btnFindFP_Find
        '
        Me.btnFindFP_Find.Location = New System.Drawing.Point(244, 151)
        Me.btnFindFP_Find.Name = "btnFindFP_Find"
        Me.btnFindFP_Find.Size = New System.Drawing.Size(45, 30)
        Me.btnFindFP_Find.TabIndex = 197
        Me.btnFindFP_Find.Text = "Find"
        Me.btnFindFP_Find.UseVisualStyleBackColor = True
        '
        'tbFindFP
        '
        Me.tbFindFP.Location = New System.Drawing.Point(296, 123)
        Me.tbFindFP.Name = "tbFindFP"
        Me.tbFindFP.Size = New System.Drawing.Size(72, 20)
        Me.tbFindFP.TabIndex = 196
        '
        'lblCallSign
        '
        Me.lblCallSign.AutoSize = True
        Me.lblCallSign.Location = New System.Drawing.Point(922, 254)
        Me.lblCallSign.Name = "lblCallSign"
        Me.lblCallSign.Size = New System.Drawing.Size(67, 13)
        Me.lblCallSign.TabIndex = 195
        Me.lblCallSign.Text = "ATC Callsign"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbSumTime)
        Me.GroupBox6.Controls.Add(Me.rbStdTime)
        Me.GroupBox6.Controls.Add(Me.chkLocalTime)
        Me.GroupBox6.Location = New System.Drawing.Point(413, 85)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(243, 30)
        Me.GroupBox6.TabIndex = 194
        Me.GroupBox6.TabStop = False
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
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label16)
        Me.GroupBox5.Controls.Add(Me.rbRefNo)
        Me.GroupBox5.Controls.Add(Me.rbTitle)
        Me.GroupBox5.Location = New System.Drawing.Point(798, 83)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(190, 31)
        Me.GroupBox5.TabIndex = 193
        Me.GroupBox5.TabStop = False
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
        'lblDuration
        '
        Me.lblDuration.AutoSize = True
        Me.lblDuration.Location = New System.Drawing.Point(731, 224)
        Me.lblDuration.Name = "lblDuration"
        Me.lblDuration.Size = New System.Drawing.Size(47, 13)
        Me.lblDuration.TabIndex = 162
        Me.lblDuration.Text = "Duration"
        '
        'tbDuration
        '
        Me.tbDuration.Location = New System.Drawing.Point(782, 220)
        Me.tbDuration.Name = "tbDuration"
        Me.tbDuration.ReadOnly = True
        Me.tbDuration.Size = New System.Drawing.Size(40, 20)
        Me.tbDuration.TabIndex = 165
        '
        'lblDist
        '
        Me.lblDist.AutoSize = True
        Me.lblDist.Location = New System.Drawing.Point(607, 224)
        Me.lblDist.Name = "lblDist"
        Me.lblDist.Size = New System.Drawing.Size(72, 13)
        Me.lblDist.TabIndex = 159
        Me.lblDist.Text = "Distance (nm)"
        '
        'lblETA
        '
        Me.lblETA.AutoSize = True
        Me.lblETA.Location = New System.Drawing.Point(836, 223)
        Me.lblETA.Name = "lblETA"
        Me.lblETA.Size = New System.Drawing.Size(28, 13)
        Me.lblETA.TabIndex = 166
        Me.lblETA.Text = "ETA"
        '
        'tbETA
        '
        Me.tbETA.AcceptsTab = True
        Me.tbETA.Location = New System.Drawing.Point(868, 220)
        Me.tbETA.Name = "tbETA"
        Me.tbETA.ReadOnly = True
        Me.tbETA.Size = New System.Drawing.Size(50, 20)
        Me.tbETA.TabIndex = 168
        '
        'tbDist
        '
        Me.tbDist.Location = New System.Drawing.Point(685, 221)
        Me.tbDist.Name = "tbDist"
        Me.tbDist.ReadOnly = True
        Me.tbDist.Size = New System.Drawing.Size(40, 20)
        Me.tbDist.TabIndex = 161
        '
        'lblACListChanged
        '
        Me.lblACListChanged.AutoSize = True
        Me.lblACListChanged.ForeColor = System.Drawing.Color.Red
        Me.lblACListChanged.Location = New System.Drawing.Point(881, 41)
        Me.lblACListChanged.Name = "lblACListChanged"
        Me.lblACListChanged.Size = New System.Drawing.Size(28, 13)
        Me.lblACListChanged.TabIndex = 154
        Me.lblACListChanged.Text = "###"
        '
        'lblListChanged_LG
        '
        Me.lblListChanged_LG.AutoSize = True
        Me.lblListChanged_LG.ForeColor = System.Drawing.Color.Red
        Me.lblListChanged_LG.Location = New System.Drawing.Point(866, 310)
        Me.lblListChanged_LG.Name = "lblListChanged_LG"
        Me.lblListChanged_LG.Size = New System.Drawing.Size(28, 13)
        Me.lblListChanged_LG.TabIndex = 150
        Me.lblListChanged_LG.Text = "###"
        '
        'lblListChanged_FP
        '
        Me.lblListChanged_FP.AutoSize = True
        Me.lblListChanged_FP.ForeColor = System.Drawing.Color.Red
        Me.lblListChanged_FP.Location = New System.Drawing.Point(180, 42)
        Me.lblListChanged_FP.Name = "lblListChanged_FP"
        Me.lblListChanged_FP.Size = New System.Drawing.Size(28, 13)
        Me.lblListChanged_FP.TabIndex = 144
        Me.lblListChanged_FP.Text = "###"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(270, 283)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(95, 13)
        Me.Label19.TabIndex = 183
        Me.Label19.Text = "FLIGHT PLANS"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbVFR)
        Me.GroupBox3.Controls.Add(Me.rbIFR)
        Me.GroupBox3.Location = New System.Drawing.Point(937, 144)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(55, 45)
        Me.GroupBox3.TabIndex = 149
        Me.GroupBox3.TabStop = False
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
        Me.GroupBox1.Location = New System.Drawing.Point(537, 159)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(387, 30)
        Me.GroupBox1.TabIndex = 148
        Me.GroupBox1.TabStop = False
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
        'btnLegInsert
        '
        Me.btnLegInsert.Location = New System.Drawing.Point(897, 408)
        Me.btnLegInsert.Name = "btnLegInsert"
        Me.btnLegInsert.Size = New System.Drawing.Size(95, 29)
        Me.btnLegInsert.TabIndex = 155
        Me.btnLegInsert.Text = "&Insert Leg"
        Me.btnLegInsert.UseVisualStyleBackColor = True
        '
        'btnAPSelectAll
        '
        Me.btnAPSelectAll.Location = New System.Drawing.Point(276, 508)
        Me.btnAPSelectAll.Name = "btnAPSelectAll"
        Me.btnAPSelectAll.Size = New System.Drawing.Size(80, 30)
        Me.btnAPSelectAll.TabIndex = 135
        Me.btnAPSelectAll.Text = "Select All"
        Me.btnAPSelectAll.UseVisualStyleBackColor = True
        '
        'btnFPDelete
        '
        Me.btnFPDelete.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.btnFPDelete.Location = New System.Drawing.Point(128, 508)
        Me.btnFPDelete.Name = "btnFPDelete"
        Me.btnFPDelete.Size = New System.Drawing.Size(100, 30)
        Me.btnFPDelete.TabIndex = 137
        Me.btnFPDelete.Text = "Delete &Item(s)"
        Me.btnFPDelete.UseVisualStyleBackColor = True
        '
        'btnFPAdd
        '
        Me.btnFPAdd.Location = New System.Drawing.Point(530, 508)
        Me.btnFPAdd.Name = "btnFPAdd"
        Me.btnFPAdd.Size = New System.Drawing.Size(105, 30)
        Me.btnFPAdd.TabIndex = 132
        Me.btnFPAdd.Text = "Add FP To &List"
        Me.btnFPAdd.UseVisualStyleBackColor = True
        '
        'btnFPInsert
        '
        Me.btnFPInsert.Location = New System.Drawing.Point(649, 508)
        Me.btnFPInsert.Name = "btnFPInsert"
        Me.btnFPInsert.Size = New System.Drawing.Size(105, 30)
        Me.btnFPInsert.TabIndex = 134
        Me.btnFPInsert.Text = "Insert &FP in List"
        Me.btnFPInsert.UseVisualStyleBackColor = True
        '
        'btnLegAdd
        '
        Me.btnLegAdd.Location = New System.Drawing.Point(897, 368)
        Me.btnLegAdd.Name = "btnLegAdd"
        Me.btnLegAdd.Size = New System.Drawing.Size(95, 29)
        Me.btnLegAdd.TabIndex = 153
        Me.btnLegAdd.Text = "&Add Leg"
        Me.btnLegAdd.UseVisualStyleBackColor = True
        '
        'btnLegDelete
        '
        Me.btnLegDelete.Location = New System.Drawing.Point(897, 448)
        Me.btnLegDelete.Name = "btnLegDelete"
        Me.btnLegDelete.Size = New System.Drawing.Size(95, 29)
        Me.btnLegDelete.TabIndex = 157
        Me.btnLegDelete.Text = "&Delete Leg"
        Me.btnLegDelete.UseVisualStyleBackColor = True
        '
        'btnLegSave
        '
        Me.btnLegSave.Location = New System.Drawing.Point(897, 328)
        Me.btnLegSave.Name = "btnLegSave"
        Me.btnLegSave.Size = New System.Drawing.Size(95, 29)
        Me.btnLegSave.TabIndex = 130
        Me.btnLegSave.Text = "&Save Edits "
        Me.btnLegSave.UseVisualStyleBackColor = True
        '
        'btnFPNew
        '
        Me.btnFPNew.Location = New System.Drawing.Point(770, 508)
        Me.btnFPNew.Name = "btnFPNew"
        Me.btnFPNew.Size = New System.Drawing.Size(105, 30)
        Me.btnFPNew.TabIndex = 131
        Me.btnFPNew.Text = "Start &New FP"
        Me.btnFPNew.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rbF)
        Me.GroupBox4.Controls.Add(Me.rbR)
        Me.GroupBox4.Location = New System.Drawing.Point(929, 262)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(60, 45)
        Me.GroupBox4.TabIndex = 163
        Me.GroupBox4.TabStop = False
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
        'chkWed
        '
        Me.chkWed.AutoSize = True
        Me.chkWed.Location = New System.Drawing.Point(462, 227)
        Me.chkWed.Name = "chkWed"
        Me.chkWed.Size = New System.Drawing.Size(15, 14)
        Me.chkWed.TabIndex = 177
        Me.chkWed.UseVisualStyleBackColor = True
        '
        'chkSat
        '
        Me.chkSat.AutoSize = True
        Me.chkSat.Location = New System.Drawing.Point(508, 227)
        Me.chkSat.Name = "chkSat"
        Me.chkSat.Size = New System.Drawing.Size(15, 14)
        Me.chkSat.TabIndex = 180
        Me.chkSat.UseVisualStyleBackColor = True
        '
        'lblDOW
        '
        Me.lblDOW.AutoSize = True
        Me.lblDOW.Location = New System.Drawing.Point(413, 210)
        Me.lblDOW.Name = "lblDOW"
        Me.lblDOW.Size = New System.Drawing.Size(109, 13)
        Me.lblDOW.TabIndex = 173
        Me.lblDOW.Text = "S   M   T  W  T   F   S"
        '
        'chkFri
        '
        Me.chkFri.AutoSize = True
        Me.chkFri.Location = New System.Drawing.Point(493, 227)
        Me.chkFri.Name = "chkFri"
        Me.chkFri.Size = New System.Drawing.Size(15, 14)
        Me.chkFri.TabIndex = 179
        Me.chkFri.UseVisualStyleBackColor = True
        '
        'chkThu
        '
        Me.chkThu.AutoSize = True
        Me.chkThu.Location = New System.Drawing.Point(477, 227)
        Me.chkThu.Name = "chkThu"
        Me.chkThu.Size = New System.Drawing.Size(15, 14)
        Me.chkThu.TabIndex = 178
        Me.chkThu.UseVisualStyleBackColor = True
        '
        'chkTue
        '
        Me.chkTue.AutoSize = True
        Me.chkTue.Location = New System.Drawing.Point(446, 227)
        Me.chkTue.Name = "chkTue"
        Me.chkTue.Size = New System.Drawing.Size(15, 14)
        Me.chkTue.TabIndex = 176
        Me.chkTue.UseVisualStyleBackColor = True
        '
        'chkMon
        '
        Me.chkMon.AutoSize = True
        Me.chkMon.Location = New System.Drawing.Point(428, 227)
        Me.chkMon.Name = "chkMon"
        Me.chkMon.Size = New System.Drawing.Size(15, 14)
        Me.chkMon.TabIndex = 175
        Me.chkMon.UseVisualStyleBackColor = True
        '
        'chkSun
        '
        Me.chkSun.AllowDrop = True
        Me.chkSun.AutoSize = True
        Me.chkSun.Location = New System.Drawing.Point(411, 227)
        Me.chkSun.Name = "chkSun"
        Me.chkSun.Size = New System.Drawing.Size(15, 14)
        Me.chkSun.TabIndex = 174
        Me.chkSun.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(714, 310)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(142, 13)
        Me.Label29.TabIndex = 192
        Me.Label29.Text = " S    M    T    W    T     F     S"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(429, 310)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(285, 13)
        Me.Label24.TabIndex = 186
        Me.Label24.Text = "Departs       To        Arrives       Flight    TNG     Alt.     F/R  " & _
            ""
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(274, 268)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(87, 13)
        Me.Label20.TabIndex = 182
        Me.Label20.Text = "AIRPORTS IN"
        '
        'btnFPTextEdit
        '
        Me.btnFPTextEdit.Location = New System.Drawing.Point(19, 508)
        Me.btnFPTextEdit.Name = "btnFPTextEdit"
        Me.btnFPTextEdit.Size = New System.Drawing.Size(100, 30)
        Me.btnFPTextEdit.TabIndex = 138
        Me.btnFPTextEdit.Text = "&Open Text Editor"
        Me.btnFPTextEdit.UseVisualStyleBackColor = True
        '
        'btnFPSave
        '
        Me.btnFPSave.Location = New System.Drawing.Point(410, 508)
        Me.btnFPSave.Name = "btnFPSave"
        Me.btnFPSave.Size = New System.Drawing.Size(105, 30)
        Me.btnFPSave.TabIndex = 133
        Me.btnFPSave.Text = "&Update FP in List"
        Me.btnFPSave.UseVisualStyleBackColor = True
        '
        'lbAP
        '
        Me.lbAP.FormattingEnabled = True
        Me.lbAP.HorizontalScrollbar = True
        Me.lbAP.Location = New System.Drawing.Point(244, 324)
        Me.lbAP.Name = "lbAP"
        Me.lbAP.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbAP.Size = New System.Drawing.Size(146, 173)
        Me.lbAP.Sorted = True
        Me.lbAP.TabIndex = 184
        '
        'lbLegs
        '
        Me.lbLegs.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lbLegs.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbLegs.FormattingEnabled = True
        Me.lbLegs.HorizontalExtent = 500
        Me.lbLegs.Location = New System.Drawing.Point(404, 326)
        Me.lbLegs.Name = "lbLegs"
        Me.lbLegs.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbLegs.Size = New System.Drawing.Size(477, 173)
        Me.lbLegs.TabIndex = 185
        '
        'lblFN
        '
        Me.lblFN.AutoSize = True
        Me.lblFN.Location = New System.Drawing.Point(405, 254)
        Me.lblFN.Name = "lblFN"
        Me.lblFN.Size = New System.Drawing.Size(52, 13)
        Me.lblFN.TabIndex = 164
        Me.lblFN.Text = "Flight No."
        '
        'tbFN
        '
        Me.tbFN.Location = New System.Drawing.Point(405, 270)
        Me.tbFN.Name = "tbFN"
        Me.tbFN.Size = New System.Drawing.Size(52, 20)
        Me.tbFN.TabIndex = 124
        '
        'tbAlt
        '
        Me.tbAlt.Location = New System.Drawing.Point(873, 270)
        Me.tbAlt.Name = "tbAlt"
        Me.tbAlt.Size = New System.Drawing.Size(42, 20)
        Me.tbAlt.TabIndex = 129
        '
        'lblDepTime
        '
        Me.lblDepTime.AutoSize = True
        Me.lblDepTime.Location = New System.Drawing.Point(589, 254)
        Me.lblDepTime.Name = "lblDepTime"
        Me.lblDepTime.Size = New System.Drawing.Size(80, 13)
        Me.lblDepTime.TabIndex = 169
        Me.lblDepTime.Text = "Departure Time"
        '
        'lblOrig
        '
        Me.lblOrig.AutoSize = True
        Me.lblOrig.Location = New System.Drawing.Point(510, 254)
        Me.lblOrig.Name = "lblOrig"
        Me.lblOrig.Size = New System.Drawing.Size(30, 13)
        Me.lblOrig.TabIndex = 167
        Me.lblOrig.Text = "From"
        '
        'lblAlt
        '
        Me.lblAlt.AutoSize = True
        Me.lblAlt.Location = New System.Drawing.Point(871, 254)
        Me.lblAlt.Name = "lblAlt"
        Me.lblAlt.Size = New System.Drawing.Size(49, 13)
        Me.lblAlt.TabIndex = 181
        Me.lblAlt.Text = "Alt.('00's)"
        '
        'lblArrTime
        '
        Me.lblArrTime.AutoSize = True
        Me.lblArrTime.Location = New System.Drawing.Point(793, 254)
        Me.lblArrTime.Name = "lblArrTime"
        Me.lblArrTime.Size = New System.Drawing.Size(71, 13)
        Me.lblArrTime.TabIndex = 172
        Me.lblArrTime.Text = "Override ETA"
        '
        'lblDest
        '
        Me.lblDest.AutoSize = True
        Me.lblDest.Location = New System.Drawing.Point(714, 254)
        Me.lblDest.Name = "lblDest"
        Me.lblDest.Size = New System.Drawing.Size(20, 13)
        Me.lblDest.TabIndex = 170
        Me.lblDest.Text = "To"
        '
        'tbDepTime
        '
        Me.tbDepTime.AllowDrop = True
        Me.tbDepTime.Location = New System.Drawing.Point(596, 270)
        Me.tbDepTime.Name = "tbDepTime"
        Me.tbDepTime.Size = New System.Drawing.Size(65, 20)
        Me.tbDepTime.TabIndex = 126
        '
        'tbUserETA
        '
        Me.tbUserETA.Location = New System.Drawing.Point(797, 270)
        Me.tbUserETA.Name = "tbUserETA"
        Me.tbUserETA.Size = New System.Drawing.Size(64, 20)
        Me.tbUserETA.TabIndex = 128
        '
        'tbDest
        '
        Me.tbDest.Location = New System.Drawing.Point(674, 270)
        Me.tbDest.Name = "tbDest"
        Me.tbDest.Size = New System.Drawing.Size(110, 20)
        Me.tbDest.TabIndex = 127
        '
        'tbOrig
        '
        Me.tbOrig.Location = New System.Drawing.Point(472, 270)
        Me.tbOrig.Name = "tbOrig"
        Me.tbOrig.Size = New System.Drawing.Size(110, 20)
        Me.tbOrig.TabIndex = 125
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(776, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(99, 13)
        Me.Label8.TabIndex = 152
        Me.Label8.Text = "AIRCRAFT LIST"
        '
        'lblTailNumber
        '
        Me.lblTailNumber.AutoSize = True
        Me.lblTailNumber.Location = New System.Drawing.Point(687, 95)
        Me.lblTailNumber.Name = "lblTailNumber"
        Me.lblTailNumber.Size = New System.Drawing.Size(30, 13)
        Me.lblTailNumber.TabIndex = 156
        Me.lblTailNumber.Text = "Reg."
        '
        'tbTailNumber
        '
        Me.tbTailNumber.Location = New System.Drawing.Point(717, 92)
        Me.tbTailNumber.Name = "tbTailNumber"
        Me.tbTailNumber.Size = New System.Drawing.Size(55, 20)
        Me.tbTailNumber.TabIndex = 158
        '
        'lblLevel
        '
        Me.lblLevel.AutoSize = True
        Me.lblLevel.Location = New System.Drawing.Point(412, 170)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(83, 13)
        Me.lblLevel.TabIndex = 145
        Me.lblLevel.Text = "Active Level (%)"
        '
        'tbLevel
        '
        Me.tbLevel.Location = New System.Drawing.Point(499, 167)
        Me.tbLevel.Name = "tbLevel"
        Me.tbLevel.Size = New System.Drawing.Size(24, 20)
        Me.tbLevel.TabIndex = 146
        '
        'cbAC
        '
        Me.cbAC.DropDownHeight = 250
        Me.cbAC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAC.FormattingEnabled = True
        Me.cbAC.IntegralHeight = False
        Me.cbAC.Location = New System.Drawing.Point(689, 62)
        Me.cbAC.Name = "cbAC"
        Me.cbAC.Size = New System.Drawing.Size(299, 21)
        Me.cbAC.TabIndex = 151
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(475, 139)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(312, 13)
        Me.Label2.TabIndex = 147
        Me.Label2.Text = "LEG LIST/FLIGHT PLAN EDITOR - Target Version(s):"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuAircraft, Me.mnuAirports, Me.mnuHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1007, 24)
        Me.MenuStrip1.TabIndex = 171
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile_New, Me.mnuFile_Open, Me.mnuFile_Append, Me.ToolStripSeparator3, Me.mnuFile_OpenTrafficBGL, Me.mnuFile_AppendTrafficBGL, Me.ToolStripSeparator4, Me.mnuFile_Reload, Me.ToolStripSeparator7, Me.mnuFile_SubsetInc, Me.mnuFile_SubsetExc, Me.ToolStripSeparator8, Me.mnuFile_Save, Me.mnuFile_SaveAs, Me.ToolStripSeparator2, Me.mnuFile_Compile, Me.mnuFile_CompileUnprotected, Me.mnuFile_CompileAgain, Me.ToolStripSeparator15, Me.mnuFile_ValidateList, Me.mnuFile_ValidateFiles, Me.mnuFile_SuppressWarnings, Me.ToolStripSeparator6, Me.mnuFile_ConvertFP, Me.mnuFile_ConvertTraffic, Me.mnuFile_FindFS9Files, Me.ToolStripSeparator14, Me.mnuFile_Advance, Me.mnuFile_Retard, Me.mnuFile_AdjustFSXDays, Me.ToolStripSeparator16, Me.mnuFile_Exit})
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
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(269, 6)
        '
        'mnuFile_ValidateList
        '
        Me.mnuFile_ValidateList.Name = "mnuFile_ValidateList"
        Me.mnuFile_ValidateList.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_ValidateList.Text = "&Validate FP List"
        '
        'mnuFile_ValidateFiles
        '
        Me.mnuFile_ValidateFiles.Name = "mnuFile_ValidateFiles"
        Me.mnuFile_ValidateFiles.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_ValidateFiles.Text = "Validate Traffic Files"
        '
        'mnuFile_SuppressWarnings
        '
        Me.mnuFile_SuppressWarnings.CheckOnClick = True
        Me.mnuFile_SuppressWarnings.Name = "mnuFile_SuppressWarnings"
        Me.mnuFile_SuppressWarnings.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_SuppressWarnings.Text = "Suppress Validation Warnings"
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
        Me.mnuFile_ConvertFP.Text = "Convert FS9 FP List to FSX"
        '
        'mnuFile_ConvertTraffic
        '
        Me.mnuFile_ConvertTraffic.Name = "mnuFile_ConvertTraffic"
        Me.mnuFile_ConvertTraffic.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_ConvertTraffic.Text = "Convert FS9 Traffic Files to FSX"
        '
        'mnuFile_FindFS9Files
        '
        Me.mnuFile_FindFS9Files.Name = "mnuFile_FindFS9Files"
        Me.mnuFile_FindFS9Files.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_FindFS9Files.Text = "Find FS9 Traffic Files"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(269, 6)
        '
        'mnuFile_Advance
        '
        Me.mnuFile_Advance.Name = "mnuFile_Advance"
        Me.mnuFile_Advance.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_Advance.Text = "Advance to Summer Time"
        '
        'mnuFile_Retard
        '
        Me.mnuFile_Retard.Name = "mnuFile_Retard"
        Me.mnuFile_Retard.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_Retard.Text = "Retard to Standard Time"
        '
        'mnuFile_AdjustFSXDays
        '
        Me.mnuFile_AdjustFSXDays.Name = "mnuFile_AdjustFSXDays"
        Me.mnuFile_AdjustFSXDays.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_AdjustFSXDays.Text = "Adjust Day-Encoding"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(269, 6)
        '
        'mnuFile_Exit
        '
        Me.mnuFile_Exit.Name = "mnuFile_Exit"
        Me.mnuFile_Exit.Size = New System.Drawing.Size(272, 22)
        Me.mnuFile_Exit.Text = "Exit"
        '
        'mnuAircraft
        '
        Me.mnuAircraft.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAircraft_Load, Me.mnuAircraft_Append, Me.ToolStripSeparator1, Me.mnuAircraft_Create, Me.mnuAircraft_Add, Me.mnuAircraft_Modify, Me.mnuAircraft_RestoreCruise, Me.mnuAircraft_TextEditor, Me.ToolStripSeparator9, Me.mnuAircraft_Delete, Me.mnuAircraft_DeleteUnused, Me.mnuAircraft_Clear, Me.ToolStripSeparator5, Me.mnuAircraft_Save, Me.mnuAircraft_SaveAs, Me.ToolStripSeparator18, Me.mnuAircraft_FindACInTraffic})
        Me.mnuAircraft.Name = "mnuAircraft"
        Me.mnuAircraft.Size = New System.Drawing.Size(62, 20)
        Me.mnuAircraft.Text = "Aircraft"
        '
        'mnuAircraft_Load
        '
        Me.mnuAircraft_Load.Name = "mnuAircraft_Load"
        Me.mnuAircraft_Load.Size = New System.Drawing.Size(297, 22)
        Me.mnuAircraft_Load.Text = "&Load New Aircraft File"
        '
        'mnuAircraft_Append
        '
        Me.mnuAircraft_Append.Name = "mnuAircraft_Append"
        Me.mnuAircraft_Append.Size = New System.Drawing.Size(297, 22)
        Me.mnuAircraft_Append.Text = "&Append Aircraft File"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(294, 6)
        '
        'mnuAircraft_Create
        '
        Me.mnuAircraft_Create.Name = "mnuAircraft_Create"
        Me.mnuAircraft_Create.Size = New System.Drawing.Size(297, 22)
        Me.mnuAircraft_Create.Text = "Create New Aircraft List"
        '
        'mnuAircraft_Add
        '
        Me.mnuAircraft_Add.Name = "mnuAircraft_Add"
        Me.mnuAircraft_Add.Size = New System.Drawing.Size(297, 22)
        Me.mnuAircraft_Add.Text = "Add &New Aircraft"
        '
        'mnuAircraft_Modify
        '
        Me.mnuAircraft_Modify.Name = "mnuAircraft_Modify"
        Me.mnuAircraft_Modify.Size = New System.Drawing.Size(297, 22)
        Me.mnuAircraft_Modify.Text = "&Modify Selected Aircraft"
        '
        'mnuAircraft_RestoreCruise
        '
        Me.mnuAircraft_RestoreCruise.Name = "mnuAircraft_RestoreCruise"
        Me.mnuAircraft_RestoreCruise.Size = New System.Drawing.Size(297, 22)
        Me.mnuAircraft_RestoreCruise.Text = "Restore Cruise Speeds"
        '
        'mnuAircraft_TextEditor
        '
        Me.mnuAircraft_TextEditor.Name = "mnuAircraft_TextEditor"
        Me.mnuAircraft_TextEditor.Size = New System.Drawing.Size(297, 22)
        Me.mnuAircraft_TextEditor.Text = "Send Aircraft List to Text &Editor"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(294, 6)
        '
        'mnuAircraft_Delete
        '
        Me.mnuAircraft_Delete.Name = "mnuAircraft_Delete"
        Me.mnuAircraft_Delete.Size = New System.Drawing.Size(297, 22)
        Me.mnuAircraft_Delete.Text = "&Delete Selected Aircraft"
        '
        'mnuAircraft_DeleteUnused
        '
        Me.mnuAircraft_DeleteUnused.Name = "mnuAircraft_DeleteUnused"
        Me.mnuAircraft_DeleteUnused.Size = New System.Drawing.Size(297, 22)
        Me.mnuAircraft_DeleteUnused.Text = "Delete &Unused Aircraft"
        '
        'mnuAircraft_Clear
        '
        Me.mnuAircraft_Clear.Name = "mnuAircraft_Clear"
        Me.mnuAircraft_Clear.Size = New System.Drawing.Size(297, 22)
        Me.mnuAircraft_Clear.Text = "&Clear Aircraft List"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(294, 6)
        '
        'mnuAircraft_Save
        '
        Me.mnuAircraft_Save.Name = "mnuAircraft_Save"
        Me.mnuAircraft_Save.Size = New System.Drawing.Size(297, 22)
        Me.mnuAircraft_Save.Text = "&Save Aircraft List"
        '
        'mnuAircraft_SaveAs
        '
        Me.mnuAircraft_SaveAs.Name = "mnuAircraft_SaveAs"
        Me.mnuAircraft_SaveAs.Size = New System.Drawing.Size(297, 22)
        Me.mnuAircraft_SaveAs.Text = "Save As . . ."
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(294, 6)
        '
        'mnuAircraft_FindACInTraffic
        '
        Me.mnuAircraft_FindACInTraffic.Name = "mnuAircraft_FindACInTraffic"
        Me.mnuAircraft_FindACInTraffic.Size = New System.Drawing.Size(297, 22)
        Me.mnuAircraft_FindACInTraffic.Text = "Find Selected Aircraft in Traffic Files"
        '
        'mnuAirports
        '
        Me.mnuAirports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAirports_Find, Me.ToolStripSeparator10, Me.mnuAirports_ArrDep, Me.ToolStripSeparator11, Me.mnuAirports_LocalTime, Me.mnuAirports_Edit, Me.mnuAirport_BulkUpdate, Me.ToolStripSeparator12, Me.mnuAirports_GetAirports, Me.mnuAirports_Subset, Me.mnuAirport_UseMaster, Me.ToolStripSeparator13, Me.mnuAirports_SaveList, Me.mnuAirports_SelList, Me.ToolStripSeparator17, Me.mnuAirports_IDNonStockAPs})
        Me.mnuAirports.Name = "mnuAirports"
        Me.mnuAirports.Size = New System.Drawing.Size(65, 20)
        Me.mnuAirports.Text = "Airports"
        '
        'mnuAirports_Find
        '
        Me.mnuAirports_Find.Name = "mnuAirports_Find"
        Me.mnuAirports_Find.Size = New System.Drawing.Size(310, 22)
        Me.mnuAirports_Find.Text = "&Get Airport Information"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(307, 6)
        '
        'mnuAirports_ArrDep
        '
        Me.mnuAirports_ArrDep.Name = "mnuAirports_ArrDep"
        Me.mnuAirports_ArrDep.Size = New System.Drawing.Size(310, 22)
        Me.mnuAirports_ArrDep.Text = "&Arrivals / Departures"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(307, 6)
        '
        'mnuAirports_LocalTime
        '
        Me.mnuAirports_LocalTime.Name = "mnuAirports_LocalTime"
        Me.mnuAirports_LocalTime.Size = New System.Drawing.Size(310, 22)
        Me.mnuAirports_LocalTime.Text = "Change Local &Time Offset"
        '
        'mnuAirports_Edit
        '
        Me.mnuAirports_Edit.Name = "mnuAirports_Edit"
        Me.mnuAirports_Edit.Size = New System.Drawing.Size(310, 22)
        Me.mnuAirports_Edit.Text = "&Edit/Add Airport"
        '
        'mnuAirport_BulkUpdate
        '
        Me.mnuAirport_BulkUpdate.Name = "mnuAirport_BulkUpdate"
        Me.mnuAirport_BulkUpdate.Size = New System.Drawing.Size(310, 22)
        Me.mnuAirport_BulkUpdate.Text = "&Bulk Airport Update"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(307, 6)
        '
        'mnuAirports_GetAirports
        '
        Me.mnuAirports_GetAirports.Name = "mnuAirports_GetAirports"
        Me.mnuAirports_GetAirports.Size = New System.Drawing.Size(310, 22)
        Me.mnuAirports_GetAirports.Text = "&Collect Airports"
        '
        'mnuAirports_Subset
        '
        Me.mnuAirports_Subset.Name = "mnuAirports_Subset"
        Me.mnuAirports_Subset.Size = New System.Drawing.Size(310, 22)
        Me.mnuAirports_Subset.Text = "Customize AirportList.dat"
        '
        'mnuAirport_UseMaster
        '
        Me.mnuAirport_UseMaster.Checked = True
        Me.mnuAirport_UseMaster.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuAirport_UseMaster.Name = "mnuAirport_UseMaster"
        Me.mnuAirport_UseMaster.Size = New System.Drawing.Size(310, 22)
        Me.mnuAirport_UseMaster.Text = "Use &Master Airport List"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(307, 6)
        '
        'mnuAirports_SaveList
        '
        Me.mnuAirports_SaveList.BackColor = System.Drawing.SystemColors.Control
        Me.mnuAirports_SaveList.Name = "mnuAirports_SaveList"
        Me.mnuAirports_SaveList.Size = New System.Drawing.Size(310, 22)
        Me.mnuAirports_SaveList.Text = "&Save Selected Airports List"
        '
        'mnuAirports_SelList
        '
        Me.mnuAirports_SelList.Name = "mnuAirports_SelList"
        Me.mnuAirports_SelList.Size = New System.Drawing.Size(310, 22)
        Me.mnuAirports_SelList.Text = "Select Airports from List"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(307, 6)
        '
        'mnuAirports_IDNonStockAPs
        '
        Me.mnuAirports_IDNonStockAPs.Checked = True
        Me.mnuAirports_IDNonStockAPs.CheckOnClick = True
        Me.mnuAirports_IDNonStockAPs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuAirports_IDNonStockAPs.Name = "mnuAirports_IDNonStockAPs"
        Me.mnuAirports_IDNonStockAPs.Size = New System.Drawing.Size(310, 22)
        Me.mnuAirports_IDNonStockAPs.Text = "Identify Non-Stock Airports on Compile"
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
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(60, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(118, 13)
        Me.Label1.TabIndex = 143
        Me.Label1.Text = "FLIGHT PLAN LIST"
        '
        'lbFP
        '
        Me.lbFP.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lbFP.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbFP.FormattingEnabled = True
        Me.lbFP.HorizontalExtent = -1
        Me.lbFP.HorizontalScrollbar = True
        Me.lbFP.Location = New System.Drawing.Point(19, 64)
        Me.lbFP.Name = "lbFP"
        Me.lbFP.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbFP.Size = New System.Drawing.Size(209, 433)
        Me.lbFP.TabIndex = 141
        Me.lbFP.UseTabStops = False
        '
        'cbTimeZone
        '
        Me.cbTimeZone.FormattingEnabled = True
        Me.cbTimeZone.Location = New System.Drawing.Point(435, 64)
        Me.cbTimeZone.Name = "cbTimeZone"
        Me.cbTimeZone.Size = New System.Drawing.Size(220, 21)
        Me.cbTimeZone.TabIndex = 218
        '
        'chkFS9
        '
        Me.chkFS9.AutoSize = True
        Me.chkFS9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFS9.Location = New System.Drawing.Point(793, 139)
        Me.chkFS9.Name = "chkFS9"
        Me.chkFS9.Size = New System.Drawing.Size(48, 17)
        Me.chkFS9.TabIndex = 219
        Me.chkFS9.Text = "FS9"
        Me.chkFS9.UseVisualStyleBackColor = True
        '
        'chkFSX
        '
        Me.chkFSX.AutoSize = True
        Me.chkFSX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFSX.Location = New System.Drawing.Point(847, 139)
        Me.chkFSX.Name = "chkFSX"
        Me.chkFSX.Size = New System.Drawing.Size(49, 17)
        Me.chkFSX.TabIndex = 220
        Me.chkFSX.Text = "FSX"
        Me.chkFSX.UseVisualStyleBackColor = True
        '
        'FlightPlanner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1007, 548)
        Me.Controls.Add(Me.chkFSX)
        Me.Controls.Add(Me.chkFS9)
        Me.Controls.Add(Me.cbTimeZone)
        Me.Controls.Add(Me.chkIATA)
        Me.Controls.Add(Me.btnFindFP_All)
        Me.Controls.Add(Me.lbCity)
        Me.Controls.Add(Me.lblTNG)
        Me.Controls.Add(Me.chkTNG)
        Me.Controls.Add(Me.lblCons2)
        Me.Controls.Add(Me.lblCons1)
        Me.Controls.Add(Me.chkConsolidate)
        Me.Controls.Add(Me.btnReplaceAll)
        Me.Controls.Add(Me.btnReplace)
        Me.Controls.Add(Me.lblReplace)
        Me.Controls.Add(Me.tbReplace)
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
        Me.Controls.Add(Me.lblListChanged_LG)
        Me.Controls.Add(Me.lblListChanged_FP)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnLegInsert)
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
        Me.Controls.Add(Me.chkTue)
        Me.Controls.Add(Me.chkMon)
        Me.Controls.Add(Me.chkSun)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label24)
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
        Me.Name = "FlightPlanner"
        Me.Text = "AI Flight Planner"
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
