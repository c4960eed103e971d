' Builds the touch-screen side of the sales form. Auto_Size stretches the form to the primary
' monitor, shifts or widens its controls by the size change, and then calls Read_Groups.
' Read_Groups lays out one button per Stock_W row in Panel2 and ends by calling Read_Items, which
' fills Panel1 with Stock_A item buttons for the current group. Both button builders reuse the
' form's DS, clear it when done, and wire every button to ButtonHandler. Open_Pole writes a
' centred welcome line to a serial customer display and, with more than one screen, fills
' Second_Screen; Close_Pole releases the port. Every method runs under On Error Resume Next, so a
' failing step is skipped and the next one runs.
Imports System.IO
Imports System.IO.Ports

Partial Public Class FrmSNA22
    Inherits System.Windows.Forms.Form

    Private Sub Open_Pole()

        On Error Resume Next

        ' The port is set up only when the pole option is 1 and a port name is configured. Under
        ' On Error Resume Next, a port that fails to open makes the later writes fail without any
        ' message.
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim mess As String = ""
            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = 9600 'Baud rate is the rate at which information is transferred to a communication channel
            Pole.Parity = Parity.None  'No parity check occurs
            Pole.DataBits = 8 'Number of bits in each byte
            Pole.StopBits = StopBits.One  '1 stop bit is used
            If Pole.IsOpen = False Then
                Pole.Open()
            End If
            ' Centres the welcome text in a line of MaxChar characters. For MaxChar 20 and a
            ' 9-character text, Int(11 / 2) = 5, so PadLeft(15) adds 6 spaces on the left and the
            ' loop adds 5 on the right, giving 20. A text longer than MaxChar is left unchanged,
            ' and the loop does not run.
            mess = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2))
            For i As Integer = 1 To Users_ACC_T_MaxChar - Len(mess)
                mess = mess & " "
            Next
            Pole.Write(mess)
            ' The display receives the centred line followed by one line of MaxChar spaces.
            Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "))
        End If

        ' This check is independent of the port setup, so the second screen is filled even without
        ' a port name, as long as the pole option is 1.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(1)
            Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If

    End Sub

    Private Sub Close_Pole()

        On Error Resume Next

        ' Errors are ignored, so this also runs without raising when the port was never opened.
        Pole.Close()
        Pole.Dispose()

    End Sub

    Private Sub Read_Groups()
        On Error Resume Next
        ' Only groups with a non-empty UserName are loaded, ordered by Code, into DS's Stock_W
        ' table, which is cleared at the end of the method.
        Read_To_DataSet("SELECT * FROM [Stock_W] Where [UserName] <> '' Order By [Code]", "Stock_W", DS)
        Dim GroupSize, RX, ll, Kk, i, Kl, NumGroupInLine, NumGroupLines As Integer
        Kk = 2
        ll = 0
        ' Buttons per line come from integer division of the usable width by Users_ACC_T_NumDoc11.
        ' For example, a width of 827 and NumDoc11 of 100 give 800 \ 100 = 8 per line and Kl = 800
        ' / 8 = 100 pixels per button.
        NumGroupInLine = (Panel2.Width - 27) \ Users_ACC_T_NumDoc11
        RX = Panel2.Width - 27
        Kl = (RX) / NumGroupInLine
        ' Lines needed is the ceiling of rows divided by buttons per line: 10 groups at 8 per line
        ' give 10 \ 8 + 1 = 2 lines, and 16 groups give exactly 2.
        If DS.Tables("Stock_W").Rows.Count Mod NumGroupInLine = 0 Then
            NumGroupLines = (DS.Tables("Stock_W").Rows.Count) \ NumGroupInLine
        Else
            NumGroupLines = DS.Tables("Stock_W").Rows.Count \ NumGroupInLine + 1
        End If
        ' With more groups than one line holds, the group area grows to fit every line at Note11
        ' pixels each. GroupBox4 and Panel1 then shrink by the same amount GroupBox1 grew, using
        ' HG as the old height. A single line keeps the original height, with buttons 115 pixels
        ' tall.
        If DS.Tables("Stock_W").Rows.Count > NumGroupInLine Then
            Dim HG As Integer = GroupBox1.Height
            GroupSize = Users_ACC_T_Note11
            Panel2.Height = Users_ACC_T_Note11 * NumGroupLines + 8
            GroupBox1.Height = Users_ACC_T_Note11 * NumGroupLines + 25
            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + HG
            Panel1.Height = Panel1.Height - GroupBox1.Height + HG
        Else
            GroupSize = 115
        End If
        ' When all lines fit the panel height, the margin drops from 27 to 14 and the per-line
        ' count and button width are recomputed. After the resize above this test passes, since
        ' lines * Note11 + 2 is below the new height of lines * Note11 + 8.
        If NumGroupLines * GroupSize + 2 < Panel2.Height Then
            NumGroupInLine = (Panel2.Width - 14) \ Users_ACC_T_NumDoc11  'the number of item in the line
            RX = Panel2.Width - 14
            Kl = (RX) / NumGroupInLine
        End If

        For i = 0 To DS.Tables("Stock_W").Rows.Count - 1 'Add the Button Items in "GroupList" list
            Dim newButton = New Button
            newButton.Width = Kl
            newButton.Height = GroupSize
            newButton.Name = "btn_Group"
            ' Buttons run left to right from x = 7 in steps of Kl, with y starting at 2. ll is the
            ' column and Kk the top of the current line.
            newButton.Location = New Point(7 + ll * (Kl), Kk)
            newButton.Text = DS.Tables("Stock_W").Rows(i)("Name").ToString
            Panel2.Controls.Add(newButton)
            GroupList.Add(newButton)
            AddHandler newButton.Click, AddressOf ButtonHandler ' It will call the same ButtonHandler method
            GroupList.Item(i).ForeColor = Color.Black
            ' A Note naming an existing file under Users_Text04 becomes a zoomed background image
            ' with the caption at the bottom. And evaluates both sides, so File.Exists is also
            ' called for an empty Note.
            If File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(i)("Note").ToString) And DS.Tables("Stock_W").Rows(i)("Note").ToString <> "" Then
                GroupList.Item(i).BackColor = Color.White
                GroupList.Item(i).TextAlign = ContentAlignment.BottomCenter
                GroupList.Item(i).BackgroundImageLayout = ImageLayout.Zoom
                GroupList.Item(i).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(i)("Note").ToString)
            Else
                ' Otherwise, a 13-character Note with ';' at index 3 and 8 is read as a colour:
                ' "255; 128; 064" gives red 255 from index 0, green 128 from index 5 and blue 64
                ' from index 10. A value outside 0–255 or non-numeric raises an error that is
                ' skipped, leaving the back colour unchanged.
                If DS.Tables("Stock_W").Rows(i)("Note").ToString.Length = 13 Then
                    If DS.Tables("Stock_W").Rows(i)("Note").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_W").Rows(i)("Note").ToString.Substring(8, 1) = ";" Then
                        GroupList.Item(i).BackColor = Color.FromArgb(DS.Tables("Stock_W").Rows(i)("Note").ToString.Substring(0, 3), DS.Tables("Stock_W").Rows(i)("Note").ToString.Substring(5, 3), _
                                                                     DS.Tables("Stock_W").Rows(i)("Note").ToString.Substring(10, 3))
                    End If
                    GroupList.Item(i).Font = New System.Drawing.Font("Tahoma", Users_ACC_T_Num11, FontStyle.Bold)
                    GroupList.Item(i).TextAlign = ContentAlignment.MiddleCenter
                Else
                    GroupList.Item(i).BackColor = Color.White
                    GroupList.Item(i).Font = New System.Drawing.Font("Tahoma", Users_ACC_T_Num11, FontStyle.Bold)
                    GroupList.Item(i).TextAlign = ContentAlignment.MiddleCenter
                End If
            End If
            ' After every NumGroupInLine buttons, the column resets and the next line starts
            ' GroupSize pixels lower. With 8 per line, the ninth button (i = 8) lands at column 0
            ' of the second line.
            If (i + 1) Mod NumGroupInLine = 0 Then
                ll = 0
                Kk = Kk + (GroupSize)
            Else
                ll = ll + 1
            End If

            GroupList.Item(i).Cursor = Cursors.Hand
            ' Tag is set after every colour branch, so it records the colour the button actually
            ' shows.
            GroupList.Item(i).Tag = GroupList.Item(i).BackColor
            ToolTip1.SetToolTip(GroupList.Item(i), newButton.Text)
        Next
        ' Clearing DS empties Stock_W's rows. The items for Users_Group are then built with OO
        ' False, so no search prompt appears.
        DS.Clear()
        Read_Items(Users_Group, False)
    End Sub

    Private Sub Read_Items(ByVal SGroup As String, ByVal OO As Boolean)
        On Error Resume Next
        Dim ItemSize, RX, i, Kl, ll, Kk, ItemNumInLine, ItemNumLines As Integer
        Dim Add_T As String = ""
        ' When OO is True and option 98 is on, FrmKey asks for text that filters items whose NameA
        ' or NameE contains it, with quotes doubled. Cancelling the dialog adds no filter.
        If Users_EmpChk(98) And OO = True Then
            Dim Ff As New FrmKey
            Ff.Text1.MaxLength = 255
            If Ff.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Add_T = " And (NameA like '%" & Replace(Ff.Text1.Text, "'", "''") & "%' Or NameE like '%" & Replace(Ff.Text1.Text, "'", "''") & "%')"
            End If
        End If

        ' Old item buttons are disposed along with their background images and fonts. Panel1.Font
        ' is skipped because image buttons never get a font of their own and so return the panel's
        ' font.
        For i = 0 To ItemsList.Count - 1 'to clear any previous buttons
            Dim OldImage As Image = ItemsList.Item(i).BackgroundImage
            Dim OldFont As Font = ItemsList.Item(i).Font
            ItemsList.Item(i).Dispose()
            If OldImage IsNot Nothing Then OldImage.Dispose()
            If OldFont IsNot Nothing AndAlso OldFont IsNot Panel1.Font Then OldFont.Dispose()
        Next
        ItemsList.Clear()
        Kk = 2
        ll = 0
        ItemSize = Users_ACC_T_Note12
        Add_T = Add_T & SSP(1)
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "'" & Add_T & " Order By [Code]", "Stock_A", DS)
        ' Layout follows the group rules, but uses Panel1, NumDoc12 and a fixed Note12 height.
        ' Panel1 is not resized here, so the 14-pixel margin is used only when all lines fit its
        ' current height.
        ItemNumInLine = (Panel1.Width - 27) \ Users_ACC_T_NumDoc12
        RX = Panel1.Width - 27
        Kl = (RX) / ItemNumInLine
        If DS.Tables("Stock_A").Rows.Count Mod ItemNumInLine = 0 Then
            ItemNumLines = (DS.Tables("Stock_A").Rows.Count) \ ItemNumInLine
        Else
            ItemNumLines = DS.Tables("Stock_A").Rows.Count \ ItemNumInLine + 1
        End If

        If ItemNumLines * ItemSize + 2 < Panel1.Height Then
            ItemNumInLine = (Panel1.Width - 14) \ Users_ACC_T_NumDoc12  'the number of items in the line
            RX = Panel1.Width - 14
            Kl = (RX) / ItemNumInLine
        End If

        For i = 0 To DS.Tables("Stock_A").Rows.Count - 1 'Add the Button Items in "Itemslist" list
            Dim newButton = New Button
            newButton.Width = Kl
            newButton.Height = ItemSize
            newButton.Name = "btn_Item"
            newButton.Location = New Point(7 + ll * (Kl), Kk)
            ' With option 27 on, NameE follows NameA on a second line; the tooltip below always
            ' shows both names.
            If Users_Check(27) = True Then
                newButton.Text = DS.Tables("Stock_A").Rows(i)("NameA").ToString & Chr(13) & DS.Tables("Stock_A").Rows(i)("NameE").ToString
            Else
                newButton.Text = DS.Tables("Stock_A").Rows(i)("NameA").ToString
            End If
            ' TabIndex receives the row's Number, converted from text to Integer.
            newButton.TabIndex = DS.Tables("Stock_A").Rows(i)("Number").ToString
            Panel1.Controls.Add(newButton)
            ItemsList.Add(newButton)
            AddHandler newButton.Click, AddressOf ButtonHandler ' It will call the same ButtonHandler method
            ItemsList.Item(i).ForeColor = Color.Black
            ItemsList.Item(i).BackColor = Color.White
            ItemsList.Item(i).Cursor = Cursors.Hand
            If File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(i)("FileName").ToString) And DS.Tables("Stock_A").Rows(i)("FileName").ToString <> "" Then
                ItemsList.Item(i).TextAlign = ContentAlignment.BottomCenter
                ItemsList.Item(i).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList.Item(i).BackgroundImage = Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(i)("FileName").ToString)
            Else
                ItemsList.Item(i).TextAlign = ContentAlignment.MiddleCenter
                ItemsList.Item(i).Font = New System.Drawing.Font("Tahoma", Users_ACC_T_Num12, FontStyle.Bold)
            End If
            ' Style uses the same 13-character colour format as group Notes. It is applied after
            ' the image check, so a valid Style replaces the white background even on image
            ' buttons.
            If DS.Tables("Stock_A").Rows(i)("Style").ToString.Length = 13 Then
                If DS.Tables("Stock_A").Rows(i)("Style").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_A").Rows(i)("Style").ToString.Substring(8, 1) = ";" Then
                    ItemsList.Item(i).BackColor = Color.FromArgb(DS.Tables("Stock_A").Rows(i)("Style").ToString.Substring(0, 3), DS.Tables("Stock_A").Rows(i)("Style").ToString.Substring(5, 3), _
                                                                 DS.Tables("Stock_A").Rows(i)("Style").ToString.Substring(10, 3))
                End If
            End If
            If (i + 1) Mod ItemNumInLine = 0 Then
                ll = 0
                Kk = Kk + ItemSize
            Else
                ll = ll + 1
            End If
            ItemsList.Item(i).Tag = ItemsList.Item(i).BackColor
            ToolTip1.SetToolTip(ItemsList.Item(i), DS.Tables("Stock_A").Rows(i)("NameA").ToString & Chr(13) & DS.Tables("Stock_A").Rows(i)("NameE").ToString)
        Next
        DS.Clear()
    End Sub

    Private Sub Auto_Size()
        On Error Resume Next
        ' The field lists are reloaded before any resizing begins.
        Get_Fields()
        Dim Xo, Yo As Integer
        Me.Top = 0
        Me.Left = 0
        ' Xo and Yo first hold the old size, then the growth. A 1024 × 700 form on a 1366 × 768
        ' monitor with option 96 off becomes 1366 × 728, giving Xo 342 and Yo 28.
        Xo = Me.Width
        Yo = Me.Height
        TopMost = Users_EmpChk(96)
        Me.Size = SystemInformation.PrimaryMonitorSize
        ' With option 96 off, the form is not topmost and is 40 pixels shorter than the monitor.
        If Users_EmpChk(96) = 0 Then Me.Height = Me.Height - 40

        Yo = Me.Height - Yo
        Xo = Me.Width - Xo
        ' Controls on the right move across by Xo and controls at the bottom move down by Yo. The
        ' panels, group boxes, grid and Note stretch by the same amounts.
        SolNet.Left = SolNet.Left + Xo 'fix the left location of last bill
        Label14.Left = Label14.Left + Xo 'fix the left location of last bill Label
        GroupBox1.Width = GroupBox1.Width + Xo 'fix the len of Group box1
        GroupBox2.Left = GroupBox2.Left + Xo
        GroupBox3.Left = GroupBox3.Left + Xo
        GroupBox4.Width = GroupBox4.Width + Xo
        GroupBox4.Height = GroupBox4.Height + Yo
        GroupBox5.Width = GroupBox5.Width + Xo
        GroupBox5.Top = GroupBox5.Top + Yo
        GroupBox7.Left = GroupBox7.Left + Xo
        GroupBox8.Width = GroupBox8.Width + Xo
        GroupBox8.Top = GroupBox8.Top + Yo
        Panel1.Width = Panel1.Width + Xo
        Panel2.Width = Panel2.Width + Xo
        Panel1.Height = Panel1.Height + Yo
        DG1.Left = DG1.Left + Xo
        DG1.Height = DG1.Height + Yo
        CmdRef.Top = CmdRef.Top + Yo
        CmdFind.Top = CmdFind.Top + Yo
        CmdDel.Top = CmdDel.Top + Yo
        CmdRight.Top = CmdRight.Top + Yo
        CmdLeft.Top = CmdLeft.Top + Yo
        CmdUp.Top = CmdUp.Top + Yo
        CmdDown.Top = CmdDown.Top + Yo
        Total.Top = Total.Top + Yo
        SumNum.Top = SumNum.Top + Yo
        SumLines.Top = SumLines.Top + Yo
        SumKg.Top = SumKg.Top + Yo
        CmdRef.Left = CmdRef.Left + Xo
        CmdFind.Left = CmdFind.Left + Xo
        CmdDel.Left = CmdDel.Left + Xo
        CmdRight.Left = CmdRight.Left + Xo
        CmdLeft.Left = CmdLeft.Left + Xo
        CmdUp.Left = CmdUp.Left + Xo
        CmdDown.Left = CmdDown.Left + Xo
        Total.Left = Total.Left + Xo
        SumNum.Left = SumNum.Left + Xo
        SumLines.Left = SumLines.Left + Xo
        SumKg.Left = SumKg.Left + Xo
        Label20.Left = Label20.Left + Xo
        SolH.Left = SolH.Left + Xo
        Label1.Left = Label1.Left + Xo
        MVAT.Left = MVAT.Left + Xo
        Label2.Left = Label2.Left + Xo
        SolOther.Left = SolOther.Left + Xo
        Label18.Left = Label18.Left + Xo
        SalesMan.Left = SalesMan.Left + Xo
        Label17.Left = Label17.Left + Xo
        Note.Width = Note.Width + Xo
        CmdExit.Left = CmdExit.Left + Xo
        CmdNew.Left = CmdNew.Left + Xo
        CmdPrint.Left = CmdPrint.Left + Xo
        CmdCashDrawer.Left = CmdCashDrawer.Left + Xo
        CmdAddOrder.Left = CmdAddOrder.Left + Xo
        ' Label4 and BBarCode move and grow by a fixed 200 pixels, whatever the size change.
        Label4.Left = Label4.Left + 200
        BBarCode.Width = BBarCode.Width + 200
        ' Read_Groups runs last so button widths come from the widened Panel1 and Panel2.
        Read_Groups()
    End Sub

    Private Sub DG_Size()
        On Error Resume Next
        With DG1
            ' Option 11 selects wider columns 8, 9, 12, 13 and 15. Without it, column 7 is also
            ' shown and the others are narrower. Column 3 then fills whatever width remains.
            If Users_Check(11) Then
                .Columns(8).Width = 60
                .Columns(9).Width = 55
                .Columns(12).Width = 80
                .Columns(13).Width = 80
                .Columns(15).Width = 150
            Else
                .Columns(7).Visible = True
                .Columns(7).Width = 50

                .Columns(8).Width = 50
                .Columns(9).Width = 50

                .Columns(12).Width = 70
                .Columns(13).Width = 70

                .Columns(15).Width = 130
            End If
            .Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With
    End Sub

    Private Sub Get_Fields()
        On Error Resume Next
        ' The four lists are emptied first so they hold only what Read_Records adds.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Dim SS As String = ""
        Read_Records(SS, Field_List, Caption1_List, Caption2_List, Width_List, 25)
    End Sub

End Class
