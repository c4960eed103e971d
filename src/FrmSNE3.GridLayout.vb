' Lays out the form and its three item grids. Auto_Size refreshes the field lists through
' Get_Fields, stretches the form to fit the main window, and shifts or grows each listed control
' by the amount the form grew. DG_Size applies stored column widths to one grid and hides columns
' according to Users_Check flags. DG_Size reads Width_List, which Get_Fields fills, so the widths
' depend on Get_Fields having run. Flag 11 selects the column arrangement, the same one pEditGrid
' uses when choosing editors.
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every control moves or grows by the form's growth. For example, a 900 by 600 form resized to
    ''' 1300 by 800 gives ThisWidth 400 and ThisHeight 200, so DG1 grows by 400 wide and 200 tall,
    ''' CmdPrint moves 400 right and 200 down, and CmdExit moves only down.
    ''' </summary>
    Private Sub Auto_Size()

        On Error Resume Next
        ' Refreshes Width_List and the other field lists before any layout.
        Call Get_Fields()
        Dim ThisWidth As Int32
        Dim ThisHeight As Int32
        Dim This_1 As Int32
        Dim This_2 As Int32
        ' The old size must be captured before the form is resized, because the deltas below are
        ' new size minus old.
        This_1 = Me.Width
        This_2 = Me.Height
        Me.Top = 20
        Me.Left = 20
        ' Subtracting 40 leaves a 20-pixel margin on each side, matching Top and Left of 20.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        ThisHeight = Me.Height - This_2
        ThisWidth = Me.Width - This_1

        ' GroupBox3 sits below the grids, so it moves down as well as widening.
        GroupBox2.Width = GroupBox2.Width + ThisWidth
        GroupBox3.Width = GroupBox3.Width + ThisWidth
        GroupBox3.Top = GroupBox3.Top + ThisHeight

        ' These header controls slide right so their distance from the right edge stays the same.
        Label6.Left = Label6.Left + ThisWidth
        SDate.Left = SDate.Left + ThisWidth
        Label1.Left = Label1.Left + ThisWidth
        TSale.Left = TSale.Left + ThisWidth

        SP.Left = SP.Left + ThisWidth
        Audit.Left = Audit.Left + ThisWidth


        ' The tab control and each grid inside it grow by the same deltas, keeping the grids'
        ' margins inside their tabs.
        TabControl1.Width = TabControl1.Width + ThisWidth
        TabControl1.Height = TabControl1.Height + ThisHeight

        DG1.Width = DG1.Width + ThisWidth
        DG1.Height = DG1.Height + ThisHeight

        ' Grid 1's buttons move only down, while its totals below move both down and right.
        CmdRef1.Top = CmdRef1.Top + ThisHeight
        CmdFields1.Top = CmdFields1.Top + ThisHeight
        CmdXls1.Top = CmdXls1.Top + ThisHeight
        CmdXls1_1.Top = CmdXls1_1.Top + ThisHeight
        CmdQty1.Top = CmdQty1.Top + ThisHeight

        CmdFind1.Top = CmdFind1.Top + ThisHeight

        CmdDel1.Top = CmdDel1.Top + ThisHeight
        CmdPast1.Top = CmdPast1.Top + ThisHeight
        CmdCut1.Top = CmdCut1.Top + ThisHeight
        CmdCopy1.Top = CmdCopy1.Top + ThisHeight
        CmdInsert1.Top = CmdInsert1.Top + ThisHeight

        Total1.Top = Total1.Top + ThisHeight
        SumNum1.Top = SumNum1.Top + ThisHeight
        SumLines1.Top = SumLines1.Top + ThisHeight

        Total1.Left = Total1.Left + ThisWidth
        SumNum1.Left = SumNum1.Left + ThisWidth
        SumLines1.Left = SumLines1.Left + ThisWidth


        DG2.Width = DG2.Width + ThisWidth
        DG2.Height = DG2.Height + ThisHeight
        CmdRef2.Top = CmdRef2.Top + ThisHeight
        CmdFields2.Top = CmdFields2.Top + ThisHeight
        CmdXls2.Top = CmdXls2.Top + ThisHeight
        CmdXls2_1.Top = CmdXls2_1.Top + ThisHeight
        CmdQty2.Top = CmdQty2.Top + ThisHeight
        CmdFind2.Top = CmdFind2.Top + ThisHeight

        CmdDel2.Top = CmdDel2.Top + ThisHeight
        CmdPast2.Top = CmdPast2.Top + ThisHeight
        CmdCut2.Top = CmdCut2.Top + ThisHeight
        CmdCopy2.Top = CmdCopy2.Top + ThisHeight
        CmdInsert2.Top = CmdInsert2.Top + ThisHeight

        Total2.Top = Total2.Top + ThisHeight
        SumNum2.Top = SumNum2.Top + ThisHeight
        SumLines2.Top = SumLines2.Top + ThisHeight

        Total2.Left = Total2.Left + ThisWidth
        SumNum2.Left = SumNum2.Left + ThisWidth
        SumLines2.Left = SumLines2.Left + ThisWidth

        DG3.Width = DG3.Width + ThisWidth
        DG3.Height = DG3.Height + ThisHeight



        CmdFields3.Top = CmdFields3.Top + ThisHeight
        CmdXls3.Top = CmdXls3.Top + ThisHeight
        CmdXls3_1.Top = CmdXls3_1.Top + ThisHeight
        CmdQty3.Top = CmdQty3.Top + ThisHeight
        CmdFind3.Top = CmdFind3.Top + ThisHeight

        CmdDel3.Top = CmdDel3.Top + ThisHeight
        CmdPast3.Top = CmdPast3.Top + ThisHeight
        CmdCut3.Top = CmdCut3.Top + ThisHeight
        CmdCopy3.Top = CmdCopy3.Top + ThisHeight
        CmdInsert3.Top = CmdInsert3.Top + ThisHeight

        ' Unlike grids 1 and 2, grid 3's buttons also shift right, staying anchored to the
        ' lower-right corner.
        CmdXls3.Left = CmdXls3.Left + ThisWidth
        CmdXls3_1.Left = CmdXls3_1.Left + ThisWidth
        CmdQty3.Left = CmdQty3.Left + ThisWidth
        CmdFind3.Left = CmdFind3.Left + ThisWidth
        CmdDel3.Left = CmdDel3.Left + ThisWidth
        CmdPast3.Left = CmdPast3.Left + ThisWidth
        CmdCut3.Left = CmdCut3.Left + ThisWidth
        CmdCopy3.Left = CmdCopy3.Left + ThisWidth
        CmdInsert3.Left = CmdInsert3.Left + ThisWidth

        CmdFields3.Left = CmdFields3.Left + ThisWidth



        ' Total3 and SumNum3 move only down.
        Total3.Top = Total3.Top + ThisHeight
        SumNum3.Top = SumNum3.Top + ThisHeight

        ' Note only widens; its top is unchanged.
        Note.Width = Note.Width + ThisWidth

        CmdPrint.Top = CmdPrint.Top + ThisHeight
        CmdNew.Top = CmdNew.Top + ThisHeight
        CmdSave.Top = CmdSave.Top + ThisHeight
        CmdMaster.Top = CmdMaster.Top + ThisHeight
        CmdExit.Top = CmdExit.Top + ThisHeight
        CmdMake.Top = CmdMake.Top + ThisHeight

        ' Print, Save, Master and New move right as well as down; Exit and Make keep their Left.
        CmdPrint.Left = CmdPrint.Left + ThisWidth
        CmdSave.Left = CmdSave.Left + ThisWidth
        CmdMaster.Left = CmdMaster.Left + ThisWidth
        CmdNew.Left = CmdNew.Left + ThisWidth

    End Sub
    ''' <summary>
    ''' Index picks DG1, DG2 or DG3. Widths come from CCel_Size with Width_List, and columns are
    ''' then hidden according to Users_Check flags. Visible = 0 converts to False.
    ''' </summary>
    Private Sub DG_Size(ByVal Index As Integer)

        On Error Resume Next

        Dim DG As DataGridView
        Dim DG_TEMP3 As DataGridView

        If Index = 1 Then

            DG = DG1

            ' The grid passes through DG_TEMP3 to CCel_Size and is assigned back, so whatever
            ' DG_TEMP3 holds after the call becomes DG1.
            DG_TEMP3 = DG1
            Call CCel_Size(DG_TEMP3, Width_List)
            DG1 = DG_TEMP3

            ' With flag 11 on, columns 5, 6 and 7 are hidden by flags 7, 25 and 26 respectively.
            If Users_Check(11) = True Then
                If Users_Check(7) = False Then DG.Columns(5).Visible = 0
                If Users_Check(25) = False Then DG.Columns(6).Visible = 0
                If Users_Check(26) = False Then DG.Columns(7).Visible = 0
            Else

                ' Without flag 11, columns 5 to 9 take widths from list positions 6, 7, 5, 9 and
                ' 8. For example, column 5 gets position 6's width, the column-left shift
                ' pEditGrid makes for measure and colour.
                DG.Columns(5).Width = Width_List.Items(6)
                DG.Columns(6).Width = Width_List.Items(7)
                DG.Columns(7).Width = Width_List.Items(5)
                DG.Columns(8).Width = Width_List.Items(9)
                DG.Columns(9).Width = Width_List.Items(8)

                ' The hiding flags follow that shift: 25 and 26 now apply to columns 5 and 6.
                If Users_Check(25) = False Then DG.Columns(5).Visible = 0
                If Users_Check(26) = False Then DG.Columns(6).Visible = 0
            End If

            ' These rules hold under either setting of flag 11: flag 8 governs column 4, flag 16
            ' governs column 12, and flag 6 governs both date columns 13 and 14.
            If Users_Check(8) = False Then DG.Columns(4).Visible = 0

            If Users_Check(16) = False Then DG.Columns(12).Visible = 0
            If Users_Check(6) = False Then DG.Columns(13).Visible = 0
            If Users_Check(6) = False Then DG.Columns(14).Visible = 0

            ' Clears only the local reference; DG1 itself is untouched.
            DG = Nothing
        ElseIf Index = 2 Then
            ' Grid 2 applies the same width and visibility rules as grid 1.
            DG = DG2
            DG_TEMP3 = DG2
            Call CCel_Size(DG_TEMP3, Width_List)
            DG2 = DG_TEMP3
            If Users_Check(11) = True Then

                If Users_Check(7) = False Then DG.Columns(5).Visible = 0
                If Users_Check(25) = False Then DG.Columns(6).Visible = 0
                If Users_Check(26) = False Then DG.Columns(7).Visible = 0
            Else

                DG.Columns(5).Width = Width_List.Items(6)
                DG.Columns(6).Width = Width_List.Items(7)
                DG.Columns(7).Width = Width_List.Items(5)
                DG.Columns(8).Width = Width_List.Items(9)
                DG.Columns(9).Width = Width_List.Items(8)
                If Users_Check(25) = False Then DG.Columns(5).Visible = 0
                If Users_Check(26) = False Then DG.Columns(6).Visible = 0
            End If

            If Users_Check(8) = False Then DG.Columns(4).Visible = 0

            If Users_Check(16) = False Then DG.Columns(12).Visible = 0
            If Users_Check(6) = False Then DG.Columns(13).Visible = 0
            If Users_Check(6) = False Then DG.Columns(14).Visible = 0
            DG = Nothing
        ElseIf Index = 3 Then
            ' Grid 3 repeats the same rules, even though pEditGrid treats its columns 8 and 9
            ' differently.
            DG = DG3
            DG_TEMP3 = DG3
            Call CCel_Size(DG_TEMP3, Width_List)
            DG3 = DG_TEMP3
            If Users_Check(11) = True Then

                If Users_Check(7) = False Then DG.Columns(5).Visible = 0
                If Users_Check(25) = False Then DG.Columns(6).Visible = 0
                If Users_Check(26) = False Then DG.Columns(7).Visible = 0
            Else

                DG.Columns(5).Width = Width_List.Items(6)
                DG.Columns(6).Width = Width_List.Items(7)
                DG.Columns(7).Width = Width_List.Items(5)
                DG.Columns(8).Width = Width_List.Items(9)
                DG.Columns(9).Width = Width_List.Items(8)
                If Users_Check(25) = False Then DG.Columns(5).Visible = 0
                If Users_Check(26) = False Then DG.Columns(6).Visible = 0
            End If

            If Users_Check(8) = False Then DG.Columns(4).Visible = 0

            If Users_Check(16) = False Then DG.Columns(12).Visible = 0
            If Users_Check(6) = False Then DG.Columns(13).Visible = 0
            If Users_Check(6) = False Then DG.Columns(14).Visible = 0

            DG = Nothing

        End If
    End Sub
    Private Sub Get_Fields()

        On Error Resume Next

        ' The four lists are emptied before Read_Records runs, so each call starts them from
        ' nothing.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Dim Where_Rec As String
        Where_Rec = ""
        ' An empty Where_Rec is passed as the filter. If Read_Records fails, the lists stay empty
        ' and DG_Size's reads of Width_List fail and are skipped.
        Call Read_Records(Where_Rec, Field_List, Caption1_List, Caption2_List, Width_List, 119)

    End Sub
End Class
