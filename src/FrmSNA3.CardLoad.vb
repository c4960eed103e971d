' Loads one Stock_F record into the form and checks whether another record shares its NoInv and
' NumInv. Fill_Card resets the entry fields, then reads the row whose Number is NumRec into them.
' When no such row exists, it gets fresh numbers through Read_NumB_Stock_F instead. It then calls
' Majed, followed by Ref and SumNumbers for 1 to 3. Is_Older runs the duplicate query on whichever
' of SQL Server, Access or MySQL is configured and sets the Ok flag from the first match.
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient

Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form

    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        ' dano stays False for the whole load and becomes True only after Majed, once the fields
        ' hold the record.
        dano = False
        NumB = 0
        NumInv.Text = ""

        CPay = 0
        SDate.Value = Now.Date
        Send = False
        SolOther.Text = 0
        SP.Checked = False
        Note.Text = ""
        Audit.Checked = False

        ' For MR True, NoInv and TSale start from tNoInv and Users_PurPrice; a found record
        ' overwrites both.
        If MR = True Then
            NoInv.Text = tNoInv
            TSale.Text = Users_PurPrice
        End If

        ' Err is cleared so the check below sees only a failure of this query. On failure the
        ' method leaves with the reset values and dano still False.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("Stock_F").Rows.Count > 0 Then
            NumB = DS.Tables("Stock_F").Rows(0)("NumB").ToString()
            CPay = DS.Tables("Stock_F").Rows(0)("CPay").ToString()
            NumInv.Text = DS.Tables("Stock_F").Rows(0)("NumInv").ToString()
            NoInv.Text = DS.Tables("Stock_F").Rows(0)("NoInv").ToString()
            SDate.Value = DS.Tables("Stock_F").Rows(0)("Date").ToString()
            TSale.Text = DS.Tables("Stock_F").Rows(0)("TSale").ToString()
            SolOther.Text = DS.Tables("Stock_F").Rows(0)("SolOther").ToString()
            Note.Text = DS.Tables("Stock_F").Rows(0)("Note").ToString()
            SP.Checked = DS.Tables("Stock_F").Rows(0)("SP").ToString()
            Audit.Checked = DS.Tables("Stock_F").Rows(0)("Audit").ToString()
            Send = DS.Tables("Stock_F").Rows(0)("Send").ToString()
            Text = "تجميع وتفكيك المواد / " & DS.Tables("Stock_F").Rows(0)("UserName").ToString() & " - " & DS.Tables("Stock_F").Rows(0)("NumB").ToString()
        Else
            ' No row for NumRec means a new record. NumB and NumInv come from Read_NumB_Stock_F
            ' for the current NoInv, and the title shows the current user and the new NumB.
            Read_NumB_Stock_F(NoInv.Text, NumB, NumInv.Text)
            Text = "تجميع وتفكيك المواد / " & Users_UserName & " - جديد - " & NumB
        End If
        ' Clearing DS drops the Stock_F rows so the next load starts empty.
        DS.Clear()

        Majed()

        dano = True

        ' With MR True the refresh always runs; otherwise it is skipped when option 24 is set.
        If MR = True Then
            Ref(1)
            Ref(2)
            Ref(3)
            SumNumbers(1)
            SumNumbers(2)
            SumNumbers(3)
        Else
            If Users_Check(24) = False Then
                Ref(1)
                Ref(2)
                Ref(3)
                SumNumbers(1)
                SumNumbers(2)
                SumNumbers(3)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets Ok to False when another record already has the same NoInv and NumInv, or when the
    ''' check itself fails. Any other
    ''' DatabaseType leaves Ok unchanged.
    ''' </summary>
    Private Sub Is_Older()
        ' Only the first matching row is read. No row, or a row whose Number equals NumRec, gives
        ' True; any other Number gives False.
        On Error Resume Next

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = @NoInv And [NumInv] = @NumInv"
            ' Parameters are cleared before and after the query so the shared command carries no
            ' old values into its next use.
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NoInv", NoInv.Text)
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows = False Then
                Ok = True
            Else
                If GDR("Number") = NumRec Then
                    Ok = True
                ElseIf GDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            GDR.Close()
            GSQLCmd.Parameters.Clear()

        ElseIf DatabaseType = DBType.Access Then
            ' The ? placeholders are filled by position, so NoInv must be added before NumInv; the
            ' parameter names play no part in matching.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInv] = ? And [NumInv] = ?"
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NoInv", NoInv.Text)
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows = False Then
                Ok = True
            Else
                If AccessDR("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()

        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInv = @NoInv And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NoInv", NoInv.Text)
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows = False Then
                Ok = True
            Else
                If MyDR("Number") = NumRec Then
                    Ok = True
                ElseIf MyDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
        If Err.Number <> 0 Then Ok = False
    End Sub

End Class
