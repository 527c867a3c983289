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

End Class
End Namespace
