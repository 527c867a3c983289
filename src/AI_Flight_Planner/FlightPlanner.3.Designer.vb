Namespace AI_Flight_Planner
Partial Class FlightPlanner
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuFile_OpenTrafficBGL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_AppendTrafficBGL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_Reload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_ValidateList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_SubsetInc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_SubsetExc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_Save As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_SaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_Compile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_CompileUnprotected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_CompileAgain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_ConvertFP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_ConvertTraffic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_Advance As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_Retard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_Exit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft_Load As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft_Append As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAircraft_Create As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft_Add As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft_Modify As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft_RestoreCruise As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft_TextEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAircraft_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft_DeleteUnused As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft_Clear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAircraft_Save As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAircraft_SaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirports_Find As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAirports_ArrDep As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAirports_LocalTime As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
