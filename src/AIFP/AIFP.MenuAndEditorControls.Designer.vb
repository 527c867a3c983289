Option Explicit On

Namespace AIFP
Partial Class AIFP
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuOptions_SuppressWarnings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions_NoBackup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions_DefaultFSX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFP_New As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFP_Clear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOptions_IDNonStockAPs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions_Reload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAC_OpenEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions_AllDrives As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions_NoUpdates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuFP As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuAP As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuAC As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuFP_TextEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuFP_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuAP_AirportEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuAP_TimeOffset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuAC_AircraftEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuAC_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuAC_TextEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAC_DeleteSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFP_DeleteSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFP_TextEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkUseIATA As System.Windows.Forms.CheckBox
    Friend WithEvents chkVer_FS9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkVer_FSX As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents mnuAP_BulkUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuAP_AirportTree As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFP_FindReplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents chkSun As System.Windows.Forms.CheckBox
    Friend WithEvents chkMon As System.Windows.Forms.CheckBox
    Friend WithEvents chkTue As System.Windows.Forms.CheckBox
    Friend WithEvents tbTailNumber As System.Windows.Forms.TextBox
    Friend WithEvents tbLevel As System.Windows.Forms.TextBox
    Friend WithEvents tbUserETA As System.Windows.Forms.TextBox
    Friend WithEvents btnFPSave As System.Windows.Forms.Button
    Friend WithEvents lblLevel As System.Windows.Forms.Label
    Friend WithEvents lblTailNumber As System.Windows.Forms.Label
    Friend WithEvents lblFN As System.Windows.Forms.Label
    Friend WithEvents lblDepTime As System.Windows.Forms.Label
    Friend WithEvents lblArrTime As System.Windows.Forms.Label
    Friend WithEvents lblDest As System.Windows.Forms.Label
    Friend WithEvents lblOrig As System.Windows.Forms.Label
    Friend WithEvents lblAlt As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Open As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Append As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_OpenTrafficBGL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_AppendTrafficBGL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Reload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Save As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_SaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Compile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_CompileRaw As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_CompileAgain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_ConvertTraffic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator

End Class
End Namespace
