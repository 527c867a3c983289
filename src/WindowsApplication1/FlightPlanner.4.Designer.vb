Namespace WindowsApplication1
Partial Class FlightPlanner
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuAircraft_Append As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAircraft_Save As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft_SaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirports_Find As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirports_Edit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirport_BulkUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirports_Subset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirport_UseMaster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile_AppendTrafficBGL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Reload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents rbRefNo As System.Windows.Forms.RadioButton
    Friend WithEvents rbTitle As System.Windows.Forms.RadioButton
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cbTimeZone As WindowsApplication1.BetterComboBox
    Friend WithEvents mnuAircraft_DeleteUnused As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAircraft_Clear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAirports_ArrDep As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAirports_GetAirports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirports_LocalTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkLocalTime As System.Windows.Forms.CheckBox
    Friend WithEvents rbStdTime As System.Windows.Forms.RadioButton
    Friend WithEvents rbSumTime As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents mnuAircraft_TextEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAirports_SaveList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirports_SelList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCallSign As System.Windows.Forms.Label
    Friend WithEvents tbFindFP As System.Windows.Forms.TextBox
    Friend WithEvents btnFindFP_Find As System.Windows.Forms.Button
    Friend WithEvents btnFindFP_Next As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbFindFP As System.Windows.Forms.ComboBox
    Friend WithEvents rbFindFP_LT As System.Windows.Forms.RadioButton
    Friend WithEvents rbFindFP_EQ As System.Windows.Forms.RadioButton
    Friend WithEvents rbFindFP_GT As System.Windows.Forms.RadioButton
End Class
End Namespace
