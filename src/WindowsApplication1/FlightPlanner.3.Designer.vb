Namespace WindowsApplication1
Partial Class FlightPlanner
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnAPSelectAll As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbFSXDays As System.Windows.Forms.RadioButton
    Friend WithEvents rbFS9Days As System.Windows.Forms.RadioButton
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents btnNewFPFile As System.Windows.Forms.Button
    Friend WithEvents btnLegInsert As System.Windows.Forms.Button
    Friend WithEvents rb1Hr As System.Windows.Forms.RadioButton
    Friend WithEvents rb2Hr As System.Windows.Forms.RadioButton
    Friend WithEvents rb4Hr As System.Windows.Forms.RadioButton
    Friend WithEvents rb6Hr As System.Windows.Forms.RadioButton
    Friend WithEvents rb8Hr As System.Windows.Forms.RadioButton
    Friend WithEvents rb12Hr As System.Windows.Forms.RadioButton
    Friend WithEvents rb24Hr As System.Windows.Forms.RadioButton
    Friend WithEvents rbWeek As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbIFR As System.Windows.Forms.RadioButton
    Friend WithEvents rbVFR As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents btnChgDayCode As System.Windows.Forms.Button
    Friend WithEvents lblFPListChanged As System.Windows.Forms.Label
    Friend WithEvents lblLegListChanged As System.Windows.Forms.Label
    Friend WithEvents lblACListChanged As System.Windows.Forms.Label
    Friend WithEvents tbDist As System.Windows.Forms.TextBox
    Friend WithEvents tbETA As System.Windows.Forms.TextBox
    Friend WithEvents lblETA As System.Windows.Forms.Label
    Friend WithEvents lblDist As System.Windows.Forms.Label
    Friend WithEvents tbDuration As System.Windows.Forms.TextBox
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Open As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_New As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Append As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_OpenTrafficBGL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_Save As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_SaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_SubsetInc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_Compile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_SubsetExc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft_Add As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft_Modify As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAircraft_Load As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
