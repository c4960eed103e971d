' Toolbar and keyboard handlers for a stock assembly and correction voucher form with three item
' grids (DG1, DG2, DG3). The New, Assemble and Exit buttons can offer to save unsaved work through
' S_Save before acting. A shared Ok flag is set to True first, and the action goes ahead only if
' Ok is still True after S_Save. NumRec holds the current record number and T_NumRec passes values
' to and from other forms. The NoInv mode text decides what CmdMaster does, which report CmdPrint
' uses and whether CmdMake is shown. In the "تصحيح" mode, CmdMaster fills DG3 from current stock
' balances, and the other grids are refreshed on request.
Imports System.Data
Imports System.Math
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Shared by the three field buttons. T_NumRec is set to 19 before FrmFixedA is opened, and
    ''' PassGo tells whether to apply the result. Each grid is then resized and gets the first 15
    ''' captions as its headers.
    ''' </summary>
    Private Sub CmdFields_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
	 CmdFields1.Click, CmdFields2.Click, CmdFields3.Click

        Dim t As Integer
        T_NumRec = 19
        FrmFixedA.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            DG_Size(1)
            DG_Size(2)
            DG_Size(3)
            For t = 0 To 14
                DG1.Columns(t).HeaderText = Caption2_List.Items(t)
                DG2.Columns(t).HeaderText = Caption2_List.Items(t)
                DG3.Columns(t).HeaderText = Caption2_List.Items(t)
            Next t
            ' When Users_Check(11) is off, columns 5 to 9 of every grid take captions 6, 7, 5, 9,
            ' 8 in that order. This matches the layout CmdMaster writes in that mode: measure in
            ' 5, colour in 6, count in 7, unit size in 8 and total quantity in 9.
            If Users_Check(11) = False Then
                DG1.Columns(5).HeaderText = Caption2_List.Items(6)
                DG1.Columns(6).HeaderText = Caption2_List.Items(7)
                DG1.Columns(7).HeaderText = Caption2_List.Items(5)
                DG1.Columns(8).HeaderText = Caption2_List.Items(9)
                DG1.Columns(9).HeaderText = Caption2_List.Items(8)

                DG2.Columns(5).HeaderText = Caption2_List.Items(6)
                DG2.Columns(6).HeaderText = Caption2_List.Items(7)
                DG2.Columns(7).HeaderText = Caption2_List.Items(5)
                DG2.Columns(8).HeaderText = Caption2_List.Items(9)
                DG2.Columns(9).HeaderText = Caption2_List.Items(8)

                DG3.Columns(5).HeaderText = Caption2_List.Items(6)
                DG3.Columns(6).HeaderText = Caption2_List.Items(7)
                DG3.Columns(7).HeaderText = Caption2_List.Items(5)
                DG3.Columns(8).HeaderText = Caption2_List.Items(9)
                DG3.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Compacts DG1 after editing. It sorts by column 3, drops the rows at the top whose column 3
    ''' is empty, then adds 50 blank rows for entry and recomputes the totals for grid 1.
    ''' </summary>
    Private Sub CmdRef1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef1.Click

        On Error Resume Next
        Dim i As Integer

        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        ' Row 0 is always the one checked and removed, because each removal moves the next row up.
        ' The loop stops at the first row that has a value in column 3.
        For i = 0 To DG1.RowCount - 1
            If DG1(3, 0).Value = "" Or DG1(3, 0).Value Is Nothing Then
                DG1.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next i
        DG1.RowCount += 50
        SumNumbers(1)

    End Sub
    ''' <summary>
    ''' Same compaction as CmdRef1_Click, applied to DG2 and its totals (SumNumbers(2)).
    ''' </summary>
    Private Sub CmdRef2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef2.Click

        On Error Resume Next
        Dim i As Integer

        DG2.Sort(DG2.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For i = 0 To DG2.RowCount - 1
            If DG2(3, 0).Value = "" Or DG2(3, 0).Value Is Nothing Then
                DG2.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next i
        DG2.RowCount += 50
        SumNumbers(2)

    End Sub
    ''' <summary>
    ''' Loads the Stock_F_G rows of the current record into DS and prints them. Report 70 is used in
    ''' the "تصحيح" mode and report 69 otherwise. DS is cleared after printing so the next read does
    ''' not add rows to the old ones.
    ''' </summary>
    Private Sub CmdPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPrint.Click

        On Error Resume Next
        Read_To_DataSet("SELECT * FROM Stock_F_G" & " Where [Number] = " & NumRec, "Stock_F_G", DS)
        If NoInv.Text = "تصحيح" Then
            ClassReportA.Print_Crystal(DS, 70, True)
            DS.Clear()
        Else
            ClassReportA.Print_Crystal(DS, 69, True)
            DS.Clear()
        End If

    End Sub
    ''' <summary>
    ''' Starts a blank voucher. If there are unsaved edits and Users_Check(0) is on, the user
    ''' chooses Yes to save first, No to discard or Cancel to stay. T_NumRec is reused here to hold
    ''' that answer.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdNew.Click

        Ok = True
        If CmdSave.Enabled And Users_Check(0) Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then S_Save(False)
        End If
        ' Ok stays True unless S_Save(False) clears it, so a failed save keeps the current voucher
        ' on screen.
        If Ok Then
            New_Edit(15) = True
            NumRec = 0
            Fill_Card(Not Users_Check(24))
            NumInv.Focus()
        End If
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Uses the same save prompt as CmdNew_Click, then sets the form up for a new "تجميع" voucher.
    ''' It resets the price type, number, date and flags, and reads the next number into NumB for
    ''' the title.
    ''' </summary>
    Private Sub CmdMake_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdMake.Click

        Ok = True
        If CmdSave.Enabled And Users_Check(0) Then
            T_NumRec = MsgBox(LMessage(18), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, STitle)
            If T_NumRec = MsgBoxResult.Cancel Then Exit Sub
            Me.Cursor = Cursors.WaitCursor
            If T_NumRec = MsgBoxResult.Yes Then S_Save(False)
        End If
        If Ok Then
            New_Edit(15) = True
            NumRec = 0
            tNoInv = "تجميع"
            NoInv.Text = tNoInv
            TSale.Text = Users_PurPrice
            NumInv.Text = ""
            SDate.Value = Now.Date
            Send = False
            SP.Checked = False
            Audit.Checked = False
            ' Reads the next number for the current mode into NumB, which the title on the next
            ' line shows.
            Read_NumB_Stock_F(NoInv.Text, NumB, NumInv.Text)
            Me.Text = "تجميع وتفكيك المواد / " & Users_UserName & " - جديد - " & NumB
            Majed()
            NumInv.Focus()
        End If
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click

        S_Save(True)

    End Sub
    ''' <summary>
    ''' In the "تصحيح" mode, rebuilds DG3 as a list of items whose two stock balances need settling.
    ''' In any other mode it opens FrmSEA4 for the saved record, passing it through T_NumRec.
    ''' </summary>
    Private Sub CmdMaster_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdMaster.Click

        ' With Resume Next, a failing query or bad cell value moves on to the next statement
        ' instead of stopping the rebuild.
        On Error Resume Next
        Dim F As DataTable
        Dim j As Integer
        Dim UN As Double, UB As Double

        If NoInv.Text = "تصحيح" Then
            F = New DataTable()
            If MsgBox("هل أنت متأكد من التصحيح ؟", MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                With DG3
                    ' RowCount is read once when the loop starts, so this removes that many rows
                    ' from the top and empties the grid.
                    For j = 0 To .RowCount - 1
                        .Rows.RemoveAt(0)
                    Next j
                    ' The same query runs on each supported database, and only the command and
                    ' reader types change. It returns stock items (NoPec = 'مخزنية') with a unit
                    ' size (NumType) above 1 and a nonzero NumNow1 or NumNow2.
                    If DatabaseType = DBType.SqlServer Then
                        GSQLCmd = New System.Data.SqlClient.SqlCommand( _
                        "Select Stock_A.Code AS SCode, Stock_B.Stock AS SStock, Stock_A.Type1 AS SType1, Stock_A.Type2 AS SType2, Stock_B.Mensure AS SMensure, Stock_B.Color AS SColor, " & _
                        "Stock_B.NumNow1 AS SNumNow1, Stock_B.NumNow2 AS SNumNow2, Stock_A.NumType AS SNumType, Stock_A.NameA AS SNameA, Stock_A.SGroup AS SSGroup, " & _
                        "Stock_A.Serial1 AS SSerial1, Stock_A.Serial2 AS SSerial2, Stock_A.Money AS SMoney FROM Stock_A INNER JOIN Stock_B ON Stock_A.Number = Stock_B.Number" & _
                        " Where (Stock_B.NumNow1 <> 0 OR Stock_B.NumNow2 <> 0) And Stock_A.NoPec = 'مخزنية' And Stock_A.NumType > 1 Order By Stock_A.SGroup, Stock_A.Code, Stock_B.Stock", GSQLConnection)
                        GDR = GSQLCmd.ExecuteReader()
                        F.Load(GDR)
                        GDR.Close()
                        i = -1
                    ElseIf DatabaseType = DBType.Access Then
                        AccessCmd = New OleDbCommand( _
                        "Select Stock_A.Code AS SCode, Stock_B.Stock AS SStock, Stock_A.Type1 AS SType1, Stock_A.Type2 AS SType2, Stock_B.Mensure AS SMensure, Stock_B.Color AS SColor, " & _
                        "Stock_B.NumNow1 AS SNumNow1, Stock_B.NumNow2 AS SNumNow2, Stock_A.NumType AS SNumType, Stock_A.NameA AS SNameA, Stock_A.SGroup AS SSGroup, " & _
                        "Stock_A.Serial1 AS SSerial1, Stock_A.Serial2 AS SSerial2, Stock_A.Money AS SMoney FROM Stock_A INNER JOIN Stock_B ON Stock_A.Number = Stock_B.Number" & _
                        " Where (Stock_B.NumNow1 <> 0 OR Stock_B.NumNow2 <> 0) And Stock_A.NoPec = 'مخزنية' And Stock_A.NumType > 1 Order By Stock_A.SGroup, Stock_A.Code, Stock_B.Stock", AccessConnection)
                        AccessDR = AccessCmd.ExecuteReader()
                        F.Load(AccessDR)
                        AccessDR.Close()
                        i = -1
                    ElseIf DatabaseType = DBType.MySQL Then
                        MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand( _
                        "Select Stock_A.Code AS SCode, Stock_B.Stock AS SStock, Stock_A.Type1 AS SType1, Stock_A.Type2 AS SType2, Stock_B.Mensure AS SMensure, Stock_B.Color AS SColor, " & _
                        "Stock_B.NumNow1 AS SNumNow1, Stock_B.NumNow2 AS SNumNow2, Stock_A.NumType AS SNumType, Stock_A.NameA AS SNameA, Stock_A.SGroup AS SSGroup, " & _
                        "Stock_A.Serial1 AS SSerial1, Stock_A.Serial2 AS SSerial2, Stock_A.Money AS SMoney FROM Stock_A INNER JOIN Stock_B ON Stock_A.Number = Stock_B.Number" & _
                        " Where (Stock_B.NumNow1 <> 0 OR Stock_B.NumNow2 <> 0) And Stock_A.NoPec = 'مخزنية' And Stock_A.NumType > 1 Order By Stock_A.SGroup, Stock_A.Code, Stock_B.Stock", MySQLConnection)
                        MyDR = MySQLCmd.ExecuteReader()
                        F.Load(MyDR)
                        MyDR.Close()
                        i = -1
                    End If
                    ' i is the last grid row written and starts at -1. Each branch increments i as
                    ' it adds a row, and decrements it again if it removes a zero-quantity row, so
                    ' that index is reused.
                    For j = 0 To F.Rows.Count - 1
                        ' NumNow2 is negative: the shortfall is rounded up to whole units. For
                        ' example, NumNow2 = -25 and NumType = 12 give UN = 25 Mod 12 = 1 and UB =
                        ' 25 \ 12 = 2, raised to 3. The entry is -3, or -NumNow1 if NumNow1 is 3
                        ' or less.
                        If Val(F.Rows(j)("SNumNow2").ToString) < 0 And Users_Check(11) = True Then
                            .RowCount += 1
                            i += 1
                            UN = Abs(Val(F.Rows(j)("SNumNow2").ToString)) Mod Val(F.Rows(j)("SNumType").ToString)
                            UB = Abs(Val(F.Rows(j)("SNumNow2").ToString)) \ Val(F.Rows(j)("SNumType").ToString)
                            If UN <> 0 Then UB += 1
                            .Item(0, i).Value = F.Rows(j)("SStock").ToString
                            .Item(1, i).Value = F.Rows(j)("SSGroup").ToString
                            .Item(2, i).Value = F.Rows(j)("SCode").ToString
                            .Item(3, i).Value = F.Rows(j)("SNameA").ToString
                            .Item(4, i).Value = F.Rows(j)("SSerial1").ToString
                            .Item(6, i).Value = F.Rows(j)("SMensure").ToString
                            .Item(7, i).Value = F.Rows(j)("SColor").ToString
                            If Val(F.Rows(j)("SNumNow1").ToString) > UB Then
                                .Item(8, i).Value = -Round(UB, Users_Digits)
                            Else
                                .Item(8, i).Value = -Round(Val(F.Rows(j)("SNumNow1").ToString), Users_Digits)
                            End If
                            .Item(9, i).Value = F.Rows(j)("SType1").ToString
                            .Item(10, i).Value = Get_UPrice(.Item(2, i).Value, "", .Item(9, i).Value, TSale.Text, Users_SolM, Users_Money, True)
                            .Item(11, i).Value = Round(Val(.Item(8, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                            If Val(.Item(8, i).Value) = 0 Then
                                .Rows.RemoveAt(i)
                                i -= 1
                            End If
                        ElseIf Val(F.Rows(j)("SNumNow1").ToString) < 0 And Users_Check(11) = True Then
                            .RowCount += 1
                            i += 1
                            UN = Abs(Val(F.Rows(j)("SNumNow1").ToString)) * Val(F.Rows(j)("SNumType").ToString)
                            .Item(0, i).Value = F.Rows(j)("SStock").ToString
                            .Item(1, i).Value = F.Rows(j)("SSGroup").ToString
                            .Item(2, i).Value = F.Rows(j)("SCode").ToString
                            .Item(3, i).Value = F.Rows(j)("SNameA").ToString
                            .Item(4, i).Value = F.Rows(j)("SSerial1").ToString
                            .Item(6, i).Value = F.Rows(j)("SMensure").ToString
                            .Item(7, i).Value = F.Rows(j)("SColor").ToString
                            If Val(F.Rows(j)("SNumNow2").ToString) >= UN Then
                                .Item(8, i).Value = Round(Abs(Val(F.Rows(j)("SNumNow1").ToString)), Users_Digits)
                            Else
                                .Item(8, i).Value = Round(Val(F.Rows(j)("SNumNow2").ToString) \ Val(F.Rows(j)("SNumType").ToString), Users_Digits)
                            End If
                            .Item(9, i).Value = F.Rows(j)("SType1").ToString
                            .Item(10, i).Value = Get_UPrice(.Item(2, i).Value, "", .Item(9, i).Value, TSale.Text, Users_SolM, Users_Money, True)
                            .Item(11, i).Value = Round(Val(.Item(8, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                            If Val(.Item(8, i).Value) = 0 Then
                                .Rows.RemoveAt(i)
                                i -= 1
                            End If
                        Else
                            ' Mode with Users_Check(11) off. A row is added only when (NumNow1 -
                            ' NumNow2 * NumType) \ NumType is nonzero. For example, 50, 3 and 12
                            ' give (50 - 36) \ 12 = 1. Column 7 then gets 1, column 8 gets 12, and
                            ' column 9 gets 12, which is priced in column 11.
                            If Users_Check(11) = False Then
                                UB = Val(F.Rows(j)("SNumNow1").ToString)
                                UN = Val(F.Rows(j)("SNumNow2").ToString) * Val(F.Rows(j)("SNumType").ToString)
                                ' Items with both balances negative are skipped.
                                If UB < 0 And UN < 0 Then
                                ElseIf (UB - UN) \ Val(F.Rows(j)("SNumType").ToString) <> 0 Then
                                    .RowCount += 1
                                    i += 1
                                    .Item(0, i).Value = F.Rows(j)("SStock").ToString
                                    .Item(1, i).Value = F.Rows(j)("SSGroup").ToString
                                    .Item(2, i).Value = F.Rows(j)("SCode").ToString
                                    .Item(3, i).Value = F.Rows(j)("SNameA").ToString
                                    .Item(4, i).Value = F.Rows(j)("SSerial1").ToString
                                    .Item(5, i).Value = F.Rows(j)("SMensure").ToString
                                    .Item(6, i).Value = F.Rows(j)("SColor").ToString
                                    .Item(7, i).Value = (UB - UN) \ Val(F.Rows(j)("SNumType").ToString)
                                    .Item(8, i).Value = F.Rows(j)("SNumType").ToString
                                    .Item(9, i).Value = Val(.Item(7, i).Value) * Val(.Item(8, i).Value)
                                    .Item(10, i).Value = Get_UPrice(.Item(2, i).Value, "", F.Rows(j)("SType1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                                    .Item(11, i).Value = Round(Val(.Item(9, i).Value) * Val(.Item(10, i).Value), Users_Digits)
                                End If
                            End If
                        End If
                        ' Keeps the form responsive while a long item list is processed.
                        Application.DoEvents()
                    Next j
                    ' Adds 50 blank rows for further entry, then recomputes the totals for grid 3.
                    .RowCount += 50
                    F.Clear()
                End With
                SumNumbers(3)
                Me.Cursor = Cursors.Default
            End If
        Else
            If NumRec <> 0 Then
                Dim FrmSEA4 As New FrmSEA4
                T_NumRec = NumRec
                FrmSEA4.ShowDialog(Me)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Closes the form, but first offers to save unsaved edits when Users_Check(3) is on. Cancel
    ''' keeps the form open, and a save that clears Ok also keeps it open.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click

        Dim Answer As Integer
        If CmdSave.Enabled And Users_Check(3) Then
            Answer = MsgBox(LMessage(17), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, STitle)
            If Answer = MsgBoxResult.Cancel Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If Answer = MsgBoxResult.Yes Then S_Save(False)
            Me.Cursor = Cursors.Default
            If Ok Then Close()
        Else
            Close()
        End If

    End Sub
    ''' <summary>
    ''' F10, F9 and F12 act as Save, New and Exit. Each key focuses its button and sends Enter to
    ''' it, so a disabled Save or New button is skipped.
    ''' </summary>
    Private Sub FrmSNA3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If

    End Sub
    ''' <summary>
    ''' NumRec is taken from T_NumRec, which the opener sets before showing the form. The price type
    ''' and card are then loaded.
    ''' </summary>
    Private Sub FrmSNA3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        dano = False
        NumRec = T_NumRec
        Read_TSale(TSale)
        SFind = ""
        Auto_Size()
        Fill_Card(True)

    End Sub
    ''' <summary>
    ''' In the "تصحيح" mode, CmdMaster becomes the correction button, the tabs are hidden and the
    ''' price basis is fixed. Otherwise CmdMaster opens the image list, and it is enabled only for a
    ''' saved record (NumRec not 0). CmdMake shows only for the "نموذج صنع" mode.
    ''' </summary>
    Private Sub NoInv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoInv.SelectedIndexChanged

        CmdMaster.Enabled = True
        If NoInv.Text = "تصحيح" Then
            CmdMaster.Text = "تصحيح المواد"
            TabControl1.Visible = False
            TSale.Enabled = False
            TSale.Text = "آخر سعر تكلفة"
        Else
            If NumRec = 0 Then CmdMaster.Enabled = False
            CmdMaster.Text = "قائمة الصور"
            TabControl1.Visible = True
            TSale.Enabled = True
            TSale.Text = Users_PurPrice
        End If
        If NoInv.Text = "نموذج صنع" Then
            CmdMake.Visible = True
        Else
            CmdMake.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Enter in these header fields moves focus on like Tab.
    ''' </summary>
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, NoInv.KeyDown, SolOther.KeyDown

        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")

    End Sub
    ''' <summary>
    ''' Besides moving on, Enter fills the first row of each grid with the user's default stock
    ''' (column 0) and group (column 1) where those cells are empty.
    ''' </summary>
    Private Sub TSale_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TSale.KeyDown

        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            If DG1(0, 0).Value = "" Then DG1(0, 0).Value = Users_Stock
            If DG1(1, 0).Value = "" Then DG1(1, 0).Value = Users_Group
            If DG2(0, 0).Value = "" Then DG2(0, 0).Value = Users_Stock
            If DG2(1, 0).Value = "" Then DG2(1, 0).Value = Users_Group
            If DG3(0, 0).Value = "" Then DG3(0, 0).Value = Users_Stock
            If DG3(1, 0).Value = "" Then DG3(1, 0).Value = Users_Group
        End If

    End Sub
    ''' <summary>
    ''' Text1 is the in-place editor for DG1 cells. Enter, Up and Down first store its text into the
    ''' cell at LastCol and LastRow through PSetCellValue. Escape hides it without storing.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Text1.KeyDown

        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(1, LastCol, LastRow)
                DG1.Focus()
                ' CCell gives the next column to visit, or -1 after the last one. In that case the
                ' cursor moves to the next row at the first column, CCell(DG1, -1), and copies the
                ' stock and group from the row above into empty cells. The group is copied only
                ' when Users_Group is set.
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG1(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1(1, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1(0, DG1.CurrentRow.Index).Value = "" Then DG1(0, DG1.CurrentRow.Index).Value = gStr
                    If DG1(1, DG1.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG1(1, DG1.CurrentRow.Index).Value = gStr1
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                Text1.Visible = False
                DG1.Focus()
            ' After storing, the arrow key is sent on to the grid so it moves to the next row.
            Case Keys.Up
                PSetCellValue(1, LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(1, LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Down}")
        End Select

    End Sub
End Class
