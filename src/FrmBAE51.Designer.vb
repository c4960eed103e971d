<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBAE51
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
        Me.P09 = New System.Windows.Forms.ToolStripButton()
        Me.P08 = New System.Windows.Forms.ToolStripButton()
        Me.P07 = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.FDate = New System.Windows.Forms.DateTimePicker()
        Me.TDate = New System.Windows.Forms.DateTimePicker()
        Me.SCode = New System.Windows.Forms.TextBox()
        Me.SName = New System.Windows.Forms.TextBox()
        Me.SalesMan = New System.Windows.Forms.ComboBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.List1 = New System.Windows.Forms.CheckedListBox()
        Me.List2 = New System.Windows.Forms.CheckedListBox()
        Me.DG = New System.Windows.Forms.DataGridView()
        Me.SubTotal = New System.Windows.Forms.StatusStrip()
        Me.Maden = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Daen = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SumRet = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SubTotal.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P01, Me.P02, Me.P06, Me.P09, Me.P08, Me.P07})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.P01.Name = "P01" : Me.P01.Text = "Close"
        Me.P02.Name = "P02" : Me.P02.Text = "Filter"
        Me.P06.Name = "P06" : Me.P06.Text = "Print"
        Me.P09.Name = "P09" : Me.P09.Text = "Excel"
        Me.P08.Name = "P08" : Me.P08.Text = "Columns"
        Me.P07.Name = "P07" : Me.P07.Text = "All Dates"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Label2, Me.Label3, Me.Label4, Me.FDate, Me.TDate, Me.SCode, Me.SName, Me.SalesMan, Me.CheckBox1, Me.CheckBox2, Me.List1, Me.List2})
        Me.GroupBox1.Location = New System.Drawing.Point(12, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(836, 118)
        Me.Label3.AutoSize = False : Me.Label3.Location = New System.Drawing.Point(8, 23) : Me.Label3.Size = New System.Drawing.Size(90, 20) : Me.Label3.Name = "Label3" : Me.Label3.Text = "From"
        Me.FDate.Format = System.Windows.Forms.DateTimePickerFormat.Short : Me.FDate.Location = New System.Drawing.Point(100, 20) : Me.FDate.Name = "FDate" : Me.FDate.Size = New System.Drawing.Size(120, 22)
        Me.Label4.AutoSize = False : Me.Label4.Location = New System.Drawing.Point(228, 23) : Me.Label4.Size = New System.Drawing.Size(90, 20) : Me.Label4.Name = "Label4" : Me.Label4.Text = "To"
        Me.TDate.Format = System.Windows.Forms.DateTimePickerFormat.Short : Me.TDate.Location = New System.Drawing.Point(320, 20) : Me.TDate.Name = "TDate" : Me.TDate.Size = New System.Drawing.Size(120, 22)
        Me.Label1.AutoSize = False : Me.Label1.Location = New System.Drawing.Point(8, 51) : Me.Label1.Size = New System.Drawing.Size(90, 20) : Me.Label1.Name = "Label1" : Me.Label1.Text = "Account"
        Me.SCode.Location = New System.Drawing.Point(100, 48) : Me.SCode.Name = "SCode" : Me.SCode.Size = New System.Drawing.Size(120, 22)
        Me.SName.Location = New System.Drawing.Point(226, 48) : Me.SName.Name = "SName" : Me.SName.Size = New System.Drawing.Size(218, 22)
        Me.Label2.AutoSize = False : Me.Label2.Location = New System.Drawing.Point(8, 79) : Me.Label2.Size = New System.Drawing.Size(90, 20) : Me.Label2.Name = "Label2" : Me.Label2.Text = "Salesman"
        Me.SalesMan.Location = New System.Drawing.Point(100, 76) : Me.SalesMan.Name = "SalesMan" : Me.SalesMan.Size = New System.Drawing.Size(344, 22)
        Me.CheckBox1.AutoSize = False : Me.CheckBox1.Location = New System.Drawing.Point(452, 21) : Me.CheckBox1.Size = New System.Drawing.Size(126, 20) : Me.CheckBox1.Name = "CheckBox1" : Me.CheckBox1.Text = "Paid"
        Me.CheckBox2.AutoSize = False : Me.CheckBox2.Location = New System.Drawing.Point(452, 49) : Me.CheckBox2.Size = New System.Drawing.Size(126, 20) : Me.CheckBox2.Name = "CheckBox2" : Me.CheckBox2.Text = "Unpaid"
        Me.List1.Location = New System.Drawing.Point(584, 16) : Me.List1.Name = "List1" : Me.List1.Size = New System.Drawing.Size(120, 94) : Me.List1.CheckOnClick = True
        Me.List2.Location = New System.Drawing.Point(708, 16) : Me.List2.Name = "List2" : Me.List2.Size = New System.Drawing.Size(120, 94) : Me.List2.CheckOnClick = True
        '
        'DG
        '
        Me.DG.AllowUserToAddRows = False : Me.DG.AllowUserToDeleteRows = False : Me.DG.ReadOnly = True
        Me.DG.Location = New System.Drawing.Point(12, 152) : Me.DG.Name = "DG" : Me.DG.Size = New System.Drawing.Size(836, 360)
        '
        'SubTotal
        '
        Me.SubTotal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Maden, Me.Daen, Me.SumRet})
        Me.SubTotal.Name = "SubTotal"
        Me.Maden.Name = "Maden" : Me.Daen.Name = "Daen" : Me.SumRet.Name = "SumRet"
        '
        'FrmBAE51
        '
        Me.ClientSize = New System.Drawing.Size(860, 540)
        Me.Controls.Add(Me.DG)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.SubTotal)
        Me.Controls.Add(Me.ToolStrip1)
        Me.KeyPreview = True
        Me.Name = "FrmBAE51"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SubTotal.ResumeLayout(False)
        Me.SubTotal.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents P01 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P02 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P06 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P09 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P08 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P07 As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents TDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents SCode As System.Windows.Forms.TextBox
    Friend WithEvents SName As System.Windows.Forms.TextBox
    Friend WithEvents SalesMan As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents List1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents List2 As System.Windows.Forms.CheckedListBox
    Friend WithEvents DG As System.Windows.Forms.DataGridView
    Friend WithEvents SubTotal As System.Windows.Forms.StatusStrip
    Friend WithEvents Maden As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Daen As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SumRet As System.Windows.Forms.ToolStripStatusLabel
End Class
