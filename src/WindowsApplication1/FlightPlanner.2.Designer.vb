Namespace WindowsApplication1
    Partial Class FlightPlanner
        Inherits System.Windows.Forms.Form

        Friend WithEvents lbFP As System.Windows.Forms.ListBox
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents tbLevel As System.Windows.Forms.TextBox
        Friend WithEvents lblLevel As System.Windows.Forms.Label
        Friend WithEvents tbTailNumber As System.Windows.Forms.TextBox
        Friend WithEvents lblTailNumber As System.Windows.Forms.Label
        Friend WithEvents Label8 As System.Windows.Forms.Label
        Friend WithEvents tbOrig As System.Windows.Forms.TextBox
        Friend WithEvents tbDest As System.Windows.Forms.TextBox
        Friend WithEvents tbDepTime As System.Windows.Forms.TextBox
        Friend WithEvents tbUserETA As System.Windows.Forms.TextBox
        Friend WithEvents lblOrig As System.Windows.Forms.Label
        Friend WithEvents lblDest As System.Windows.Forms.Label
        Friend WithEvents lblDepTime As System.Windows.Forms.Label
        Friend WithEvents lblArrTime As System.Windows.Forms.Label
        Friend WithEvents lblAlt As System.Windows.Forms.Label
        Friend WithEvents tbAlt As System.Windows.Forms.TextBox
        Friend WithEvents tbFN As System.Windows.Forms.TextBox
        Friend WithEvents lblFN As System.Windows.Forms.Label
        Friend WithEvents lbLegs As System.Windows.Forms.ListBox
        Friend WithEvents Label17 As System.Windows.Forms.Label
        Friend WithEvents lbAP As System.Windows.Forms.ListBox
        Friend WithEvents Label20 As System.Windows.Forms.Label
        Friend WithEvents btnFPSave As System.Windows.Forms.Button
        Friend WithEvents btnFPTextEdit As System.Windows.Forms.Button
        Friend WithEvents Label23 As System.Windows.Forms.Label
        Friend WithEvents Label24 As System.Windows.Forms.Label
        Friend WithEvents Label25 As System.Windows.Forms.Label
        Friend WithEvents Label26 As System.Windows.Forms.Label
        Friend WithEvents Label27 As System.Windows.Forms.Label
        Friend WithEvents Label28 As System.Windows.Forms.Label
        Friend WithEvents Label29 As System.Windows.Forms.Label
        Friend WithEvents Label30 As System.Windows.Forms.Label
        Friend WithEvents chkSun As System.Windows.Forms.CheckBox
        Friend WithEvents chkMon As System.Windows.Forms.CheckBox
        Friend WithEvents chkTue As System.Windows.Forms.CheckBox
        Friend WithEvents chkWed As System.Windows.Forms.CheckBox
        Friend WithEvents chkThu As System.Windows.Forms.CheckBox
        Friend WithEvents chkFri As System.Windows.Forms.CheckBox
        Friend WithEvents chkSat As System.Windows.Forms.CheckBox
        Friend WithEvents lblDOW As System.Windows.Forms.Label
        Friend WithEvents rbR As System.Windows.Forms.RadioButton
        Friend WithEvents rbF As System.Windows.Forms.RadioButton
        Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
        Friend WithEvents btnFPNew As System.Windows.Forms.Button
        Friend WithEvents btnLegSave As System.Windows.Forms.Button
        Friend WithEvents btnLegDelete As System.Windows.Forms.Button
        Friend WithEvents btnLegAdd As System.Windows.Forms.Button
        Friend WithEvents cbAC As System.Windows.Forms.ComboBox
        Friend WithEvents btnFPInsert As System.Windows.Forms.Button
        Friend WithEvents btnFPAdd As System.Windows.Forms.Button
        Friend WithEvents btnFPDelete As System.Windows.Forms.Button
    End Class
End Namespace
