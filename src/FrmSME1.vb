' Shows draft Stock_F records dated between two pickers as a grid of buttons and returns the
' chosen record's number. On load the dates are filled in, then Ref queries whichever database
' type is active and rebuilds the buttons on Panel1. Changing either date runs Ref again. Clicking
' a button stores its number in T_NumRec and closes with OK, while Escape closes with Cancel.
' CodeInv and tFoFo filter the query, so the caller sets them before showing the form.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Public Class FrmSME1
    ''' <summary>
    ''' Stays False while Load fills the date pickers, so Ref exits at once instead of querying on
    ''' each ValueChanged those assignments raise.
    ''' </summary>
    Dim Dano As Boolean
    Dim SS As String = ""
    Dim DT As New DataTable
    Public CodeInv As Byte
    Public tFoFo As Integer
    Private Sub Ref()
        ' Any failure jumps to RefErr, which closes whichever readers exist, empties DT and shows
        ' the message.
        On Error GoTo RefErr
        Dim V1 As Integer
        If Dano = False Then Exit Sub
        ' Disposes the previous buttons and their own fonts, but leaves a font shared with Panel1
        ' alone.
        For i = 0 To ItemsList.Count - 1
            If ItemsList(i).Font IsNot Panel1.Font Then ItemsList(i).Font.Dispose()
            ItemsList(i).Dispose()
        Next
        ItemsList.Clear()
        DT.Clear()
        ' A nonzero tFoFo limits rows to one NCustomer.
        If tFoFo <> 0 Then SS = " And NCustomer = " & tFoFo
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd = New SqlCommand("SELECT * FROM [Stock_F] Where [Date] >= '" & Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & "' And [CodeInv] = " & CodeInv & " And [SSendE] = 'Draft'" & SS & " Order By [Date], [NumB]", GSQLConnection)
            GDR = GSQLCmd.ExecuteReader
            DT.Load(GDR)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd = New OleDbCommand("SELECT * FROM [Stock_F] Where [Date] >= #" & Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & "# And [CodeInv] = " & CodeInv & " And [SSendE] = 'Draft'" & SS & " Order By [Date], [NumB]", AccessConnection)
            AccessDR = AccessCmd.ExecuteReader
            DT.Load(AccessDR)
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd = New MySqlCommand("SELECT * FROM Stock_F Where Date >= '" & Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & "' And CodeInv = " & CodeInv & " And SSendE = 'Draft'" & SS & " Order By Date, NumB", MySQLConnection)
            MyDR = MySQLCmd.ExecuteReader
            DT.Load(MyDR)
            MyDR.Close()
        End If
        Dim X1 As Integer
        ' The 27 px margin leaves room for a vertical scrollbar. For example, a width of 500 gives
        ' Conta 473 and len 4 columns, and XX = 473 / 4 rounds to 118 px per button.
        Dim Conta As Integer = Panel1.Width - 27
        Dim len As Integer = Conta \ 115
        Dim XX As Integer = Conta / len
        If DT.Rows.Count Mod len = 0 Then
            X1 = DT.Rows.Count \ len
        Else
            X1 = (DT.Rows.Count \ len) + 1
        End If
        ' When every row fits without scrolling (for example 10 rows in 4 columns is 3 rows, or
        ' 345 px), the grid is recomputed with only a 14 px margin.
        If X1 * 115 + V1 < Panel1.Height Then
            Conta = Panel1.Width - 14
            len = Conta \ 115
            XX = Conta / len
        End If
        V1 = 2
        Dim k As Integer = 0
        Dim Aho As Button
        For i = 0 To DT.Rows.Count - 1
            Aho = New Button
            Aho.Width = XX
            Aho.Height = 115
            Aho.Name = "btn_Item"
            Aho.Location = New Point(7 + (k * XX), V1)
            Aho.Text = DT.Rows(i).Item("PayTime").ToString & vbCr & CDate(DT.Rows(i).Item("Date").ToString) & vbCr & DT.Rows(i).Item("SolNet").ToString & " " & DT.Rows(i).Item("RMoney").ToString & vbCr & DT.Rows(i).Item("TPayE").ToString
            If DT.Rows(i).Item("Customer").ToString <> "" Then Aho.Text = Aho.Text & vbCr & DT.Rows(i).Item("Customer").ToString
            ' TabIndex carries the record's Number so ButtonHandler can read it back.
            Aho.TabIndex = DT.Rows(i).Item("Number").ToString
            Panel1.Controls.Add(Aho)
            ItemsList.Add(Aho)
            AddHandler Aho.Click, AddressOf ButtonHandler
            ItemsList(i).ForeColor = Color.Black
            ItemsList(i).BackColor = Color.White
            ItemsList(i).Cursor = Cursors.Hand
            ItemsList(i).TextAlign = ContentAlignment.MiddleCenter
            ItemsList(i).Font = New Font("Tahoma", 10, FontStyle.Bold)
            ' After len buttons the column resets and placement moves down one 115 px row.
            If (i + 1) Mod len = 0 Then
                k = 0
                V1 = V1 + 115
            Else
                k = k + 1
            End If
        Next
        DT.Clear()
        Exit Sub
RefErr:
        If GDR IsNot Nothing Then GDR.Close()
        If AccessDR IsNot Nothing Then AccessDR.Close()
        If MyDR IsNot Nothing Then MyDR.Close()
        DT.Clear()
        MsgBox(Err.Description)
    End Sub
    Private ItemsList As New List(Of Button)
    Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' T_NumRec is how the picked record reaches the code that opened this form.
        T_NumRec = sender.TabIndex
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub FrmSME1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            DialogResult = DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub FrmSME1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        DialogResult = DialogResult.None
        Dano = False
        Get_Dates(FDate.Value, TDate.Value, "Stock_F")
        Dano = True
        Call Ref()
    End Sub

    Private Sub FDate_ValueChanged(sender As System.Object, e As System.EventArgs) Handles FDate.ValueChanged, TDate.ValueChanged
        Call Ref()
    End Sub
End Class
