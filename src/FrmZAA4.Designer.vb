<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmZAA4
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
        Me.P02 = New System.Windows.Forms.ToolStripButton()
        Me.P03 = New System.Windows.Forms.ToolStripButton()
        Me.P06 = New System.Windows.Forms.ToolStripButton()
        Me.Label1 = New System.Windows.Forms.ToolStripLabel()
        Me.SName = New System.Windows.Forms.ToolStripTextBox()
        Me.DG = New System.Windows.Forms.DataGridView()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.P01, Me.P02, Me.P03, Me.P06, Me.Label1, Me.SName})
        ' Mono sizes the box to its text, empty at first: its least width keeps it drawn.
        Me.SName.TextBox.MinimumSize = New System.Drawing.Size(180, 0)
        Me.SName.Size = New System.Drawing.Size(180, 25)
        Me.DG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DG.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.RowHeaderSelect
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.DG)
        Me.Controls.Add(Me.ToolStrip1)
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
    Friend WithEvents P02 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P03 As System.Windows.Forms.ToolStripButton
    Friend WithEvents P06 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SName As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents DG As System.Windows.Forms.DataGridView
End Class
