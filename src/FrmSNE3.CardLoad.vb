' Loads one Stock_F record, chosen by NumRec, into the collection-and-dismantling form, or
' prepares a new one. It also checks whether an invoice number pair already belongs to a different
' record. Fill_Card resets every field, reads the record or fetches the next numbers, calls Majed
' and then the Ref and SumNumbers passes. Is_Older leaves its answer in Ok and uses whichever of
' three database back ends DatabaseType names.
Imports System.Data.OleDb
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MR marks a fresh card: it takes the default invoice type and price text and always runs the
    ''' Ref and SumNumbers passes. Otherwise those passes run only when Users_Check(24) is off.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next

        ' Resetting first means any field that fails to convert below keeps these defaults,
        ' because errors are skipped.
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

        If MR = True Then
            NoInv.Text = tNoInv
            TSale.Text = Users_PurPriceE
        End If

        ' Err is cleared so that only a failure of this read can end the load early.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        If Err.Number <> 0 Then Exit Sub

        If DS.Tables("Stock_F").Rows.Count > 0 Then
            ' Column values go through ToString and rely on implicit conversion to Integer, Date
            ' and Boolean; a value that fails to convert keeps the value set by the reset above.
            NumB = DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
            CPay = DS.Tables("Stock_F").Rows(0).Item("CPay").ToString
            NumInv.Text = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
            NoInv.Text = DS.Tables("Stock_F").Rows(0).Item("NoInvE").ToString
            SDate.Value = DS.Tables("Stock_F").Rows(0).Item("Date").ToString
            TSale.Text = DS.Tables("Stock_F").Rows(0).Item("TSaleE").ToString
            SolOther.Text = DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString
            Note.Text = DS.Tables("Stock_F").Rows(0).Item("Note").ToString
            SP.Checked = DS.Tables("Stock_F").Rows(0).Item("SP").ToString
            Audit.Checked = DS.Tables("Stock_F").Rows(0).Item("Audit").ToString
            Send = DS.Tables("Stock_F").Rows(0).Item("Send").ToString

            Me.Text = "Collection & Dismantling / " & DS.Tables("Stock_F").Rows(0).Item("UserName").ToString & " - " & DS.Tables("Stock_F").Rows(0).Item("NumB").ToString
        Else
            ' With no stored record, Read_NumB_Stock_F supplies NumB and the invoice number for
            ' the current invoice type, and the caption marks the card as new.
            Read_NumB_Stock_F(NoInv.Text, NumB, NumInv.Text)
            Me.Text = "Collection & Dismantling / " & Users_UserName & " - New - " & NumB
        End If

        DS.Clear()

        Majed()
        ' dano stays False while the fields are being filled and becomes True only after Majed has
        ' run.
        dano = True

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
    ''' Sets Ok to True when no Stock_F row has this NoInvE and NumInv pair, or when the first such
    ''' row is the record being edited (NumRec). For example, if the pair belongs to record 40, Ok
    ''' is True with NumRec 40 and False with NumRec 0. An unknown DatabaseType leaves Ok unchanged.
    ''' </summary>
    Private Sub Is_Older()
        ' If a query or read fails, Ok is set to False.
        On Error Resume Next

        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInvE] = @NoInvE And [NumInv] = @NumInv"
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NoInvE", NoInv.Text)
            GSQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            GDR = GSQLCmd.ExecuteReader
            ' Only the first matching row is read, so the answer rests on that row's Number.
            GDR.Read()

            If Not GDR.HasRows Then
                Ok = True
            Else
                If GDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf GDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            ' The reader is closed and the parameters cleared so the shared command can be reused
            ' by the next query.
            GDR.Close()
            GSQLCmd.Parameters.Clear()

        ElseIf DatabaseType = DBType.Access Then
            ' Access uses positional '?' placeholders, so the two parameters must be added in the
            ' same order as they appear in the query.
            AccessCmd.CommandText = "Select [Number] from [Stock_F] Where [NoInvE] = ? And [NumInv] = ?"
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NoInvE", NoInv.Text)
            AccessCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()

            If Not AccessDR.HasRows Then
                Ok = True
            Else
                If AccessDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()

        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number from Stock_F Where NoInvE = @NoInvE And NumInv = @NumInv"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NoInvE", NoInv.Text)
            MySQLCmd.Parameters.AddWithValue("@NumInv", NumInv.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()

            If Not MyDR.HasRows Then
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
