' Shows, in List1, the prices of the stock item whose code is in gStr, converted into the currency
' tMoney, as a dialog the user picks a line from. The Load handler reads the item row from Stock_A
' on SQL Server, Access or MySQL, whichever DatabaseType selects. When the item's Money differs
' from tMoney, it takes SolM from ACC_Y and combines it with tSolM into the factor MSolM. It then
' chooses a unit column set, multiplies the sale and cost columns by MSolM, and, when tCode is
' set, appends the newest UPrice from Stock_D. All lookups fill the one DataSet DS, and the
' handler may overwrite the shared gStr1.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmPriceA
    ''' <summary>
    ''' Shared by every query in Load; tables are named Stock_A, ACC_Y and Stock_D, and Fill appends
    ''' rows to an existing table of the same name.
    ''' </summary>
    Dim DS As New DataSet
    Dim Adapt As New SqlDataAdapter
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Under On Error Resume Next any failing statement is skipped and execution carries on, so a
    ''' failed query leaves List1 partly filled or empty instead of raising.
    ''' </summary>
    Private Sub FrmPriceA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        On Error Resume Next
        List1.Items.Clear()
        ' Default factor source: when the item's currency equals tMoney no ACC_Y lookup happens,
        ' so MSolM stays tSolM and either division below gives 1 (for nonzero tSolM).
        MSolM = tSolM
        If DatabaseType = DBType.SqlServer Then
            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
            ' If maps a Nothing gStr to an empty string, so the parameter is never null.
            Adapt.SelectCommand.Parameters.AddWithValue("@Code", If(gStr, ""))
            Adapt.Fill(DS, "Stock_A")
            Adapt.Dispose()
        ElseIf DatabaseType = DBType.Access Then
            ' OleDb binds ? placeholders by position, not name, so the order of the AddWithValue
            ' calls must match the order of the ? marks.
            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
            AAdapt.SelectCommand.Parameters.AddWithValue("@Code", If(gStr, ""))
            AAdapt.Fill(DS, "Stock_A")
            AAdapt.Dispose()
        ElseIf DatabaseType = DBType.MySQL Then
            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", If(gStr, ""))
            MAdapt.Fill(DS, "Stock_A")
            MAdapt.Dispose()
        End If
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            ' Compares the item's currency code as text with the target currency tMoney.
            If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> tMoney Then
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlDataAdapter("SELECT * FROM [ACC_Y] Where [Money] = @Money", GSQLConnection)
                    Adapt.SelectCommand.Parameters.AddWithValue("@Money", DS.Tables("Stock_A").Rows(0).Item("Money").ToString)
                    Adapt.Fill(DS, "ACC_Y")
                    Adapt.Dispose()
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_Y] Where [Money] = ?", AccessConnection)
                    AAdapt.SelectCommand.Parameters.AddWithValue("@Money", DS.Tables("Stock_A").Rows(0).Item("Money").ToString)
                    AAdapt.Fill(DS, "ACC_Y")
                    AAdapt.Dispose()
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_Y Where Money = @Money", MySQLConnection)
                    MAdapt.SelectCommand.Parameters.AddWithValue("@Money", DS.Tables("Stock_A").Rows(0).Item("Money").ToString)
                    MAdapt.Fill(DS, "ACC_Y")
                    MAdapt.Dispose()
                End If
                ' Clearing ACC_Y right after reading it keeps its rows out of later lookups in DS.
                If DS.Tables("ACC_Y").Rows.Count > 0 Then MSolM = DS.Tables("ACC_Y").Rows(0).Item("SolM").ToString
                DS.Tables("ACC_Y").Clear()
            End If
            ' The factor is kept unrounded; only each converted price is rounded to Users_Digits.
            ' With item SolM 1500 and tSolM 1, the True branch gives 1500 and the False branch
            ' gives 1/1500.
            If Users_Check(33) = True Then
                MSolM = MSolM / tSolM
            Else
                MSolM = tSolM / MSolM
            End If
            Dim N As String
            ' N selects the column set: "0" for the first unit, "1" for the second. With
            ' Users_Check(11) set, the unit is taken from the caller's gStr1 and matched against
            ' Type2.
            If Users_Check(11) = True Then
                If DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = gStr1 Then N = "1" Else N = "0"
            Else
                ' Otherwise DefType decides, and gStr1 is overwritten with the chosen unit name
                ' (Type1 or Type2), which the Stock_D query below then uses.
                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then N = "0" : gStr1 = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Else N = "1" : gStr1 = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
            End If
            Dim Amount As Double
            ' Users_CheckL(18) gates the ten sale lines. Val turns empty or non-numeric cells into
            ' 0, so a missing price shows as 0 rather than failing.
            If Users_CheckL(18) = True Then
                ' The column name is built from N: with N = "1" this reads Sale11, and with N =
                ' "0" it reads Sale01.
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("Sale" & N & "1").ToString) * MSolM : List1.Items.Add("جملة = " & Math.Round(Amount, Users_Digits))
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("Sale" & N & "2").ToString) * MSolM : List1.Items.Add("نصف جملة = " & Math.Round(Amount, Users_Digits))
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("Sale" & N & "3").ToString) * MSolM : List1.Items.Add("موزع = " & Math.Round(Amount, Users_Digits))
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("Sale" & N & "4").ToString) * MSolM : List1.Items.Add("تصدير = " & Math.Round(Amount, Users_Digits))
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("Sale" & N & "5").ToString) * MSolM : List1.Items.Add("مفرق = " & Math.Round(Amount, Users_Digits))
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("Sale" & N & "6").ToString) * MSolM : List1.Items.Add("المستهلك = " & Math.Round(Amount, Users_Digits))
                ' + binds tighter than &, so N + 1 is evaluated first as a number. N = "0" gives
                ' LSale1 and N = "1" gives LSale2, unlike the Sale columns above.
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("LSale" & N + 1).ToString) * MSolM : List1.Items.Add("آخر سعر مبيع = " & Math.Round(Amount, Users_Digits))
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("OSale" & N + 1).ToString) * MSolM : List1.Items.Add("أعلى سعر مبيع = " & Math.Round(Amount, Users_Digits))
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("WSale" & N + 1).ToString) * MSolM : List1.Items.Add("أدنى سعر مبيع = " & Math.Round(Amount, Users_Digits))
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("ASale" & N + 1).ToString) * MSolM : List1.Items.Add("وسطي سعر المبيع = " & Math.Round(Amount, Users_Digits))
            End If
            ' Users_CheckL(17) gates the six purchase and cost lines, which use the Pur column
            ' pattern and the same factor MSolM.
            If Users_CheckL(17) = True Then
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("Pur" & N & "1").ToString) * MSolM : List1.Items.Add("آخر سعر شراء = " & Math.Round(Amount, Users_Digits))
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("Pur" & N & "2").ToString) * MSolM : List1.Items.Add("آخر سعر تكلفة = " & Math.Round(Amount, Users_Digits))
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("Pur" & N & "3").ToString) * MSolM : List1.Items.Add("أعلى سعر تكلفة = " & Math.Round(Amount, Users_Digits))
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("Pur" & N & "4").ToString) * MSolM : List1.Items.Add("وسطي التكلفة = " & Math.Round(Amount, Users_Digits))
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("Pur" & N & "5").ToString) * MSolM : List1.Items.Add("أدنى سعر تكلفة = " & Math.Round(Amount, Users_Digits))
                Amount = Val(DS.Tables("Stock_A").Rows(0).Item("Pur" & N & "6").ToString) * MSolM : List1.Items.Add("سعر تكلفة ثابت = " & Math.Round(Amount, Users_Digits))
            End If
            ' Finds the latest recorded price for this tCode, item and currency; Date DESC puts
            ' the newest row first. With Users_Check(11) set, the match is also narrowed to the
            ' unit in gStr1.
            If (tCode <> "") And Users_Check(11) = True Then
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlDataAdapter("Select * FROM [Stock_D] Where [CodeA] = @CodeA And [CodeB] = @CodeB And [Type] = @Type And [Money] = @Money Order By [Date] DESC", GSQLConnection)
                    Adapt.SelectCommand.Parameters.AddWithValue("@CodeA", tCode)
                    Adapt.SelectCommand.Parameters.AddWithValue("@CodeB", If(gStr, ""))
                    Adapt.SelectCommand.Parameters.AddWithValue("@Type", If(gStr1, ""))
                    Adapt.SelectCommand.Parameters.AddWithValue("@Money", If(tMoney, ""))
                    Adapt.Fill(DS, "Stock_D")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("Select * FROM [Stock_D] Where [CodeA] = ? And [CodeB] = ? And [Type] = ? And [Money] = ? Order By [Date] DESC", AccessConnection)
                    AAdapt.SelectCommand.Parameters.AddWithValue("@CodeA", tCode)
                    AAdapt.SelectCommand.Parameters.AddWithValue("@CodeB", If(gStr, ""))
                    AAdapt.SelectCommand.Parameters.AddWithValue("@Type", If(gStr1, ""))
                    AAdapt.SelectCommand.Parameters.AddWithValue("@Money", If(tMoney, ""))
                    AAdapt.Fill(DS, "Stock_D")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySqlDataAdapter("Select * FROM Stock_D Where CodeA = @CodeA And CodeB = @CodeB And Type = @Type And Money = @Money Order By Date DESC", MySQLConnection)
                    MAdapt.SelectCommand.Parameters.AddWithValue("@CodeA", tCode)
                    MAdapt.SelectCommand.Parameters.AddWithValue("@CodeB", If(gStr, ""))
                    MAdapt.SelectCommand.Parameters.AddWithValue("@Type", If(gStr1, ""))
                    MAdapt.SelectCommand.Parameters.AddWithValue("@Money", If(tMoney, ""))
                    MAdapt.Fill(DS, "Stock_D")
                End If
                If DS.Tables("Stock_D").Rows.Count > 0 Then
                    ' UPrice is already filtered by Money = tMoney, so it is shown without the
                    ' MSolM factor. The text is converted to Double on assignment.
                    Amount = DS.Tables("Stock_D").Rows(0).Item("UPrice").ToString
                    List1.Items.Add("آخر سعر = " & Math.Round(Amount, Users_Digits))
                End If
            ElseIf (tCode <> "") And Users_Check(11) = False Then
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlDataAdapter("Select * FROM [Stock_D] Where [CodeA] = @CodeA And [CodeB] = @CodeB And [Money] = @Money Order By [Date] DESC", GSQLConnection)
                    Adapt.SelectCommand.Parameters.AddWithValue("@CodeA", tCode)
                    Adapt.SelectCommand.Parameters.AddWithValue("@CodeB", If(gStr, ""))
                    Adapt.SelectCommand.Parameters.AddWithValue("@Money", If(tMoney, ""))
                    Adapt.Fill(DS, "Stock_D")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("Select * FROM [Stock_D] Where [CodeA] = ? And [CodeB] = ? And [Money] = ? Order By [Date] DESC", AccessConnection)
                    AAdapt.SelectCommand.Parameters.AddWithValue("@CodeA", tCode)
                    AAdapt.SelectCommand.Parameters.AddWithValue("@CodeB", If(gStr, ""))
                    AAdapt.SelectCommand.Parameters.AddWithValue("@Money", If(tMoney, ""))
                    AAdapt.Fill(DS, "Stock_D")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySqlDataAdapter("Select * FROM Stock_D Where CodeA = @CodeA And CodeB = @CodeB And Money = @Money Order By Date DESC", MySQLConnection)
                    MAdapt.SelectCommand.Parameters.AddWithValue("@CodeA", tCode)
                    MAdapt.SelectCommand.Parameters.AddWithValue("@CodeB", If(gStr, ""))
                    MAdapt.SelectCommand.Parameters.AddWithValue("@Money", If(tMoney, ""))
                    MAdapt.Fill(DS, "Stock_D")
                End If
                If DS.Tables("Stock_D").Rows.Count > 0 Then
                    Amount = DS.Tables("Stock_D").Rows(0).Item("UPrice").ToString
                    List1.Items.Add("آخر سعر = " & Math.Round(Amount, Users_Digits))
                End If
            End If
        End If
        ' Empties the rows of every table while keeping the table definitions, so a later Fill
        ' into DS starts from empty tables.
        DS.Clear()
        ' Preselects the first line. On an empty list this raises an error, which On Error Resume
        ' Next skips.
        List1.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Double-clicking a line closes the dialog with OK, exactly as the OK button does.
    ''' </summary>
    Private Sub List1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDoubleClick
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
