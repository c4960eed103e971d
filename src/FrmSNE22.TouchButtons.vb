' Builds and sizes the touch-screen sale form. It opens the customer pole display on a serial port
' and writes a greeting to it. It lays out one button per stock group and one per item of the
' chosen group, and stretches the form to the primary monitor. Auto_Size moves and grows the
' controls by the size change, then calls Read_Groups, which fills Panel2 and resizes the group
' and item areas before calling Read_Items. Both readers share DS, clear it after each read, wire
' every button to ButtonHandler and keep the buttons in GroupList and ItemsList.
Partial Public Class FrmSNE22
    Inherits System.Windows.Forms.Form

    Private Sub Open_Pole()
        ' Any failure here, such as a missing or busy port, moves on to the next statement, so the
        ' form still loads without a pole display.
        On Error Resume Next

        ' The serial output runs only when the pole is enabled and a port name is set; the line
        ' settings are fixed at 9600 baud, 8 data bits, no parity and one stop bit.
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim TX As String = ""

            Pole.PortName = Users_ACC_T_ComPort
            Pole.BaudRate = 9600
            Pole.Parity = IO.Ports.Parity.None
            Pole.DataBits = 8
            Pole.StopBits = IO.Ports.StopBits.One

            ' Opening only when closed lets this method run again without raising an already-open
            ' error.
            If Pole.IsOpen = False Then Pole.Open()

            ' Centres the greeting by left-padding it by half the free space. For example, with
            ' Users_ACC_T_MaxChar 20 and an 8-character text, Int((20-8)/2)=6, so PadLeft(14)
            ' gives 6 spaces and the text. A text longer than MaxChar gets a width smaller than
            ' its length, so PadLeft returns it unchanged.
            TX = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2))
            ' Fills the line out to exactly Users_ACC_T_MaxChar characters with trailing spaces;
            ' for the example above it adds 6 more, giving 20. The loop does not run when the text
            ' is already that long or longer.
            For i As Integer = 1 To Users_ACC_T_MaxChar - Len(TX)
                TX &= " "
            Next

            Pole.Write(TX)
            ' A second full line of spaces blanks the display's other row.
            Pole.Write("".PadLeft(Users_ACC_T_MaxChar))

        End If


        ' The second-screen view is used only when the pole is enabled and more than one monitor
        ' is attached; it gets the greeting, a title, the sale grid and SolNet's text.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
            Second_Screen.Set_Size(1)
            Second_Screen.Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)
        End If

    End Sub
    Private Sub Close_Pole()
        On Error Resume Next
        Pole.Close()
        Pole.Dispose()
    End Sub
    ''' <summary>
    ''' Reads every Stock_W row with a non-empty UserName in Code order and places one button per
    ''' row in a grid on Panel2. When the buttons need more than one row, the group area grows and
    ''' the item area below it shrinks by the same amount.
    ''' </summary>
    Private Sub Read_Groups()
        On Error Resume Next

        Read_To_DataSet("SELECT * FROM [Stock_W] Where [UserName] <> '' Order By [Code]", "Stock_W", DS)

        Dim N2 As Integer = 2
        Dim bntSp As Integer = 0
        Dim bntTop As Integer

        ' bntW is the number of buttons per row: the usable width divided by Users_ACC_T_NumDoc11.
        ' bntL is the width each button gets when the row is shared among them. For example, with
        ' Panel2.Width 827 and Users_ACC_T_NumDoc11 100, bntW = 800\100 = 8 and bntL = 100.
        Dim bntW As Integer = CInt((Panel2.Width - 27) \ Users_ACC_T_NumDoc11)
        Dim bntL As Integer = CInt((Panel2.Width - 27) / bntW)
        Dim N As Integer

        ' N is the number of rows, rounded up. With 20 groups and 8 per row, 20 Mod 8 = 4, so N =
        ' 2 + 1 = 3.
        If DS.Tables("Stock_W").Rows.Count Mod bntW = 0 Then
            N = DS.Tables("Stock_W").Rows.Count \ bntW
        Else
            N = (DS.Tables("Stock_W").Rows.Count \ bntW) + 1
        End If

        ' When one row is not enough, every row is Users_ACC_T_Note11 high. Panel2 and GroupBox1
        ' grow to N rows, and GroupBox4 and Panel1 lose exactly the height GroupBox1 gained,
        ' measured against the saved height H2. With a single row, buttons are 115 high and the
        ' layout is left as it is.
        If DS.Tables("Stock_W").Rows.Count > bntW Then
            Dim H2 As Integer = GroupBox1.Height
            bntTop = Users_ACC_T_Note11
            Panel2.Height = (Users_ACC_T_Note11 * N) + 8
            GroupBox1.Height = (Users_ACC_T_Note11 * N) + 25

            GroupBox4.Top = GroupBox1.Height + 6
            GroupBox4.Height = GroupBox4.Height - GroupBox1.Height + H2

            Panel1.Height = Panel1.Height - GroupBox1.Height + H2
        Else
            bntTop = 115
        End If

        ' When all rows fit inside the panel height, the per-row count and button width are
        ' recomputed with a 14-pixel margin instead of 27.
        If N * bntTop + N2 < Panel2.Height Then
            bntW = CInt((Panel2.Width - 14) \ Users_ACC_T_NumDoc11)
            bntL = CInt((Panel2.Width - 14) / bntW)
        End If

        ' Each button is placed at column bntSp and row top N2. GroupList(i) is the button just
        ' added only when GroupList was empty before this loop.
        For i As Integer = 0 To DS.Tables("Stock_W").Rows.Count - 1
            Dim Btn As New Button
            Btn.Width = bntL
            Btn.Height = bntTop

            Btn.Name = "btn_Group"
            Btn.Location = New Point(7 + (bntSp * bntL), N2)
            Btn.Text = DS.Tables("Stock_W").Rows(i).Item("Name").ToString
            Panel2.Controls.Add(Btn)
            GroupList.Add(Btn)
            AddHandler Btn.Click, New EventHandler(AddressOf ButtonHandler)

            GroupList(i).ForeColor = Color.Black
            ' The Note column holds either an image file name relative to Users_Text04 or a
            ' 13-character colour. An existing file is drawn zoomed, with the caption at the
            ' bottom, over a white background.
            If IO.File.Exists(Users_Text04 & DS.Tables("Stock_W").Rows(i).Item("Note").ToString) = True And DS.Tables("Stock_W").Rows(i).Item("Note").ToString <> "" Then
                GroupList(i).BackColor = Color.White
                GroupList(i).TextAlign = ContentAlignment.BottomCenter
                GroupList(i).BackgroundImageLayout = ImageLayout.Zoom
                GroupList(i).BackgroundImage = System.Drawing.Image.FromFile(Users_Text04 & DS.Tables("Stock_W").Rows(i).Item("Note").ToString)
            Else
                ' The colour form has three 3-digit numbers at positions 0, 5 and 10, with ';' at
                ' positions 3 and 8. For example, "255; 128; 064" gives FromArgb(255,128,64). A
                ' 13-character Note of another shape keeps the default background but still gets
                ' the bold font.
                If DS.Tables("Stock_W").Rows(i).Item("Note").ToString.Length = 13 Then
                    If DS.Tables("Stock_W").Rows(i).Item("Note").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_W").Rows(i).Item("Note").ToString.Substring(8, 1) = ";" Then
                        GroupList(i).BackColor = System.Drawing.Color.FromArgb(CInt(DS.Tables("Stock_W").Rows(i).Item("Note").ToString.Substring(0, 3)),
                                                                               CInt(DS.Tables("Stock_W").Rows(i).Item("Note").ToString.Substring(5, 3)),
                                                                               CInt(DS.Tables("Stock_W").Rows(i).Item("Note").ToString.Substring(10, 3)))
                    End If
                    GroupList(i).Font = New Font("Tahoma", Users_ACC_T_Num11, FontStyle.Bold)
                    GroupList(i).TextAlign = ContentAlignment.MiddleCenter
                Else
                    GroupList(i).BackColor = Color.White
                    GroupList(i).Font = New Font("Tahoma", Users_ACC_T_Num11, FontStyle.Bold)
                    GroupList(i).TextAlign = ContentAlignment.MiddleCenter
                End If
            End If
            ' After every bntW-th button the column resets and the next row starts bntTop lower.
            ' With 8 per row, buttons 0 to 7 share row one and button 8 starts row two.
            If (i + 1) Mod bntW = 0 Then
                bntSp = 0 : N2 += bntTop
            Else
                bntSp += 1
            End If
            GroupList(i).Cursor = Cursors.Hand
            ' Tag keeps the background colour settled above (image white, parsed colour or white),
            ' so it can be read back after the colour is changed.
            GroupList(i).Tag = GroupList(i).BackColor
            ToolTip1.SetToolTip(GroupList(i), Btn.Text)
        Next
        ' DS.Clear empties the shared DataSet before the item read refills it. Items for
        ' Users_Group are then loaded without asking for a search text.
        DS.Clear()
        Read_Items(Users_Group, False)
    End Sub
    ''' <summary>
    ''' Replaces Panel1's item buttons with one per Stock_A row of group SGroup. When OO is True and
    ''' Users_EmpChk(98) is set, it first asks through FrmKey for text to match against NameA or
    ''' NameE. Cancelling the prompt lists the whole group.
    ''' </summary>
    Private Sub Read_Items(ByVal SGroup As String, ByVal OO As Boolean)
        On Error Resume Next
        Dim N As Integer, N2 As Integer, bntSp As Integer, bntTop As Integer, bntL As Integer
        Dim Find As String = ""

        If Users_EmpChk(98) And OO = True Then
            Dim Frm As New FrmKey
            Frm.Text1.MaxLength = 255
            If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' Single quotes are doubled because the text is spliced into the SQL string; '%'
                ' on both sides matches the text anywhere in either name.
                Find = " And (NameA like '%" & Replace(Frm.Text1.Text, "'", "''") & "%' Or NameE like '%" & Replace(Frm.Text1.Text, "'", "''") & "%')"
            End If
        End If

        ' The old buttons are disposed together with their images and the fonts created for them.
        ' Panel1.Font is skipped because buttons that were never given a font of their own report
        ' it.
        For i As Integer = 0 To ItemsList.Count - 1
            Dim OldImage As Image = ItemsList(i).BackgroundImage
            Dim OldFont As Font = ItemsList(i).Font
            ItemsList(i).Dispose()
            If OldImage IsNot Nothing Then OldImage.Dispose()
            If OldFont IsNot Nothing AndAlso OldFont IsNot Panel1.Font Then OldFont.Dispose()
        Next
        ItemsList.Clear()

        N2 = 2
        bntSp = 0
        bntTop = Users_ACC_T_Note12

        ' SSP(1) is appended to the filter before the query is built, so whatever it returns
        ' narrows the item list further.
        Find &= SSP(1)
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [SGroup] = '" & Replace(SGroup, "'", "''") & "'" & Find & " Order By [Code]", "Stock_A", DS)

        ' Same row arithmetic as Read_Groups, using Panel1 and Users_ACC_T_NumDoc12. Item rows are
        ' Users_ACC_T_Note12 high, and the panel is not resized here.
        Dim bntW As Integer = CInt((Panel1.Width - 27) \ Users_ACC_T_NumDoc12)
        bntL = CInt((Panel1.Width - 27) / bntW)
        If DS.Tables("Stock_A").Rows.Count Mod bntW = 0 Then
            N = DS.Tables("Stock_A").Rows.Count \ bntW
        Else
            N = (DS.Tables("Stock_A").Rows.Count \ bntW) + 1
        End If

        If N * bntTop + N2 < Panel1.Height Then
            bntW = CInt((Panel1.Width - 14) \ Users_ACC_T_NumDoc12)
            bntL = CInt((Panel1.Width - 14) / bntW)
        End If
        For i As Integer = 0 To DS.Tables("Stock_A").Rows.Count - 1
            Dim Btn As New Button
            Btn.Width = bntL
            Btn.Height = bntTop

            Btn.Name = "btn_Item"
            Btn.Location = New Point(7 + (bntSp * bntL), N2)

            ' With Users_Check(27) set, both names are shown on two lines; otherwise only NameA.
            ' The tooltip always carries both.
            If Users_Check(27) = True Then
                Btn.Text = DS.Tables("Stock_A").Rows(i).Item("NameA").ToString & Chr(13) & DS.Tables("Stock_A").Rows(i).Item("NameE").ToString
            Else
                Btn.Text = DS.Tables("Stock_A").Rows(i).Item("NameA").ToString
            End If

            ' TabIndex carries the item's Number from the row, so ButtonHandler-side code can tell
            ' the record from the button. A non-numeric Number leaves the default TabIndex because
            ' errors are skipped.
            Btn.TabIndex = CInt(DS.Tables("Stock_A").Rows(i).Item("Number").ToString)
            Panel1.Controls.Add(Btn)
            ItemsList.Add(Btn)
            AddHandler Btn.Click, New EventHandler(AddressOf ButtonHandler)

            ItemsList(i).ForeColor = Color.Black
            ItemsList(i).BackColor = Color.White
            ItemsList(i).Cursor = Cursors.Hand

            If IO.File.Exists(Users_Text04 & DS.Tables("Stock_A").Rows(i).Item("FileName").ToString) = True And DS.Tables("Stock_A").Rows(i).Item("FileName").ToString <> "" Then
                ItemsList(i).TextAlign = ContentAlignment.BottomCenter
                ItemsList(i).BackgroundImageLayout = ImageLayout.Zoom
                ItemsList(i).BackgroundImage = System.Drawing.Image.FromFile(Users_Text04 & DS.Tables("Stock_A").Rows(i).Item("FileName").ToString)
            Else
                ItemsList(i).TextAlign = ContentAlignment.MiddleCenter
                ItemsList(i).Font = New Font("Tahoma", Users_ACC_T_Num12, FontStyle.Bold)
            End If

            ' The Style colour is applied after the image branch, so a valid "RRR;?GGG;?BBB" value
            ' replaces the white background even behind an image.
            If DS.Tables("Stock_A").Rows(i).Item("Style").ToString.Length = 13 Then
                If DS.Tables("Stock_A").Rows(i).Item("Style").ToString.Substring(3, 1) = ";" And DS.Tables("Stock_A").Rows(i).Item("Style").ToString.Substring(8, 1) = ";" Then
                    ItemsList(i).BackColor = System.Drawing.Color.FromArgb(CInt(DS.Tables("Stock_A").Rows(i).Item("Style").ToString.Substring(0, 3)),
                                                                           CInt(DS.Tables("Stock_A").Rows(i).Item("Style").ToString.Substring(5, 3)),
                                                                           CInt(DS.Tables("Stock_A").Rows(i).Item("Style").ToString.Substring(10, 3)))
                End If
            End If

            If (i + 1) Mod bntW = 0 Then
                bntSp = 0 : N2 += bntTop
            Else
                bntSp += 1
            End If
            ItemsList(i).Tag = ItemsList(i).BackColor
            ToolTip1.SetToolTip(ItemsList(i), DS.Tables("Stock_A").Rows(i).Item("NameA").ToString & Chr(13) & DS.Tables("Stock_A").Rows(i).Item("NameE").ToString)
        Next
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Fits the form to the primary monitor. It records the old size, takes the new one and shifts
    ''' or stretches each control by the difference. For example, 1024x768 to 1366x768 with
    ''' Users_EmpChk(96) off gives height 728, so newW=342 and newH=-40.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next

        ' Get_Fields refills the field and caption lists before any resizing.
        Get_Fields()

        Me.Top = 0
        Me.Left = 0
        Dim newH As Integer, newW As Integer
        newW = Me.Width
        newH = Me.Height
        ' Users_EmpChk(96) both keeps the form on top and decides whether 40 pixels are left free
        ' at the bottom.
        TopMost = Users_EmpChk(96)
        Me.Size = Windows.Forms.SystemInformation.PrimaryMonitorSize
        If Users_EmpChk(96) = False Then Me.Height = Me.Height - 40
        newH = Me.Height - newH
        newW = Me.Width - newW
        SolNet.Left += newW
        Label14.Left += newW
        GroupBox1.Width += newW
        GroupBox2.Left += newW
        GroupBox3.Left += newW
        GroupBox4.Width += newW
        GroupBox4.Height += newH
        GroupBox5.Width += newW
        GroupBox5.Top += newH
        GroupBox7.Left += newW
        GroupBox8.Width += newW
        GroupBox8.Top += newH

        Panel1.Width = Panel1.Width + newW
        Panel2.Width = Panel2.Width + newW
        Panel1.Height = Panel1.Height + newH
        DG1.Left += newW
        DG1.Height += newH

        CmdRef.Top += newH
        CmdFind.Top += newH
        CmdDel.Top += newH
        CmdRight.Top += newH
        CmdLeft.Top += newH
        CmdUp.Top += newH
        CmdDown.Top += newH
        Total.Top += newH
        SumNum.Top += newH
        SumLines.Top += newH
        SumKg.Top += newH

        CmdRef.Left += newW
        CmdFind.Left += newW
        CmdDel.Left += newW
        CmdRight.Left += newW
        CmdLeft.Left += newW
        CmdUp.Left += newW
        CmdDown.Left += newW
        Total.Left += newW
        SumNum.Left += newW
        SumLines.Left += newW
        SumKg.Left += newW
        Note.Width += newW
        ' BBarCode grows by a fixed 150 whatever the screen size. Together with the newW-200 shift
        ' below, it keeps its left part 200 pixels before the right-hand column.
        BBarCode.Width += 150

        BQty.Left += newW
        BUPrice.Left += newW
        BTotal.Left += newW
        BStock.Left += newW
        BGroup.Left += newW
        BName.Left += newW
        Label4.Left += newW - 200
        BBarCode.Left += newW - 200
        ' Buttons are built last because their count per row and width come from the final Panel2
        ' and Panel1 widths.
        Read_Groups()

    End Sub
    ''' <summary>
    ''' Sets DG1 column widths for one of two layouts chosen by Users_Check(11); only the second
    ''' layout makes column 7 visible. Column 3 fills the width left over. A grid with fewer than 16
    ''' columns silently skips the failing lines.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        With DG1
            If Users_Check(11) = True Then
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
    ''' <summary>
    ''' Empties the four hidden lists and lets Read_Records refill them with field names, captions
    ''' and widths, passing an empty SQL string and 125.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Dim SQLL As String = ""
        Read_Records(SQLL, Field_List, Caption1_List, Caption2_List, Width_List, 125)
    End Sub
End Class
