Partial Class FrmCNA1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCNA1))
        Me.CmdExit = New System.Windows.Forms.Button
        Me.CmdSave = New System.Windows.Forms.Button
        Me.lblColumnsToPrint = New System.Windows.Forms.Label
        Me.Users_List = New System.Windows.Forms.ListBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.txtUsers_ACC_T_ACC_A = New System.Windows.Forms.TextBox
        Me.txtUsers_ACC_T_Part = New System.Windows.Forms.TextBox
        Me.Label58 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_VAT = New System.Windows.Forms.TextBox
        Me.Label57 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_InvDigit = New System.Windows.Forms.TextBox
        Me.txtUsers_ACC_T_Year = New System.Windows.Forms.TextBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.Text03 = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Check37 = New System.Windows.Forms.CheckBox
        Me.Check33 = New System.Windows.Forms.CheckBox
        Me.Check36 = New System.Windows.Forms.CheckBox
        Me.Kind = New System.Windows.Forms.ComboBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.Check2 = New System.Windows.Forms.CheckBox
        Me.Check4 = New System.Windows.Forms.CheckBox
        Me.Money1 = New System.Windows.Forms.ComboBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Check23 = New System.Windows.Forms.CheckBox
        Me.Check12 = New System.Windows.Forms.CheckBox
        Me.Digits = New System.Windows.Forms.ComboBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.PurPrice = New System.Windows.Forms.ComboBox
        Me.SalePrice = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Stock = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.SGroup = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Check24 = New System.Windows.Forms.CheckBox
        Me.Check10 = New System.Windows.Forms.CheckBox
        Me.Check3 = New System.Windows.Forms.CheckBox
        Me.Check1 = New System.Windows.Forms.CheckBox
        Me.Check0 = New System.Windows.Forms.CheckBox
        Me.Money = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.List3 = New System.Windows.Forms.CheckedListBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.List2 = New System.Windows.Forms.CheckedListBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.List1 = New System.Windows.Forms.CheckedListBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_BarCode7 = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_BarCode6 = New System.Windows.Forms.TextBox
        Me.txtUsers_ACC_T_BarCode5 = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_BarCode4 = New System.Windows.Forms.TextBox
        Me.txtUsers_ACC_T_BarCode3 = New System.Windows.Forms.TextBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_BarCode2 = New System.Windows.Forms.TextBox
        Me.txtUsers_ACC_T_BarCode1 = New System.Windows.Forms.TextBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_Scale_Type2 = New System.Windows.Forms.RadioButton
        Me.txtUsers_ACC_T_Scale_Type1 = New System.Windows.Forms.RadioButton
        Me.Label34 = New System.Windows.Forms.Label
        Me.Text04 = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.CmdEdit = New System.Windows.Forms.Button
        Me.SDataBase = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.CmdEdit1 = New System.Windows.Forms.Button
        Me.Check9 = New System.Windows.Forms.CheckBox
        Me.Check11 = New System.Windows.Forms.CheckBox
        Me.Check34 = New System.Windows.Forms.CheckBox
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.Name3 = New System.Windows.Forms.TextBox
        Me.Code3 = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Name2 = New System.Windows.Forms.TextBox
        Me.Code2 = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Name12 = New System.Windows.Forms.TextBox
        Me.Name10 = New System.Windows.Forms.TextBox
        Me.Name9 = New System.Windows.Forms.TextBox
        Me.Name8 = New System.Windows.Forms.TextBox
        Me.Name7 = New System.Windows.Forms.TextBox
        Me.Name14 = New System.Windows.Forms.TextBox
        Me.Name4 = New System.Windows.Forms.TextBox
        Me.Text06 = New System.Windows.Forms.TextBox
        Me.Name11 = New System.Windows.Forms.TextBox
        Me.Name13 = New System.Windows.Forms.TextBox
        Me.Name1 = New System.Windows.Forms.TextBox
        Me.Text05 = New System.Windows.Forms.TextBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.Code12 = New System.Windows.Forms.TextBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.Code10 = New System.Windows.Forms.TextBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.Code9 = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Code8 = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Code7 = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Code4 = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Code11 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Code13 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Code14 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Code1 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.Check5 = New System.Windows.Forms.CheckBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.Option2 = New System.Windows.Forms.RadioButton
        Me.Option1 = New System.Windows.Forms.RadioButton
        Me.Label46 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_ToEmail = New System.Windows.Forms.TextBox
        Me.Label45 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_FromPassword = New System.Windows.Forms.TextBox
        Me.Label44 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_FromEmail = New System.Windows.Forms.TextBox
        Me.Label43 = New System.Windows.Forms.Label
        Me.Title3 = New System.Windows.Forms.TextBox
        Me.Title2 = New System.Windows.Forms.TextBox
        Me.Title1 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Check29 = New System.Windows.Forms.CheckBox
        Me.Check28 = New System.Windows.Forms.CheckBox
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.ACC_T_Users_Footer4 = New System.Windows.Forms.TextBox
        Me.Text02 = New System.Windows.Forms.ComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.ACC_T_Users_Footer3 = New System.Windows.Forms.TextBox
        Me.ACC_T_Users_Footer2 = New System.Windows.Forms.TextBox
        Me.ACC_T_Users_Footer1 = New System.Windows.Forms.TextBox
        Me.Text01 = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.ACC_T_Users_Footer0 = New System.Windows.Forms.TextBox
        Me.Label50 = New System.Windows.Forms.Label
        Me.ACC_T_Users_Header4 = New System.Windows.Forms.TextBox
        Me.ACC_T_Users_Header3 = New System.Windows.Forms.TextBox
        Me.ACC_T_Users_Header2 = New System.Windows.Forms.TextBox
        Me.ACC_T_Users_Header1 = New System.Windows.Forms.TextBox
        Me.ACC_T_Users_Header0 = New System.Windows.Forms.TextBox
        Me.Label49 = New System.Windows.Forms.Label
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.txtUsers_ACC_T_Currency = New System.Windows.Forms.TextBox
        Me.Label56 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_ChangeText = New System.Windows.Forms.TextBox
        Me.Label55 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_TotalText = New System.Windows.Forms.TextBox
        Me.Label54 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_AmountDueText = New System.Windows.Forms.TextBox
        Me.Label53 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_WelcomeText = New System.Windows.Forms.TextBox
        Me.Label52 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_ComPort = New System.Windows.Forms.TextBox
        Me.Label48 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_MaxChar = New System.Windows.Forms.TextBox
        Me.Label51 = New System.Windows.Forms.Label
        Me.txtUsers_ACC_T_Pole = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdExit
        '
        Me.CmdExit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdExit.Image = CType(resources.GetObject("CmdExit.Image"), System.Drawing.Image)
        Me.CmdExit.Location = New System.Drawing.Point(12, 538)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.Size = New System.Drawing.Size(104, 28)
        Me.CmdExit.TabIndex = 3
        Me.CmdExit.Text = "إغلاق"
        Me.CmdExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdExit.UseVisualStyleBackColor = True
        '
        'CmdSave
        '
        Me.CmdSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdSave.Image = CType(resources.GetObject("CmdSave.Image"), System.Drawing.Image)
        Me.CmdSave.Location = New System.Drawing.Point(709, 538)
        Me.CmdSave.Name = "CmdSave"
        Me.CmdSave.Size = New System.Drawing.Size(104, 28)
        Me.CmdSave.TabIndex = 2
        Me.CmdSave.Text = "حفظ"
        Me.CmdSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdSave.UseVisualStyleBackColor = True
        '
        'lblColumnsToPrint
        '
        Me.lblColumnsToPrint.AutoSize = True
        Me.lblColumnsToPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColumnsToPrint.ForeColor = System.Drawing.Color.Purple
        Me.lblColumnsToPrint.Location = New System.Drawing.Point(18, 9)
        Me.lblColumnsToPrint.Name = "lblColumnsToPrint"
        Me.lblColumnsToPrint.Size = New System.Drawing.Size(134, 16)
        Me.lblColumnsToPrint.TabIndex = 16
        Me.lblColumnsToPrint.Text = "قائمة المستثمرين ..."
        '
        'Users_List
        '
        Me.Users_List.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Users_List.ForeColor = System.Drawing.Color.Navy
        Me.Users_List.FormattingEnabled = True
        Me.Users_List.ItemHeight = 16
        Me.Users_List.Location = New System.Drawing.Point(15, 28)
        Me.Users_List.Name = "Users_List"
        Me.Users_List.Size = New System.Drawing.Size(215, 500)
        Me.Users_List.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(248, 12)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.RightToLeftLayout = True
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.ShowToolTips = True
        Me.TabControl1.Size = New System.Drawing.Size(565, 518)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Transparent
        Me.TabPage1.Controls.Add(Me.txtUsers_ACC_T_ACC_A)
        Me.TabPage1.Controls.Add(Me.txtUsers_ACC_T_Part)
        Me.TabPage1.Controls.Add(Me.Label58)
        Me.TabPage1.Controls.Add(Me.txtUsers_ACC_T_VAT)
        Me.TabPage1.Controls.Add(Me.Label57)
        Me.TabPage1.Controls.Add(Me.txtUsers_ACC_T_InvDigit)
        Me.TabPage1.Controls.Add(Me.txtUsers_ACC_T_Year)
        Me.TabPage1.Controls.Add(Me.Label41)
        Me.TabPage1.Controls.Add(Me.Text03)
        Me.TabPage1.Controls.Add(Me.Label22)
        Me.TabPage1.Controls.Add(Me.Check37)
        Me.TabPage1.Controls.Add(Me.Check33)
        Me.TabPage1.Controls.Add(Me.Check36)
        Me.TabPage1.Controls.Add(Me.Kind)
        Me.TabPage1.Controls.Add(Me.Label26)
        Me.TabPage1.Controls.Add(Me.Check2)
        Me.TabPage1.Controls.Add(Me.Check4)
        Me.TabPage1.Controls.Add(Me.Money1)
        Me.TabPage1.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.Check23)
        Me.TabPage1.Controls.Add(Me.Check12)
        Me.TabPage1.Controls.Add(Me.Digits)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.PurPrice)
        Me.TabPage1.Controls.Add(Me.SalePrice)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Stock)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.SGroup)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Check24)
        Me.TabPage1.Controls.Add(Me.Check10)
        Me.TabPage1.Controls.Add(Me.Check3)
        Me.TabPage1.Controls.Add(Me.Check1)
        Me.TabPage1.Controls.Add(Me.Check0)
        Me.TabPage1.Controls.Add(Me.Money)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.ForeColor = System.Drawing.Color.Purple
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(557, 492)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "العامة"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txtUsers_ACC_T_ACC_A
        '
        Me.txtUsers_ACC_T_ACC_A.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_ACC_A.Location = New System.Drawing.Point(308, 170)
        Me.txtUsers_ACC_T_ACC_A.MaxLength = 2
        Me.txtUsers_ACC_T_ACC_A.Name = "txtUsers_ACC_T_ACC_A"
        Me.txtUsers_ACC_T_ACC_A.Size = New System.Drawing.Size(43, 23)
        Me.txtUsers_ACC_T_ACC_A.TabIndex = 12
        '
        'txtUsers_ACC_T_Part
        '
        Me.txtUsers_ACC_T_Part.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_Part.Location = New System.Drawing.Point(357, 170)
        Me.txtUsers_ACC_T_Part.MaxLength = 5
        Me.txtUsers_ACC_T_Part.Name = "txtUsers_ACC_T_Part"
        Me.txtUsers_ACC_T_Part.Size = New System.Drawing.Size(71, 23)
        Me.txtUsers_ACC_T_Part.TabIndex = 11
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label58.ForeColor = System.Drawing.Color.Navy
        Me.Label58.Location = New System.Drawing.Point(431, 174)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(110, 14)
        Me.Label58.TabIndex = 60
        Me.Label58.Text = "رمز الفـــــــــــــرع : "
        '
        'txtUsers_ACC_T_VAT
        '
        Me.txtUsers_ACC_T_VAT.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_VAT.Location = New System.Drawing.Point(22, 170)
        Me.txtUsers_ACC_T_VAT.MaxLength = 9
        Me.txtUsers_ACC_T_VAT.Name = "txtUsers_ACC_T_VAT"
        Me.txtUsers_ACC_T_VAT.Size = New System.Drawing.Size(120, 23)
        Me.txtUsers_ACC_T_VAT.TabIndex = 13
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label57.ForeColor = System.Drawing.Color.Navy
        Me.Label57.Location = New System.Drawing.Point(145, 174)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(123, 14)
        Me.Label57.TabIndex = 58
        Me.Label57.Text = "ضريبة المبيعات % : "
        '
        'txtUsers_ACC_T_InvDigit
        '
        Me.txtUsers_ACC_T_InvDigit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_InvDigit.Location = New System.Drawing.Point(308, 141)
        Me.txtUsers_ACC_T_InvDigit.MaxLength = 9
        Me.txtUsers_ACC_T_InvDigit.Name = "txtUsers_ACC_T_InvDigit"
        Me.txtUsers_ACC_T_InvDigit.Size = New System.Drawing.Size(43, 23)
        Me.txtUsers_ACC_T_InvDigit.TabIndex = 9
        '
        'txtUsers_ACC_T_Year
        '
        Me.txtUsers_ACC_T_Year.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_Year.Location = New System.Drawing.Point(357, 141)
        Me.txtUsers_ACC_T_Year.MaxLength = 3
        Me.txtUsers_ACC_T_Year.Name = "txtUsers_ACC_T_Year"
        Me.txtUsers_ACC_T_Year.Size = New System.Drawing.Size(71, 23)
        Me.txtUsers_ACC_T_Year.TabIndex = 8
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.Color.Navy
        Me.Label41.Location = New System.Drawing.Point(431, 145)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(110, 14)
        Me.Label41.TabIndex = 54
        Me.Label41.Text = "الســـنة المــالية : "
        '
        'Text03
        '
        Me.Text03.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text03.Location = New System.Drawing.Point(22, 141)
        Me.Text03.MaxLength = 9
        Me.Text03.Name = "Text03"
        Me.Text03.Size = New System.Drawing.Size(120, 23)
        Me.Text03.TabIndex = 10
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.Navy
        Me.Label22.Location = New System.Drawing.Point(145, 145)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(122, 14)
        Me.Label22.TabIndex = 52
        Me.Label22.Text = "عدد أيــام التعــديل : "
        '
        'Check37
        '
        Me.Check37.AutoSize = True
        Me.Check37.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check37.ForeColor = System.Drawing.Color.Purple
        Me.Check37.Location = New System.Drawing.Point(265, 271)
        Me.Check37.Name = "Check37"
        Me.Check37.Size = New System.Drawing.Size(250, 18)
        Me.Check37.TabIndex = 17
        Me.Check37.Text = "تمكين التذكير بترحيل السندات والفواتير"
        Me.Check37.UseVisualStyleBackColor = True
        '
        'Check33
        '
        Me.Check33.AutoSize = True
        Me.Check33.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check33.ForeColor = System.Drawing.Color.Purple
        Me.Check33.Location = New System.Drawing.Point(194, 463)
        Me.Check33.Name = "Check33"
        Me.Check33.Size = New System.Drawing.Size(321, 18)
        Me.Check33.TabIndex = 25
        Me.Check33.Text = "احتساب أسعار صرف العملات بحسب العملة المحلية"
        Me.Check33.UseVisualStyleBackColor = True
        '
        'Check36
        '
        Me.Check36.AutoSize = True
        Me.Check36.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check36.ForeColor = System.Drawing.Color.Purple
        Me.Check36.Location = New System.Drawing.Point(288, 439)
        Me.Check36.Name = "Check36"
        Me.Check36.Size = New System.Drawing.Size(227, 18)
        Me.Check36.TabIndex = 24
        Me.Check36.Text = "إظهار الحركات الخاصة في الكشوف"
        Me.Check36.UseVisualStyleBackColor = True
        '
        'Kind
        '
        Me.Kind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Kind.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Kind.FormattingEnabled = True
        Me.Kind.Items.AddRange(New Object() {"وردية 1", "وردية 2", "وردية 3"})
        Me.Kind.Location = New System.Drawing.Point(308, 112)
        Me.Kind.Name = "Kind"
        Me.Kind.Size = New System.Drawing.Size(120, 24)
        Me.Kind.TabIndex = 3
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.Navy
        Me.Label26.Location = New System.Drawing.Point(430, 116)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(111, 14)
        Me.Label26.TabIndex = 50
        Me.Label26.Text = "وردية إفتراضــية : "
        '
        'Check2
        '
        Me.Check2.AutoSize = True
        Me.Check2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check2.ForeColor = System.Drawing.Color.Purple
        Me.Check2.Location = New System.Drawing.Point(253, 415)
        Me.Check2.Name = "Check2"
        Me.Check2.Size = New System.Drawing.Size(262, 18)
        Me.Check2.TabIndex = 23
        Me.Check2.Text = "إنشاء نسخة احتياطية تلقائياً بشكل يومي"
        Me.Check2.UseVisualStyleBackColor = True
        '
        'Check4
        '
        Me.Check4.AutoSize = True
        Me.Check4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check4.ForeColor = System.Drawing.Color.Purple
        Me.Check4.Location = New System.Drawing.Point(249, 391)
        Me.Check4.Name = "Check4"
        Me.Check4.Size = New System.Drawing.Size(266, 18)
        Me.Check4.TabIndex = 22
        Me.Check4.Text = "مطابقة الرقم الكيفي مع الرقم المتسلسل"
        Me.Check4.UseVisualStyleBackColor = True
        '
        'Money1
        '
        Me.Money1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Money1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Money1.FormattingEnabled = True
        Me.Money1.Location = New System.Drawing.Point(22, 112)
        Me.Money1.Name = "Money1"
        Me.Money1.Size = New System.Drawing.Size(120, 24)
        Me.Money1.TabIndex = 7
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Navy
        Me.Label18.Location = New System.Drawing.Point(145, 116)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(123, 14)
        Me.Label18.TabIndex = 48
        Me.Label18.Text = "العمــلة الافتراضية : "
        '
        'Check23
        '
        Me.Check23.AutoSize = True
        Me.Check23.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check23.ForeColor = System.Drawing.Color.Purple
        Me.Check23.Location = New System.Drawing.Point(332, 343)
        Me.Check23.Name = "Check23"
        Me.Check23.Size = New System.Drawing.Size(183, 18)
        Me.Check23.TabIndex = 20
        Me.Check23.Text = "تحديد نوعية الباركود (ذكي)"
        Me.Check23.UseVisualStyleBackColor = True
        '
        'Check12
        '
        Me.Check12.AutoSize = True
        Me.Check12.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check12.ForeColor = System.Drawing.Color.Purple
        Me.Check12.Location = New System.Drawing.Point(307, 295)
        Me.Check12.Name = "Check12"
        Me.Check12.Size = New System.Drawing.Size(208, 18)
        Me.Check12.TabIndex = 18
        Me.Check12.Text = "ترحيل تلقائي للسندات والفواتير"
        Me.Check12.UseVisualStyleBackColor = True
        '
        'Digits
        '
        Me.Digits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Digits.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Digits.FormattingEnabled = True
        Me.Digits.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5"})
        Me.Digits.Location = New System.Drawing.Point(308, 83)
        Me.Digits.Name = "Digits"
        Me.Digits.Size = New System.Drawing.Size(120, 24)
        Me.Digits.TabIndex = 2
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Navy
        Me.Label15.Location = New System.Drawing.Point(430, 87)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(113, 14)
        Me.Label15.TabIndex = 44
        Me.Label15.Text = "الفاصلة العشرية : "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Navy
        Me.Label2.Location = New System.Drawing.Point(145, 87)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 14)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "س.الشراء المعتمد : "
        '
        'PurPrice
        '
        Me.PurPrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PurPrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.PurPrice.FormattingEnabled = True
        Me.PurPrice.Items.AddRange(New Object() {"آخر سعر", "آخر سعر شراء", "آخر سعر تكلفة", "أعلى سعر تكلفة", "وسطي التكلفة", "أدنى سعر تكلفة", "سعر تكلفة ثابت"})
        Me.PurPrice.Location = New System.Drawing.Point(22, 83)
        Me.PurPrice.Name = "PurPrice"
        Me.PurPrice.Size = New System.Drawing.Size(120, 24)
        Me.PurPrice.TabIndex = 6
        '
        'SalePrice
        '
        Me.SalePrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SalePrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SalePrice.FormattingEnabled = True
        Me.SalePrice.Items.AddRange(New Object() {"جملة", "نصف جملة", "موزع", "تصدير", "مفرق", "المستهلك", "آخر سعر", "آخر سعر مبيع", "أعلى سعر مبيع", "أدنى سعر مبيع", "وسطي سعر المبيع"})
        Me.SalePrice.Location = New System.Drawing.Point(22, 54)
        Me.SalePrice.Name = "SalePrice"
        Me.SalePrice.Size = New System.Drawing.Size(120, 24)
        Me.SalePrice.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Location = New System.Drawing.Point(145, 58)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(125, 14)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "س.البيــــع المعتمد : "
        '
        'Stock
        '
        Me.Stock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Stock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Stock.FormattingEnabled = True
        Me.Stock.Location = New System.Drawing.Point(308, 54)
        Me.Stock.Name = "Stock"
        Me.Stock.Size = New System.Drawing.Size(120, 24)
        Me.Stock.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(430, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 14)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "المســــــــــــتودع : "
        '
        'SGroup
        '
        Me.SGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SGroup.FormattingEnabled = True
        Me.SGroup.Location = New System.Drawing.Point(308, 25)
        Me.SGroup.Name = "SGroup"
        Me.SGroup.Size = New System.Drawing.Size(120, 24)
        Me.SGroup.Sorted = True
        Me.SGroup.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Navy
        Me.Label8.Location = New System.Drawing.Point(430, 29)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(114, 14)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = "المجمـــــــــــــوعة : "
        '
        'Check24
        '
        Me.Check24.AutoSize = True
        Me.Check24.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check24.ForeColor = System.Drawing.Color.Purple
        Me.Check24.Location = New System.Drawing.Point(239, 367)
        Me.Check24.Name = "Check24"
        Me.Check24.Size = New System.Drawing.Size(276, 18)
        Me.Check24.TabIndex = 21
        Me.Check24.Text = "عند إضافة فاتورة أو سند تضمين نفس القيم"
        Me.Check24.UseVisualStyleBackColor = True
        '
        'Check10
        '
        Me.Check10.AutoSize = True
        Me.Check10.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check10.ForeColor = System.Drawing.Color.Purple
        Me.Check10.Location = New System.Drawing.Point(261, 319)
        Me.Check10.Name = "Check10"
        Me.Check10.Size = New System.Drawing.Size(254, 18)
        Me.Check10.TabIndex = 19
        Me.Check10.Text = "تمكين طريقة عرض النماذج بشكل متعدد"
        Me.Check10.UseVisualStyleBackColor = True
        '
        'Check3
        '
        Me.Check3.AutoSize = True
        Me.Check3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check3.ForeColor = System.Drawing.Color.Purple
        Me.Check3.Location = New System.Drawing.Point(245, 247)
        Me.Check3.Name = "Check3"
        Me.Check3.Size = New System.Drawing.Size(270, 18)
        Me.Check3.TabIndex = 16
        Me.Check3.Text = "تمكين التحذير عند الضغط على مفتاح إغلاق"
        Me.Check3.UseVisualStyleBackColor = True
        '
        'Check1
        '
        Me.Check1.AutoSize = True
        Me.Check1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check1.ForeColor = System.Drawing.Color.Purple
        Me.Check1.Location = New System.Drawing.Point(250, 223)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(265, 18)
        Me.Check1.TabIndex = 15
        Me.Check1.Text = "تمكين التحذير عند الضغط على مفتاح حذف"
        Me.Check1.UseVisualStyleBackColor = True
        '
        'Check0
        '
        Me.Check0.AutoSize = True
        Me.Check0.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check0.ForeColor = System.Drawing.Color.Purple
        Me.Check0.Location = New System.Drawing.Point(251, 199)
        Me.Check0.Name = "Check0"
        Me.Check0.Size = New System.Drawing.Size(264, 18)
        Me.Check0.TabIndex = 14
        Me.Check0.Text = "تمكين التحذير عند الضغط على مفتاح جديد"
        Me.Check0.UseVisualStyleBackColor = True
        '
        'Money
        '
        Me.Money.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Money.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Money.FormattingEnabled = True
        Me.Money.Location = New System.Drawing.Point(22, 25)
        Me.Money.Name = "Money"
        Me.Money.Size = New System.Drawing.Size(120, 24)
        Me.Money.TabIndex = 4
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Navy
        Me.Label13.Location = New System.Drawing.Point(145, 29)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(124, 14)
        Me.Label13.TabIndex = 19
        Me.Label13.Text = "العمـــلة المعتمــدة : "
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.Transparent
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.ForeColor = System.Drawing.Color.Purple
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(557, 492)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "الفواتير"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.List3)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 302)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(538, 181)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = " نقاط البيع النقدي "
        '
        'List3
        '
        Me.List3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.List3.ForeColor = System.Drawing.Color.Crimson
        Me.List3.FormattingEnabled = True
        Me.List3.Items.AddRange(New Object() {"شاشة نقاط البيع دائماً في الأعلى", "تفعيل البحث السريع بشكل لوحة مفاتيح", "إجراء نقاط البيع بشكل مفاتيح مجموعات ومواد", "تغيير التاريخ والرقم اليومي عند التسديد", "تمكين التسديد بدون طباعة الفاتورة", "تمكين تعديل الأسعار في نقاط البيع", "تمكين حقول الحسم والضريبة والإضافات", "طباعة إسم المادة الثاني في الفاتورة", "طباعة أرومة محاسب الصندوق", "رسم المستطيلات عند طباعة الفاتورة", "تمكين مفتاح إضافة الطلبات", "تمكين مفتاح قائمة الفواتير", "تمكين مفتاح قائمة الطلبات", "تمكين مفتاح تسديد مختلف", "تمكين مفتاح قائمة العملاء", "عدم التسديد والطباعة بدون المبلغ", "إقفال التعديل بعد عملية التسديد"})
        Me.List3.Location = New System.Drawing.Point(12, 20)
        Me.List3.Name = "List3"
        Me.List3.Size = New System.Drawing.Size(514, 148)
        Me.List3.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.List2)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 154)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(538, 145)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " خيارات الفواتير "
        '
        'List2
        '
        Me.List2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.List2.ForeColor = System.Drawing.Color.DarkViolet
        Me.List2.FormattingEnabled = True
        Me.List2.Items.AddRange(New Object() {"تمكين التذكير بالفاتورة غير المسددة", "تمكين ميزة الهدايا في الفواتير", "التحذير في حال نقص كمية المادة", "طريقة التقسيط بإنشاء أوراق مالية", "تشكيل الأوراق المالية بشكل سند قيد إجمالي", "ترحيل المصاريف إلى الحساب في فواتير المشتريات", "السعر يتضمن ضريبة القيمة المضافة", "إعفاء مذكرات الإدخال والإخراج من القيمة المضافة", "السماح للمستخدم بتجاوز الكمية الحالية عند البيع"})
        Me.List2.Location = New System.Drawing.Point(12, 20)
        Me.List2.Name = "List2"
        Me.List2.Size = New System.Drawing.Size(514, 112)
        Me.List2.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.List1)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(538, 145)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " حقول الفواتير "
        '
        'List1
        '
        Me.List1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.List1.ForeColor = System.Drawing.Color.MediumVioletRed
        Me.List1.FormattingEnabled = True
        Me.List1.Items.AddRange(New Object() {"إظهار حقل اللون", "إظهار حقل القياس", "إظهار حقل الباركود", "إظهار حقل الـ Serial Number", "إظهار حقل الحسم", "إظهار حقل ضريبة القيمة المضافة", "إظهار حقل الإنتاج والصلاحية", "إظهار حقل الملاحظات"})
        Me.List1.Location = New System.Drawing.Point(12, 20)
        Me.List1.Name = "List1"
        Me.List1.Size = New System.Drawing.Size(514, 112)
        Me.List1.TabIndex = 1
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.Transparent
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.Controls.Add(Me.Text04)
        Me.TabPage3.Controls.Add(Me.Label24)
        Me.TabPage3.Controls.Add(Me.CmdEdit)
        Me.TabPage3.Controls.Add(Me.SDataBase)
        Me.TabPage3.Controls.Add(Me.Label3)
        Me.TabPage3.Controls.Add(Me.CmdEdit1)
        Me.TabPage3.Controls.Add(Me.Check9)
        Me.TabPage3.Controls.Add(Me.Check11)
        Me.TabPage3.Controls.Add(Me.Check34)
        Me.TabPage3.ForeColor = System.Drawing.Color.Purple
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TabPage3.Size = New System.Drawing.Size(557, 492)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "المواد"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label17)
        Me.GroupBox5.Controls.Add(Me.Label19)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode7)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Controls.Add(Me.Label36)
        Me.GroupBox5.Controls.Add(Me.Label35)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode6)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode5)
        Me.GroupBox5.Controls.Add(Me.Label33)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode4)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode3)
        Me.GroupBox5.Controls.Add(Me.Label32)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode2)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_BarCode1)
        Me.GroupBox5.Controls.Add(Me.Label31)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_Scale_Type2)
        Me.GroupBox5.Controls.Add(Me.txtUsers_ACC_T_Scale_Type1)
        Me.GroupBox5.Controls.Add(Me.Label34)
        Me.GroupBox5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(23, 110)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(511, 182)
        Me.GroupBox5.TabIndex = 3
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = " إعدادات ميزان الباركود "
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Navy
        Me.Label17.Location = New System.Drawing.Point(135, 53)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(105, 14)
        Me.Label17.TabIndex = 75
        Me.Label17.Text = "طول الحقل"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Navy
        Me.Label19.Location = New System.Drawing.Point(246, 53)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(105, 14)
        Me.Label19.TabIndex = 74
        Me.Label19.Text = "الرقم"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtUsers_ACC_T_BarCode7
        '
        Me.txtUsers_ACC_T_BarCode7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtUsers_ACC_T_BarCode7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode7.FormattingEnabled = True
        Me.txtUsers_ACC_T_BarCode7.Items.AddRange(New Object() {"0", "1", "2", "3"})
        Me.txtUsers_ACC_T_BarCode7.Location = New System.Drawing.Point(24, 146)
        Me.txtUsers_ACC_T_BarCode7.Name = "txtUsers_ACC_T_BarCode7"
        Me.txtUsers_ACC_T_BarCode7.Size = New System.Drawing.Size(105, 24)
        Me.txtUsers_ACC_T_BarCode7.TabIndex = 8
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Navy
        Me.Label11.Location = New System.Drawing.Point(24, 127)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(105, 14)
        Me.Label11.TabIndex = 73
        Me.Label11.Text = "الفاصلة العشرية"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label36
        '
        Me.Label36.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.Navy
        Me.Label36.Location = New System.Drawing.Point(135, 98)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(105, 14)
        Me.Label36.TabIndex = 71
        Me.Label36.Text = "طول الحقل"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label35
        '
        Me.Label35.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.Color.Navy
        Me.Label35.Location = New System.Drawing.Point(246, 98)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(105, 14)
        Me.Label35.TabIndex = 70
        Me.Label35.Text = "ابتداءاً من"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtUsers_ACC_T_BarCode6
        '
        Me.txtUsers_ACC_T_BarCode6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode6.Location = New System.Drawing.Point(135, 146)
        Me.txtUsers_ACC_T_BarCode6.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode6.Name = "txtUsers_ACC_T_BarCode6"
        Me.txtUsers_ACC_T_BarCode6.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode6.TabIndex = 7
        '
        'txtUsers_ACC_T_BarCode5
        '
        Me.txtUsers_ACC_T_BarCode5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode5.Location = New System.Drawing.Point(246, 146)
        Me.txtUsers_ACC_T_BarCode5.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode5.Name = "txtUsers_ACC_T_BarCode5"
        Me.txtUsers_ACC_T_BarCode5.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode5.TabIndex = 6
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.Color.Navy
        Me.Label33.Location = New System.Drawing.Point(354, 150)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(133, 14)
        Me.Label33.TabIndex = 69
        Me.Label33.Text = "حقل الوزن أو السعر : "
        '
        'txtUsers_ACC_T_BarCode4
        '
        Me.txtUsers_ACC_T_BarCode4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode4.Location = New System.Drawing.Point(135, 117)
        Me.txtUsers_ACC_T_BarCode4.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode4.Name = "txtUsers_ACC_T_BarCode4"
        Me.txtUsers_ACC_T_BarCode4.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode4.TabIndex = 5
        '
        'txtUsers_ACC_T_BarCode3
        '
        Me.txtUsers_ACC_T_BarCode3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode3.Location = New System.Drawing.Point(246, 117)
        Me.txtUsers_ACC_T_BarCode3.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode3.Name = "txtUsers_ACC_T_BarCode3"
        Me.txtUsers_ACC_T_BarCode3.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode3.TabIndex = 4
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.Color.Navy
        Me.Label32.Location = New System.Drawing.Point(354, 121)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(132, 14)
        Me.Label32.TabIndex = 68
        Me.Label32.Text = "حقل الصنـــــــــــــــف : "
        '
        'txtUsers_ACC_T_BarCode2
        '
        Me.txtUsers_ACC_T_BarCode2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode2.Location = New System.Drawing.Point(135, 72)
        Me.txtUsers_ACC_T_BarCode2.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode2.Name = "txtUsers_ACC_T_BarCode2"
        Me.txtUsers_ACC_T_BarCode2.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode2.TabIndex = 3
        '
        'txtUsers_ACC_T_BarCode1
        '
        Me.txtUsers_ACC_T_BarCode1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode1.Location = New System.Drawing.Point(246, 72)
        Me.txtUsers_ACC_T_BarCode1.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode1.Name = "txtUsers_ACC_T_BarCode1"
        Me.txtUsers_ACC_T_BarCode1.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode1.TabIndex = 2
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.Navy
        Me.Label31.Location = New System.Drawing.Point(354, 76)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(133, 14)
        Me.Label31.TabIndex = 67
        Me.Label31.Text = "حقل بداية الباركـــود : "
        '
        'txtUsers_ACC_T_Scale_Type2
        '
        Me.txtUsers_ACC_T_Scale_Type2.AutoSize = True
        Me.txtUsers_ACC_T_Scale_Type2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUsers_ACC_T_Scale_Type2.Location = New System.Drawing.Point(160, 25)
        Me.txtUsers_ACC_T_Scale_Type2.Name = "txtUsers_ACC_T_Scale_Type2"
        Me.txtUsers_ACC_T_Scale_Type2.Size = New System.Drawing.Size(62, 17)
        Me.txtUsers_ACC_T_Scale_Type2.TabIndex = 1
        Me.txtUsers_ACC_T_Scale_Type2.Text = "بالسعر"
        Me.txtUsers_ACC_T_Scale_Type2.UseVisualStyleBackColor = True
        '
        'txtUsers_ACC_T_Scale_Type1
        '
        Me.txtUsers_ACC_T_Scale_Type1.AutoSize = True
        Me.txtUsers_ACC_T_Scale_Type1.Checked = True
        Me.txtUsers_ACC_T_Scale_Type1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUsers_ACC_T_Scale_Type1.Location = New System.Drawing.Point(265, 25)
        Me.txtUsers_ACC_T_Scale_Type1.Name = "txtUsers_ACC_T_Scale_Type1"
        Me.txtUsers_ACC_T_Scale_Type1.Size = New System.Drawing.Size(57, 17)
        Me.txtUsers_ACC_T_Scale_Type1.TabIndex = 0
        Me.txtUsers_ACC_T_Scale_Type1.TabStop = True
        Me.txtUsers_ACC_T_Scale_Type1.Text = "بالوزن"
        Me.txtUsers_ACC_T_Scale_Type1.UseVisualStyleBackColor = True
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.Color.Navy
        Me.Label34.Location = New System.Drawing.Point(354, 25)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(133, 14)
        Me.Label34.TabIndex = 60
        Me.Label34.Text = "نوع باركود الميــــزان : "
        '
        'Text04
        '
        Me.Text04.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text04.Location = New System.Drawing.Point(23, 322)
        Me.Text04.MaxLength = 255
        Me.Text04.Name = "Text04"
        Me.Text04.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text04.Size = New System.Drawing.Size(511, 23)
        Me.Text04.TabIndex = 7
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.Navy
        Me.Label24.Location = New System.Drawing.Point(448, 300)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(89, 16)
        Me.Label24.TabIndex = 58
        Me.Label24.Text = "مجلد الصور : "
        '
        'CmdEdit
        '
        Me.CmdEdit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CmdEdit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdEdit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdEdit.Image = CType(resources.GetObject("CmdEdit.Image"), System.Drawing.Image)
        Me.CmdEdit.Location = New System.Drawing.Point(23, 446)
        Me.CmdEdit.Name = "CmdEdit"
        Me.CmdEdit.Size = New System.Drawing.Size(95, 27)
        Me.CmdEdit.TabIndex = 12
        Me.CmdEdit.Text = "استعراض"
        Me.CmdEdit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdEdit.UseVisualStyleBackColor = True
        '
        'SDataBase
        '
        Me.SDataBase.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SDataBase.Location = New System.Drawing.Point(23, 402)
        Me.SDataBase.MaxLength = 255
        Me.SDataBase.Name = "SDataBase"
        Me.SDataBase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SDataBase.Size = New System.Drawing.Size(511, 23)
        Me.SDataBase.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.Location = New System.Drawing.Point(366, 380)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(171, 16)
        Me.Label3.TabIndex = 55
        Me.Label3.Text = "ملف قاعدة البيانات السابقة"
        '
        'CmdEdit1
        '
        Me.CmdEdit1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CmdEdit1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdEdit1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdEdit1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdEdit1.Image = CType(resources.GetObject("CmdEdit1.Image"), System.Drawing.Image)
        Me.CmdEdit1.Location = New System.Drawing.Point(23, 366)
        Me.CmdEdit1.Name = "CmdEdit1"
        Me.CmdEdit1.Size = New System.Drawing.Size(95, 27)
        Me.CmdEdit1.TabIndex = 8
        Me.CmdEdit1.Text = "استعراض"
        Me.CmdEdit1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdEdit1.UseVisualStyleBackColor = True
        '
        'Check9
        '
        Me.Check9.AutoSize = True
        Me.Check9.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check9.ForeColor = System.Drawing.Color.Purple
        Me.Check9.Location = New System.Drawing.Point(227, 33)
        Me.Check9.Name = "Check9"
        Me.Check9.Size = New System.Drawing.Size(288, 18)
        Me.Check9.TabIndex = 0
        Me.Check9.Text = "إظهار الوحدتين في قائمة المواد وحركة المادة"
        Me.Check9.UseVisualStyleBackColor = True
        '
        'Check11
        '
        Me.Check11.AutoSize = True
        Me.Check11.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check11.ForeColor = System.Drawing.Color.Purple
        Me.Check11.Location = New System.Drawing.Point(252, 57)
        Me.Check11.Name = "Check11"
        Me.Check11.Size = New System.Drawing.Size(263, 18)
        Me.Check11.TabIndex = 1
        Me.Check11.Text = "إرتباط وحدات المواد بحسب معدل التحويل"
        Me.Check11.UseVisualStyleBackColor = True
        '
        'Check34
        '
        Me.Check34.AutoSize = True
        Me.Check34.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check34.ForeColor = System.Drawing.Color.Purple
        Me.Check34.Location = New System.Drawing.Point(219, 81)
        Me.Check34.Name = "Check34"
        Me.Check34.Size = New System.Drawing.Size(296, 18)
        Me.Check34.TabIndex = 2
        Me.Check34.Text = "إظهار الفواتير الخاصة في الحركة اليومية للمواد"
        Me.Check34.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.Transparent
        Me.TabPage4.Controls.Add(Me.Name3)
        Me.TabPage4.Controls.Add(Me.Code3)
        Me.TabPage4.Controls.Add(Me.Label28)
        Me.TabPage4.Controls.Add(Me.Name2)
        Me.TabPage4.Controls.Add(Me.Code2)
        Me.TabPage4.Controls.Add(Me.Label14)
        Me.TabPage4.Controls.Add(Me.Name12)
        Me.TabPage4.Controls.Add(Me.Name10)
        Me.TabPage4.Controls.Add(Me.Name9)
        Me.TabPage4.Controls.Add(Me.Name8)
        Me.TabPage4.Controls.Add(Me.Name7)
        Me.TabPage4.Controls.Add(Me.Name14)
        Me.TabPage4.Controls.Add(Me.Name4)
        Me.TabPage4.Controls.Add(Me.Text06)
        Me.TabPage4.Controls.Add(Me.Name11)
        Me.TabPage4.Controls.Add(Me.Name13)
        Me.TabPage4.Controls.Add(Me.Name1)
        Me.TabPage4.Controls.Add(Me.Text05)
        Me.TabPage4.Controls.Add(Me.Label30)
        Me.TabPage4.Controls.Add(Me.Code12)
        Me.TabPage4.Controls.Add(Me.Label29)
        Me.TabPage4.Controls.Add(Me.Code10)
        Me.TabPage4.Controls.Add(Me.Label27)
        Me.TabPage4.Controls.Add(Me.Code9)
        Me.TabPage4.Controls.Add(Me.Label25)
        Me.TabPage4.Controls.Add(Me.Code8)
        Me.TabPage4.Controls.Add(Me.Label23)
        Me.TabPage4.Controls.Add(Me.Code7)
        Me.TabPage4.Controls.Add(Me.Label21)
        Me.TabPage4.Controls.Add(Me.Code4)
        Me.TabPage4.Controls.Add(Me.Label16)
        Me.TabPage4.Controls.Add(Me.Code11)
        Me.TabPage4.Controls.Add(Me.Label7)
        Me.TabPage4.Controls.Add(Me.Code13)
        Me.TabPage4.Controls.Add(Me.Label6)
        Me.TabPage4.Controls.Add(Me.Code14)
        Me.TabPage4.Controls.Add(Me.Label10)
        Me.TabPage4.Controls.Add(Me.Code1)
        Me.TabPage4.Controls.Add(Me.Label9)
        Me.TabPage4.ForeColor = System.Drawing.Color.Purple
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(557, 492)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "ثوابت الحسابات"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Name3
        '
        Me.Name3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name3.Location = New System.Drawing.Point(20, 451)
        Me.Name3.MaxLength = 50
        Me.Name3.Name = "Name3"
        Me.Name3.Size = New System.Drawing.Size(270, 23)
        Me.Name3.TabIndex = 25
        '
        'Code3
        '
        Me.Code3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code3.Location = New System.Drawing.Point(296, 451)
        Me.Code3.MaxLength = 9
        Me.Code3.Name = "Code3"
        Me.Code3.Size = New System.Drawing.Size(105, 23)
        Me.Code3.TabIndex = 24
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.Color.Navy
        Me.Label28.Location = New System.Drawing.Point(404, 455)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(136, 14)
        Me.Label28.TabIndex = 90
        Me.Label28.Text = "حـ / زبون نقــــــــــدي : "
        '
        'Name2
        '
        Me.Name2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name2.Location = New System.Drawing.Point(20, 241)
        Me.Name2.MaxLength = 50
        Me.Name2.Name = "Name2"
        Me.Name2.Size = New System.Drawing.Size(270, 23)
        Me.Name2.TabIndex = 13
        '
        'Code2
        '
        Me.Code2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code2.Location = New System.Drawing.Point(296, 241)
        Me.Code2.MaxLength = 9
        Me.Code2.Name = "Code2"
        Me.Code2.Size = New System.Drawing.Size(105, 23)
        Me.Code2.TabIndex = 12
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Navy
        Me.Label14.Location = New System.Drawing.Point(404, 245)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(136, 14)
        Me.Label14.TabIndex = 87
        Me.Label14.Text = "حـ / موردون رئيسي : "
        '
        'Name12
        '
        Me.Name12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name12.Location = New System.Drawing.Point(20, 416)
        Me.Name12.MaxLength = 50
        Me.Name12.Name = "Name12"
        Me.Name12.Size = New System.Drawing.Size(270, 23)
        Me.Name12.TabIndex = 23
        '
        'Name10
        '
        Me.Name10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name10.Location = New System.Drawing.Point(20, 381)
        Me.Name10.MaxLength = 50
        Me.Name10.Name = "Name10"
        Me.Name10.Size = New System.Drawing.Size(270, 23)
        Me.Name10.TabIndex = 21
        '
        'Name9
        '
        Me.Name9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name9.Location = New System.Drawing.Point(20, 346)
        Me.Name9.MaxLength = 50
        Me.Name9.Name = "Name9"
        Me.Name9.Size = New System.Drawing.Size(270, 23)
        Me.Name9.TabIndex = 19
        '
        'Name8
        '
        Me.Name8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name8.Location = New System.Drawing.Point(20, 311)
        Me.Name8.MaxLength = 50
        Me.Name8.Name = "Name8"
        Me.Name8.Size = New System.Drawing.Size(270, 23)
        Me.Name8.TabIndex = 17
        '
        'Name7
        '
        Me.Name7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name7.Location = New System.Drawing.Point(20, 276)
        Me.Name7.MaxLength = 50
        Me.Name7.Name = "Name7"
        Me.Name7.Size = New System.Drawing.Size(270, 23)
        Me.Name7.TabIndex = 15
        '
        'Name14
        '
        Me.Name14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name14.Location = New System.Drawing.Point(20, 171)
        Me.Name14.MaxLength = 50
        Me.Name14.Name = "Name14"
        Me.Name14.Size = New System.Drawing.Size(270, 23)
        Me.Name14.TabIndex = 9
        '
        'Name4
        '
        Me.Name4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name4.Location = New System.Drawing.Point(20, 136)
        Me.Name4.MaxLength = 50
        Me.Name4.Name = "Name4"
        Me.Name4.Size = New System.Drawing.Size(270, 23)
        Me.Name4.TabIndex = 7
        '
        'Text06
        '
        Me.Text06.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text06.Location = New System.Drawing.Point(20, 66)
        Me.Text06.MaxLength = 50
        Me.Text06.Name = "Text06"
        Me.Text06.Size = New System.Drawing.Size(270, 23)
        Me.Text06.TabIndex = 3
        '
        'Name11
        '
        Me.Name11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name11.Location = New System.Drawing.Point(20, 101)
        Me.Name11.MaxLength = 50
        Me.Name11.Name = "Name11"
        Me.Name11.Size = New System.Drawing.Size(270, 23)
        Me.Name11.TabIndex = 5
        '
        'Name13
        '
        Me.Name13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name13.Location = New System.Drawing.Point(20, 206)
        Me.Name13.MaxLength = 50
        Me.Name13.Name = "Name13"
        Me.Name13.Size = New System.Drawing.Size(270, 23)
        Me.Name13.TabIndex = 11
        '
        'Name1
        '
        Me.Name1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name1.Location = New System.Drawing.Point(20, 31)
        Me.Name1.MaxLength = 50
        Me.Name1.Name = "Name1"
        Me.Name1.Size = New System.Drawing.Size(270, 23)
        Me.Name1.TabIndex = 1
        '
        'Text05
        '
        Me.Text05.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text05.Location = New System.Drawing.Point(296, 66)
        Me.Text05.MaxLength = 9
        Me.Text05.Name = "Text05"
        Me.Text05.Size = New System.Drawing.Size(105, 23)
        Me.Text05.TabIndex = 2
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.Navy
        Me.Label30.Location = New System.Drawing.Point(404, 70)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(137, 14)
        Me.Label30.TabIndex = 84
        Me.Label30.Text = "حـ / المصـــــــــــــــرف : "
        '
        'Code12
        '
        Me.Code12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code12.Location = New System.Drawing.Point(296, 416)
        Me.Code12.MaxLength = 9
        Me.Code12.Name = "Code12"
        Me.Code12.Size = New System.Drawing.Size(105, 23)
        Me.Code12.TabIndex = 22
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.Navy
        Me.Label29.Location = New System.Drawing.Point(404, 420)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(138, 14)
        Me.Label29.TabIndex = 81
        Me.Label29.Text = "حـ / ضريبة المبيعــات : "
        '
        'Code10
        '
        Me.Code10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code10.Location = New System.Drawing.Point(296, 381)
        Me.Code10.MaxLength = 9
        Me.Code10.Name = "Code10"
        Me.Code10.Size = New System.Drawing.Size(105, 23)
        Me.Code10.TabIndex = 20
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.Navy
        Me.Label27.Location = New System.Drawing.Point(404, 385)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(139, 14)
        Me.Label27.TabIndex = 78
        Me.Label27.Text = "حـ / إخـــــراج المـــواد : "
        '
        'Code9
        '
        Me.Code9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code9.Location = New System.Drawing.Point(296, 346)
        Me.Code9.MaxLength = 9
        Me.Code9.Name = "Code9"
        Me.Code9.Size = New System.Drawing.Size(105, 23)
        Me.Code9.TabIndex = 18
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.Navy
        Me.Label25.Location = New System.Drawing.Point(404, 350)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(138, 14)
        Me.Label25.TabIndex = 75
        Me.Label25.Text = "حـ / إدخــــال المـــواد : "
        '
        'Code8
        '
        Me.Code8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code8.Location = New System.Drawing.Point(296, 311)
        Me.Code8.MaxLength = 9
        Me.Code8.Name = "Code8"
        Me.Code8.Size = New System.Drawing.Size(105, 23)
        Me.Code8.TabIndex = 16
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.Navy
        Me.Label23.Location = New System.Drawing.Point(404, 315)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(139, 14)
        Me.Label23.TabIndex = 72
        Me.Label23.Text = "حـ / مر. المبيعــــــــات : "
        '
        'Code7
        '
        Me.Code7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code7.Location = New System.Drawing.Point(296, 276)
        Me.Code7.MaxLength = 9
        Me.Code7.Name = "Code7"
        Me.Code7.Size = New System.Drawing.Size(105, 23)
        Me.Code7.TabIndex = 14
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Navy
        Me.Label21.Location = New System.Drawing.Point(404, 280)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(139, 14)
        Me.Label21.TabIndex = 69
        Me.Label21.Text = "حـ / المبيعـــــــــــــــات : "
        '
        'Code4
        '
        Me.Code4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code4.Location = New System.Drawing.Point(296, 136)
        Me.Code4.MaxLength = 9
        Me.Code4.Name = "Code4"
        Me.Code4.Size = New System.Drawing.Size(105, 23)
        Me.Code4.TabIndex = 6
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Navy
        Me.Label16.Location = New System.Drawing.Point(404, 140)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(138, 14)
        Me.Label16.TabIndex = 60
        Me.Label16.Text = "حـ / حســــم الممنوح : "
        '
        'Code11
        '
        Me.Code11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code11.Location = New System.Drawing.Point(296, 101)
        Me.Code11.MaxLength = 9
        Me.Code11.Name = "Code11"
        Me.Code11.Size = New System.Drawing.Size(105, 23)
        Me.Code11.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Navy
        Me.Label7.Location = New System.Drawing.Point(404, 105)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(137, 14)
        Me.Label7.TabIndex = 57
        Me.Label7.Text = "حـ / الشــــــــــــــيكات : "
        '
        'Code13
        '
        Me.Code13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code13.Location = New System.Drawing.Point(296, 206)
        Me.Code13.MaxLength = 9
        Me.Code13.Name = "Code13"
        Me.Code13.Size = New System.Drawing.Size(105, 23)
        Me.Code13.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Navy
        Me.Label6.Location = New System.Drawing.Point(404, 210)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(137, 14)
        Me.Label6.TabIndex = 54
        Me.Label6.Text = "حـ / الزبائن الرئيسي : "
        '
        'Code14
        '
        Me.Code14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code14.Location = New System.Drawing.Point(296, 171)
        Me.Code14.MaxLength = 9
        Me.Code14.Name = "Code14"
        Me.Code14.Size = New System.Drawing.Size(105, 23)
        Me.Code14.TabIndex = 8
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Navy
        Me.Label10.Location = New System.Drawing.Point(404, 175)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(139, 14)
        Me.Label10.TabIndex = 46
        Me.Label10.Text = "حـ / حسـم المكتسب : "
        '
        'Code1
        '
        Me.Code1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code1.Location = New System.Drawing.Point(296, 31)
        Me.Code1.MaxLength = 9
        Me.Code1.Name = "Code1"
        Me.Code1.Size = New System.Drawing.Size(105, 23)
        Me.Code1.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Navy
        Me.Label9.Location = New System.Drawing.Point(404, 35)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(139, 14)
        Me.Label9.TabIndex = 45
        Me.Label9.Text = "حـ / الصنــــــــــــــدوق : "
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Check5)
        Me.TabPage5.Controls.Add(Me.GroupBox4)
        Me.TabPage5.Controls.Add(Me.Title3)
        Me.TabPage5.Controls.Add(Me.Title2)
        Me.TabPage5.Controls.Add(Me.Title1)
        Me.TabPage5.Controls.Add(Me.Label5)
        Me.TabPage5.Controls.Add(Me.Check29)
        Me.TabPage5.Controls.Add(Me.Check28)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(557, 492)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "الطباعة"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Check5
        '
        Me.Check5.AutoSize = True
        Me.Check5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check5.ForeColor = System.Drawing.Color.Purple
        Me.Check5.Location = New System.Drawing.Point(234, 118)
        Me.Check5.Name = "Check5"
        Me.Check5.Size = New System.Drawing.Size(281, 18)
        Me.Check5.TabIndex = 2
        Me.Check5.Text = "إضافة الضريبة إلى السعر عند طباعة الفاتورة"
        Me.Check5.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label47)
        Me.GroupBox4.Controls.Add(Me.Option2)
        Me.GroupBox4.Controls.Add(Me.Option1)
        Me.GroupBox4.Controls.Add(Me.Label46)
        Me.GroupBox4.Controls.Add(Me.txtUsers_ACC_T_ToEmail)
        Me.GroupBox4.Controls.Add(Me.Label45)
        Me.GroupBox4.Controls.Add(Me.txtUsers_ACC_T_FromPassword)
        Me.GroupBox4.Controls.Add(Me.Label44)
        Me.GroupBox4.Controls.Add(Me.txtUsers_ACC_T_FromEmail)
        Me.GroupBox4.Controls.Add(Me.Label43)
        Me.GroupBox4.Location = New System.Drawing.Point(10, 300)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(538, 183)
        Me.GroupBox4.TabIndex = 51
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = " معلومات البريد الإلكتروني "
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.ForeColor = System.Drawing.Color.Navy
        Me.Label47.Location = New System.Drawing.Point(324, 133)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(105, 14)
        Me.Label47.TabIndex = 55
        Me.Label47.Text = "إرسال بواسطة : "
        '
        'Option2
        '
        Me.Option2.AutoSize = True
        Me.Option2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option2.Location = New System.Drawing.Point(161, 133)
        Me.Option2.Name = "Option2"
        Me.Option2.Size = New System.Drawing.Size(56, 17)
        Me.Option2.TabIndex = 54
        Me.Option2.Text = "GMail"
        Me.Option2.UseVisualStyleBackColor = True
        '
        'Option1
        '
        Me.Option1.AutoSize = True
        Me.Option1.Checked = True
        Me.Option1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1.Location = New System.Drawing.Point(240, 133)
        Me.Option1.Name = "Option1"
        Me.Option1.Size = New System.Drawing.Size(69, 17)
        Me.Option1.TabIndex = 53
        Me.Option1.TabStop = True
        Me.Option1.Text = "Outlook"
        Me.Option1.UseVisualStyleBackColor = True
        '
        'Label46
        '
        Me.Label46.BackColor = System.Drawing.SystemColors.Window
        Me.Label46.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label46.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label46.Location = New System.Drawing.Point(15, 37)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(260, 22)
        Me.Label46.TabIndex = 52
        Me.Label46.Text = "@com.gmail"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtUsers_ACC_T_ToEmail
        '
        Me.txtUsers_ACC_T_ToEmail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_ToEmail.Location = New System.Drawing.Point(15, 93)
        Me.txtUsers_ACC_T_ToEmail.MaxLength = 255
        Me.txtUsers_ACC_T_ToEmail.Name = "txtUsers_ACC_T_ToEmail"
        Me.txtUsers_ACC_T_ToEmail.Size = New System.Drawing.Size(411, 23)
        Me.txtUsers_ACC_T_ToEmail.TabIndex = 2
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.ForeColor = System.Drawing.Color.Navy
        Me.Label45.Location = New System.Drawing.Point(429, 97)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(99, 14)
        Me.Label45.TabIndex = 51
        Me.Label45.Text = "البريد الهــــدف : "
        '
        'txtUsers_ACC_T_FromPassword
        '
        Me.txtUsers_ACC_T_FromPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_FromPassword.Location = New System.Drawing.Point(15, 64)
        Me.txtUsers_ACC_T_FromPassword.MaxLength = 255
        Me.txtUsers_ACC_T_FromPassword.Name = "txtUsers_ACC_T_FromPassword"
        Me.txtUsers_ACC_T_FromPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUsers_ACC_T_FromPassword.Size = New System.Drawing.Size(411, 23)
        Me.txtUsers_ACC_T_FromPassword.TabIndex = 1
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.Color.Navy
        Me.Label44.Location = New System.Drawing.Point(429, 68)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(98, 14)
        Me.Label44.TabIndex = 49
        Me.Label44.Text = "كلمة المــــرور : "
        '
        'txtUsers_ACC_T_FromEmail
        '
        Me.txtUsers_ACC_T_FromEmail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_FromEmail.Location = New System.Drawing.Point(281, 35)
        Me.txtUsers_ACC_T_FromEmail.MaxLength = 15
        Me.txtUsers_ACC_T_FromEmail.Name = "txtUsers_ACC_T_FromEmail"
        Me.txtUsers_ACC_T_FromEmail.Size = New System.Drawing.Size(145, 23)
        Me.txtUsers_ACC_T_FromEmail.TabIndex = 0
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.Color.Navy
        Me.Label43.Location = New System.Drawing.Point(429, 39)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(98, 14)
        Me.Label43.TabIndex = 47
        Me.Label43.Text = "البريد المرسل : "
        '
        'Title3
        '
        Me.Title3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Title3.Location = New System.Drawing.Point(25, 259)
        Me.Title3.MaxLength = 255
        Me.Title3.Name = "Title3"
        Me.Title3.Size = New System.Drawing.Size(511, 23)
        Me.Title3.TabIndex = 7
        '
        'Title2
        '
        Me.Title2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Title2.Location = New System.Drawing.Point(25, 230)
        Me.Title2.MaxLength = 255
        Me.Title2.Name = "Title2"
        Me.Title2.Size = New System.Drawing.Size(511, 23)
        Me.Title2.TabIndex = 6
        '
        'Title1
        '
        Me.Title1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Title1.Location = New System.Drawing.Point(25, 201)
        Me.Title1.MaxLength = 255
        Me.Title1.Name = "Title1"
        Me.Title1.Size = New System.Drawing.Size(511, 23)
        Me.Title1.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Navy
        Me.Label5.Location = New System.Drawing.Point(435, 179)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 16)
        Me.Label5.TabIndex = 50
        Me.Label5.Text = "ترويسة الطباعة"
        '
        'Check29
        '
        Me.Check29.AutoSize = True
        Me.Check29.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check29.ForeColor = System.Drawing.Color.Purple
        Me.Check29.Location = New System.Drawing.Point(244, 94)
        Me.Check29.Name = "Check29"
        Me.Check29.Size = New System.Drawing.Size(271, 18)
        Me.Check29.TabIndex = 1
        Me.Check29.Text = "تمكين الطباعة مباشرة دون الحاجة للمعاينة"
        Me.Check29.UseVisualStyleBackColor = True
        '
        'Check28
        '
        Me.Check28.AutoSize = True
        Me.Check28.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check28.ForeColor = System.Drawing.Color.Purple
        Me.Check28.Location = New System.Drawing.Point(291, 70)
        Me.Check28.Name = "Check28"
        Me.Check28.Size = New System.Drawing.Size(224, 18)
        Me.Check28.TabIndex = 0
        Me.Check28.Text = "تمكين طباعة الترويسة في التقارير"
        Me.Check28.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Footer4)
        Me.TabPage7.Controls.Add(Me.Text02)
        Me.TabPage7.Controls.Add(Me.Label20)
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Footer3)
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Footer2)
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Footer1)
        Me.TabPage7.Controls.Add(Me.Text01)
        Me.TabPage7.Controls.Add(Me.Label12)
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Footer0)
        Me.TabPage7.Controls.Add(Me.Label50)
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Header4)
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Header3)
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Header2)
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Header1)
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Header0)
        Me.TabPage7.Controls.Add(Me.Label49)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(557, 492)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "طابعة الفواتير"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'ACC_T_Users_Footer4
        '
        Me.ACC_T_Users_Footer4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Footer4.Location = New System.Drawing.Point(25, 441)
        Me.ACC_T_Users_Footer4.MaxLength = 255
        Me.ACC_T_Users_Footer4.Name = "ACC_T_Users_Footer4"
        Me.ACC_T_Users_Footer4.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Footer4.TabIndex = 15
        '
        'Text02
        '
        Me.Text02.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Text02.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text02.FormattingEnabled = True
        Me.Text02.Items.AddRange(New Object() {"1", "2", "3", "4", "5"})
        Me.Text02.Location = New System.Drawing.Point(25, 68)
        Me.Text02.Name = "Text02"
        Me.Text02.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text02.Size = New System.Drawing.Size(414, 24)
        Me.Text02.TabIndex = 5
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Navy
        Me.Label20.Location = New System.Drawing.Point(443, 72)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(96, 14)
        Me.Label20.TabIndex = 57
        Me.Label20.Text = "عدد النســـــخ : "
        '
        'ACC_T_Users_Footer3
        '
        Me.ACC_T_Users_Footer3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Footer3.Location = New System.Drawing.Point(25, 412)
        Me.ACC_T_Users_Footer3.MaxLength = 255
        Me.ACC_T_Users_Footer3.Name = "ACC_T_Users_Footer3"
        Me.ACC_T_Users_Footer3.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Footer3.TabIndex = 14
        '
        'ACC_T_Users_Footer2
        '
        Me.ACC_T_Users_Footer2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Footer2.Location = New System.Drawing.Point(25, 383)
        Me.ACC_T_Users_Footer2.MaxLength = 255
        Me.ACC_T_Users_Footer2.Name = "ACC_T_Users_Footer2"
        Me.ACC_T_Users_Footer2.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Footer2.TabIndex = 13
        '
        'ACC_T_Users_Footer1
        '
        Me.ACC_T_Users_Footer1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Footer1.Location = New System.Drawing.Point(25, 354)
        Me.ACC_T_Users_Footer1.MaxLength = 255
        Me.ACC_T_Users_Footer1.Name = "ACC_T_Users_Footer1"
        Me.ACC_T_Users_Footer1.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Footer1.TabIndex = 12
        '
        'Text01
        '
        Me.Text01.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text01.FormattingEnabled = True
        Me.Text01.Location = New System.Drawing.Point(25, 38)
        Me.Text01.Name = "Text01"
        Me.Text01.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text01.Size = New System.Drawing.Size(414, 24)
        Me.Text01.TabIndex = 4
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Navy
        Me.Label12.Location = New System.Drawing.Point(442, 42)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(97, 14)
        Me.Label12.TabIndex = 44
        Me.Label12.Text = "طابعة الفواتير : "
        '
        'ACC_T_Users_Footer0
        '
        Me.ACC_T_Users_Footer0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Footer0.Location = New System.Drawing.Point(25, 325)
        Me.ACC_T_Users_Footer0.MaxLength = 255
        Me.ACC_T_Users_Footer0.Name = "ACC_T_Users_Footer0"
        Me.ACC_T_Users_Footer0.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Footer0.TabIndex = 11
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.ForeColor = System.Drawing.Color.Navy
        Me.Label50.Location = New System.Drawing.Point(458, 303)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(81, 16)
        Me.Label50.TabIndex = 72
        Me.Label50.Text = "تذييل التقرير"
        '
        'ACC_T_Users_Header4
        '
        Me.ACC_T_Users_Header4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Header4.Location = New System.Drawing.Point(25, 275)
        Me.ACC_T_Users_Header4.MaxLength = 255
        Me.ACC_T_Users_Header4.Name = "ACC_T_Users_Header4"
        Me.ACC_T_Users_Header4.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Header4.TabIndex = 10
        '
        'ACC_T_Users_Header3
        '
        Me.ACC_T_Users_Header3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Header3.Location = New System.Drawing.Point(25, 246)
        Me.ACC_T_Users_Header3.MaxLength = 255
        Me.ACC_T_Users_Header3.Name = "ACC_T_Users_Header3"
        Me.ACC_T_Users_Header3.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Header3.TabIndex = 9
        '
        'ACC_T_Users_Header2
        '
        Me.ACC_T_Users_Header2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Header2.Location = New System.Drawing.Point(25, 217)
        Me.ACC_T_Users_Header2.MaxLength = 255
        Me.ACC_T_Users_Header2.Name = "ACC_T_Users_Header2"
        Me.ACC_T_Users_Header2.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Header2.TabIndex = 8
        '
        'ACC_T_Users_Header1
        '
        Me.ACC_T_Users_Header1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Header1.Location = New System.Drawing.Point(25, 188)
        Me.ACC_T_Users_Header1.MaxLength = 255
        Me.ACC_T_Users_Header1.Name = "ACC_T_Users_Header1"
        Me.ACC_T_Users_Header1.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Header1.TabIndex = 7
        '
        'ACC_T_Users_Header0
        '
        Me.ACC_T_Users_Header0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Header0.Location = New System.Drawing.Point(25, 159)
        Me.ACC_T_Users_Header0.MaxLength = 255
        Me.ACC_T_Users_Header0.Name = "ACC_T_Users_Header0"
        Me.ACC_T_Users_Header0.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Header0.TabIndex = 6
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.ForeColor = System.Drawing.Color.Navy
        Me.Label49.Location = New System.Drawing.Point(461, 137)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(78, 16)
        Me.Label49.TabIndex = 71
        Me.Label49.Text = "رأس التقرير"
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.txtUsers_ACC_T_Currency)
        Me.TabPage8.Controls.Add(Me.Label56)
        Me.TabPage8.Controls.Add(Me.txtUsers_ACC_T_ChangeText)
        Me.TabPage8.Controls.Add(Me.Label55)
        Me.TabPage8.Controls.Add(Me.txtUsers_ACC_T_TotalText)
        Me.TabPage8.Controls.Add(Me.Label54)
        Me.TabPage8.Controls.Add(Me.txtUsers_ACC_T_AmountDueText)
        Me.TabPage8.Controls.Add(Me.Label53)
        Me.TabPage8.Controls.Add(Me.txtUsers_ACC_T_WelcomeText)
        Me.TabPage8.Controls.Add(Me.Label52)
        Me.TabPage8.Controls.Add(Me.txtUsers_ACC_T_ComPort)
        Me.TabPage8.Controls.Add(Me.Label48)
        Me.TabPage8.Controls.Add(Me.txtUsers_ACC_T_MaxChar)
        Me.TabPage8.Controls.Add(Me.Label51)
        Me.TabPage8.Controls.Add(Me.txtUsers_ACC_T_Pole)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(557, 492)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "شاشة الزبائن"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'txtUsers_ACC_T_Currency
        '
        Me.txtUsers_ACC_T_Currency.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_Currency.Location = New System.Drawing.Point(30, 354)
        Me.txtUsers_ACC_T_Currency.MaxLength = 1
        Me.txtUsers_ACC_T_Currency.Name = "txtUsers_ACC_T_Currency"
        Me.txtUsers_ACC_T_Currency.Size = New System.Drawing.Size(90, 23)
        Me.txtUsers_ACC_T_Currency.TabIndex = 7
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.ForeColor = System.Drawing.Color.Navy
        Me.Label56.Location = New System.Drawing.Point(123, 358)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(78, 14)
        Me.Label56.TabIndex = 68
        Me.Label56.Text = "رمز العملة : "
        '
        'txtUsers_ACC_T_ChangeText
        '
        Me.txtUsers_ACC_T_ChangeText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_ChangeText.Location = New System.Drawing.Point(30, 295)
        Me.txtUsers_ACC_T_ChangeText.MaxLength = 255
        Me.txtUsers_ACC_T_ChangeText.Name = "txtUsers_ACC_T_ChangeText"
        Me.txtUsers_ACC_T_ChangeText.Size = New System.Drawing.Size(390, 23)
        Me.txtUsers_ACC_T_ChangeText.TabIndex = 6
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.ForeColor = System.Drawing.Color.Navy
        Me.Label55.Location = New System.Drawing.Point(423, 299)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(109, 14)
        Me.Label55.TabIndex = 66
        Me.Label55.Text = "قيمة المرتجـــــع : "
        '
        'txtUsers_ACC_T_TotalText
        '
        Me.txtUsers_ACC_T_TotalText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_TotalText.Location = New System.Drawing.Point(30, 256)
        Me.txtUsers_ACC_T_TotalText.MaxLength = 255
        Me.txtUsers_ACC_T_TotalText.Name = "txtUsers_ACC_T_TotalText"
        Me.txtUsers_ACC_T_TotalText.Size = New System.Drawing.Size(390, 23)
        Me.txtUsers_ACC_T_TotalText.TabIndex = 5
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.ForeColor = System.Drawing.Color.Navy
        Me.Label54.Location = New System.Drawing.Point(423, 260)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(109, 14)
        Me.Label54.TabIndex = 64
        Me.Label54.Text = "إجمالي الفاتورة : "
        '
        'txtUsers_ACC_T_AmountDueText
        '
        Me.txtUsers_ACC_T_AmountDueText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_AmountDueText.Location = New System.Drawing.Point(30, 217)
        Me.txtUsers_ACC_T_AmountDueText.MaxLength = 255
        Me.txtUsers_ACC_T_AmountDueText.Name = "txtUsers_ACC_T_AmountDueText"
        Me.txtUsers_ACC_T_AmountDueText.Size = New System.Drawing.Size(390, 23)
        Me.txtUsers_ACC_T_AmountDueText.TabIndex = 4
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.ForeColor = System.Drawing.Color.Navy
        Me.Label53.Location = New System.Drawing.Point(423, 221)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(109, 14)
        Me.Label53.TabIndex = 62
        Me.Label53.Text = "القيمة المطلوبة : "
        '
        'txtUsers_ACC_T_WelcomeText
        '
        Me.txtUsers_ACC_T_WelcomeText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_WelcomeText.Location = New System.Drawing.Point(30, 178)
        Me.txtUsers_ACC_T_WelcomeText.MaxLength = 255
        Me.txtUsers_ACC_T_WelcomeText.Name = "txtUsers_ACC_T_WelcomeText"
        Me.txtUsers_ACC_T_WelcomeText.Size = New System.Drawing.Size(390, 23)
        Me.txtUsers_ACC_T_WelcomeText.TabIndex = 3
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.ForeColor = System.Drawing.Color.Navy
        Me.Label52.Location = New System.Drawing.Point(423, 182)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(109, 14)
        Me.Label52.TabIndex = 60
        Me.Label52.Text = "رسـالة الترحـيب : "
        '
        'txtUsers_ACC_T_ComPort
        '
        Me.txtUsers_ACC_T_ComPort.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_ComPort.Location = New System.Drawing.Point(348, 110)
        Me.txtUsers_ACC_T_ComPort.MaxLength = 15
        Me.txtUsers_ACC_T_ComPort.Name = "txtUsers_ACC_T_ComPort"
        Me.txtUsers_ACC_T_ComPort.Size = New System.Drawing.Size(90, 23)
        Me.txtUsers_ACC_T_ComPort.TabIndex = 1
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.ForeColor = System.Drawing.Color.Navy
        Me.Label48.Location = New System.Drawing.Point(441, 114)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(96, 14)
        Me.Label48.TabIndex = 58
        Me.Label48.Text = "منفذ الشاشة : "
        '
        'txtUsers_ACC_T_MaxChar
        '
        Me.txtUsers_ACC_T_MaxChar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_MaxChar.Location = New System.Drawing.Point(30, 110)
        Me.txtUsers_ACC_T_MaxChar.MaxLength = 9
        Me.txtUsers_ACC_T_MaxChar.Name = "txtUsers_ACC_T_MaxChar"
        Me.txtUsers_ACC_T_MaxChar.Size = New System.Drawing.Size(90, 23)
        Me.txtUsers_ACC_T_MaxChar.TabIndex = 2
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.ForeColor = System.Drawing.Color.Navy
        Me.Label51.Location = New System.Drawing.Point(123, 114)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(154, 14)
        Me.Label51.TabIndex = 57
        Me.Label51.Text = "عدد الحروف في السطر : "
        '
        'txtUsers_ACC_T_Pole
        '
        Me.txtUsers_ACC_T_Pole.AutoSize = True
        Me.txtUsers_ACC_T_Pole.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUsers_ACC_T_Pole.ForeColor = System.Drawing.Color.Purple
        Me.txtUsers_ACC_T_Pole.Location = New System.Drawing.Point(381, 55)
        Me.txtUsers_ACC_T_Pole.Name = "txtUsers_ACC_T_Pole"
        Me.txtUsers_ACC_T_Pole.Size = New System.Drawing.Size(142, 18)
        Me.txtUsers_ACC_T_Pole.TabIndex = 0
        Me.txtUsers_ACC_T_Pole.Text = "تمكين شاشة الزبائن"
        Me.txtUsers_ACC_T_Pole.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Location = New System.Drawing.Point(554, 538)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(149, 28)
        Me.Button1.TabIndex = 18
        Me.Button1.Text = "إحضار من مستثمر آخر"
        Me.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button1.UseVisualStyleBackColor = True
        '
        'FrmCNA1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(825, 575)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Users_List)
        Me.Controls.Add(Me.lblColumnsToPrint)
        Me.Controls.Add(Me.CmdSave)
        Me.Controls.Add(Me.CmdExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmCNA1"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RightToLeftLayout = True
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "الثوابت العامة ..."
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
