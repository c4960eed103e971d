<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBNA45
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.P01 = New System.Windows.Forms.ToolStripButton()
        Me.P02 = New System.Windows.Forms.ToolStripButton()
        Me.P06 = New System.Windows.Forms.ToolStripButton()
        Me.P12 = New System.Windows.Forms.ToolStripButton()
        Me.P09 = New System.Windows.Forms.ToolStripButton()
        Me.P08 = New System.Windows.Forms.ToolStripButton()
        Me.P07 = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.NameI = New System.Windows.Forms.Label()
        Me.SMoney = New System.Windows.Forms.Label()
        Me.SName = New System.Windows.Forms.Label()
        Me.Customer = New System.Windows.Forms.Label()
        Me.DG = New System.Windows.Forms.DataGridView()
        Me.OldDG = New System.Windows.Forms.DataGridView()
        Me.SubTotal = New System.Windows.Forms.StatusStrip()
        Me.TQtyIn = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SumIn = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TQtyOut = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SumOut = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SumRet = New System.Windows.Forms.ToolStripStatusLabel()
        Me.NH = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OldDG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SubTotal.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P01, Me.P02, Me.P06, Me.P12, Me.P09, Me.P08, Me.P07})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.P01.Name = "P01" : Me.P01.Text = "إغلاق"
        Me.P02.Name = "P02" : Me.P02.Text = "تصفية"
        Me.P06.Name = "P06" : Me.P06.Text = "طباعة"
        Me.P12.Name = "P12" : Me.P12.Text = "تقرير"
        Me.P09.Name = "P09" : Me.P09.Text = "إكسل"
        Me.P08.Name = "P08" : Me.P08.Text = "الأعمدة"
        Me.P07.Name = "P07" : Me.P07.Text = "تحديث"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.NameI)
        Me.GroupBox1.Controls.Add(Me.SMoney)
        Me.GroupBox1.Controls.Add(Me.SName)
        Me.GroupBox1.Controls.Add(Me.Customer)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(860, 72)
        Me.NameI.AutoSize = False : Me.NameI.Location = New System.Drawing.Point(432, 18) : Me.NameI.Size = New System.Drawing.Size(420, 20) : Me.NameI.Name = "NameI" : Me.NameI.Text = "المجموعة : "
        Me.SMoney.AutoSize = False : Me.SMoney.Location = New System.Drawing.Point(200, 44) : Me.SMoney.Size = New System.Drawing.Size(220, 20) : Me.SMoney.Name = "SMoney" : Me.SMoney.Text = "العملة : "
        Me.SName.AutoSize = False : Me.SName.Location = New System.Drawing.Point(432, 44) : Me.SName.Size = New System.Drawing.Size(420, 20) : Me.SName.Name = "SName" : Me.SName.Text = "الحساب : "
        Me.Customer.AutoSize = False : Me.Customer.Location = New System.Drawing.Point(200, 18) : Me.Customer.Size = New System.Drawing.Size(220, 20) : Me.Customer.Name = "Customer" : Me.Customer.Text = "المندوب : "
        '
        'OldDG, DG
        '
        Me.OldDG.AllowUserToAddRows = False : Me.OldDG.AllowUserToDeleteRows = False : Me.OldDG.ReadOnly = True
        Me.OldDG.Location = New System.Drawing.Point(12, 106) : Me.OldDG.Name = "OldDG" : Me.OldDG.Size = New System.Drawing.Size(860, 150) : Me.OldDG.Visible = False
        Me.DG.AllowUserToAddRows = False : Me.DG.AllowUserToDeleteRows = False : Me.DG.ReadOnly = True
        Me.DG.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DG.Location = New System.Drawing.Point(12, 106) : Me.DG.Name = "DG" : Me.DG.Size = New System.Drawing.Size(860, 400)
        '
        'SubTotal
        '
        Me.SubTotal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TQtyIn, Me.SumIn, Me.TQtyOut, Me.SumOut, Me.SumRet, Me.NH})
        Me.SubTotal.Name = "SubTotal"
        Me.TQtyIn.Name = "TQtyIn" : Me.SumIn.Name = "SumIn" : Me.TQtyOut.Name = "TQtyOut"
        Me.SumOut.Name = "SumOut" : Me.SumRet.Name = "SumRet" : Me.NH.Name = "NH"
        '
        'FrmBNA45
        '
        Me.ClientSize = New System.Drawing.Size(884, 600)
        Me.Controls.Add(Me.DG)
        Me.Controls.Add(Me.OldDG)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.SubTotal)
        Me.Controls.Add(Me.ToolStrip1)
        Me.KeyPreview = True
        Me.Name = "FrmBNA45"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RightToLeftLayout = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OldDG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SubTotal.ResumeLayout(False)
        Me.SubTotal.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents P01 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P02 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P06 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P09 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P08 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P07 As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents NameI As System.Windows.Forms.Label
    Friend WithEvents SMoney As System.Windows.Forms.Label
    Friend WithEvents SName As System.Windows.Forms.Label
    Friend WithEvents Customer As System.Windows.Forms.Label
    Friend WithEvents DG As System.Windows.Forms.DataGridView
    Friend WithEvents OldDG As System.Windows.Forms.DataGridView
    Friend WithEvents SubTotal As System.Windows.Forms.StatusStrip
    Friend WithEvents TQtyIn As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SumIn As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TQtyOut As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SumOut As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SumRet As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents NH As System.Windows.Forms.ToolStripStatusLabel
End Class
