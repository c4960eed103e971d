''' <summary>
''' The list of cards behind FrmAAA1/FrmAAE1 (suppliers), FrmAAA4/FrmAAE4 (groups), FrmAAA5/FrmAAE5
''' (stores), FrmAAA6/FrmAAE6 (items), FrmCAA4/FrmCAE4 (currencies), FrmCAA5/FrmCAE5 (private
''' shortcuts) and the item search FrmALA6/FrmALE6: a search row, the grid of the table's rows (the
''' Number in column 0, the code in column 1) and the buttons of the other lists: P01 close, P03
''' delete, P04 edit, P05 new, P06 print, P07 refresh, P08 columns, P09 Excel. Each form sets its
''' table, columns, card and rights in its New.
''' </summary>
Public Class FrmListBase
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStrip1 As New ToolStrip
    Friend WithEvents P01 As New ToolStripButton, P03 As New ToolStripButton, P04 As New ToolStripButton, P05 As New ToolStripButton
    Friend WithEvents P06 As New ToolStripButton, P07 As New ToolStripButton, P08 As New ToolStripButton, P09 As New ToolStripButton
    Friend GroupBox1 As New GroupBox, Label1 As New Label, Label2 As New Label, Label3 As New Label
    Friend WithEvents SCode As New TextBox, SName As New TextBox, SGroup As New ComboBox
    Friend WithEvents DG As New DataGridView
    Friend SubTotal As New StatusStrip, TQty As New ToolStripStatusLabel

    ' Set by each form: the table, its code and name columns, the filter every row passes, the grid
    ' columns (a List table number, or fixed fields with captions), the GSearch slot the card moves
    ' through, the card's New_Edit/Is_Save slot, and the Users_CheckL rights.
    Protected Arabic As Boolean = True, IsSearch As Boolean = False, HasGroup As Boolean = False
    Protected STableName As String = "", CodeField As String = "Code", NameField As String = "Name", SWhereFix As String = ""
    Protected GridNum As Integer = 0, SFields As String = "[Code], [Name]", SCaptions() As String = {}
    Protected NSearch As Integer = -1, NCard As Integer = 0
    Protected R_Edit, R_New, R_Del, R_Print As Integer
    Protected SCount As String = "", SHeader As String = ""
    ' "Table.Column" places that name a row by its UsedKey column: such a row is not deleted.
    Protected UsedIn() As String = {}, UsedKey As String = "Name"

    Private Is_SP As Boolean = False
    Private Width_List As New ListBox, Field_List As New ListBox, Caption1_List As New ListBox, Caption2_List As New ListBox
    Private STable As String = ""

    Public Sub New()
        ToolStrip1.Items.AddRange(New ToolStripItem() {P01, P03, P04, P05, P06, P09, P08, P07})
        Label1.SetBounds(10, 22, 60, 20) : SCode.SetBounds(75, 19, 110, 23)
        Label2.SetBounds(195, 22, 60, 20) : SName.SetBounds(260, 19, 250, 23)
        Label3.SetBounds(520, 22, 70, 20) : SGroup.SetBounds(595, 19, 170, 23)
        GroupBox1.Controls.AddRange(New Control() {Label1, SCode, Label2, SName, Label3, SGroup})
        GroupBox1.Dock = DockStyle.Top : GroupBox1.Height = 52
        SubTotal.Items.Add(TQty)
        DG.Dock = DockStyle.Fill : DG.ReadOnly = True : DG.AllowUserToAddRows = False : DG.AllowUserToDeleteRows = False
        DG.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Controls.AddRange(New Control() {DG, GroupBox1, SubTotal, ToolStrip1})
        KeyPreview = True
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(900, 560)
    End Sub

    ''' <summary>The card that edits one row; T_NumRec holds its Number, 0 for a new one.</summary>
    Protected Overridable Function New_Card() As Form
        Return Nothing
    End Function

    ''' <summary>Deletes the row of Number N and what hangs on it.</summary>
    Protected Overridable Sub Delete_Row(ByVal N As Integer, ByVal Row As DataRowView)
        Data_Execute("DELETE FROM [" & STableName & "] WHERE [Number] = @P0", N)
    End Sub

    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear() : Width_List.Items.Clear() : Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
        Field_List.Items.Add("Number") : Width_List.Items.Add("0") : Caption1_List.Items.Add("") : Caption2_List.Items.Add("")
        If GridNum > 0 Then
            Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, GridNum)
        Else
            STable = SFields
            For Each C As String In SCaptions
                Field_List.Items.Add(C) : Caption1_List.Items.Add(C) : Caption2_List.Items.Add(C) : Width_List.Items.Add(IIf(C = "#", "20", "140"))
            Next
        End If
    End Sub

    Private Sub S_Enabled()
        P05.Enabled = Users_CheckL(R_New)
        P03.Enabled = DG.RowCount > 0 And (IsSearch Or Users_CheckL(R_Del))
        P04.Enabled = DG.RowCount > 0 And Users_CheckL(R_Edit)
        P06.Enabled = DG.RowCount > 0 And Users_CheckL(R_Print)
        P09.Enabled = P06.Enabled
        P08.Enabled = Users_CheckL(0)
        TQty.Text = SCount & DG.RowCount
    End Sub

    Protected Sub Flex_Ref()
        On Error Resume Next
        If Not Is_SP Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        Dim Values As New List(Of Object), SWhere As String = " WHERE [" & NameField & "] Like @P0"
        Values.Add("%" & SName.Text & "%")
        If CodeField <> "" Then SWhere &= " And [" & CodeField & "] Like @P1" : Values.Add("%" & SCode.Text & "%")
        If HasGroup Then SWhere &= " And [SGroup] Like @P" & Values.Count : Values.Add("%" & SGroup.Text & "%")
        DG.DataSource = Read_Table("SELECT [Number], " & STable & " FROM [" & STableName & "]" & SWhere & SWhereFix & " ORDER BY [" & IIf(CodeField = "", NameField, CodeField) & "]", Values.ToArray)
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If NSearch >= 0 Then GSearch(NSearch) = ""
        S_Enabled()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub FrmListBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Is_SP = False
        Me.Text = SHeader
        If Arabic Then
            RightToLeft = Windows.Forms.RightToLeft.Yes : RightToLeftLayout = True
            P01.Text = "خروج" : P03.Text = IIf(IsSearch, "اختيار المحدد", "حذف") : P04.Text = "تعديل" : P05.Text = "جديد"
            P06.Text = "طباعة" : P07.Text = "تحديث" : P08.Text = "الأعمدة" : P09.Text = "إكسل"
            Label1.Text = "الرمز :" : Label2.Text = "الاسم :" : Label3.Text = "المجموعة :"
        Else
            P01.Text = "Close" : P03.Text = IIf(IsSearch, "Take Marked", "Delete") : P04.Text = "Edit" : P05.Text = "New"
            P06.Text = "Print" : P07.Text = "Refresh" : P08.Text = "Columns" : P09.Text = "Excel"
            Label1.Text = "Code :" : Label2.Text = "Name :" : Label3.Text = "Group :"
        End If
        Label1.Visible = CodeField <> "" : SCode.Visible = CodeField <> ""
        Label3.Visible = HasGroup : SGroup.Visible = HasGroup
        P08.Visible = GridNum > 0
        P06.Visible = Not IsSearch : P09.Visible = Not IsSearch
        If HasGroup Then Read_SGroup(SGroup)
        If IsSearch Then
            Data_UpDate(STableName, "[SSelect] = ''", "")
            SCode.Text = tCode : SName.Text = tName : SGroup.Text = tGroup
        End If
        Get_Fields()
        Is_SP = True
        Flex_Ref()
    End Sub

    Private Sub FrmListBase_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel : Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub

    Private Sub P01_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel : Me.Close()
    End Sub

    Private Sub P03_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P03.Click
        On Error Resume Next
        If IsSearch Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes : Me.Close()
            Exit Sub
        End If
        If Users_Check(1) Then T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) Else T_NumRec = 6
        If T_NumRec <> 6 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        For Each R As DataGridViewRow In DG.SelectedRows
            Dim Row As DataRowView = R.DataBoundItem, Used As String = ""
            For Each U As String In UsedIn
                Dim P() As String = U.Split(".")
                If Read_Table("SELECT [" & P(1) & "] FROM [" & P(0) & "] WHERE [" & P(1) & "] = @P0", Row(UsedKey).ToString).Rows.Count > 0 Then Used = P(0)
            Next
            If Used = "" Then
                Delete_Row(Val(Row("Number").ToString), Row)
            Else
                MsgBox(IIf(Arabic, "لا تستطيع حذف " & Row(UsedKey).ToString & " لأنه مستخدم في ", "You can't delete " & Row(UsedKey).ToString & ", it is used in ") & Used, MsgBoxStyle.Exclamation, STitle)
            End If
        Next
        Me.Cursor = Cursors.Default
        Flex_Ref()
    End Sub

    ''' <summary>Opens the card on Number Num (0 for a new row) and refreshes the list after a save.</summary>
    Private Sub Open_Card(ByVal Num As Integer)
        On Error Resume Next
        Dim F As Form = New_Card()
        New_Edit(NCard) = Num = 0 Or P04.Enabled
        Is_Save(NCard) = False
        T_NumRec = Num
        If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
        If Is_Save(NCard) Then Flex_Ref()
    End Sub

    Private Sub P04_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P04.Click
        If DG.RowCount > 0 Then Open_Card(Val(DG(0, DG.CurrentRow.Index).Value))
    End Sub

    Private Sub P05_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P05.Click
        Open_Card(0)
    End Sub

    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        Header = "* " & SHeader & " *"
        Footer = TQty.Text
        If Arabic Then ClassPrinterA.Print_DataGridView(DG) Else ClassPrinterE.Print_DataGridView(DG)
    End Sub

    Private Sub P07_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P07.Click
        Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P08.Click
        T_NumRec = GridNum
        If Arabic Then FrmFixedA.ShowDialog(Me) Else FrmFixedE.ShowDialog(Me)
        If PassGo Then Get_Fields() : Flex_Ref()
    End Sub

    Private Sub P09_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P09.Click
        If Arabic Then
            ExpExcelA.DG = DG : ExpExcelA.ShowDialog(Me)
        Else
            ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
        End If
    End Sub

    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged, SName.TextChanged, SGroup.TextChanged
        Flex_Ref()
    End Sub

    ''' <summary>
    ''' Enter or a double click takes the row: a search list hands it back (OK), a list opens its card.
    ''' Enter is taken before the grid sees it, or the grid would first move on to the next row.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        If keyData = Keys.Enter And DG.Focused And DG.RowCount > 0 Then Take_Row() : Return True
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub DG_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDoubleClick
        If DG.RowCount > 0 Then Take_Row()
    End Sub

    Private Sub Take_Row()
        If IsSearch Then
            Me.DialogResult = Windows.Forms.DialogResult.OK : Me.Close()
        Else
            P04_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>A click in a search list marks or unmarks the row in SSelect, the grid's last column.</summary>
    Private Sub DG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG.Click
        On Error Resume Next
        If Not IsSearch Or DG.RowCount = 0 Then Exit Sub
        Dim S As String = IIf(DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value.ToString = "", "X", "")
        Data_Execute("UPDATE [" & STableName & "] SET [SSelect] = @P0 WHERE [Number] = @P1", S, Val(DG(0, DG.CurrentRow.Index).Value))
        DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value = S
    End Sub

End Class
