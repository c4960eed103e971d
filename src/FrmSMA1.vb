''' <summary>
''' Shows the draft rows of Stock_F for the chosen date range and CodeInv as a grid of clickable
''' buttons, and returns the clicked row's Number through T_NumRec with DialogResult OK. Ref
''' rebuilds the grid: it frees the old buttons, reloads rows from whichever database type is
''' active, lays out the buttons, then empties the table. Dano holds Ref off until Load has set the
''' dates, and both date pickers call Ref when they change. Escape closes with Cancel.
''' </summary>
Public Class FrmSMA1

    Dim Dano As Boolean
    Dim SS As String = ""
    Dim DT As New DataTable
    Public CodeInv As Byte
    Public tFoFo As Integer
    Private Sub FrmSMA1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub FrmSMA1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' DialogResult is reset to None so the caller only sees OK after a button click or Cancel
        ' after Escape.
        Me.DialogResult = System.Windows.Forms.DialogResult.None
        Dano = False
        ' Dano stays False during Get_Dates, so any ValueChanged it raises skips Ref; Ref then
        ' runs once.
        Call Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Dano = True
        Call Ref()
    End Sub

    Private Sub FDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FDate.ValueChanged, TDate.ValueChanged
        Call Ref()
    End Sub

    Private ItemsList As New List(Of Button)

    Private Sub Ref()
        On Error Resume Next
        If Dano = True Then
            For i As Integer = 0 To ItemsList.Count - 1
                ' Each button gets its own Font at creation, so that Font is disposed with the
                ' button; the panel's shared font is never disposed.
                If ItemsList.Item(i).Font IsNot Panel1.Font Then ItemsList.Item(i).Font.Dispose()
                ItemsList.Item(i).Dispose()
            Next
            ItemsList.Clear()
            DT.Clear()
            ' The customer filter is added only when tFoFo is nonzero; otherwise SS keeps whatever
            ' it already holds.
            If tFoFo <> 0 Then
                SS = " And NCustomer = " & tFoFo
            End If
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd = New SqlClient.SqlCommand("SELECT * FROM [Stock_F] Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "' And [CodeInv] = " & CodeInv & " And [SSendE] = 'Draft'" & SS & " Order By [Date], [NumB]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
                DT.Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd = New OleDb.OleDbCommand("SELECT * FROM [Stock_F] Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "# And [CodeInv] = " & CodeInv & " And [SSendE] = 'Draft'" & SS & " Order By [Date], [NumB]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                DT.Load(AccessDR)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * FROM Stock_F Where Date >= '" & Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & "' And CodeInv = " & CodeInv & " And SSendE = 'Draft'" & SS & " Order By Date, NumB", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT.Load(MyDR)
                MyDR.Close()
            End If

            ' Columns are 115 pixels wide; for example a 500-pixel panel gives (500-27)\115 = 4
            ' columns, each 473/4 rounded to 118 pixels.
            Dim bcol As Integer = (Panel1.Width - 27) \ 115
            Dim wid As Integer = (Panel1.Width - 27) / bcol
            Dim brow As Integer
            Dim h As Integer
            ' Row count rounds up, so 10 rows over 4 columns need 3 button rows.
            If DT.Rows.Count Mod bcol = 0 Then
                brow = (DT.Rows.Count) \ bcol
            Else
                brow = (DT.Rows.Count) \ bcol + 1
            End If
            ' When every button row fits in the panel height, the margin shrinks from 27 to 14; in
            ' the example the width becomes 486/4, rounded to 122.
            If (brow * 115) + h < Panel1.Height Then
                bcol = (Panel1.Width - 14) \ 115
                wid = (Panel1.Width - 14) / bcol

            End If
            Dim top As Integer = 2
            Dim x As Integer = 0
            For i As Integer = 0 To DT.Rows.Count - 1
                Dim btn = New Button
                btn.Width = wid
                btn.Height = 115
                btn.Name = "btn_Item"
                btn.Location = New Point(7 + (x * wid), top)
                btn.Text = DT.Rows(i).Item("PayTime").ToString & Chr(13) & CDate(DT.Rows(i).Item("Date").ToString) & Chr(13) & DT.Rows(i).Item("SolNet").ToString & " " & DT.Rows(i).Item("RMoney").ToString & Chr(13) & DT.Rows(i).Item("TPay").ToString
                If DT.Rows(i).Item("Customer").ToString <> "" Then
                    btn.Text = btn.Text & Chr(13) & DT.Rows(i).Item("Customer").ToString
                End If
                ' The row's Number is stored in TabIndex so ButtonHandler can read it back from
                ' the clicked button.
                btn.TabIndex = DT.Rows(i).Item("Number").ToString
                Panel1.Controls.Add(btn)
                ItemsList.Add(btn)
                AddHandler btn.Click, AddressOf ButtonHandler

                ItemsList.Item(i).ForeColor = Color.Black
                ItemsList.Item(i).BackColor = Color.White
                ItemsList.Item(i).Cursor = Cursors.Hand
                ItemsList.Item(i).TextAlign = ContentAlignment.MiddleCenter
                ItemsList.Item(i).Font = New Font("Tahoma", 10, FontStyle.Bold)


                ' After every bcol buttons, x returns to the first column and top moves down one
                ' 115-pixel row.
                If (i + 1) Mod bcol = 0 Then
                    x = 0
                    top = top + 115
                Else
                    x = x + 1
                End If
            Next
            ' The table is only needed to build the buttons, so it is emptied once they exist.
            DT.Clear()
            ' With On Error Resume Next, errors during loading or layout do not stop the loop;
            ' only the last error's description is shown.
            If Err.Number <> 0 Then
                MsgBox(Err.Description, MsgBoxStyle.Critical)
            End If
        End If
    End Sub
    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' T_NumRec is set before the form closes with OK, so the caller can read the selected
        ' Number once the dialog returns.
        T_NumRec = sender.TabIndex
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
