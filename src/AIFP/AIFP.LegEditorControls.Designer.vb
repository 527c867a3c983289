Namespace AIFP
Partial Class AIFP
    Inherits System.Windows.Forms.Form

    Friend WithEvents lbCity As System.Windows.Forms.ListBox
    Friend WithEvents lblTNG As System.Windows.Forms.Label
    Friend WithEvents chkTNG As System.Windows.Forms.CheckBox
    Friend WithEvents lblCons2 As System.Windows.Forms.Label
    Friend WithEvents lblCons1 As System.Windows.Forms.Label
    Friend WithEvents chkConsolidate As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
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
    Friend WithEvents btnFPAdd As System.Windows.Forms.Button
    Friend WithEvents btnFPInsert As System.Windows.Forms.Button
    Friend WithEvents btnLegAdd As System.Windows.Forms.Button
    Friend WithEvents btnLegDelete As System.Windows.Forms.Button
    Friend WithEvents btnLegSave As System.Windows.Forms.Button
    Friend WithEvents btnFPNew As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rbF As System.Windows.Forms.RadioButton
    Friend WithEvents rbR As System.Windows.Forms.RadioButton
    Friend WithEvents chkWed As System.Windows.Forms.CheckBox
    Friend WithEvents chkSat As System.Windows.Forms.CheckBox
    Friend WithEvents lblDOW As System.Windows.Forms.Label
    Friend WithEvents chkFri As System.Windows.Forms.CheckBox
    Friend WithEvents chkThu As System.Windows.Forms.CheckBox
End Class
End Namespace
