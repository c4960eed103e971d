' Fits the form to the main window, applies the user's column widths, captions and visibility to
' the grid, and loads saved lines into it. Get_Fields fills the hidden Field_List, Caption1_List,
' Caption2_List and Width_List from Read_Records. Auto_Size calls it first, so DG_Size and Ref can
' read widths and captions from those lists afterwards. Ref(1) fills DG with the Stock_G lines of
' NumRec; any other index fills DG2 with the ACC_E lines of NumQ. When Users_Check(11) is false,
' columns 5–9 use a swapped layout that DG_Size and Ref must both follow.
Partial Public Class FrmSNA12
    Inherits System.Windows.Forms.Form

#Region "اابعاد كائنات حساب الاعمدة و الصفوف"
#End Region 'اابعاد كائنات حساب الاعمدة و الصفوف
#Region " حساب حجم الاعمدة "
    ''' <summary>
    ''' dw1 and dh1 first hold the old size, then the growth. For example, a form 800 wide beside a
    ''' ToolStrip 1240 wide becomes 1200 wide, so dw1 = 400. Right-hand controls then shift by 400,
    ''' while centre fields shift by 200 and widen by 200 so they stay between their neighbours.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        'ترتيب الاعمدة حسب قيم المستخدمين
        Get_Fields()
        Dim dw1 As Integer
        Dim dh1 As Integer
        ' The form sits at 20,20 and is 40 pixels narrower and shorter than the main window's
        ' toolstrip width and height.
        Me.Top = 20
        Me.Left = 20
        dw1 = Me.Width
        dh1 = Me.Height
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        dh1 = Me.Height - dh1
        dw1 = Me.Width - dw1
        GroupBox2.Width = GroupBox2.Width + dw1
        GroupBox3.Width = GroupBox3.Width + dw1
        GroupBox4.Width = GroupBox4.Width + dw1
        ' Only GroupBox3 moves down by dh1; the other group boxes just widen.
        GroupBox3.Top = GroupBox3.Top + dh1
        'ازاحة عناوين حقول البيانات--------------------------------------
        Label11.Left = Label11.Left + dw1
        SCode.Left = SCode.Left + dw1
        SName.Left = SName.Left + dw1 / 2
        SName.Width = SName.Width + dw1 / 2
        Label9.Left = Label9.Left + dw1 / 2
        CCode.Left = CCode.Left + dw1 / 2
        Customer.Width = Customer.Width + dw1 / 2
        Label6.Left = Label6.Left + dw1
        SDate.Left = SDate.Left + dw1
        Label4.Left = Label4.Left + dw1
        Pay.Left = Pay.Left + dw1
        Label7.Left = Label7.Left + dw1
        TPay.Left = TPay.Left + dw1
        Label40.Left = Label40.Left + dw1 / 2
        SMoney.Left = SMoney.Left + dw1 / 2
        Label39.Left = Label39.Left + dw1 / 2
        RMoney.Left = RMoney.Left + dw1 / 2
        SolM.Left = SolM.Left + dw1 / 2
        Label1.Left = Label1.Left + dw1 / 2
        TSale.Left = TSale.Left + dw1 / 2
        FlowLayoutPanel1.Left = FlowLayoutPanel1.Left + dw1
        ' The grid takes all of the gained width and height. The command buttons below it
        ' therefore move down by dh1 and right by dw1.
        DG.Width = DG.Width + dw1
        DG.Height = DG.Height + dh1
        CmdRef.Top = CmdRef.Top + dh1
        CmdFields.Top = CmdFields.Top + dh1
        CmdXls.Top = CmdXls.Top + dh1
        CmdXls1.Top = CmdXls1.Top + dh1
        CmdQty.Top = CmdQty.Top + dh1
        CmdFind.Top = CmdFind.Top + dh1
        CmdCMoney.Top = CmdCMoney.Top + dh1
        CmdDel.Top = CmdDel.Top + dh1
        CmdPast.Top = CmdPast.Top + dh1
        CmdCut.Top = CmdCut.Top + dh1
        CmdCopy.Top = CmdCopy.Top + dh1
        CmdInsert.Top = CmdInsert.Top + dh1
        CmdCDiscount.Top = CmdCDiscount.Top + dh1

        CmdRef.Left = CmdRef.Left + dw1
        CmdFields.Left = CmdFields.Left + dw1
        CmdXls.Left = CmdXls.Left + dw1
        CmdXls1.Left = CmdXls1.Left + dw1
        CmdQty.Left = CmdQty.Left + dw1
        CmdFind.Left = CmdFind.Left + dw1
        CmdCMoney.Left = CmdCMoney.Left + dw1
        CmdDel.Left = CmdDel.Left + dw1
        CmdPast.Left = CmdPast.Left + dw1
        CmdCut.Left = CmdCut.Left + dw1
        CmdCopy.Left = CmdCopy.Left + dw1
        CmdInsert.Left = CmdInsert.Left + dw1
        CmdCDiscount.Left = CmdCDiscount.Left + dw1

        ' The total labels only move down, keeping their horizontal place.
        Total.Top = Total.Top + dh1
        SumNum.Top = SumNum.Top + dh1
        SumLines.Top = SumLines.Top + dh1
        SumKg.Top = SumKg.Top + dh1

        Label20.Left = Label20.Left + dw1
        SolH.Left = SolH.Left + dw1
        Label19.Left = Label19.Left + dw1
        SolOther.Left = SolOther.Left + dw1
        Label24.Left = Label24.Left + dw1
        SolD.Left = SolD.Left + dw1
        Label21.Left = Label21.Left + dw1
        SolPay.Left = SolPay.Left + dw1
        Label18.Left = Label18.Left + dw1
        SalesMan.Left = SalesMan.Left + dw1
        Label17.Left = Label17.Left + dw1
        Note.Width = Note.Width + dw1

        CmdPrint.Top = CmdPrint.Top + dh1
        CmdNew.Top = CmdNew.Top + dh1
        CmdSave.Top = CmdSave.Top + dh1
        CmdBillPrint.Top = CmdBillPrint.Top + dh1
        CmdExit.Top = CmdExit.Top + dh1
        CmdPrint.Left = CmdPrint.Left + dw1
        CmdSave.Left = CmdSave.Left + dw1
        CmdNew.Left = CmdNew.Left + dw1
    End Sub
#End Region 'حساب حجم الاعمدة
#Region "تنظيم شكل الاعمدة"
    ''' <summary>
    ''' CCel_Size applies the stored widths. When Users_Check(11) is false, columns 5–9 take widths
    ''' from swapped slots (5←6, 6←7, 7←5, 8←9, 9←8), matching the header swap in Ref. The
    ''' visibility flags follow the content, not the position: serial uses flag 7, measure flag 25,
    ''' colour flag 26, whichever column holds them.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        Dim DG2 As DataGridView
        DG2 = DG
        CCel_Size(DG, Width_List)
        If Users_Check(11) = True Then
            If Users_Check(7) = False Then DG2.Columns(5).Visible = False
            If Users_Check(25) = False Then DG2.Columns(6).Visible = False
            If Users_Check(26) = False Then DG2.Columns(7).Visible = False
        Else
            DG2.Columns(5).Width = Width_List.Items.Item(6)
            DG2.Columns(6).Width = Width_List.Items.Item(7)
            DG2.Columns(7).Width = Width_List.Items.Item(5)

            DG2.Columns(8).Width = Width_List.Items.Item(9)
            DG2.Columns(9).Width = Width_List.Items.Item(8)
            If Users_Check(25) = False Then DG2.Columns(5).Visible = False
            If Users_Check(26) = False Then DG2.Columns(6).Visible = False
        End If
        If Users_Check(20) = False Then DG2.Columns(10).Visible = False
        If Users_Check(17) = False Then DG2.Columns(11).Visible = False
        ' Column 14 is also hidden when its stored width is 0, even if Users_Check(17) allows it.
        If Users_Check(17) = False Or Width_List.Items.Item(14) = 0 Then DG2.Columns(14).Visible = False
        If Users_Check(8) = False Then DG2.Columns(4).Visible = False

        If Users_Check(16) = False Then DG2.Columns(15).Visible = False
        If Users_Check(6) = False Then DG2.Columns(16).Visible = False
        If Users_Check(6) = False Then DG2.Columns(17).Visible = False
        ' Column 18 (balance) is hidden under the same Users_CheckL(16) flag that decides whether
        ' Ref computes it.
        If Users_CheckL(16) = False Then DG2.Columns(18).Visible = False

        If Users_Check(27) = False Then DG2.Columns(19).Visible = False
        ' Column 19 is set to fill the remaining grid width.
        DG2.Columns(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DG2 = Nothing
    End Sub
#End Region 'تنظيم شكل الاعمدة
#Region "ترتيب الاعمدة حسب قيم المستخدمين"
    Private Sub Get_Fields()
        On Error Resume Next
        ' The lists are cleared first so repeated calls refill rather than append.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Dim Wh As String = ""
        Read_Records(Wh, Field_List, Caption1_List, Caption2_List, Width_List, 5)
    End Sub
#End Region 'ترتيب الاعمدة حسب قيم المستخدمين
#Region "عرض البيانات "
    Private Sub Ref(ByVal Index As Integer)
        ' Index 1 fills DG from Stock_G; any other value fills DG2 from ACC_E. N indexes both the
        ' grid row and the DataTable row, starting at -1 and rising in step with RowCount.
        On Error Resume Next
        Dim N As Integer = -1
        Dim Ri As Integer
        If Index = 1 Then
            Dim DG2 As DataGridView
            DG2 = DG
            ' Captions 0–17 come from Caption2_List. With Users_Check(11) off, columns 5–9 take
            ' the swapped captions used by DG_Size.
            For Ri = 0 To 17
                DG2.Columns(Ri).HeaderText = Caption2_List.Items.Item(Ri)
            Next
            If Users_Check(11) = False Then
                DG2.Columns(5).HeaderText = Caption2_List.Items.Item(6)
                DG2.Columns(6).HeaderText = Caption2_List.Items.Item(7)
                DG2.Columns(7).HeaderText = Caption2_List.Items.Item(5)

                DG2.Columns(8).HeaderText = Caption2_List.Items.Item(9)
                DG2.Columns(9).HeaderText = Caption2_List.Items.Item(8)
            End If
            ' RowCount is read once at loop start, and row 0 is removed each pass, which empties
            ' the grid.
            For Ri = 0 To DG2.RowCount - 1
                DG2.Rows.RemoveAt(0)
            Next
            DG_Size()
            ' Only lines whose TypeE is empty are loaded, ordered by Num. For example, 3 lines
            ' give rows 0–2 with headers "1" to "3".
            Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            For Ri = 1 To DS.Tables("Stock_G").Rows.Count
                With DG2
                    .RowCount = .RowCount + 1
                    N = N + 1
                    .Rows.Item(N).HeaderCell.Value = (N + 1).ToString
                    .Item(0, N).Value = DS.Tables("Stock_G").Rows(N)("Stock").ToString
                    .Item(1, N).Value = DS.Tables("Stock_G").Rows(N)("SGroup").ToString
                    .Item(2, N).Value = DS.Tables("Stock_G").Rows(N)("Code").ToString
                    .Item(3, N).Value = DS.Tables("Stock_G").Rows(N)("Name").ToString
                    .Item(4, N).Value = DS.Tables("Stock_G").Rows(N)("BarCode").ToString
                    ' The two branches write the same fields in the two layouts. Columns 5–9 hold
                    ' Serial, Mensure, Color, Qty, Type when Users_Check(11) is true, and Mensure,
                    ' Color, Serial, Type, Qty otherwise.
                    If Users_Check(11) = True Then
                        .Item(5, N).Value = DS.Tables("Stock_G").Rows(N)("Serial").ToString
                        .Item(6, N).Value = DS.Tables("Stock_G").Rows(N)("Mensure").ToString
                        .Item(7, N).Value = DS.Tables("Stock_G").Rows(N)("Color").ToString
                        .Item(8, N).Value = DS.Tables("Stock_G").Rows(N)("Qty").ToString
                        .Item(9, N).Value = DS.Tables("Stock_G").Rows(N)("Type").ToString
                    Else
                        .Item(5, N).Value = DS.Tables("Stock_G").Rows(N)("Mensure").ToString
                        .Item(6, N).Value = DS.Tables("Stock_G").Rows(N)("Color").ToString
                        .Item(7, N).Value = DS.Tables("Stock_G").Rows(N)("Serial").ToString
                        .Item(8, N).Value = DS.Tables("Stock_G").Rows(N)("Type").ToString
                        .Item(9, N).Value = DS.Tables("Stock_G").Rows(N)("Qty").ToString
                    End If
                    .Item(10, N).Value = DS.Tables("Stock_G").Rows(N)("Discount").ToString
                    .Item(11, N).Value = DS.Tables("Stock_G").Rows(N)("VAT").ToString
                    .Item(12, N).Value = DS.Tables("Stock_G").Rows(N)("UPrice").ToString
                    .Item(13, N).Value = DS.Tables("Stock_G").Rows(N)("Total").ToString
                    .Item(14, N).Value = DS.Tables("Stock_G").Rows(N)("TVAT").ToString
                    .Item(15, N).Value = DS.Tables("Stock_G").Rows(N)("Note").ToString
                    ' Dates are shown as yyyy/MM/dd. If a stored date is empty, CDate fails and,
                    ' under On Error Resume Next, the cell is left as it was.
                    .Item(16, N).Value = Format(CDate(DS.Tables("Stock_G").Rows(N)("Date1").ToString), "yyyy/MM/dd")
                    .Item(17, N).Value = Format(CDate(DS.Tables("Stock_G").Rows(N)("Date2").ToString), "yyyy/MM/dd")
                    If Users_Check(11) = True Then
                        ' Read_Balance takes measure and colour from whichever columns hold them
                        ' in the current layout. Type is passed only in the Users_Check(11)
                        ' layout, with "" otherwise.
                        If Users_CheckL(16) = True Then .Item(18, N).Value = Read_Balance(.Item(2, N).Value, .Item(0, N).Value, .Item(6, N).Value, .Item(7, N).Value, .Item(9, N).Value, Pay.Text)
                    Else
                        If Users_CheckL(16) = True Then .Item(18, N).Value = Read_Balance(.Item(2, N).Value, .Item(0, N).Value, .Item(5, N).Value, .Item(6, N).Value, "", Pay.Text)
                    End If
                    ' Column 9 holds Type or Qty depending on the layout. Column 20 takes whatever
                    ' tKg holds at this point.
                    .Item(19, N).Value = Read_NameE(.Item(2, N).Value, .Item(9, N).Value)
                    .Item(20, N).Value = tKg
                End With
            Next
            ' Fifty blank rows are appended after the data for new entries. Clearing the table
            ' keeps DS from accumulating rows across calls.
            DG2.RowCount = DG2.RowCount + 50
            DS.Tables("Stock_G").Clear()
            DG2 = Nothing
        Else
            'القيود اليومية والمجمعة
            Dim DG2 As DataGridView
            ' The local DG2 shadows the form's DG2 field, so Me.DG2 is needed to reach the second
            ' grid.
            DG2 = Me.DG2
            For Ri = 0 To DG2.RowCount - 1
                DG2.Rows.RemoveAt(0)
            Next
            Call Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
            For Ri = 1 To DS.Tables("ACC_E").Rows.Count
                With DG2
                    .RowCount = .RowCount + 1
                    N = N + 1
                    .Item(0, N).Value = DS.Tables("ACC_E").Rows(N)("Maden").ToString
                    .Item(1, N).Value = DS.Tables("ACC_E").Rows(N)("Daen").ToString
                    .Item(2, N).Value = DS.Tables("ACC_E").Rows(N)("Code").ToString
                    .Item(3, N).Value = DS.Tables("ACC_E").Rows(N)("Name").ToString
                    .Item(4, N).Value = DS.Tables("ACC_E").Rows(N)("Note").ToString
                    .Item(5, N).Value = DS.Tables("ACC_E").Rows(N)("SNumDoc").ToString
                    ' Money and SolM are shown only for lines in a currency other than the form's
                    ' SMoney. For example, with SMoney "USD" and a line in "USD", both cells stay
                    ' blank.
                    If DS.Tables("ACC_E").Rows(N)("Money").ToString <> SMoney.Text Then
                        .Item(6, N).Value = DS.Tables("ACC_E").Rows(N)("Money").ToString
                        .Item(7, N).Value = DS.Tables("ACC_E").Rows(N)("SolM").ToString
                    Else : .Item(6, N).Value = "" : .Item(7, N).Value = ""
                    End If
                    .Item(8, N).Value = DS.Tables("ACC_E").Rows(N)("RMoney").ToString
                    .Item(9, N).Value = DS.Tables("ACC_E").Rows(N)("NumDoc").ToString
                    .Item(10, N).Value = DS.Tables("ACC_E").Rows(N)("NumInv").ToString
                End With
            Next
            ' As with DG, 50 blank rows follow the loaded lines. The ACC_E table is then cleared
            ' for the next load.
            DG2.RowCount = DG2.RowCount + 50
            DS.Tables("ACC_E").Clear()
            DG2 = Nothing
        End If

    End Sub
#End Region 'عرض البيانات 
End Class
