''' <summary>
''' Shows the prices of one stock item, looked up by the code in gStr, as lines in List1, converted
''' into another currency, and closes with OK or Cancel. The load handler reads the item's Stock_A
''' row through the SQL Server, Access or MySQL adapter chosen by DatabaseType. If the item's Money
''' differs from tMoney it also fetches a SolM value from ACC_Y, then builds a conversion factor in
''' MSolM. It then picks a column set, adds sale and purchase prices as allowed by Users_CheckL, and
''' may add the latest matching Stock_D price. The shared DataSet is cleared at the end of loading.
''' </summary>
Public Class FrmPriceE
    Private DS As New DataSet
    Private Adapt As New SqlClient.SqlDataAdapter
    Private AAdapt As New OleDb.OleDbDataAdapter
    Private MAdapt As New MySql.Data.MySqlClient.MySqlDataAdapter

    ''' <summary>
    ''' The button only sets the dialog result; any use of the chosen List1 line is left to whoever
    ''' showed the form.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FrmPriceE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any error from here on makes execution continue at the next statement, so a failed query
        ' or a missing column leaves fewer lines in List1 instead of stopping the form.
        On Error Resume Next
        List1.Items.Clear()
        ' MSolM starts equal to tSolM, so when no ACC_Y rate is read the factor later becomes
        ' tSolM / tSolM = 1, for example 1500 / 1500, and prices are shown unchanged.
        MSolM = tSolM
        If DatabaseType = DBType.SqlServer Then
            Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [Stock_A] Where [Code] = @Code", GSQLConnection)
            ' If() turns a Nothing gStr into an empty string, so the query still runs and finds no
            ' item rather than failing on a null parameter.
            Adapt.SelectCommand.Parameters.AddWithValue("@Code", If(gStr, ""))
            Adapt.Fill(DS, "Stock_A")
            Adapt.Dispose()
        ElseIf DatabaseType = DBType.Access Then
            ' OleDb matches ? markers by position, not by name, so parameters must be added in the
            ' same order as the markers in the SQL.
            AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_A] Where [Code] = ?", AccessConnection)
            AAdapt.SelectCommand.Parameters.AddWithValue("@Code", If(gStr, ""))
            AAdapt.Fill(DS, "Stock_A")
            AAdapt.Dispose()
        ElseIf DatabaseType = DBType.MySQL Then
            MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM Stock_A Where Code = @Code", MySQLConnection)
            MAdapt.SelectCommand.Parameters.AddWithValue("@Code", If(gStr, ""))
            MAdapt.Fill(DS, "Stock_A")
            MAdapt.Dispose()
        End If
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            ' A rate is looked up only when the item's currency differs from tMoney; both sides
            ' are compared as strings.
            If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> tMoney Then
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("SELECT * FROM [ACC_Y] Where [Money] = @Money", GSQLConnection)
                    Adapt.SelectCommand.Parameters.AddWithValue("@Money", DS.Tables("Stock_A").Rows(0).Item("Money").ToString)
                    Adapt.Fill(DS, "ACC_Y")
                    Adapt.Dispose()
                Else
                    If DatabaseType = DBType.Access Then
                        AAdapt = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_Y] Where [Money] = ?", AccessConnection)
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Money", DS.Tables("Stock_A").Rows(0).Item("Money").ToString)
                        AAdapt.Fill(DS, "ACC_Y")
                        AAdapt.Dispose()
                    Else
                        If DatabaseType = DBType.MySQL Then
                            MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("SELECT * FROM ACC_Y Where Money = @Money", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Money", DS.Tables("Stock_A").Rows(0).Item("Money").ToString)
                            MAdapt.Fill(DS, "ACC_Y")
                            MAdapt.Dispose()
                        End If
                    End If
                End If
                ' Only the first matching ACC_Y row is used; if none matches, MSolM keeps the
                ' value tSolM.
                If DS.Tables("ACC_Y").Rows.Count > 0 Then
                    MSolM = DS.Tables("ACC_Y").Rows(0).Item("SolM").ToString
                End If
                ' The ACC_Y rows are emptied right after use, so they are not reused later in this
                ' handler.
                DS.Tables("ACC_Y").Clear()
            End If
            ' Users_Check(33) sets the direction of the conversion. With an item rate of 1500 and
            ' a document rate of 1, it gives 1500 / 1 = 1500, otherwise 1 / 1500. The factor
            ' itself is kept unrounded; only each converted price is rounded to Users_Digits.
            If Users_Check(33) = True Then
                MSolM = MSolM / tSolM
            Else
                MSolM = tSolM / MSolM
            End If
            ' N is "0" or "1" and chooses between the two price column sets, for example Sale01 to
            ' Sale06 or Sale11 to Sale16.
            Dim N As String
            ' When Users_Check(11) is on, the column set follows gStr1 as given: it is "1" only if
            ' gStr1 equals the item's Type2, and any other value falls back to "0".
            If Users_Check(11) = True Then
                If DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = gStr1 Then
                    N = "1"
                Else
                    N = "0"
                End If
            Else
                ' When Users_Check(11) is off, the item's DefType flag picks the set, and gStr1 is
                ' overwritten with the matching Type1 or Type2 value.
                If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) = True Then
                    N = "0"
                    gStr1 = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                Else
                    N = "1"
                    gStr1 = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                End If
            End If
            If Users_CheckL(18) = True Then
                Dim dbl1 As Double = 0
                ' Val reads the number at the start of the text and returns 0 for an empty or
                ' non-numeric field, so a blank price shows as 0 instead of raising an error.
                dbl1 = Val(DS.Tables("Stock_A").Rows(0).Item("Sale" & N & "1").ToString) * MSolM
                List1.Items.Add("Wholesale Price = " & Math.Round(dbl1, Users_Digits))
                dbl1 = Val(DS.Tables("Stock_A").Rows(0).Item("Sale" & N & "2").ToString) * MSolM
                List1.Items.Add("Semi-Wholesale Price = " & Math.Round(dbl1, Users_Digits))
                dbl1 = Val(DS.Tables("Stock_A").Rows(0).Item("Sale" & N & "3").ToString) * MSolM
                List1.Items.Add("Distributor Price = " & Math.Round(dbl1, Users_Digits))
                dbl1 = Val(DS.Tables("Stock_A").Rows(0).Item("Sale" & N & "4").ToString) * MSolM
                List1.Items.Add("Export Price = " & Math.Round(dbl1, Users_Digits))
                dbl1 = Val(DS.Tables("Stock_A").Rows(0).Item("Sale" & N & "5").ToString) * MSolM
                List1.Items.Add("Retail = " & Math.Round(dbl1, Users_Digits))
                dbl1 = Val(DS.Tables("Stock_A").Rows(0).Item("Sale" & N & "6").ToString) * MSolM
                List1.Items.Add("Consumer Price = " & Math.Round(dbl1, Users_Digits))
                ' In Visual Basic, + binds tighter than &, so N + 1 is worked out first as a
                ' number. N = "0" reads LSale1 and N = "1" reads LSale2, unlike the Sale columns,
                ' which use N itself as the digit.
                dbl1 = Val(DS.Tables("Stock_A").Rows(0).Item("LSale" & N + 1).ToString) * MSolM
                List1.Items.Add("Last Sale Price = " & Math.Round(dbl1, Users_Digits))
                dbl1 = Val(DS.Tables("Stock_A").Rows(0).Item("OSale" & N + 1).ToString) * MSolM
                List1.Items.Add("Maximum Sale Price = " & Math.Round(dbl1, Users_Digits))
                dbl1 = Val(DS.Tables("Stock_A").Rows(0).Item("WSale" & N + 1).ToString) * MSolM
                List1.Items.Add("Minimum Sale Price = " & Math.Round(dbl1, Users_Digits))
                dbl1 = Val(DS.Tables("Stock_A").Rows(0).Item("ASale" & N + 1).ToString) * MSolM
                List1.Items.Add("Average Sale Price = " & Math.Round(dbl1, Users_Digits))
            End If
            ' Purchase prices use the same column set N and the same factor MSolM as the sale
            ' prices above.
            If Users_CheckL(17) = True Then
                Dim n1 As Double = 0
                n1 = Val(DS.Tables("Stock_A").Rows(0).Item("Pur" & N & "1").ToString) * MSolM
                List1.Items.Add("Last Purchases Price = " & Math.Round(n1, Users_Digits))
                n1 = Val(DS.Tables("Stock_A").Rows(0).Item("Pur" & N & "2").ToString) * MSolM
                List1.Items.Add("Last Cost Price = " & Math.Round(n1, Users_Digits))
                n1 = Val(DS.Tables("Stock_A").Rows(0).Item("Pur" & N & "3").ToString) * MSolM
                List1.Items.Add("Maximum Cost Price = " & Math.Round(n1, Users_Digits))
                n1 = Val(DS.Tables("Stock_A").Rows(0).Item("Pur" & N & "4").ToString) * MSolM
                List1.Items.Add("Average Cost = " & Math.Round(n1, Users_Digits))
                n1 = Val(DS.Tables("Stock_A").Rows(0).Item("Pur" & N & "5").ToString) * MSolM
                List1.Items.Add("Minimum Cost Price = " & Math.Round(n1, Users_Digits))
                n1 = Val(DS.Tables("Stock_A").Rows(0).Item("Pur" & N & "6").ToString) * MSolM
                List1.Items.Add("Fixed Cost Price = " & Math.Round(n1, Users_Digits))
            End If
            ' The latest-price lookup runs only when tCode is set. With Users_Check(11) on, it
            ' also filters on the type in gStr1.
            If Not tCode = "" And Users_Check(11) = True Then
                If DatabaseType = DBType.SqlServer Then
                    ' The rows are filtered to the currency in tMoney and sorted newest first, so
                    ' row 0 is the most recent matching entry.
                    Adapt = New SqlClient.SqlDataAdapter("Select * FROM [Stock_D] Where [CodeA] = @CodeA And [CodeB] = @CodeB And [Type] = @Type And [Money] = @Money Order By [Date] DESC", GSQLConnection)
                    Adapt.SelectCommand.Parameters.AddWithValue("@CodeA", If(tCode, ""))
                    Adapt.SelectCommand.Parameters.AddWithValue("@CodeB", If(gStr, ""))
                    Adapt.SelectCommand.Parameters.AddWithValue("@Type", If(gStr1, ""))
                    Adapt.SelectCommand.Parameters.AddWithValue("@Money", If(tMoney, ""))
                    Adapt.Fill(DS, "Stock_D")
                Else
                    If DatabaseType = DBType.Access Then
                        AAdapt = New OleDb.OleDbDataAdapter("Select * FROM [Stock_D] Where [CodeA] = ? And [CodeB] = ? And [Type] = ? And [Money] = ? Order By [Date] DESC", AccessConnection)
                        AAdapt.SelectCommand.Parameters.AddWithValue("@CodeA", If(tCode, ""))
                        AAdapt.SelectCommand.Parameters.AddWithValue("@CodeB", If(gStr, ""))
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Type", If(gStr1, ""))
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Money", If(tMoney, ""))
                        AAdapt.Fill(DS, "Stock_D")
                    Else
                        If DatabaseType = DBType.MySQL Then
                            MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("Select * FROM Stock_D Where CodeA = @CodeA And CodeB = @CodeB And Type = @Type And Money = @Money Order By Date DESC", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@CodeA", If(tCode, ""))
                            MAdapt.SelectCommand.Parameters.AddWithValue("@CodeB", If(gStr, ""))
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Type", If(gStr1, ""))
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Money", If(tMoney, ""))
                            MAdapt.Fill(DS, "Stock_D")
                        End If
                    End If
                End If
                If DS.Tables("Stock_D").Rows.Count > 0 Then
                    ' UPrice is shown without the MSolM factor because the query already kept only
                    ' rows whose Money equals tMoney. Unlike Val, CDbl raises an error on text it
                    ' cannot read.
                    Dim n1 As Double = CDbl(DS.Tables("Stock_D").Rows(0).Item("UPrice").ToString)
                    List1.Items.Add("Last Price = " & Math.Round(n1, Users_Digits))
                End If
            ElseIf Not tCode = "" And Users_Check(11) = False Then
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlClient.SqlDataAdapter("Select * FROM [Stock_D] Where [CodeA] = @CodeA And [CodeB] = @CodeB And [Money] = @Money Order By [Date] DESC", GSQLConnection)
                    Adapt.SelectCommand.Parameters.AddWithValue("@CodeA", If(tCode, ""))
                    Adapt.SelectCommand.Parameters.AddWithValue("@CodeB", If(gStr, ""))
                    Adapt.SelectCommand.Parameters.AddWithValue("@Money", If(tMoney, ""))
                    Adapt.Fill(DS, "Stock_D")
                Else
                    If DatabaseType = DBType.Access Then
                        AAdapt = New OleDb.OleDbDataAdapter("Select * FROM [Stock_D] Where [CodeA] = ? And [CodeB] = ? And [Money] = ? Order By [Date] DESC", AccessConnection)
                        AAdapt.SelectCommand.Parameters.AddWithValue("@CodeA", If(tCode, ""))
                        AAdapt.SelectCommand.Parameters.AddWithValue("@CodeB", If(gStr, ""))
                        AAdapt.SelectCommand.Parameters.AddWithValue("@Money", If(tMoney, ""))
                        AAdapt.Fill(DS, "Stock_D")
                    Else
                        If DatabaseType = DBType.MySQL Then
                            MAdapt = New MySql.Data.MySqlClient.MySqlDataAdapter("Select * FROM Stock_D Where CodeA = @CodeA And CodeB = @CodeB And Money = @Money Order By Date DESC", MySQLConnection)
                            MAdapt.SelectCommand.Parameters.AddWithValue("@CodeA", If(tCode, ""))
                            MAdapt.SelectCommand.Parameters.AddWithValue("@CodeB", If(gStr, ""))
                            MAdapt.SelectCommand.Parameters.AddWithValue("@Money", If(tMoney, ""))
                            MAdapt.Fill(DS, "Stock_D")
                        End If
                    End If
                End If
                If DS.Tables("Stock_D").Rows.Count > 0 Then
                    Dim n1 As Double = CDbl(DS.Tables("Stock_D").Rows(0).Item("UPrice").ToString)
                    List1.Items.Add("Last Price = " & Math.Round(n1, Users_Digits))
                End If
            End If
        End If
        ' DS.Clear empties the rows of every table but keeps the tables, so the DataSet stays
        ' usable if it is filled again.
        DS.Clear()
        ' The first price line is preselected; if no line was added, the error from index 0 is
        ' passed over by On Error Resume Next.
        List1.SelectedIndex = 0
    End Sub

    Private Sub List1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDoubleClick
        ' A double-click on a line closes the form with OK, the same as the OK button.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
