' Fits the item-entry form to FrmMain and prepares the columns of the three item grids from a
' loaded field list and Users_Check flags. Auto_Size first refills the field, caption and width
' lists through Get_Fields, then stretches the form and moves or widens each listed control by the
' change in size. DG_Size reads its widths from that same Width_List, so Get_Fields has to run
' before it. It hides columns according to Users_Check flags, following the same column layout the
' grid editor uses.
Imports Microsoft.Win32
Imports System.Data.SQLite
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in deltas rather than absolute positions: the designed layout is kept, and each
    ''' control is shifted or stretched by how much the form grew.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        ' OldW and OldH first hold the form's old size and are then overwritten with the change.
        ' For example, a 900-wide form stretched to 1200 leaves OldW at 300.
        Dim OldW, OldH As Integer
        ' The field lists are reloaded here so they are ready for DG_Size's width lookups.
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        OldW = Me.Width
        OldH = Me.Height
        ' The form is placed 20 pixels from the top-left and takes FrmMain's toolbar width and
        ' window height, each less 40 pixels.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        ' The deltas are negative when FrmMain is smaller than the designed form, and then the
        ' same statements shrink controls and move them up or left.
        OldH = Me.Height - OldH
        OldW = Me.Width - OldW
        ' Parts that span the width (group boxes, tab control, grids, Note) grow by OldW.
        ' Bottom-row buttons and totals move down by OldH, and right-side labels and totals move
        ' right by OldW.
        GroupBox2.Width = GroupBox2.Width + OldW
        GroupBox3.Width = GroupBox3.Width + OldW
        GroupBox3.Top = GroupBox3.Top + OldH
        Label3.Left = Label3.Left + OldW
        NumInv.Left = NumInv.Left + OldW
        Label4.Left = Label4.Left + OldW
        NoInv.Left = NoInv.Left + OldW
        TabControl1.Width = TabControl1.Width + OldW
        TabControl1.Height = TabControl1.Height + OldH
        DG1.Width = DG1.Width + OldW
        DG1.Height = DG1.Height + OldH
        CmdRef1.Top = CmdRef1.Top + OldH
        CmdFields1.Top = CmdFields1.Top + OldH
        CmdXls1.Top = CmdXls1.Top + OldH
        CmdXls1_1.Top = CmdXls1_1.Top + OldH
        CmdQty1.Top = CmdQty1.Top + OldH
        CmdFind1.Top = CmdFind1.Top + OldH
        CmdDel1.Top = CmdDel1.Top + OldH
        CmdPast1.Top = CmdPast1.Top + OldH
        CmdCut1.Top = CmdCut1.Top + OldH
        CmdCopy1.Top = CmdCopy1.Top + OldH
        CmdInsert1.Top = CmdInsert1.Top + OldH
        Total1.Top = Total1.Top + OldH
        SumNum1.Top = SumNum1.Top + OldH
        SumLines1.Top = SumLines1.Top + OldH
        Total1.Left = Total1.Left + OldW
        SumNum1.Left = SumNum1.Left + OldW
        SumLines1.Left = SumLines1.Left + OldW
        DG2.Width = DG2.Width + OldW
        DG2.Height = DG2.Height + OldH
        CmdRef2.Top = CmdRef2.Top + OldH
        CmdFields2.Top = CmdFields2.Top + OldH
        CmdXls2.Top = CmdXls2.Top + OldH
        CmdXls2_1.Top = CmdXls2_1.Top + OldH
        CmdQty2.Top = CmdQty2.Top + OldH
        CmdFind2.Top = CmdFind2.Top + OldH
        CmdDel2.Top = CmdDel2.Top + OldH
        CmdPast2.Top = CmdPast2.Top + OldH
        CmdCut2.Top = CmdCut2.Top + OldH
        CmdCopy2.Top = CmdCopy2.Top + OldH
        CmdInsert2.Top = CmdInsert2.Top + OldH
        Total2.Top = Total2.Top + OldH
        SumNum2.Top = SumNum2.Top + OldH
        SumLines2.Top = SumLines2.Top + OldH
        Total2.Left = Total2.Left + OldW
        SumNum2.Left = SumNum2.Left + OldW
        SumLines2.Left = SumLines2.Left + OldW
        DG3.Width = DG3.Width + OldW
        DG3.Height = DG3.Height + OldH
        CmdFields3.Top = CmdFields3.Top + OldH
        CmdXls3.Top = CmdXls3.Top + OldH
        CmdXls3_1.Top = CmdXls3_1.Top + OldH
        CmdQty3.Top = CmdQty3.Top + OldH
        CmdFind3.Top = CmdFind3.Top + OldH
        CmdDel3.Top = CmdDel3.Top + OldH
        CmdPast3.Top = CmdPast3.Top + OldH
        CmdCut3.Top = CmdCut3.Top + OldH
        CmdCopy3.Top = CmdCopy3.Top + OldH
        CmdInsert3.Top = CmdInsert3.Top + OldH
        ' Grid 3's buttons are also shifted right so they stay against the right edge. Grids 1 and
        ' 2 keep their buttons on the left and move only their totals right.
        CmdXls3.Left = CmdXls3.Left + OldW
        CmdXls3_1.Left = CmdXls3_1.Left + OldW
        CmdQty3.Left = CmdQty3.Left + OldW
        CmdFind3.Left = CmdFind3.Left + OldW
        CmdDel3.Left = CmdDel3.Left + OldW
        CmdPast3.Left = CmdPast3.Left + OldW
        CmdCut3.Left = CmdCut3.Left + OldW
        CmdCopy3.Left = CmdCopy3.Left + OldW
        CmdInsert3.Left = CmdInsert3.Left + OldW
        CmdFields3.Left = CmdFields3.Left + OldW
        Total3.Top = Total3.Top + OldH
        SumNum3.Top = SumNum3.Top + OldH
        Label19.Left = Label19.Left + OldW
        SolOther.Left = SolOther.Left + OldW
        Label17.Left = Label17.Left + OldW
        Note.Width = Note.Width + OldW
        CmdPrint.Top = CmdPrint.Top + OldH
        CmdNew.Top = CmdNew.Top + OldH
        CmdSave.Top = CmdSave.Top + OldH
        CmdMaster.Top = CmdMaster.Top + OldH
        CmdExit.Top = CmdExit.Top + OldH

        ' CmdMake and CmdExit only move down, while the print, save, master and new buttons also
        ' move right.
        CmdMake.Top = CmdMake.Top + OldH
        CmdPrint.Left = CmdPrint.Left + OldW
        CmdSave.Left = CmdSave.Left + OldW
        CmdMaster.Left = CmdMaster.Left + OldW
        CmdNew.Left = CmdNew.Left + OldW
    End Sub

    ''' <summary>
    ''' Index picks DG1, DG2 or DG3, and each branch applies the same rules to its grid. CCel_Size
    ''' is given the grid and Width_List first, and the Users_Check flags then adjust widths and
    ''' visibility.
    ''' </summary>
    Private Sub DG_Size(ByVal Index As Integer)
        On Error Resume Next
        If Index = 1 Then
            With DG1
                Module7.CCel_Size(DG1, Width_List)
                ' With Users_Check(11) true, columns 5, 6 and 7 are hidden by flags 7, 25 and 26
                ' respectively.
                If Users_Check(11) = True Then
                    If Users_Check(7) = False Then
                        .Columns(5).Visible = False
                    End If
                    If Users_Check(25) = False Then
                        .Columns(6).Visible = False
                    End If
                    If Users_Check(26) = False Then
                        .Columns(7).Visible = False
                    End If
                Else
                    ' With Users_Check(11) false, columns 5 to 9 take widths out of order: column
                    ' 5 gets item 6, 6 gets 7, 7 gets 5, 8 gets 9 and 9 gets 8. This matches the
                    ' editor, where Mensure and Color sit in columns 5 and 6, which is why flags
                    ' 25 and 26 then govern columns 5 and 6. A missing list item makes that
                    ' assignment fail and be skipped.
                    .Columns(5).Width = Width_List.Items(6)
                    .Columns(6).Width = Width_List.Items(7)
                    .Columns(7).Width = Width_List.Items(5)
                    .Columns(8).Width = Width_List.Items(9)
                    .Columns(9).Width = Width_List.Items(8)
                    If Users_Check(25) = False Then
                        .Columns(5).Visible = False
                    End If
                    If Users_Check(26) = False Then
                        .Columns(6).Visible = False
                    End If
                End If
                ' These flags apply in both layouts: flag 8 hides column 4, flag 16 hides column
                ' 12, and flag 6 hides both date columns 13 and 14.
                If Users_Check(8) = False Then
                    .Columns(4).Visible = False
                End If
                If Users_Check(16) = False Then
                    .Columns(12).Visible = False
                End If
                If Users_Check(6) = False Then
                    .Columns(13).Visible = False
                End If
                If Users_Check(6) = False Then
                    .Columns(14).Visible = False
                End If
            End With
        ElseIf Index = 2 Then
            With DG2
                Module7.CCel_Size(DG2, Width_List)
                If Users_Check(11) = True Then
                    If Users_Check(7) = False Then
                        .Columns(5).Visible = False
                    End If
                    If Users_Check(25) = False Then
                        .Columns(6).Visible = False
                    End If
                    If Users_Check(26) = False Then
                        .Columns(7).Visible = False
                    End If
                Else
                    .Columns(5).Width = Width_List.Items(6)
                    .Columns(6).Width = Width_List.Items(7)
                    .Columns(7).Width = Width_List.Items(5)
                    .Columns(8).Width = Width_List.Items(9)
                    .Columns(9).Width = Width_List.Items(8)
                    If Users_Check(25) = False Then
                        .Columns(5).Visible = False
                    End If
                    If Users_Check(26) = False Then
                        .Columns(6).Visible = False
                    End If
                End If
                If Users_Check(8) = False Then
                    .Columns(4).Visible = False
                End If
                If Users_Check(16) = False Then
                    .Columns(12).Visible = False
                End If
                If Users_Check(6) = False Then
                    .Columns(13).Visible = False
                End If
                If Users_Check(6) = False Then
                    .Columns(14).Visible = False
                End If
            End With
        ElseIf Index = 3 Then
            With DG3
                Module7.CCel_Size(DG3, Width_List)
                If Users_Check(11) = True Then
                    If Users_Check(7) = False Then
                        .Columns(5).Visible = False
                    End If
                    If Users_Check(25) = False Then
                        .Columns(6).Visible = False
                    End If
                    If Users_Check(26) = False Then
                        .Columns(7).Visible = False
                    End If
                Else
                    .Columns(5).Width = Width_List.Items(6)
                    .Columns(6).Width = Width_List.Items(7)
                    .Columns(7).Width = Width_List.Items(5)
                    .Columns(8).Width = Width_List.Items(9)
                    .Columns(9).Width = Width_List.Items(8)
                    If Users_Check(25) = False Then
                        .Columns(5).Visible = False
                    End If
                    If Users_Check(26) = False Then
                        .Columns(6).Visible = False
                    End If
                End If
                If Users_Check(8) = False Then
                    .Columns(4).Visible = False
                End If
                If Users_Check(16) = False Then
                    .Columns(12).Visible = False
                End If
                If Users_Check(6) = False Then
                    .Columns(13).Visible = False
                End If
                If Users_Check(6) = False Then
                    .Columns(14).Visible = False
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Empties the field list, the width list and both caption lists, then refills all four in one
    ''' Read_Records call.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        ' Clearing first means repeated calls, such as each Auto_Size, replace the entries instead
        ' of appending a second copy.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Dim Str As String = ""
        ' Read_Records is given the four lists along with a local string and the argument 19. An
        ' error raised inside it is passed over by Resume Next and can leave the lists partly or
        ' fully empty, in which case DG_Size's width lookups fail and are skipped as well.
        Call Read_Records(Str, Me.Field_List, Me.Caption1_List, Me.Caption2_List, Me.Width_List, 19)
    End Sub
End Class
