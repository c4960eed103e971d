' Lays out and fills the sales form's item grid, and sends a welcome line to a serial device and a
' second screen. Auto_Size first reloads the field lists through Get_Fields. It then stretches the
' form to the primary monitor and moves or widens each control by the change in size. DG_Size and
' Ref read the same Width_List and Caption2_List to size, caption and hide DG1's columns, and
' Ref(1) calls DG_Size itself, so the lists must be loaded before Ref runs. Columns 5 to 9 of DG1
' hold the same five fields in two orders chosen by Users_Check(11), and DG_Size and Ref both
' follow that choice. Every method here uses On Error Resume Next, so a failing step is skipped
' and the following steps still run.
Partial Public Class FrmSNA21
    Inherits System.Windows.Forms.Form

    Private Sub Open_Pole()
        On Error Resume Next
        Dim SLine As String
        Dim I As Integer
        ' Serial output needs the flag set to 1 and a non-empty port name. The port is set to 9600
        ' baud, no parity, 8 data bits and one stop bit, and Open is called only if it is not
        ' already open. If Open fails, the writes below also fail and nothing is reported.
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            SLine = ""
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = 9600
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One
            If Pole.IsOpen = False Then Pole.Open()
            ' Centres the welcome text in MaxChar columns, with any odd space going to the left.
            ' Example: MaxChar 20 and a 7-character text give Int(13 / 2) = 6, so PadLeft(14) adds
            ' 7 spaces on the left and the loop adds 6 on the right. For a 25-character text,
            ' Int(-2.5) = -3 and PadLeft(23) adds nothing, so the full text is sent.
            SLine = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " "c)
            ' Right-pads up to exactly MaxChar characters. When the text is already that long or
            ' longer, the loop runs zero times.
            For I = 1 To Users_ACC_T_MaxChar - Len(SLine)
                SLine = SLine & " "
            Next
            Pole.Write(SLine)
            ' The centred text is followed by MaxChar more spaces.
            Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "c))
        End If
        ' The second-screen output depends only on the flag and on more than one monitor being
        ' attached. It does not need a COM port to be configured.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(1)
            Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If
    End Sub
    ''' <summary>
    ''' Errors from Close or Dispose are ignored, so this can be called whether or not Open_Pole
    ''' ever opened the port.
    ''' </summary>
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub
    Private Sub Auto_Size()
        On Error Resume Next
        Dim LSize As Integer
        Dim LMove As Integer
        Dim Width_P As Integer
        Dim Height_P As Integer
        ' Reloads Width_List and the caption lists that DG_Size and Ref read later.
        Get_Fields()
        Top = 0
        Left = 0
        ' Records the design size before the form is enlarged. Every control below is moved or
        ' stretched by the difference.
        Width_P = Width
        Height_P = Height
        TopMost = Users_EmpChk(96)
        Size = SystemInformation.PrimaryMonitorSize
        ' When the form is not topmost, it is made 40 pixels shorter than the monitor, and LMove
        ' is measured from that reduced height.
        If Users_EmpChk(96) = False Then Height = Height - 40
        ' Example: a 1000x700 form on a 1920x1080 monitor that is not topmost gives LSize 920 and
        ' LMove 1040 - 700 = 340.
        LMove = Height - Height_P
        LSize = Width - Width_P
        ' Wide containers grow by LSize. Controls on the right side shift right by LSize so they
        ' keep their distance from the right edge, and controls under the grid move down by LMove.
        GroupBox1.Width = GroupBox1.Width + LSize
        GroupBox2.Width = GroupBox2.Width + LSize
        GroupBox3.Width = GroupBox3.Width + LSize
        GroupBox3.Top = GroupBox3.Top + LMove
        GroupBox5.Width = GroupBox5.Width + LSize
        GroupBox5.Top = GroupBox5.Top + LMove
        Label3.Left = Label3.Left + LSize
        NumInv.Left = NumInv.Left + LSize
        PayTime.Left = PayTime.Left + LSize
        Label6.Left = Label6.Left + LSize
        SDate.Left = SDate.Left + LSize
        Label5.Left = Label5.Left + LSize
        SName.Width = SName.Width + LSize
        Label8.Left = Label8.Left + LSize
        Customer.Width = Customer.Width + LSize
        GroupBox4.Height = GroupBox4.Height + LMove
        ' GroupBox4 grows by LMove, and its six stacked buttons share that growth. Each one gains
        ' LMove/6 in height, and the k-th button after BStock moves down k sixths, so the buttons
        ' stay end to end. With LMove 120, each grows 20 and BGroup to BTotal move down 20, 40,
        ' 60, 80 and 100. LMove/6 is a Double that is rounded to Integer separately in each
        ' assignment, so when LMove is not a multiple of 6 the buttons can differ by a pixel.
        BStock.Height = BStock.Height + (LMove / 6)
        BGroup.Height = BGroup.Height + (LMove / 6)
        BName.Height = BName.Height + (LMove / 6)
        BQty.Height = BQty.Height + (LMove / 6)
        BUPrice.Height = BUPrice.Height + (LMove / 6)
        BTotal.Height = BTotal.Height + (LMove / 6)
        BGroup.Top = BGroup.Top + (LMove / 6)
        BName.Top = BName.Top + ((LMove / 6) * 2)
        BQty.Top = BQty.Top + ((LMove / 6) * 3)
        BUPrice.Top = BUPrice.Top + ((LMove / 6) * 4)
        BTotal.Top = BTotal.Top + ((LMove / 6) * 5)
        ' The grid takes the full change in both directions. The edit buttons under it follow its
        ' bottom-right corner down and to the right.
        DG1.Width = DG1.Width + LSize
        DG1.Height = DG1.Height + LMove
        CmdRef.Top = CmdRef.Top + LMove
        CmdFields.Top = CmdFields.Top + LMove
        CmdFind.Top = CmdFind.Top + LMove
        CmdDel.Top = CmdDel.Top + LMove
        CmdPast.Top = CmdPast.Top + LMove
        CmdCut.Top = CmdCut.Top + LMove
        CmdCopy.Top = CmdCopy.Top + LMove
        CmdInsert.Top = CmdInsert.Top + LMove
        CmdRef.Left = CmdRef.Left + LSize
        CmdFields.Left = CmdFields.Left + LSize
        CmdFind.Left = CmdFind.Left + LSize
        CmdDel.Left = CmdDel.Left + LSize
        CmdPast.Left = CmdPast.Left + LSize
        CmdCut.Left = CmdCut.Left + LSize
        CmdCopy.Left = CmdCopy.Left + LSize
        CmdInsert.Left = CmdInsert.Left + LSize
        ' The totals under the grid keep their horizontal place and only move down.
        Total.Top = Total.Top + LMove
        SumNum.Top = SumNum.Top + LMove
        SumLines.Top = SumLines.Top + LMove
        SumKg.Top = SumKg.Top + LMove
        ' Right-side labels and fields shift right by LSize, while Note widens by LSize instead.
        Label20.Left = Label20.Left + LSize
        SolH.Left = SolH.Left + LSize
        Label12.Left = Label12.Left + LSize
        MVAT.Left = MVAT.Left + LSize
        Label7.Left = Label7.Left + LSize
        SolOther.Left = SolOther.Left + LSize
        Label18.Left = Label18.Left + LSize
        SalesMan.Left = SalesMan.Left + LSize
        Label17.Left = Label17.Left + LSize
        Note.Width = Note.Width + LSize
        CmdExit.Left = CmdExit.Left + LSize
        CmdInvList.Left = CmdInvList.Left + LSize
        CmdDraftList.Left = CmdDraftList.Left + LSize
        CmdCashDrawer.Left = CmdCashDrawer.Left + LSize
        CmdAddOrder.Left = CmdAddOrder.Left + LSize
        CmdCustomer.Left = CmdCustomer.Left + LSize
    End Sub
    Private Sub DG_Size()
        On Error Resume Next
        Dim iRec As DataGridView
        iRec = DG1
        ' CCel_Size applies the stored widths first, and the steps below then override or hide
        ' particular columns.
        Call CCel_Size(DG1, Width_List)
        ' With Users_Check(11) on, columns 5 to 9 are Serial, Mensure, Color, Qty and Type. Flags
        ' 7, 25 and 26 can hide Serial, Mensure and Color.
        If Users_Check(11) = True Then
            If Users_Check(7) = False Then iRec.Columns(5).Visible = False
            If Users_Check(25) = False Then iRec.Columns(6).Visible = False
            If Users_Check(26) = False Then iRec.Columns(7).Visible = False
        Else
            ' With Users_Check(11) off, the columns are Mensure, Color, Serial, Type and Qty.
            ' Width_List keeps the widths in the other order, so entries 6, 7, 5, 9 and 8 are
            ' mapped onto columns 5 to 9.
            iRec.Columns(5).Width = Width_List.Items(6)
            iRec.Columns(6).Width = Width_List.Items(7)
            iRec.Columns(7).Width = Width_List.Items(5)
            iRec.Columns(8).Width = Width_List.Items(9)
            iRec.Columns(9).Width = Width_List.Items(8)
            ' Flags 25 and 26 hide the same Mensure and Color fields as in the other layout; only
            ' their column numbers differ.
            If Users_Check(25) = False Then iRec.Columns(5).Visible = False
            If Users_Check(26) = False Then iRec.Columns(6).Visible = False
        End If
        ' These columns are only ever hidden here, never shown: 10 Discount by flag 20, 11 VAT by
        ' flag 17, 4 BarCode by flag 8 and 15 Note by flag 16.
        If Users_Check(20) = False Then iRec.Columns(10).Visible = False
        If Users_Check(17) = False Then iRec.Columns(11).Visible = False
        ' Column 14 (TVAT) is also hidden when its stored width is 0.
        If Users_Check(17) = False Or Width_List.Items(14) = 0 Then iRec.Columns(14).Visible = False
        If Users_Check(8) = False Then iRec.Columns(4).Visible = False
        If Users_Check(16) = False Then iRec.Columns(15).Visible = False
        iRec = Nothing
    End Sub
    Private Sub Get_Fields()
        On Error Resume Next
        Dim SSS As String
        ' After clearing, the four lists hold only what Read_Records supplies for an empty SSS and
        ' the argument 25.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        SSS = ""
        Call Read_Records(SSS, Field_List, Caption1_List, Caption2_List, Width_List, 25)
    End Sub
    Private Sub Ref(ByVal Index As Integer)
        On Error Resume Next
        Dim I As Integer
        Dim X As Integer
        ' N starts at -1 and is incremented before each use. It is the zero-based index shared by
        ' the new grid row and the matching DataTable row, while X only counts iterations.
        Dim N As Integer = -1
        ' Index 1 reloads DG1 from Stock_G and index 2 reloads DG2 from ACC_E. Any other value
        ' leaves both grids untouched.
        If Index = 1 Then
            Dim DGR As DataGridView
            DGR = DG1
            With DGR
                For I = 0 To 15
                    .Columns(I).HeaderText = Caption2_List.Items(I)
                Next
                ' In the alternate layout, the headers of columns 5 to 9 are overwritten using the
                ' same permutation DG_Size uses for the widths.
                If Users_Check(11) = False Then
                    .Columns(5).HeaderText = Caption2_List.Items(6)
                    .Columns(6).HeaderText = Caption2_List.Items(7)
                    .Columns(7).HeaderText = Caption2_List.Items(5)
                    .Columns(8).HeaderText = Caption2_List.Items(9)
                    .Columns(9).HeaderText = Caption2_List.Items(8)
                End If
                ' Removing row 0 once for each existing row empties the grid before it is
                ' reloaded.
                For I = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next I
                ' DG_Size runs after the captions are set and before rows are added, so the widths
                ' and hidden columns apply to the new data.
                Call DG_Size()
                ' Loads only the lines of NumRec whose TypeE is empty, sorted by Num.
                Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = ''" & " Order By [Num]", "Stock_G", DS)
                For X = 1 To DS.Tables("Stock_G").Rows.Count
                    .RowCount += 1
                    N += 1
                    ' The row header shows a 1-based line number.
                    .Rows(N).HeaderCell.Value = (N + 1).ToString
                    .Item(0, N).Value = DS.Tables("Stock_G").Rows(N).Item("Stock").ToString
                    .Item(1, N).Value = DS.Tables("Stock_G").Rows(N).Item("SGroup").ToString
                    .Item(2, N).Value = DS.Tables("Stock_G").Rows(N).Item("Code").ToString
                    .Item(3, N).Value = DS.Tables("Stock_G").Rows(N).Item("Name").ToString
                    .Item(4, N).Value = DS.Tables("Stock_G").Rows(N).Item("BarCode").ToString
                    ' The same five fields go into columns 5 to 9 in whichever of the two orders
                    ' the flag selects.
                    If Users_Check(11) = True Then
                        .Item(5, N).Value = DS.Tables("Stock_G").Rows(N).Item("Serial").ToString
                        .Item(6, N).Value = DS.Tables("Stock_G").Rows(N).Item("Mensure").ToString
                        .Item(7, N).Value = DS.Tables("Stock_G").Rows(N).Item("Color").ToString
                        .Item(8, N).Value = DS.Tables("Stock_G").Rows(N).Item("Qty").ToString
                        .Item(9, N).Value = DS.Tables("Stock_G").Rows(N).Item("Type").ToString
                    Else
                        .Item(5, N).Value = DS.Tables("Stock_G").Rows(N).Item("Mensure").ToString
                        .Item(6, N).Value = DS.Tables("Stock_G").Rows(N).Item("Color").ToString
                        .Item(7, N).Value = DS.Tables("Stock_G").Rows(N).Item("Serial").ToString
                        .Item(8, N).Value = DS.Tables("Stock_G").Rows(N).Item("Type").ToString
                        .Item(9, N).Value = DS.Tables("Stock_G").Rows(N).Item("Qty").ToString
                    End If
                    .Item(10, N).Value = DS.Tables("Stock_G").Rows(N).Item("Discount").ToString
                    .Item(11, N).Value = DS.Tables("Stock_G").Rows(N).Item("VAT").ToString
                    .Item(12, N).Value = DS.Tables("Stock_G").Rows(N).Item("UPrice").ToString
                    .Item(13, N).Value = DS.Tables("Stock_G").Rows(N).Item("Total").ToString
                    .Item(14, N).Value = DS.Tables("Stock_G").Rows(N).Item("TVAT").ToString
                    .Item(15, N).Value = DS.Tables("Stock_G").Rows(N).Item("Note").ToString
                    ' Column 16 is looked up from the code and the Type column of the current
                    ' layout, which is 9 or 8.
                    .Item(16, N).Value = Read_NameE(.Item(2, N).Value, .Item(If(Users_Check(11) = True, 9, 8), N).Value)
                    If Users_Check(11) = True Then
                        ' The balance lookup uses the code, stock, Mensure and Color columns of
                        ' the current layout. The alternate layout passes an empty string where
                        ' the other passes Type.
                        .Item(17, N).Value = Read_Balance(.Item(2, N).Value, .Item(0, N).Value, .Item(6, N).Value, .Item(7, N).Value, .Item(9, N).Value, Pay)
                    Else
                        .Item(17, N).Value = Read_Balance(.Item(2, N).Value, .Item(0, N).Value, .Item(5, N).Value, .Item(6, N).Value, "", Pay)
                    End If
                    ' Column 18 takes whatever tKg holds at this point, after this row's
                    ' Read_Balance call.
                    .Item(18, N).Value = tKg
                Next X
                ' Fifty blank rows are added after the loaded lines so more lines can be entered.
                .RowCount += 50
                ' Emptying the shared DS table means the next Read_To_DataSet into it starts with
                ' no rows from this read.
                DS.Tables("Stock_G").Clear()
            End With
            DGR = Nothing
            Exit Sub
        End If
        If Index = 2 Then
            Dim DGR As DataGridView
            DGR = DG2
            With DGR
                For I = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next I
                ' Index 2 loads the entries of NumQ, sorted by Num, into DG2's eleven columns.
                Call Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
                For X = 1 To DS.Tables("ACC_E").Rows.Count
                    .RowCount += 1
                    N += 1
                    .Item(0, N).Value = DS.Tables("ACC_E").Rows(N).Item("Maden").ToString
                    .Item(1, N).Value = DS.Tables("ACC_E").Rows(N).Item("Daen").ToString
                    .Item(2, N).Value = DS.Tables("ACC_E").Rows(N).Item("Code").ToString
                    .Item(3, N).Value = DS.Tables("ACC_E").Rows(N).Item("Name").ToString
                    .Item(4, N).Value = DS.Tables("ACC_E").Rows(N).Item("Note").ToString
                    .Item(5, N).Value = DS.Tables("ACC_E").Rows(N).Item("SNumDoc").ToString
                    ' Money and SolM are shown only for rows whose Money differs from SMoney.Text.
                    ' For matching rows, both cells are left blank.
                    If DS.Tables("ACC_E").Rows(N).Item("Money").ToString <> SMoney.Text Then
                        .Item(6, N).Value = DS.Tables("ACC_E").Rows(N).Item("Money").ToString
                        .Item(7, N).Value = DS.Tables("ACC_E").Rows(N).Item("SolM").ToString
                    Else
                        .Item(6, N).Value = ""
                        .Item(7, N).Value = ""
                    End If
                    .Item(8, N).Value = DS.Tables("ACC_E").Rows(N).Item("RMoney").ToString
                    .Item(9, N).Value = DS.Tables("ACC_E").Rows(N).Item("NumDoc").ToString
                    .Item(10, N).Value = DS.Tables("ACC_E").Rows(N).Item("NumInv").ToString
                Next X
                .RowCount += 50
                ' Clears the shared ACC_E table for the same reason as the Stock_G one above.
                DS.Tables("ACC_E").Clear()
            End With
            DGR = Nothing
            Exit Sub
        End If
    End Sub
End Class
