' Shows one inventory code's stock records in a date range as a grid of clickable buttons and
' returns the chosen record's number to the caller. Load sets both date pickers to today and calls
' Ref, and any later change to either picker calls Ref again to rebuild the grid. Ref stores each
' record's number in its button's TabIndex. ButtonHandler copies that number into T_NumRec and
' closes with OK, while Escape closes with Cancel. CodeInv must be set before the form loads,
' because every query filters on it.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Public Class FrmSMA2
    ''' <summary>
    ''' While False, Ref does nothing, so Load can set the pickers without running queries.
    ''' </summary>
    Dim Dano As Boolean
    Dim DT As New DataTable
    Public CodeInv As Byte
    Dim ItemsList As New List(Of Button)
    Dim BtnFont As New System.Drawing.Font("Tahoma", 10, FontStyle.Bold)

    Private Sub Ref()
        On Error GoTo ErrRef
        If Dano = True Then
            Dim Y As Integer
            ' Old buttons are disposed and forgotten before the new query, so repeated refreshes
            ' do not stack buttons on the panel.
            For Y = 0 To ItemsList.Count - 1
                ItemsList(Y).Dispose()
            Next
            ItemsList.Clear()
            DT.Clear()
            ' Each branch runs the same query: Access wraps dates in #, and MySQL uses unbracketed
            ' names. Draft rows are excluded, and rows are ordered by date, then NumB.
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd = New SqlClient.SqlCommand("SELECT * FROM [Stock_F] Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "' And [CodeInv] = " & CodeInv & " And [SSendE] <> 'Draft' Order By [Date], [NumB]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
                DT.Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd = New OleDbCommand("SELECT * FROM [Stock_F] Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "# And [CodeInv] = " & CodeInv & " And [SSendE] <> 'Draft' Order By [Date], [NumB]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                DT.Load(AccessDR)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd = New MySqlCommand("SELECT * FROM Stock_F Where Date >= '" & Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & "' And CodeInv = " & CodeInv & " And SSendE <> 'Draft' Order By Date, NumB", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT.Load(MyDR)
                MyDR.Close()
            End If

            ' Fits as many 115-pixel cells as the width allows after a 27-pixel allowance, and
            ' WBtn spreads the leftover width; for example, width 600 gives IW 4 and WBtn 573/4 =
            ' 143.
            Dim IW As Integer = (Panel1.Width - 27) \ 115
            Dim WBtn As Integer = (Panel1.Width - 27) / IW
            Dim LH As Integer
            ' LH is the row count at that column count, rounded up: 10 records in 4 columns give
            ' 3.
            If DT.Rows.Count Mod IW = 0 Then
                LH = DT.Rows.Count \ IW
            Else
                LH = DT.Rows.Count \ IW + 1
            End If

            ' If those rows fit in the panel height, the allowance shrinks to 14: 3*115+2 = 347 in
            ' a 400-pixel panel makes IW 586\115 = 5 and WBtn 117.
            If (LH * 115) + 2 < Panel1.Height Then
                IW = (Panel1.Width - 14) \ 115
                WBtn = (Panel1.Width - 14) / IW
            End If

            Dim HBtn As Integer = 2
            Dim LWB As Integer = 0
            Dim X As Integer

            For X = 0 To DT.Rows.Count - 1
                Dim B As New Button
                B.Width = WBtn
                B.Height = 115
                B.Name = "btn_Item"
                B.Location = New Point(7 + (LWB * WBtn), HBtn)
                B.Text = DT.Rows(X).Item("PayTime").ToString & vbCr & CDate(DT.Rows(X).Item("Date").ToString) & vbCr & DT.Rows(X).Item("SolNet").ToString & " " & DT.Rows(X).Item("RMoney").ToString
                If DT.Rows(X).Item("PayE").ToString = "Cash" Then
                    B.Text = B.Text & vbCr & "نقدي"
                ElseIf DT.Rows(X).Item("PayE").ToString = "Credit" Then
                    B.Text = B.Text & vbCr & "بطاقة إئتمان"
                End If
                B.Text = B.Text & vbCr & DT.Rows(X).Item("TPay").ToString

                If DT.Rows(X).Item("Customer").ToString <> "" Then
                    B.Text = B.Text & vbCr & DT.Rows(X).Item("Customer").ToString
                End If
                ' The record Number travels in TabIndex so ButtonHandler can read it back after
                ' the table is cleared.
                B.TabIndex = DT.Rows(X).Item("Number").ToString
                Panel1.Controls.Add(B)
                ItemsList.Add(B)
                AddHandler B.Click, AddressOf ButtonHandler
                ItemsList.Item(X).ForeColor = Color.Black
                ItemsList.Item(X).BackColor = Color.White
                ItemsList.Item(X).Cursor = Cursors.Hand
                ItemsList.Item(X).TextAlign = ContentAlignment.MiddleCenter
                ItemsList.Item(X).Font = BtnFont
                ' After every IW-th button, the column resets and the next row starts 115 pixels
                ' lower.
                If (X + 1) Mod IW = 0 Then
                    LWB = 0
                    HBtn = HBtn + 115
                Else
                    LWB = LWB + 1
                End If
            Next
            DT.Clear()
        End If
        Exit Sub
ErrRef:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub

    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As EventArgs)
        ' Reads the TabIndex set in Ref, late-bound from sender, and hands it over through
        ' T_NumRec.
        T_NumRec = sender.TabIndex
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub FrmSMA2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub FrmSMA2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.DialogResult = Windows.Forms.DialogResult.None
        ' The flag stays False while the pickers are set, so their ValueChanged events skip Ref;
        ' the single explicit Ref then loads today's records.
        Dano = False
        FDate.Value = Now.Date
        TDate.Value = Now.Date
        Dano = True
        Ref()
    End Sub

    ''' <summary>
    ''' Both pickers share this handler, so changing either end of the range rebuilds the grid.
    ''' </summary>
    Private Sub FDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FDate.ValueChanged, TDate.ValueChanged
        Ref()
    End Sub
End Class
