Partial Class FrmANA6
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmANA6))
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.Stock = New System.Windows.Forms.ComboBox
        Me.CmdExit = New System.Windows.Forms.Button
        Me.CmdSave = New System.Windows.Forms.Button
        Me.CmdNew = New System.Windows.Forms.Button
        Me.DG3 = New System.Windows.Forms.DataGridView
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Option4 = New System.Windows.Forms.RadioButton
        Me.Option3 = New System.Windows.Forms.RadioButton
        Me.Option2 = New System.Windows.Forms.RadioButton
        Me.Option1 = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.CmdPrint = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.PurF12 = New System.Windows.Forms.TextBox
        Me.FNum1 = New System.Windows.Forms.TextBox
        Me.PurF11 = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Label87 = New System.Windows.Forms.Label
        Me.GCode = New System.Windows.Forms.TextBox
        Me.Label86 = New System.Windows.Forms.Label
        Me.Label85 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.LColor = New System.Windows.Forms.Label
        Me.Cmd_Del = New System.Windows.Forms.Button
        Me.Cmd_Photo = New System.Windows.Forms.Button
        Me.SP = New System.Windows.Forms.CheckBox
        Me.Picx1 = New System.Windows.Forms.PictureBox
        Me.VAT = New System.Windows.Forms.TextBox
        Me.Label59 = New System.Windows.Forms.Label
        Me.NH = New System.Windows.Forms.TextBox
        Me.Label58 = New System.Windows.Forms.Label
        Me.NumHigh = New System.Windows.Forms.TextBox
        Me.Label57 = New System.Windows.Forms.Label
        Me.NumLow = New System.Windows.Forms.TextBox
        Me.Label56 = New System.Windows.Forms.Label
        Me.SMoney = New System.Windows.Forms.ComboBox
        Me.Label55 = New System.Windows.Forms.Label
        Me.NoTK = New System.Windows.Forms.ComboBox
        Me.Label54 = New System.Windows.Forms.Label
        Me.NoPec = New System.Windows.Forms.ComboBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Origin = New System.Windows.Forms.ComboBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.SColor = New System.Windows.Forms.ComboBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Maker = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Place = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Source = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Mensure = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.SGroup = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Quality = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.NameE = New System.Windows.Forms.TextBox
        Me.NameA = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.SCode = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Note = New System.Windows.Forms.ComboBox
        Me.Label38 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.CmdXls1 = New System.Windows.Forms.Button
        Me.Text2 = New System.Windows.Forms.TextBox
        Me.ACombo2 = New System.Windows.Forms.ComboBox
        Me.Gather = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TypeG2 = New System.Windows.Forms.ComboBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.TypeG1 = New System.Windows.Forms.ComboBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.NumT = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.NameG = New System.Windows.Forms.TextBox
        Me.Gift = New System.Windows.Forms.TextBox
        Me.CodeG = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.CmdBar2 = New System.Windows.Forms.Button
        Me.CmdBar1 = New System.Windows.Forms.Button
        Me.DefType2 = New System.Windows.Forms.RadioButton
        Me.DefType1 = New System.Windows.Forms.RadioButton
        Me.Type2 = New System.Windows.Forms.ComboBox
        Me.Serial2 = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Type1 = New System.Windows.Forms.ComboBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.Serial1 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.NumType = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.DG2 = New System.Windows.Forms.DataGridView
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.ASale2 = New System.Windows.Forms.TextBox
        Me.Label51 = New System.Windows.Forms.Label
        Me.WSale2 = New System.Windows.Forms.TextBox
        Me.Label52 = New System.Windows.Forms.Label
        Me.OSale2 = New System.Windows.Forms.TextBox
        Me.LSale2 = New System.Windows.Forms.TextBox
        Me.Label53 = New System.Windows.Forms.Label
        Me.Label60 = New System.Windows.Forms.Label
        Me.Pur16 = New System.Windows.Forms.TextBox
        Me.Label61 = New System.Windows.Forms.Label
        Me.Pur15 = New System.Windows.Forms.TextBox
        Me.Label62 = New System.Windows.Forms.Label
        Me.Pur14 = New System.Windows.Forms.TextBox
        Me.Label63 = New System.Windows.Forms.Label
        Me.Pur13 = New System.Windows.Forms.TextBox
        Me.Pur11 = New System.Windows.Forms.TextBox
        Me.Pur12 = New System.Windows.Forms.TextBox
        Me.Label64 = New System.Windows.Forms.Label
        Me.Label65 = New System.Windows.Forms.Label
        Me.Label66 = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.Sale16 = New System.Windows.Forms.TextBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.Sale15 = New System.Windows.Forms.TextBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.Sale14 = New System.Windows.Forms.TextBox
        Me.Label36 = New System.Windows.Forms.Label
        Me.Sale13 = New System.Windows.Forms.TextBox
        Me.Sale11 = New System.Windows.Forms.TextBox
        Me.Sale12 = New System.Windows.Forms.TextBox
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.ASale1 = New System.Windows.Forms.TextBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.WSale1 = New System.Windows.Forms.TextBox
        Me.Label48 = New System.Windows.Forms.Label
        Me.OSale1 = New System.Windows.Forms.TextBox
        Me.LSale1 = New System.Windows.Forms.TextBox
        Me.Label49 = New System.Windows.Forms.Label
        Me.Label50 = New System.Windows.Forms.Label
        Me.Pur06 = New System.Windows.Forms.TextBox
        Me.Label41 = New System.Windows.Forms.Label
        Me.Pur05 = New System.Windows.Forms.TextBox
        Me.Label42 = New System.Windows.Forms.Label
        Me.Pur04 = New System.Windows.Forms.TextBox
        Me.Label43 = New System.Windows.Forms.Label
        Me.Pur03 = New System.Windows.Forms.TextBox
        Me.Pur01 = New System.Windows.Forms.TextBox
        Me.Pur02 = New System.Windows.Forms.TextBox
        Me.Label44 = New System.Windows.Forms.Label
        Me.Label45 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Sale06 = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.Sale05 = New System.Windows.Forms.TextBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.Sale04 = New System.Windows.Forms.TextBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.Sale03 = New System.Windows.Forms.TextBox
        Me.Sale01 = New System.Windows.Forms.TextBox
        Me.Sale02 = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.Label84 = New System.Windows.Forms.Label
        Me.Label83 = New System.Windows.Forms.Label
        Me.Label82 = New System.Windows.Forms.Label
        Me.Label81 = New System.Windows.Forms.Label
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.SolRet = New System.Windows.Forms.Label
        Me.Label80 = New System.Windows.Forms.Label
        Me.Label79 = New System.Windows.Forms.Label
        Me.CHK = New System.Windows.Forms.CheckBox
        Me.Rased2 = New System.Windows.Forms.TextBox
        Me.Label78 = New System.Windows.Forms.Label
        Me.Rased1 = New System.Windows.Forms.TextBox
        Me.Label77 = New System.Windows.Forms.Label
        Me.NumNow1 = New System.Windows.Forms.TextBox
        Me.NumIn1 = New System.Windows.Forms.TextBox
        Me.NumOut1 = New System.Windows.Forms.TextBox
        Me.Label74 = New System.Windows.Forms.Label
        Me.Label75 = New System.Windows.Forms.Label
        Me.Label76 = New System.Windows.Forms.Label
        Me.NumNow2 = New System.Windows.Forms.TextBox
        Me.NumIn2 = New System.Windows.Forms.TextBox
        Me.NumOut2 = New System.Windows.Forms.TextBox
        Me.Label71 = New System.Windows.Forms.Label
        Me.Label72 = New System.Windows.Forms.Label
        Me.Label73 = New System.Windows.Forms.Label
        Me.Label70 = New System.Windows.Forms.Label
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.PurF22 = New System.Windows.Forms.TextBox
        Me.FNum2 = New System.Windows.Forms.TextBox
        Me.PurF21 = New System.Windows.Forms.TextBox
        Me.Label67 = New System.Windows.Forms.Label
        Me.Label68 = New System.Windows.Forms.Label
        Me.Label69 = New System.Windows.Forms.Label
        Me.DG1 = New System.Windows.Forms.DataGridView
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.Text4 = New System.Windows.Forms.TextBox
        Me.ACombo4 = New System.Windows.Forms.ComboBox
        Me.DG4 = New System.Windows.Forms.DataGridView
        Me.CmdMove = New System.Windows.Forms.Button
        Me.CmdPrice = New System.Windows.Forms.Button
        Me.CmdBarCode = New System.Windows.Forms.Button
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.MoveLast = New System.Windows.Forms.Button
        Me.MoveNext = New System.Windows.Forms.Button
        Me.SFindText = New System.Windows.Forms.TextBox
        Me.MovePrevious = New System.Windows.Forms.Button
        Me.MoveFirst = New System.Windows.Forms.Button
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.DG3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.Picx1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.DG2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.DG1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        CType(Me.DG4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Stock
        '
        Me.Stock.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.Stock.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.Stock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Stock.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.Stock.FormattingEnabled = True
        Me.Stock.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Stock.Location = New System.Drawing.Point(575, 19)
        Me.Stock.MaxLength = 50
        Me.Stock.Name = "Stock"
        Me.Stock.Size = New System.Drawing.Size(132, 24)
        Me.Stock.Sorted = True
        Me.Stock.TabIndex = 0
        '
        'CmdExit
        '
        Me.CmdExit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdExit.Image = CType(resources.GetObject("CmdExit.Image"), System.Drawing.Image)
        Me.CmdExit.Location = New System.Drawing.Point(12, 474)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.Size = New System.Drawing.Size(100, 28)
        Me.CmdExit.TabIndex = 7
        Me.CmdExit.Text = "إغلاق"
        Me.CmdExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdExit.UseVisualStyleBackColor = True
        '
        'CmdSave
        '
        Me.CmdSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdSave.Image = CType(resources.GetObject("CmdSave.Image"), System.Drawing.Image)
        Me.CmdSave.Location = New System.Drawing.Point(551, 474)
        Me.CmdSave.Name = "CmdSave"
        Me.CmdSave.Size = New System.Drawing.Size(100, 28)
        Me.CmdSave.TabIndex = 3
        Me.CmdSave.Text = "حفظ"
        Me.CmdSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdSave.UseVisualStyleBackColor = True
        '
        'CmdNew
        '
        Me.CmdNew.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdNew.Image = CType(resources.GetObject("CmdNew.Image"), System.Drawing.Image)
        Me.CmdNew.Location = New System.Drawing.Point(657, 474)
        Me.CmdNew.Name = "CmdNew"
        Me.CmdNew.Size = New System.Drawing.Size(100, 28)
        Me.CmdNew.TabIndex = 2
        Me.CmdNew.Text = "جديد"
        Me.CmdNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdNew.UseVisualStyleBackColor = True
        '
        'DG3
        '
        Me.DG3.AllowUserToAddRows = False
        Me.DG3.AllowUserToDeleteRows = False
        Me.DG3.AllowUserToOrderColumns = True
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG3.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle12
        Me.DG3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle25.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle25.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle25.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle25.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle25.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle25.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle25
        Me.DG3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle26.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle26.Font = New System.Drawing.Font("Tahoma", 9.0!)
        DataGridViewCellStyle26.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle26.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle26.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle26.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG3.DefaultCellStyle = DataGridViewCellStyle26
        Me.DG3.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DG3.Location = New System.Drawing.Point(11, 68)
        Me.DG3.MultiSelect = False
        Me.DG3.Name = "DG3"
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle27.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle27.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle27.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle27.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle27.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG3.RowHeadersDefaultCellStyle = DataGridViewCellStyle27
        Me.DG3.RowHeadersWidth = 100
        Me.DG3.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DG3.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG3.RowTemplate.Height = 35
        Me.DG3.RowTemplate.ReadOnly = True
        Me.DG3.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG3.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DG3.Size = New System.Drawing.Size(822, 351)
        Me.DG3.StandardTab = True
        Me.DG3.TabIndex = 1
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Option4)
        Me.GroupBox3.Controls.Add(Me.Option3)
        Me.GroupBox3.Controls.Add(Me.Option2)
        Me.GroupBox3.Controls.Add(Me.Option1)
        Me.GroupBox3.Controls.Add(Me.Stock)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.MediumVioletRed
        Me.GroupBox3.Location = New System.Drawing.Point(11, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(822, 56)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        '
        'Option4
        '
        Me.Option4.AutoSize = True
        Me.Option4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Option4.Location = New System.Drawing.Point(19, 21)
        Me.Option4.Name = "Option4"
        Me.Option4.Size = New System.Drawing.Size(117, 20)
        Me.Option4.TabIndex = 4
        Me.Option4.Text = "الكمية المتبقية"
        Me.Option4.UseVisualStyleBackColor = True
        '
        'Option3
        '
        Me.Option3.AutoSize = True
        Me.Option3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Option3.Location = New System.Drawing.Point(156, 21)
        Me.Option3.Name = "Option3"
        Me.Option3.Size = New System.Drawing.Size(129, 20)
        Me.Option3.TabIndex = 3
        Me.Option3.Text = "الكمية المصروفة"
        Me.Option3.UseVisualStyleBackColor = True
        '
        'Option2
        '
        Me.Option2.AutoSize = True
        Me.Option2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Option2.Location = New System.Drawing.Point(302, 21)
        Me.Option2.Name = "Option2"
        Me.Option2.Size = New System.Drawing.Size(114, 20)
        Me.Option2.TabIndex = 2
        Me.Option2.Text = "الكمية الموردة"
        Me.Option2.UseVisualStyleBackColor = True
        '
        'Option1
        '
        Me.Option1.AutoSize = True
        Me.Option1.Checked = True
        Me.Option1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Option1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Option1.Location = New System.Drawing.Point(433, 21)
        Me.Option1.Name = "Option1"
        Me.Option1.Size = New System.Drawing.Size(117, 20)
        Me.Option1.TabIndex = 1
        Me.Option1.TabStop = True
        Me.Option1.Text = "كمية أول المدة"
        Me.Option1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Navy
        Me.Label2.Location = New System.Drawing.Point(710, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 14)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "إسم المستودع : "
        '
        'CmdPrint
        '
        Me.CmdPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdPrint.Image = CType(resources.GetObject("CmdPrint.Image"), System.Drawing.Image)
        Me.CmdPrint.Location = New System.Drawing.Point(763, 474)
        Me.CmdPrint.Name = "CmdPrint"
        Me.CmdPrint.Size = New System.Drawing.Size(100, 28)
        Me.CmdPrint.TabIndex = 1
        Me.CmdPrint.Text = "طباعة"
        Me.CmdPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdPrint.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PurF12)
        Me.GroupBox2.Controls.Add(Me.FNum1)
        Me.GroupBox2.Controls.Add(Me.PurF11)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Green
        Me.GroupBox2.Location = New System.Drawing.Point(612, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(221, 116)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " الوحدة (1) "
        '
        'PurF12
        '
        Me.PurF12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.PurF12.Location = New System.Drawing.Point(11, 79)
        Me.PurF12.MaxLength = 12
        Me.PurF12.Name = "PurF12"
        Me.PurF12.Size = New System.Drawing.Size(112, 23)
        Me.PurF12.TabIndex = 2
        '
        'FNum1
        '
        Me.FNum1.BackColor = System.Drawing.SystemColors.Control
        Me.FNum1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.FNum1.Location = New System.Drawing.Point(11, 19)
        Me.FNum1.MaxLength = 12
        Me.FNum1.Name = "FNum1"
        Me.FNum1.ReadOnly = True
        Me.FNum1.Size = New System.Drawing.Size(112, 23)
        Me.FNum1.TabIndex = 0
        Me.FNum1.TabStop = False
        '
        'PurF11
        '
        Me.PurF11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.PurF11.Location = New System.Drawing.Point(11, 49)
        Me.PurF11.MaxLength = 12
        Me.PurF11.Name = "PurF11"
        Me.PurF11.Size = New System.Drawing.Size(112, 23)
        Me.PurF11.TabIndex = 1
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Navy
        Me.Label14.Location = New System.Drawing.Point(126, 83)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(90, 14)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "سعر الكلفــة : "
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Navy
        Me.Label13.Location = New System.Drawing.Point(126, 53)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(89, 14)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "سعر الشـراء : "
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Navy
        Me.Label11.Location = New System.Drawing.Point(126, 23)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(91, 14)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "أول المــــــدة : "
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Location = New System.Drawing.Point(11, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.RightToLeftLayout = True
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(852, 455)
        Me.TabControl1.TabIndex = 0
        Me.TabControl1.TabStop = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label87)
        Me.TabPage1.Controls.Add(Me.GCode)
        Me.TabPage1.Controls.Add(Me.Label86)
        Me.TabPage1.Controls.Add(Me.Label85)
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Controls.Add(Me.LColor)
        Me.TabPage1.Controls.Add(Me.Cmd_Del)
        Me.TabPage1.Controls.Add(Me.Cmd_Photo)
        Me.TabPage1.Controls.Add(Me.SP)
        Me.TabPage1.Controls.Add(Me.Picx1)
        Me.TabPage1.Controls.Add(Me.VAT)
        Me.TabPage1.Controls.Add(Me.Label59)
        Me.TabPage1.Controls.Add(Me.NH)
        Me.TabPage1.Controls.Add(Me.Label58)
        Me.TabPage1.Controls.Add(Me.NumHigh)
        Me.TabPage1.Controls.Add(Me.Label57)
        Me.TabPage1.Controls.Add(Me.NumLow)
        Me.TabPage1.Controls.Add(Me.Label56)
        Me.TabPage1.Controls.Add(Me.SMoney)
        Me.TabPage1.Controls.Add(Me.Label55)
        Me.TabPage1.Controls.Add(Me.NoTK)
        Me.TabPage1.Controls.Add(Me.Label54)
        Me.TabPage1.Controls.Add(Me.NoPec)
        Me.TabPage1.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.Origin)
        Me.TabPage1.Controls.Add(Me.Label16)
        Me.TabPage1.Controls.Add(Me.SColor)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Maker)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Place)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.Source)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Mensure)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.SGroup)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Quality)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.NameE)
        Me.TabPage1.Controls.Add(Me.NameA)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.SCode)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Note)
        Me.TabPage1.Controls.Add(Me.Label38)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(844, 429)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = " معلومات أساسية "
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label87
        '
        Me.Label87.AutoSize = True
        Me.Label87.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label87.ForeColor = System.Drawing.Color.Purple
        Me.Label87.Location = New System.Drawing.Point(11, 387)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(22, 14)
        Me.Label87.TabIndex = 108
        Me.Label87.Text = "كغ"
        '
        'GCode
        '
        Me.GCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.GCode.Location = New System.Drawing.Point(36, 383)
        Me.GCode.MaxLength = 10
        Me.GCode.Name = "GCode"
        Me.GCode.Size = New System.Drawing.Size(60, 23)
        Me.GCode.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.GCode, "الوزن بحسب الوحدة الكبيرة")
        '
        'Label86
        '
        Me.Label86.AutoSize = True
        Me.Label86.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label86.ForeColor = System.Drawing.Color.Navy
        Me.Label86.Location = New System.Drawing.Point(99, 387)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(49, 14)
        Me.Label86.TabIndex = 107
        Me.Label86.Text = "الوزن : "
        Me.ToolTip1.SetToolTip(Me.Label86, "الوزن بحسب الوحدة الكبيرة")
        '
        'Label85
        '
        Me.Label85.AutoSize = True
        Me.Label85.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label85.ForeColor = System.Drawing.Color.Purple
        Me.Label85.Location = New System.Drawing.Point(331, 354)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(21, 14)
        Me.Label85.TabIndex = 105
        Me.Label85.Text = "%"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Purple
        Me.Label17.Location = New System.Drawing.Point(331, 321)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(21, 14)
        Me.Label17.TabIndex = 104
        Me.Label17.Text = "%"
        '
        'LColor
        '
        Me.LColor.BackColor = System.Drawing.Color.White
        Me.LColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LColor.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LColor.ForeColor = System.Drawing.Color.DarkGreen
        Me.LColor.Location = New System.Drawing.Point(102, 325)
        Me.LColor.Name = "LColor"
        Me.LColor.Size = New System.Drawing.Size(122, 25)
        Me.LColor.TabIndex = 103
        Me.LColor.Text = "لون مفتاح المادة"
        Me.LColor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cmd_Del
        '
        Me.Cmd_Del.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd_Del.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_Del.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_Del.Location = New System.Drawing.Point(26, 271)
        Me.Cmd_Del.Name = "Cmd_Del"
        Me.Cmd_Del.Size = New System.Drawing.Size(128, 27)
        Me.Cmd_Del.TabIndex = 96
        Me.Cmd_Del.Text = "حذف الصورة"
        Me.Cmd_Del.UseVisualStyleBackColor = True
        '
        'Cmd_Photo
        '
        Me.Cmd_Photo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Cmd_Photo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_Photo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_Photo.Location = New System.Drawing.Point(177, 271)
        Me.Cmd_Photo.Name = "Cmd_Photo"
        Me.Cmd_Photo.Size = New System.Drawing.Size(128, 27)
        Me.Cmd_Photo.TabIndex = 95
        Me.Cmd_Photo.Text = "إضافة صورة جديدة"
        Me.Cmd_Photo.UseVisualStyleBackColor = True
        '
        'SP
        '
        Me.SP.AutoSize = True
        Me.SP.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SP.ForeColor = System.Drawing.Color.Purple
        Me.SP.Location = New System.Drawing.Point(335, 29)
        Me.SP.Name = "SP"
        Me.SP.Size = New System.Drawing.Size(94, 20)
        Me.SP.TabIndex = 94
        Me.SP.TabStop = False
        Me.SP.Text = "غير متوفرة"
        Me.SP.UseVisualStyleBackColor = True
        '
        'Picx1
        '
        Me.Picx1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Picx1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Picx1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picx1.Location = New System.Drawing.Point(11, 13)
        Me.Picx1.Name = "Picx1"
        Me.Picx1.Size = New System.Drawing.Size(309, 252)
        Me.Picx1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Picx1.TabIndex = 93
        Me.Picx1.TabStop = False
        Me.Picx1.WaitOnLoad = True
        '
        'VAT
        '
        Me.VAT.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.VAT.Location = New System.Drawing.Point(353, 350)
        Me.VAT.MaxLength = 8
        Me.VAT.Name = "VAT"
        Me.VAT.Size = New System.Drawing.Size(94, 23)
        Me.VAT.TabIndex = 18
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.ForeColor = System.Drawing.Color.Navy
        Me.Label59.Location = New System.Drawing.Point(450, 354)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(108, 14)
        Me.Label59.TabIndex = 92
        Me.Label59.Text = "ضريبة المبيعـات : "
        '
        'NH
        '
        Me.NH.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NH.Location = New System.Drawing.Point(353, 317)
        Me.NH.MaxLength = 8
        Me.NH.Name = "NH"
        Me.NH.Size = New System.Drawing.Size(94, 23)
        Me.NH.TabIndex = 17
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label58.ForeColor = System.Drawing.Color.Navy
        Me.Label58.Location = New System.Drawing.Point(450, 321)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(109, 14)
        Me.Label58.TabIndex = 90
        Me.Label58.Text = "نسبة الحســـــم : "
        '
        'NumHigh
        '
        Me.NumHigh.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NumHigh.Location = New System.Drawing.Point(331, 284)
        Me.NumHigh.MaxLength = 8
        Me.NumHigh.Name = "NumHigh"
        Me.NumHigh.Size = New System.Drawing.Size(116, 23)
        Me.NumHigh.TabIndex = 16
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label57.ForeColor = System.Drawing.Color.Navy
        Me.Label57.Location = New System.Drawing.Point(450, 288)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(109, 14)
        Me.Label57.TabIndex = 88
        Me.Label57.Text = "الحد الأعلــــــــى : "
        '
        'NumLow
        '
        Me.NumLow.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NumLow.Location = New System.Drawing.Point(331, 251)
        Me.NumLow.MaxLength = 8
        Me.NumLow.Name = "NumLow"
        Me.NumLow.Size = New System.Drawing.Size(116, 23)
        Me.NumLow.TabIndex = 15
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.ForeColor = System.Drawing.Color.Navy
        Me.Label56.Location = New System.Drawing.Point(450, 255)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(110, 14)
        Me.Label56.TabIndex = 86
        Me.Label56.Text = "الحد الأدنـــــــــى : "
        '
        'SMoney
        '
        Me.SMoney.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SMoney.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SMoney.FormattingEnabled = True
        Me.SMoney.Location = New System.Drawing.Point(331, 218)
        Me.SMoney.Name = "SMoney"
        Me.SMoney.Size = New System.Drawing.Size(116, 24)
        Me.SMoney.TabIndex = 14
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.ForeColor = System.Drawing.Color.Navy
        Me.Label55.Location = New System.Drawing.Point(450, 222)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(109, 14)
        Me.Label55.TabIndex = 84
        Me.Label55.Text = "العملة المعتمدة : "
        '
        'NoTK
        '
        Me.NoTK.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NoTK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NoTK.FormattingEnabled = True
        Me.NoTK.Items.AddRange(New Object() {"آخر سعر تكلفة", "أعلى سعر تكلفة", "وسطي التكلفة", "أدنى سعر تكلفة", "سعر تكلفة ثابت"})
        Me.NoTK.Location = New System.Drawing.Point(331, 185)
        Me.NoTK.Name = "NoTK"
        Me.NoTK.Size = New System.Drawing.Size(116, 24)
        Me.NoTK.TabIndex = 13
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.ForeColor = System.Drawing.Color.Navy
        Me.Label54.Location = New System.Drawing.Point(450, 189)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(109, 14)
        Me.Label54.TabIndex = 82
        Me.Label54.Text = "طريقة التســعير : "
        '
        'NoPec
        '
        Me.NoPec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NoPec.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NoPec.FormattingEnabled = True
        Me.NoPec.Items.AddRange(New Object() {"مخزنية", "لامخزنية"})
        Me.NoPec.Location = New System.Drawing.Point(331, 152)
        Me.NoPec.Name = "NoPec"
        Me.NoPec.Size = New System.Drawing.Size(116, 24)
        Me.NoPec.TabIndex = 12
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Navy
        Me.Label18.Location = New System.Drawing.Point(450, 156)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(109, 14)
        Me.Label18.TabIndex = 80
        Me.Label18.Text = "نوع المـــــــــــادة : "
        '
        'Origin
        '
        Me.Origin.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Origin.FormattingEnabled = True
        Me.Origin.Location = New System.Drawing.Point(582, 350)
        Me.Origin.MaxLength = 50
        Me.Origin.Name = "Origin"
        Me.Origin.Size = New System.Drawing.Size(169, 24)
        Me.Origin.Sorted = True
        Me.Origin.TabIndex = 10
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Navy
        Me.Label16.Location = New System.Drawing.Point(754, 354)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(84, 14)
        Me.Label16.TabIndex = 75
        Me.Label16.Text = "بلد المنشــأ : "
        '
        'SColor
        '
        Me.SColor.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SColor.FormattingEnabled = True
        Me.SColor.Location = New System.Drawing.Point(582, 317)
        Me.SColor.MaxLength = 50
        Me.SColor.Name = "SColor"
        Me.SColor.Size = New System.Drawing.Size(169, 24)
        Me.SColor.Sorted = True
        Me.SColor.TabIndex = 9
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Navy
        Me.Label15.Location = New System.Drawing.Point(754, 319)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(84, 14)
        Me.Label15.TabIndex = 73
        Me.Label15.Text = "اللــــــــــــون : "
        '
        'Maker
        '
        Me.Maker.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Maker.FormattingEnabled = True
        Me.Maker.Location = New System.Drawing.Point(582, 284)
        Me.Maker.MaxLength = 50
        Me.Maker.Name = "Maker"
        Me.Maker.Size = New System.Drawing.Size(169, 24)
        Me.Maker.Sorted = True
        Me.Maker.TabIndex = 8
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Navy
        Me.Label12.Location = New System.Drawing.Point(754, 288)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(85, 14)
        Me.Label12.TabIndex = 71
        Me.Label12.Text = "الصــــــــــانع : "
        '
        'Place
        '
        Me.Place.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Place.FormattingEnabled = True
        Me.Place.Location = New System.Drawing.Point(582, 251)
        Me.Place.MaxLength = 50
        Me.Place.Name = "Place"
        Me.Place.Size = New System.Drawing.Size(169, 24)
        Me.Place.Sorted = True
        Me.Place.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Navy
        Me.Label8.Location = New System.Drawing.Point(754, 253)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(83, 14)
        Me.Label8.TabIndex = 69
        Me.Label8.Text = "التواجــــــــد : "
        '
        'Source
        '
        Me.Source.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Source.FormattingEnabled = True
        Me.Source.Location = New System.Drawing.Point(582, 218)
        Me.Source.MaxLength = 50
        Me.Source.Name = "Source"
        Me.Source.Size = New System.Drawing.Size(169, 24)
        Me.Source.Sorted = True
        Me.Source.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Navy
        Me.Label7.Location = New System.Drawing.Point(754, 222)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 14)
        Me.Label7.TabIndex = 67
        Me.Label7.Text = "المصــــــــدر : "
        '
        'Mensure
        '
        Me.Mensure.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Mensure.FormattingEnabled = True
        Me.Mensure.Location = New System.Drawing.Point(582, 185)
        Me.Mensure.MaxLength = 50
        Me.Mensure.Name = "Mensure"
        Me.Mensure.Size = New System.Drawing.Size(169, 24)
        Me.Mensure.Sorted = True
        Me.Mensure.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Navy
        Me.Label6.Location = New System.Drawing.Point(754, 189)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 14)
        Me.Label6.TabIndex = 65
        Me.Label6.Text = "القيــــــــاس : "
        '
        'SGroup
        '
        Me.SGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SGroup.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SGroup.FormattingEnabled = True
        Me.SGroup.Location = New System.Drawing.Point(582, 152)
        Me.SGroup.MaxLength = 50
        Me.SGroup.Name = "SGroup"
        Me.SGroup.Size = New System.Drawing.Size(169, 24)
        Me.SGroup.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Navy
        Me.Label5.Location = New System.Drawing.Point(754, 156)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 14)
        Me.Label5.TabIndex = 63
        Me.Label5.Text = "المجمـــوعة : "
        '
        'Quality
        '
        Me.Quality.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Quality.Location = New System.Drawing.Point(331, 120)
        Me.Quality.MaxLength = 80
        Me.Quality.Name = "Quality"
        Me.Quality.Size = New System.Drawing.Size(420, 23)
        Me.Quality.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Location = New System.Drawing.Point(754, 124)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 14)
        Me.Label4.TabIndex = 62
        Me.Label4.Text = "المواصــفات : "
        '
        'NameE
        '
        Me.NameE.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NameE.Location = New System.Drawing.Point(331, 88)
        Me.NameE.MaxLength = 50
        Me.NameE.Name = "NameE"
        Me.NameE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NameE.Size = New System.Drawing.Size(420, 23)
        Me.NameE.TabIndex = 2
        '
        'NameA
        '
        Me.NameA.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NameA.Location = New System.Drawing.Point(331, 59)
        Me.NameA.MaxLength = 50
        Me.NameA.Name = "NameA"
        Me.NameA.Size = New System.Drawing.Size(420, 23)
        Me.NameA.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.Location = New System.Drawing.Point(754, 77)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 14)
        Me.Label3.TabIndex = 59
        Me.Label3.Text = "إسم المـادة : "
        '
        'SCode
        '
        Me.SCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SCode.Location = New System.Drawing.Point(582, 27)
        Me.SCode.MaxLength = 20
        Me.SCode.Name = "SCode"
        Me.SCode.Size = New System.Drawing.Size(169, 23)
        Me.SCode.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(754, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 14)
        Me.Label1.TabIndex = 57
        Me.Label1.Text = "رمــز المـادة : "
        '
        'Note
        '
        Me.Note.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Note.FormattingEnabled = True
        Me.Note.Location = New System.Drawing.Point(154, 383)
        Me.Note.MaxLength = 255
        Me.Note.Name = "Note"
        Me.Note.Size = New System.Drawing.Size(597, 24)
        Me.Note.Sorted = True
        Me.Note.TabIndex = 19
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.ForeColor = System.Drawing.Color.Navy
        Me.Label38.Location = New System.Drawing.Point(754, 387)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(84, 14)
        Me.Label38.TabIndex = 54
        Me.Label38.Text = "ملاحظـــــات : "
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.CmdXls1)
        Me.TabPage2.Controls.Add(Me.Text2)
        Me.TabPage2.Controls.Add(Me.ACombo2)
        Me.TabPage2.Controls.Add(Me.Gather)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.DG2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(844, 429)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = " الوحدات والعروض "
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'CmdXls1
        '
        Me.CmdXls1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdXls1.Image = CType(resources.GetObject("CmdXls1.Image"), System.Drawing.Image)
        Me.CmdXls1.Location = New System.Drawing.Point(11, 178)
        Me.CmdXls1.Name = "CmdXls1"
        Me.CmdXls1.Size = New System.Drawing.Size(41, 28)
        Me.CmdXls1.TabIndex = 14
        Me.CmdXls1.UseVisualStyleBackColor = True
        '
        'Text2
        '
        Me.Text2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text2.Location = New System.Drawing.Point(714, 246)
        Me.Text2.MaxLength = 50
        Me.Text2.Name = "Text2"
        Me.Text2.Size = New System.Drawing.Size(110, 22)
        Me.Text2.TabIndex = 5
        Me.Text2.Visible = False
        '
        'ACombo2
        '
        Me.ACombo2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ACombo2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ACombo2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACombo2.FormattingEnabled = True
        Me.ACombo2.Location = New System.Drawing.Point(714, 218)
        Me.ACombo2.Name = "ACombo2"
        Me.ACombo2.Size = New System.Drawing.Size(110, 22)
        Me.ACombo2.TabIndex = 4
        Me.ACombo2.Visible = False
        '
        'Gather
        '
        Me.Gather.AutoSize = True
        Me.Gather.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Gather.ForeColor = System.Drawing.Color.Purple
        Me.Gather.Location = New System.Drawing.Point(725, 182)
        Me.Gather.Name = "Gather"
        Me.Gather.Size = New System.Drawing.Size(108, 20)
        Me.Gather.TabIndex = 2
        Me.Gather.Text = "مادة تجميعية"
        Me.Gather.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TypeG2)
        Me.GroupBox1.Controls.Add(Me.Label27)
        Me.GroupBox1.Controls.Add(Me.TypeG1)
        Me.GroupBox1.Controls.Add(Me.Label26)
        Me.GroupBox1.Controls.Add(Me.NumT)
        Me.GroupBox1.Controls.Add(Me.Label25)
        Me.GroupBox1.Controls.Add(Me.NameG)
        Me.GroupBox1.Controls.Add(Me.Gift)
        Me.GroupBox1.Controls.Add(Me.CodeG)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.Label22)
        Me.GroupBox1.Controls.Add(Me.Label23)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(11, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(516, 170)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'TypeG2
        '
        Me.TypeG2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeG2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.TypeG2.FormattingEnabled = True
        Me.TypeG2.Location = New System.Drawing.Point(11, 119)
        Me.TypeG2.MaxLength = 10
        Me.TypeG2.Name = "TypeG2"
        Me.TypeG2.Size = New System.Drawing.Size(83, 24)
        Me.TypeG2.Sorted = True
        Me.TypeG2.TabIndex = 5
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.Navy
        Me.Label27.Location = New System.Drawing.Point(97, 123)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(78, 14)
        Me.Label27.TabIndex = 22
        Me.Label27.Text = "من الوحدة : "
        '
        'TypeG1
        '
        Me.TypeG1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeG1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.TypeG1.FormattingEnabled = True
        Me.TypeG1.Location = New System.Drawing.Point(11, 61)
        Me.TypeG1.MaxLength = 10
        Me.TypeG1.Name = "TypeG1"
        Me.TypeG1.Size = New System.Drawing.Size(83, 24)
        Me.TypeG1.Sorted = True
        Me.TypeG1.TabIndex = 2
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.Navy
        Me.Label26.Location = New System.Drawing.Point(97, 65)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(78, 14)
        Me.Label26.TabIndex = 20
        Me.Label26.Text = "من الوحدة : "
        '
        'NumT
        '
        Me.NumT.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NumT.Location = New System.Drawing.Point(321, 119)
        Me.NumT.MaxLength = 10
        Me.NumT.Name = "NumT"
        Me.NumT.Size = New System.Drawing.Size(112, 23)
        Me.NumT.TabIndex = 4
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.Navy
        Me.Label25.Location = New System.Drawing.Point(436, 123)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(75, 14)
        Me.Label25.TabIndex = 14
        Me.Label25.Text = "لكل مبيــع : "
        '
        'NameG
        '
        Me.NameG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NameG.Location = New System.Drawing.Point(11, 90)
        Me.NameG.MaxLength = 50
        Me.NameG.Name = "NameG"
        Me.NameG.Size = New System.Drawing.Size(422, 23)
        Me.NameG.TabIndex = 3
        '
        'Gift
        '
        Me.Gift.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Gift.Location = New System.Drawing.Point(321, 32)
        Me.Gift.MaxLength = 10
        Me.Gift.Name = "Gift"
        Me.Gift.Size = New System.Drawing.Size(112, 23)
        Me.Gift.TabIndex = 0
        '
        'CodeG
        '
        Me.CodeG.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.CodeG.Location = New System.Drawing.Point(321, 61)
        Me.CodeG.MaxLength = 20
        Me.CodeG.Name = "CodeG"
        Me.CodeG.Size = New System.Drawing.Size(112, 23)
        Me.CodeG.TabIndex = 1
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Navy
        Me.Label20.Location = New System.Drawing.Point(436, 94)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(76, 14)
        Me.Label20.TabIndex = 12
        Me.Label20.Text = "إســـــــمها : "
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.Navy
        Me.Label22.Location = New System.Drawing.Point(436, 65)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(74, 14)
        Me.Label22.TabIndex = 10
        Me.Label22.Text = "من المادة : "
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.Navy
        Me.Label23.Location = New System.Drawing.Point(436, 36)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(76, 14)
        Me.Label23.TabIndex = 6
        Me.Label23.Text = "هدية عـدد : "
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CmdBar2)
        Me.GroupBox4.Controls.Add(Me.CmdBar1)
        Me.GroupBox4.Controls.Add(Me.DefType2)
        Me.GroupBox4.Controls.Add(Me.DefType1)
        Me.GroupBox4.Controls.Add(Me.Type2)
        Me.GroupBox4.Controls.Add(Me.Serial2)
        Me.GroupBox4.Controls.Add(Me.Label21)
        Me.GroupBox4.Controls.Add(Me.Type1)
        Me.GroupBox4.Controls.Add(Me.Label19)
        Me.GroupBox4.Controls.Add(Me.Serial1)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.NumType)
        Me.GroupBox4.Controls.Add(Me.Label24)
        Me.GroupBox4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.Purple
        Me.GroupBox4.Location = New System.Drawing.Point(533, 6)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(300, 170)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        '
        'CmdBar2
        '
        Me.CmdBar2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdBar2.Image = CType(resources.GetObject("CmdBar2.Image"), System.Drawing.Image)
        Me.CmdBar2.Location = New System.Drawing.Point(87, 74)
        Me.CmdBar2.Name = "CmdBar2"
        Me.CmdBar2.Size = New System.Drawing.Size(36, 28)
        Me.CmdBar2.TabIndex = 5
        Me.CmdBar2.UseVisualStyleBackColor = True
        '
        'CmdBar1
        '
        Me.CmdBar1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdBar1.Image = CType(resources.GetObject("CmdBar1.Image"), System.Drawing.Image)
        Me.CmdBar1.Location = New System.Drawing.Point(87, 16)
        Me.CmdBar1.Name = "CmdBar1"
        Me.CmdBar1.Size = New System.Drawing.Size(36, 28)
        Me.CmdBar1.TabIndex = 2
        Me.CmdBar1.UseVisualStyleBackColor = True
        '
        'DefType2
        '
        Me.DefType2.AutoSize = True
        Me.DefType2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DefType2.Location = New System.Drawing.Point(11, 80)
        Me.DefType2.Name = "DefType2"
        Me.DefType2.Size = New System.Drawing.Size(70, 17)
        Me.DefType2.TabIndex = 29
        Me.DefType2.Text = "افتراضية"
        Me.DefType2.UseVisualStyleBackColor = True
        '
        'DefType1
        '
        Me.DefType1.AutoSize = True
        Me.DefType1.Checked = True
        Me.DefType1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DefType1.Location = New System.Drawing.Point(11, 22)
        Me.DefType1.Name = "DefType1"
        Me.DefType1.Size = New System.Drawing.Size(70, 17)
        Me.DefType1.TabIndex = 28
        Me.DefType1.TabStop = True
        Me.DefType1.Text = "افتراضية"
        Me.DefType1.UseVisualStyleBackColor = True
        '
        'Type2
        '
        Me.Type2.DropDownWidth = 66
        Me.Type2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Type2.FormattingEnabled = True
        Me.Type2.Location = New System.Drawing.Point(129, 76)
        Me.Type2.MaxLength = 10
        Me.Type2.Name = "Type2"
        Me.Type2.Size = New System.Drawing.Size(66, 24)
        Me.Type2.Sorted = True
        Me.Type2.TabIndex = 3
        '
        'Serial2
        '
        Me.Serial2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Serial2.Location = New System.Drawing.Point(11, 106)
        Me.Serial2.MaxLength = 30
        Me.Serial2.Name = "Serial2"
        Me.Serial2.Size = New System.Drawing.Size(184, 23)
        Me.Serial2.TabIndex = 4
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Navy
        Me.Label21.Location = New System.Drawing.Point(198, 110)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(96, 14)
        Me.Label21.TabIndex = 25
        Me.Label21.Text = "البـــاركــــــــود : "
        '
        'Type1
        '
        Me.Type1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Type1.FormattingEnabled = True
        Me.Type1.Location = New System.Drawing.Point(129, 18)
        Me.Type1.MaxLength = 10
        Me.Type1.Name = "Type1"
        Me.Type1.Size = New System.Drawing.Size(66, 24)
        Me.Type1.Sorted = True
        Me.Type1.TabIndex = 0
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Navy
        Me.Label19.Location = New System.Drawing.Point(198, 80)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(96, 14)
        Me.Label19.TabIndex = 22
        Me.Label19.Text = "الوحــــــدة (2) : "
        '
        'Serial1
        '
        Me.Serial1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Serial1.Location = New System.Drawing.Point(11, 47)
        Me.Serial1.MaxLength = 30
        Me.Serial1.Name = "Serial1"
        Me.Serial1.Size = New System.Drawing.Size(184, 23)
        Me.Serial1.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Navy
        Me.Label10.Location = New System.Drawing.Point(198, 51)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(96, 14)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "البـــاركــــــــود : "
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Navy
        Me.Label9.Location = New System.Drawing.Point(198, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(96, 14)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "الوحــــــدة (1) : "
        '
        'NumType
        '
        Me.NumType.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NumType.Location = New System.Drawing.Point(129, 135)
        Me.NumType.MaxLength = 8
        Me.NumType.Name = "NumType"
        Me.NumType.Size = New System.Drawing.Size(66, 23)
        Me.NumType.TabIndex = 6
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.Navy
        Me.Label24.Location = New System.Drawing.Point(198, 139)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(96, 14)
        Me.Label24.TabIndex = 24
        Me.Label24.Text = "معدل التحويل : "
        '
        'DG2
        '
        Me.DG2.AllowUserToAddRows = False
        Me.DG2.AllowUserToDeleteRows = False
        Me.DG2.AllowUserToOrderColumns = True
        DataGridViewCellStyle28.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG2.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle28
        Me.DG2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle29.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle29.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle29.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle29.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle29.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle29.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle29
        Me.DG2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle30.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle30.Font = New System.Drawing.Font("Tahoma", 9.0!)
        DataGridViewCellStyle30.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle30.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle30.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle30.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG2.DefaultCellStyle = DataGridViewCellStyle30
        Me.DG2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DG2.EnableHeadersVisualStyles = False
        Me.DG2.Location = New System.Drawing.Point(11, 208)
        Me.DG2.MultiSelect = False
        Me.DG2.Name = "DG2"
        DataGridViewCellStyle31.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle31.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle31.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle31.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle31.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle31.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle31.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG2.RowHeadersDefaultCellStyle = DataGridViewCellStyle31
        Me.DG2.RowHeadersWidth = 50
        Me.DG2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG2.RowTemplate.ReadOnly = True
        Me.DG2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DG2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DG2.Size = New System.Drawing.Size(822, 211)
        Me.DG2.StandardTab = True
        Me.DG2.TabIndex = 3
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox8)
        Me.TabPage3.Controls.Add(Me.GroupBox6)
        Me.TabPage3.Controls.Add(Me.GroupBox7)
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(844, 429)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = " الأسعار "
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.ASale2)
        Me.GroupBox8.Controls.Add(Me.Label51)
        Me.GroupBox8.Controls.Add(Me.WSale2)
        Me.GroupBox8.Controls.Add(Me.Label52)
        Me.GroupBox8.Controls.Add(Me.OSale2)
        Me.GroupBox8.Controls.Add(Me.LSale2)
        Me.GroupBox8.Controls.Add(Me.Label53)
        Me.GroupBox8.Controls.Add(Me.Label60)
        Me.GroupBox8.Controls.Add(Me.Pur16)
        Me.GroupBox8.Controls.Add(Me.Label61)
        Me.GroupBox8.Controls.Add(Me.Pur15)
        Me.GroupBox8.Controls.Add(Me.Label62)
        Me.GroupBox8.Controls.Add(Me.Pur14)
        Me.GroupBox8.Controls.Add(Me.Label63)
        Me.GroupBox8.Controls.Add(Me.Pur13)
        Me.GroupBox8.Controls.Add(Me.Pur11)
        Me.GroupBox8.Controls.Add(Me.Pur12)
        Me.GroupBox8.Controls.Add(Me.Label64)
        Me.GroupBox8.Controls.Add(Me.Label65)
        Me.GroupBox8.Controls.Add(Me.Label66)
        Me.GroupBox8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox8.ForeColor = System.Drawing.Color.Green
        Me.GroupBox8.Location = New System.Drawing.Point(11, 216)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(532, 204)
        Me.GroupBox8.TabIndex = 3
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = " الوحدة (2) "
        '
        'ASale2
        '
        Me.ASale2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ASale2.Location = New System.Drawing.Point(11, 137)
        Me.ASale2.MaxLength = 12
        Me.ASale2.Name = "ASale2"
        Me.ASale2.Size = New System.Drawing.Size(112, 23)
        Me.ASale2.TabIndex = 9
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.ForeColor = System.Drawing.Color.Navy
        Me.Label51.Location = New System.Drawing.Point(126, 141)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(131, 14)
        Me.Label51.TabIndex = 26
        Me.Label51.Text = "وسطي سعر المبيع : "
        '
        'WSale2
        '
        Me.WSale2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.WSale2.Location = New System.Drawing.Point(11, 108)
        Me.WSale2.MaxLength = 12
        Me.WSale2.Name = "WSale2"
        Me.WSale2.Size = New System.Drawing.Size(112, 23)
        Me.WSale2.TabIndex = 8
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.ForeColor = System.Drawing.Color.Navy
        Me.Label52.Location = New System.Drawing.Point(126, 112)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(133, 14)
        Me.Label52.TabIndex = 24
        Me.Label52.Text = "أدنــــــى سعر مبيـــع : "
        '
        'OSale2
        '
        Me.OSale2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.OSale2.Location = New System.Drawing.Point(11, 79)
        Me.OSale2.MaxLength = 12
        Me.OSale2.Name = "OSale2"
        Me.OSale2.Size = New System.Drawing.Size(112, 23)
        Me.OSale2.TabIndex = 7
        '
        'LSale2
        '
        Me.LSale2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.LSale2.Location = New System.Drawing.Point(11, 49)
        Me.LSale2.MaxLength = 12
        Me.LSale2.Name = "LSale2"
        Me.LSale2.Size = New System.Drawing.Size(112, 23)
        Me.LSale2.TabIndex = 6
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.ForeColor = System.Drawing.Color.Navy
        Me.Label53.Location = New System.Drawing.Point(126, 83)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(132, 14)
        Me.Label53.TabIndex = 22
        Me.Label53.Text = "أعلـــــى سعر مبيـــع : "
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label60.ForeColor = System.Drawing.Color.Navy
        Me.Label60.Location = New System.Drawing.Point(126, 53)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(130, 14)
        Me.Label60.TabIndex = 21
        Me.Label60.Text = "آخــــــــر سعر مبيـــع : "
        '
        'Pur16
        '
        Me.Pur16.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur16.Location = New System.Drawing.Point(294, 166)
        Me.Pur16.MaxLength = 12
        Me.Pur16.Name = "Pur16"
        Me.Pur16.Size = New System.Drawing.Size(112, 23)
        Me.Pur16.TabIndex = 5
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label61.ForeColor = System.Drawing.Color.Navy
        Me.Label61.Location = New System.Drawing.Point(409, 170)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(117, 14)
        Me.Label61.TabIndex = 18
        Me.Label61.Text = "ســعر تكلفـة ثابت : "
        '
        'Pur15
        '
        Me.Pur15.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur15.Location = New System.Drawing.Point(294, 137)
        Me.Pur15.MaxLength = 12
        Me.Pur15.Name = "Pur15"
        Me.Pur15.Size = New System.Drawing.Size(112, 23)
        Me.Pur15.TabIndex = 4
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.ForeColor = System.Drawing.Color.Navy
        Me.Label62.Location = New System.Drawing.Point(409, 141)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(118, 14)
        Me.Label62.TabIndex = 16
        Me.Label62.Text = "أدنى سـعر تكلفـة : "
        '
        'Pur14
        '
        Me.Pur14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur14.Location = New System.Drawing.Point(294, 108)
        Me.Pur14.MaxLength = 12
        Me.Pur14.Name = "Pur14"
        Me.Pur14.Size = New System.Drawing.Size(112, 23)
        Me.Pur14.TabIndex = 3
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.ForeColor = System.Drawing.Color.Navy
        Me.Label63.Location = New System.Drawing.Point(409, 112)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(116, 14)
        Me.Label63.TabIndex = 14
        Me.Label63.Text = "وسطــي التكلفـة : "
        '
        'Pur13
        '
        Me.Pur13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur13.Location = New System.Drawing.Point(294, 79)
        Me.Pur13.MaxLength = 12
        Me.Pur13.Name = "Pur13"
        Me.Pur13.Size = New System.Drawing.Size(112, 23)
        Me.Pur13.TabIndex = 2
        '
        'Pur11
        '
        Me.Pur11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur11.Location = New System.Drawing.Point(294, 19)
        Me.Pur11.MaxLength = 12
        Me.Pur11.Name = "Pur11"
        Me.Pur11.Size = New System.Drawing.Size(112, 23)
        Me.Pur11.TabIndex = 0
        '
        'Pur12
        '
        Me.Pur12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur12.Location = New System.Drawing.Point(294, 49)
        Me.Pur12.MaxLength = 12
        Me.Pur12.Name = "Pur12"
        Me.Pur12.Size = New System.Drawing.Size(112, 23)
        Me.Pur12.TabIndex = 1
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label64.ForeColor = System.Drawing.Color.Navy
        Me.Label64.Location = New System.Drawing.Point(409, 83)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(117, 14)
        Me.Label64.TabIndex = 12
        Me.Label64.Text = "أعلى سعر تكلفـة : "
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label65.ForeColor = System.Drawing.Color.Navy
        Me.Label65.Location = New System.Drawing.Point(409, 53)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(118, 14)
        Me.Label65.TabIndex = 10
        Me.Label65.Text = "آخــــر سعر تكلفـة : "
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label66.ForeColor = System.Drawing.Color.Navy
        Me.Label66.Location = New System.Drawing.Point(409, 23)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(118, 14)
        Me.Label66.TabIndex = 6
        Me.Label66.Text = "آخــــر سعر شــراء : "
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Sale16)
        Me.GroupBox6.Controls.Add(Me.Label34)
        Me.GroupBox6.Controls.Add(Me.Sale15)
        Me.GroupBox6.Controls.Add(Me.Label35)
        Me.GroupBox6.Controls.Add(Me.Sale14)
        Me.GroupBox6.Controls.Add(Me.Label36)
        Me.GroupBox6.Controls.Add(Me.Sale13)
        Me.GroupBox6.Controls.Add(Me.Sale11)
        Me.GroupBox6.Controls.Add(Me.Sale12)
        Me.GroupBox6.Controls.Add(Me.Label37)
        Me.GroupBox6.Controls.Add(Me.Label39)
        Me.GroupBox6.Controls.Add(Me.Label40)
        Me.GroupBox6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.Color.Green
        Me.GroupBox6.Location = New System.Drawing.Point(549, 216)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(284, 204)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = " الوحدة (2) "
        '
        'Sale16
        '
        Me.Sale16.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale16.Location = New System.Drawing.Point(12, 166)
        Me.Sale16.MaxLength = 12
        Me.Sale16.Name = "Sale16"
        Me.Sale16.Size = New System.Drawing.Size(112, 23)
        Me.Sale16.TabIndex = 5
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.Color.Navy
        Me.Label34.Location = New System.Drawing.Point(127, 170)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(151, 14)
        Me.Label34.TabIndex = 18
        Me.Label34.Text = "سعر مبيع المســـــتهلك : "
        '
        'Sale15
        '
        Me.Sale15.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale15.Location = New System.Drawing.Point(12, 137)
        Me.Sale15.MaxLength = 12
        Me.Sale15.Name = "Sale15"
        Me.Sale15.Size = New System.Drawing.Size(112, 23)
        Me.Sale15.TabIndex = 4
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.Color.Navy
        Me.Label35.Location = New System.Drawing.Point(127, 141)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(152, 14)
        Me.Label35.TabIndex = 16
        Me.Label35.Text = "سعر مبيع المفـــــــــــرق : "
        '
        'Sale14
        '
        Me.Sale14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale14.Location = New System.Drawing.Point(12, 108)
        Me.Sale14.MaxLength = 12
        Me.Sale14.Name = "Sale14"
        Me.Sale14.Size = New System.Drawing.Size(112, 23)
        Me.Sale14.TabIndex = 3
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.Navy
        Me.Label36.Location = New System.Drawing.Point(127, 112)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(150, 14)
        Me.Label36.TabIndex = 14
        Me.Label36.Text = "سعر مبيع التصــــــــــدير : "
        '
        'Sale13
        '
        Me.Sale13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale13.Location = New System.Drawing.Point(12, 79)
        Me.Sale13.MaxLength = 12
        Me.Sale13.Name = "Sale13"
        Me.Sale13.Size = New System.Drawing.Size(112, 23)
        Me.Sale13.TabIndex = 2
        '
        'Sale11
        '
        Me.Sale11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale11.Location = New System.Drawing.Point(12, 19)
        Me.Sale11.MaxLength = 12
        Me.Sale11.Name = "Sale11"
        Me.Sale11.Size = New System.Drawing.Size(112, 23)
        Me.Sale11.TabIndex = 0
        '
        'Sale12
        '
        Me.Sale12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale12.Location = New System.Drawing.Point(12, 49)
        Me.Sale12.MaxLength = 12
        Me.Sale12.Name = "Sale12"
        Me.Sale12.Size = New System.Drawing.Size(112, 23)
        Me.Sale12.TabIndex = 1
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.ForeColor = System.Drawing.Color.Navy
        Me.Label37.Location = New System.Drawing.Point(127, 83)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(151, 14)
        Me.Label37.TabIndex = 12
        Me.Label37.Text = "سعر مبيع المــــــــــــوزع : "
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.ForeColor = System.Drawing.Color.Navy
        Me.Label39.Location = New System.Drawing.Point(127, 53)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(152, 14)
        Me.Label39.TabIndex = 10
        Me.Label39.Text = "سعر مبيع نصـف الجملة : "
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.ForeColor = System.Drawing.Color.Navy
        Me.Label40.Location = New System.Drawing.Point(127, 23)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(152, 14)
        Me.Label40.TabIndex = 6
        Me.Label40.Text = "سعر مبيع الجمــــــــــــلة : "
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.ASale1)
        Me.GroupBox7.Controls.Add(Me.Label47)
        Me.GroupBox7.Controls.Add(Me.WSale1)
        Me.GroupBox7.Controls.Add(Me.Label48)
        Me.GroupBox7.Controls.Add(Me.OSale1)
        Me.GroupBox7.Controls.Add(Me.LSale1)
        Me.GroupBox7.Controls.Add(Me.Label49)
        Me.GroupBox7.Controls.Add(Me.Label50)
        Me.GroupBox7.Controls.Add(Me.Pur06)
        Me.GroupBox7.Controls.Add(Me.Label41)
        Me.GroupBox7.Controls.Add(Me.Pur05)
        Me.GroupBox7.Controls.Add(Me.Label42)
        Me.GroupBox7.Controls.Add(Me.Pur04)
        Me.GroupBox7.Controls.Add(Me.Label43)
        Me.GroupBox7.Controls.Add(Me.Pur03)
        Me.GroupBox7.Controls.Add(Me.Pur01)
        Me.GroupBox7.Controls.Add(Me.Pur02)
        Me.GroupBox7.Controls.Add(Me.Label44)
        Me.GroupBox7.Controls.Add(Me.Label45)
        Me.GroupBox7.Controls.Add(Me.Label46)
        Me.GroupBox7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.ForeColor = System.Drawing.Color.Green
        Me.GroupBox7.Location = New System.Drawing.Point(11, 6)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(532, 204)
        Me.GroupBox7.TabIndex = 2
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = " الوحدة (1) "
        '
        'ASale1
        '
        Me.ASale1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ASale1.Location = New System.Drawing.Point(11, 137)
        Me.ASale1.MaxLength = 12
        Me.ASale1.Name = "ASale1"
        Me.ASale1.Size = New System.Drawing.Size(112, 23)
        Me.ASale1.TabIndex = 9
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.ForeColor = System.Drawing.Color.Navy
        Me.Label47.Location = New System.Drawing.Point(126, 141)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(131, 14)
        Me.Label47.TabIndex = 26
        Me.Label47.Text = "وسطي سعر المبيع : "
        '
        'WSale1
        '
        Me.WSale1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.WSale1.Location = New System.Drawing.Point(11, 108)
        Me.WSale1.MaxLength = 12
        Me.WSale1.Name = "WSale1"
        Me.WSale1.Size = New System.Drawing.Size(112, 23)
        Me.WSale1.TabIndex = 8
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.ForeColor = System.Drawing.Color.Navy
        Me.Label48.Location = New System.Drawing.Point(126, 112)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(133, 14)
        Me.Label48.TabIndex = 24
        Me.Label48.Text = "أدنــــــى سعر مبيـــع : "
        '
        'OSale1
        '
        Me.OSale1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.OSale1.Location = New System.Drawing.Point(11, 79)
        Me.OSale1.MaxLength = 12
        Me.OSale1.Name = "OSale1"
        Me.OSale1.Size = New System.Drawing.Size(112, 23)
        Me.OSale1.TabIndex = 7
        '
        'LSale1
        '
        Me.LSale1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.LSale1.Location = New System.Drawing.Point(11, 49)
        Me.LSale1.MaxLength = 12
        Me.LSale1.Name = "LSale1"
        Me.LSale1.Size = New System.Drawing.Size(112, 23)
        Me.LSale1.TabIndex = 6
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.ForeColor = System.Drawing.Color.Navy
        Me.Label49.Location = New System.Drawing.Point(126, 83)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(132, 14)
        Me.Label49.TabIndex = 22
        Me.Label49.Text = "أعلـــــى سعر مبيـــع : "
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.ForeColor = System.Drawing.Color.Navy
        Me.Label50.Location = New System.Drawing.Point(126, 53)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(130, 14)
        Me.Label50.TabIndex = 21
        Me.Label50.Text = "آخــــــــر سعر مبيـــع : "
        '
        'Pur06
        '
        Me.Pur06.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur06.Location = New System.Drawing.Point(294, 166)
        Me.Pur06.MaxLength = 12
        Me.Pur06.Name = "Pur06"
        Me.Pur06.Size = New System.Drawing.Size(112, 23)
        Me.Pur06.TabIndex = 5
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.Color.Navy
        Me.Label41.Location = New System.Drawing.Point(409, 170)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(117, 14)
        Me.Label41.TabIndex = 18
        Me.Label41.Text = "ســعر تكلفـة ثابت : "
        '
        'Pur05
        '
        Me.Pur05.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur05.Location = New System.Drawing.Point(294, 137)
        Me.Pur05.MaxLength = 12
        Me.Pur05.Name = "Pur05"
        Me.Pur05.Size = New System.Drawing.Size(112, 23)
        Me.Pur05.TabIndex = 4
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.Color.Navy
        Me.Label42.Location = New System.Drawing.Point(409, 141)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(118, 14)
        Me.Label42.TabIndex = 16
        Me.Label42.Text = "أدنى سـعر تكلفـة : "
        '
        'Pur04
        '
        Me.Pur04.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur04.Location = New System.Drawing.Point(294, 108)
        Me.Pur04.MaxLength = 12
        Me.Pur04.Name = "Pur04"
        Me.Pur04.Size = New System.Drawing.Size(112, 23)
        Me.Pur04.TabIndex = 3
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.Color.Navy
        Me.Label43.Location = New System.Drawing.Point(409, 112)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(116, 14)
        Me.Label43.TabIndex = 14
        Me.Label43.Text = "وسطــي التكلفـة : "
        '
        'Pur03
        '
        Me.Pur03.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur03.Location = New System.Drawing.Point(294, 79)
        Me.Pur03.MaxLength = 12
        Me.Pur03.Name = "Pur03"
        Me.Pur03.Size = New System.Drawing.Size(112, 23)
        Me.Pur03.TabIndex = 2
        '
        'Pur01
        '
        Me.Pur01.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur01.Location = New System.Drawing.Point(294, 19)
        Me.Pur01.MaxLength = 12
        Me.Pur01.Name = "Pur01"
        Me.Pur01.Size = New System.Drawing.Size(112, 23)
        Me.Pur01.TabIndex = 0
        '
        'Pur02
        '
        Me.Pur02.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Pur02.Location = New System.Drawing.Point(294, 49)
        Me.Pur02.MaxLength = 12
        Me.Pur02.Name = "Pur02"
        Me.Pur02.Size = New System.Drawing.Size(112, 23)
        Me.Pur02.TabIndex = 1
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.Color.Navy
        Me.Label44.Location = New System.Drawing.Point(409, 83)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(117, 14)
        Me.Label44.TabIndex = 12
        Me.Label44.Text = "أعلى سعر تكلفـة : "
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.ForeColor = System.Drawing.Color.Navy
        Me.Label45.Location = New System.Drawing.Point(409, 53)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(118, 14)
        Me.Label45.TabIndex = 10
        Me.Label45.Text = "آخــــر سعر تكلفـة : "
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.ForeColor = System.Drawing.Color.Navy
        Me.Label46.Location = New System.Drawing.Point(409, 23)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(118, 14)
        Me.Label46.TabIndex = 6
        Me.Label46.Text = "آخــــر سعر شــراء : "
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Sale06)
        Me.GroupBox5.Controls.Add(Me.Label33)
        Me.GroupBox5.Controls.Add(Me.Sale05)
        Me.GroupBox5.Controls.Add(Me.Label32)
        Me.GroupBox5.Controls.Add(Me.Sale04)
        Me.GroupBox5.Controls.Add(Me.Label31)
        Me.GroupBox5.Controls.Add(Me.Sale03)
        Me.GroupBox5.Controls.Add(Me.Sale01)
        Me.GroupBox5.Controls.Add(Me.Sale02)
        Me.GroupBox5.Controls.Add(Me.Label28)
        Me.GroupBox5.Controls.Add(Me.Label29)
        Me.GroupBox5.Controls.Add(Me.Label30)
        Me.GroupBox5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Green
        Me.GroupBox5.Location = New System.Drawing.Point(549, 6)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(284, 204)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = " الوحدة (1) "
        '
        'Sale06
        '
        Me.Sale06.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale06.Location = New System.Drawing.Point(12, 166)
        Me.Sale06.MaxLength = 12
        Me.Sale06.Name = "Sale06"
        Me.Sale06.Size = New System.Drawing.Size(112, 23)
        Me.Sale06.TabIndex = 5
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.Color.Navy
        Me.Label33.Location = New System.Drawing.Point(127, 170)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(151, 14)
        Me.Label33.TabIndex = 18
        Me.Label33.Text = "سعر مبيع المســـــتهلك : "
        '
        'Sale05
        '
        Me.Sale05.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale05.Location = New System.Drawing.Point(12, 137)
        Me.Sale05.MaxLength = 12
        Me.Sale05.Name = "Sale05"
        Me.Sale05.Size = New System.Drawing.Size(112, 23)
        Me.Sale05.TabIndex = 4
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.Color.Navy
        Me.Label32.Location = New System.Drawing.Point(127, 141)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(152, 14)
        Me.Label32.TabIndex = 16
        Me.Label32.Text = "سعر مبيع المفـــــــــــرق : "
        '
        'Sale04
        '
        Me.Sale04.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale04.Location = New System.Drawing.Point(12, 108)
        Me.Sale04.MaxLength = 12
        Me.Sale04.Name = "Sale04"
        Me.Sale04.Size = New System.Drawing.Size(112, 23)
        Me.Sale04.TabIndex = 3
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.Navy
        Me.Label31.Location = New System.Drawing.Point(127, 112)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(150, 14)
        Me.Label31.TabIndex = 14
        Me.Label31.Text = "سعر مبيع التصــــــــــدير : "
        '
        'Sale03
        '
        Me.Sale03.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale03.Location = New System.Drawing.Point(12, 79)
        Me.Sale03.MaxLength = 12
        Me.Sale03.Name = "Sale03"
        Me.Sale03.Size = New System.Drawing.Size(112, 23)
        Me.Sale03.TabIndex = 2
        '
        'Sale01
        '
        Me.Sale01.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale01.Location = New System.Drawing.Point(12, 19)
        Me.Sale01.MaxLength = 12
        Me.Sale01.Name = "Sale01"
        Me.Sale01.Size = New System.Drawing.Size(112, 23)
        Me.Sale01.TabIndex = 0
        '
        'Sale02
        '
        Me.Sale02.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Sale02.Location = New System.Drawing.Point(12, 49)
        Me.Sale02.MaxLength = 12
        Me.Sale02.Name = "Sale02"
        Me.Sale02.Size = New System.Drawing.Size(112, 23)
        Me.Sale02.TabIndex = 1
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.Color.Navy
        Me.Label28.Location = New System.Drawing.Point(127, 83)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(151, 14)
        Me.Label28.TabIndex = 12
        Me.Label28.Text = "سعر مبيع المــــــــــــوزع : "
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.Navy
        Me.Label29.Location = New System.Drawing.Point(127, 53)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(152, 14)
        Me.Label29.TabIndex = 10
        Me.Label29.Text = "سعر مبيع نصـف الجملة : "
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.Navy
        Me.Label30.Location = New System.Drawing.Point(127, 23)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(152, 14)
        Me.Label30.TabIndex = 6
        Me.Label30.Text = "سعر مبيع الجمــــــــــــلة : "
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label84)
        Me.TabPage4.Controls.Add(Me.Label83)
        Me.TabPage4.Controls.Add(Me.Label82)
        Me.TabPage4.Controls.Add(Me.Label81)
        Me.TabPage4.Controls.Add(Me.GroupBox10)
        Me.TabPage4.Controls.Add(Me.Label70)
        Me.TabPage4.Controls.Add(Me.GroupBox9)
        Me.TabPage4.Controls.Add(Me.GroupBox2)
        Me.TabPage4.Controls.Add(Me.DG1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(844, 429)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = " الكميات "
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Label84
        '
        Me.Label84.BackColor = System.Drawing.Color.White
        Me.Label84.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label84.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label84.ForeColor = System.Drawing.Color.Purple
        Me.Label84.Location = New System.Drawing.Point(11, 249)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(160, 24)
        Me.Label84.TabIndex = 100
        Me.Label84.Text = "الكمية المتبقية"
        Me.Label84.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label83
        '
        Me.Label83.BackColor = System.Drawing.Color.White
        Me.Label83.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label83.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label83.ForeColor = System.Drawing.Color.Purple
        Me.Label83.Location = New System.Drawing.Point(172, 249)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(160, 24)
        Me.Label83.TabIndex = 99
        Me.Label83.Text = "الكمية المصروفة"
        Me.Label83.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label82
        '
        Me.Label82.BackColor = System.Drawing.Color.White
        Me.Label82.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label82.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label82.ForeColor = System.Drawing.Color.Purple
        Me.Label82.Location = New System.Drawing.Point(333, 249)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(160, 24)
        Me.Label82.TabIndex = 98
        Me.Label82.Text = "الكمية الموردة"
        Me.Label82.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label81
        '
        Me.Label81.BackColor = System.Drawing.Color.White
        Me.Label81.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label81.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label81.ForeColor = System.Drawing.Color.Purple
        Me.Label81.Location = New System.Drawing.Point(494, 249)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(160, 24)
        Me.Label81.TabIndex = 97
        Me.Label81.Text = "كمية أول المدة"
        Me.Label81.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.SolRet)
        Me.GroupBox10.Controls.Add(Me.Label80)
        Me.GroupBox10.Controls.Add(Me.Label79)
        Me.GroupBox10.Controls.Add(Me.CHK)
        Me.GroupBox10.Controls.Add(Me.Rased2)
        Me.GroupBox10.Controls.Add(Me.Label78)
        Me.GroupBox10.Controls.Add(Me.Rased1)
        Me.GroupBox10.Controls.Add(Me.Label77)
        Me.GroupBox10.Controls.Add(Me.NumNow1)
        Me.GroupBox10.Controls.Add(Me.NumIn1)
        Me.GroupBox10.Controls.Add(Me.NumOut1)
        Me.GroupBox10.Controls.Add(Me.Label74)
        Me.GroupBox10.Controls.Add(Me.Label75)
        Me.GroupBox10.Controls.Add(Me.Label76)
        Me.GroupBox10.Controls.Add(Me.NumNow2)
        Me.GroupBox10.Controls.Add(Me.NumIn2)
        Me.GroupBox10.Controls.Add(Me.NumOut2)
        Me.GroupBox10.Controls.Add(Me.Label71)
        Me.GroupBox10.Controls.Add(Me.Label72)
        Me.GroupBox10.Controls.Add(Me.Label73)
        Me.GroupBox10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox10.ForeColor = System.Drawing.Color.Green
        Me.GroupBox10.Location = New System.Drawing.Point(11, 6)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(595, 238)
        Me.GroupBox10.TabIndex = 2
        Me.GroupBox10.TabStop = False
        '
        'SolRet
        '
        Me.SolRet.BackColor = System.Drawing.Color.White
        Me.SolRet.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SolRet.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SolRet.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SolRet.Location = New System.Drawing.Point(50, 195)
        Me.SolRet.Name = "SolRet"
        Me.SolRet.Size = New System.Drawing.Size(494, 32)
        Me.SolRet.TabIndex = 98
        Me.SolRet.Text = "ربح المادة"
        Me.SolRet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label80
        '
        Me.Label80.BackColor = System.Drawing.Color.White
        Me.Label80.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label80.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label80.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label80.Location = New System.Drawing.Point(42, 23)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(135, 36)
        Me.Label80.TabIndex = 97
        Me.Label80.Text = "الوحدة (2)"
        Me.Label80.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label79
        '
        Me.Label79.BackColor = System.Drawing.Color.White
        Me.Label79.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label79.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label79.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label79.Location = New System.Drawing.Point(410, 23)
        Me.Label79.Name = "Label79"
        Me.Label79.Size = New System.Drawing.Size(135, 36)
        Me.Label79.TabIndex = 96
        Me.Label79.Text = "الوحدة (1)"
        Me.Label79.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CHK
        '
        Me.CHK.Appearance = System.Windows.Forms.Appearance.Button
        Me.CHK.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CHK.ForeColor = System.Drawing.Color.Purple
        Me.CHK.Location = New System.Drawing.Point(229, 20)
        Me.CHK.Name = "CHK"
        Me.CHK.Size = New System.Drawing.Size(134, 39)
        Me.CHK.TabIndex = 95
        Me.CHK.TabStop = False
        Me.CHK.Text = "مرحلة فقط"
        Me.CHK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CHK.UseVisualStyleBackColor = True
        '
        'Rased2
        '
        Me.Rased2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Rased2.Location = New System.Drawing.Point(11, 165)
        Me.Rased2.MaxLength = 12
        Me.Rased2.Name = "Rased2"
        Me.Rased2.ReadOnly = True
        Me.Rased2.Size = New System.Drawing.Size(112, 23)
        Me.Rased2.TabIndex = 7
        Me.Rased2.TabStop = False
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label78.ForeColor = System.Drawing.Color.Navy
        Me.Label78.Location = New System.Drawing.Point(126, 169)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(115, 14)
        Me.Label78.TabIndex = 22
        Me.Label78.Text = "رصــيد الإخــــــراج : "
        '
        'Rased1
        '
        Me.Rased1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Rased1.Location = New System.Drawing.Point(357, 165)
        Me.Rased1.MaxLength = 12
        Me.Rased1.Name = "Rased1"
        Me.Rased1.ReadOnly = True
        Me.Rased1.Size = New System.Drawing.Size(112, 23)
        Me.Rased1.TabIndex = 3
        Me.Rased1.TabStop = False
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label77.ForeColor = System.Drawing.Color.Navy
        Me.Label77.Location = New System.Drawing.Point(472, 169)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(117, 14)
        Me.Label77.TabIndex = 20
        Me.Label77.Text = "رصيــد الإدخــــــال : "
        '
        'NumNow1
        '
        Me.NumNow1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NumNow1.Location = New System.Drawing.Point(357, 136)
        Me.NumNow1.MaxLength = 12
        Me.NumNow1.Name = "NumNow1"
        Me.NumNow1.ReadOnly = True
        Me.NumNow1.Size = New System.Drawing.Size(112, 23)
        Me.NumNow1.TabIndex = 2
        Me.NumNow1.TabStop = False
        '
        'NumIn1
        '
        Me.NumIn1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NumIn1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumIn1.Location = New System.Drawing.Point(357, 76)
        Me.NumIn1.MaxLength = 12
        Me.NumIn1.Name = "NumIn1"
        Me.NumIn1.ReadOnly = True
        Me.NumIn1.Size = New System.Drawing.Size(112, 23)
        Me.NumIn1.TabIndex = 0
        Me.NumIn1.TabStop = False
        '
        'NumOut1
        '
        Me.NumOut1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NumOut1.Location = New System.Drawing.Point(357, 106)
        Me.NumOut1.MaxLength = 12
        Me.NumOut1.Name = "NumOut1"
        Me.NumOut1.ReadOnly = True
        Me.NumOut1.Size = New System.Drawing.Size(112, 23)
        Me.NumOut1.TabIndex = 1
        Me.NumOut1.TabStop = False
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label74.ForeColor = System.Drawing.Color.Navy
        Me.Label74.Location = New System.Drawing.Point(472, 140)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(117, 14)
        Me.Label74.TabIndex = 18
        Me.Label74.Text = "الكمية المتبقيــــة : "
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label75.ForeColor = System.Drawing.Color.Navy
        Me.Label75.Location = New System.Drawing.Point(472, 110)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(118, 14)
        Me.Label75.TabIndex = 17
        Me.Label75.Text = "الكمية المصـروفة : "
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label76.ForeColor = System.Drawing.Color.Navy
        Me.Label76.Location = New System.Drawing.Point(472, 80)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(117, 14)
        Me.Label76.TabIndex = 16
        Me.Label76.Text = "الكمية المـــــوردة : "
        '
        'NumNow2
        '
        Me.NumNow2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NumNow2.Location = New System.Drawing.Point(11, 136)
        Me.NumNow2.MaxLength = 12
        Me.NumNow2.Name = "NumNow2"
        Me.NumNow2.ReadOnly = True
        Me.NumNow2.Size = New System.Drawing.Size(112, 23)
        Me.NumNow2.TabIndex = 6
        Me.NumNow2.TabStop = False
        '
        'NumIn2
        '
        Me.NumIn2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NumIn2.Location = New System.Drawing.Point(11, 76)
        Me.NumIn2.MaxLength = 12
        Me.NumIn2.Name = "NumIn2"
        Me.NumIn2.ReadOnly = True
        Me.NumIn2.Size = New System.Drawing.Size(112, 23)
        Me.NumIn2.TabIndex = 4
        Me.NumIn2.TabStop = False
        '
        'NumOut2
        '
        Me.NumOut2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NumOut2.Location = New System.Drawing.Point(11, 106)
        Me.NumOut2.MaxLength = 12
        Me.NumOut2.Name = "NumOut2"
        Me.NumOut2.ReadOnly = True
        Me.NumOut2.Size = New System.Drawing.Size(112, 23)
        Me.NumOut2.TabIndex = 5
        Me.NumOut2.TabStop = False
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label71.ForeColor = System.Drawing.Color.Navy
        Me.Label71.Location = New System.Drawing.Point(126, 140)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(117, 14)
        Me.Label71.TabIndex = 12
        Me.Label71.Text = "الكمية المتبقيــــة : "
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label72.ForeColor = System.Drawing.Color.Navy
        Me.Label72.Location = New System.Drawing.Point(126, 110)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(118, 14)
        Me.Label72.TabIndex = 10
        Me.Label72.Text = "الكمية المصـروفة : "
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label73.ForeColor = System.Drawing.Color.Navy
        Me.Label73.Location = New System.Drawing.Point(126, 80)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(117, 14)
        Me.Label73.TabIndex = 6
        Me.Label73.Text = "الكمية المـــــوردة : "
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label70.ForeColor = System.Drawing.Color.Black
        Me.Label70.Location = New System.Drawing.Point(681, 253)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(149, 14)
        Me.Label70.TabIndex = 7
        Me.Label70.Text = "جرد كمية المستودعات : "
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.PurF22)
        Me.GroupBox9.Controls.Add(Me.FNum2)
        Me.GroupBox9.Controls.Add(Me.PurF21)
        Me.GroupBox9.Controls.Add(Me.Label67)
        Me.GroupBox9.Controls.Add(Me.Label68)
        Me.GroupBox9.Controls.Add(Me.Label69)
        Me.GroupBox9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox9.ForeColor = System.Drawing.Color.Green
        Me.GroupBox9.Location = New System.Drawing.Point(612, 128)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(221, 116)
        Me.GroupBox9.TabIndex = 1
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = " الوحدة (2) "
        '
        'PurF22
        '
        Me.PurF22.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.PurF22.Location = New System.Drawing.Point(11, 79)
        Me.PurF22.MaxLength = 12
        Me.PurF22.Name = "PurF22"
        Me.PurF22.Size = New System.Drawing.Size(112, 23)
        Me.PurF22.TabIndex = 2
        '
        'FNum2
        '
        Me.FNum2.BackColor = System.Drawing.SystemColors.Control
        Me.FNum2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.FNum2.Location = New System.Drawing.Point(11, 19)
        Me.FNum2.MaxLength = 12
        Me.FNum2.Name = "FNum2"
        Me.FNum2.ReadOnly = True
        Me.FNum2.Size = New System.Drawing.Size(112, 23)
        Me.FNum2.TabIndex = 0
        Me.FNum2.TabStop = False
        '
        'PurF21
        '
        Me.PurF21.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.PurF21.Location = New System.Drawing.Point(11, 49)
        Me.PurF21.MaxLength = 12
        Me.PurF21.Name = "PurF21"
        Me.PurF21.Size = New System.Drawing.Size(112, 23)
        Me.PurF21.TabIndex = 1
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label67.ForeColor = System.Drawing.Color.Navy
        Me.Label67.Location = New System.Drawing.Point(126, 83)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(90, 14)
        Me.Label67.TabIndex = 12
        Me.Label67.Text = "سعر الكلفــة : "
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label68.ForeColor = System.Drawing.Color.Navy
        Me.Label68.Location = New System.Drawing.Point(126, 53)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(89, 14)
        Me.Label68.TabIndex = 10
        Me.Label68.Text = "سعر الشـراء : "
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label69.ForeColor = System.Drawing.Color.Navy
        Me.Label69.Location = New System.Drawing.Point(126, 23)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(91, 14)
        Me.Label69.TabIndex = 6
        Me.Label69.Text = "أول المــــــدة : "
        '
        'DG1
        '
        Me.DG1.AllowUserToAddRows = False
        Me.DG1.AllowUserToDeleteRows = False
        Me.DG1.AllowUserToResizeColumns = False
        Me.DG1.AllowUserToResizeRows = False
        DataGridViewCellStyle32.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle32
        Me.DG1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle33.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle33.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle33.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle33.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle33.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle33.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle33.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle33
        Me.DG1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle34.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle34.Font = New System.Drawing.Font("Tahoma", 9.0!)
        DataGridViewCellStyle34.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle34.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle34.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle34.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG1.DefaultCellStyle = DataGridViewCellStyle34
        Me.DG1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DG1.Location = New System.Drawing.Point(11, 278)
        Me.DG1.MultiSelect = False
        Me.DG1.Name = "DG1"
        Me.DG1.ReadOnly = True
        DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle35.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle35.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle35.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle35.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle35.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle35.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG1.RowHeadersDefaultCellStyle = DataGridViewCellStyle35
        Me.DG1.RowHeadersVisible = False
        Me.DG1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DG1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG1.RowTemplate.ReadOnly = True
        Me.DG1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DG1.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DG1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DG1.Size = New System.Drawing.Size(822, 141)
        Me.DG1.StandardTab = True
        Me.DG1.TabIndex = 3
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.DG3)
        Me.TabPage5.Controls.Add(Me.GroupBox3)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(844, 429)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = " كميات القياس واللون "
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.Text4)
        Me.TabPage6.Controls.Add(Me.ACombo4)
        Me.TabPage6.Controls.Add(Me.DG4)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(844, 429)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "عروض الأسعار"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'Text4
        '
        Me.Text4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text4.Location = New System.Drawing.Point(702, 66)
        Me.Text4.MaxLength = 50
        Me.Text4.Name = "Text4"
        Me.Text4.Size = New System.Drawing.Size(110, 22)
        Me.Text4.TabIndex = 2
        Me.Text4.Visible = False
        '
        'ACombo4
        '
        Me.ACombo4.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ACombo4.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ACombo4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACombo4.FormattingEnabled = True
        Me.ACombo4.Location = New System.Drawing.Point(702, 38)
        Me.ACombo4.Name = "ACombo4"
        Me.ACombo4.Size = New System.Drawing.Size(110, 22)
        Me.ACombo4.TabIndex = 1
        Me.ACombo4.Visible = False
        '
        'DG4
        '
        Me.DG4.AllowUserToAddRows = False
        Me.DG4.AllowUserToDeleteRows = False
        Me.DG4.AllowUserToOrderColumns = True
        DataGridViewCellStyle36.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG4.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle36
        Me.DG4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle37.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle37.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle37.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle37.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle37.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle37.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG4.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle37
        Me.DG4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle38.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle38.Font = New System.Drawing.Font("Tahoma", 9.0!)
        DataGridViewCellStyle38.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle38.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle38.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle38.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG4.DefaultCellStyle = DataGridViewCellStyle38
        Me.DG4.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DG4.EnableHeadersVisualStyles = False
        Me.DG4.Location = New System.Drawing.Point(11, 12)
        Me.DG4.MultiSelect = False
        Me.DG4.Name = "DG4"
        DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle39.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle39.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle39.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle39.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle39.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle39.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG4.RowHeadersDefaultCellStyle = DataGridViewCellStyle39
        Me.DG4.RowHeadersWidth = 50
        Me.DG4.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG4.RowTemplate.ReadOnly = True
        Me.DG4.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DG4.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DG4.Size = New System.Drawing.Size(822, 406)
        Me.DG4.StandardTab = True
        Me.DG4.TabIndex = 0
        '
        'CmdMove
        '
        Me.CmdMove.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdMove.Image = CType(resources.GetObject("CmdMove.Image"), System.Drawing.Image)
        Me.CmdMove.Location = New System.Drawing.Point(445, 474)
        Me.CmdMove.Name = "CmdMove"
        Me.CmdMove.Size = New System.Drawing.Size(100, 28)
        Me.CmdMove.TabIndex = 4
        Me.CmdMove.Text = "حركة مادة"
        Me.CmdMove.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdMove.UseVisualStyleBackColor = True
        '
        'CmdPrice
        '
        Me.CmdPrice.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdPrice.Location = New System.Drawing.Point(118, 474)
        Me.CmdPrice.Name = "CmdPrice"
        Me.CmdPrice.Size = New System.Drawing.Size(115, 28)
        Me.CmdPrice.TabIndex = 6
        Me.CmdPrice.Text = "حذف آخر الأسعار"
        Me.CmdPrice.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdPrice.UseVisualStyleBackColor = True
        '
        'CmdBarCode
        '
        Me.CmdBarCode.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdBarCode.Image = CType(resources.GetObject("CmdBarCode.Image"), System.Drawing.Image)
        Me.CmdBarCode.Location = New System.Drawing.Point(239, 474)
        Me.CmdBarCode.Name = "CmdBarCode"
        Me.CmdBarCode.Size = New System.Drawing.Size(100, 28)
        Me.CmdBarCode.TabIndex = 5
        Me.CmdBarCode.Text = "BarCode"
        Me.CmdBarCode.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdBarCode.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.MoveLast)
        Me.FlowLayoutPanel1.Controls.Add(Me.MoveNext)
        Me.FlowLayoutPanel1.Controls.Add(Me.SFindText)
        Me.FlowLayoutPanel1.Controls.Add(Me.MovePrevious)
        Me.FlowLayoutPanel1.Controls.Add(Me.MoveFirst)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(582, 2)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(281, 25)
        Me.FlowLayoutPanel1.TabIndex = 10
        '
        'MoveLast
        '
        Me.MoveLast.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MoveLast.Location = New System.Drawing.Point(238, 3)
        Me.MoveLast.Name = "MoveLast"
        Me.MoveLast.Size = New System.Drawing.Size(40, 22)
        Me.MoveLast.TabIndex = 3
        Me.MoveLast.Text = "<<"
        Me.MoveLast.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.MoveLast.UseVisualStyleBackColor = True
        '
        'MoveNext
        '
        Me.MoveNext.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MoveNext.Location = New System.Drawing.Point(192, 3)
        Me.MoveNext.Name = "MoveNext"
        Me.MoveNext.Size = New System.Drawing.Size(40, 22)
        Me.MoveNext.TabIndex = 2
        Me.MoveNext.Text = "<"
        Me.MoveNext.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.MoveNext.UseVisualStyleBackColor = True
        '
        'SFindText
        '
        Me.SFindText.BackColor = System.Drawing.SystemColors.Window
        Me.SFindText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SFindText.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SFindText.Location = New System.Drawing.Point(95, 3)
        Me.SFindText.MaxLength = 0
        Me.SFindText.Name = "SFindText"
        Me.SFindText.ReadOnly = True
        Me.SFindText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SFindText.Size = New System.Drawing.Size(91, 20)
        Me.SFindText.TabIndex = 4
        Me.SFindText.TabStop = False
        Me.SFindText.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'MovePrevious
        '
        Me.MovePrevious.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MovePrevious.Location = New System.Drawing.Point(49, 3)
        Me.MovePrevious.Name = "MovePrevious"
        Me.MovePrevious.Size = New System.Drawing.Size(40, 22)
        Me.MovePrevious.TabIndex = 1
        Me.MovePrevious.Text = ">"
        Me.MovePrevious.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.MovePrevious.UseVisualStyleBackColor = True
        '
        'MoveFirst
        '
        Me.MoveFirst.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MoveFirst.Location = New System.Drawing.Point(3, 3)
        Me.MoveFirst.Name = "MoveFirst"
        Me.MoveFirst.Size = New System.Drawing.Size(40, 22)
        Me.MoveFirst.TabIndex = 0
        Me.MoveFirst.Text = ">>"
        Me.MoveFirst.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.MoveFirst.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.OwnerDraw = True
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.StripAmpersands = True
        '
        'FrmANA6
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(875, 512)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.CmdBarCode)
        Me.Controls.Add(Me.CmdPrice)
        Me.Controls.Add(Me.CmdMove)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.CmdExit)
        Me.Controls.Add(Me.CmdPrint)
        Me.Controls.Add(Me.CmdNew)
        Me.Controls.Add(Me.CmdSave)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(891, 550)
        Me.MinimumSize = New System.Drawing.Size(891, 550)
        Me.Name = "FrmANA6"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RightToLeftLayout = True
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "بطاقة مادة ..."
        CType(Me.DG3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.Picx1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.DG2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.DG1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        CType(Me.DG4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
