Partial Class FrmSNA22
    Inherits System.Windows.Forms.Form


    Friend WithEvents CmdBillPrint As System.Windows.Forms.Button
    Friend WithEvents CmdAccount As System.Windows.Forms.Button
    Friend WithEvents CmdCredit As System.Windows.Forms.Button
    Friend WithEvents CmdCash As System.Windows.Forms.Button
    Friend WithEvents CmdCustomer As System.Windows.Forms.Button
    Friend WithEvents CmdAddNote As System.Windows.Forms.Button
    Friend WithEvents CmdDraftSave As System.Windows.Forms.Button
    Friend WithEvents PayTime As System.Windows.Forms.TextBox
    Friend WithEvents SolOther As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MVAT As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SMoney As System.Windows.Forms.ComboBox
    Friend WithEvents RMoney As System.Windows.Forms.TextBox
    Friend WithEvents SolM As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TPay As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents CmdNew As System.Windows.Forms.Button
    Friend WithEvents CmdCashDrawer As System.Windows.Forms.Button
    Friend WithEvents CmdExit As System.Windows.Forms.Button
    Friend WithEvents BBarCode As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents BStock As System.Windows.Forms.Label
    Friend WithEvents BName As System.Windows.Forms.Label
    Friend WithEvents BGroup As System.Windows.Forms.Label
    Friend WithEvents BQty As System.Windows.Forms.Label
    Friend WithEvents BTotal As System.Windows.Forms.Label
    Friend WithEvents BUPrice As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CmdPrint As System.Windows.Forms.Button
    Friend WithEvents CmdCalc As System.Windows.Forms.Button
    Friend WithEvents TSale As System.Windows.Forms.ComboBox
    Friend WithEvents CmdAddOrder As System.Windows.Forms.Button
    Friend WithEvents OldDG As System.Windows.Forms.DataGridView
    Friend WithEvents ACombo1 As System.Windows.Forms.ComboBox
    Friend WithEvents Audit As System.Windows.Forms.CheckBox
    Friend WithEvents CmdRef As System.Windows.Forms.Button
    Friend WithEvents SumLines As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents DGStock As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGGroup As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGBarCode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGSerial As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGMensure As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGColor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGQty As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGDiscount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGVAT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGUPrice As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGTotal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGMVAT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGNote As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
