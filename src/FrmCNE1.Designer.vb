Partial Class FrmCNE1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCNE1))
        Me.CmdExit = New System.Windows.Forms.Button()
        Me.CmdSave = New System.Windows.Forms.Button()
        Me.lblColumnsToPrint = New System.Windows.Forms.Label()
        Me.Users_List = New System.Windows.Forms.ListBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtUsers_ACC_T_ACC_A = New System.Windows.Forms.TextBox()
        Me.txtUsers_ACC_T_Part = New System.Windows.Forms.TextBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_VAT = New System.Windows.Forms.TextBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_InvDigit = New System.Windows.Forms.TextBox()
        Me.txtUsers_ACC_T_Year = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Text03 = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Check37 = New System.Windows.Forms.CheckBox()
        Me.Check33 = New System.Windows.Forms.CheckBox()
        Me.Check36 = New System.Windows.Forms.CheckBox()
        Me.Kind = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Check4 = New System.Windows.Forms.CheckBox()
        Me.Check23 = New System.Windows.Forms.CheckBox()
        Me.Check12 = New System.Windows.Forms.CheckBox()
        Me.Money1 = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Digits = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PurPriceE = New System.Windows.Forms.ComboBox()
        Me.SalePriceE = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Stock = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SGroup = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Check24 = New System.Windows.Forms.CheckBox()
        Me.Check10 = New System.Windows.Forms.CheckBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Check0 = New System.Windows.Forms.CheckBox()
        Me.Money = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.List3 = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.List2 = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.List1 = New System.Windows.Forms.CheckedListBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_BarCode7 = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_BarCode6 = New System.Windows.Forms.TextBox()
        Me.txtUsers_ACC_T_BarCode5 = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_BarCode4 = New System.Windows.Forms.TextBox()
        Me.txtUsers_ACC_T_BarCode3 = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_BarCode2 = New System.Windows.Forms.TextBox()
        Me.txtUsers_ACC_T_BarCode1 = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_Scale_Type2 = New System.Windows.Forms.RadioButton()
        Me.txtUsers_ACC_T_Scale_Type1 = New System.Windows.Forms.RadioButton()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Text04 = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.CmdEdit = New System.Windows.Forms.Button()
        Me.SDataBase = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CmdEdit1 = New System.Windows.Forms.Button()
        Me.Check9 = New System.Windows.Forms.CheckBox()
        Me.Check11 = New System.Windows.Forms.CheckBox()
        Me.Check34 = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Name3 = New System.Windows.Forms.TextBox()
        Me.Code3 = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Name12 = New System.Windows.Forms.TextBox()
        Me.Name10 = New System.Windows.Forms.TextBox()
        Me.Name9 = New System.Windows.Forms.TextBox()
        Me.Name8 = New System.Windows.Forms.TextBox()
        Me.Name7 = New System.Windows.Forms.TextBox()
        Me.Name2 = New System.Windows.Forms.TextBox()
        Me.Name14 = New System.Windows.Forms.TextBox()
        Me.Name4 = New System.Windows.Forms.TextBox()
        Me.Text06 = New System.Windows.Forms.TextBox()
        Me.Name11 = New System.Windows.Forms.TextBox()
        Me.Name13 = New System.Windows.Forms.TextBox()
        Me.Name1 = New System.Windows.Forms.TextBox()
        Me.Text05 = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Code12 = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Code10 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Code9 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Code8 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Code7 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Code4 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Code11 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Code13 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Code2 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Code14 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Code1 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Check5 = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Option2 = New System.Windows.Forms.RadioButton()
        Me.Option1 = New System.Windows.Forms.RadioButton()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_ToEmail = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_FromPassword = New System.Windows.Forms.TextBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_FromEmail = New System.Windows.Forms.TextBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Title3 = New System.Windows.Forms.TextBox()
        Me.Check28 = New System.Windows.Forms.CheckBox()
        Me.Title2 = New System.Windows.Forms.TextBox()
        Me.Title1 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Check29 = New System.Windows.Forms.CheckBox()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.ACC_T_Users_Footer4 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Footer3 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Footer2 = New System.Windows.Forms.TextBox()
        Me.Text02 = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ACC_T_Users_Footer1 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Footer0 = New System.Windows.Forms.TextBox()
        Me.Text01 = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.ACC_T_Users_Header4 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Header3 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Header2 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Header1 = New System.Windows.Forms.TextBox()
        Me.ACC_T_Users_Header0 = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.txtUsers_ACC_T_Currency = New System.Windows.Forms.TextBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_ChangeText = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_TotalText = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_AmountDueText = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_WelcomeText = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_ComPort = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_MaxChar = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.txtUsers_ACC_T_Pole = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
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
        Me.CmdExit.Text = "Close"
        Me.CmdExit.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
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
        Me.CmdSave.Text = "Save"
        Me.CmdSave.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.CmdSave.UseVisualStyleBackColor = True
        '
        'lblColumnsToPrint
        '
        Me.lblColumnsToPrint.AutoSize = True
        Me.lblColumnsToPrint.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColumnsToPrint.ForeColor = System.Drawing.Color.Purple
        Me.lblColumnsToPrint.Location = New System.Drawing.Point(18, 9)
        Me.lblColumnsToPrint.Name = "lblColumnsToPrint"
        Me.lblColumnsToPrint.Size = New System.Drawing.Size(87, 16)
        Me.lblColumnsToPrint.TabIndex = 16
        Me.lblColumnsToPrint.Text = "Users List ..."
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
        Me.TabPage1.Controls.Add(Me.Label22)
        Me.TabPage1.Controls.Add(Me.Text03)
        Me.TabPage1.Controls.Add(Me.Label41)
        Me.TabPage1.Controls.Add(Me.Check37)
        Me.TabPage1.Controls.Add(Me.Check33)
        Me.TabPage1.Controls.Add(Me.Check36)
        Me.TabPage1.Controls.Add(Me.Kind)
        Me.TabPage1.Controls.Add(Me.Label26)
        Me.TabPage1.Controls.Add(Me.Check2)
        Me.TabPage1.Controls.Add(Me.Check4)
        Me.TabPage1.Controls.Add(Me.Check23)
        Me.TabPage1.Controls.Add(Me.Check12)
        Me.TabPage1.Controls.Add(Me.Money1)
        Me.TabPage1.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.Digits)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.PurPriceE)
        Me.TabPage1.Controls.Add(Me.SalePriceE)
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
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txtUsers_ACC_T_ACC_A
        '
        Me.txtUsers_ACC_T_ACC_A.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_ACC_A.Location = New System.Drawing.Point(202, 170)
        Me.txtUsers_ACC_T_ACC_A.MaxLength = 2
        Me.txtUsers_ACC_T_ACC_A.Name = "txtUsers_ACC_T_ACC_A"
        Me.txtUsers_ACC_T_ACC_A.Size = New System.Drawing.Size(43, 23)
        Me.txtUsers_ACC_T_ACC_A.TabIndex = 12
        '
        'txtUsers_ACC_T_Part
        '
        Me.txtUsers_ACC_T_Part.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_Part.Location = New System.Drawing.Point(125, 170)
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
        Me.Label58.Location = New System.Drawing.Point(20, 174)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(96, 14)
        Me.Label58.TabIndex = 63
        Me.Label58.Text = "Branch Code : "
        '
        'txtUsers_ACC_T_VAT
        '
        Me.txtUsers_ACC_T_VAT.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_VAT.Location = New System.Drawing.Point(416, 170)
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
        Me.Label57.Location = New System.Drawing.Point(292, 174)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(116, 14)
        Me.Label57.TabIndex = 61
        Me.Label57.Text = "VAT Percentage : "
        '
        'txtUsers_ACC_T_InvDigit
        '
        Me.txtUsers_ACC_T_InvDigit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_InvDigit.Location = New System.Drawing.Point(202, 141)
        Me.txtUsers_ACC_T_InvDigit.MaxLength = 9
        Me.txtUsers_ACC_T_InvDigit.Name = "txtUsers_ACC_T_InvDigit"
        Me.txtUsers_ACC_T_InvDigit.Size = New System.Drawing.Size(43, 23)
        Me.txtUsers_ACC_T_InvDigit.TabIndex = 9
        '
        'txtUsers_ACC_T_Year
        '
        Me.txtUsers_ACC_T_Year.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_Year.Location = New System.Drawing.Point(125, 141)
        Me.txtUsers_ACC_T_Year.MaxLength = 3
        Me.txtUsers_ACC_T_Year.Name = "txtUsers_ACC_T_Year"
        Me.txtUsers_ACC_T_Year.Size = New System.Drawing.Size(71, 23)
        Me.txtUsers_ACC_T_Year.TabIndex = 8
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.Navy
        Me.Label22.Location = New System.Drawing.Point(20, 145)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(100, 14)
        Me.Label22.TabIndex = 57
        Me.Label22.Text = "Financial Year : "
        '
        'Text03
        '
        Me.Text03.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text03.Location = New System.Drawing.Point(416, 141)
        Me.Text03.MaxLength = 9
        Me.Text03.Name = "Text03"
        Me.Text03.Size = New System.Drawing.Size(120, 23)
        Me.Text03.TabIndex = 10
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.Color.Navy
        Me.Label41.Location = New System.Drawing.Point(292, 145)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(118, 14)
        Me.Label41.TabIndex = 54
        Me.Label41.Text = "No. Edit Of Days : "
        '
        'Check37
        '
        Me.Check37.AutoSize = True
        Me.Check37.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check37.ForeColor = System.Drawing.Color.Purple
        Me.Check37.Location = New System.Drawing.Point(32, 269)
        Me.Check37.Name = "Check37"
        Me.Check37.Size = New System.Drawing.Size(297, 18)
        Me.Check37.TabIndex = 17
        Me.Check37.Text = "Enable Draft Vouchers && Invoices Reminders"
        Me.Check37.UseVisualStyleBackColor = True
        '
        'Check33
        '
        Me.Check33.AutoSize = True
        Me.Check33.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check33.ForeColor = System.Drawing.Color.Purple
        Me.Check33.Location = New System.Drawing.Point(32, 461)
        Me.Check33.Name = "Check33"
        Me.Check33.Size = New System.Drawing.Size(382, 18)
        Me.Check33.TabIndex = 25
        Me.Check33.Text = "Calculation Of Currency Exchange Rates By Local Currency"
        Me.Check33.UseVisualStyleBackColor = True
        '
        'Check36
        '
        Me.Check36.AutoSize = True
        Me.Check36.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check36.ForeColor = System.Drawing.Color.Purple
        Me.Check36.Location = New System.Drawing.Point(32, 437)
        Me.Check36.Name = "Check36"
        Me.Check36.Size = New System.Drawing.Size(275, 18)
        Me.Check36.TabIndex = 24
        Me.Check36.Text = "Show Special Movements In Statements"
        Me.Check36.UseVisualStyleBackColor = True
        '
        'Kind
        '
        Me.Kind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Kind.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Kind.FormattingEnabled = True
        Me.Kind.Items.AddRange(New Object() {"Shift 1", "Shift 2", "Shift 3"})
        Me.Kind.Location = New System.Drawing.Point(125, 112)
        Me.Kind.Name = "Kind"
        Me.Kind.Size = New System.Drawing.Size(120, 24)
        Me.Kind.TabIndex = 3
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.Navy
        Me.Label26.Location = New System.Drawing.Point(20, 116)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(98, 14)
        Me.Label26.TabIndex = 50
        Me.Label26.Text = "Default Shift : "
        '
        'Check2
        '
        Me.Check2.AutoSize = True
        Me.Check2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check2.ForeColor = System.Drawing.Color.Purple
        Me.Check2.Location = New System.Drawing.Point(32, 413)
        Me.Check2.Name = "Check2"
        Me.Check2.Size = New System.Drawing.Size(316, 18)
        Me.Check2.TabIndex = 23
        Me.Check2.Text = "Automatically Create A Backup On A Daily Basis"
        Me.Check2.UseVisualStyleBackColor = True
        '
        'Check4
        '
        Me.Check4.AutoSize = True
        Me.Check4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check4.ForeColor = System.Drawing.Color.Purple
        Me.Check4.Location = New System.Drawing.Point(32, 389)
        Me.Check4.Name = "Check4"
        Me.Check4.Size = New System.Drawing.Size(288, 18)
        Me.Check4.TabIndex = 22
        Me.Check4.Text = "Match The Number With The Serial Number"
        Me.Check4.UseVisualStyleBackColor = True
        '
        'Check23
        '
        Me.Check23.AutoSize = True
        Me.Check23.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check23.ForeColor = System.Drawing.Color.Purple
        Me.Check23.Location = New System.Drawing.Point(32, 341)
        Me.Check23.Name = "Check23"
        Me.Check23.Size = New System.Drawing.Size(311, 18)
        Me.Check23.TabIndex = 20
        Me.Check23.Text = "Determine The Quality Of Barcode (Intelligent)"
        Me.Check23.UseVisualStyleBackColor = True
        '
        'Check12
        '
        Me.Check12.AutoSize = True
        Me.Check12.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check12.ForeColor = System.Drawing.Color.Purple
        Me.Check12.Location = New System.Drawing.Point(32, 293)
        Me.Check12.Name = "Check12"
        Me.Check12.Size = New System.Drawing.Size(292, 18)
        Me.Check12.TabIndex = 18
        Me.Check12.Text = "Automatic Confirm For Vouchers && Invoices"
        Me.Check12.UseVisualStyleBackColor = True
        '
        'Money1
        '
        Me.Money1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Money1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Money1.FormattingEnabled = True
        Me.Money1.Location = New System.Drawing.Point(416, 112)
        Me.Money1.Name = "Money1"
        Me.Money1.Size = New System.Drawing.Size(120, 24)
        Me.Money1.TabIndex = 7
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Navy
        Me.Label18.Location = New System.Drawing.Point(292, 116)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(122, 14)
        Me.Label18.TabIndex = 48
        Me.Label18.Text = "Default Currency : "
        '
        'Digits
        '
        Me.Digits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Digits.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Digits.FormattingEnabled = True
        Me.Digits.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5"})
        Me.Digits.Location = New System.Drawing.Point(125, 83)
        Me.Digits.Name = "Digits"
        Me.Digits.Size = New System.Drawing.Size(120, 24)
        Me.Digits.TabIndex = 2
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Navy
        Me.Label15.Location = New System.Drawing.Point(20, 87)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(102, 14)
        Me.Label15.TabIndex = 44
        Me.Label15.Text = "Decimal Point : "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Navy
        Me.Label2.Location = New System.Drawing.Point(292, 87)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(107, 14)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "Purchase Price : "
        '
        'PurPriceE
        '
        Me.PurPriceE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PurPriceE.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.PurPriceE.FormattingEnabled = True
        Me.PurPriceE.Items.AddRange(New Object() {"Last Price", "Last Purchases Price", "Last Cost Price", "Maximum Cost Price", "Average Cost", "Minimum Cost Price", "Fixed Cost Price"})
        Me.PurPriceE.Location = New System.Drawing.Point(416, 83)
        Me.PurPriceE.Name = "PurPriceE"
        Me.PurPriceE.Size = New System.Drawing.Size(120, 24)
        Me.PurPriceE.TabIndex = 6
        '
        'SalePriceE
        '
        Me.SalePriceE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SalePriceE.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SalePriceE.FormattingEnabled = True
        Me.SalePriceE.Items.AddRange(New Object() {"Wholesale Price", "Semi-Wholesale Price", "Distributor Price", "Export Price", "Retail", "Consumer Price", "Last Price", "Last Sale Price", "Maximum Sale Price", "Minimum Sale Price", "Average Sale Price"})
        Me.SalePriceE.Location = New System.Drawing.Point(416, 54)
        Me.SalePriceE.Name = "SalePriceE"
        Me.SalePriceE.Size = New System.Drawing.Size(120, 24)
        Me.SalePriceE.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Location = New System.Drawing.Point(292, 58)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(103, 14)
        Me.Label4.TabIndex = 38
        Me.Label4.Text = "The Sale Price : "
        '
        'Stock
        '
        Me.Stock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Stock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Stock.FormattingEnabled = True
        Me.Stock.Location = New System.Drawing.Point(125, 54)
        Me.Stock.Name = "Stock"
        Me.Stock.Size = New System.Drawing.Size(120, 24)
        Me.Stock.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(20, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 14)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "Warehouse : "
        '
        'SGroup
        '
        Me.SGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SGroup.FormattingEnabled = True
        Me.SGroup.Location = New System.Drawing.Point(125, 25)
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
        Me.Label8.Location = New System.Drawing.Point(20, 29)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(105, 14)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = "Default Group : "
        '
        'Check24
        '
        Me.Check24.AutoSize = True
        Me.Check24.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check24.ForeColor = System.Drawing.Color.Purple
        Me.Check24.Location = New System.Drawing.Point(32, 365)
        Me.Check24.Name = "Check24"
        Me.Check24.Size = New System.Drawing.Size(421, 18)
        Me.Check24.TabIndex = 21
        Me.Check24.Text = "When You Add An Invoice Or Voucher Included The Same Values"
        Me.Check24.UseVisualStyleBackColor = True
        '
        'Check10
        '
        Me.Check10.AutoSize = True
        Me.Check10.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check10.ForeColor = System.Drawing.Color.Purple
        Me.Check10.Location = New System.Drawing.Point(32, 317)
        Me.Check10.Name = "Check10"
        Me.Check10.Size = New System.Drawing.Size(130, 18)
        Me.Check10.TabIndex = 19
        Me.Check10.Text = "View Multi Forms"
        Me.Check10.UseVisualStyleBackColor = True
        '
        'Check3
        '
        Me.Check3.AutoSize = True
        Me.Check3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check3.ForeColor = System.Drawing.Color.Purple
        Me.Check3.Location = New System.Drawing.Point(32, 245)
        Me.Check3.Name = "Check3"
        Me.Check3.Size = New System.Drawing.Size(262, 18)
        Me.Check3.TabIndex = 16
        Me.Check3.Text = "Warning Messages When Press ""Close"""
        Me.Check3.UseVisualStyleBackColor = True
        '
        'Check1
        '
        Me.Check1.AutoSize = True
        Me.Check1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check1.ForeColor = System.Drawing.Color.Purple
        Me.Check1.Location = New System.Drawing.Point(32, 221)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(269, 18)
        Me.Check1.TabIndex = 15
        Me.Check1.Text = "Warning Messages When Press ""Delete"""
        Me.Check1.UseVisualStyleBackColor = True
        '
        'Check0
        '
        Me.Check0.AutoSize = True
        Me.Check0.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check0.ForeColor = System.Drawing.Color.Purple
        Me.Check0.Location = New System.Drawing.Point(32, 197)
        Me.Check0.Name = "Check0"
        Me.Check0.Size = New System.Drawing.Size(256, 18)
        Me.Check0.TabIndex = 14
        Me.Check0.Text = "Warning Messages When Press ""New"""
        Me.Check0.UseVisualStyleBackColor = True
        '
        'Money
        '
        Me.Money.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Money.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Money.FormattingEnabled = True
        Me.Money.Location = New System.Drawing.Point(416, 25)
        Me.Money.Name = "Money"
        Me.Money.Size = New System.Drawing.Size(120, 24)
        Me.Money.TabIndex = 4
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Navy
        Me.Label13.Location = New System.Drawing.Point(292, 29)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(107, 14)
        Me.Label13.TabIndex = 19
        Me.Label13.Text = "Basic Currency : "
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
        Me.TabPage2.Text = "Invoices"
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
        Me.GroupBox3.Text = " POS Options "
        '
        'List3
        '
        Me.List3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.List3.ForeColor = System.Drawing.Color.Crimson
        Me.List3.FormattingEnabled = True
        Me.List3.Items.AddRange(New Object() {"POS Screen Is Always On Top", "Enable Quick Search In POS", "Make POS  ( Products & Groups ) As Buttons", "Change The Date & Daily Serial Number In POS When Payment", "Enable Pay Without Printing", "Enable Change Price In POS", "Enable Change Discount, VAT, Others In POS", "Printing The Second Name Of Product In Bills", "Printing The Cashier Strain", "Draw Rectangles In The POS Bills", "Enable Add Orders Button In POS", "Enable Invoices List Button In POS", "Enable Orders List Button In POS", "Enable Other Payment Button In POS", "Enable Customers List Button In POS", "Do Not Pay & Print Without Amount", "Closing POS Save After Paid"})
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
        Me.GroupBox2.Text = " Billing Options "
        '
        'List2
        '
        Me.List2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.List2.ForeColor = System.Drawing.Color.DarkViolet
        Me.List2.FormattingEnabled = True
        Me.List2.Items.AddRange(New Object() {"Enable Unpaid Invoice Reminders", "Enabled Gifts In The Invoices", "Warning In Case Of Lack Of Product In The Amount Of Invoices", "Installment Method Of Establishing Cheques", "The Formation Of The Cheques In Total Support Under", "Add Expenses To The Account In Purchase Invoices", "Unit Price Included VAT", "Exempt Input & Output Notes From VAT", "Allow User To Exceed The Current Quantity When Selling"})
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
        Me.GroupBox1.Text = " Billing Fields "
        '
        'List1
        '
        Me.List1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.List1.ForeColor = System.Drawing.Color.MediumVioletRed
        Me.List1.FormattingEnabled = True
        Me.List1.Items.AddRange(New Object() {"Show Colors Field", "Show Sizes Field", "Show Barcode Field", "Show Serial Number Field", "Show Discount Field", "Show VAT Field", "Show Production & Expiry", "Show Notes Field"})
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
        Me.TabPage3.Size = New System.Drawing.Size(557, 492)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = " Products "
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
        Me.GroupBox5.Text = " Barcode Scale Settings "
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Navy
        Me.Label17.Location = New System.Drawing.Point(166, 53)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(105, 14)
        Me.Label17.TabIndex = 75
        Me.Label17.Text = "The Number"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Navy
        Me.Label19.Location = New System.Drawing.Point(277, 53)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(105, 14)
        Me.Label19.TabIndex = 74
        Me.Label19.Text = "Field Lenght"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtUsers_ACC_T_BarCode7
        '
        Me.txtUsers_ACC_T_BarCode7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtUsers_ACC_T_BarCode7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode7.FormattingEnabled = True
        Me.txtUsers_ACC_T_BarCode7.Items.AddRange(New Object() {"0", "1", "2", "3"})
        Me.txtUsers_ACC_T_BarCode7.Location = New System.Drawing.Point(388, 146)
        Me.txtUsers_ACC_T_BarCode7.Name = "txtUsers_ACC_T_BarCode7"
        Me.txtUsers_ACC_T_BarCode7.Size = New System.Drawing.Size(105, 24)
        Me.txtUsers_ACC_T_BarCode7.TabIndex = 8
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Navy
        Me.Label11.Location = New System.Drawing.Point(388, 127)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(105, 14)
        Me.Label11.TabIndex = 73
        Me.Label11.Text = "Decimal Point"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label36
        '
        Me.Label36.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.Navy
        Me.Label36.Location = New System.Drawing.Point(166, 98)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(105, 14)
        Me.Label36.TabIndex = 71
        Me.Label36.Text = "Starting From"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label35
        '
        Me.Label35.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.Color.Navy
        Me.Label35.Location = New System.Drawing.Point(277, 98)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(105, 14)
        Me.Label35.TabIndex = 70
        Me.Label35.Text = "Field Lenght"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtUsers_ACC_T_BarCode6
        '
        Me.txtUsers_ACC_T_BarCode6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode6.Location = New System.Drawing.Point(277, 146)
        Me.txtUsers_ACC_T_BarCode6.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode6.Name = "txtUsers_ACC_T_BarCode6"
        Me.txtUsers_ACC_T_BarCode6.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode6.TabIndex = 7
        '
        'txtUsers_ACC_T_BarCode5
        '
        Me.txtUsers_ACC_T_BarCode5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode5.Location = New System.Drawing.Point(166, 146)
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
        Me.Label33.Location = New System.Drawing.Point(19, 150)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(145, 14)
        Me.Label33.TabIndex = 69
        Me.Label33.Text = "Field Weight Or Price : "
        '
        'txtUsers_ACC_T_BarCode4
        '
        Me.txtUsers_ACC_T_BarCode4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode4.Location = New System.Drawing.Point(277, 117)
        Me.txtUsers_ACC_T_BarCode4.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode4.Name = "txtUsers_ACC_T_BarCode4"
        Me.txtUsers_ACC_T_BarCode4.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode4.TabIndex = 5
        '
        'txtUsers_ACC_T_BarCode3
        '
        Me.txtUsers_ACC_T_BarCode3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode3.Location = New System.Drawing.Point(166, 117)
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
        Me.Label32.Location = New System.Drawing.Point(19, 121)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(99, 14)
        Me.Label32.TabIndex = 68
        Me.Label32.Text = "Product Field : "
        '
        'txtUsers_ACC_T_BarCode2
        '
        Me.txtUsers_ACC_T_BarCode2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode2.Location = New System.Drawing.Point(277, 72)
        Me.txtUsers_ACC_T_BarCode2.MaxLength = 9
        Me.txtUsers_ACC_T_BarCode2.Name = "txtUsers_ACC_T_BarCode2"
        Me.txtUsers_ACC_T_BarCode2.Size = New System.Drawing.Size(105, 23)
        Me.txtUsers_ACC_T_BarCode2.TabIndex = 3
        '
        'txtUsers_ACC_T_BarCode1
        '
        Me.txtUsers_ACC_T_BarCode1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_BarCode1.Location = New System.Drawing.Point(166, 72)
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
        Me.Label31.Location = New System.Drawing.Point(19, 76)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(135, 14)
        Me.Label31.TabIndex = 67
        Me.Label31.Text = "Barcode Start Field : "
        '
        'txtUsers_ACC_T_Scale_Type2
        '
        Me.txtUsers_ACC_T_Scale_Type2.AutoSize = True
        Me.txtUsers_ACC_T_Scale_Type2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUsers_ACC_T_Scale_Type2.Location = New System.Drawing.Point(297, 25)
        Me.txtUsers_ACC_T_Scale_Type2.Name = "txtUsers_ACC_T_Scale_Type2"
        Me.txtUsers_ACC_T_Scale_Type2.Size = New System.Drawing.Size(70, 17)
        Me.txtUsers_ACC_T_Scale_Type2.TabIndex = 1
        Me.txtUsers_ACC_T_Scale_Type2.Text = "By Price"
        Me.txtUsers_ACC_T_Scale_Type2.UseVisualStyleBackColor = True
        '
        'txtUsers_ACC_T_Scale_Type1
        '
        Me.txtUsers_ACC_T_Scale_Type1.AutoSize = True
        Me.txtUsers_ACC_T_Scale_Type1.Checked = True
        Me.txtUsers_ACC_T_Scale_Type1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUsers_ACC_T_Scale_Type1.Location = New System.Drawing.Point(183, 25)
        Me.txtUsers_ACC_T_Scale_Type1.Name = "txtUsers_ACC_T_Scale_Type1"
        Me.txtUsers_ACC_T_Scale_Type1.Size = New System.Drawing.Size(82, 17)
        Me.txtUsers_ACC_T_Scale_Type1.TabIndex = 0
        Me.txtUsers_ACC_T_Scale_Type1.TabStop = True
        Me.txtUsers_ACC_T_Scale_Type1.Text = "By Weight"
        Me.txtUsers_ACC_T_Scale_Type1.UseVisualStyleBackColor = True
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.Color.Navy
        Me.Label34.Location = New System.Drawing.Point(19, 25)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(136, 14)
        Me.Label34.TabIndex = 60
        Me.Label34.Text = "Scale Barcode Type : "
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
        Me.Label24.Location = New System.Drawing.Point(25, 300)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(109, 16)
        Me.Label24.TabIndex = 58
        Me.Label24.Text = "Photos Folder : "
        '
        'CmdEdit
        '
        Me.CmdEdit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CmdEdit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdEdit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdEdit.Image = CType(resources.GetObject("CmdEdit.Image"), System.Drawing.Image)
        Me.CmdEdit.Location = New System.Drawing.Point(439, 446)
        Me.CmdEdit.Name = "CmdEdit"
        Me.CmdEdit.Size = New System.Drawing.Size(95, 27)
        Me.CmdEdit.TabIndex = 12
        Me.CmdEdit.Text = "&Browse"
        Me.CmdEdit.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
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
        Me.Label3.Location = New System.Drawing.Point(25, 380)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(194, 16)
        Me.Label3.TabIndex = 55
        Me.Label3.Text = "The Previous Database File : "
        '
        'CmdEdit1
        '
        Me.CmdEdit1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CmdEdit1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdEdit1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdEdit1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdEdit1.Image = CType(resources.GetObject("CmdEdit1.Image"), System.Drawing.Image)
        Me.CmdEdit1.Location = New System.Drawing.Point(439, 366)
        Me.CmdEdit1.Name = "CmdEdit1"
        Me.CmdEdit1.Size = New System.Drawing.Size(95, 27)
        Me.CmdEdit1.TabIndex = 8
        Me.CmdEdit1.Text = "&Browse"
        Me.CmdEdit1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.CmdEdit1.UseVisualStyleBackColor = True
        '
        'Check9
        '
        Me.Check9.AutoSize = True
        Me.Check9.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check9.ForeColor = System.Drawing.Color.Purple
        Me.Check9.Location = New System.Drawing.Point(32, 33)
        Me.Check9.Name = "Check9"
        Me.Check9.Size = New System.Drawing.Size(310, 18)
        Me.Check9.TabIndex = 0
        Me.Check9.Text = "Show Units In Products Table and Movements"
        Me.Check9.UseVisualStyleBackColor = True
        '
        'Check11
        '
        Me.Check11.AutoSize = True
        Me.Check11.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check11.ForeColor = System.Drawing.Color.Purple
        Me.Check11.Location = New System.Drawing.Point(32, 57)
        Me.Check11.Name = "Check11"
        Me.Check11.Size = New System.Drawing.Size(397, 18)
        Me.Check11.TabIndex = 1
        Me.Check11.Text = "Products Units Are Linked Accordance With Conversion Rate"
        Me.Check11.UseVisualStyleBackColor = True
        '
        'Check34
        '
        Me.Check34.AutoSize = True
        Me.Check34.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check34.ForeColor = System.Drawing.Color.Purple
        Me.Check34.Location = New System.Drawing.Point(32, 81)
        Me.Check34.Name = "Check34"
        Me.Check34.Size = New System.Drawing.Size(306, 18)
        Me.Check34.TabIndex = 2
        Me.Check34.Text = "Show Special Invoices In Products Movement"
        Me.Check34.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.Transparent
        Me.TabPage4.Controls.Add(Me.Name3)
        Me.TabPage4.Controls.Add(Me.Code3)
        Me.TabPage4.Controls.Add(Me.Label28)
        Me.TabPage4.Controls.Add(Me.Name12)
        Me.TabPage4.Controls.Add(Me.Name10)
        Me.TabPage4.Controls.Add(Me.Name9)
        Me.TabPage4.Controls.Add(Me.Name8)
        Me.TabPage4.Controls.Add(Me.Name7)
        Me.TabPage4.Controls.Add(Me.Name2)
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
        Me.TabPage4.Controls.Add(Me.Code2)
        Me.TabPage4.Controls.Add(Me.Label14)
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
        Me.TabPage4.Text = "Accounts"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Name3
        '
        Me.Name3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name3.Location = New System.Drawing.Point(284, 451)
        Me.Name3.MaxLength = 50
        Me.Name3.Name = "Name3"
        Me.Name3.Size = New System.Drawing.Size(253, 23)
        Me.Name3.TabIndex = 25
        '
        'Code3
        '
        Me.Code3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code3.Location = New System.Drawing.Point(172, 451)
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
        Me.Label28.Location = New System.Drawing.Point(12, 455)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(132, 14)
        Me.Label28.TabIndex = 93
        Me.Label28.Text = "Cash Customer AC : "
        '
        'Name12
        '
        Me.Name12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name12.Location = New System.Drawing.Point(284, 416)
        Me.Name12.MaxLength = 50
        Me.Name12.Name = "Name12"
        Me.Name12.Size = New System.Drawing.Size(253, 23)
        Me.Name12.TabIndex = 23
        '
        'Name10
        '
        Me.Name10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name10.Location = New System.Drawing.Point(284, 381)
        Me.Name10.MaxLength = 50
        Me.Name10.Name = "Name10"
        Me.Name10.Size = New System.Drawing.Size(253, 23)
        Me.Name10.TabIndex = 21
        '
        'Name9
        '
        Me.Name9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name9.Location = New System.Drawing.Point(284, 346)
        Me.Name9.MaxLength = 50
        Me.Name9.Name = "Name9"
        Me.Name9.Size = New System.Drawing.Size(253, 23)
        Me.Name9.TabIndex = 19
        '
        'Name8
        '
        Me.Name8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name8.Location = New System.Drawing.Point(284, 311)
        Me.Name8.MaxLength = 50
        Me.Name8.Name = "Name8"
        Me.Name8.Size = New System.Drawing.Size(253, 23)
        Me.Name8.TabIndex = 17
        '
        'Name7
        '
        Me.Name7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name7.Location = New System.Drawing.Point(284, 276)
        Me.Name7.MaxLength = 50
        Me.Name7.Name = "Name7"
        Me.Name7.Size = New System.Drawing.Size(253, 23)
        Me.Name7.TabIndex = 15
        '
        'Name2
        '
        Me.Name2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name2.Location = New System.Drawing.Point(284, 241)
        Me.Name2.MaxLength = 50
        Me.Name2.Name = "Name2"
        Me.Name2.Size = New System.Drawing.Size(253, 23)
        Me.Name2.TabIndex = 13
        '
        'Name14
        '
        Me.Name14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name14.Location = New System.Drawing.Point(284, 171)
        Me.Name14.MaxLength = 50
        Me.Name14.Name = "Name14"
        Me.Name14.Size = New System.Drawing.Size(253, 23)
        Me.Name14.TabIndex = 9
        '
        'Name4
        '
        Me.Name4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name4.Location = New System.Drawing.Point(284, 136)
        Me.Name4.MaxLength = 50
        Me.Name4.Name = "Name4"
        Me.Name4.Size = New System.Drawing.Size(253, 23)
        Me.Name4.TabIndex = 7
        '
        'Text06
        '
        Me.Text06.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text06.Location = New System.Drawing.Point(284, 66)
        Me.Text06.MaxLength = 50
        Me.Text06.Name = "Text06"
        Me.Text06.Size = New System.Drawing.Size(253, 23)
        Me.Text06.TabIndex = 3
        '
        'Name11
        '
        Me.Name11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name11.Location = New System.Drawing.Point(284, 101)
        Me.Name11.MaxLength = 50
        Me.Name11.Name = "Name11"
        Me.Name11.Size = New System.Drawing.Size(253, 23)
        Me.Name11.TabIndex = 5
        '
        'Name13
        '
        Me.Name13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name13.Location = New System.Drawing.Point(284, 206)
        Me.Name13.MaxLength = 50
        Me.Name13.Name = "Name13"
        Me.Name13.Size = New System.Drawing.Size(253, 23)
        Me.Name13.TabIndex = 11
        '
        'Name1
        '
        Me.Name1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Name1.Location = New System.Drawing.Point(284, 31)
        Me.Name1.MaxLength = 50
        Me.Name1.Name = "Name1"
        Me.Name1.Size = New System.Drawing.Size(253, 23)
        Me.Name1.TabIndex = 1
        '
        'Text05
        '
        Me.Text05.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text05.Location = New System.Drawing.Point(172, 66)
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
        Me.Label30.Location = New System.Drawing.Point(12, 70)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(104, 14)
        Me.Label30.TabIndex = 84
        Me.Label30.Text = "Bank Account : "
        '
        'Code12
        '
        Me.Code12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code12.Location = New System.Drawing.Point(172, 416)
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
        Me.Label29.Location = New System.Drawing.Point(12, 420)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(98, 14)
        Me.Label29.TabIndex = 81
        Me.Label29.Text = "VAT Account : "
        '
        'Code10
        '
        Me.Code10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code10.Location = New System.Drawing.Point(172, 381)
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
        Me.Label27.Location = New System.Drawing.Point(12, 385)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(156, 14)
        Me.Label27.TabIndex = 78
        Me.Label27.Text = "Products Out Account : "
        '
        'Code9
        '
        Me.Code9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code9.Location = New System.Drawing.Point(172, 346)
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
        Me.Label25.Location = New System.Drawing.Point(12, 350)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(166, 14)
        Me.Label25.TabIndex = 75
        Me.Label25.Text = "Products Entry Account : "
        '
        'Code8
        '
        Me.Code8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code8.Location = New System.Drawing.Point(172, 311)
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
        Me.Label23.Location = New System.Drawing.Point(12, 315)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(158, 14)
        Me.Label23.TabIndex = 72
        Me.Label23.Text = "Returns Sales Account : "
        '
        'Code7
        '
        Me.Code7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code7.Location = New System.Drawing.Point(172, 276)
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
        Me.Label21.Location = New System.Drawing.Point(12, 280)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(127, 14)
        Me.Label21.TabIndex = 69
        Me.Label21.Text = "Sales Of Pruducts : "
        '
        'Code4
        '
        Me.Code4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code4.Location = New System.Drawing.Point(172, 136)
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
        Me.Label16.Location = New System.Drawing.Point(12, 140)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(126, 14)
        Me.Label16.TabIndex = 60
        Me.Label16.Text = "Discount Granted : "
        '
        'Code11
        '
        Me.Code11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code11.Location = New System.Drawing.Point(172, 101)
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
        Me.Label7.Location = New System.Drawing.Point(12, 105)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(126, 14)
        Me.Label7.TabIndex = 57
        Me.Label7.Text = "Cheques Account : "
        '
        'Code13
        '
        Me.Code13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code13.Location = New System.Drawing.Point(172, 206)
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
        Me.Label6.Location = New System.Drawing.Point(12, 210)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(139, 14)
        Me.Label6.TabIndex = 54
        Me.Label6.Text = "Customers Account : "
        '
        'Code2
        '
        Me.Code2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code2.Location = New System.Drawing.Point(172, 241)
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
        Me.Label14.Location = New System.Drawing.Point(12, 245)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(130, 14)
        Me.Label14.TabIndex = 51
        Me.Label14.Text = "Suppliers Account : "
        '
        'Code14
        '
        Me.Code14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code14.Location = New System.Drawing.Point(172, 171)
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
        Me.Label10.Location = New System.Drawing.Point(12, 175)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(119, 14)
        Me.Label10.TabIndex = 46
        Me.Label10.Text = "Earned Discount : "
        '
        'Code1
        '
        Me.Code1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Code1.Location = New System.Drawing.Point(172, 31)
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
        Me.Label9.Location = New System.Drawing.Point(12, 35)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(130, 14)
        Me.Label9.TabIndex = 45
        Me.Label9.Text = "Cash Box Account : "
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Check5)
        Me.TabPage5.Controls.Add(Me.GroupBox4)
        Me.TabPage5.Controls.Add(Me.Title3)
        Me.TabPage5.Controls.Add(Me.Check28)
        Me.TabPage5.Controls.Add(Me.Title2)
        Me.TabPage5.Controls.Add(Me.Title1)
        Me.TabPage5.Controls.Add(Me.Label5)
        Me.TabPage5.Controls.Add(Me.Check29)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(557, 492)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Printing"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Check5
        '
        Me.Check5.AutoSize = True
        Me.Check5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check5.ForeColor = System.Drawing.Color.Purple
        Me.Check5.Location = New System.Drawing.Point(51, 118)
        Me.Check5.Name = "Check5"
        Me.Check5.Size = New System.Drawing.Size(252, 18)
        Me.Check5.TabIndex = 2
        Me.Check5.Text = "Add VAT To Price When Print Invoice"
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
        Me.GroupBox4.TabIndex = 52
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = " Email Informations "
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.ForeColor = System.Drawing.Color.Navy
        Me.Label47.Location = New System.Drawing.Point(125, 133)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(69, 14)
        Me.Label47.TabIndex = 55
        Me.Label47.Text = "Send By : "
        '
        'Option2
        '
        Me.Option2.AutoSize = True
        Me.Option2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option2.Location = New System.Drawing.Point(311, 133)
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
        Me.Option1.Location = New System.Drawing.Point(219, 133)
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
        Me.Label46.Location = New System.Drawing.Point(279, 37)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(247, 22)
        Me.Label46.TabIndex = 52
        Me.Label46.Text = "@gmail.com"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUsers_ACC_T_ToEmail
        '
        Me.txtUsers_ACC_T_ToEmail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_ToEmail.Location = New System.Drawing.Point(128, 93)
        Me.txtUsers_ACC_T_ToEmail.MaxLength = 255
        Me.txtUsers_ACC_T_ToEmail.Name = "txtUsers_ACC_T_ToEmail"
        Me.txtUsers_ACC_T_ToEmail.Size = New System.Drawing.Size(398, 23)
        Me.txtUsers_ACC_T_ToEmail.TabIndex = 2
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.ForeColor = System.Drawing.Color.Navy
        Me.Label45.Location = New System.Drawing.Point(13, 97)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(69, 14)
        Me.Label45.TabIndex = 51
        Me.Label45.Text = "Email To : "
        '
        'txtUsers_ACC_T_FromPassword
        '
        Me.txtUsers_ACC_T_FromPassword.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_FromPassword.Location = New System.Drawing.Point(128, 64)
        Me.txtUsers_ACC_T_FromPassword.MaxLength = 255
        Me.txtUsers_ACC_T_FromPassword.Name = "txtUsers_ACC_T_FromPassword"
        Me.txtUsers_ACC_T_FromPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUsers_ACC_T_FromPassword.Size = New System.Drawing.Size(398, 23)
        Me.txtUsers_ACC_T_FromPassword.TabIndex = 1
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.Color.Navy
        Me.Label44.Location = New System.Drawing.Point(13, 68)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(113, 14)
        Me.Label44.TabIndex = 49
        Me.Label44.Text = "Email Password : "
        '
        'txtUsers_ACC_T_FromEmail
        '
        Me.txtUsers_ACC_T_FromEmail.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_FromEmail.Location = New System.Drawing.Point(128, 35)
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
        Me.Label43.Location = New System.Drawing.Point(15, 39)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(84, 14)
        Me.Label43.TabIndex = 47
        Me.Label43.Text = "From Email : "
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
        'Check28
        '
        Me.Check28.AutoSize = True
        Me.Check28.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check28.ForeColor = System.Drawing.Color.Purple
        Me.Check28.Location = New System.Drawing.Point(51, 70)
        Me.Check28.Name = "Check28"
        Me.Check28.Size = New System.Drawing.Size(270, 18)
        Me.Check28.TabIndex = 0
        Me.Check28.Text = "Enable Printing Page Header In Reports"
        Me.Check28.UseVisualStyleBackColor = True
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
        Me.Label5.Location = New System.Drawing.Point(27, 179)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 16)
        Me.Label5.TabIndex = 50
        Me.Label5.Text = "Page Header : "
        '
        'Check29
        '
        Me.Check29.AutoSize = True
        Me.Check29.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Check29.ForeColor = System.Drawing.Color.Purple
        Me.Check29.Location = New System.Drawing.Point(51, 94)
        Me.Check29.Name = "Check29"
        Me.Check29.Size = New System.Drawing.Size(314, 18)
        Me.Check29.TabIndex = 1
        Me.Check29.Text = "Enable Direct Printing Without Need To Display"
        Me.Check29.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Footer4)
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Footer3)
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Footer2)
        Me.TabPage7.Controls.Add(Me.Text02)
        Me.TabPage7.Controls.Add(Me.Label20)
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Footer1)
        Me.TabPage7.Controls.Add(Me.ACC_T_Users_Footer0)
        Me.TabPage7.Controls.Add(Me.Text01)
        Me.TabPage7.Controls.Add(Me.Label12)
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
        Me.TabPage7.Text = "POS Bills"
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
        'Text02
        '
        Me.Text02.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Text02.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text02.FormattingEnabled = True
        Me.Text02.Items.AddRange(New Object() {"1", "2", "3", "4", "5"})
        Me.Text02.Location = New System.Drawing.Point(131, 68)
        Me.Text02.Name = "Text02"
        Me.Text02.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text02.Size = New System.Drawing.Size(405, 24)
        Me.Text02.TabIndex = 5
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Navy
        Me.Label20.Location = New System.Drawing.Point(27, 72)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(101, 14)
        Me.Label20.TabIndex = 57
        Me.Label20.Text = "No. Of Copies : "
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
        'ACC_T_Users_Footer0
        '
        Me.ACC_T_Users_Footer0.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACC_T_Users_Footer0.Location = New System.Drawing.Point(25, 325)
        Me.ACC_T_Users_Footer0.MaxLength = 255
        Me.ACC_T_Users_Footer0.Name = "ACC_T_Users_Footer0"
        Me.ACC_T_Users_Footer0.Size = New System.Drawing.Size(511, 23)
        Me.ACC_T_Users_Footer0.TabIndex = 11
        '
        'Text01
        '
        Me.Text01.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text01.FormattingEnabled = True
        Me.Text01.Location = New System.Drawing.Point(131, 38)
        Me.Text01.Name = "Text01"
        Me.Text01.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text01.Size = New System.Drawing.Size(405, 24)
        Me.Text01.TabIndex = 4
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Navy
        Me.Label12.Location = New System.Drawing.Point(27, 42)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(82, 14)
        Me.Label12.TabIndex = 44
        Me.Label12.Text = "Bill Printer : "
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.ForeColor = System.Drawing.Color.Navy
        Me.Label50.Location = New System.Drawing.Point(27, 303)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(99, 16)
        Me.Label50.TabIndex = 96
        Me.Label50.Text = "Footer Report"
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
        Me.Label49.Location = New System.Drawing.Point(27, 137)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(104, 16)
        Me.Label49.TabIndex = 95
        Me.Label49.Text = "Header Report"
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
        Me.TabPage8.Text = "Pole Display"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'txtUsers_ACC_T_Currency
        '
        Me.txtUsers_ACC_T_Currency.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_Currency.Location = New System.Drawing.Point(443, 354)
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
        Me.Label56.Location = New System.Drawing.Point(367, 358)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(73, 14)
        Me.Label56.TabIndex = 82
        Me.Label56.Text = "Currency : "
        '
        'txtUsers_ACC_T_ChangeText
        '
        Me.txtUsers_ACC_T_ChangeText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_ChangeText.Location = New System.Drawing.Point(160, 295)
        Me.txtUsers_ACC_T_ChangeText.MaxLength = 255
        Me.txtUsers_ACC_T_ChangeText.Name = "txtUsers_ACC_T_ChangeText"
        Me.txtUsers_ACC_T_ChangeText.Size = New System.Drawing.Size(373, 23)
        Me.txtUsers_ACC_T_ChangeText.TabIndex = 6
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.ForeColor = System.Drawing.Color.Navy
        Me.Label55.Location = New System.Drawing.Point(29, 299)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(96, 14)
        Me.Label55.TabIndex = 81
        Me.Label55.Text = "Change Text : "
        '
        'txtUsers_ACC_T_TotalText
        '
        Me.txtUsers_ACC_T_TotalText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_TotalText.Location = New System.Drawing.Point(160, 256)
        Me.txtUsers_ACC_T_TotalText.MaxLength = 255
        Me.txtUsers_ACC_T_TotalText.Name = "txtUsers_ACC_T_TotalText"
        Me.txtUsers_ACC_T_TotalText.Size = New System.Drawing.Size(373, 23)
        Me.txtUsers_ACC_T_TotalText.TabIndex = 5
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.ForeColor = System.Drawing.Color.Navy
        Me.Label54.Location = New System.Drawing.Point(29, 260)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(81, 14)
        Me.Label54.TabIndex = 80
        Me.Label54.Text = "Total Text : "
        '
        'txtUsers_ACC_T_AmountDueText
        '
        Me.txtUsers_ACC_T_AmountDueText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_AmountDueText.Location = New System.Drawing.Point(160, 217)
        Me.txtUsers_ACC_T_AmountDueText.MaxLength = 255
        Me.txtUsers_ACC_T_AmountDueText.Name = "txtUsers_ACC_T_AmountDueText"
        Me.txtUsers_ACC_T_AmountDueText.Size = New System.Drawing.Size(373, 23)
        Me.txtUsers_ACC_T_AmountDueText.TabIndex = 4
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.ForeColor = System.Drawing.Color.Navy
        Me.Label53.Location = New System.Drawing.Point(29, 221)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(128, 14)
        Me.Label53.TabIndex = 79
        Me.Label53.Text = "Amount Due Text : "
        '
        'txtUsers_ACC_T_WelcomeText
        '
        Me.txtUsers_ACC_T_WelcomeText.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_WelcomeText.Location = New System.Drawing.Point(160, 178)
        Me.txtUsers_ACC_T_WelcomeText.MaxLength = 255
        Me.txtUsers_ACC_T_WelcomeText.Name = "txtUsers_ACC_T_WelcomeText"
        Me.txtUsers_ACC_T_WelcomeText.Size = New System.Drawing.Size(373, 23)
        Me.txtUsers_ACC_T_WelcomeText.TabIndex = 3
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.ForeColor = System.Drawing.Color.Navy
        Me.Label52.Location = New System.Drawing.Point(29, 182)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(104, 14)
        Me.Label52.TabIndex = 78
        Me.Label52.Text = "Welcome Text : "
        '
        'txtUsers_ACC_T_ComPort
        '
        Me.txtUsers_ACC_T_ComPort.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_ComPort.Location = New System.Drawing.Point(139, 110)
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
        Me.Label48.Location = New System.Drawing.Point(29, 114)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(107, 14)
        Me.Label48.TabIndex = 77
        Me.Label48.Text = "Pole Com Port : "
        '
        'txtUsers_ACC_T_MaxChar
        '
        Me.txtUsers_ACC_T_MaxChar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtUsers_ACC_T_MaxChar.Location = New System.Drawing.Point(443, 110)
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
        Me.Label51.Location = New System.Drawing.Point(303, 114)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(137, 14)
        Me.Label51.TabIndex = 76
        Me.Label51.Text = "Characters Per Line : "
        '
        'txtUsers_ACC_T_Pole
        '
        Me.txtUsers_ACC_T_Pole.AutoSize = True
        Me.txtUsers_ACC_T_Pole.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUsers_ACC_T_Pole.ForeColor = System.Drawing.Color.Purple
        Me.txtUsers_ACC_T_Pole.Location = New System.Drawing.Point(48, 55)
        Me.txtUsers_ACC_T_Pole.Name = "txtUsers_ACC_T_Pole"
        Me.txtUsers_ACC_T_Pole.Size = New System.Drawing.Size(143, 18)
        Me.txtUsers_ACC_T_Pole.TabIndex = 0
        Me.txtUsers_ACC_T_Pole.Text = "Enable Pole Display"
        Me.txtUsers_ACC_T_Pole.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Location = New System.Drawing.Point(554, 538)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(149, 28)
        Me.Button1.TabIndex = 18
        Me.Button1.Text = "Add From Other User"
        Me.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button1.UseVisualStyleBackColor = True
        '
        'FrmCNE1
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
        Me.Name = "FrmCNE1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Public Constants ..."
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
