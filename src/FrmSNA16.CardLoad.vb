' Loads one invoice card from Stock_F into the form's fields and checks whether its invoice number
' is already used by another record. Fill_Card first resets the card's fields to defaults. It then
' overwrites them from the Stock_F row whose Number equals NumRec, or asks Read_NumB_Stock_F for a
' new NumB when no such row exists. The shared dano flag stays False during the fill, so change
' handlers that check it do nothing; it is set True before Ref and SumNumbers recalculate.
' Is_Older queries through the shared command that matches DatabaseType and reports through the
' shared Ok flag.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient

Imports System.Runtime.CompilerServices

Partial Public Class FrmSNA16
    Inherits System.Windows.Forms.Form

#Region "Auto Fill Fileds"
    ''' <summary>
    ''' MR True also resets the account, currency, payment type and sale price fields to the user
    ''' defaults; MR False leaves them as they are until the stored row replaces them. Errors are
    ''' skipped line by line, so a failed assignment leaves that field at its default.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        ' Handlers for Audit, TPay, Discount and SolH return early while dano is False, so setting
        ' fields here does not start their recalculations.
        dano = False
        PayTime.Text = 0
        Pay.Text = "صالحة"
        SP.Checked = False
        Note.Text = ""
        Discount.Text = 0
        NumInv.Text = ""
        SDate.Value = Now.Date
        Audit.Checked = Not Users_EmpChk(95)
        NumB = 0
        SolH.Text = 0
        SalesMan.Text = Users_UserName

        If MR = True Then
            SolM.Text = Users_SolM1
            TPay.Text = "على الحساب"
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
            NumCode = 0
            SCode.Text = ""
            SName.Text = ""
            TSale.Text = Users_SalePrice
            Customer.Text = ""
        End If
        ' Err is cleared so the check below reflects only Read_To_DataSet; if it fails, the card
        ' keeps its defaults and dano stays False.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0)("NumB").ToString
            MSolM = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            NoInv = DS.Tables("Stock_F").Rows(0)("NoInv").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0)("NumInv").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0)("Date").ToString
            NumCode = DS.Tables("Stock_F").Rows(0)("NumCode").ToString
            SName.Text = DS.Tables("Stock_F").Rows(0)("Name").ToString
            ' Code is set after Name and NumCode, but before Customer, TSale and Discount.
            ' Changing SCode.Text runs the account lookup in SCode_TextChanged, which overwrites
            ' NumCode, SName, Discount, TSale and Customer. Because Customer, TSale and Discount
            ' are assigned on the lines below, their stored values win.
            SCode.Text = DS.Tables("Stock_F").Rows(0)("Code").ToString
            Customer.Text = DS.Tables("Stock_F").Rows(0)("Customer").ToString
            TPay.Text = DS.Tables("Stock_F").Rows(0)("TPay").ToString
            TSale.Text = DS.Tables("Stock_F").Rows(0)("TSale").ToString
            SMoney.Text = DS.Tables("Stock_F").Rows(0)("Money").ToString
            RMoney.Text = DS.Tables("Stock_F").Rows(0)("RMoney").ToString
            SolM.Text = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            LRMoney.Text = DS.Tables("Stock_F").Rows(0)("RMoney").ToString
            LSolM.Text = DS.Tables("Stock_F").Rows(0)("SolM").ToString
            Discount.Text = DS.Tables("Stock_F").Rows(0)("Discount").ToString
            PayTime.Text = DS.Tables("Stock_F").Rows(0)("PayTime").ToString
            SolH.Text = DS.Tables("Stock_F").Rows(0)("SolH").ToString
            SalesMan.Text = DS.Tables("Stock_F").Rows(0)("SalesMan").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0)("Note").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0)("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0)("Audit").ToString
            ' Either stored spelling of valid shows the Arabic valid label; any other value,
            ' including an empty one, shows the damaged label.
            If DS.Tables("Stock_F").Rows(0)("Pay").ToString = "صالحة" Or DS.Tables("Stock_F").Rows(0)("Pay").ToString = "Valid" Then
                Pay.Text = "صالحة"
            Else
                Pay.Text = "تالفة"
            End If
            Me.Text = NoInv & " / " & DS.Tables("Stock_F").Rows(0)("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0)("NumB").ToString
        Else
            ' No stored row means a new card: Read_NumB_Stock_F is given the literal "4" together
            ' with NumB and NumInv.Text, and the title marks the card as new.
            Read_NumB_Stock_F("4", NumB, NumInv.Text)
            Me.Text = NoInv & " / " & Users_UserName & " - جديد - " & NumB
        End If
        ' DS is cleared once the row has been copied, so it is empty for its next use.
        DS.Clear()
        Majed()
        dano = True
        ' With MR False the totals are recalculated only when Users_Check(24) is False; otherwise
        ' the displayed totals are left as they were.
        If MR = True Then
            Ref()
            SumNumbers()
        Else
            If Users_Check(24) = False Then
                Ref()
                SumNumbers()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets Ok True when no invoice with CodeInv 4 uses this NumInv, or when the one found is the
    ''' record being edited. Sets it False when another record holds it. Ok is not reset first, so an
    ''' unknown DatabaseType leaves its previous value. A failed query sets Ok to False.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 4 And [NumInv] = @NumInv"
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            ' Parameters are cleared right after execution so the shared command carries none into
            ' its next use.
            GSQLCmd.Parameters.Clear()
            ' Only the first returned row is compared with NumRec; HasRows tells whether the query
            ' matched anything at all.
            GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            ElseIf GDR("Number") = NumRec Then
                Ok = True
            ElseIf GDR("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            ' OleDb binds ? placeholders by position, so the @NumInv name given below plays no
            ' part in matching.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [CodeInv] = 4 And [NumInv] = ?"
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessCmd.Parameters.Clear()
            AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            ElseIf AccessDR("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number from Stock_F Where CodeInv = 4 And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MySQLCmd.Parameters.Clear()
            MyDR.Read()
            If MyDR.HasRows = False Then
                Ok = True
            ElseIf MyDR("Number") = NumRec Then
                Ok = True
            ElseIf MyDR("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
        End If
        If Err.Number <> 0 Then Ok = False
    End Sub
#End Region

End Class
