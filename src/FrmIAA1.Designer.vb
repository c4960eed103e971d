<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmIAA1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmIAA1))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.SolM = New System.Windows.Forms.TextBox
        Me.SMoney = New System.Windows.Forms.ComboBox
        Me.RMoney = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.FDate = New System.Windows.Forms.DateTimePicker
        Me.TDate = New System.Windows.Forms.DateTimePicker
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.SName = New System.Windows.Forms.Label
        Me.SCode = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.CmdOk = New System.Windows.Forms.Button
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Check21 = New System.Windows.Forms.CheckBox
        Me.Check19 = New System.Windows.Forms.CheckBox
        Me.Check20 = New System.Windows.Forms.CheckBox
        Me.List2 = New System.Windows.Forms.CheckedListBox
        Me.List1 = New System.Windows.Forms.CheckedListBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Check13 = New System.Windows.Forms.CheckBox
        Me.Check12 = New System.Windows.Forms.CheckBox
        Me.Check11 = New System.Windows.Forms.CheckBox
        Me.Check09 = New System.Windows.Forms.CheckBox
        Me.Check08 = New System.Windows.Forms.CheckBox
        Me.Check04 = New System.Windows.Forms.CheckBox
        Me.Check01 = New System.Windows.Forms.CheckBox
        Me.Check02 = New System.Windows.Forms.CheckBox
        Me.Check07 = New System.Windows.Forms.CheckBox
        Me.Check05 = New System.Windows.Forms.CheckBox
        Me.Check03 = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SolM)
        Me.GroupBox1.Controls.Add(Me.SMoney)
        Me.GroupBox1.Controls.Add(Me.RMoney)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.FDate)
        Me.GroupBox1.Controls.Add(Me.TDate)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.SName)
        Me.GroupBox1.Controls.Add(Me.SCode)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Purple
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'SolM
        '
        resources.ApplyResources(Me.SolM, "SolM")
        Me.SolM.Name = "SolM"
        '
        'SMoney
        '
        Me.SMoney.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.SMoney, "SMoney")
        Me.SMoney.FormattingEnabled = True
        Me.SMoney.Name = "SMoney"
        '
        'RMoney
        '
        resources.ApplyResources(Me.RMoney, "RMoney")
        Me.RMoney.Name = "RMoney"
        Me.RMoney.TabStop = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ForeColor = System.Drawing.Color.Navy
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.ForeColor = System.Drawing.Color.Navy
        Me.Label4.Name = "Label4"
        '
        'FDate
        '
        resources.ApplyResources(Me.FDate, "FDate")
        Me.FDate.CalendarForeColor = System.Drawing.Color.Navy
        Me.FDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.FDate.Name = "FDate"
        '
        'TDate
        '
        resources.ApplyResources(Me.TDate, "TDate")
        Me.TDate.CalendarForeColor = System.Drawing.Color.Navy
        Me.TDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.TDate.Name = "TDate"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.ForeColor = System.Drawing.Color.Navy
        Me.Label7.Name = "Label7"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.ForeColor = System.Drawing.Color.Navy
        Me.Label8.Name = "Label8"
        '
        'SName
        '
        Me.SName.BackColor = System.Drawing.Color.Lavender
        Me.SName.FlatStyle = System.Windows.Forms.FlatStyle.System
        resources.ApplyResources(Me.SName, "SName")
        Me.SName.ForeColor = System.Drawing.Color.Purple
        Me.SName.Name = "SName"
        '
        'SCode
        '
        resources.ApplyResources(Me.SCode, "SCode")
        Me.SCode.Name = "SCode"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.Name = "Label3"
        '
        'CmdOk
        '
        resources.ApplyResources(Me.CmdOk, "CmdOk")
        Me.CmdOk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOk.Name = "CmdOk"
        Me.CmdOk.UseVisualStyleBackColor = True
        '
        'CmdCancel
        '
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Controls.Add(Me.List2)
        Me.GroupBox3.Controls.Add(Me.List1)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Check21)
        Me.GroupBox4.Controls.Add(Me.Check19)
        Me.GroupBox4.Controls.Add(Me.Check20)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'Check21
        '
        resources.ApplyResources(Me.Check21, "Check21")
        Me.Check21.ForeColor = System.Drawing.Color.Green
        Me.Check21.Name = "Check21"
        Me.Check21.UseVisualStyleBackColor = True
        '
        'Check19
        '
        resources.ApplyResources(Me.Check19, "Check19")
        Me.Check19.ForeColor = System.Drawing.Color.Green
        Me.Check19.Name = "Check19"
        Me.Check19.UseVisualStyleBackColor = True
        '
        'Check20
        '
        resources.ApplyResources(Me.Check20, "Check20")
        Me.Check20.ForeColor = System.Drawing.Color.Green
        Me.Check20.Name = "Check20"
        Me.Check20.UseVisualStyleBackColor = True
        '
        'List2
        '
        resources.ApplyResources(Me.List2, "List2")
        Me.List2.ForeColor = System.Drawing.Color.Navy
        Me.List2.FormattingEnabled = True
        Me.List2.Name = "List2"
        '
        'List1
        '
        resources.ApplyResources(Me.List1, "List1")
        Me.List1.ForeColor = System.Drawing.Color.Navy
        Me.List1.FormattingEnabled = True
        Me.List1.Name = "List1"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Check13)
        Me.GroupBox2.Controls.Add(Me.Check12)
        Me.GroupBox2.Controls.Add(Me.Check11)
        Me.GroupBox2.Controls.Add(Me.Check09)
        Me.GroupBox2.Controls.Add(Me.Check08)
        Me.GroupBox2.Controls.Add(Me.Check04)
        Me.GroupBox2.Controls.Add(Me.Check01)
        Me.GroupBox2.Controls.Add(Me.Check02)
        Me.GroupBox2.Controls.Add(Me.Check07)
        Me.GroupBox2.Controls.Add(Me.Check05)
        Me.GroupBox2.Controls.Add(Me.Check03)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'Check13
        '
        resources.ApplyResources(Me.Check13, "Check13")
        Me.Check13.ForeColor = System.Drawing.Color.Green
        Me.Check13.Name = "Check13"
        Me.Check13.UseVisualStyleBackColor = True
        '
        'Check12
        '
        resources.ApplyResources(Me.Check12, "Check12")
        Me.Check12.ForeColor = System.Drawing.Color.Green
        Me.Check12.Name = "Check12"
        Me.Check12.UseVisualStyleBackColor = True
        '
        'Check11
        '
        resources.ApplyResources(Me.Check11, "Check11")
        Me.Check11.ForeColor = System.Drawing.Color.Green
        Me.Check11.Name = "Check11"
        Me.Check11.UseVisualStyleBackColor = True
        '
        'Check09
        '
        resources.ApplyResources(Me.Check09, "Check09")
        Me.Check09.ForeColor = System.Drawing.Color.Green
        Me.Check09.Name = "Check09"
        Me.Check09.UseVisualStyleBackColor = True
        '
        'Check08
        '
        resources.ApplyResources(Me.Check08, "Check08")
        Me.Check08.ForeColor = System.Drawing.Color.Green
        Me.Check08.Name = "Check08"
        Me.Check08.UseVisualStyleBackColor = True
        '
        'Check04
        '
        resources.ApplyResources(Me.Check04, "Check04")
        Me.Check04.ForeColor = System.Drawing.Color.Green
        Me.Check04.Name = "Check04"
        Me.Check04.UseVisualStyleBackColor = True
        '
        'Check01
        '
        resources.ApplyResources(Me.Check01, "Check01")
        Me.Check01.ForeColor = System.Drawing.Color.Green
        Me.Check01.Name = "Check01"
        Me.Check01.UseVisualStyleBackColor = True
        '
        'Check02
        '
        resources.ApplyResources(Me.Check02, "Check02")
        Me.Check02.ForeColor = System.Drawing.Color.Green
        Me.Check02.Name = "Check02"
        Me.Check02.UseVisualStyleBackColor = True
        '
        'Check07
        '
        resources.ApplyResources(Me.Check07, "Check07")
        Me.Check07.ForeColor = System.Drawing.Color.Green
        Me.Check07.Name = "Check07"
        Me.Check07.UseVisualStyleBackColor = True
        '
        'Check05
        '
        resources.ApplyResources(Me.Check05, "Check05")
        Me.Check05.ForeColor = System.Drawing.Color.Green
        Me.Check05.Name = "Check05"
        Me.Check05.UseVisualStyleBackColor = True
        '
        'Check03
        '
        resources.ApplyResources(Me.Check03, "Check03")
        Me.Check03.ForeColor = System.Drawing.Color.Green
        Me.Check03.Name = "Check03"
        Me.Check03.UseVisualStyleBackColor = True
        '
        'FrmIAA1
        '
        Me.AcceptButton = Me.CmdOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Lavender
        Me.CancelButton = Me.CmdCancel
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmIAA1"
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
    Friend WithEvents SName As System.Windows.Forms.Label
    Friend WithEvents SCode As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents TDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents SolM As System.Windows.Forms.TextBox
    Friend WithEvents SMoney As System.Windows.Forms.ComboBox
    Friend WithEvents RMoney As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents List1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Check07 As System.Windows.Forms.CheckBox
    Friend WithEvents Check05 As System.Windows.Forms.CheckBox
    Friend WithEvents Check03 As System.Windows.Forms.CheckBox
    Friend WithEvents Check01 As System.Windows.Forms.CheckBox
    Friend WithEvents Check02 As System.Windows.Forms.CheckBox
    Friend WithEvents Check04 As System.Windows.Forms.CheckBox
    Friend WithEvents List2 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Check13 As System.Windows.Forms.CheckBox
    Friend WithEvents Check12 As System.Windows.Forms.CheckBox
    Friend WithEvents Check11 As System.Windows.Forms.CheckBox
    Friend WithEvents Check09 As System.Windows.Forms.CheckBox
    Friend WithEvents Check08 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Check21 As System.Windows.Forms.CheckBox
    Friend WithEvents Check19 As System.Windows.Forms.CheckBox
    Friend WithEvents Check20 As System.Windows.Forms.CheckBox
End Class
