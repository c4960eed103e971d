<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmQAA1
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.P01 = New System.Windows.Forms.ToolStripButton()
        Me.P03 = New System.Windows.Forms.ToolStripButton()
        Me.P04 = New System.Windows.Forms.ToolStripButton()
        Me.P05 = New System.Windows.Forms.ToolStripButton()
        Me.P06 = New System.Windows.Forms.ToolStripButton()
        Me.P07 = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.FDate = New System.Windows.Forms.DateTimePicker()
        Me.TDate = New System.Windows.Forms.DateTimePicker()
        Me.SCode = New System.Windows.Forms.TextBox()
        Me.SName = New System.Windows.Forms.TextBox()
        Me.NoInv = New System.Windows.Forms.ComboBox()
        Me.SNumInv = New System.Windows.Forms.ComboBox()
        Me.Note = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.DG = New System.Windows.Forms.DataGridView()
        Me.SubTotal = New System.Windows.Forms.StatusStrip()
        Me.TQty = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TotalIn = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TotalOut = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Total = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P01, Me.P03, Me.P04, Me.P05, Me.P06, Me.P07})
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Height = 110
        Me.Label1.SetBounds(660, 20, 90, 20) : Me.FDate.SetBounds(540, 18, 115, 22)
        Me.Label2.SetBounds(420, 20, 90, 20) : Me.TDate.SetBounds(300, 18, 115, 22)
        Me.Label3.SetBounds(660, 50, 90, 20) : Me.SCode.SetBounds(540, 48, 115, 22) : Me.SName.SetBounds(300, 48, 235, 22)
        Me.Label4.SetBounds(180, 20, 90, 20) : Me.NoInv.SetBounds(12, 18, 160, 22)
        Me.Label5.SetBounds(180, 50, 90, 20) : Me.SNumInv.SetBounds(12, 48, 160, 22)
        Me.Label6.SetBounds(660, 80, 90, 20) : Me.Note.SetBounds(300, 78, 355, 22)
        Me.CheckBox1.SetBounds(200, 80, 90, 20) : Me.CheckBox2.SetBounds(100, 80, 95, 20) : Me.CheckBox5.SetBounds(12, 80, 85, 20)
        Me.NoInv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SNumInv.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SNumInv.Items.AddRange(New Object() {"", "Cash", "Bank", " Cheques"})
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.FDate, Me.Label2, Me.TDate, Me.Label3, Me.SCode, Me.SName, Me.Label4, Me.NoInv, Me.Label5, Me.SNumInv, Me.Label6, Me.Note, Me.CheckBox1, Me.CheckBox2, Me.CheckBox5})
        Me.DG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DG.AllowUserToAddRows = False
        Me.DG.AllowUserToDeleteRows = False
        Me.DG.ReadOnly = True
        Me.DG.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.SubTotal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TQty, Me.TotalIn, Me.TotalOut, Me.Total})
        Me.ClientSize = New System.Drawing.Size(770, 480)
        Me.Controls.Add(Me.DG)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.SubTotal)
        Me.KeyPreview = True
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RightToLeftLayout = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents P01 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P03 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P04 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P05 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P06 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P07 As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents FDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents TDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents SCode As System.Windows.Forms.TextBox
    Friend WithEvents SName As System.Windows.Forms.TextBox
    Friend WithEvents NoInv As System.Windows.Forms.ComboBox
    Friend WithEvents SNumInv As System.Windows.Forms.ComboBox
    Friend WithEvents Note As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents DG As System.Windows.Forms.DataGridView
    Friend WithEvents SubTotal As System.Windows.Forms.StatusStrip
    Friend WithEvents TQty As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TotalIn As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TotalOut As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Total As System.Windows.Forms.ToolStripStatusLabel
End Class
