Partial Class FrmSNA22
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSNA22))
        Dim BarCode As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.DG1 = New System.Windows.Forms.DataGridView()
        Me.DGStock = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGGroup = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGBarCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGSerial = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGMensure = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGColor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGQty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGDiscount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGVAT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGUPrice = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGTotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGMVAT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGNote = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SumNum = New System.Windows.Forms.TextBox()
        Me.Total = New System.Windows.Forms.TextBox()
        Me.CmdFind = New System.Windows.Forms.Button()
        Me.CmdRight = New System.Windows.Forms.Button()
        Me.CmdDel = New System.Windows.Forms.Button()
        Me.CmdLeft = New System.Windows.Forms.Button()
        Me.CmdUp = New System.Windows.Forms.Button()
        Me.CmdDown = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Audit = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Customer = New System.Windows.Forms.TextBox()
        Me.SName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PayTime = New System.Windows.Forms.TextBox()
        Me.SDate = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NumInv = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SolNet = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TSale = New System.Windows.Forms.ComboBox()
        Me.TPay = New System.Windows.Forms.ComboBox()
        Me.SolM = New System.Windows.Forms.TextBox()
        Me.RMoney = New System.Windows.Forms.TextBox()
        Me.SMoney = New System.Windows.Forms.ComboBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdBillPrint = New System.Windows.Forms.Button()
        Me.CmdDraftList = New System.Windows.Forms.Button()
        Me.CmdInvList = New System.Windows.Forms.Button()
        Me.CmdDraftSave = New System.Windows.Forms.Button()
        Me.CmdAddNote = New System.Windows.Forms.Button()
        Me.CmdCustomer = New System.Windows.Forms.Button()
        Me.CmdCash = New System.Windows.Forms.Button()
        Me.CmdCredit = New System.Windows.Forms.Button()
        Me.CmdAccount = New System.Windows.Forms.Button()
        Me.CmdNew = New System.Windows.Forms.Button()
        Me.CmdCashDrawer = New System.Windows.Forms.Button()
        Me.CmdExit = New System.Windows.Forms.Button()
        Me.CmdPrint = New System.Windows.Forms.Button()
        Me.CmdCalc = New System.Windows.Forms.Button()
        Me.CmdAddOrder = New System.Windows.Forms.Button()
        Me.CmdRef = New System.Windows.Forms.Button()
        Me.SumLines = New System.Windows.Forms.TextBox()
        Me.SumKg = New System.Windows.Forms.TextBox()
        Me.DG2 = New System.Windows.Forms.DataGridView()
        Me.DGMaden = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGDaen = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGCode1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGName1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGNote1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGSNumDoc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGMoney = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGSolM = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGRMoney = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGNumDoc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.SolOther = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MVAT = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SalesMan = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.SolH = New System.Windows.Forms.TextBox()
        Me.Note = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.PopMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditAC = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.MoveAC = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Edit_E = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Move_E = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.BQty = New System.Windows.Forms.Label()
        Me.BTotal = New System.Windows.Forms.Label()
        Me.BUPrice = New System.Windows.Forms.Label()
        Me.BStock = New System.Windows.Forms.Label()
        Me.BName = New System.Windows.Forms.Label()
        Me.BGroup = New System.Windows.Forms.Label()
        Me.BBarCode = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.OldDG = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ACombo1 = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DG1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.DG2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.PopMnu.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.OldDG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.GroupBox1.Size = New System.Drawing.Size(216, 140)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " المجموعات "
        '
        'Panel2
        '
        Me.Panel2.AutoScroll = True
        Me.Panel2.AutoScrollMargin = New System.Drawing.Size(0, 5)
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Panel2.Location = New System.Drawing.Point(3, 14)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel2.Size = New System.Drawing.Size(210, 123)
        Me.Panel2.TabIndex = 4
        '
        'Text1
        '
        Me.Text1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Text1.Location = New System.Drawing.Point(343, 333)
        Me.Text1.MaxLength = 50
        Me.Text1.Name = "Text1"
        Me.Text1.Size = New System.Drawing.Size(106, 22)
        Me.Text1.TabIndex = 6
        Me.Text1.Visible = False
        '
        'DG1
        '
        Me.DG1.AllowUserToAddRows = False
        Me.DG1.AllowUserToDeleteRows = False
        Me.DG1.AllowUserToOrderColumns = True
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DG1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DG1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGStock, Me.DGGroup, Me.DGCode, Me.DGName, Me.DGBarCode, Me.DGSerial, Me.DGMensure, Me.DGColor, Me.DGQty, Me.DGType, Me.DGDiscount, Me.DGVAT, Me.DGUPrice, Me.DGTotal, Me.DGMVAT, Me.DGNote, Me.Column4, Me.Column1, Me.Column6})
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Tahoma", 9.0!)
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG1.DefaultCellStyle = DataGridViewCellStyle7
        Me.DG1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DG1.EnableHeadersVisualStyles = False
        Me.DG1.Location = New System.Drawing.Point(234, 285)
        Me.DG1.MultiSelect = False
        Me.DG1.Name = "DG1"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG1.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DG1.RowHeadersWidth = 50
        Me.DG1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG1.RowTemplate.ReadOnly = True
        Me.DG1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DG1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DG1.Size = New System.Drawing.Size(629, 119)
        Me.DG1.StandardTab = True
        Me.DG1.TabIndex = 5
        '
        'DGStock
        '
        Me.DGStock.HeaderText = "المستودع"
        Me.DGStock.Name = "DGStock"
        Me.DGStock.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGStock.Visible = False
        '
        'DGGroup
        '
        Me.DGGroup.HeaderText = "المجموعة"
        Me.DGGroup.Name = "DGGroup"
        Me.DGGroup.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGGroup.Visible = False
        '
        'DGCode
        '
        Me.DGCode.HeaderText = "رمز المادة"
        Me.DGCode.Name = "DGCode"
        Me.DGCode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGCode.Visible = False
        '
        'DGName
        '
        Me.DGName.HeaderText = "إسم المادة"
        Me.DGName.Name = "DGName"
        Me.DGName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGBarCode
        '
        Me.DGBarCode.HeaderText = "الباركود"
        Me.DGBarCode.Name = "DGBarCode"
        Me.DGBarCode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGBarCode.Visible = False
        '
        'DGSerial
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DGSerial.DefaultCellStyle = DataGridViewCellStyle8
        Me.DGSerial.HeaderText = "Serial No"
        Me.DGSerial.Name = "DGSerial"
        Me.DGSerial.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGSerial.Visible = False
        '
        'DGMensure
        '
        Me.DGMensure.HeaderText = "القياس"
        Me.DGMensure.Name = "DGMensure"
        Me.DGMensure.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGMensure.Visible = False
        '
        'DGColor
        '
        Me.DGColor.HeaderText = "اللون"
        Me.DGColor.Name = "DGColor"
        Me.DGColor.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGColor.Visible = False
        '
        'DGQty
        '
        Me.DGQty.HeaderText = "الكمية"
        Me.DGQty.Name = "DGQty"
        Me.DGQty.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGType
        '
        Me.DGType.HeaderText = "الوحدة"
        Me.DGType.Name = "DGType"
        Me.DGType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGType.Width = 55
        '
        'DGDiscount
        '
        Me.DGDiscount.HeaderText = "الحسم"
        Me.DGDiscount.Name = "DGDiscount"
        Me.DGDiscount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGDiscount.Visible = False
        '
        'DGVAT
        '
        Me.DGVAT.HeaderText = "الضريبة"
        Me.DGVAT.Name = "DGVAT"
        Me.DGVAT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGVAT.Visible = False
        '
        'DGUPrice
        '
        Me.DGUPrice.HeaderText = "السعر الإفرادي"
        Me.DGUPrice.Name = "DGUPrice"
        Me.DGUPrice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGTotal
        '
        Me.DGTotal.HeaderText = "السعر الإجمالي"
        Me.DGTotal.Name = "DGTotal"
        Me.DGTotal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGMVAT
        '
        Me.DGMVAT.HeaderText = "مجموع الضريبة"
        Me.DGMVAT.Name = "DGMVAT"
        Me.DGMVAT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGMVAT.Visible = False
        '
        'DGNote
        '
        Me.DGNote.HeaderText = "ملاحظات"
        Me.DGNote.Name = "DGNote"
        Me.DGNote.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column4
        '
        Me.Column4.HeaderText = "إسم المادة الثاني"
        Me.Column4.Name = "Column4"
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column4.Visible = False
        '
        'Column1
        '
        Me.Column1.HeaderText = "Column1"
        Me.Column1.Name = "Column1"
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Visible = False
        '
        'Column6
        '
        Me.Column6.HeaderText = "Column6"
        Me.Column6.Name = "Column6"
        Me.Column6.Visible = False
        '
        'SumNum
        '
        Me.SumNum.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SumNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SumNum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SumNum.ForeColor = System.Drawing.Color.Purple
        Me.SumNum.Location = New System.Drawing.Point(320, 413)
        Me.SumNum.MaxLength = 12
        Me.SumNum.Name = "SumNum"
        Me.SumNum.ReadOnly = True
        Me.SumNum.Size = New System.Drawing.Size(70, 23)
        Me.SumNum.TabIndex = 15
        Me.SumNum.TabStop = False
        Me.SumNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.SumNum, "مجموع الكميات")
        '
        'Total
        '
        Me.Total.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Total.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Total.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Total.ForeColor = System.Drawing.Color.Purple
        Me.Total.Location = New System.Drawing.Point(234, 413)
        Me.Total.MaxLength = 12
        Me.Total.Name = "Total"
        Me.Total.ReadOnly = True
        Me.Total.Size = New System.Drawing.Size(80, 23)
        Me.Total.TabIndex = 16
        Me.Total.TabStop = False
        Me.Total.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.Total, "القيمة الإجمالية")
        '
        'CmdFind
        '
        Me.CmdFind.BackColor = System.Drawing.Color.White
        Me.CmdFind.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdFind.Image = CType(resources.GetObject("CmdFind.Image"), System.Drawing.Image)
        Me.CmdFind.Location = New System.Drawing.Point(587, 410)
        Me.CmdFind.Name = "CmdFind"
        Me.CmdFind.Size = New System.Drawing.Size(41, 28)
        Me.CmdFind.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.CmdFind, "بحث")
        Me.CmdFind.UseVisualStyleBackColor = False
        '
        'CmdRight
        '
        Me.CmdRight.BackColor = System.Drawing.Color.White
        Me.CmdRight.BackgroundImage = CType(resources.GetObject("CmdRight.BackgroundImage"), System.Drawing.Image)
        Me.CmdRight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdRight.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdRight.Location = New System.Drawing.Point(681, 410)
        Me.CmdRight.Name = "CmdRight"
        Me.CmdRight.Size = New System.Drawing.Size(41, 28)
        Me.CmdRight.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.CmdRight, "يمين")
        Me.CmdRight.UseVisualStyleBackColor = False
        '
        'CmdDel
        '
        Me.CmdDel.BackColor = System.Drawing.Color.White
        Me.CmdDel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdDel.Image = CType(resources.GetObject("CmdDel.Image"), System.Drawing.Image)
        Me.CmdDel.Location = New System.Drawing.Point(634, 410)
        Me.CmdDel.Name = "CmdDel"
        Me.CmdDel.Size = New System.Drawing.Size(41, 28)
        Me.CmdDel.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.CmdDel, "حذف")
        Me.CmdDel.UseVisualStyleBackColor = False
        '
        'CmdLeft
        '
        Me.CmdLeft.BackColor = System.Drawing.Color.White
        Me.CmdLeft.BackgroundImage = CType(resources.GetObject("CmdLeft.BackgroundImage"), System.Drawing.Image)
        Me.CmdLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdLeft.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdLeft.Location = New System.Drawing.Point(728, 410)
        Me.CmdLeft.Name = "CmdLeft"
        Me.CmdLeft.Size = New System.Drawing.Size(41, 28)
        Me.CmdLeft.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.CmdLeft, "يسار")
        Me.CmdLeft.UseVisualStyleBackColor = False
        '
        'CmdUp
        '
        Me.CmdUp.BackColor = System.Drawing.Color.White
        Me.CmdUp.BackgroundImage = CType(resources.GetObject("CmdUp.BackgroundImage"), System.Drawing.Image)
        Me.CmdUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdUp.Location = New System.Drawing.Point(775, 410)
        Me.CmdUp.Name = "CmdUp"
        Me.CmdUp.Size = New System.Drawing.Size(41, 28)
        Me.CmdUp.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.CmdUp, "أعلى")
        Me.CmdUp.UseVisualStyleBackColor = False
        '
        'CmdDown
        '
        Me.CmdDown.BackColor = System.Drawing.Color.White
        Me.CmdDown.BackgroundImage = CType(resources.GetObject("CmdDown.BackgroundImage"), System.Drawing.Image)
        Me.CmdDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdDown.Location = New System.Drawing.Point(822, 410)
        Me.CmdDown.Name = "CmdDown"
        Me.CmdDown.Size = New System.Drawing.Size(41, 28)
        Me.CmdDown.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.CmdDown, "أسفل")
        Me.CmdDown.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Audit)
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.GroupBox2.Controls.Add(Me.Customer)
        Me.GroupBox2.Controls.Add(Me.SName)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Location = New System.Drawing.Point(234, 90)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(629, 54)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Purple
        Me.Label8.Location = New System.Drawing.Point(324, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(87, 14)
        Me.Label8.TabIndex = 59
        Me.Label8.Text = "إسم العميل : "
        '
        'Audit
        '
        Me.Audit.AutoSize = True
        Me.Audit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Audit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Audit.Location = New System.Drawing.Point(8, 22)
        Me.Audit.Name = "Audit"
        Me.Audit.Size = New System.Drawing.Size(95, 17)
        Me.Audit.TabIndex = 3
        Me.Audit.TabStop = False
        Me.Audit.Text = "ضريبة مضافة"
        Me.Audit.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.CheckBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBox1.Location = New System.Drawing.Point(109, 22)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(96, 17)
        Me.CheckBox1.TabIndex = 2
        Me.CheckBox1.TabStop = False
        Me.CheckBox1.Text = "مرتجع مبيعات"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Customer
        '
        Me.Customer.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Customer.Location = New System.Drawing.Point(212, 18)
        Me.Customer.MaxLength = 255
        Me.Customer.Name = "Customer"
        Me.Customer.ReadOnly = True
        Me.Customer.Size = New System.Drawing.Size(110, 23)
        Me.Customer.TabIndex = 1
        '
        'SName
        '
        Me.SName.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SName.Location = New System.Drawing.Point(416, 18)
        Me.SName.MaxLength = 50
        Me.SName.Name = "SName"
        Me.SName.ReadOnly = True
        Me.SName.Size = New System.Drawing.Size(110, 23)
        Me.SName.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Navy
        Me.Label5.Location = New System.Drawing.Point(528, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 14)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "إسم الحساب : "
        '
        'PayTime
        '
        Me.PayTime.BackColor = System.Drawing.SystemColors.Window
        Me.PayTime.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.PayTime.ForeColor = System.Drawing.Color.Purple
        Me.PayTime.Location = New System.Drawing.Point(170, 18)
        Me.PayTime.MaxLength = 15
        Me.PayTime.Name = "PayTime"
        Me.PayTime.ReadOnly = True
        Me.PayTime.Size = New System.Drawing.Size(44, 23)
        Me.PayTime.TabIndex = 1
        Me.PayTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'SDate
        '
        Me.SDate.CalendarFont = New System.Drawing.Font("Tahoma", 9.75!)
        Me.SDate.CalendarForeColor = System.Drawing.Color.Navy
        Me.SDate.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.SDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.SDate.Location = New System.Drawing.Point(170, 47)
        Me.SDate.Name = "SDate"
        Me.SDate.Size = New System.Drawing.Size(110, 23)
        Me.SDate.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Navy
        Me.Label6.Location = New System.Drawing.Point(283, 51)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 14)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "تاريخ الفاتورة : "
        '
        'NumInv
        '
        Me.NumInv.BackColor = System.Drawing.Color.White
        Me.NumInv.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.NumInv.ForeColor = System.Drawing.Color.Red
        Me.NumInv.Location = New System.Drawing.Point(216, 18)
        Me.NumInv.MaxLength = 15
        Me.NumInv.Name = "NumInv"
        Me.NumInv.Size = New System.Drawing.Size(64, 23)
        Me.NumInv.TabIndex = 0
        Me.NumInv.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.Location = New System.Drawing.Point(283, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 14)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "رقم الفــاتورة : "
        '
        'SolNet
        '
        Me.SolNet.BackColor = System.Drawing.Color.Black
        Me.SolNet.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SolNet.ForeColor = System.Drawing.Color.Lime
        Me.SolNet.Location = New System.Drawing.Point(624, 11)
        Me.SolNet.Name = "SolNet"
        Me.SolNet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SolNet.Size = New System.Drawing.Size(238, 77)
        Me.SolNet.TabIndex = 0
        Me.SolNet.Text = "0.00"
        Me.SolNet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.SolNet, "صافي الفاتورة")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.SDate)
        Me.GroupBox3.Controls.Add(Me.PayTime)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.TSale)
        Me.GroupBox3.Controls.Add(Me.TPay)
        Me.GroupBox3.Controls.Add(Me.NumInv)
        Me.GroupBox3.Controls.Add(Me.SolM)
        Me.GroupBox3.Controls.Add(Me.RMoney)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.SMoney)
        Me.GroupBox3.Location = New System.Drawing.Point(234, 4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(382, 84)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Navy
        Me.Label10.Location = New System.Drawing.Point(94, 51)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(65, 14)
        Me.Label10.TabIndex = 63
        Me.Label10.Text = "الورديــة : "
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Navy
        Me.Label9.Location = New System.Drawing.Point(94, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 14)
        Me.Label9.TabIndex = 62
        Me.Label9.Text = "التسعير : "
        '
        'TSale
        '
        Me.TSale.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.TSale.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.TSale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TSale.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.TSale.FormattingEnabled = True
        Me.TSale.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TSale.Items.AddRange(New Object() {"جملة", "نصف جملة", "موزع", "تصدير", "مفرق", "المستهلك", "آخر سعر"})
        Me.TSale.Location = New System.Drawing.Point(10, 18)
        Me.TSale.MaxLength = 50
        Me.TSale.Name = "TSale"
        Me.TSale.Size = New System.Drawing.Size(82, 24)
        Me.TSale.TabIndex = 3
        '
        'TPay
        '
        Me.TPay.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.TPay.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.TPay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TPay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.TPay.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.TPay.FormattingEnabled = True
        Me.TPay.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TPay.Items.AddRange(New Object() {"", "وردية 1", "وردية 2", "وردية 3", "وردية 4"})
        Me.TPay.Location = New System.Drawing.Point(10, 47)
        Me.TPay.Name = "TPay"
        Me.TPay.Size = New System.Drawing.Size(82, 24)
        Me.TPay.TabIndex = 4
        '
        'SolM
        '
        Me.SolM.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SolM.Location = New System.Drawing.Point(35, 18)
        Me.SolM.MaxLength = 12
        Me.SolM.Name = "SolM"
        Me.SolM.Size = New System.Drawing.Size(18, 23)
        Me.SolM.TabIndex = 3
        Me.SolM.Visible = False
        '
        'RMoney
        '
        Me.RMoney.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.RMoney.Location = New System.Drawing.Point(10, 18)
        Me.RMoney.MaxLength = 10
        Me.RMoney.Name = "RMoney"
        Me.RMoney.Size = New System.Drawing.Size(23, 23)
        Me.RMoney.TabIndex = 2
        Me.RMoney.TabStop = False
        Me.RMoney.Visible = False
        '
        'SMoney
        '
        Me.SMoney.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SMoney.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SMoney.FormattingEnabled = True
        Me.SMoney.Location = New System.Drawing.Point(59, 18)
        Me.SMoney.Name = "SMoney"
        Me.SMoney.Size = New System.Drawing.Size(33, 24)
        Me.SMoney.TabIndex = 1
        Me.SMoney.Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Panel1)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 146)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(216, 289)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = " الأصناف "
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.AutoScrollMargin = New System.Drawing.Size(0, 5)
        Me.Panel1.Location = New System.Drawing.Point(3, 14)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel1.Size = New System.Drawing.Size(210, 272)
        Me.Panel1.TabIndex = 0
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.OwnerDraw = True
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.StripAmpersands = True
        '
        'CmdBillPrint
        '
        Me.CmdBillPrint.BackColor = System.Drawing.Color.White
        Me.CmdBillPrint.BackgroundImage = CType(resources.GetObject("CmdBillPrint.BackgroundImage"), System.Drawing.Image)
        Me.CmdBillPrint.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdBillPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdBillPrint.ForeColor = System.Drawing.Color.Black
        Me.CmdBillPrint.Location = New System.Drawing.Point(502, 71)
        Me.CmdBillPrint.Name = "CmdBillPrint"
        Me.CmdBillPrint.Size = New System.Drawing.Size(117, 51)
        Me.CmdBillPrint.TabIndex = 5
        Me.CmdBillPrint.Text = "طباعة الفاتورة"
        Me.CmdBillPrint.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdBillPrint, "طباعة الفاتورة")
        Me.CmdBillPrint.UseVisualStyleBackColor = False
        '
        'CmdDraftList
        '
        Me.CmdDraftList.BackColor = System.Drawing.Color.White
        Me.CmdDraftList.BackgroundImage = CType(resources.GetObject("CmdDraftList.BackgroundImage"), System.Drawing.Image)
        Me.CmdDraftList.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdDraftList.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdDraftList.ForeColor = System.Drawing.Color.Black
        Me.CmdDraftList.Location = New System.Drawing.Point(256, 71)
        Me.CmdDraftList.Name = "CmdDraftList"
        Me.CmdDraftList.Size = New System.Drawing.Size(117, 51)
        Me.CmdDraftList.TabIndex = 7
        Me.CmdDraftList.Text = "قائمة الطلبات"
        Me.CmdDraftList.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdDraftList, "قائمة الطلبات")
        Me.CmdDraftList.UseVisualStyleBackColor = False
        '
        'CmdInvList
        '
        Me.CmdInvList.BackColor = System.Drawing.Color.White
        Me.CmdInvList.BackgroundImage = CType(resources.GetObject("CmdInvList.BackgroundImage"), System.Drawing.Image)
        Me.CmdInvList.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdInvList.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdInvList.ForeColor = System.Drawing.Color.Black
        Me.CmdInvList.Location = New System.Drawing.Point(133, 71)
        Me.CmdInvList.Name = "CmdInvList"
        Me.CmdInvList.Size = New System.Drawing.Size(117, 51)
        Me.CmdInvList.TabIndex = 8
        Me.CmdInvList.Text = "قائمة الفواتير"
        Me.CmdInvList.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdInvList, "قائمة الفواتير")
        Me.CmdInvList.UseVisualStyleBackColor = False
        '
        'CmdDraftSave
        '
        Me.CmdDraftSave.BackColor = System.Drawing.Color.White
        Me.CmdDraftSave.BackgroundImage = CType(resources.GetObject("CmdDraftSave.BackgroundImage"), System.Drawing.Image)
        Me.CmdDraftSave.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdDraftSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdDraftSave.ForeColor = System.Drawing.Color.Black
        Me.CmdDraftSave.Location = New System.Drawing.Point(502, 14)
        Me.CmdDraftSave.Name = "CmdDraftSave"
        Me.CmdDraftSave.Size = New System.Drawing.Size(117, 51)
        Me.CmdDraftSave.TabIndex = 0
        Me.CmdDraftSave.Text = "حفظ الطلب"
        Me.CmdDraftSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdDraftSave, "حفظ الطلب")
        Me.CmdDraftSave.UseVisualStyleBackColor = False
        '
        'CmdAddNote
        '
        Me.CmdAddNote.BackColor = System.Drawing.Color.White
        Me.CmdAddNote.BackgroundImage = CType(resources.GetObject("CmdAddNote.BackgroundImage"), System.Drawing.Image)
        Me.CmdAddNote.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdAddNote.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdAddNote.ForeColor = System.Drawing.Color.Black
        Me.CmdAddNote.Location = New System.Drawing.Point(379, 71)
        Me.CmdAddNote.Name = "CmdAddNote"
        Me.CmdAddNote.Size = New System.Drawing.Size(117, 51)
        Me.CmdAddNote.TabIndex = 6
        Me.CmdAddNote.Text = "إضافة ملاحظة"
        Me.CmdAddNote.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdAddNote, "إضافة ملاحظة")
        Me.CmdAddNote.UseVisualStyleBackColor = False
        '
        'CmdCustomer
        '
        Me.CmdCustomer.BackColor = System.Drawing.Color.White
        Me.CmdCustomer.BackgroundImage = CType(resources.GetObject("CmdCustomer.BackgroundImage"), System.Drawing.Image)
        Me.CmdCustomer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdCustomer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdCustomer.ForeColor = System.Drawing.Color.Black
        Me.CmdCustomer.Location = New System.Drawing.Point(10, 14)
        Me.CmdCustomer.Name = "CmdCustomer"
        Me.CmdCustomer.Size = New System.Drawing.Size(117, 51)
        Me.CmdCustomer.TabIndex = 4
        Me.CmdCustomer.Text = "إسم العميل"
        Me.CmdCustomer.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdCustomer, "إسم العميل")
        Me.CmdCustomer.UseVisualStyleBackColor = False
        '
        'CmdCash
        '
        Me.CmdCash.BackColor = System.Drawing.Color.White
        Me.CmdCash.BackgroundImage = CType(resources.GetObject("CmdCash.BackgroundImage"), System.Drawing.Image)
        Me.CmdCash.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdCash.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdCash.ForeColor = System.Drawing.Color.Black
        Me.CmdCash.Location = New System.Drawing.Point(379, 14)
        Me.CmdCash.Name = "CmdCash"
        Me.CmdCash.Size = New System.Drawing.Size(117, 51)
        Me.CmdCash.TabIndex = 1
        Me.CmdCash.Text = "تسديد نقداً"
        Me.CmdCash.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdCash, "تسديد نقداً")
        Me.CmdCash.UseVisualStyleBackColor = False
        '
        'CmdCredit
        '
        Me.CmdCredit.BackColor = System.Drawing.Color.White
        Me.CmdCredit.BackgroundImage = CType(resources.GetObject("CmdCredit.BackgroundImage"), System.Drawing.Image)
        Me.CmdCredit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdCredit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdCredit.ForeColor = System.Drawing.Color.Black
        Me.CmdCredit.Location = New System.Drawing.Point(256, 14)
        Me.CmdCredit.Name = "CmdCredit"
        Me.CmdCredit.Size = New System.Drawing.Size(117, 51)
        Me.CmdCredit.TabIndex = 2
        Me.CmdCredit.Text = "تسديد بطاقة إئتمان"
        Me.CmdCredit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdCredit, "تسديد بطاقة إئتمان")
        Me.CmdCredit.UseVisualStyleBackColor = False
        '
        'CmdAccount
        '
        Me.CmdAccount.BackColor = System.Drawing.Color.White
        Me.CmdAccount.BackgroundImage = CType(resources.GetObject("CmdAccount.BackgroundImage"), System.Drawing.Image)
        Me.CmdAccount.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdAccount.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdAccount.ForeColor = System.Drawing.Color.Black
        Me.CmdAccount.Location = New System.Drawing.Point(133, 14)
        Me.CmdAccount.Name = "CmdAccount"
        Me.CmdAccount.Size = New System.Drawing.Size(117, 51)
        Me.CmdAccount.TabIndex = 3
        Me.CmdAccount.Text = "تسديد مختلف"
        Me.CmdAccount.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdAccount, "تسديد مختلف")
        Me.CmdAccount.UseVisualStyleBackColor = False
        '
        'CmdNew
        '
        Me.CmdNew.BackColor = System.Drawing.Color.White
        Me.CmdNew.BackgroundImage = CType(resources.GetObject("CmdNew.BackgroundImage"), System.Drawing.Image)
        Me.CmdNew.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdNew.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdNew.Location = New System.Drawing.Point(635, 16)
        Me.CmdNew.Name = "CmdNew"
        Me.CmdNew.Size = New System.Drawing.Size(100, 51)
        Me.CmdNew.TabIndex = 6
        Me.CmdNew.Text = "جديد"
        Me.CmdNew.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdNew, "جديد")
        Me.CmdNew.UseVisualStyleBackColor = False
        '
        'CmdCashDrawer
        '
        Me.CmdCashDrawer.BackColor = System.Drawing.Color.White
        Me.CmdCashDrawer.BackgroundImage = CType(resources.GetObject("CmdCashDrawer.BackgroundImage"), System.Drawing.Image)
        Me.CmdCashDrawer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdCashDrawer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdCashDrawer.Location = New System.Drawing.Point(529, 16)
        Me.CmdCashDrawer.Name = "CmdCashDrawer"
        Me.CmdCashDrawer.Size = New System.Drawing.Size(100, 51)
        Me.CmdCashDrawer.TabIndex = 5
        Me.CmdCashDrawer.Text = "فتح الصندوق"
        Me.CmdCashDrawer.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdCashDrawer, "فتح الصندوق")
        Me.CmdCashDrawer.UseVisualStyleBackColor = False
        '
        'CmdExit
        '
        Me.CmdExit.BackColor = System.Drawing.Color.White
        Me.CmdExit.BackgroundImage = CType(resources.GetObject("CmdExit.BackgroundImage"), System.Drawing.Image)
        Me.CmdExit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdExit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdExit.Location = New System.Drawing.Point(741, 16)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.Size = New System.Drawing.Size(100, 51)
        Me.CmdExit.TabIndex = 7
        Me.CmdExit.Text = "إغلاق"
        Me.CmdExit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdExit, "إغلاق")
        Me.CmdExit.UseVisualStyleBackColor = False
        '
        'CmdPrint
        '
        Me.CmdPrint.BackColor = System.Drawing.Color.White
        Me.CmdPrint.BackgroundImage = CType(resources.GetObject("CmdPrint.BackgroundImage"), System.Drawing.Image)
        Me.CmdPrint.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdPrint.Location = New System.Drawing.Point(423, 16)
        Me.CmdPrint.Name = "CmdPrint"
        Me.CmdPrint.Size = New System.Drawing.Size(100, 51)
        Me.CmdPrint.TabIndex = 4
        Me.CmdPrint.Text = "طباعة"
        Me.CmdPrint.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdPrint, "طباعة")
        Me.CmdPrint.UseVisualStyleBackColor = False
        '
        'CmdCalc
        '
        Me.CmdCalc.BackColor = System.Drawing.Color.White
        Me.CmdCalc.BackgroundImage = CType(resources.GetObject("CmdCalc.BackgroundImage"), System.Drawing.Image)
        Me.CmdCalc.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdCalc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdCalc.ForeColor = System.Drawing.Color.Black
        Me.CmdCalc.Location = New System.Drawing.Point(10, 71)
        Me.CmdCalc.Name = "CmdCalc"
        Me.CmdCalc.Size = New System.Drawing.Size(117, 51)
        Me.CmdCalc.TabIndex = 9
        Me.CmdCalc.Text = "الحاسبة"
        Me.CmdCalc.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdCalc, "الحاسبة")
        Me.CmdCalc.UseVisualStyleBackColor = False
        '
        'CmdAddOrder
        '
        Me.CmdAddOrder.BackColor = System.Drawing.Color.White
        Me.CmdAddOrder.BackgroundImage = CType(resources.GetObject("CmdAddOrder.BackgroundImage"), System.Drawing.Image)
        Me.CmdAddOrder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdAddOrder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdAddOrder.Location = New System.Drawing.Point(317, 16)
        Me.CmdAddOrder.Name = "CmdAddOrder"
        Me.CmdAddOrder.Size = New System.Drawing.Size(100, 51)
        Me.CmdAddOrder.TabIndex = 5
        Me.CmdAddOrder.Text = "إضافة طلبات"
        Me.CmdAddOrder.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.CmdAddOrder, "إضافة طلبات جديدة للفاتورة")
        Me.CmdAddOrder.UseVisualStyleBackColor = False
        '
        'CmdRef
        '
        Me.CmdRef.BackColor = System.Drawing.Color.White
        Me.CmdRef.BackgroundImage = CType(resources.GetObject("CmdRef.BackgroundImage"), System.Drawing.Image)
        Me.CmdRef.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CmdRef.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdRef.Location = New System.Drawing.Point(540, 410)
        Me.CmdRef.Name = "CmdRef"
        Me.CmdRef.Size = New System.Drawing.Size(41, 28)
        Me.CmdRef.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.CmdRef, "فرز المواد")
        Me.CmdRef.UseVisualStyleBackColor = False
        '
        'SumLines
        '
        Me.SumLines.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SumLines.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SumLines.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SumLines.ForeColor = System.Drawing.Color.Purple
        Me.SumLines.Location = New System.Drawing.Point(396, 413)
        Me.SumLines.MaxLength = 12
        Me.SumLines.Name = "SumLines"
        Me.SumLines.ReadOnly = True
        Me.SumLines.Size = New System.Drawing.Size(60, 23)
        Me.SumLines.TabIndex = 14
        Me.SumLines.TabStop = False
        Me.SumLines.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.SumLines, "مجموع المواد")
        '
        'SumKg
        '
        Me.SumKg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SumKg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SumKg.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SumKg.ForeColor = System.Drawing.Color.Purple
        Me.SumKg.Location = New System.Drawing.Point(462, 413)
        Me.SumKg.MaxLength = 12
        Me.SumKg.Name = "SumKg"
        Me.SumKg.ReadOnly = True
        Me.SumKg.Size = New System.Drawing.Size(70, 23)
        Me.SumKg.TabIndex = 71
        Me.SumKg.TabStop = False
        Me.SumKg.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.SumKg, "إجمالي الوزن")
        '
        'DG2
        '
        Me.DG2.AllowUserToAddRows = False
        Me.DG2.AllowUserToDeleteRows = False
        Me.DG2.AllowUserToOrderColumns = True
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG2.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DG2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DG2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGMaden, Me.DGDaen, Me.DGCode1, Me.DGName1, Me.DGNote1, Me.DGSNumDoc, Me.DGMoney, Me.DGSolM, Me.DGRMoney, Me.DGNumDoc, Me.Column2, Me.Column3})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 9.0!)
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG2.DefaultCellStyle = DataGridViewCellStyle5
        Me.DG2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DG2.EnableHeadersVisualStyles = False
        Me.DG2.Location = New System.Drawing.Point(765, 333)
        Me.DG2.MultiSelect = False
        Me.DG2.Name = "DG2"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle9.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG2.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.DG2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DG2.RowTemplate.ReadOnly = True
        Me.DG2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DG2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DG2.Size = New System.Drawing.Size(87, 50)
        Me.DG2.StandardTab = True
        Me.DG2.TabIndex = 36
        Me.DG2.Visible = False
        '
        'DGMaden
        '
        Me.DGMaden.HeaderText = "مدين"
        Me.DGMaden.Name = "DGMaden"
        Me.DGMaden.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGDaen
        '
        Me.DGDaen.HeaderText = "دائن"
        Me.DGDaen.Name = "DGDaen"
        Me.DGDaen.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGCode1
        '
        Me.DGCode1.HeaderText = "رمز الحساب"
        Me.DGCode1.Name = "DGCode1"
        Me.DGCode1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGName1
        '
        Me.DGName1.HeaderText = "إسم الحساب"
        Me.DGName1.Name = "DGName1"
        Me.DGName1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGNote1
        '
        Me.DGNote1.HeaderText = "البيان"
        Me.DGNote1.Name = "DGNote1"
        Me.DGNote1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGSNumDoc
        '
        Me.DGSNumDoc.HeaderText = "الفاتورة"
        Me.DGSNumDoc.Name = "DGSNumDoc"
        Me.DGSNumDoc.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGMoney
        '
        Me.DGMoney.HeaderText = "نوع العملة"
        Me.DGMoney.Name = "DGMoney"
        Me.DGMoney.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGSolM
        '
        Me.DGSolM.HeaderText = "سعر التعادل"
        Me.DGSolM.Name = "DGSolM"
        Me.DGSolM.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGRMoney
        '
        Me.DGRMoney.HeaderText = "رمز العملة"
        Me.DGRMoney.Name = "DGRMoney"
        Me.DGRMoney.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGRMoney.Visible = False
        '
        'DGNumDoc
        '
        Me.DGNumDoc.HeaderText = "رقم المستند"
        Me.DGNumDoc.Name = "DGNumDoc"
        Me.DGNumDoc.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGNumDoc.Visible = False
        '
        'Column2
        '
        Me.Column2.HeaderText = "Column2"
        Me.Column2.Name = "Column2"
        Me.Column2.Visible = False
        '
        'Column3
        '
        Me.Column3.HeaderText = "Column3"
        Me.Column3.Name = "Column3"
        Me.Column3.Visible = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.SolOther)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.MVAT)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Controls.Add(Me.SalesMan)
        Me.GroupBox5.Controls.Add(Me.Label17)
        Me.GroupBox5.Controls.Add(Me.Label18)
        Me.GroupBox5.Controls.Add(Me.SolH)
        Me.GroupBox5.Controls.Add(Me.Note)
        Me.GroupBox5.Controls.Add(Me.Label20)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 514)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(851, 52)
        Me.GroupBox5.TabIndex = 15
        Me.GroupBox5.TabStop = False
        '
        'SolOther
        '
        Me.SolOther.BackColor = System.Drawing.SystemColors.Window
        Me.SolOther.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SolOther.Location = New System.Drawing.Point(368, 18)
        Me.SolOther.MaxLength = 12
        Me.SolOther.Name = "SolOther"
        Me.SolOther.Size = New System.Drawing.Size(85, 23)
        Me.SolOther.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Purple
        Me.Label2.Location = New System.Drawing.Point(455, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 14)
        Me.Label2.TabIndex = 67
        Me.Label2.Text = "الإضافي : "
        '
        'MVAT
        '
        Me.MVAT.BackColor = System.Drawing.SystemColors.Window
        Me.MVAT.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.MVAT.Location = New System.Drawing.Point(535, 18)
        Me.MVAT.MaxLength = 12
        Me.MVAT.Name = "MVAT"
        Me.MVAT.Size = New System.Drawing.Size(85, 23)
        Me.MVAT.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Purple
        Me.Label1.Location = New System.Drawing.Point(623, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 14)
        Me.Label1.TabIndex = 65
        Me.Label1.Text = "الضريبة : "
        '
        'SalesMan
        '
        Me.SalesMan.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.SalesMan.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.SalesMan.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.SalesMan.FormattingEnabled = True
        Me.SalesMan.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.SalesMan.Location = New System.Drawing.Point(186, 18)
        Me.SalesMan.MaxLength = 50
        Me.SalesMan.Name = "SalesMan"
        Me.SalesMan.Size = New System.Drawing.Size(88, 24)
        Me.SalesMan.TabIndex = 3
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.Purple
        Me.Label17.Location = New System.Drawing.Point(104, 22)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(69, 14)
        Me.Label17.TabIndex = 63
        Me.Label17.Text = "ملاحظات : "
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label18.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Purple
        Me.Label18.Location = New System.Drawing.Point(277, 22)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(78, 14)
        Me.Label18.TabIndex = 61
        Me.Label18.Text = "إسم البائع : "
        '
        'SolH
        '
        Me.SolH.BackColor = System.Drawing.SystemColors.Window
        Me.SolH.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.SolH.Location = New System.Drawing.Point(697, 18)
        Me.SolH.MaxLength = 12
        Me.SolH.Name = "SolH"
        Me.SolH.Size = New System.Drawing.Size(85, 23)
        Me.SolH.TabIndex = 0
        '
        'Note
        '
        Me.Note.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Note.Location = New System.Drawing.Point(13, 18)
        Me.Note.MaxLength = 255
        Me.Note.Name = "Note"
        Me.Note.Size = New System.Drawing.Size(89, 23)
        Me.Note.TabIndex = 4
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Purple
        Me.Label20.Location = New System.Drawing.Point(785, 22)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(59, 14)
        Me.Label20.TabIndex = 58
        Me.Label20.Text = "الحسم : "
        '
        'PopMnu
        '
        Me.PopMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditAC, Me.ToolStripSeparator12, Me.MoveAC, Me.ToolStripMenuItem1, Me.Edit_E, Me.ToolStripMenuItem2, Me.Move_E})
        Me.PopMnu.Name = "ContextMenuStrip1"
        Me.PopMnu.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.PopMnu.Size = New System.Drawing.Size(156, 110)
        '
        'EditAC
        '
        Me.EditAC.Image = CType(resources.GetObject("EditAC.Image"), System.Drawing.Image)
        Me.EditAC.Name = "EditAC"
        Me.EditAC.Size = New System.Drawing.Size(155, 22)
        Me.EditAC.Text = "فتح بطاقة الزبون"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(152, 6)
        '
        'MoveAC
        '
        Me.MoveAC.Image = CType(resources.GetObject("MoveAC.Image"), System.Drawing.Image)
        Me.MoveAC.Name = "MoveAC"
        Me.MoveAC.Size = New System.Drawing.Size(155, 22)
        Me.MoveAC.Text = "حركة زبون محدد"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(152, 6)
        '
        'Edit_E
        '
        Me.Edit_E.Image = CType(resources.GetObject("Edit_E.Image"), System.Drawing.Image)
        Me.Edit_E.Name = "Edit_E"
        Me.Edit_E.Size = New System.Drawing.Size(155, 22)
        Me.Edit_E.Text = "فتح بطاقة المادة"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(152, 6)
        '
        'Move_E
        '
        Me.Move_E.Image = CType(resources.GetObject("Move_E.Image"), System.Drawing.Image)
        Me.Move_E.Name = "Move_E"
        Me.Move_E.Size = New System.Drawing.Size(155, 22)
        Me.Move_E.Text = "إظهار حركة المادة"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.CmdCalc)
        Me.GroupBox7.Controls.Add(Me.CmdAccount)
        Me.GroupBox7.Controls.Add(Me.CmdCredit)
        Me.GroupBox7.Controls.Add(Me.CmdCash)
        Me.GroupBox7.Controls.Add(Me.CmdCustomer)
        Me.GroupBox7.Controls.Add(Me.CmdAddNote)
        Me.GroupBox7.Controls.Add(Me.CmdDraftSave)
        Me.GroupBox7.Controls.Add(Me.CmdInvList)
        Me.GroupBox7.Controls.Add(Me.CmdDraftList)
        Me.GroupBox7.Controls.Add(Me.CmdBillPrint)
        Me.GroupBox7.Location = New System.Drawing.Point(234, 146)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.GroupBox7.Size = New System.Drawing.Size(629, 131)
        Me.GroupBox7.TabIndex = 37
        Me.GroupBox7.TabStop = False
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.CmdAddOrder)
        Me.GroupBox8.Controls.Add(Me.CmdPrint)
        Me.GroupBox8.Controls.Add(Me.BQty)
        Me.GroupBox8.Controls.Add(Me.BTotal)
        Me.GroupBox8.Controls.Add(Me.BUPrice)
        Me.GroupBox8.Controls.Add(Me.BStock)
        Me.GroupBox8.Controls.Add(Me.BName)
        Me.GroupBox8.Controls.Add(Me.BGroup)
        Me.GroupBox8.Controls.Add(Me.BBarCode)
        Me.GroupBox8.Controls.Add(Me.Label4)
        Me.GroupBox8.Controls.Add(Me.CmdNew)
        Me.GroupBox8.Controls.Add(Me.CmdCashDrawer)
        Me.GroupBox8.Controls.Add(Me.CmdExit)
        Me.GroupBox8.Location = New System.Drawing.Point(12, 437)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(851, 76)
        Me.GroupBox8.TabIndex = 0
        Me.GroupBox8.TabStop = False
        '
        'BQty
        '
        Me.BQty.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BQty.ForeColor = System.Drawing.Color.Green
        Me.BQty.Location = New System.Drawing.Point(11, 11)
        Me.BQty.Name = "BQty"
        Me.BQty.Size = New System.Drawing.Size(202, 18)
        Me.BQty.TabIndex = 27
        Me.BQty.Text = "الكمية : "
        Me.BQty.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BTotal
        '
        Me.BTotal.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BTotal.ForeColor = System.Drawing.Color.Green
        Me.BTotal.Location = New System.Drawing.Point(11, 53)
        Me.BTotal.Name = "BTotal"
        Me.BTotal.Size = New System.Drawing.Size(202, 18)
        Me.BTotal.TabIndex = 26
        Me.BTotal.Text = "القيمة الإجمالية : "
        Me.BTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BUPrice
        '
        Me.BUPrice.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BUPrice.ForeColor = System.Drawing.Color.Green
        Me.BUPrice.Location = New System.Drawing.Point(11, 32)
        Me.BUPrice.Name = "BUPrice"
        Me.BUPrice.Size = New System.Drawing.Size(202, 18)
        Me.BUPrice.TabIndex = 25
        Me.BUPrice.Text = "السعر الإفرادي : "
        Me.BUPrice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BStock
        '
        Me.BStock.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BStock.ForeColor = System.Drawing.Color.Green
        Me.BStock.Location = New System.Drawing.Point(207, 11)
        Me.BStock.Name = "BStock"
        Me.BStock.Size = New System.Drawing.Size(246, 18)
        Me.BStock.TabIndex = 24
        Me.BStock.Text = "المستودع : "
        Me.BStock.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BName
        '
        Me.BName.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BName.ForeColor = System.Drawing.Color.Green
        Me.BName.Location = New System.Drawing.Point(207, 53)
        Me.BName.Name = "BName"
        Me.BName.Size = New System.Drawing.Size(246, 18)
        Me.BName.TabIndex = 23
        Me.BName.Text = "إسم المادة : "
        Me.BName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BGroup
        '
        Me.BGroup.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BGroup.ForeColor = System.Drawing.Color.Green
        Me.BGroup.Location = New System.Drawing.Point(207, 32)
        Me.BGroup.Name = "BGroup"
        Me.BGroup.Size = New System.Drawing.Size(246, 18)
        Me.BGroup.TabIndex = 22
        Me.BGroup.Text = "المجموعة : "
        Me.BGroup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BBarCode
        '
        Me.BBarCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.BBarCode.Location = New System.Drawing.Point(477, 39)
        Me.BBarCode.MaxLength = 30
        Me.BBarCode.Name = "BBarCode"
        Me.BBarCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BBarCode.Size = New System.Drawing.Size(43, 23)
        Me.BBarCode.TabIndex = 0
        Me.BBarCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Location = New System.Drawing.Point(463, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 14)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "باركود : "
        '
        'OldDG
        '
        Me.OldDG.AllowUserToAddRows = False
        Me.OldDG.AllowUserToDeleteRows = False
        Me.OldDG.AllowUserToOrderColumns = True
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.OldDG.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle10
        Me.OldDG.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.OldDG.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.OldDG.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.OldDG.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.DataGridViewTextBoxColumn16, Me.Column5, Me.DataGridViewTextBoxColumn17, Me.Column7})
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Tahoma", 9.0!)
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.OldDG.DefaultCellStyle = DataGridViewCellStyle12
        Me.OldDG.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.OldDG.EnableHeadersVisualStyles = False
        Me.OldDG.Location = New System.Drawing.Point(624, 333)
        Me.OldDG.MultiSelect = False
        Me.OldDG.Name = "OldDG"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.Color.Lavender
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle13.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.OldDG.RowHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.OldDG.RowHeadersWidth = 50
        Me.OldDG.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.OldDG.RowTemplate.ReadOnly = True
        Me.OldDG.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.OldDG.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.OldDG.Size = New System.Drawing.Size(129, 63)
        Me.OldDG.StandardTab = True
        Me.OldDG.TabIndex = 38
        Me.OldDG.Visible = False
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "المستودع"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "المجموعة"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Visible = False
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "رمز المادة"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Visible = False
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "إسم المادة"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "الباركود"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn5.Visible = False
        '
        'DataGridViewTextBoxColumn6
        '
        BarCode.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = BarCode
        Me.DataGridViewTextBoxColumn6.HeaderText = "Serial No"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn6.Visible = False
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "القياس"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn7.Visible = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "اللون"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn8.Visible = False
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "الكمية"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "الوحدة"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn10.Visible = False
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.HeaderText = "الحسم"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn11.Visible = False
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "الضريبة"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn12.Visible = False
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "السعر الإفرادي"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "السعر الإجمالي"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "مجموع الضريبة"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn15.Visible = False
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.HeaderText = "ملاحظات"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column5
        '
        Me.Column5.HeaderText = "إسم المادة الثاني"
        Me.Column5.Name = "Column5"
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.HeaderText = "Column1"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.Visible = False
        '
        'Column7
        '
        Me.Column7.HeaderText = "Column7"
        Me.Column7.Name = "Column7"
        Me.Column7.Visible = False
        '
        'ACombo1
        '
        Me.ACombo1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ACombo1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.ACombo1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ACombo1.FormattingEnabled = True
        Me.ACombo1.Location = New System.Drawing.Point(343, 361)
        Me.ACombo1.Name = "ACombo1"
        Me.ACombo1.Size = New System.Drawing.Size(106, 22)
        Me.ACombo1.Sorted = True
        Me.ACombo1.TabIndex = 39
        Me.ACombo1.Visible = False
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Black
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Lime
        Me.Label14.Location = New System.Drawing.Point(624, 69)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(238, 19)
        Me.Label14.TabIndex = 40
        Me.Label14.Text = "Total Due"
        '
        'FrmSNA22
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(877, 576)
        Me.Controls.Add(Me.SumKg)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.CmdRef)
        Me.Controls.Add(Me.ACombo1)
        Me.Controls.Add(Me.OldDG)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.SolNet)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.SumNum)
        Me.Controls.Add(Me.Total)
        Me.Controls.Add(Me.CmdFind)
        Me.Controls.Add(Me.CmdRight)
        Me.Controls.Add(Me.CmdDel)
        Me.Controls.Add(Me.CmdLeft)
        Me.Controls.Add(Me.CmdUp)
        Me.Controls.Add(Me.CmdDown)
        Me.Controls.Add(Me.DG2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.DG1)
        Me.Controls.Add(Me.SumLines)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(893, 572)
        Me.Name = "FrmSNA22"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RightToLeftLayout = True
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "فاتورة نقاط البيع ..."
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.DG1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.DG2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.PopMnu.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.OldDG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
