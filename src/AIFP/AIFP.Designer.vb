Namespace AIFP
Partial Class AIFP
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Me.lbCity = New System.Windows.Forms.ListBox()
    Me.lblTNG = New System.Windows.Forms.Label()
    Me.chkTNG = New System.Windows.Forms.CheckBox()
    Me.lblCons2 = New System.Windows.Forms.Label()
    Me.lblCons1 = New System.Windows.Forms.Label()
    Me.chkConsolidate = New System.Windows.Forms.CheckBox()
    Me.Label17 = New System.Windows.Forms.Label()
    Me.lblCallSign = New System.Windows.Forms.Label()
    Me.GroupBox6 = New System.Windows.Forms.GroupBox()
    Me.rbSumTime = New System.Windows.Forms.RadioButton()
    Me.rbStdTime = New System.Windows.Forms.RadioButton()
    Me.chkLocalTime = New System.Windows.Forms.CheckBox()
    Me.GroupBox5 = New System.Windows.Forms.GroupBox()
    Me.Label16 = New System.Windows.Forms.Label()
    Me.rbRefNo = New System.Windows.Forms.RadioButton()
    Me.rbTitle = New System.Windows.Forms.RadioButton()
    Me.lblDuration = New System.Windows.Forms.Label()
    Me.tbDuration = New System.Windows.Forms.TextBox()
    Me.lblDist = New System.Windows.Forms.Label()
    Me.lblETA = New System.Windows.Forms.Label()
    Me.tbETA = New System.Windows.Forms.TextBox()
    Me.tbDist = New System.Windows.Forms.TextBox()
    Me.lblACListChanged = New System.Windows.Forms.Label()
    Me.lblListChanged_LG = New System.Windows.Forms.Label()
    Me.lblListChanged_FP = New System.Windows.Forms.Label()
    Me.Label19 = New System.Windows.Forms.Label()
    Me.GroupBox3 = New System.Windows.Forms.GroupBox()
    Me.rbVFR = New System.Windows.Forms.RadioButton()
    Me.rbIFR = New System.Windows.Forms.RadioButton()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.rbWeek = New System.Windows.Forms.RadioButton()
    Me.rb24Hr = New System.Windows.Forms.RadioButton()
    Me.rb12Hr = New System.Windows.Forms.RadioButton()
    Me.rb8Hr = New System.Windows.Forms.RadioButton()
    Me.rb6Hr = New System.Windows.Forms.RadioButton()
    Me.rb4Hr = New System.Windows.Forms.RadioButton()
    Me.rb2Hr = New System.Windows.Forms.RadioButton()
    Me.rb1Hr = New System.Windows.Forms.RadioButton()
    Me.btnLegInsert = New System.Windows.Forms.Button()
    Me.btnFPAdd = New System.Windows.Forms.Button()
    Me.btnFPInsert = New System.Windows.Forms.Button()
    Me.btnLegAdd = New System.Windows.Forms.Button()
    Me.btnLegDelete = New System.Windows.Forms.Button()
    Me.btnLegSave = New System.Windows.Forms.Button()
    Me.btnFPNew = New System.Windows.Forms.Button()
    Me.GroupBox4 = New System.Windows.Forms.GroupBox()
    Me.rbF = New System.Windows.Forms.RadioButton()
    Me.rbR = New System.Windows.Forms.RadioButton()
    Me.chkWed = New System.Windows.Forms.CheckBox()
    Me.chkSat = New System.Windows.Forms.CheckBox()
    Me.lblDOW = New System.Windows.Forms.Label()
    Me.chkFri = New System.Windows.Forms.CheckBox()
    Me.chkThu = New System.Windows.Forms.CheckBox()
    Me.chkTue = New System.Windows.Forms.CheckBox()
    Me.chkMon = New System.Windows.Forms.CheckBox()
    Me.chkSun = New System.Windows.Forms.CheckBox()
    Me.Label29 = New System.Windows.Forms.Label()
    Me.Label24 = New System.Windows.Forms.Label()
    Me.Label20 = New System.Windows.Forms.Label()
    Me.btnFPSave = New System.Windows.Forms.Button()
    Me.lbAP = New System.Windows.Forms.ListBox()
    Me.cmnuAP = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.cmnuAP_AirportEditor = New System.Windows.Forms.ToolStripMenuItem()
    Me.cmnuAP_TimeOffset = New System.Windows.Forms.ToolStripMenuItem()
    Me.cmnuAP_AirportTree = New System.Windows.Forms.ToolStripMenuItem()
    Me.lbLegs = New System.Windows.Forms.ListBox()
    Me.lblFN = New System.Windows.Forms.Label()
    Me.tbFN = New System.Windows.Forms.TextBox()
    Me.tbAlt = New System.Windows.Forms.TextBox()
    Me.lblDepTime = New System.Windows.Forms.Label()
    Me.lblOrig = New System.Windows.Forms.Label()
    Me.lblAlt = New System.Windows.Forms.Label()
    Me.lblArrTime = New System.Windows.Forms.Label()
    Me.lblDest = New System.Windows.Forms.Label()
    Me.tbDepTime = New System.Windows.Forms.TextBox()
    Me.tbUserETA = New System.Windows.Forms.TextBox()
    Me.tbDest = New System.Windows.Forms.TextBox()
    Me.tbOrig = New System.Windows.Forms.TextBox()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.lblTailNumber = New System.Windows.Forms.Label()
    Me.tbTailNumber = New System.Windows.Forms.TextBox()
    Me.lblLevel = New System.Windows.Forms.Label()
    Me.tbLevel = New System.Windows.Forms.TextBox()
    Me.cbAC = New System.Windows.Forms.ComboBox()
    Me.cmnuAC = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.cmnuAC_AircraftEditor = New System.Windows.Forms.ToolStripMenuItem()
    Me.cmnuAC_Delete = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
    Me.cmnuAC_TextEditor = New System.Windows.Forms.ToolStripMenuItem()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
    Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFile_Open = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFile_Append = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuFile_OpenTrafficBGL = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFile_AppendTrafficBGL = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuFile_Reload = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuFile_Save = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFile_SaveAs = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuFile_Compile = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFile_CompileRaw = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFile_CompileAgain = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuFile_ValidateFiles = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFile_ConvertTraffic = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFile_FindFS9Files = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuFile_Exit = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFP = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFP_New = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFP_Clear = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuFP_Subset = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFP_Validate = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFP_Convert = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuFP_ArrDep = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuFP_FindReplace = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuFP_DeleteSelected = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFP_TextEditor = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuFP_Advance = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFP_Retard = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuFP_AdjustDays = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAircraft = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAC_Load = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAC_Append = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuAC_OpenEditor = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAC_Create = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAC_Modify = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAC_RestoreCruise = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAC_TextEditor = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuAC_DeleteSelected = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAC_DeleteUnused = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAC_Clear = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuAC_Save = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAC_SaveAs = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuAC_FindACInTraffic = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAirports = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAP_Find = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuAP_LocalTime = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAP_Edit = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAP_ConfirmTemp = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAP_BulkUpdate = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
    Me.mnuAP_GetAirports = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuOptions_DefaultFSX = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuOptions_Reload = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuOptions_NoBackup = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuOptions_SuppressWarnings = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuOptions_IDNonStockAPs = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuOptions_AllDrives = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuOptions_NoUpdates = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuHelp_Help = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuHelp_About = New System.Windows.Forms.ToolStripMenuItem()
    Me.mnuAP_ArrDep = New System.Windows.Forms.ToolStripMenuItem()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.lbFP = New System.Windows.Forms.ListBox()
    Me.cmnuFP = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.cmnuFP_TextEditor = New System.Windows.Forms.ToolStripMenuItem()
    Me.cmnuFP_Delete = New System.Windows.Forms.ToolStripMenuItem()
    Me.cbTimeZone = New System.Windows.Forms.ComboBox()
    Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
    Me.chkTarget_FS9 = New System.Windows.Forms.CheckBox()
    Me.chkTarget_FSX = New System.Windows.Forms.CheckBox()
    Me.chkUseIATA = New System.Windows.Forms.CheckBox()
    Me.chkVer_FS9 = New System.Windows.Forms.CheckBox()
    Me.chkVer_FSX = New System.Windows.Forms.CheckBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.GroupBox6.SuspendLayout()
    Me.GroupBox5.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    Me.GroupBox1.SuspendLayout()
    Me.GroupBox4.SuspendLayout()
    Me.cmnuAP.SuspendLayout()
    Me.cmnuAC.SuspendLayout()
    Me.MenuStrip1.SuspendLayout()
    Me.cmnuFP.SuspendLayout()
    Me.SuspendLayout()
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
    Me.lblCons2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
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
    'Label17
    '
    Me.Label17.AutoSize = True
    Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label17.Location = New System.Drawing.Point(406, 40)
    Me.Label17.Name = "Label17"
    Me.Label17.Size = New System.Drawing.Size(75, 13)
    Me.Label17.TabIndex = 160
    Me.Label17.Text = "TIME ZONE"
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
    Me.GroupBox6.Location = New System.Drawing.Point(314, 83)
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
    Me.GroupBox5.Location = New System.Drawing.Point(758, 83)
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
    Me.lblACListChanged.Location = New System.Drawing.Point(841, 41)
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
    Me.Label19.Location = New System.Drawing.Point(268, 159)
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
    Me.Label29.Location = New System.Drawing.Point(690, 310)
    Me.Label29.Name = "Label29"
    Me.Label29.Size = New System.Drawing.Size(178, 13)
    Me.Label29.TabIndex = 192
    Me.Label29.Text = " S    M    T    W   T     F    S   FileRef"
    '
    'Label24
    '
    Me.Label24.AutoSize = True
    Me.Label24.Location = New System.Drawing.Point(429, 310)
    Me.Label24.Name = "Label24"
    Me.Label24.Size = New System.Drawing.Size(264, 13)
    Me.Label24.TabIndex = 186
    Me.Label24.Text = "Departs     To         Arrives     Flight   TNG    Alt.   F/R  "
    '
    'Label20
    '
    Me.Label20.AutoSize = True
    Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label20.Location = New System.Drawing.Point(252, 143)
    Me.Label20.Name = "Label20"
    Me.Label20.Size = New System.Drawing.Size(128, 13)
    Me.Label20.TabIndex = 182
    Me.Label20.Text = "AIRPORTS USED BY"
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
    Me.lbAP.ContextMenuStrip = Me.cmnuAP
    Me.lbAP.FormattingEnabled = True
    Me.lbAP.HorizontalScrollbar = True
    Me.lbAP.Location = New System.Drawing.Point(244, 181)
    Me.lbAP.Name = "lbAP"
    Me.lbAP.Size = New System.Drawing.Size(146, 329)
    Me.lbAP.Sorted = True
    Me.lbAP.TabIndex = 184
    '
    'cmnuAP
    '
    Me.cmnuAP.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuAP_AirportEditor, Me.cmnuAP_TimeOffset, Me.cmnuAP_AirportTree})
    Me.cmnuAP.Name = "cmnu_lbAP"
    Me.cmnuAP.Size = New System.Drawing.Size(235, 70)
    '
    'cmnuAP_AirportEditor
    '
    Me.cmnuAP_AirportEditor.Name = "cmnuAP_AirportEditor"
    Me.cmnuAP_AirportEditor.Size = New System.Drawing.Size(234, 22)
    Me.cmnuAP_AirportEditor.Text = "Open Airport Editor"
    '
    'cmnuAP_TimeOffset
    '
    Me.cmnuAP_TimeOffset.Name = "cmnuAP_TimeOffset"
    Me.cmnuAP_TimeOffset.Size = New System.Drawing.Size(234, 22)
    Me.cmnuAP_TimeOffset.Text = "Change Local Time offset"
    '
    'cmnuAP_AirportTree
    '
    Me.cmnuAP_AirportTree.Name = "cmnuAP_AirportTree"
    Me.cmnuAP_AirportTree.Size = New System.Drawing.Size(234, 22)
    Me.cmnuAP_AirportTree.Text = "AirportTree"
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
    Me.Label8.Location = New System.Drawing.Point(736, 41)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(99, 13)
    Me.Label8.TabIndex = 152
    Me.Label8.Text = "AIRCRAFT LIST"
    '
    'lblTailNumber
    '
    Me.lblTailNumber.AutoSize = True
    Me.lblTailNumber.Location = New System.Drawing.Point(647, 95)
    Me.lblTailNumber.Name = "lblTailNumber"
    Me.lblTailNumber.Size = New System.Drawing.Size(30, 13)
    Me.lblTailNumber.TabIndex = 156
    Me.lblTailNumber.Text = "Reg."
    '
    'tbTailNumber
    '
    Me.tbTailNumber.Location = New System.Drawing.Point(677, 92)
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
    Me.cbAC.ContextMenuStrip = Me.cmnuAC
    Me.cbAC.DropDownHeight = 250
    Me.cbAC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbAC.FormattingEnabled = True
    Me.cbAC.IntegralHeight = False
    Me.cbAC.Location = New System.Drawing.Point(649, 62)
    Me.cbAC.Name = "cbAC"
    Me.cbAC.Size = New System.Drawing.Size(299, 21)
    Me.cbAC.TabIndex = 151
    '
    'cmnuAC
    '
    Me.cmnuAC.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuAC_AircraftEditor, Me.cmnuAC_Delete, Me.ToolStripSeparator16, Me.cmnuAC_TextEditor})
    Me.cmnuAC.Name = "cmnu_cbAC"
    Me.cmnuAC.Size = New System.Drawing.Size(225, 76)
    '
    'cmnuAC_AircraftEditor
    '
    Me.cmnuAC_AircraftEditor.Name = "cmnuAC_AircraftEditor"
    Me.cmnuAC_AircraftEditor.Size = New System.Drawing.Size(224, 22)
    Me.cmnuAC_AircraftEditor.Text = "Open Aircraft Editor"
    '
    'cmnuAC_Delete
    '
    Me.cmnuAC_Delete.Name = "cmnuAC_Delete"
    Me.cmnuAC_Delete.Size = New System.Drawing.Size(224, 22)
    Me.cmnuAC_Delete.Text = "Delete Selected Aircraft"
    '
    'ToolStripSeparator16
    '
    Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
    Me.ToolStripSeparator16.Size = New System.Drawing.Size(221, 6)
    '
    'cmnuAC_TextEditor
    '
    Me.cmnuAC_TextEditor.Name = "cmnuAC_TextEditor"
    Me.cmnuAC_TextEditor.Size = New System.Drawing.Size(224, 22)
    Me.cmnuAC_TextEditor.Text = "Send List to Text Editor"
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
    Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuFP, Me.mnuAircraft, Me.mnuAirports, Me.mnuOptions, Me.mnuHelp})
    Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
    Me.MenuStrip1.Name = "MenuStrip1"
    Me.MenuStrip1.Size = New System.Drawing.Size(1007, 24)
    Me.MenuStrip1.TabIndex = 171
    Me.MenuStrip1.Text = "MenuStrip1"
    '
    'mnuFile
    '
    Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile_Open, Me.mnuFile_Append, Me.ToolStripSeparator3, Me.mnuFile_OpenTrafficBGL, Me.mnuFile_AppendTrafficBGL, Me.ToolStripSeparator4, Me.mnuFile_Reload, Me.ToolStripSeparator7, Me.mnuFile_Save, Me.mnuFile_SaveAs, Me.ToolStripSeparator2, Me.mnuFile_Compile, Me.mnuFile_CompileRaw, Me.mnuFile_CompileAgain, Me.ToolStripSeparator15, Me.mnuFile_ValidateFiles, Me.mnuFile_ConvertTraffic, Me.mnuFile_FindFS9Files, Me.ToolStripSeparator14, Me.mnuFile_Exit})
    Me.mnuFile.Name = "mnuFile"
    Me.mnuFile.Size = New System.Drawing.Size(46, 20)
    Me.mnuFile.Text = "Files"
    '
    'mnuFile_Open
    '
    Me.mnuFile_Open.Name = "mnuFile_Open"
    Me.mnuFile_Open.Size = New System.Drawing.Size(272, 22)
    Me.mnuFile_Open.Text = "&Open TTools File Set"
    '
    'mnuFile_Append
    '
    Me.mnuFile_Append.Name = "mnuFile_Append"
    Me.mnuFile_Append.Size = New System.Drawing.Size(272, 22)
    Me.mnuFile_Append.Text = "&Append      """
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
    Me.mnuFile_Reload.Text = "&Reload Last File"
    '
    'ToolStripSeparator7
    '
    Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
    Me.ToolStripSeparator7.Size = New System.Drawing.Size(269, 6)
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
    'mnuFile_CompileRaw
    '
    Me.mnuFile_CompileRaw.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
    Me.mnuFile_CompileRaw.Name = "mnuFile_CompileRaw"
    Me.mnuFile_CompileRaw.Size = New System.Drawing.Size(272, 22)
    Me.mnuFile_CompileRaw.Text = "Compile Raw"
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
    'mnuFile_ValidateFiles
    '
    Me.mnuFile_ValidateFiles.Name = "mnuFile_ValidateFiles"
    Me.mnuFile_ValidateFiles.Size = New System.Drawing.Size(272, 22)
    Me.mnuFile_ValidateFiles.Text = "Validate Traffic Files"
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
    'mnuFile_Exit
    '
    Me.mnuFile_Exit.Name = "mnuFile_Exit"
    Me.mnuFile_Exit.Size = New System.Drawing.Size(272, 22)
    Me.mnuFile_Exit.Text = "Exit"
    '
    'mnuFP
    '
    Me.mnuFP.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFP_New, Me.mnuFP_Clear, Me.ToolStripSeparator8, Me.mnuFP_Subset, Me.mnuFP_Validate, Me.mnuFP_Convert, Me.ToolStripSeparator6, Me.mnuFP_ArrDep, Me.ToolStripSeparator19, Me.mnuFP_FindReplace, Me.ToolStripSeparator11, Me.mnuFP_DeleteSelected, Me.mnuFP_TextEditor, Me.ToolStripSeparator17, Me.mnuFP_Advance, Me.mnuFP_Retard, Me.mnuFP_AdjustDays})
    Me.mnuFP.Name = "mnuFP"
    Me.mnuFP.Size = New System.Drawing.Size(85, 20)
    Me.mnuFP.Text = "Flight Plans"
    '
    'mnuFP_New
    '
    Me.mnuFP_New.Name = "mnuFP_New"
    Me.mnuFP_New.Size = New System.Drawing.Size(247, 22)
    Me.mnuFP_New.Text = "Start New File Set"
    '
    'mnuFP_Clear
    '
    Me.mnuFP_Clear.Name = "mnuFP_Clear"
    Me.mnuFP_Clear.Size = New System.Drawing.Size(247, 22)
    Me.mnuFP_Clear.Text = "Delete All Flight Plans"
    '
    'ToolStripSeparator8
    '
    Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
    Me.ToolStripSeparator8.Size = New System.Drawing.Size(244, 6)
    '
    'mnuFP_Subset
    '
    Me.mnuFP_Subset.Name = "mnuFP_Subset"
    Me.mnuFP_Subset.Size = New System.Drawing.Size(247, 22)
    Me.mnuFP_Subset.Text = "Subset"
    '
    'mnuFP_Validate
    '
    Me.mnuFP_Validate.Name = "mnuFP_Validate"
    Me.mnuFP_Validate.Size = New System.Drawing.Size(247, 22)
    Me.mnuFP_Validate.Text = "Validate"
    '
    'mnuFP_Convert
    '
    Me.mnuFP_Convert.Name = "mnuFP_Convert"
    Me.mnuFP_Convert.Size = New System.Drawing.Size(247, 22)
    Me.mnuFP_Convert.Text = "Convert for FSX"
    '
    'ToolStripSeparator6
    '
    Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
    Me.ToolStripSeparator6.Size = New System.Drawing.Size(244, 6)
    '
    'mnuFP_ArrDep
    '
    Me.mnuFP_ArrDep.Name = "mnuFP_ArrDep"
    Me.mnuFP_ArrDep.Size = New System.Drawing.Size(247, 22)
    Me.mnuFP_ArrDep.Text = "&Arrivals / Departures"
    '
    'ToolStripSeparator19
    '
    Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
    Me.ToolStripSeparator19.Size = New System.Drawing.Size(244, 6)
    '
    'mnuFP_FindReplace
    '
    Me.mnuFP_FindReplace.Name = "mnuFP_FindReplace"
    Me.mnuFP_FindReplace.Size = New System.Drawing.Size(247, 22)
    Me.mnuFP_FindReplace.Text = "Find / Replace"
    '
    'ToolStripSeparator11
    '
    Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
    Me.ToolStripSeparator11.Size = New System.Drawing.Size(244, 6)
    '
    'mnuFP_DeleteSelected
    '
    Me.mnuFP_DeleteSelected.Name = "mnuFP_DeleteSelected"
    Me.mnuFP_DeleteSelected.Size = New System.Drawing.Size(247, 22)
    Me.mnuFP_DeleteSelected.Text = "Delete Selected Flight Plans"
    '
    'mnuFP_TextEditor
    '
    Me.mnuFP_TextEditor.Name = "mnuFP_TextEditor"
    Me.mnuFP_TextEditor.Size = New System.Drawing.Size(247, 22)
    Me.mnuFP_TextEditor.Text = "Selected FP to Text Editor"
    '
    'ToolStripSeparator17
    '
    Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
    Me.ToolStripSeparator17.Size = New System.Drawing.Size(244, 6)
    '
    'mnuFP_Advance
    '
    Me.mnuFP_Advance.Name = "mnuFP_Advance"
    Me.mnuFP_Advance.Size = New System.Drawing.Size(247, 22)
    Me.mnuFP_Advance.Text = "Advance to Summer Time"
    '
    'mnuFP_Retard
    '
    Me.mnuFP_Retard.Name = "mnuFP_Retard"
    Me.mnuFP_Retard.Size = New System.Drawing.Size(247, 22)
    Me.mnuFP_Retard.Text = "Retard to Standard Time"
    '
    'mnuFP_AdjustDays
    '
    Me.mnuFP_AdjustDays.Name = "mnuFP_AdjustDays"
    Me.mnuFP_AdjustDays.Size = New System.Drawing.Size(247, 22)
    Me.mnuFP_AdjustDays.Text = "Adjust Day-Encoding"
    '
    'mnuAircraft
    '
    Me.mnuAircraft.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAC_Load, Me.mnuAC_Append, Me.ToolStripSeparator1, Me.mnuAC_OpenEditor, Me.mnuAC_Create, Me.mnuAC_Modify, Me.mnuAC_RestoreCruise, Me.mnuAC_TextEditor, Me.ToolStripSeparator9, Me.mnuAC_DeleteSelected, Me.mnuAC_DeleteUnused, Me.mnuAC_Clear, Me.ToolStripSeparator5, Me.mnuAC_Save, Me.mnuAC_SaveAs, Me.ToolStripSeparator18, Me.mnuAC_FindACInTraffic})
    Me.mnuAircraft.Name = "mnuAircraft"
    Me.mnuAircraft.Size = New System.Drawing.Size(62, 20)
    Me.mnuAircraft.Text = "Aircraft"
    '
    'mnuAC_Load
    '
    Me.mnuAC_Load.Name = "mnuAC_Load"
    Me.mnuAC_Load.Size = New System.Drawing.Size(308, 22)
    Me.mnuAC_Load.Text = "&Load New Aircraft Text File"
    '
    'mnuAC_Append
    '
    Me.mnuAC_Append.Name = "mnuAC_Append"
    Me.mnuAC_Append.Size = New System.Drawing.Size(308, 22)
    Me.mnuAC_Append.Text = "&Append Aircraft Text File"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(305, 6)
    '
    'mnuAC_OpenEditor
    '
    Me.mnuAC_OpenEditor.Name = "mnuAC_OpenEditor"
    Me.mnuAC_OpenEditor.Size = New System.Drawing.Size(308, 22)
    Me.mnuAC_OpenEditor.Text = "Open Aircraft Editor /Add New Aircraft"
    '
    'mnuAC_Create
    '
    Me.mnuAC_Create.Name = "mnuAC_Create"
    Me.mnuAC_Create.Size = New System.Drawing.Size(308, 22)
    Me.mnuAC_Create.Text = "Create New Aircraft List"
    '
    'mnuAC_Modify
    '
    Me.mnuAC_Modify.Name = "mnuAC_Modify"
    Me.mnuAC_Modify.Size = New System.Drawing.Size(308, 22)
    Me.mnuAC_Modify.Text = "&Modify Selected Aircraft"
    '
    'mnuAC_RestoreCruise
    '
    Me.mnuAC_RestoreCruise.Name = "mnuAC_RestoreCruise"
    Me.mnuAC_RestoreCruise.Size = New System.Drawing.Size(308, 22)
    Me.mnuAC_RestoreCruise.Text = "Restore Cruise Speeds"
    '
    'mnuAC_TextEditor
    '
    Me.mnuAC_TextEditor.Name = "mnuAC_TextEditor"
    Me.mnuAC_TextEditor.Size = New System.Drawing.Size(308, 22)
    Me.mnuAC_TextEditor.Text = "Send Aircraft List to Text &Editor"
    '
    'ToolStripSeparator9
    '
    Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
    Me.ToolStripSeparator9.Size = New System.Drawing.Size(305, 6)
    '
    'mnuAC_DeleteSelected
    '
    Me.mnuAC_DeleteSelected.Name = "mnuAC_DeleteSelected"
    Me.mnuAC_DeleteSelected.Size = New System.Drawing.Size(308, 22)
    Me.mnuAC_DeleteSelected.Text = "Delete Selected Aircraft"
    '
    'mnuAC_DeleteUnused
    '
    Me.mnuAC_DeleteUnused.Name = "mnuAC_DeleteUnused"
    Me.mnuAC_DeleteUnused.Size = New System.Drawing.Size(308, 22)
    Me.mnuAC_DeleteUnused.Text = "Delete &Unused Aircraft"
    '
    'mnuAC_Clear
    '
    Me.mnuAC_Clear.Name = "mnuAC_Clear"
    Me.mnuAC_Clear.Size = New System.Drawing.Size(308, 22)
    Me.mnuAC_Clear.Text = "&Clear Aircraft List"
    '
    'ToolStripSeparator5
    '
    Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
    Me.ToolStripSeparator5.Size = New System.Drawing.Size(305, 6)
    '
    'mnuAC_Save
    '
    Me.mnuAC_Save.Name = "mnuAC_Save"
    Me.mnuAC_Save.Size = New System.Drawing.Size(308, 22)
    Me.mnuAC_Save.Text = "&Save Aircraft List"
    '
    'mnuAC_SaveAs
    '
    Me.mnuAC_SaveAs.Name = "mnuAC_SaveAs"
    Me.mnuAC_SaveAs.Size = New System.Drawing.Size(308, 22)
    Me.mnuAC_SaveAs.Text = "Save As . . ."
    '
    'ToolStripSeparator18
    '
    Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
    Me.ToolStripSeparator18.Size = New System.Drawing.Size(305, 6)
    '
    'mnuAC_FindACInTraffic
    '
    Me.mnuAC_FindACInTraffic.Name = "mnuAC_FindACInTraffic"
    Me.mnuAC_FindACInTraffic.Size = New System.Drawing.Size(308, 22)
    Me.mnuAC_FindACInTraffic.Text = "Find Selected Aircraft in Traffic Files"
    '
    'mnuAirports
    '
    Me.mnuAirports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAP_Find, Me.ToolStripSeparator10, Me.mnuAP_LocalTime, Me.mnuAP_Edit, Me.mnuAP_ConfirmTemp, Me.mnuAP_BulkUpdate, Me.ToolStripSeparator12, Me.mnuAP_GetAirports})
    Me.mnuAirports.Name = "mnuAirports"
    Me.mnuAirports.Size = New System.Drawing.Size(65, 20)
    Me.mnuAirports.Text = "Airports"
    '
    'mnuAP_Find
    '
    Me.mnuAP_Find.Name = "mnuAP_Find"
    Me.mnuAP_Find.Size = New System.Drawing.Size(250, 22)
    Me.mnuAP_Find.Text = "&Get Airport Information"
    '
    'ToolStripSeparator10
    '
    Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
    Me.ToolStripSeparator10.Size = New System.Drawing.Size(247, 6)
    '
    'mnuAP_LocalTime
    '
    Me.mnuAP_LocalTime.Name = "mnuAP_LocalTime"
    Me.mnuAP_LocalTime.Size = New System.Drawing.Size(250, 22)
    Me.mnuAP_LocalTime.Text = "Change Local &Time Offset"
    '
    'mnuAP_Edit
    '
    Me.mnuAP_Edit.Name = "mnuAP_Edit"
    Me.mnuAP_Edit.Size = New System.Drawing.Size(250, 22)
    Me.mnuAP_Edit.Text = "&Edit/Add Airport"
    '
    'mnuAP_ConfirmTemp
    '
    Me.mnuAP_ConfirmTemp.Name = "mnuAP_ConfirmTemp"
    Me.mnuAP_ConfirmTemp.Size = New System.Drawing.Size(250, 22)
    Me.mnuAP_ConfirmTemp.Text = "&Confirm Temporary Airports"
    '
    'mnuAP_BulkUpdate
    '
    Me.mnuAP_BulkUpdate.Name = "mnuAP_BulkUpdate"
    Me.mnuAP_BulkUpdate.Size = New System.Drawing.Size(250, 22)
    Me.mnuAP_BulkUpdate.Text = "&Bulk Update"
    '
    'ToolStripSeparator12
    '
    Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
    Me.ToolStripSeparator12.Size = New System.Drawing.Size(247, 6)
    '
    'mnuAP_GetAirports
    '
    Me.mnuAP_GetAirports.Name = "mnuAP_GetAirports"
    Me.mnuAP_GetAirports.Size = New System.Drawing.Size(250, 22)
    Me.mnuAP_GetAirports.Text = "&Find/Collect Airports"
    '
    'mnuOptions
    '
    Me.mnuOptions.CheckOnClick = True
    Me.mnuOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptions_DefaultFSX, Me.mnuOptions_Reload, Me.mnuOptions_NoBackup, Me.mnuOptions_SuppressWarnings, Me.mnuOptions_IDNonStockAPs, Me.mnuOptions_AllDrives, Me.mnuOptions_NoUpdates})
    Me.mnuOptions.Name = "mnuOptions"
    Me.mnuOptions.Size = New System.Drawing.Size(63, 20)
    Me.mnuOptions.Text = "Options"
    '
    'mnuOptions_DefaultFSX
    '
    Me.mnuOptions_DefaultFSX.CheckOnClick = True
    Me.mnuOptions_DefaultFSX.Name = "mnuOptions_DefaultFSX"
    Me.mnuOptions_DefaultFSX.Size = New System.Drawing.Size(310, 22)
    Me.mnuOptions_DefaultFSX.Text = "Default  System is FSX"
    '
    'mnuOptions_Reload
    '
    Me.mnuOptions_Reload.CheckOnClick = True
    Me.mnuOptions_Reload.Name = "mnuOptions_Reload"
    Me.mnuOptions_Reload.Size = New System.Drawing.Size(310, 22)
    Me.mnuOptions_Reload.Text = "Reload Last File on Start-up"
    '
    'mnuOptions_NoBackup
    '
    Me.mnuOptions_NoBackup.CheckOnClick = True
    Me.mnuOptions_NoBackup.Name = "mnuOptions_NoBackup"
    Me.mnuOptions_NoBackup.Size = New System.Drawing.Size(310, 22)
    Me.mnuOptions_NoBackup.Text = "Don't Make Backup Files"
    '
    'mnuOptions_SuppressWarnings
    '
    Me.mnuOptions_SuppressWarnings.CheckOnClick = True
    Me.mnuOptions_SuppressWarnings.Name = "mnuOptions_SuppressWarnings"
    Me.mnuOptions_SuppressWarnings.Size = New System.Drawing.Size(310, 22)
    Me.mnuOptions_SuppressWarnings.Text = "Suppress Warnings"
    '
    'mnuOptions_IDNonStockAPs
    '
    Me.mnuOptions_IDNonStockAPs.CheckOnClick = True
    Me.mnuOptions_IDNonStockAPs.Name = "mnuOptions_IDNonStockAPs"
    Me.mnuOptions_IDNonStockAPs.Size = New System.Drawing.Size(310, 22)
    Me.mnuOptions_IDNonStockAPs.Text = "Identify Non-Stock Airports on Compile"
    '
    'mnuOptions_AllDrives
    '
    Me.mnuOptions_AllDrives.CheckOnClick = True
    Me.mnuOptions_AllDrives.Name = "mnuOptions_AllDrives"
    Me.mnuOptions_AllDrives.Size = New System.Drawing.Size(310, 22)
    Me.mnuOptions_AllDrives.Text = "Access All Drives"
    '
    'mnuOptions_NoUpdates
    '
    Me.mnuOptions_NoUpdates.CheckOnClick = True
    Me.mnuOptions_NoUpdates.Name = "mnuOptions_NoUpdates"
    Me.mnuOptions_NoUpdates.Size = New System.Drawing.Size(310, 22)
    Me.mnuOptions_NoUpdates.Text = "No Updates"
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
    'mnuAP_ArrDep
    '
    Me.mnuAP_ArrDep.Name = "mnuAP_ArrDep"
    Me.mnuAP_ArrDep.Size = New System.Drawing.Size(236, 22)
    Me.mnuAP_ArrDep.Text = "&Arrivals / Departures"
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
    Me.lbFP.ContextMenuStrip = Me.cmnuFP
    Me.lbFP.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
    Me.lbFP.FormattingEnabled = True
    Me.lbFP.HorizontalExtent = -1
    Me.lbFP.HorizontalScrollbar = True
    Me.lbFP.Location = New System.Drawing.Point(19, 64)
    Me.lbFP.Name = "lbFP"
    Me.lbFP.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
    Me.lbFP.Size = New System.Drawing.Size(209, 446)
    Me.lbFP.TabIndex = 141
    Me.lbFP.UseTabStops = False
    '
    'cmnuFP
    '
    Me.cmnuFP.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuFP_TextEditor, Me.cmnuFP_Delete})
    Me.cmnuFP.Name = "cmnu_lbFP"
    Me.cmnuFP.Size = New System.Drawing.Size(215, 48)
    '
    'cmnuFP_TextEditor
    '
    Me.cmnuFP_TextEditor.AutoToolTip = True
    Me.cmnuFP_TextEditor.Name = "cmnuFP_TextEditor"
    Me.cmnuFP_TextEditor.Size = New System.Drawing.Size(214, 22)
    Me.cmnuFP_TextEditor.Text = "Open Text Editor"
    '
    'cmnuFP_Delete
    '
    Me.cmnuFP_Delete.Name = "cmnuFP_Delete"
    Me.cmnuFP_Delete.Size = New System.Drawing.Size(214, 22)
    Me.cmnuFP_Delete.Text = "Delete Selected Items"
    '
    'cbTimeZone
    '
    Me.cbTimeZone.FormattingEnabled = True
    Me.cbTimeZone.Location = New System.Drawing.Point(329, 62)
    Me.cbTimeZone.Name = "cbTimeZone"
    Me.cbTimeZone.Size = New System.Drawing.Size(220, 21)
    Me.cbTimeZone.TabIndex = 218
    '
    'chkTarget_FS9
    '
    Me.chkTarget_FS9.AutoSize = True
    Me.chkTarget_FS9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkTarget_FS9.Location = New System.Drawing.Point(793, 139)
    Me.chkTarget_FS9.Name = "chkTarget_FS9"
    Me.chkTarget_FS9.Size = New System.Drawing.Size(48, 17)
    Me.chkTarget_FS9.TabIndex = 219
    Me.chkTarget_FS9.Text = "FS9"
    Me.chkTarget_FS9.UseVisualStyleBackColor = True
    '
    'chkTarget_FSX
    '
    Me.chkTarget_FSX.AutoSize = True
    Me.chkTarget_FSX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.chkTarget_FSX.Location = New System.Drawing.Point(847, 139)
    Me.chkTarget_FSX.Name = "chkTarget_FSX"
    Me.chkTarget_FSX.Size = New System.Drawing.Size(49, 17)
    Me.chkTarget_FSX.TabIndex = 220
    Me.chkTarget_FSX.Text = "FSX"
    Me.chkTarget_FSX.UseVisualStyleBackColor = True
    '
    'chkUseIATA
    '
    Me.chkUseIATA.AutoSize = True
    Me.chkUseIATA.Location = New System.Drawing.Point(244, 521)
    Me.chkUseIATA.Name = "chkUseIATA"
    Me.chkUseIATA.Size = New System.Drawing.Size(153, 17)
    Me.chkUseIATA.TabIndex = 221
    Me.chkUseIATA.Text = "Display IATA Airport Codes"
    Me.chkUseIATA.UseVisualStyleBackColor = True
    '
    'chkVer_FS9
    '
    Me.chkVer_FS9.AutoSize = True
    Me.chkVer_FS9.Location = New System.Drawing.Point(140, 521)
    Me.chkVer_FS9.Name = "chkVer_FS9"
    Me.chkVer_FS9.Size = New System.Drawing.Size(45, 17)
    Me.chkVer_FS9.TabIndex = 222
    Me.chkVer_FS9.Text = "FS9"
    Me.chkVer_FS9.UseVisualStyleBackColor = True
    '
    'chkVer_FSX
    '
    Me.chkVer_FSX.AutoSize = True
    Me.chkVer_FSX.Location = New System.Drawing.Point(186, 521)
    Me.chkVer_FSX.Name = "chkVer_FSX"
    Me.chkVer_FSX.Size = New System.Drawing.Size(46, 17)
    Me.chkVer_FSX.TabIndex = 223
    Me.chkVer_FSX.Text = "FSX"
    Me.chkVer_FSX.UseVisualStyleBackColor = True
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(16, 522)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(123, 13)
    Me.Label3.TabIndex = 224
    Me.Label3.Text = "Installed MSFS versions:"
    '
    'AIFP
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(1007, 548)
    Me.Controls.Add(Me.chkTarget_FSX)
    Me.Controls.Add(Me.chkTarget_FS9)
    Me.Controls.Add(Me.lbCity)
    Me.Controls.Add(Me.chkUseIATA)
    Me.Controls.Add(Me.lblTNG)
    Me.Controls.Add(Me.cbTimeZone)
    Me.Controls.Add(Me.chkTNG)
    Me.Controls.Add(Me.lblCons2)
    Me.Controls.Add(Me.lblCons1)
    Me.Controls.Add(Me.chkConsolidate)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.chkVer_FSX)
    Me.Controls.Add(Me.chkVer_FS9)
    Me.Controls.Add(Me.lblCallSign)
    Me.Controls.Add(Me.Label17)
    Me.Controls.Add(Me.lblDuration)
    Me.Controls.Add(Me.tbDuration)
    Me.Controls.Add(Me.GroupBox6)
    Me.Controls.Add(Me.GroupBox5)
    Me.Controls.Add(Me.lblDist)
    Me.Controls.Add(Me.lblETA)
    Me.Controls.Add(Me.tbETA)
    Me.Controls.Add(Me.tbDist)
    Me.Controls.Add(Me.lblListChanged_LG)
    Me.Controls.Add(Me.lblListChanged_FP)
    Me.Controls.Add(Me.GroupBox3)
    Me.Controls.Add(Me.lblACListChanged)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.btnLegInsert)
    Me.Controls.Add(Me.Label19)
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
    Me.Controls.Add(Me.btnFPSave)
    Me.Controls.Add(Me.lbAP)
    Me.Controls.Add(Me.lbLegs)
    Me.Controls.Add(Me.lblFN)
    Me.Controls.Add(Me.tbFN)
    Me.Controls.Add(Me.tbAlt)
    Me.Controls.Add(Me.lblDepTime)
    Me.Controls.Add(Me.lblOrig)
    Me.Controls.Add(Me.lblAlt)
    Me.Controls.Add(Me.Label20)
    Me.Controls.Add(Me.lblArrTime)
    Me.Controls.Add(Me.lblDest)
    Me.Controls.Add(Me.tbDepTime)
    Me.Controls.Add(Me.tbUserETA)
    Me.Controls.Add(Me.tbDest)
    Me.Controls.Add(Me.tbOrig)
    Me.Controls.Add(Me.lblLevel)
    Me.Controls.Add(Me.tbLevel)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.Label8)
    Me.Controls.Add(Me.lblTailNumber)
    Me.Controls.Add(Me.tbTailNumber)
    Me.Controls.Add(Me.MenuStrip1)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.cbAC)
    Me.Controls.Add(Me.lbFP)
    Me.Name = "AIFP"
    Me.Text = "AI Flight Planner"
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
    Me.cmnuAP.ResumeLayout(False)
    Me.cmnuAC.ResumeLayout(False)
    Me.MenuStrip1.ResumeLayout(False)
    Me.MenuStrip1.PerformLayout()
    Me.cmnuFP.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

End Sub
End Class
End Namespace
