Namespace AIFP
Partial Class AIFP
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuAircraft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAC_Load As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAC_Append As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAC_Create As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAC_Modify As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAC_RestoreCruise As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAC_TextEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAC_DeleteUnused As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAC_Clear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAC_Save As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAC_SaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAP_Find As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAP_LocalTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAP_Edit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAP_ConfirmTemp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAP_GetAirports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbFP As System.Windows.Forms.ListBox
    Friend WithEvents cbTimeZone As System.Windows.Forms.ComboBox
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents mnuFile_ValidateFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_FindFS9Files As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkTarget_FS9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkTarget_FSX As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAC_FindACInTraffic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFP_Subset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFP_Validate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFP_Convert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFP_Advance As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFP_Retard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFP_AdjustDays As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAP_ArrDep As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFP_ArrDep As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
