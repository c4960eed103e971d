' Lists the Stock_F records whose CodeInv is 7 and whose NoInvE matches the NoInv choice, filtered
' by date range, text fields, Pay, the Send and SP check boxes and an extra clause from
' FrmFilterE, and offers add, edit, delete, print, export and renumbering. Get_Fields picks the
' column set, Reading_Record builds the Where clause and the values for its parameters, and
' Flex_Ref runs the SELECT and a Sum query on SQL Server, Access or MySQL through shared
' connection and command globals. Most control events end in Flex_Ref, which does nothing until
' Load sets Is_SP. The chosen record and dialog results travel to and from other forms through
' globals such as T_NumRec, PassGo, Is_Save(20) and New_Edit(20).
Imports System.Data
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data.Common

Public Class FrmSAE42
    ''' <summary>
    ''' Holds the width change of GroupBox1 during a resize, so the other controls can be moved or
    ''' widened by the same amount.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Scratch set used by P03 and P11 to load Stock_F rows; it is cleared after use so
    ''' Tables("Stock_F") holds only the latest read.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' The table bound to DG; Flex_Ref clears and refills it, and P03 removes deleted rows from its
    ''' DefaultView.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Stays False while Load sets up controls, so the change events those steps raise cannot run a
    ''' query early.
    ''' </summary>
    Dim Is_SP As Boolean = False
    ''' <summary>
    ''' These four lists run in parallel: the same index in each gives one column's field, width and
    ''' captions.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' Extra Where text returned by FrmFilterE through SFilter; it is appended after SWhere in
    ''' every query until replaced.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' SWhere is the clause that Reading_Record last built. STable is the column list that
    ''' Get_Fields passes to Read_Records and Flex_Ref places after [Number] in the SELECT.
    ''' </summary>
    Dim SWhere, STable As String
    ''' <summary>
    ''' Values for the six Like parameters, in the same order as the names in Set_Filter_Parameters;
    ''' "%%" matches any text.
    ''' </summary>
    Dim Filter_Values As String() = New String() {"%%", "%%", "%%", "%%", "%%", "%%"}

#Region "Procedure"

    ''' <summary>
    ''' Builds the complete Where clause into S1. It combines literal text for the date range, Pay,
    ''' NoInv and the Send and SP flags with @ markers for the free-text fields, and it stores those
    ''' fields' values in Filter_Values.
    ''' </summary>
    Private Sub Reading_Record(ByRef S1 As String)
        On Error Resume Next
        ' Access needs # around date literals, while SQL Server and MySQL take quoted strings in
        ' the R_Date format.
        If DatabaseType = DBType.SqlServer Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & _
                "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        ElseIf DatabaseType = DBType.Access Then
            S1 = " Where [Date] >= #" & Format(FDate.Value, R_Date) & _
                "# And [Date] <= #" & Format(TDate.Value, R_Date) & "#"
        ElseIf DatabaseType = DBType.MySQL Then
            S1 = " Where [Date] >= '" & Format(FDate.Value, R_Date) & _
                "' And [Date] <= '" & Format(TDate.Value, R_Date) & "'"
        End If

        ' OleDb binds parameters by position, so these markers must stay in the same order as the
        ' names in Set_Filter_Parameters.
        S1 = S1 & " And [Name] Like @SName And [Note] Like @Note And [Customer] Like @Customer" & _
            " And [SalesMan] Like @SalesMan And ([NumInv] Like @NumInv" & _
            " Or [NumOrder] Like @NumOrder) And [CodeInv] = 7" & SSP(12)

        ' Each value is wrapped in % so Like matches it anywhere in the column: typing ab gives
        ' "%ab%". An empty box gives "%%", which matches any value.
        Filter_Values = New String() {"%" & SName.Text & "%", "%" & Note.Text & "%", "%" & Customer.Text & "%", _
            "%" & SalesMan.Text & "%", "%" & NumInv.Text & "%", "%" & NumInv.Text & "%"}

        ' Each Pay choice accepts two stored spellings, an Arabic literal or the English word; any
        ' other Pay text adds no condition.
        If Pay.Text = "Valid" Then
            S1 = S1 & " And ([Pay] = 'صالحة' Or [Pay] = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            S1 = S1 & " And ([Pay] = 'تالفة' Or [Pay] = 'InValid')"
        End If

        S1 = S1 & " And [NoInvE] = '" & NoInv.Text & "'"

        ' SQL Server compares Send with the quoted string 'True' or 'False', while the other
        ' engines take a bare boolean. For that reason each rule appears twice.
        If Not Users_CheckL(127) And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = 'False'"
        End If

        If Not Users_CheckL(127) And Not DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = False"
        End If

        If Not Users_CheckL(128) And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = 'True'"
        End If

        If Not Users_CheckL(128) And Not DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = True"
        End If

        ' CheckBox1 and CheckBox2 each add their own condition. If both are checked, the clause
        ' asks for Send to be True and False together and returns no rows.
        If CheckBox1.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = 'True'"
        End If

        If CheckBox1.Checked And Not DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = True"
        End If

        If CheckBox2.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = 'False'"
        End If

        If CheckBox2.Checked And Not DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [Send] = False"
        End If

        If CheckBox5.Checked And DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [SP] = 'True'"
        End If

        If CheckBox5.Checked And Not DatabaseType = DBType.SqlServer Then
            S1 = S1 & " And [SP] = True"
        End If

        If Not Is_SP Then
            S1 = S1 & " And [Number] = 0"
        End If

        ' MySQL text goes through Replace_MySql only after every clause has been appended, so that
        ' function receives the finished string.
        If DatabaseType = DBType.MySQL Then
            S1 = Replace_MySql(S1)
        End If
    End Sub
    ''' <summary>
    ''' Clears the command's parameters before adding them again. Flex_Ref and P03 reuse one command
    ''' for the SELECT and then the Sum query, and without the clear each call would add a second
    ''' set of the same names.
    ''' </summary>
    Private Sub Set_Filter_Parameters(ByVal Cmd As DbCommand)
        Dim Names As String() = New String() {"@SName", "@Note", "@Customer", "@SalesMan", "@NumInv", "@NumOrder"}
        Cmd.Parameters.Clear()
        For I As Integer = 0 To Names.Length - 1
            Dim P As DbParameter = Cmd.CreateParameter()
            P.ParameterName = Names(I)
            P.Value = Filter_Values(I)
            Cmd.Parameters.Add(P)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the column lists for the current NoInv choice. Number is always added first with
    ''' width 0, which matches the [Number] that opens the SELECT in Flex_Ref; P03, P04 and
    ''' DG_KeyDown read it back as column 0.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        ' "Loading" reads column set 117; any other NoInv text reads set 123. P02 and P08 choose
        ' between the same two numbers.
        If NoInv.Text = "Loading" Then
            Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 117)
        Else
            Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 123)
        End If

        ' The Warehouse and Truck captions on Label1 and Label4 swap places with the direction.
        If NoInv.Text = "Loading" Then
            Label1.Text = "Warehouse : "
            Label4.Text = "The Truck : "
        Else
            Label1.Text = "The Truck : "
            Label4.Text = "Warehouse : "
        End If
    End Sub
    ''' <summary>
    ''' Loads the columns, then fits the form inside FrmMain with a 20-pixel margin; the resulting
    ''' SizeChanged event lays out the controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        Get_Fields()

        Me.Top = 20
        Me.Left = 20
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40


        CheckBox5.Visible = Users_CheckL(96)

    End Sub
    ''' <summary>
    ''' Moves the right-hand controls and widens the stretchable ones by the change in width.
    ''' Example: GroupBox1 was 900 and the form becomes 1040, so GroupBox1 is set to 1000, Xi is
    ''' 100, NumInv and the check boxes move right by 100, and DG, Note and SubTotal grow by 100.
    ''' </summary>
    Private Sub FrmSAE42_SizeChanged(sender As System.Object, e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next

        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi

        Label2.Left = Label2.Left + Xi
        NumInv.Left = NumInv.Left + Xi

        Label5.Left = Label5.Left + Xi
        SalesMan.Left = SalesMan.Left + Xi

        Label6.Left = Label6.Left + Xi
        Pay.Left = Pay.Left + Xi

        CheckBox1.Left = CheckBox1.Left + Xi
        CheckBox2.Left = CheckBox2.Left + Xi
        CheckBox5.Left = CheckBox5.Left + Xi

        Note.Width = Note.Width + Xi
        SubTotal.Width = SubTotal.Width + Xi

        ' DG takes the height left after the tool strip, the group box and the SubTotal strip,
        ' less 62 for borders and spacing.
        DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62


        ' TQty and STotal each take a third of SubTotal's width.
        TQty.Width = SubTotal.Width / 3
        STotal.Width = SubTotal.Width / 3
    End Sub
    ''' <summary>
    ''' Enables the actions from user checks. Row-dependent actions are turned off when DG is empty.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next

        P05.Enabled = Users_CheckL(123)

        If DG.RowCount > 0 Then

            P11.Enabled = Users_CheckL(0)
            P03.Enabled = Users_CheckL(124)
            P04.Enabled = Users_CheckL(122)
            P06.Enabled = Users_CheckL(125)
            P09.Enabled = Users_CheckL(125)
            P10.Enabled = Users_CheckL(125)

        Else

            P03.Enabled = False
            P04.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
            P11.Enabled = False
        End If

        ' This line comes after the If, so P08 follows only check 0 whatever the row count.
        P08.Enabled = Users_CheckL(0)

    End Sub
    ''' <summary>
    ''' Reloads DT with the current filters, rebinds DG, sizes and captions its columns, and then
    ''' fills the count and total labels.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error GoTo Flex_Ref_Error

        ' Until Load sets Is_SP, every event that reaches this method returns here and runs no
        ' query.
        If Not Is_SP Then Exit Sub

        Cursor = Windows.Forms.Cursors.WaitCursor

        Reading_Record(SWhere)

        ' DG is unbound and DT is emptied before loading, so the new rows replace the old ones
        ' instead of adding to them.
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        DT.Clear()

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT [Number], " & STable & _
                " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", GSQLConnection)
            Set_Filter_Parameters(GSQLCmd)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            DG.DataSource = DT
            GDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT [Number], " & STable & _
                " FROM Stock_F" & SWhere & TSFilter & " Order By [Date], [NumB]", AccessConnection)
            Set_Filter_Parameters(AccessCmd)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            DG.DataSource = DT
            AccessDR.Close()
            S_Enabled()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT Number, " & STable & _
                " FROM Stock_F" & SWhere & TSFilter & " Order By Date, NumB", MySQLConnection)
            Set_Filter_Parameters(MySQLCmd)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            DG.DataSource = DT
            MyDR.Close()
            S_Enabled()
        End If

        ' Column widths and captions are applied after binding, using the lists that Get_Fields
        ' filled.
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If DG.RowCount > 0 Then

            TQty.Text = "Documents Total : " & DG.Rows.Count

            ' The total reuses the command from the SELECT with the same Where and TSFilter. It
            ' runs only when rows exist, so Sum never works on an empty set. Example: a sum of
            ' 1234.5678 with Users_Digits 2 shows 1234.57.
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select Sum([Total]) AS STotal From [Stock_F]" & SWhere & TSFilter
                Set_Filter_Parameters(GSQLCmd)
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(GDR.Item("STotal"), Users_Digits)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select Sum([Total]) AS STotal From [Stock_F]" & SWhere & TSFilter
                Set_Filter_Parameters(AccessCmd)
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(AccessDR.Item("STotal"), Users_Digits)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Sum(Total) AS STotal From Stock_F" & SWhere & TSFilter
                Set_Filter_Parameters(MySQLCmd)
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                STotal.Text = "Total Amount : " & Math.Round(MyDR.Item("STotal"), Users_Digits)
                MyDR.Close()
            End If
        Else

            TQty.Text = "Documents Total : 0"
            STotal.Text = "Total Amount : 0"

        End If

        Cursor = Windows.Forms.Cursors.Default

        Exit Sub

' Any failure above lands here, where the cursor is restored and the error text is shown.
Flex_Ref_Error:
        Cursor = Windows.Forms.Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)

    End Sub
    ''' <summary>
    ''' Sets the plain and alternating row colours each time a cell is formatted.
    ''' </summary>
    Private Sub DG_CellFormatting(sender As Object, _
    e As DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting


        DG.DefaultCellStyle.BackColor = Color.Chartreuse
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White

    End Sub
#End Region

#Region "Event"

    Private Sub FrmSAE42_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        ElseIf e.KeyCode = Keys.F5 Then
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Fills the dates and combo lists and selects the first NoInv item while Is_SP is False, so
    ''' the change events they raise do nothing. Is_SP is then set and one Flex_Ref loads the grid.
    ''' </summary>
    Private Sub FrmSAE42_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Is_SP = False

        Get_Dates(FDate.Value, TDate.Value, "Stock_F")

        Read_Text_Where(SalesMan, "ACC_B", "Name", " Where [Allow] = 1")
        Read_Text_Where(SName, "Stock_F", "Name", " Where [CodeInv] = 7")
        Read_Text_Where(Customer, "Stock_F", "Customer", " Where [CodeInv] = 7")

        NoInv.Text = NoInv.Items(0)

        Auto_Size()
        TSFilter = ""

        Is_SP = True

        Flex_Ref()
    End Sub
    Private Sub FrmSAE42_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DT.Clear()
    End Sub
    Private Sub P01_Click(sender As System.Object, e As System.EventArgs) Handles P01.Click
        Close()
    End Sub
    ''' <summary>
    ''' T_NumRec tells FrmFilterE which column set to use. After the dialog closes, PassGo shows
    ''' whether SFilter holds a new clause, and that clause replaces TSFilter.
    ''' </summary>
    Private Sub P02_Click(sender As System.Object, e As System.EventArgs) Handles P02.Click
        If NoInv.Text = "Loading" Then
            T_NumRec = 117
            FrmFilterE.ShowDialog(Me)
        Else
            T_NumRec = 123
            FrmFilterE.ShowDialog(Me)
        End If
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub
    ''' <summary>
    ''' Deletes every selected row after an optional confirmation. T_NumRec first holds the answer
    ''' to the prompt and is then reused for each record's Number.
    ''' </summary>
    Private Sub P03_Click(sender As System.Object, e As System.EventArgs) Handles P03.Click
        On Error Resume Next

        If Users_Check(1) Then
            ' Without setting 1 the delete goes ahead with no prompt.
            T_NumRec = MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle)
        Else
            T_NumRec = MsgBoxResult.Yes
        End If

        If T_NumRec = MsgBoxResult.Yes Then
            Cursor = Windows.Forms.Cursors.WaitCursor

            Dim row As DataGridViewRow
            Open_Net()
            For Each row In DG.SelectedRows

                ' Column 0 holds [Number], because Get_Fields and Flex_Ref always put it first.
                T_NumRec = CType(DG.Item(0, row.Index).Value, Integer)

                ' The record is read again so that its CPay value comes from the database and not
                ' from the grid.
                Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & T_NumRec, "Stock_F", DS)
                If Val(DS.Tables("Stock_F").Rows(0).Item("CPay").ToString) = True And Not _
                Users_CheckL(130) Then
                    MsgBox("You can't delete, because it was exported", MsgBoxStyle.Exclamation, STitle)
                    DS.Clear()
                Else
                    ' The balance for the record's items is removed while the record still exists,
                    ' and the row is deleted only after that.
                    RemoveTransferItemsBalance(T_NumRec)
                    Data_Delete("Stock_F", " Where [Number] = " & T_NumRec)
                    DS.Clear()
                    Application.DoEvents()
                    DT.DefaultView.Delete(row.Index)
                End If
            Next
            Cursor = Windows.Forms.Cursors.Default

            S_Enabled()
            Close_Net()


            ' The count and total are recalculated with the command objects that the last Flex_Ref
            ' left behind, using the same Where text and parameters.
            If DG.RowCount > 0 Then

                TQty.Text = "Documents Total : " & DG.Rows.Count

                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd.CommandText = "Select Sum([Total]) AS STotal From [Stock_F]" & SWhere & TSFilter
                    Set_Filter_Parameters(GSQLCmd)
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()
                    STotal.Text = "Total Amount : " & Math.Round(GDR.Item("STotal"), Users_Digits)
                    GDR.Close()
                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select Sum([Total]) AS STotal From [Stock_F]" & SWhere & TSFilter
                    Set_Filter_Parameters(AccessCmd)
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    STotal.Text = "Total Amount : " & Math.Round(AccessDR.Item("STotal"), Users_Digits)
                    AccessDR.Close()
                ElseIf DatabaseType = DBType.MySQL Then
                    MySQLCmd.CommandText = "Select Sum(Total) AS STotal From Stock_F" & SWhere & TSFilter
                    Set_Filter_Parameters(MySQLCmd)
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()
                    STotal.Text = "Total Amount : " & Math.Round(MyDR.Item("STotal"), Users_Digits)
                    MyDR.Close()
                End If
            Else

                TQty.Text = "Documents Total : 0"
                STotal.Text = "Total Amount : 0"

            End If

        End If
    End Sub
    ''' <summary>
    ''' Opens FrmSNE42 on the current row; P04.Enabled is passed through New_Edit(20) to say whether
    ''' edits are allowed. With Show, control returns at once, so the Is_Save(20) test runs before
    ''' any save. With ShowDialog, the test waits until the editor closes.
    ''' </summary>
    Private Sub P04_Click(sender As Object, e As System.EventArgs) Handles P04.Click, DG.MouseDoubleClick
        On Error Resume Next

        If DG.RowCount = 0 Then Exit Sub

        Dim F As New FrmSNE42
        Is_Save(20) = False
        tNoInv = NoInv.Text
        DG.Focus()
        New_Edit(20) = P04.Enabled
        T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
        If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)

        If Is_Save(20) Then Flex_Ref()

    End Sub
    ''' <summary>
    ''' Opens FrmSNE42 for a new record, shown by T_NumRec = 0, with editing always allowed.
    ''' </summary>
    Private Sub P05_Click(sender As Object, e As System.EventArgs) Handles P05.Click
        On Error Resume Next
        Dim F As New FrmSNE42
        Is_Save(20) = False
        tNoInv = NoInv.Text
        New_Edit(20) = True
        T_NumRec = 0
        If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)

        If Is_Save(20) Then Flex_Ref()

    End Sub
    ''' <summary>
    ''' The header and footer globals must be set before Print_DataGridView runs, because they are
    ''' not passed as arguments.
    ''' </summary>
    Private Sub P06_Click(sender As System.Object, e As System.EventArgs) Handles P06.Click

        If NoInv.Text = "Loading" Then Header = "* Loading Table *" Else Header = "* UnLoading Table *"
        Footer = TQty.Text & "    " & _
                 STotal.Text
        ClassPrinterE.Print_DataGridView(DG)

    End Sub
    ''' <summary>
    ''' Resets the date range to the defaults that Get_Dates gives, then reloads.
    ''' </summary>
    Private Sub P07_Click(sender As System.Object, e As System.EventArgs) Handles P07.Click
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' FrmFixedE edits column set 117 or 123. If PassGo comes back True, the column lists are
    ''' reread before the reload.
    ''' </summary>
    Private Sub P08_Click(sender As System.Object, e As System.EventArgs) Handles P08.Click
        If NoInv.Text = "Loading" Then
            T_NumRec = 117
            FrmFixedE.ShowDialog(Me)
        Else
            T_NumRec = 123
            FrmFixedE.ShowDialog(Me)
        End If
        If PassGo Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub
    Private Sub P09_Click(sender As System.Object, e As System.EventArgs) Handles P09.Click
        ExpExcelE.DG = DG
        ExpExcelE.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Renumbers every CodeInv 7 record, whatever filter is showing, in Date then NumB order. NumB
    ''' is set to 1, 2, 3 and so on. When check 4 holds, NumInv is rebuilt from the counter;
    ''' otherwise each record keeps its existing NumInv.
    ''' </summary>
    Private Sub P11_Click(sender As System.Object, e As System.EventArgs) Handles P11.Click
        On Error GoTo Renum_Err
        Dim NumInvE As String = ""

        If MsgBox(LMessage(19), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            Cursor = Windows.Forms.Cursors.WaitCursor
            Open_Net()
            Dim Count As Integer = 1
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [CodeInv] = 7 Order By [Date], [NumB]", "Stock_F", DS)
            For L1 As Integer = 0 To DS.Tables("Stock_F").Rows.Count - 1

                If Users_Check(4) Then
                    ' Count is formatted with InvDigit as a .NET format string. Example: Part A,
                    ' InvDigit 0000 and Count 12 give A0012, with Year placed in front when it is
                    ' not 0. With no InvDigit, the plain number 12 is used.
                    If Not Users_ACC_T_Year = 0 And Not tUsers_ACC_T_InvDigit = "" Then
                        NumInvE = "" & Users_ACC_T_Year & Users_ACC_T_Part & Count.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Users_ACC_T_Year = 0 And Not tUsers_ACC_T_InvDigit = "" Then
                        NumInvE = "" & Users_ACC_T_Part & Count.ToString(tUsers_ACC_T_InvDigit)
                    ElseIf Not Users_ACC_T_Year = 0 And tUsers_ACC_T_InvDigit = "" Then
                        NumInvE = "" & Users_ACC_T_Year & Users_ACC_T_Part & Count
                    Else
                        NumInvE = "" & Users_ACC_T_Part & Count

                    End If
                Else
                    NumInvE = DS.Tables("Stock_F").Rows(L1).Item("NumInv").ToString
                End If

                T_NumRec = DS.Tables("Stock_F").Rows(L1).Item("Number").ToString
                ' Single quotes in NumInvE are doubled so the SQL string literal stays intact.
                Data_UpDate("Stock_F", "[NumB] = " & Count & ", [NumInv] = '" & NumInvE.Replace("'", "''") & "'", " Where [Number] = " & T_NumRec)
                Application.DoEvents()

                Count = Count + 1
            Next
            DS.Clear()
            Flex_Ref()
            Close_Net()
            Cursor = Windows.Forms.Cursors.Default
        End If
        Exit Sub
' On error, the scratch set, the connection and the cursor are reset before the error text is
' shown.
Renum_Err:
        DS.Clear() : Close_Net() : Cursor = Windows.Forms.Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub
    ''' <summary>
    ''' A new NoInv choice changes the column set and the NoInvE condition, so the columns are read
    ''' again before the reload.
    ''' </summary>
    Private Sub NoInv_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles NoInv.SelectedIndexChanged
        If Not Is_SP Then Exit Sub
        Get_Fields()
        Flex_Ref()

    End Sub
    Private Sub SName_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles SName.SelectedIndexChanged, SalesMan.SelectedIndexChanged, Pay.SelectedIndexChanged, Customer.SelectedIndexChanged
        If Not Is_SP Then Exit Sub
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Pressing Enter in a filter field applies the typed text at once.
    ''' </summary>
    Private Sub Note_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Note.KeyDown, FDate.KeyDown, _
        TDate.KeyDown, Pay.KeyDown, SalesMan.KeyDown, SName.KeyDown, Customer.KeyDown, NumInv.KeyDown, NoInv.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub
    ''' <summary>
    ''' No Is_SP test is needed here, because Flex_Ref checks it itself.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As System.EventArgs) Handles CheckBox2.CheckedChanged, CheckBox1.CheckedChanged, CheckBox5.CheckedChanged
        Flex_Ref()
    End Sub
    ''' <summary>
    ''' Enter opens the current row in FrmSNE42 just as P04 does. SuppressKeyPress keeps the key
    ''' from being handled any further.
    ''' </summary>
    Private Sub DG_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            e.SuppressKeyPress = True
            Dim F As New FrmSNE42
            New_Edit(20) = P04.Enabled
            Is_Save(20) = False
            tNoInv = NoInv.Text
            T_NumRec = Val(DG.Item(0, DG.CurrentRow.Index).Value)
            If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)

            If Is_Save(20) Then Flex_Ref()
        End If
    End Sub

#End Region

End Class
