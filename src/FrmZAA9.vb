''' <summary>
''' Moves stock references from one item code to another. The user enters a source code (F_Code) and
''' a target code (T_Code), or picks either with F4. Each TextChanged handler looks its code up in
''' Stock_A, shows the name and keeps the item number; a number of 0 means not found. OK is enabled
''' only while both numbers are non-zero. On OK, Stock_D and Stock_G rows are rewritten from the
''' source code to the target code, using the number and SGroup captured by the last target lookup.
''' </summary>
Public Class FrmZAA9
    Dim DS As New DataSet
    Dim SGroup As String = ""
    Dim FNumCode As Integer
    Dim TNumCode As Integer
    '*********************************************************************************************************************************
    Private Sub FrmZAA9_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        TNumCode = 0
        F_Name.Text = ""
        FNumCode = 0
        T_Name.Text = ""
    End Sub
    '*********************************************************************************************************************************
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        On Error GoTo UpdateFailed
        If MsgBox(LMessage(35), MsgBoxStyle.YesNo + (MsgBoxStyle.Question + MsgBoxStyle.DefaultButton1), STitle) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor

            ' Stock_D rows whose CodeB equals the source code get the target code. Quotes are
            ' doubled so that a code such as A'1 becomes the literal 'A''1' in the SQL.
            Call MdlConnection.Data_UpDate("Stock_D", "[CodeB] = '" & Replace(T_Code.Text, "'", "''") & "'", " Where [CodeB] = '" & Replace(F_Code.Text, "'", "''") & "'")
            ' Stock_G rows keyed by the source code take the target's number, code, name and
            ' group. These values come from the most recent T_Code lookup, so they match whatever
            ' T_Code held when OK was enabled.
            Call MdlConnection.Data_UpDate("Stock_G", "[NumCode] = " & TNumCode & ", [Code] = '" & Replace(T_Code.Text, "'", "''") & "', [Name] = '" & Replace(T_Name.Text, "'", "''") & "', [SGroup] = '" & Replace(SGroup, "'", "''") & "'", " Where [Code] = '" & Replace(F_Code.Text, "'", "''") & "'")

            Me.Cursor = Cursors.Default
            MessageBox.Show("تمت عملية النقل بنجاح ، قم بإعادة ترتيب الأرصدة", STitle, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

            Me.Close()
        End If
        ' This exit keeps the success path from falling into the error handler below.
        Exit Sub
' Any error in the confirm or update steps lands here, which restores the cursor and shows the
' error text.
UpdateFailed:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
    End Sub
    '*********************************************************************************************************************************
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
    '*********************************************************************************************************************************
    Private Sub F_Code_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles F_Code.TextChanged
        ' A failed read does not stop the handler; execution simply continues with the next
        ' statement.
        On Error Resume Next

        If F_Code.Text <> "" Then
            ' Fills the "Stock_A" table of the shared DS. T_Code_TextChanged reads the same table.
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(F_Code.Text, "'", "''") & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                F_Name.Text = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                ' Val turns an empty or non-numeric Number into 0. For example, "" gives 0, which
                ' leaves OK disabled just as a missing row does.
                FNumCode = Val(DS.Tables("Stock_A").Rows(0).Item("Number").ToString)
                ' OK needs both sides resolved. For example, FNumCode=12 with TNumCode=0 gives
                ' False.
                CmdOk.Enabled = (FNumCode <> 0 And TNumCode <> 0)
            Else
                F_Name.Text = ""
                FNumCode = 0
                CmdOk.Enabled = False
            End If
            ' The table is emptied after each read so the next lookup in either handler starts
            ' empty and Rows(0) is that lookup's own row.
            DS.Tables("Stock_A").Clear()
        Else
            F_Name.Text = ""
            FNumCode = 0
            CmdOk.Enabled = False
        End If
    End Sub
    '*********************************************************************************************************************************
    Private Sub T_Code_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles T_Code.TextChanged
        On Error Resume Next

        If T_Code.Text <> "" Then
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(T_Code.Text, "'", "''") & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                T_Name.Text = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                TNumCode = Val(DS.Tables("Stock_A").Rows(0).Item("Number").ToString)
                ' SGroup is written here and nowhere else. It is later stored in Stock_G.
                SGroup = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                CmdOk.Enabled = (FNumCode <> 0 And TNumCode <> 0)
            Else
                T_Name.Text = ""
                TNumCode = 0
                CmdOk.Enabled = False
            End If
            DS.Tables("Stock_A").Clear()
        Else
            T_Name.Text = ""
            TNumCode = 0
            CmdOk.Enabled = False
        End If
    End Sub
    '*********************************************************************************************************************************
    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        ' F4 opens the picker only when Users_CheckL(11) is True. The current code and name are
        ' placed in tCode and tName before the picker is shown.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim FRM As New FrmALA6
            tCode = F_Code.Text
            tName = F_Name.Text
            Select Case FRM.ShowDialog(Me)
                Case Windows.Forms.DialogResult.Yes, Windows.Forms.DialogResult.OK
                    ' On Yes or OK, the second cell of the picker's current row becomes the code.
                    ' Assigning it raises F_Code_TextChanged, which runs the lookup again.
                    F_Code.Text = FRM.DG.Rows(FRM.DG.CurrentRow.Index).Cells(1).Value
            End Select
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            FRM.Dispose()
        End If
    End Sub
    '*********************************************************************************************************************************
    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim FRM As New FrmALA6
            tCode = T_Code.Text
            tName = T_Name.Text
            Select Case FRM.ShowDialog(Me)
                Case Windows.Forms.DialogResult.Yes, Windows.Forms.DialogResult.OK
                    ' Setting T_Code raises T_Code_TextChanged, which refreshes TNumCode and
                    ' SGroup before OK can be used.
                    T_Code.Text = FRM.DG.Rows(FRM.DG.CurrentRow.Index).Cells(1).Value
            End Select
            FRM.Dispose()
        End If
    End Sub
End Class
