Namespace AIFP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Subset
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbSubset = New System.Windows.Forms.ListBox()
        Me.btnContinue = New System.Windows.Forms.Button()
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.rbAC = New System.Windows.Forms.RadioButton()
        Me.rbAP = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbExc = New System.Windows.Forms.RadioButton()
        Me.rbInc = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnUseSaved = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnBase = New System.Windows.Forms.Button()
        Me.lblOrderBy = New System.Windows.Forms.Label()
        Me.rbOrderBy_1 = New System.Windows.Forms.RadioButton()
        Me.rbOrderBy_2 = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkAC_Airline = New System.Windows.Forms.CheckBox()
        Me.chkAC_GA = New System.Windows.Forms.CheckBox()
        Me.chkAC_Cargo = New System.Windows.Forms.CheckBox()
        Me.chkAC_Military = New System.Windows.Forms.CheckBox()
        Me.lblAC = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbSubset
        '
        Me.lbSubset.FormattingEnabled = True
        Me.lbSubset.Location = New System.Drawing.Point(24, 139)
        Me.lbSubset.Name = "lbSubset"
        Me.lbSubset.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbSubset.Size = New System.Drawing.Size(472, 407)
        Me.lbSubset.TabIndex = 0
        '
        'btnContinue
        '
        Me.btnContinue.Location = New System.Drawing.Point(211, 631)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(103, 30)
        Me.btnContinue.TabIndex = 1
        Me.btnContinue.Text = "&Continue"
        Me.btnContinue.UseVisualStyleBackColor = True
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelect.Location = New System.Drawing.Point(103, 23)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(98, 13)
        Me.lblSelect.TabIndex = 2
        Me.lblSelect.Text = "Base subset on:"
        '
        'rbAC
        '
        Me.rbAC.AutoSize = True
        Me.rbAC.Location = New System.Drawing.Point(14, 9)
        Me.rbAC.Name = "rbAC"
        Me.rbAC.Size = New System.Drawing.Size(58, 17)
        Me.rbAC.TabIndex = 3
        Me.rbAC.TabStop = True
        Me.rbAC.Text = "Aircraft"
        Me.rbAC.UseVisualStyleBackColor = True
        '
        'rbAP
        '
        Me.rbAP.AutoSize = True
        Me.rbAP.Location = New System.Drawing.Point(102, 9)
        Me.rbAP.Name = "rbAP"
        Me.rbAP.Size = New System.Drawing.Size(60, 17)
        Me.rbAP.TabIndex = 4
        Me.rbAP.TabStop = True
        Me.rbAP.Text = "Airports"
        Me.rbAP.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbAP)
        Me.GroupBox1.Controls.Add(Me.rbAC)
        Me.GroupBox1.Location = New System.Drawing.Point(211, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(172, 29)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbExc)
        Me.GroupBox2.Controls.Add(Me.rbInc)
        Me.GroupBox2.Location = New System.Drawing.Point(211, 585)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(181, 29)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        '
        'rbExc
        '
        Me.rbExc.AutoSize = True
        Me.rbExc.Location = New System.Drawing.Point(102, 9)
        Me.rbExc.Name = "rbExc"
        Me.rbExc.Size = New System.Drawing.Size(70, 17)
        Me.rbExc.TabIndex = 4
        Me.rbExc.TabStop = True
        Me.rbExc.Text = "Exclusive"
        Me.rbExc.UseVisualStyleBackColor = True
        '
        'rbInc
        '
        Me.rbInc.AutoSize = True
        Me.rbInc.Location = New System.Drawing.Point(14, 9)
        Me.rbInc.Name = "rbInc"
        Me.rbInc.Size = New System.Drawing.Size(67, 17)
        Me.rbInc.TabIndex = 3
        Me.rbInc.TabStop = True
        Me.rbInc.Text = "Inclusive"
        Me.rbInc.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(118, 596)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Make subset:"
        '
        'btnUseSaved
        '
        Me.btnUseSaved.Location = New System.Drawing.Point(24, 57)
        Me.btnUseSaved.Name = "btnUseSaved"
        Me.btnUseSaved.Size = New System.Drawing.Size(141, 30)
        Me.btnUseSaved.TabIndex = 11
        Me.btnUseSaved.Text = "&Use Saved Selection List"
        Me.btnUseSaved.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(366, 58)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(130, 29)
        Me.btnSave.TabIndex = 12
        Me.btnSave.Text = "&Save Selections"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnBase
        '
        Me.btnBase.Location = New System.Drawing.Point(181, 57)
        Me.btnBase.Name = "btnBase"
        Me.btnBase.Size = New System.Drawing.Size(169, 30)
        Me.btnBase.TabIndex = 17
        Me.btnBase.Text = "&Regenerate Base List"
        Me.btnBase.UseVisualStyleBackColor = True
        '
        'lblOrderBy
        '
        Me.lblOrderBy.AutoSize = True
        Me.lblOrderBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOrderBy.Location = New System.Drawing.Point(98, 103)
        Me.lblOrderBy.Name = "lblOrderBy"
        Me.lblOrderBy.Size = New System.Drawing.Size(79, 13)
        Me.lblOrderBy.TabIndex = 19
        Me.lblOrderBy.Text = "Order list by:"
        '
        'rbOrderBy_1
        '
        Me.rbOrderBy_1.AutoSize = True
        Me.rbOrderBy_1.Location = New System.Drawing.Point(14, 12)
        Me.rbOrderBy_1.Name = "rbOrderBy_1"
        Me.rbOrderBy_1.Size = New System.Drawing.Size(14, 13)
        Me.rbOrderBy_1.TabIndex = 20
        Me.rbOrderBy_1.UseVisualStyleBackColor = True
        '
        'rbOrderBy_2
        '
        Me.rbOrderBy_2.AutoSize = True
        Me.rbOrderBy_2.Location = New System.Drawing.Point(102, 12)
        Me.rbOrderBy_2.Name = "rbOrderBy_2"
        Me.rbOrderBy_2.Size = New System.Drawing.Size(14, 13)
        Me.rbOrderBy_2.TabIndex = 21
        Me.rbOrderBy_2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbOrderBy_2)
        Me.GroupBox3.Controls.Add(Me.rbOrderBy_1)
        Me.GroupBox3.Location = New System.Drawing.Point(211, 93)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(172, 32)
        Me.GroupBox3.TabIndex = 22
        Me.GroupBox3.TabStop = False
        '
        'chkAC_Airline
        '
        Me.chkAC_Airline.AutoSize = True
        Me.chkAC_Airline.Location = New System.Drawing.Point(197, 562)
        Me.chkAC_Airline.Name = "chkAC_Airline"
        Me.chkAC_Airline.Size = New System.Drawing.Size(54, 17)
        Me.chkAC_Airline.TabIndex = 24
        Me.chkAC_Airline.Text = "Airline"
        Me.chkAC_Airline.UseVisualStyleBackColor = True
        '
        'chkAC_GA
        '
        Me.chkAC_GA.AutoSize = True
        Me.chkAC_GA.Location = New System.Drawing.Point(257, 562)
        Me.chkAC_GA.Name = "chkAC_GA"
        Me.chkAC_GA.Size = New System.Drawing.Size(41, 17)
        Me.chkAC_GA.TabIndex = 25
        Me.chkAC_GA.Text = "GA"
        Me.chkAC_GA.UseVisualStyleBackColor = True
        '
        'chkAC_Cargo
        '
        Me.chkAC_Cargo.AutoSize = True
        Me.chkAC_Cargo.Location = New System.Drawing.Point(313, 562)
        Me.chkAC_Cargo.Name = "chkAC_Cargo"
        Me.chkAC_Cargo.Size = New System.Drawing.Size(54, 17)
        Me.chkAC_Cargo.TabIndex = 26
        Me.chkAC_Cargo.Text = "Cargo"
        Me.chkAC_Cargo.UseVisualStyleBackColor = True
        '
        'chkAC_Military
        '
        Me.chkAC_Military.AutoSize = True
        Me.chkAC_Military.Location = New System.Drawing.Point(374, 562)
        Me.chkAC_Military.Name = "chkAC_Military"
        Me.chkAC_Military.Size = New System.Drawing.Size(58, 17)
        Me.chkAC_Military.TabIndex = 27
        Me.chkAC_Military.Text = "Military"
        Me.chkAC_Military.UseVisualStyleBackColor = True
        '
        'lblAC
        '
        Me.lblAC.AutoSize = True
        Me.lblAC.Location = New System.Drawing.Point(74, 563)
        Me.lblAC.Name = "lblAC"
        Me.lblAC.Size = New System.Drawing.Size(117, 13)
        Me.lblAC.TabIndex = 28
        Me.lblAC.Text = "Select Aircraft by Type:"
        '
        'Subset
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(522, 678)
        Me.Controls.Add(Me.lblAC)
        Me.Controls.Add(Me.chkAC_Military)
        Me.Controls.Add(Me.chkAC_Cargo)
        Me.Controls.Add(Me.chkAC_GA)
        Me.Controls.Add(Me.chkAC_Airline)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.lblOrderBy)
        Me.Controls.Add(Me.btnBase)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnUseSaved)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblSelect)
        Me.Controls.Add(Me.btnContinue)
        Me.Controls.Add(Me.lbSubset)
        Me.Name = "Subset"
        Me.Text = "Flight Plan Subset"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbSubset As System.Windows.Forms.ListBox
    Friend WithEvents btnContinue As System.Windows.Forms.Button
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents rbAC As System.Windows.Forms.RadioButton
    Friend WithEvents rbAP As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbExc As System.Windows.Forms.RadioButton
    Friend WithEvents rbInc As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnUseSaved As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnBase As System.Windows.Forms.Button
    Friend WithEvents lblOrderBy As System.Windows.Forms.Label
    Friend WithEvents rbOrderBy_1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbOrderBy_2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAC_Airline As System.Windows.Forms.CheckBox
    Friend WithEvents chkAC_GA As System.Windows.Forms.CheckBox
    Friend WithEvents chkAC_Cargo As System.Windows.Forms.CheckBox
    Friend WithEvents chkAC_Military As System.Windows.Forms.CheckBox
    Friend WithEvents lblAC As System.Windows.Forms.Label
End Class
End Namespace
