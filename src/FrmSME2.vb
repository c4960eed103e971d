''' <summary>
''' A modal picker that shows the Stock_F records for inventory CodeInv between the FDate and TDate
''' dates as a grid of buttons, leaving out records whose SSendE is 'Draft'. Ref queries whichever
''' database DatabaseType selects, loads the rows into DT and builds one button per row inside
''' Panel1. Clicking a button puts that record's Number into T_NumRec and closes with OK, and Escape
''' closes with Cancel. Load sets both dates to today and then calls Ref, and every later date
''' change calls Ref again. Dano stops the rebuild until Load has finished setting the dates.
''' </summary>
Public Class FrmSME2
    Dim Dano As Boolean
    Dim DT As New DataTable
    Public CodeInv As Byte
    Dim ItemsList As New List(Of Button)
    Dim ItemFont As New Font("Tahoma", 10, FontStyle.Bold)


    Private Sub Ref()
        ' Any failure, such as a connection error or a non-numeric Number, shows its message and
        ' leaves the buttons built so far on the panel.
        On Error GoTo ErrHandler
        Dim GGW, Ik, GGH, Iwid, gb, jx, T As Integer
        Dim xy As Button
        If Dano = True Then
            '**********************************************************************************
            For Ik = 0 To ItemsList.Count - 1
                ' Disposing each old button also removes it from Panel1, so the grid is rebuilt
                ' from an empty panel.
                ItemsList(Ik).Dispose()
            Next
            ItemsList.Clear()
            DT.Clear()
            '**********************************************************************************
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd = New SqlClient.SqlCommand("SELECT * FROM [Stock_F] Where [Date] >= '" & _
                    Format(FDate.Value, R_Date) & "' And [Date] <= '" & Format(TDate.Value, R_Date) & _
                    "' And [CodeInv] = " & CodeInv & " And [SSendE] <> 'Draft' Order By [Date], [NumB]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader()
                DT.Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd = New OleDb.OleDbCommand("SELECT * FROM [Stock_F] Where [Date] >= #" & _
                  Format(FDate.Value, R_Date) & "# And [Date] <= #" & Format(TDate.Value, R_Date) & _
                  "# And [CodeInv] = " & CodeInv & " And [SSendE] <> 'Draft' Order By [Date], [NumB]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader()
                DT.Load(AccessDR)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * FROM Stock_F Where Date >= '" & _
                    Format(FDate.Value, R_Date) & "' And Date <= '" & Format(TDate.Value, R_Date) & _
                    "' And CodeInv = " & CodeInv & " And SSendE <> 'Draft' Order By Date, NumB", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT.Load(MyDR)
                MyDR.Close()
            End If
            '**********************************************************************************
            Iwid = (Panel1.Width - 27) \ 115   'Number of items at width
            ' The spare width is shared among the columns: 573 / 4 = 143.25, which is stored as
            ' 143 pixels per button.
            GGW = (Panel1.Width - 27) / Iwid  'center width
            If DT.Rows.Count Mod Iwid = 0 Then
                gb = DT.Rows.Count \ Iwid
            Else
                gb = DT.Rows.Count \ Iwid + 1
            End If

            ' GGH is still zero at this point, so only the height of gb rows is compared. For
            ' example, 10 rows in 4 columns need 3 rows of 345 pixels. If that fits, a 14-pixel
            ' margin is used instead, giving (586 \ 115) = 5 columns of 117 pixels.
            If ((gb * 115) + GGH) < Panel1.Height Then
                Iwid = (Panel1.Width - 14) \ 115
                GGW = (Panel1.Width - 14) / Iwid
            End If
            GGH = 2
            '*************************************************************************
            jx = 0
            For T = 0 To DT.Rows.Count - 1
                xy = New Button
                xy.Width = GGW
                xy.Height = 115
                xy.Name = ("btn_Item")
                xy.Location = New Point(7 + (jx * GGW), GGH)
                xy.Text = DT.Rows(T).Item("PayTime").ToString & _
                   vbCr & CDate(DT.Rows(T).Item("Date").ToString) & _
                   vbCr & DT.Rows(T).Item("SolNet").ToString & _
                   " " & DT.Rows(T).Item("RMoney").ToString
                If DT.Rows(T).Item("PayE").ToString = "Cash" Then
                    xy.Text = xy.Text & vbCr & "CASH"
                ElseIf DT.Rows(T).Item("PayE").ToString = "Credit" Then
                    xy.Text = xy.Text & vbCr & "CREDIT CARD"
                End If
                xy.Text = xy.Text & vbCr & DT.Rows(T).Item("TPayE").ToString
                If DT.Rows(T).Item("Customer").ToString <> "" Then xy.Text = xy.Text & vbCr & DT.Rows(T).Item("Customer").ToString
                ' TabIndex holds the record Number that ButtonHandler later reads.
                xy.TabIndex = CInt(DT.Rows(T).Item("Number").ToString)
                Panel1.Controls.Add(xy)
                ItemsList.Add(xy)
                AddHandler xy.Click, AddressOf ButtonHandler
                ItemsList(T).ForeColor = Color.Black
                ItemsList(T).BackColor = Color.White
                ItemsList(T).Cursor = Cursors.Hand
                ItemsList(T).TextAlign = ContentAlignment.MiddleCenter
                ItemsList(T).Font = ItemFont
                ' After every Iwid buttons, the layout goes back to the first column and moves
                ' down one 115-pixel row.
                If (T + 1) Mod Iwid = 0 Then
                    jx = 0
                    GGH = GGH + 115
                Else
                    jx = jx + 1
                End If
            Next
            DT.Clear()
        End If
        Exit Sub
ErrHandler:
        MsgBox(Err.Description)
    End Sub
    Public Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' TabIndex is read late-bound from sender, which is always one of the buttons built in
        ' Ref.
        T_NumRec = sender.TabIndex
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub FrmSME2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub FrmSME2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.DialogResult = Windows.Forms.DialogResult.None
        ' Setting the dates below raises ValueChanged, and Ref skips its work while Dano is False.
        Dano = False

        FDate.Value = Now.Date
        TDate.Value = Now.Date
        Dano = True
        Call Ref()
    End Sub

    Private Sub FDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FDate.ValueChanged, TDate.ValueChanged
        Call Ref()
    End Sub

    Private Sub FrmSME2_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The shared button font lives as long as the form and is released with it.
        ItemFont.Dispose()
    End Sub
End Class
