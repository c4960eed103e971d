Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.SP1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SP7 = New System.Windows.Forms.ToolStripStatusLabel
        Me.Bar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.SP2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SP3 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SP4 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SP5 = New System.Windows.Forms.ToolStripStatusLabel
        Me.SP6 = New System.Windows.Forms.ToolStripStatusLabel
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FilesMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuF1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuF2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuF3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuF4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuF5 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuF6 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuF8 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuF7 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuF9 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.ConstantsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuC1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuC2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuC4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem33 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuC5 = New System.Windows.Forms.ToolStripMenuItem
        Me.AccountsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuA2 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuA21 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuA22 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuA23 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuA1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuA3 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuA31 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuA32 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuA33 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuA34 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuA7 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuA4 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuA5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuA6 = New System.Windows.Forms.ToolStripMenuItem
        Me.StatementsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuI11 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuI12 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuI13 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuI15 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuI14 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuI16 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuI41 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuI42 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem34 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuI5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem35 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuI3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuI2 = New System.Windows.Forms.ToolStripMenuItem
        Me.JournalMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuQ1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuQ2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuQ3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuQ4 = New System.Windows.Forms.ToolStripMenuItem
        Me.TransportMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuB2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem29 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuB3 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB31 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB32 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB33 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem28 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuB4 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB41 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB42 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB43 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuB44 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB45 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB46 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuB47 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB48 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB49 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB5 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB51 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem25 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuB52 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB53 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuB54 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB6 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB61 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB62 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem39 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuB63 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB64 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem40 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuB65 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuB66 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuB7 = New System.Windows.Forms.ToolStripMenuItem
        Me.ServicesMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuZ1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuZ4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem30 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuZ8 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuZ9 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem27 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuZ2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem31 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuZ3 = New System.Windows.Forms.ToolStripMenuItem
        Me.xLangMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolF2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolA2 = New System.Windows.Forms.ToolStripButton
        Me.ToolA3 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolA6 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolI11 = New System.Windows.Forms.ToolStripButton
        Me.ToolI12 = New System.Windows.Forms.ToolStripButton
        Me.ToolI13 = New System.Windows.Forms.ToolStripButton
        Me.ToolI15 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolI14 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolI5 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolI2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolQ1 = New System.Windows.Forms.ToolStripButton
        Me.ToolQ2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolB1 = New System.Windows.Forms.ToolStripButton
        Me.ToolB2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolE2 = New System.Windows.Forms.ToolStripButton
        Me.ToolE3 = New System.Windows.Forms.ToolStripButton
        Me.ToolE4 = New System.Windows.Forms.ToolStripButton
        Me.ToolE5 = New System.Windows.Forms.ToolStripButton
        Me.ToolE6 = New System.Windows.Forms.ToolStripButton
        Me.ToolExit = New System.Windows.Forms.ToolStripButton
        Me.AnalogClock1 = New Analog.AnalogClock
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.FileListBox1 = New Microsoft.VisualBasic.Compatibility.VB6.FileListBox
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SP1, Me.SP7, Me.Bar1, Me.SP2, Me.SP3, Me.SP4, Me.SP5, Me.SP6})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 409)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatusStrip1.Size = New System.Drawing.Size(813, 24)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'SP1
        '
        Me.SP1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP1.Name = "SP1"
        Me.SP1.Size = New System.Drawing.Size(108, 19)
        Me.SP1.Spring = True
        Me.SP1.Text = "Ready"
        Me.SP1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SP7
        '
        Me.SP7.AutoSize = False
        Me.SP7.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP7.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP7.Name = "SP7"
        Me.SP7.Size = New System.Drawing.Size(400, 19)
        Me.SP7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Bar1
        '
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(100, 18)
        Me.Bar1.Visible = False
        '
        'SP2
        '
        Me.SP2.AutoSize = False
        Me.SP2.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP2.Name = "SP2"
        Me.SP2.Size = New System.Drawing.Size(70, 19)
        Me.SP2.Text = "CapsLock"
        '
        'SP3
        '
        Me.SP3.AutoSize = False
        Me.SP3.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP3.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP3.Name = "SP3"
        Me.SP3.Size = New System.Drawing.Size(70, 19)
        Me.SP3.Text = "NumLock"
        '
        'SP4
        '
        Me.SP4.AutoSize = False
        Me.SP4.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP4.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP4.Name = "SP4"
        Me.SP4.Size = New System.Drawing.Size(70, 19)
        Me.SP4.Text = "ScrollLock"
        '
        'SP5
        '
        Me.SP5.AutoSize = False
        Me.SP5.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP5.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP5.Name = "SP5"
        Me.SP5.Size = New System.Drawing.Size(80, 19)
        Me.SP5.Text = "Time"
        '
        'SP6
        '
        Me.SP6.AutoSize = False
        Me.SP6.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.SP6.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.SP6.Name = "SP6"
        Me.SP6.Size = New System.Drawing.Size(80, 19)
        Me.SP6.Text = "Date"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.Lavender
        Me.MenuStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FilesMenu, Me.ConstantsMenu, Me.AccountsMenu, Me.StatementsMenu, Me.JournalMenu, Me.TransportMenu, Me.ServicesMenu, Me.xLangMenu})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuStrip1.ShowItemToolTips = True
        Me.MenuStrip1.Size = New System.Drawing.Size(813, 24)
        Me.MenuStrip1.TabIndex = 5
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FilesMenu
        '
        Me.FilesMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuF1, Me.MenuF2, Me.MenuF3, Me.ToolStripMenuItem1, Me.MenuF4, Me.ToolStripMenuItem9, Me.MenuF5, Me.MenuF6, Me.MenuF8, Me.ToolStripSeparator10, Me.MenuF7, Me.MenuF9, Me.ToolStripMenuItem2, Me.MenuExit})
        Me.FilesMenu.Name = "FilesMenu"
        Me.FilesMenu.Size = New System.Drawing.Size(50, 20)
        Me.FilesMenu.Text = "ال&ملفات"
        '
        'MenuF1
        '
        Me.MenuF1.Image = CType(resources.GetObject("MenuF1.Image"), System.Drawing.Image)
        Me.MenuF1.Name = "MenuF1"
        Me.MenuF1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.MenuF1.Size = New System.Drawing.Size(238, 22)
        Me.MenuF1.Text = "إنشاء ملف قاعدة البيانات"
        '
        'MenuF2
        '
        Me.MenuF2.Image = CType(resources.GetObject("MenuF2.Image"), System.Drawing.Image)
        Me.MenuF2.Name = "MenuF2"
        Me.MenuF2.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.MenuF2.Size = New System.Drawing.Size(238, 22)
        Me.MenuF2.Text = "فتح ملف قاعدة البيانات"
        '
        'MenuF3
        '
        Me.MenuF3.Image = CType(resources.GetObject("MenuF3.Image"), System.Drawing.Image)
        Me.MenuF3.Name = "MenuF3"
        Me.MenuF3.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.MenuF3.Size = New System.Drawing.Size(238, 22)
        Me.MenuF3.Text = "إغلاق ملف قاعدة البيانات"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(235, 6)
        '
        'MenuF4
        '
        Me.MenuF4.Image = CType(resources.GetObject("MenuF4.Image"), System.Drawing.Image)
        Me.MenuF4.Name = "MenuF4"
        Me.MenuF4.Size = New System.Drawing.Size(238, 22)
        Me.MenuF4.Text = "صيانة ملف قاعدة البيانات"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(235, 6)
        '
        'MenuF5
        '
        Me.MenuF5.Image = CType(resources.GetObject("MenuF5.Image"), System.Drawing.Image)
        Me.MenuF5.Name = "MenuF5"
        Me.MenuF5.Size = New System.Drawing.Size(238, 22)
        Me.MenuF5.Text = "... BackUp && Restore Database"
        '
        'MenuF6
        '
        Me.MenuF6.Image = CType(resources.GetObject("MenuF6.Image"), System.Drawing.Image)
        Me.MenuF6.Name = "MenuF6"
        Me.MenuF6.Size = New System.Drawing.Size(238, 22)
        Me.MenuF6.Text = "نسخ قاعدة البيانات إلى ملف Access"
        '
        'MenuF8
        '
        Me.MenuF8.Image = CType(resources.GetObject("MenuF8.Image"), System.Drawing.Image)
        Me.MenuF8.Name = "MenuF8"
        Me.MenuF8.Size = New System.Drawing.Size(238, 22)
        Me.MenuF8.Text = "نسخ قاعدة البيانات إلى ملف SQLite"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(235, 6)
        '
        'MenuF7
        '
        Me.MenuF7.Image = CType(resources.GetObject("MenuF7.Image"), System.Drawing.Image)
        Me.MenuF7.Name = "MenuF7"
        Me.MenuF7.Size = New System.Drawing.Size(238, 22)
        Me.MenuF7.Text = "استيراد قاعدة بيانات خارجية ..."
        '
        'MenuF9
        '
        Me.MenuF9.Image = CType(resources.GetObject("MenuF9.Image"), System.Drawing.Image)
        Me.MenuF9.Name = "MenuF9"
        Me.MenuF9.Size = New System.Drawing.Size(238, 22)
        Me.MenuF9.Text = "تصدير إلى قاعدة بيانات خارجية"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(235, 6)
        '
        'MenuExit
        '
        Me.MenuExit.Image = CType(resources.GetObject("MenuExit.Image"), System.Drawing.Image)
        Me.MenuExit.Name = "MenuExit"
        Me.MenuExit.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.MenuExit.Size = New System.Drawing.Size(238, 22)
        Me.MenuExit.Text = "خروج من البرنامج"
        '
        'ConstantsMenu
        '
        Me.ConstantsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuC1, Me.ToolStripMenuItem3, Me.MenuC2, Me.ToolStripMenuItem4, Me.MenuC4, Me.ToolStripMenuItem33, Me.MenuC5})
        Me.ConstantsMenu.Name = "ConstantsMenu"
        Me.ConstantsMenu.Size = New System.Drawing.Size(49, 20)
        Me.ConstantsMenu.Text = "ال&ثوابت"
        '
        'MenuC1
        '
        Me.MenuC1.Image = CType(resources.GetObject("MenuC1.Image"), System.Drawing.Image)
        Me.MenuC1.Name = "MenuC1"
        Me.MenuC1.Size = New System.Drawing.Size(162, 22)
        Me.MenuC1.Text = "الثوابت العامة ..."
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(159, 6)
        '
        'MenuC2
        '
        Me.MenuC2.Image = CType(resources.GetObject("MenuC2.Image"), System.Drawing.Image)
        Me.MenuC2.Name = "MenuC2"
        Me.MenuC2.Size = New System.Drawing.Size(162, 22)
        Me.MenuC2.Text = "إدارة المستثمرين"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(159, 6)
        '
        'MenuC4
        '
        Me.MenuC4.Image = CType(resources.GetObject("MenuC4.Image"), System.Drawing.Image)
        Me.MenuC4.Name = "MenuC4"
        Me.MenuC4.Size = New System.Drawing.Size(162, 22)
        Me.MenuC4.Text = "قائمة العملات ..."
        '
        'ToolStripMenuItem33
        '
        Me.ToolStripMenuItem33.Name = "ToolStripMenuItem33"
        Me.ToolStripMenuItem33.Size = New System.Drawing.Size(159, 6)
        '
        'MenuC5
        '
        Me.MenuC5.Image = CType(resources.GetObject("MenuC5.Image"), System.Drawing.Image)
        Me.MenuC5.Name = "MenuC5"
        Me.MenuC5.Size = New System.Drawing.Size(162, 22)
        Me.MenuC5.Text = "الإختصارات الخاصة"
        '
        'AccountsMenu
        '
        Me.AccountsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuA2, Me.ToolStripMenuItem5, Me.MenuA1, Me.ToolStripMenuItem14, Me.MenuA3, Me.MenuA7, Me.ToolStripMenuItem6, Me.MenuA4, Me.MenuA5, Me.ToolStripMenuItem13, Me.MenuA6})
        Me.AccountsMenu.Name = "AccountsMenu"
        Me.AccountsMenu.Size = New System.Drawing.Size(56, 20)
        Me.AccountsMenu.Text = "البطا&قات"
        '
        'MenuA2
        '
        Me.MenuA2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuA21, Me.MenuA22, Me.MenuA23})
        Me.MenuA2.Image = CType(resources.GetObject("MenuA2.Image"), System.Drawing.Image)
        Me.MenuA2.Name = "MenuA2"
        Me.MenuA2.Size = New System.Drawing.Size(175, 22)
        Me.MenuA2.Text = "قائمة بطاقات الزبائن"
        '
        'MenuA21
        '
        Me.MenuA21.Name = "MenuA21"
        Me.MenuA21.Size = New System.Drawing.Size(135, 22)
        Me.MenuA21.Text = "زبائن التجزئة"
        '
        'MenuA22
        '
        Me.MenuA22.Name = "MenuA22"
        Me.MenuA22.Size = New System.Drawing.Size(135, 22)
        Me.MenuA22.Text = "زبائن الجملة"
        '
        'MenuA23
        '
        Me.MenuA23.Name = "MenuA23"
        Me.MenuA23.Size = New System.Drawing.Size(135, 22)
        Me.MenuA23.Text = "كبار الزبائن"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(172, 6)
        '
        'MenuA1
        '
        Me.MenuA1.Image = CType(resources.GetObject("MenuA1.Image"), System.Drawing.Image)
        Me.MenuA1.Name = "MenuA1"
        Me.MenuA1.Size = New System.Drawing.Size(175, 22)
        Me.MenuA1.Text = "قائمة بطاقات الموردون"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(172, 6)
        '
        'MenuA3
        '
        Me.MenuA3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuA31, Me.MenuA32, Me.MenuA33, Me.MenuA34})
        Me.MenuA3.Image = CType(resources.GetObject("MenuA3.Image"), System.Drawing.Image)
        Me.MenuA3.Name = "MenuA3"
        Me.MenuA3.Size = New System.Drawing.Size(175, 22)
        Me.MenuA3.Text = "قائمة بطاقات البائعين"
        '
        'MenuA31
        '
        Me.MenuA31.Name = "MenuA31"
        Me.MenuA31.Size = New System.Drawing.Size(152, 22)
        Me.MenuA31.Text = "فريق التجزئة"
        '
        'MenuA32
        '
        Me.MenuA32.Name = "MenuA32"
        Me.MenuA32.Size = New System.Drawing.Size(152, 22)
        Me.MenuA32.Text = "فريق الجملة"
        '
        'MenuA33
        '
        Me.MenuA33.Name = "MenuA33"
        Me.MenuA33.Size = New System.Drawing.Size(152, 22)
        Me.MenuA33.Text = "فريق كبار الزبائن"
        '
        'MenuA34
        '
        Me.MenuA34.Name = "MenuA34"
        Me.MenuA34.Size = New System.Drawing.Size(152, 22)
        Me.MenuA34.Text = "فريق الترويج"
        '
        'MenuA7
        '
        Me.MenuA7.Image = CType(resources.GetObject("MenuA7.Image"), System.Drawing.Image)
        Me.MenuA7.Name = "MenuA7"
        Me.MenuA7.Size = New System.Drawing.Size(175, 22)
        Me.MenuA7.Text = "قائمة بطاقات المسارات"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(172, 6)
        '
        'MenuA4
        '
        Me.MenuA4.Image = CType(resources.GetObject("MenuA4.Image"), System.Drawing.Image)
        Me.MenuA4.Name = "MenuA4"
        Me.MenuA4.Size = New System.Drawing.Size(175, 22)
        Me.MenuA4.Text = "بطاقات المجموعات"
        '
        'MenuA5
        '
        Me.MenuA5.Image = CType(resources.GetObject("MenuA5.Image"), System.Drawing.Image)
        Me.MenuA5.Name = "MenuA5"
        Me.MenuA5.Size = New System.Drawing.Size(175, 22)
        Me.MenuA5.Text = "بطاقات المستودعات"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(172, 6)
        '
        'MenuA6
        '
        Me.MenuA6.Image = CType(resources.GetObject("MenuA6.Image"), System.Drawing.Image)
        Me.MenuA6.Name = "MenuA6"
        Me.MenuA6.Size = New System.Drawing.Size(175, 22)
        Me.MenuA6.Text = "قائمة بطاقات المواد"
        '
        'StatementsMenu
        '
        Me.StatementsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuI11, Me.MenuI12, Me.ToolStripMenuItem11, Me.MenuI13, Me.MenuI15, Me.ToolStripMenuItem19, Me.MenuI14, Me.MenuI16, Me.ToolStripMenuItem12, Me.MenuI41, Me.MenuI42, Me.ToolStripMenuItem34, Me.MenuI5, Me.ToolStripMenuItem35, Me.MenuI3, Me.ToolStripMenuItem16, Me.MenuI2})
        Me.StatementsMenu.Name = "StatementsMenu"
        Me.StatementsMenu.Size = New System.Drawing.Size(52, 20)
        Me.StatementsMenu.Text = "ال&فواتير"
        '
        'MenuI11
        '
        Me.MenuI11.Image = CType(resources.GetObject("MenuI11.Image"), System.Drawing.Image)
        Me.MenuI11.Name = "MenuI11"
        Me.MenuI11.Size = New System.Drawing.Size(185, 22)
        Me.MenuI11.Text = "فواتير المبيعات"
        '
        'MenuI12
        '
        Me.MenuI12.Image = CType(resources.GetObject("MenuI12.Image"), System.Drawing.Image)
        Me.MenuI12.Name = "MenuI12"
        Me.MenuI12.Size = New System.Drawing.Size(185, 22)
        Me.MenuI12.Text = "مرتجعات المبيعات"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(182, 6)
        '
        'MenuI13
        '
        Me.MenuI13.Image = CType(resources.GetObject("MenuI13.Image"), System.Drawing.Image)
        Me.MenuI13.Name = "MenuI13"
        Me.MenuI13.Size = New System.Drawing.Size(185, 22)
        Me.MenuI13.Text = "مذكرات تسليم المواد"
        '
        'MenuI15
        '
        Me.MenuI15.Image = CType(resources.GetObject("MenuI15.Image"), System.Drawing.Image)
        Me.MenuI15.Name = "MenuI15"
        Me.MenuI15.Size = New System.Drawing.Size(185, 22)
        Me.MenuI15.Text = "مذكرات مرتجعات الإخراج"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(182, 6)
        '
        'MenuI14
        '
        Me.MenuI14.Image = CType(resources.GetObject("MenuI14.Image"), System.Drawing.Image)
        Me.MenuI14.Name = "MenuI14"
        Me.MenuI14.Size = New System.Drawing.Size(185, 22)
        Me.MenuI14.Text = "مذكرات إدخال المواد"
        '
        'MenuI16
        '
        Me.MenuI16.Image = CType(resources.GetObject("MenuI16.Image"), System.Drawing.Image)
        Me.MenuI16.Name = "MenuI16"
        Me.MenuI16.Size = New System.Drawing.Size(185, 22)
        Me.MenuI16.Text = "طلبات وعروض الشراء"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(182, 6)
        '
        'MenuI41
        '
        Me.MenuI41.Image = CType(resources.GetObject("MenuI41.Image"), System.Drawing.Image)
        Me.MenuI41.Name = "MenuI41"
        Me.MenuI41.Size = New System.Drawing.Size(185, 22)
        Me.MenuI41.Text = "بطاقات مناقلة المواد"
        '
        'MenuI42
        '
        Me.MenuI42.Image = CType(resources.GetObject("MenuI42.Image"), System.Drawing.Image)
        Me.MenuI42.Name = "MenuI42"
        Me.MenuI42.Size = New System.Drawing.Size(185, 22)
        Me.MenuI42.Text = "مذكرات التحميل والتفريغ"
        '
        'ToolStripMenuItem34
        '
        Me.ToolStripMenuItem34.Name = "ToolStripMenuItem34"
        Me.ToolStripMenuItem34.Size = New System.Drawing.Size(182, 6)
        '
        'MenuI5
        '
        Me.MenuI5.Image = CType(resources.GetObject("MenuI5.Image"), System.Drawing.Image)
        Me.MenuI5.Name = "MenuI5"
        Me.MenuI5.Size = New System.Drawing.Size(185, 22)
        Me.MenuI5.Text = "طلبات البيع والإخراج"
        '
        'ToolStripMenuItem35
        '
        Me.ToolStripMenuItem35.Name = "ToolStripMenuItem35"
        Me.ToolStripMenuItem35.Size = New System.Drawing.Size(182, 6)
        '
        'MenuI3
        '
        Me.MenuI3.Image = CType(resources.GetObject("MenuI3.Image"), System.Drawing.Image)
        Me.MenuI3.Name = "MenuI3"
        Me.MenuI3.Size = New System.Drawing.Size(185, 22)
        Me.MenuI3.Text = "تجميع وتفكيك المواد"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(182, 6)
        '
        'MenuI2
        '
        Me.MenuI2.Image = CType(resources.GetObject("MenuI2.Image"), System.Drawing.Image)
        Me.MenuI2.Name = "MenuI2"
        Me.MenuI2.Size = New System.Drawing.Size(185, 22)
        Me.MenuI2.Text = "نقاط البيع النقدية"
        '
        'JournalMenu
        '
        Me.JournalMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuQ1, Me.ToolStripMenuItem7, Me.MenuQ2, Me.ToolStripMenuItem22, Me.MenuQ3, Me.ToolStripMenuItem15, Me.MenuQ4})
        Me.JournalMenu.Name = "JournalMenu"
        Me.JournalMenu.Size = New System.Drawing.Size(51, 20)
        Me.JournalMenu.Text = "ال&دفعات"
        '
        'MenuQ1
        '
        Me.MenuQ1.Image = CType(resources.GetObject("MenuQ1.Image"), System.Drawing.Image)
        Me.MenuQ1.Name = "MenuQ1"
        Me.MenuQ1.Size = New System.Drawing.Size(143, 22)
        Me.MenuQ1.Text = "قائمة الإيصالات"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(140, 6)
        '
        'MenuQ2
        '
        Me.MenuQ2.Image = CType(resources.GetObject("MenuQ2.Image"), System.Drawing.Image)
        Me.MenuQ2.Name = "MenuQ2"
        Me.MenuQ2.Size = New System.Drawing.Size(143, 22)
        Me.MenuQ2.Text = "تسديد الفواتير"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(140, 6)
        '
        'MenuQ3
        '
        Me.MenuQ3.Image = CType(resources.GetObject("MenuQ3.Image"), System.Drawing.Image)
        Me.MenuQ3.Name = "MenuQ3"
        Me.MenuQ3.Size = New System.Drawing.Size(143, 22)
        Me.MenuQ3.Text = "جدول الشيكات"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(140, 6)
        '
        'MenuQ4
        '
        Me.MenuQ4.Image = CType(resources.GetObject("MenuQ4.Image"), System.Drawing.Image)
        Me.MenuQ4.Name = "MenuQ4"
        Me.MenuQ4.Size = New System.Drawing.Size(143, 22)
        Me.MenuQ4.Text = "التقرير اليومي"
        '
        'TransportMenu
        '
        Me.TransportMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuB1, Me.ToolStripMenuItem18, Me.MenuB2, Me.ToolStripMenuItem29, Me.MenuB3, Me.ToolStripMenuItem28, Me.MenuB4, Me.MenuB5, Me.MenuB6, Me.ToolStripMenuItem10, Me.MenuB7})
        Me.TransportMenu.Name = "TransportMenu"
        Me.TransportMenu.Size = New System.Drawing.Size(97, 20)
        Me.TransportMenu.Text = "ال&كشوف والتقارير"
        '
        'MenuB1
        '
        Me.MenuB1.Image = CType(resources.GetObject("MenuB1.Image"), System.Drawing.Image)
        Me.MenuB1.Name = "MenuB1"
        Me.MenuB1.Size = New System.Drawing.Size(169, 22)
        Me.MenuB1.Text = "كشوف الحساب"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(166, 6)
        '
        'MenuB2
        '
        Me.MenuB2.Image = CType(resources.GetObject("MenuB2.Image"), System.Drawing.Image)
        Me.MenuB2.Name = "MenuB2"
        Me.MenuB2.Size = New System.Drawing.Size(169, 22)
        Me.MenuB2.Text = "جرد المستودعات"
        '
        'ToolStripMenuItem29
        '
        Me.ToolStripMenuItem29.Name = "ToolStripMenuItem29"
        Me.ToolStripMenuItem29.Size = New System.Drawing.Size(166, 6)
        '
        'MenuB3
        '
        Me.MenuB3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuB31, Me.MenuB32, Me.MenuB33})
        Me.MenuB3.Image = CType(resources.GetObject("MenuB3.Image"), System.Drawing.Image)
        Me.MenuB3.Name = "MenuB3"
        Me.MenuB3.Size = New System.Drawing.Size(169, 22)
        Me.MenuB3.Text = "تقارير المبيعات"
        '
        'MenuB31
        '
        Me.MenuB31.Name = "MenuB31"
        Me.MenuB31.Size = New System.Drawing.Size(142, 22)
        Me.MenuB31.Text = "مبيعات البائع"
        '
        'MenuB32
        '
        Me.MenuB32.Name = "MenuB32"
        Me.MenuB32.Size = New System.Drawing.Size(142, 22)
        Me.MenuB32.Text = "مبيعات المشرف"
        '
        'MenuB33
        '
        Me.MenuB33.Name = "MenuB33"
        Me.MenuB33.Size = New System.Drawing.Size(142, 22)
        Me.MenuB33.Text = "مبيعات المدير"
        '
        'ToolStripMenuItem28
        '
        Me.ToolStripMenuItem28.Name = "ToolStripMenuItem28"
        Me.ToolStripMenuItem28.Size = New System.Drawing.Size(166, 6)
        '
        'MenuB4
        '
        Me.MenuB4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuB41, Me.MenuB42, Me.MenuB43, Me.ToolStripMenuItem23, Me.MenuB44, Me.MenuB45, Me.MenuB46, Me.ToolStripMenuItem24, Me.MenuB47, Me.MenuB48, Me.MenuB49})
        Me.MenuB4.Image = CType(resources.GetObject("MenuB4.Image"), System.Drawing.Image)
        Me.MenuB4.Name = "MenuB4"
        Me.MenuB4.Size = New System.Drawing.Size(169, 22)
        Me.MenuB4.Text = "تقارير الحركات"
        '
        'MenuB41
        '
        Me.MenuB41.Name = "MenuB41"
        Me.MenuB41.Size = New System.Drawing.Size(194, 22)
        Me.MenuB41.Text = "الحركة اليومية للمواد"
        '
        'MenuB42
        '
        Me.MenuB42.Name = "MenuB42"
        Me.MenuB42.Size = New System.Drawing.Size(194, 22)
        Me.MenuB42.Text = "الحركة اليومية للمجموعات"
        '
        'MenuB43
        '
        Me.MenuB43.Name = "MenuB43"
        Me.MenuB43.Size = New System.Drawing.Size(194, 22)
        Me.MenuB43.Text = "الحركة اليومية للمستودعات"
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(191, 6)
        '
        'MenuB44
        '
        Me.MenuB44.Name = "MenuB44"
        Me.MenuB44.Size = New System.Drawing.Size(194, 22)
        Me.MenuB44.Text = "حركة مادة محددة"
        '
        'MenuB45
        '
        Me.MenuB45.Name = "MenuB45"
        Me.MenuB45.Size = New System.Drawing.Size(194, 22)
        Me.MenuB45.Text = "حركة مجموعة محددة"
        '
        'MenuB46
        '
        Me.MenuB46.Name = "MenuB46"
        Me.MenuB46.Size = New System.Drawing.Size(194, 22)
        Me.MenuB46.Text = "حركة مستودع محدد"
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.Size = New System.Drawing.Size(191, 6)
        '
        'MenuB47
        '
        Me.MenuB47.Name = "MenuB47"
        Me.MenuB47.Size = New System.Drawing.Size(194, 22)
        Me.MenuB47.Text = "حركة إجمالي المواد"
        '
        'MenuB48
        '
        Me.MenuB48.Name = "MenuB48"
        Me.MenuB48.Size = New System.Drawing.Size(194, 22)
        Me.MenuB48.Text = "حركة إجمالي المجموعات"
        '
        'MenuB49
        '
        Me.MenuB49.Name = "MenuB49"
        Me.MenuB49.Size = New System.Drawing.Size(194, 22)
        Me.MenuB49.Text = "حركة إجمالي المستودعات"
        '
        'MenuB5
        '
        Me.MenuB5.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuB51, Me.ToolStripMenuItem25, Me.MenuB52, Me.MenuB53, Me.ToolStripMenuItem8, Me.MenuB54})
        Me.MenuB5.Image = CType(resources.GetObject("MenuB5.Image"), System.Drawing.Image)
        Me.MenuB5.Name = "MenuB5"
        Me.MenuB5.Size = New System.Drawing.Size(169, 22)
        Me.MenuB5.Text = "تقارير الأرباح"
        '
        'MenuB51
        '
        Me.MenuB51.Name = "MenuB51"
        Me.MenuB51.Size = New System.Drawing.Size(174, 22)
        Me.MenuB51.Text = "قائمة المواد وأرباحها"
        '
        'ToolStripMenuItem25
        '
        Me.ToolStripMenuItem25.Name = "ToolStripMenuItem25"
        Me.ToolStripMenuItem25.Size = New System.Drawing.Size(171, 6)
        '
        'MenuB52
        '
        Me.MenuB52.Name = "MenuB52"
        Me.MenuB52.Size = New System.Drawing.Size(174, 22)
        Me.MenuB52.Text = "قائمة الزبائن والأرباح"
        '
        'MenuB53
        '
        Me.MenuB53.Name = "MenuB53"
        Me.MenuB53.Size = New System.Drawing.Size(174, 22)
        Me.MenuB53.Text = "قائمة البائعين والأرباح"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(171, 6)
        '
        'MenuB54
        '
        Me.MenuB54.Name = "MenuB54"
        Me.MenuB54.Size = New System.Drawing.Size(174, 22)
        Me.MenuB54.Text = "قائمة الفواتير وأرباحها"
        '
        'MenuB6
        '
        Me.MenuB6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuB61, Me.MenuB62, Me.ToolStripMenuItem39, Me.MenuB63, Me.MenuB64, Me.ToolStripMenuItem40, Me.MenuB65, Me.MenuB66})
        Me.MenuB6.Image = CType(resources.GetObject("MenuB6.Image"), System.Drawing.Image)
        Me.MenuB6.Name = "MenuB6"
        Me.MenuB6.Size = New System.Drawing.Size(169, 22)
        Me.MenuB6.Text = "تقارير مختلفة"
        '
        'MenuB61
        '
        Me.MenuB61.Name = "MenuB61"
        Me.MenuB61.Size = New System.Drawing.Size(187, 22)
        Me.MenuB61.Text = "المواد الجامدة"
        '
        'MenuB62
        '
        Me.MenuB62.Name = "MenuB62"
        Me.MenuB62.Size = New System.Drawing.Size(187, 22)
        Me.MenuB62.Text = "المواد الأكثر حركة"
        '
        'ToolStripMenuItem39
        '
        Me.ToolStripMenuItem39.Name = "ToolStripMenuItem39"
        Me.ToolStripMenuItem39.Size = New System.Drawing.Size(184, 6)
        '
        'MenuB63
        '
        Me.MenuB63.Name = "MenuB63"
        Me.MenuB63.Size = New System.Drawing.Size(187, 22)
        Me.MenuB63.Text = "كشف المواد والزبائن"
        '
        'MenuB64
        '
        Me.MenuB64.Name = "MenuB64"
        Me.MenuB64.Size = New System.Drawing.Size(187, 22)
        Me.MenuB64.Text = "كشف الزبائن والمواد"
        '
        'ToolStripMenuItem40
        '
        Me.ToolStripMenuItem40.Name = "ToolStripMenuItem40"
        Me.ToolStripMenuItem40.Size = New System.Drawing.Size(184, 6)
        '
        'MenuB65
        '
        Me.MenuB65.Name = "MenuB65"
        Me.MenuB65.Size = New System.Drawing.Size(187, 22)
        Me.MenuB65.Text = "كشف المجموعات والزبائن"
        '
        'MenuB66
        '
        Me.MenuB66.Name = "MenuB66"
        Me.MenuB66.Size = New System.Drawing.Size(187, 22)
        Me.MenuB66.Text = "كشف الزبائن والمجموعات"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(166, 6)
        '
        'MenuB7
        '
        Me.MenuB7.Image = CType(resources.GetObject("MenuB7.Image"), System.Drawing.Image)
        Me.MenuB7.Name = "MenuB7"
        Me.MenuB7.Size = New System.Drawing.Size(169, 22)
        Me.MenuB7.Text = "جدول زيارات البائعين"
        '
        'ServicesMenu
        '
        Me.ServicesMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuZ1, Me.ToolStripMenuItem17, Me.MenuZ4, Me.ToolStripMenuItem30, Me.MenuZ8, Me.MenuZ9, Me.ToolStripMenuItem27, Me.MenuZ2, Me.ToolStripMenuItem31, Me.MenuZ3})
        Me.ServicesMenu.Name = "ServicesMenu"
        Me.ServicesMenu.Size = New System.Drawing.Size(54, 20)
        Me.ServicesMenu.Text = "ال&خدمات"
        '
        'MenuZ1
        '
        Me.MenuZ1.Image = CType(resources.GetObject("MenuZ1.Image"), System.Drawing.Image)
        Me.MenuZ1.Name = "MenuZ1"
        Me.MenuZ1.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.MenuZ1.Size = New System.Drawing.Size(173, 22)
        Me.MenuZ1.Text = "الآلة الحاسبة"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(170, 6)
        '
        'MenuZ4
        '
        Me.MenuZ4.Image = CType(resources.GetObject("MenuZ4.Image"), System.Drawing.Image)
        Me.MenuZ4.Name = "MenuZ4"
        Me.MenuZ4.Size = New System.Drawing.Size(173, 22)
        Me.MenuZ4.Text = "دليل الهاتف"
        '
        'ToolStripMenuItem30
        '
        Me.ToolStripMenuItem30.Name = "ToolStripMenuItem30"
        Me.ToolStripMenuItem30.Size = New System.Drawing.Size(170, 6)
        '
        'MenuZ8
        '
        Me.MenuZ8.Image = CType(resources.GetObject("MenuZ8.Image"), System.Drawing.Image)
        Me.MenuZ8.Name = "MenuZ8"
        Me.MenuZ8.Size = New System.Drawing.Size(173, 22)
        Me.MenuZ8.Text = "نقل حركة زبون لآخر"
        '
        'MenuZ9
        '
        Me.MenuZ9.Image = CType(resources.GetObject("MenuZ9.Image"), System.Drawing.Image)
        Me.MenuZ9.Name = "MenuZ9"
        Me.MenuZ9.Size = New System.Drawing.Size(173, 22)
        Me.MenuZ9.Text = "نقل حركة مادة لأخرى"
        '
        'ToolStripMenuItem27
        '
        Me.ToolStripMenuItem27.Name = "ToolStripMenuItem27"
        Me.ToolStripMenuItem27.Size = New System.Drawing.Size(170, 6)
        '
        'MenuZ2
        '
        Me.MenuZ2.Image = CType(resources.GetObject("MenuZ2.Image"), System.Drawing.Image)
        Me.MenuZ2.Name = "MenuZ2"
        Me.MenuZ2.Size = New System.Drawing.Size(173, 22)
        Me.MenuZ2.Text = "إعادة ترتيب الأرصدة"
        '
        'ToolStripMenuItem31
        '
        Me.ToolStripMenuItem31.Name = "ToolStripMenuItem31"
        Me.ToolStripMenuItem31.Size = New System.Drawing.Size(170, 6)
        '
        'MenuZ3
        '
        Me.MenuZ3.Image = CType(resources.GetObject("MenuZ3.Image"), System.Drawing.Image)
        Me.MenuZ3.Name = "MenuZ3"
        Me.MenuZ3.Size = New System.Drawing.Size(173, 22)
        Me.MenuZ3.Text = "حول البرنامج"
        '
        'xLangMenu
        '
        Me.xLangMenu.Name = "xLangMenu"
        Me.xLangMenu.Size = New System.Drawing.Size(57, 20)
        Me.xLangMenu.Text = "&English"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolF2, Me.ToolStripSeparator1, Me.ToolA2, Me.ToolA3, Me.ToolStripSeparator3, Me.ToolA6, Me.ToolStripSeparator2, Me.ToolI11, Me.ToolI12, Me.ToolI13, Me.ToolI15, Me.ToolStripSeparator9, Me.ToolI14, Me.ToolStripSeparator7, Me.ToolI5, Me.ToolStripSeparator4, Me.ToolI2, Me.ToolStripSeparator5, Me.ToolQ1, Me.ToolQ2, Me.ToolStripSeparator6, Me.ToolB1, Me.ToolB2, Me.ToolStripSeparator8, Me.ToolE2, Me.ToolE3, Me.ToolE4, Me.ToolE5, Me.ToolE6, Me.ToolExit})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip1.Size = New System.Drawing.Size(813, 54)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.TabIndex = 6
        Me.ToolStrip1.Text = "مجموعة البرامج المطورة"
        '
        'ToolF2
        '
        Me.ToolF2.AutoSize = False
        Me.ToolF2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolF2.Image = CType(resources.GetObject("ToolF2.Image"), System.Drawing.Image)
        Me.ToolF2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolF2.Name = "ToolF2"
        Me.ToolF2.Size = New System.Drawing.Size(80, 51)
        Me.ToolF2.Text = "قاعدة البيانات"
        Me.ToolF2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolF2.ToolTipText = "فتح قاعدة البيانات"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 54)
        '
        'ToolA2
        '
        Me.ToolA2.AutoSize = False
        Me.ToolA2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolA2.Image = CType(resources.GetObject("ToolA2.Image"), System.Drawing.Image)
        Me.ToolA2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolA2.Name = "ToolA2"
        Me.ToolA2.Size = New System.Drawing.Size(80, 51)
        Me.ToolA2.Text = "الزبائن"
        Me.ToolA2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolA2.ToolTipText = "قائمة بطاقات الزبائن"
        '
        'ToolA3
        '
        Me.ToolA3.AutoSize = False
        Me.ToolA3.BackColor = System.Drawing.Color.Lavender
        Me.ToolA3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolA3.Image = CType(resources.GetObject("ToolA3.Image"), System.Drawing.Image)
        Me.ToolA3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolA3.Name = "ToolA3"
        Me.ToolA3.Size = New System.Drawing.Size(80, 51)
        Me.ToolA3.Text = "البائعين"
        Me.ToolA3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolA3.ToolTipText = "قائمة بطاقات البائعين"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 54)
        '
        'ToolA6
        '
        Me.ToolA6.AutoSize = False
        Me.ToolA6.BackColor = System.Drawing.Color.Lavender
        Me.ToolA6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolA6.Image = CType(resources.GetObject("ToolA6.Image"), System.Drawing.Image)
        Me.ToolA6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolA6.Name = "ToolA6"
        Me.ToolA6.Size = New System.Drawing.Size(80, 51)
        Me.ToolA6.Text = "المواد"
        Me.ToolA6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolA6.ToolTipText = "قائمة بطاقات المواد"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 54)
        '
        'ToolI11
        '
        Me.ToolI11.AutoSize = False
        Me.ToolI11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolI11.Image = CType(resources.GetObject("ToolI11.Image"), System.Drawing.Image)
        Me.ToolI11.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolI11.Name = "ToolI11"
        Me.ToolI11.Size = New System.Drawing.Size(80, 51)
        Me.ToolI11.Text = "فواتير مبيعات"
        Me.ToolI11.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolI11.ToolTipText = "فواتير المبيعات"
        '
        'ToolI12
        '
        Me.ToolI12.AutoSize = False
        Me.ToolI12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolI12.Image = CType(resources.GetObject("ToolI12.Image"), System.Drawing.Image)
        Me.ToolI12.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolI12.Name = "ToolI12"
        Me.ToolI12.Size = New System.Drawing.Size(80, 51)
        Me.ToolI12.Text = "المرتجعات"
        Me.ToolI12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolI12.ToolTipText = "مرتجعات المبيعات"
        '
        'ToolI13
        '
        Me.ToolI13.AutoSize = False
        Me.ToolI13.BackColor = System.Drawing.Color.Lavender
        Me.ToolI13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolI13.Image = CType(resources.GetObject("ToolI13.Image"), System.Drawing.Image)
        Me.ToolI13.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolI13.Name = "ToolI13"
        Me.ToolI13.Size = New System.Drawing.Size(80, 51)
        Me.ToolI13.Text = "مذكرة تسليم"
        Me.ToolI13.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolI13.ToolTipText = "مذكرات تسليم المواد"
        '
        'ToolI15
        '
        Me.ToolI15.AutoSize = False
        Me.ToolI15.BackColor = System.Drawing.Color.Lavender
        Me.ToolI15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolI15.Image = CType(resources.GetObject("ToolI15.Image"), System.Drawing.Image)
        Me.ToolI15.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolI15.Name = "ToolI15"
        Me.ToolI15.Size = New System.Drawing.Size(80, 51)
        Me.ToolI15.Text = "مرتجع إخراج"
        Me.ToolI15.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolI15.ToolTipText = "مذكرات مرتجعات الإخراج"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 54)
        '
        'ToolI14
        '
        Me.ToolI14.AutoSize = False
        Me.ToolI14.BackColor = System.Drawing.Color.Lavender
        Me.ToolI14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolI14.Image = CType(resources.GetObject("ToolI14.Image"), System.Drawing.Image)
        Me.ToolI14.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolI14.Name = "ToolI14"
        Me.ToolI14.Size = New System.Drawing.Size(80, 51)
        Me.ToolI14.Text = "مذكرة إدخال"
        Me.ToolI14.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolI14.ToolTipText = "مذكرات إدخال المواد"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.BackColor = System.Drawing.Color.Lavender
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 54)
        '
        'ToolI5
        '
        Me.ToolI5.AutoSize = False
        Me.ToolI5.BackColor = System.Drawing.Color.Lavender
        Me.ToolI5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolI5.Image = CType(resources.GetObject("ToolI5.Image"), System.Drawing.Image)
        Me.ToolI5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolI5.Name = "ToolI5"
        Me.ToolI5.Size = New System.Drawing.Size(80, 51)
        Me.ToolI5.Text = "طلبات البيع"
        Me.ToolI5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolI5.ToolTipText = "طلبات البيع والإخراج"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.BackColor = System.Drawing.Color.Lavender
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 54)
        '
        'ToolI2
        '
        Me.ToolI2.AutoSize = False
        Me.ToolI2.BackColor = System.Drawing.Color.Lavender
        Me.ToolI2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolI2.Image = CType(resources.GetObject("ToolI2.Image"), System.Drawing.Image)
        Me.ToolI2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolI2.Name = "ToolI2"
        Me.ToolI2.Size = New System.Drawing.Size(80, 51)
        Me.ToolI2.Text = "نقاط البيع"
        Me.ToolI2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolI2.ToolTipText = "نقاط البيع النقدية"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.BackColor = System.Drawing.Color.Lavender
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 54)
        '
        'ToolQ1
        '
        Me.ToolQ1.AutoSize = False
        Me.ToolQ1.BackColor = System.Drawing.Color.Lavender
        Me.ToolQ1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolQ1.Image = CType(resources.GetObject("ToolQ1.Image"), System.Drawing.Image)
        Me.ToolQ1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolQ1.Name = "ToolQ1"
        Me.ToolQ1.Size = New System.Drawing.Size(80, 51)
        Me.ToolQ1.Text = "الإيصالات"
        Me.ToolQ1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolQ1.ToolTipText = "إيصالات الدفع والقبض"
        '
        'ToolQ2
        '
        Me.ToolQ2.AutoSize = False
        Me.ToolQ2.BackColor = System.Drawing.Color.Lavender
        Me.ToolQ2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolQ2.Image = CType(resources.GetObject("ToolQ2.Image"), System.Drawing.Image)
        Me.ToolQ2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolQ2.Name = "ToolQ2"
        Me.ToolQ2.Size = New System.Drawing.Size(80, 51)
        Me.ToolQ2.Text = "تسديد فواتير"
        Me.ToolQ2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolQ2.ToolTipText = "تسديد فواتير المواد"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.BackColor = System.Drawing.Color.Lavender
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 54)
        '
        'ToolB1
        '
        Me.ToolB1.AutoSize = False
        Me.ToolB1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolB1.Image = CType(resources.GetObject("ToolB1.Image"), System.Drawing.Image)
        Me.ToolB1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolB1.Name = "ToolB1"
        Me.ToolB1.Size = New System.Drawing.Size(80, 51)
        Me.ToolB1.Text = "كشف حساب"
        Me.ToolB1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolB1.ToolTipText = "كشوف الحساب"
        '
        'ToolB2
        '
        Me.ToolB2.AutoSize = False
        Me.ToolB2.BackColor = System.Drawing.Color.Lavender
        Me.ToolB2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolB2.Image = CType(resources.GetObject("ToolB2.Image"), System.Drawing.Image)
        Me.ToolB2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolB2.Name = "ToolB2"
        Me.ToolB2.Size = New System.Drawing.Size(80, 51)
        Me.ToolB2.Text = "الجرد"
        Me.ToolB2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolB2.ToolTipText = "جرد المستودعات"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 6)
        '
        'ToolE2
        '
        Me.ToolE2.AutoSize = False
        Me.ToolE2.BackColor = System.Drawing.Color.Lavender
        Me.ToolE2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolE2.Image = CType(resources.GetObject("ToolE2.Image"), System.Drawing.Image)
        Me.ToolE2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolE2.Name = "ToolE2"
        Me.ToolE2.Size = New System.Drawing.Size(80, 51)
        Me.ToolE2.Text = "سندات نقدية"
        Me.ToolE2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolE2.ToolTipText = "تنظيم السندات النقدية"
        Me.ToolE2.Visible = False
        '
        'ToolE3
        '
        Me.ToolE3.AutoSize = False
        Me.ToolE3.BackColor = System.Drawing.Color.Lavender
        Me.ToolE3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolE3.Image = CType(resources.GetObject("ToolE3.Image"), System.Drawing.Image)
        Me.ToolE3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolE3.Name = "ToolE3"
        Me.ToolE3.Size = New System.Drawing.Size(80, 51)
        Me.ToolE3.Text = "الدوام اليومي"
        Me.ToolE3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolE3.ToolTipText = "جدول الدوام اليومي"
        Me.ToolE3.Visible = False
        '
        'ToolE4
        '
        Me.ToolE4.AutoSize = False
        Me.ToolE4.BackColor = System.Drawing.Color.Lavender
        Me.ToolE4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolE4.Image = CType(resources.GetObject("ToolE4.Image"), System.Drawing.Image)
        Me.ToolE4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolE4.Name = "ToolE4"
        Me.ToolE4.Size = New System.Drawing.Size(80, 51)
        Me.ToolE4.Text = "ترحيل الأجور"
        Me.ToolE4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolE4.ToolTipText = "ترحيل الأجور للموظفين"
        Me.ToolE4.Visible = False
        '
        'ToolE5
        '
        Me.ToolE5.AutoSize = False
        Me.ToolE5.BackColor = System.Drawing.Color.Lavender
        Me.ToolE5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolE5.Image = CType(resources.GetObject("ToolE5.Image"), System.Drawing.Image)
        Me.ToolE5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolE5.Name = "ToolE5"
        Me.ToolE5.Size = New System.Drawing.Size(80, 51)
        Me.ToolE5.Text = "تسديد الأجور"
        Me.ToolE5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolE5.ToolTipText = "تسديد رواتب الموظفين"
        Me.ToolE5.Visible = False
        '
        'ToolE6
        '
        Me.ToolE6.AutoSize = False
        Me.ToolE6.BackColor = System.Drawing.Color.Lavender
        Me.ToolE6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolE6.Image = CType(resources.GetObject("ToolE6.Image"), System.Drawing.Image)
        Me.ToolE6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolE6.Name = "ToolE6"
        Me.ToolE6.Size = New System.Drawing.Size(80, 51)
        Me.ToolE6.Text = "أوراق مالية"
        Me.ToolE6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolE6.ToolTipText = "تنظيم الأوراق المالية"
        Me.ToolE6.Visible = False
        '
        'ToolExit
        '
        Me.ToolExit.AutoSize = False
        Me.ToolExit.BackColor = System.Drawing.Color.Lavender
        Me.ToolExit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolExit.Image = CType(resources.GetObject("ToolExit.Image"), System.Drawing.Image)
        Me.ToolExit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolExit.Name = "ToolExit"
        Me.ToolExit.Size = New System.Drawing.Size(80, 51)
        Me.ToolExit.Text = "الخروج"
        Me.ToolExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolExit.ToolTipText = "خروج من البرنامج"
        '
        'AnalogClock1
        '
        Me.AnalogClock1.BackColor = System.Drawing.Color.Navy
        Me.AnalogClock1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.AnalogClock1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AnalogClock1.Location = New System.Drawing.Point(12, 91)
        Me.AnalogClock1.MinimumSize = New System.Drawing.Size(125, 125)
        Me.AnalogClock1.Name = "AnalogClock1"
        Me.AnalogClock1.Size = New System.Drawing.Size(200, 200)
        Me.AnalogClock1.TabIndex = 9
        Me.AnalogClock1.Text = "Clock"
        Me.AnalogClock1.Theme = Analog.AnalogClock.Themes.ClassicWithSoftShading
        Me.AnalogClock1.ThemeDotColor = System.Drawing.Color.Yellow
        Me.AnalogClock1.ThemeImage = CType(resources.GetObject("AnalogClock1.ThemeImage"), System.Drawing.Image)
        Me.AnalogClock1.ThemeMask = Analog.AnalogClock.Masks.None
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Font = New System.Drawing.Font("Times New Roman", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(0, 385)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(813, 24)
        Me.Panel1.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Black
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 14)
        Me.Label1.TabIndex = 5
        '
        'Timer2
        '
        Me.Timer2.Interval = 30
        '
        'FileListBox1
        '
        Me.FileListBox1.FormattingEnabled = True
        Me.FileListBox1.Location = New System.Drawing.Point(28, 309)
        Me.FileListBox1.Name = "FileListBox1"
        Me.FileListBox1.Pattern = "*.*"
        Me.FileListBox1.Size = New System.Drawing.Size(120, 43)
        Me.FileListBox1.TabIndex = 16
        Me.FileListBox1.Visible = False
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lavender
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(813, 433)
        Me.Controls.Add(Me.FileListBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.AnalogClock1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "FrmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Text = "مجموعة البرامج المطورة - برنامج المبيعات"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
