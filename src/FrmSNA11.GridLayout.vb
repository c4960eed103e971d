' Sizes FrmSNA11 to fit FrmMain and loads saved lines into its two grids. Auto_Size first calls
' Get_Fields, which refills the field, caption and width lists that later steps read. It then
' stretches the form and moves or widens each control by the change in size. Ref(1) takes header
' captions from Caption2_List and calls DG_Size to apply widths from Width_List and hide columns
' by user flags, then copies Stock_G rows for NumRec into DG. Any other Index copies ACC_E rows
' for NumQ into DG2. Get_Fields must therefore run before Ref(1), and both branches read and then
' clear a table in DS.
Imports ADODB
Imports System.Net.NetworkInformation
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNA11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in differences: the old size is saved, the form is resized to FrmMain, and W and H
    ''' become the growth that every control below is moved or widened by. A second call with
    ''' FrmMain unchanged gives W = H = 0 and moves nothing; if FrmMain has grown, only the extra is
    ''' added.
    ''' </summary>
    Private Sub Auto_Size()
        ' A failing statement is skipped and the next one runs, so one missing control does not
        ' stop the rest of the layout.
        On Error Resume Next

        Dim W As Integer
        Dim H As Integer

        ' DG_Size and Ref read Width_List and Caption2_List by column index, so the lists must be
        ' filled before either runs.
        Call Get_Fields()

        Me.Top = 20
        Me.Left = 20
        W = Me.Width
        H = Me.Height
        ' The form takes the toolstrip's width and FrmMain's height, each less 40, which with the
        ' 20 offsets above leaves a gap of 20 on each side.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

        ' Example: a form 900 wide becoming 1200 gives W = 300, so right-hand controls move 300
        ' and the group boxes, grid and Note widen by 300.
        H = Me.Height - H
        W = Me.Width - W

        GroupBox2.Width = GroupBox2.Width + W

        GroupBox3.Width = GroupBox3.Width + W

        GroupBox4.Width = GroupBox4.Width + W

        ' Only GroupBox3 moves down, because the grid below absorbs the extra height.
        GroupBox3.Top = GroupBox3.Top + H

        Label11.Left = Label11.Left + W
        SCode.Left = SCode.Left + W
        ' Middle controls share W: SName moves by W / 2 and widens by W / 2, so its right edge
        ' still shifts the full W. The / operator gives a Double that is rounded to even when
        ' stored in the Integer property, e.g. W = 301 gives 150.5, stored as 150.
        SName.Left = SName.Left + W / 2
        SName.Width = SName.Width + W / 2
        Label9.Left = Label9.Left + W / 2
        CCode.Left = CCode.Left + W / 2
        ' Customer widens by the same half that CCode and Label9 move by.
        Customer.Width = Customer.Width + W / 2
        Label6.Left = Label6.Left + W
        SDate.Left = SDate.Left + W
        Label4.Left = Label4.Left + W
        Pay.Left = Pay.Left + W
        Label7.Left = Label7.Left + W
        TPay.Left = TPay.Left + W
        Label40.Left = Label40.Left + W / 2
        SMoney.Left = SMoney.Left + W / 2
        Label39.Left = Label39.Left + W / 2
        RMoney.Left = RMoney.Left + W / 2
        SolM.Left = SolM.Left + W / 2
        Label1.Left = Label1.Left + W / 2
        TSale.Left = TSale.Left + W / 2
        FlowLayoutPanel1.Left = FlowLayoutPanel1.Left + W
        ' The grid takes the whole growth in both directions, which is why the controls listed
        ' after it are pushed down by H.
        DG.Width = DG.Width + W
        DG.Height = DG.Height + H

        ' These buttons move by both H and W, so they keep their offset from the grid's
        ' bottom-right corner as it grows.
        CmdRef.Top = CmdRef.Top + H
        CmdFields.Top = CmdFields.Top + H
        CmdXls.Top = CmdXls.Top + H
        CmdXls1.Top = CmdXls1.Top + H
        CmdQty.Top = CmdQty.Top + H
        CmdFind.Top = CmdFind.Top + H
        CmdCMoney.Top = CmdCMoney.Top + H
        CmdDel.Top = CmdDel.Top + H
        CmdPast.Top = CmdPast.Top + H
        CmdCut.Top = CmdCut.Top + H
        CmdCopy.Top = CmdCopy.Top + H
        CmdInsert.Top = CmdInsert.Top + H
        CmdCDiscount.Top = CmdCDiscount.Top + H

        CmdRef.Left = CmdRef.Left + W
        CmdFields.Left = CmdFields.Left + W
        CmdXls.Left = CmdXls.Left + W
        CmdXls1.Left = CmdXls1.Left + W
        CmdQty.Left = CmdQty.Left + W
        CmdFind.Left = CmdFind.Left + W
        CmdCMoney.Left = CmdCMoney.Left + W
        CmdDel.Left = CmdDel.Left + W
        CmdPast.Left = CmdPast.Left + W
        CmdCut.Left = CmdCut.Left + W
        CmdCopy.Left = CmdCopy.Left + W
        CmdInsert.Left = CmdInsert.Left + W
        CmdCDiscount.Left = CmdCDiscount.Left + W
        ' Total and the Sum fields move down only; their Left is not changed.
        Total.Top = Total.Top + H
        SumNum.Top = SumNum.Top + H
        SumLines.Top = SumLines.Top + H
        SumKg.Top = SumKg.Top + H

        Label20.Left = Label20.Left + W
        SolH.Left = SolH.Left + W
        Label19.Left = Label19.Left + W
        SolOther.Left = SolOther.Left + W
        Label24.Left = Label24.Left + W
        SolD.Left = SolD.Left + W
        Label21.Left = Label21.Left + W
        SolPay.Left = SolPay.Left + W
        Label18.Left = Label18.Left + W
        SalesMan.Left = SalesMan.Left + W
        Label17.Left = Label17.Left + W
        Note.Width = Note.Width + W

        ' CmdBillPrint and CmdExit move down only, while CmdPrint, CmdSave and CmdNew also move
        ' sideways below.
        CmdPrint.Top = CmdPrint.Top + H
        CmdNew.Top = CmdNew.Top + H
        CmdSave.Top = CmdSave.Top + H
        CmdBillPrint.Top = CmdBillPrint.Top + H
        CmdExit.Top = CmdExit.Top + H

        CmdPrint.Left = CmdPrint.Left + W
        CmdSave.Left = CmdSave.Left + W
        CmdNew.Left = CmdNew.Left + W
    End Sub

    ''' <summary>
    ''' Applies column widths and hides columns by user flags; Ref(1) calls it after setting
    ''' captions and before loading rows. Columns 5 to 9 hold the same five fields in two orders
    ''' depending on Users_Check(11), so the Else branch re-maps widths the same way Ref re-maps
    ''' captions.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        Dim I As Integer
        Dim DG1 As DataGridView
        DG1 = DG
        ' CCel_Size is applied first; the Else branch then overrides columns 5 to 9 with widths
        ' taken in the order 6, 7, 5, 9, 8, so each width follows its field into the other layout.
        Call CCel_Size(DG, Width_List)
        If Users_Check(11) = True Then
            If Users_Check(7) = False Then DG1.Columns(5).Visible = False
            If Users_Check(25) = False Then DG1.Columns(6).Visible = False
            If Users_Check(26) = False Then DG1.Columns(7).Visible = False
        Else
            DG1.Columns(5).Width = Width_List.Items(6)
            DG1.Columns(6).Width = Width_List.Items(7)
            DG1.Columns(7).Width = Width_List.Items(5)
            DG1.Columns(8).Width = Width_List.Items(9)
            DG1.Columns(9).Width = Width_List.Items(8)
            If Users_Check(25) = False Then DG1.Columns(5).Visible = False
            If Users_Check(26) = False Then DG1.Columns(6).Visible = False
        End If

        If Users_Check(20) = False Then DG1.Columns(10).Visible = False
        If Users_Check(17) = False Then DG1.Columns(11).Visible = False
        ' Column 14 is also hidden when its saved width is 0, so a zero in Width_List works as a
        ' hide switch.
        If Users_Check(17) = False Or Width_List.Items(14) = 0 Then DG1.Columns(14).Visible = False
        If Users_Check(8) = False Then DG1.Columns(4).Visible = False
        If Users_Check(16) = False Then DG1.Columns(15).Visible = False
        If Users_Check(6) = False Then DG1.Columns(16).Visible = False
        If Users_Check(6) = False Then DG1.Columns(17).Visible = False
        ' Column 18 is shown under the same Users_CheckL(16) flag that makes Ref fill it from
        ' Read_Balance, so it is visible exactly when it gets filled.
        If Users_CheckL(16) = False Then DG1.Columns(18).Visible = False
        If Users_Check(27) = False Then DG1.Columns(19).Visible = False

        ' Column 19 takes up whatever width the other columns leave once Auto_Size has widened the
        ' grid.
        DG1.Columns(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DG1 = Nothing
    End Sub

    ''' <summary>
    ''' Empties the four lists and refills them through Read_Records with an empty string and 5. Ref
    ''' and DG_Size index Caption2_List and Width_List by column number, so their order must match
    ''' the grid's columns.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Dim S As String
        S = ""
        Call Read_Records(S, Field_List, Caption1_List, Caption2_List, Width_List, 5)
    End Sub

    ''' <summary>
    ''' Index 1 rebuilds DG from the Stock_G lines of NumRec whose TypeE is empty, in Num order; any
    ''' other Index rebuilds DG2 from the ACC_E lines of NumQ. G starts at -1 and rises once per
    ''' record, so it is both the grid row and the table row being copied; both branches end by
    ''' adding 50 blank rows.
    ''' </summary>
    Private Sub Ref(ByVal Index As Integer)
        On Error Resume Next
        Dim G As Integer
        Dim I As Integer
        Dim RecCount As Integer
        Dim DG1 As DataGridView
        Dim J As Integer

        G = -1
        If Index = 1 Then
            DG1 = DG
            ' Captions 0 to 17 are copied in order; in the other layout, columns 5 to 9 are then
            ' overwritten with captions 6, 7, 5, 9, 8 so the headers match the field order used
            ' when the rows are filled.
            For J = 0 To 17
                DG1.Columns(J).HeaderText = Caption2_List.Items(J)
            Next
            If Users_Check(11) = False Then
                DG1.Columns(5).HeaderText = Caption2_List.Items(6)
                DG1.Columns(6).HeaderText = Caption2_List.Items(7)
                DG1.Columns(7).HeaderText = Caption2_List.Items(5)
                DG1.Columns(8).HeaderText = Caption2_List.Items(9)
                DG1.Columns(9).HeaderText = Caption2_List.Items(8)

            End If
            ' Clears the grid by removing row 0 repeatedly; the upper bound is fixed when the loop
            ' starts, so each pass removes one of the original rows.
            For I = 0 To DG1.RowCount - 1
                DG1.Rows.RemoveAt(0)
            Next
            Call DG_Size()
            Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            For RecCount = 1 To DS.Tables!Stock_G.Rows.Count
                With DG1
                    .RowCount = .RowCount + 1
                    G = G + 1
                    ' Row headers show 1-based line numbers, e.g. G = 0 shows 1.
                    DG1.Rows(G).HeaderCell.Value = (G + 1).ToString
                    DG1.Item(0, G).Value = DS.Tables!Stock_G.Rows(G)!Stock.ToString
                    DG1.Item(1, G).Value = DS.Tables!Stock_G.Rows(G)!SGroup.ToString
                    DG1.Item(2, G).Value = DS.Tables!Stock_G.Rows(G)!Code.ToString
                    DG1.Item(3, G).Value = DS.Tables!Stock_G.Rows(G)!Name.ToString
                    DG1.Item(4, G).Value = DS.Tables!Stock_G.Rows(G)!BarCode.ToString
                    ' The flag sets the field order in columns 5 to 9: Serial, Mensure, Color,
                    ' Qty, Type when on, and Mensure, Color, Serial, Type, Qty when off. The
                    ' Read_Balance calls below read cells by these positions.
                    If Users_Check(11) = True Then
                        DG1.Item(5, G).Value = DS.Tables!Stock_G.Rows(G)!Serial.ToString
                        DG1.Item(6, G).Value = DS.Tables!Stock_G.Rows(G)!Mensure.ToString
                        DG1.Item(7, G).Value = DS.Tables!Stock_G.Rows(G)!Color.ToString
                        DG1.Item(8, G).Value = DS.Tables!Stock_G.Rows(G)!Qty.ToString
                        DG1.Item(9, G).Value = DS.Tables!Stock_G.Rows(G)!Type.ToString
                    Else

                        DG1.Item(5, G).Value = DS.Tables!Stock_G.Rows(G)!Mensure.ToString
                        DG1.Item(6, G).Value = DS.Tables!Stock_G.Rows(G)!Color.ToString
                        DG1.Item(7, G).Value = DS.Tables!Stock_G.Rows(G)!Serial.ToString
                        DG1.Item(8, G).Value = DS.Tables!Stock_G.Rows(G)!Type.ToString
                        DG1.Item(9, G).Value = DS.Tables!Stock_G.Rows(G)!Qty.ToString
                    End If
                    DG1.Item(10, G).Value = DS.Tables!Stock_G.Rows(G)!Discount.ToString
                    DG1.Item(11, G).Value = DS.Tables!Stock_G.Rows(G)!VAT.ToString
                    DG1.Item(12, G).Value = DS.Tables!Stock_G.Rows(G)!UPrice.ToString
                    DG1.Item(13, G).Value = DS.Tables!Stock_G.Rows(G)!Total.ToString
                    DG1.Item(14, G).Value = DS.Tables!Stock_G.Rows(G)!TVAT.ToString
                    DG1.Item(15, G).Value = DS.Tables!Stock_G.Rows(G)!Note.ToString
                    ' Stored dates are converted with CDate and shown as yyyy/MM/dd; text that
                    ' cannot be converted makes the statement fail, and On Error Resume Next then
                    ' leaves the cell unset.
                    DG1.Item(16, G).Value = Format(CDate(DS.Tables!Stock_G.Rows(G)!Date1.ToString), "yyyy/MM/dd")
                    DG1.Item(17, G).Value = Format(CDate(DS.Tables!Stock_G.Rows(G)!Date2.ToString), "yyyy/MM/dd")
                    If Users_Check(11) = True Then
                        ' The balance is fetched per row only under Users_CheckL(16), passing the
                        ' code, column 0, and the Mensure, Color and Type cells of this layout;
                        ' the other layout passes no Type.
                        If Users_CheckL(16) = True Then DG1.Item(18, G).Value = Read_Balance(DG1.Item(2, G).Value, DG1.Item(0, G).Value, DG1.Item(6, G).Value, DG1.Item(7, G).Value, DG1.Item(9, G).Value, Pay.Text)
                    Else
                        If Users_CheckL(16) = True Then DG1.Item(18, G).Value = Read_Balance(DG1.Item(2, G).Value, DG1.Item(0, G).Value, DG1.Item(5, G).Value, DG1.Item(6, G).Value, "", Pay.Text)
                    End If
                    DG1.Item(19, G).Value = Read_NameE(DG1.Item(2, G).Value, DG1.Item(9, G).Value)
                    ' Column 20 takes tKg as it stands; nothing in this method sets it.
                    DG1.Item(20, G).Value = tKg

                End With
            Next
            With DG1
                ' Fifty empty rows are added after the loaded lines.
                .RowCount = .RowCount + 50

            End With

            ' Empties the Stock_G table once its rows are in the grid, so rows from this load are
            ' not left behind in it.
            DS.Tables!Stock_G.Clear()

            DG1 = Nothing
        Else
            Dim DG2 As DataGridView
            ' The local DG2 hides the form's DG2, so the field is reached through Me.
            DG2 = Me.DG2
            For I = 0 To DG2.RowCount - 1
                DG2.Rows.RemoveAt(0)
            Next
            ' G is still -1 on this branch, so grid rows and table rows are again indexed
            ' together.
            Call Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
            For RecCount = 1 To DS.Tables!ACC_E.Rows.Count

                With DG2
                    .RowCount = .RowCount + 1
                    G = G + 1

                    DG2.Item(0, G).Value = DS.Tables!ACC_E.Rows(G)!Maden.ToString
                    DG2.Item(1, G).Value = DS.Tables!ACC_E.Rows(G)!Daen.ToString
                    DG2.Item(2, G).Value = DS.Tables!ACC_E.Rows(G)!Code.ToString
                    DG2.Item(3, G).Value = DS.Tables!ACC_E.Rows(G)!Name.ToString
                    DG2.Item(4, G).Value = DS.Tables!ACC_E.Rows(G)!Note.ToString
                    DG2.Item(5, G).Value = DS.Tables!ACC_E.Rows(G)!SNumDoc.ToString
                    ' When a line's Money equals the text in SMoney, columns 6 and 7 are left
                    ' blank. The two are compared as strings, so '10' and '10.00' count as
                    ' different.
                    If DS.Tables!ACC_E.Rows(G)!Money.ToString <> SMoney.Text Then
                        DG2.Item(6, G).Value = DS.Tables!ACC_E.Rows(G)!Money.ToString
                        DG2.Item(7, G).Value = DS.Tables!ACC_E.Rows(G)!SolM.ToString
                    Else
                        DG2.Item(6, G).Value = ""
                        DG2.Item(7, G).Value = ""
                    End If
                    DG2.Item(8, G).Value = DS.Tables!ACC_E.Rows(G)!RMoney.ToString
                    DG2.Item(9, G).Value = DS.Tables!ACC_E.Rows(G)!NumDoc.ToString
                    DG2.Item(10, G).Value = DS.Tables!ACC_E.Rows(G)!NumInv.ToString


                End With

            Next
            With DG2
                .RowCount = .RowCount + 50

            End With


            ' Clears ACC_E after the copy, as Stock_G is cleared in the other branch.
            DS.Tables!ACC_E.Clear()
            DG2 = Nothing
        End If
    End Sub


End Class
