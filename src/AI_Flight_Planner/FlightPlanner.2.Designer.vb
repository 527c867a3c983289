Namespace AI_Flight_Planner
Partial Class FlightPlanner
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkIATA As System.Windows.Forms.CheckBox
    Friend WithEvents btnFindFP_All As System.Windows.Forms.Button
    Friend WithEvents lbCity As System.Windows.Forms.ListBox
    Friend WithEvents lblTNG As System.Windows.Forms.Label
    Friend WithEvents chkTNG As System.Windows.Forms.CheckBox
    Friend WithEvents lblCons2 As System.Windows.Forms.Label
    Friend WithEvents lblCons1 As System.Windows.Forms.Label
    Friend WithEvents chkConsolidate As System.Windows.Forms.CheckBox
    Friend WithEvents btnReplaceAll As System.Windows.Forms.Button
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents lblReplace As System.Windows.Forms.Label
    Friend WithEvents tbReplace As System.Windows.Forms.TextBox
    Friend WithEvents lblFindFP_Value As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lblFindFP_Field As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents rbFindFP_GT As System.Windows.Forms.RadioButton
    Friend WithEvents rbFindFP_EQ As System.Windows.Forms.RadioButton
    Friend WithEvents rbFindFP_LT As System.Windows.Forms.RadioButton
    Friend WithEvents cbFindFP As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnFindFP_Next As System.Windows.Forms.Button
    Friend WithEvents btnFindFP_Find As System.Windows.Forms.Button
    Friend WithEvents tbFindFP As System.Windows.Forms.TextBox
    Friend WithEvents lblCallSign As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents rbSumTime As System.Windows.Forms.RadioButton
    Friend WithEvents rbStdTime As System.Windows.Forms.RadioButton
    Friend WithEvents chkLocalTime As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents rbRefNo As System.Windows.Forms.RadioButton
    Friend WithEvents rbTitle As System.Windows.Forms.RadioButton
    Friend WithEvents lblDuration As System.Windows.Forms.Label
    Friend WithEvents tbDuration As System.Windows.Forms.TextBox
    Friend WithEvents lblDist As System.Windows.Forms.Label
    Friend WithEvents lblETA As System.Windows.Forms.Label
    Friend WithEvents tbETA As System.Windows.Forms.TextBox
    Friend WithEvents tbDist As System.Windows.Forms.TextBox
    Friend WithEvents lblACListChanged As System.Windows.Forms.Label
    Friend WithEvents lblListChanged_LG As System.Windows.Forms.Label
    Friend WithEvents lblListChanged_FP As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbVFR As System.Windows.Forms.RadioButton
    Friend WithEvents rbIFR As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbWeek As System.Windows.Forms.RadioButton
    Friend WithEvents rb24Hr As System.Windows.Forms.RadioButton
    Friend WithEvents rb12Hr As System.Windows.Forms.RadioButton
    Friend WithEvents rb8Hr As System.Windows.Forms.RadioButton
    Friend WithEvents rb6Hr As System.Windows.Forms.RadioButton
    Friend WithEvents rb4Hr As System.Windows.Forms.RadioButton
    Friend WithEvents rb2Hr As System.Windows.Forms.RadioButton
    Friend WithEvents rb1Hr As System.Windows.Forms.RadioButton
    Friend WithEvents btnLegInsert As System.Windows.Forms.Button
    Friend WithEvents btnAPSelectAll As System.Windows.Forms.Button
End Class
End Namespace
