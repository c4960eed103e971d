<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSEA6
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSEA6))
        Me.CmdExit = New System.Windows.Forms.Button()
        Me.CmdPrint = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CPrint = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CmdAccount = New System.Windows.Forms.Button()
        Me.CmdCard = New System.Windows.Forms.Button()
        Me.CmdCash = New System.Windows.Forms.Button()
        Me.Debit = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Cash = New System.Windows.Forms.TextBox()
        Me.Credit = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.CmdCashDrawer = New System.Windows.Forms.Button()
        Me.SolNet = New System.Windows.Forms.Label()
        Me.VChange = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Balance = New System.Windows.Forms.Label()
        Me.SName = New System.Windows.Forms.Label()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdExit
        '
        Me.CmdExit.BackColor = System.Drawing.Color.White
        Me.CmdExit.BackgroundImage = CType(resources.GetObject("CmdExit.BackgroundImage"), System.Drawing.Image)
        Me.CmdExit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdExit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdExit.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdExit.Location = New System.Drawing.Point(389, 616)
        Me.CmdExit.Name = "CmdExit"
        Me.CmdExit.Size = New System.Drawing.Size(139, 50)
        Me.CmdExit.TabIndex = 2
        Me.CmdExit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdExit.UseVisualStyleBackColor = False
        '
        'CmdPrint
        '
        Me.CmdPrint.BackColor = System.Drawing.Color.White
        Me.CmdPrint.BackgroundImage = CType(resources.GetObject("CmdPrint.BackgroundImage"), System.Drawing.Image)
        Me.CmdPrint.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdPrint.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdPrint.Location = New System.Drawing.Point(11, 136)
        Me.CmdPrint.Name = "CmdPrint"
        Me.CmdPrint.Size = New System.Drawing.Size(102, 33)
        Me.CmdPrint.TabIndex = 7
        Me.CmdPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdPrint.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CPrint)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.CmdPrint)
        Me.GroupBox2.Controls.Add(Me.CmdAccount)
        Me.GroupBox2.Controls.Add(Me.CmdCard)
        Me.GroupBox2.Controls.Add(Me.CmdCash)
        Me.GroupBox2.Controls.Add(Me.Debit)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Cash)
        Me.GroupBox2.Controls.Add(Me.Credit)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 105)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(516, 182)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'CPrint
        '
        Me.CPrint.BackColor = System.Drawing.SystemColors.Window
        Me.CPrint.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.CPrint.Location = New System.Drawing.Point(124, 136)
        Me.CPrint.MaxLength = 12
        Me.CPrint.Name = "CPrint"
        Me.CPrint.Size = New System.Drawing.Size(206, 33)
        Me.CPrint.TabIndex = 6
        Me.CPrint.Text = "1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(333, 141)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(170, 23)
        Me.Label1.TabIndex = 60
        Me.Label1.Text = "عــــدد النســـــخ : "
        '
        'CmdAccount
        '
        Me.CmdAccount.BackColor = System.Drawing.Color.White
        Me.CmdAccount.BackgroundImage = CType(resources.GetObject("CmdAccount.BackgroundImage"), System.Drawing.Image)
        Me.CmdAccount.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdAccount.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdAccount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAccount.Location = New System.Drawing.Point(11, 97)
        Me.CmdAccount.Name = "CmdAccount"
        Me.CmdAccount.Size = New System.Drawing.Size(102, 33)
        Me.CmdAccount.TabIndex = 5
        Me.CmdAccount.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdAccount.UseVisualStyleBackColor = False
        '
        'CmdCard
        '
        Me.CmdCard.BackColor = System.Drawing.Color.White
        Me.CmdCard.BackgroundImage = CType(resources.GetObject("CmdCard.BackgroundImage"), System.Drawing.Image)
        Me.CmdCard.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdCard.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdCard.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCard.Location = New System.Drawing.Point(11, 58)
        Me.CmdCard.Name = "CmdCard"
        Me.CmdCard.Size = New System.Drawing.Size(102, 33)
        Me.CmdCard.TabIndex = 3
        Me.CmdCard.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdCard.UseVisualStyleBackColor = False
        '
        'CmdCash
        '
        Me.CmdCash.BackColor = System.Drawing.Color.White
        Me.CmdCash.BackgroundImage = CType(resources.GetObject("CmdCash.BackgroundImage"), System.Drawing.Image)
        Me.CmdCash.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdCash.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdCash.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCash.Location = New System.Drawing.Point(11, 19)
        Me.CmdCash.Name = "CmdCash"
        Me.CmdCash.Size = New System.Drawing.Size(102, 33)
        Me.CmdCash.TabIndex = 1
        Me.CmdCash.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdCash.UseVisualStyleBackColor = False
        '
        'Debit
        '
        Me.Debit.BackColor = System.Drawing.SystemColors.Window
        Me.Debit.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Debit.Location = New System.Drawing.Point(124, 97)
        Me.Debit.MaxLength = 12
        Me.Debit.Name = "Debit"
        Me.Debit.ReadOnly = True
        Me.Debit.Size = New System.Drawing.Size(206, 33)
        Me.Debit.TabIndex = 4
        Me.Debit.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Navy
        Me.Label9.Location = New System.Drawing.Point(333, 102)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(172, 23)
        Me.Label9.TabIndex = 58
        Me.Label9.Text = "المتبقي حسـاب : "
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Navy
        Me.Label5.Location = New System.Drawing.Point(333, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(172, 23)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "المقبوض بطـاقة : "
        '
        'Cash
        '
        Me.Cash.BackColor = System.Drawing.SystemColors.Window
        Me.Cash.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Cash.Location = New System.Drawing.Point(124, 19)
        Me.Cash.MaxLength = 12
        Me.Cash.Name = "Cash"
        Me.Cash.Size = New System.Drawing.Size(206, 33)
        Me.Cash.TabIndex = 0
        '
        'Credit
        '
        Me.Credit.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Credit.Location = New System.Drawing.Point(124, 58)
        Me.Credit.MaxLength = 12
        Me.Credit.Name = "Credit"
        Me.Credit.Size = New System.Drawing.Size(206, 33)
        Me.Credit.TabIndex = 2
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Navy
        Me.Label11.Location = New System.Drawing.Point(333, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(172, 23)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "المقبوض نقــدي : "
        '
        'CmdCashDrawer
        '
        Me.CmdCashDrawer.BackColor = System.Drawing.Color.White
        Me.CmdCashDrawer.BackgroundImage = CType(resources.GetObject("CmdCashDrawer.BackgroundImage"), System.Drawing.Image)
        Me.CmdCashDrawer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CmdCashDrawer.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CmdCashDrawer.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCashDrawer.Location = New System.Drawing.Point(12, 616)
        Me.CmdCashDrawer.Name = "CmdCashDrawer"
        Me.CmdCashDrawer.Size = New System.Drawing.Size(139, 50)
        Me.CmdCashDrawer.TabIndex = 1
        Me.CmdCashDrawer.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.CmdCashDrawer.UseVisualStyleBackColor = False
        '
        'SolNet
        '
        Me.SolNet.BackColor = System.Drawing.Color.Black
        Me.SolNet.Font = New System.Drawing.Font("Tahoma", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SolNet.ForeColor = System.Drawing.Color.Lime
        Me.SolNet.Location = New System.Drawing.Point(278, 12)
        Me.SolNet.Name = "SolNet"
        Me.SolNet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SolNet.Size = New System.Drawing.Size(250, 77)
        Me.SolNet.TabIndex = 68
        Me.SolNet.Text = "0.00"
        Me.SolNet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VChange
        '
        Me.VChange.BackColor = System.Drawing.Color.Black
        Me.VChange.Font = New System.Drawing.Font("Tahoma", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VChange.ForeColor = System.Drawing.Color.Lime
        Me.VChange.Location = New System.Drawing.Point(12, 12)
        Me.VChange.Name = "VChange"
        Me.VChange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VChange.Size = New System.Drawing.Size(250, 77)
        Me.VChange.TabIndex = 69
        Me.VChange.Text = "0.00"
        Me.VChange.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.Color.Black
        Me.Label22.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.Lime
        Me.Label22.Location = New System.Drawing.Point(12, 83)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(250, 19)
        Me.Label22.TabIndex = 70
        Me.Label22.Text = "Change"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Black
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Lime
        Me.Label3.Location = New System.Drawing.Point(278, 83)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(250, 19)
        Me.Label3.TabIndex = 71
        Me.Label3.Text = "To Pay"
        '
        'Balance
        '
        Me.Balance.BackColor = System.Drawing.Color.Black
        Me.Balance.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Balance.ForeColor = System.Drawing.Color.Lime
        Me.Balance.Location = New System.Drawing.Point(278, 66)
        Me.Balance.Name = "Balance"
        Me.Balance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Balance.Size = New System.Drawing.Size(250, 19)
        Me.Balance.TabIndex = 72
        Me.Balance.Text = "0.00"
        Me.Balance.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'SName
        '
        Me.SName.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SName.ForeColor = System.Drawing.Color.Green
        Me.SName.Location = New System.Drawing.Point(157, 632)
        Me.SName.Name = "SName"
        Me.SName.Size = New System.Drawing.Size(226, 18)
        Me.SName.TabIndex = 73
        Me.SName.Text = "الحساب"
        Me.SName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmSEA6
        '
        Me.AcceptButton = Me.CmdPrint
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Lavender
        Me.CancelButton = Me.CmdExit
        Me.ClientSize = New System.Drawing.Size(540, 678)
        Me.Controls.Add(Me.SName)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Balance)
        Me.Controls.Add(Me.CmdCashDrawer)
        Me.Controls.Add(Me.CmdExit)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.VChange)
        Me.Controls.Add(Me.SolNet)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSEA6"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RightToLeftLayout = True
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "حفظ وطباعة الفاتورة ..."
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CmdExit As System.Windows.Forms.Button
    Friend WithEvents CmdPrint As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Debit As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Cash As System.Windows.Forms.TextBox
    Friend WithEvents Credit As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CPrint As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CmdCashDrawer As System.Windows.Forms.Button
    Friend WithEvents VChange As System.Windows.Forms.Label
    Friend WithEvents SolNet As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Balance As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents CmdAccount As System.Windows.Forms.Button
    Friend WithEvents CmdCard As System.Windows.Forms.Button
    Friend WithEvents CmdCash As System.Windows.Forms.Button
    Friend WithEvents SName As System.Windows.Forms.Label
End Class
