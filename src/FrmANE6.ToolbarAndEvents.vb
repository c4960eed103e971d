' Handles the toolbar buttons and control events of the stock item card. The buttons print barcode
' labels, start a new card, save, delete and exit, and the form's KeyDown maps F9, F10 and F12
' onto them. The form shares state through fields such as NumRec, i, Ok, FileName and the DS and
' DS1 datasets. The load handler fills the lookup lists before showing the record whose number is
' in T_NumRec. Field events keep dependent fields in step: unit prices, type captions, code/name
' lookups and the in-grid editors of DG2.
Imports System.Data.OleDb
Partial Public Class FrmANE6
    Inherits System.Windows.Forms.Form
    '///// 
    '///// PRINT BAR-CODE /////
    Private Sub CmdBarCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBarCode.Click
        On Error Resume Next
        ' Val turns a blank or non-numeric answer into 0, so Cancel or bad input ends at the next
        ' check. For example, typing 3 prints three labels.
        i = Val(InputBox(LMessage(30), STitle, "1"))
        If i <= 0 Then Exit Sub
        Dim RTemp As New ADODB.Recordset
        ' Loads only the card currently shown, matched by NumRec. With NumRec = 0, as after
        ' CmdNew, no row is found and the handler stops.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumRec, "Stock_A", DS)
        If DS.Tables("Stock_A") Is Nothing OrElse DS.Tables("Stock_A").Rows.Count = 0 Then Exit Sub
        '/// Open New Connection To Report.mdb ///
        If dbTemp.State = 1 Then dbTemp.Close()
        ' A state of 1 means the ADO connection is already open, so it is closed before being
        ' reopened on the report database in the Report folder under the application directory.
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        '/// Delete Old Value ///
        dbTemp.Execute("Delete * From [Stock_A]")
        dbTemp.Execute("Delete * From [Constants]")
        '/// Write New Value ///
        Call Open_Rec(dbTemp, RTemp, "Select * From [Stock_A]")
        ' Writes one identical row per label, with Number running from 1 to i. For example, i = 3
        ' gives rows numbered 1, 2 and 3, each holding the same code, names and prices copied as
        ' text from row 0.
        For j As Integer = 1 To i
            RTemp.AddNew()
            RTemp.Fields("Number").Value = j
            RTemp.Fields("Code").Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString()
            RTemp.Fields("NameA").Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString()
            RTemp.Fields("NameE").Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString()
            RTemp.Fields("NoPec").Value = DS.Tables("Stock_A").Rows(0).Item("NoPec").ToString()
            RTemp.Fields("SGroup").Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString()
            RTemp.Fields("Quality").Value = DS.Tables("Stock_A").Rows(0).Item("Quality").ToString()
            RTemp.Fields("Mensure").Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString()
            RTemp.Fields("Color").Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString()
            RTemp.Fields("Type1").Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString()
            RTemp.Fields("Type2").Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString()
            RTemp.Fields("Serial1").Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString()
            RTemp.Fields("Serial2").Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString()
            RTemp.Fields("NumType").Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString()
            RTemp.Fields("DefType").Value = DS.Tables("Stock_A").Rows(0).Item("DefType").ToString()
            RTemp.Fields("Money").Value = DS.Tables("Stock_A").Rows(0).Item("Money").ToString()
            RTemp.Fields("RMoney").Value = DS.Tables("Stock_A").Rows(0).Item("RMoney").ToString()
            RTemp.Fields("Sale01").Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString()
            RTemp.Fields("Sale02").Value = DS.Tables("Stock_A").Rows(0).Item("Sale02").ToString()
            RTemp.Fields("Sale03").Value = DS.Tables("Stock_A").Rows(0).Item("Sale03").ToString()
            RTemp.Fields("Sale04").Value = DS.Tables("Stock_A").Rows(0).Item("Sale04").ToString()
            RTemp.Fields("Sale05").Value = DS.Tables("Stock_A").Rows(0).Item("Sale05").ToString()
            RTemp.Fields("Sale06").Value = DS.Tables("Stock_A").Rows(0).Item("Sale06").ToString()
            RTemp.Fields("Sale11").Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString()
            RTemp.Fields("Sale12").Value = DS.Tables("Stock_A").Rows(0).Item("Sale12").ToString()
            RTemp.Fields("Sale13").Value = DS.Tables("Stock_A").Rows(0).Item("Sale13").ToString()
            RTemp.Fields("Sale14").Value = DS.Tables("Stock_A").Rows(0).Item("Sale14").ToString()
            RTemp.Fields("Sale15").Value = DS.Tables("Stock_A").Rows(0).Item("Sale15").ToString()
            RTemp.Fields("Sale16").Value = DS.Tables("Stock_A").Rows(0).Item("Sale16").ToString()
            RTemp.Update()
        Next
        '///////////////////////////////
        Call Open_Rec(dbTemp, RTemp, "Select * From [Constants]")
        RTemp.AddNew()
        RTemp.Fields("Number").Value = NumRec
        RTemp.Fields("Title1").Value = Users_Title1
        RTemp.Fields("Title2").Value = Users_Title2
        RTemp.Fields("Title3").Value = Users_Title3
        RTemp.Fields("Digits").Value = Users_Digits
        RTemp.Update()
        RTemp.Close()
        dbTemp.Close()
        '/////////////////////////////
        DS.Clear()
        ReportCon.Open()
        ' The freshly written Stock_A rows are read back through ReportCon into DataReportSet,
        ' which is handed to Print_Crystal and then cleared so the next print starts empty.
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [Stock_A]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Stock_A")
        ReportCon.Close()
        ClassReportE.Print_Crystal(DataReportSet, 150, False)
        DataReportSet.Clear()
    End Sub
    '///// 
    '///// CLEAR DATA FORM CONTROL /////
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok is set before the prompt and read again after S_Save, so the blank card appears only
        ' while Ok is still True.
        Ok = True
        '///// SAVE IF DATA CHANGE /////
        If CmdSave.Enabled And Users_Check(0) Then
            ' MsgBox returns 2 for Cancel, 6 for Yes and 7 for No. Cancel leaves the card as it
            ' is, Yes saves first, and No drops the changes and continues.
            i = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If i = 2 Then
                Exit Sub
            Else
                Me.Cursor = Cursors.WaitCursor
                If i = 6 Then Call S_Save()
            End If
        End If
        '//// CMD NEW RECORD ////
        If Ok Then
            New_Edit(3) = True
            ' NumRec is reset before Fill_Card(False), so code that later reads NumRec, such as
            ' the barcode print, no longer refers to the previous record.
            NumRec = 0
            Call Fill_Card(False)
            SCode.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub
    '///// 
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Call S_Save()
    End Sub
    '///// 
    Private Sub CmdMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdMove.Click
        Dim FrmTemp As New FrmBAE44
        ' The target form receives its filter through the shared t-variables. Code and group come
        ' from this card, and measure and color are left empty.
        tCode = SCode.Text
        tMensure = ""
        tGroup = SGroup.Text
        tColor = ""
        ' Users_Check(10) chooses between a modeless window and a modal dialog owned by this form.
        If Users_Check(10) Then FrmTemp.Show(Me) Else FrmTemp.ShowDialog(Me)
    End Sub
    '///// 
    '///// DELETE DATA /////
    Private Sub CmdPrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrice.Click
        On Error Resume Next
        If SCode.Text = "" Then Exit Sub
        '//// ASK DELETE ///
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = MsgBoxResult.Yes Then
            Call Open_Net()
            ' Removes every Stock_D row whose CodeB equals the card's code. Single quotes are
            ' doubled so a code such as A'1 still forms a valid string literal.
            Data_Delete("Stock_D", " Where [CodeB] = '" & Replace(SCode.Text, "'", "''") & "'")
            Call Close_Net()
        End If
    End Sub
    '///// 
    '///// EXIT _______________ //////
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Follows the same prompt rule as CmdNew, but under Users_Check(3). When no prompt is
        ' shown, the form closes at once.
        If CmdSave.Enabled And Users_Check(3) Then
            i = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If i = 2 Then
                Exit Sub
            Else
                Ok = True
                Me.Cursor = Cursors.WaitCursor
                If i = 6 Then Call S_Save()
                Me.Cursor = Cursors.Default
            End If
            ' Ok is read after S_Save, so the form stays open when it ends up False.
            If Ok Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    '///// 
    Private Sub Cmd_Photo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Photo.Click
        On Error Resume Next
        With FrmMain.OpenFileDialog1
            .Filter = "JPEG Files|*.jpg|Bitmap Files|*.bmp|GIF Files|*.GIF|PNG Files|*.PNG"
            ' FileName is cleared before ShowDialog, so a cancelled dialog leaves it empty and the
            ' check below skips loading.
            .FileName = ""
            .DefaultExt = "JPEG"
            .Title = "Add a photo from file ..."
            .ValidateNames = False
            .InitialDirectory = Users_Text04
            .ShowDialog()
        End With
        If FrmMain.OpenFileDialog1.FileName <> "" Then
            ' SafeFileName holds only the name without its folder. The picture is therefore loaded
            ' from the Users_Text04 folder, and FileName stores a name relative to that folder.
            FileName = FrmMain.OpenFileDialog1.SafeFileName
            Cmd_Del.Enabled = True
            Picx1.Load(Users_Text04 & FileName)
        End If
    End Sub
    '///// 
    '///// 
    Private Sub Cmd_Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Del.Click
        ' Emptying FileName also makes the double-click viewer do nothing until another photo is
        ' chosen.
        FileName = ""
        Cmd_Del.Enabled = False
        Picx1.ImageLocation = ""
        Picx1.Refresh()
    End Sub
    '///// 
    '///// 
    Private Sub Picx1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Picx1.DoubleClick
        On Error Resume Next
        ' Process.Start opens the photo with the program the shell associates with its file type.
        If FileName <> "" Then System.Diagnostics.Process.Start(Users_Text04 & FileName)
    End Sub
    '///// 
    Private Sub FrmANE6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Each shortcut focuses its button and sends Enter, so the button's own Click handler
        ' runs. F9 and F10 act only while their buttons are enabled, but F12 always reaches Exit.
        If e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    '///// 
    Private Sub FrmANE6_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The combo lists and the text suggestion sources are filled before the record is loaded,
        ' then the record number handed over in T_NumRec is shown.
        Read_Group(SGroup)
        Read_Money(SMoney, LRMoney, LSolM)
        Read_Text(Note, "Stock_A", "Note")
        Read_Text(Place, "Stock_A", "Place")
        Read_Text(Maker, "Stock_A", "Maker")
        Read_Text(SColor, "Stock_A", "Color")
        Read_Text(Source, "Stock_A", "Source")
        Read_Text(Origin, "Stock_A", "Origin")
        Read_Text(Mensure, "Stock_A", "Mensure")
        Read_SType(Type1)
        Read_SType(Type2)
        NumRec = T_NumRec
        Fill_Card(True)
        Call FillDataSetAndView()
        Call ShowPosition()
    End Sub
    '///// 
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' The three money lists are kept on the same index, which relies on them listing the same
        ' currencies in the same order.
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
    End Sub
    '///// 
    Private Sub Type1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Type1.TextChanged, Type1.SelectedIndexChanged
        On Error Resume Next
        ' Both Type handlers rewrite both DG2 headers, so columns 5 and 6 always show the current
        ' Type1 and Type2 names while Users_Check(11) is false.
        Call Read_TypeG2()
        Label79.Text = Type1.Text
        GroupBox5.Text = " " & Type1.Text & " "
        GroupBox7.Text = " " & Type1.Text & " "
        GroupBox2.Text = " " & Type1.Text & " "
        If Not Users_Check(11) Then
            DG2.Columns(5).HeaderText = Type1.Text
            DG2.Columns(6).HeaderText = Type2.Text
        End If
    End Sub
    '///// 
    Private Sub Type2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Type2.TextChanged, Type2.SelectedIndexChanged
        On Error Resume Next
        Call Read_TypeG2()
        Label80.Text = Type2.Text
        GroupBox6.Text = " " & Type2.Text & " "
        GroupBox8.Text = " " & Type2.Text & " "
        GroupBox9.Text = " " & Type2.Text & " "
        If Not Users_Check(11) Then
            DG2.Columns(5).HeaderText = Type1.Text
            DG2.Columns(6).HeaderText = Type2.Text
        End If
    End Sub
    '///// 
    Private Sub CodeG_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodeG.TextChanged
        On Error Resume Next
        If CodeG.Text <> "" Then
            ' The Gather test is written as the string 'False' for SQL Server and as the bare
            ' Boolean for the other engine. Only items not marked as gathered are matched.
            If DatabaseType = DBType.SqlServer Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CodeG.Text, "'", "''") & "' And [Gather] = 'False'" & SSP(1), "Stock_A", DS1)
            Else
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CodeG.Text, "'", "''") & "' And [Gather] = False" & SSP(1), "Stock_A", DS1)
            End If

            ' On a match, NumG takes the item's Number and NameG its Arabic-name field. When
            ' nothing matches, the name, number and type are reset so no stale item stays linked.
            If DS1.Tables("Stock_A").Rows.Count > 0 Then
                NumG = Val(DS1.Tables("Stock_A").Rows(0).Item("Number").ToString())
                NameG.Text = DS1.Tables("Stock_A").Rows(0).Item("NameA").ToString()
                Read_TypeG1()
            Else
                NameG.Text = ""
                NumG = 0
                TypeG1.Text = ""
            End If
            DS1.Tables("Stock_A").Clear() '/// XOA NGAY KHI SU DUNG XONG ///
        Else
            NameG.Text = ""
            NumG = 0
            TypeG1.Text = ""
        End If
    End Sub
    '///// 
    Private Sub NameG_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameG.TextChanged
        On Error Resume Next
        ' Runs only while CodeG is empty. Setting CodeG below fires CodeG_TextChanged, which
        ' rewrites NameG, and that second NameG event then stops at this guard instead of looping.
        If NameG.Text <> "" And CodeG.Text = "" Then
            If DatabaseType = DBType.SqlServer Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [NameA] = '" & Replace(NameG.Text, "'", "''") & "' And [Gather] = 'False'" & SSP(1), "Stock_A", DS1)
            Else
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [NameA] = '" & Replace(NameG.Text, "'", "''") & "' And [Gather] = False" & SSP(1), "Stock_A", DS1)
            End If
            If DS1.Tables("Stock_A").Rows.Count > 0 Then
                NumG = Val(DS1.Tables("Stock_A").Rows(0).Item("Number").ToString())
                CodeG.Text = DS1.Tables("Stock_A").Rows(0).Item("Code").ToString()
            Else
                NumG = 0
            End If
            DS1.Tables("Stock_A").Clear() '/// XOA NGAY KHI SU DUNG XONG ///
        End If
    End Sub
    '///// 
    Private Sub Pur06_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PurF11.TextChanged, NumType.TextChanged, PurF12.TextChanged, Sale06.TextChanged, Sale05.TextChanged, Sale04.TextChanged, Sale03.TextChanged, Sale01.TextChanged, Sale02.TextChanged, Pur06.TextChanged, Pur01.TextChanged
        On Error Resume Next
        ' A zero or blank NumType is forced to 1 so the divisions below cannot divide by zero.
        ' Setting it raises this handler again with NumType = 1.
        If Val(NumType.Text) = 0 Then NumType.Text = 1
        ' Users_Check(11) decides whether the second row of prices is the first divided by NumType
        ' or multiplied by it. For example, Sale01 = 120 and NumType = 12 give Sale11 = 10 when
        ' dividing and 1440 when multiplying, rounded to Users_Digits places.
        If Users_Check(11) Then
            Pur11.Text = Math.Round(Val(Pur01.Text) / Val(NumType.Text), Users_Digits)
            Pur16.Text = Math.Round(Val(Pur06.Text) / Val(NumType.Text), Users_Digits)
            '///// 
            PurF21.Text = Math.Round(Val(PurF11.Text) / Val(NumType.Text), Users_Digits)
            PurF22.Text = Math.Round(Val(PurF12.Text) / Val(NumType.Text), Users_Digits)
            '///// 
            Sale11.Text = Math.Round(Val(Sale01.Text) / Val(NumType.Text), Users_Digits)
            Sale12.Text = Math.Round(Val(Sale02.Text) / Val(NumType.Text), Users_Digits)
            Sale13.Text = Math.Round(Val(Sale03.Text) / Val(NumType.Text), Users_Digits)
            Sale14.Text = Math.Round(Val(Sale04.Text) / Val(NumType.Text), Users_Digits)
            Sale15.Text = Math.Round(Val(Sale05.Text) / Val(NumType.Text), Users_Digits)
            Sale16.Text = Math.Round(Val(Sale06.Text) / Val(NumType.Text), Users_Digits)
        Else
            Pur11.Text = Math.Round(Val(Pur01.Text) * Val(NumType.Text), Users_Digits)
            Pur16.Text = Math.Round(Val(Pur06.Text) * Val(NumType.Text), Users_Digits)
            '///// 
            PurF21.Text = Math.Round(Val(PurF11.Text) * Val(NumType.Text), Users_Digits)
            PurF22.Text = Math.Round(Val(PurF12.Text) * Val(NumType.Text), Users_Digits)
            '///// 
            Sale11.Text = Math.Round(Val(Sale01.Text) * Val(NumType.Text), Users_Digits)
            Sale12.Text = Math.Round(Val(Sale02.Text) * Val(NumType.Text), Users_Digits)
            Sale13.Text = Math.Round(Val(Sale03.Text) * Val(NumType.Text), Users_Digits)
            Sale14.Text = Math.Round(Val(Sale04.Text) * Val(NumType.Text), Users_Digits)
            Sale15.Text = Math.Round(Val(Sale05.Text) * Val(NumType.Text), Users_Digits)
            Sale16.Text = Math.Round(Val(Sale06.Text) * Val(NumType.Text), Users_Digits)
        End If
    End Sub
    '///// 
    Private Sub Stock_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Stock.SelectedIndexChanged
        ' A change of store or of any of the four options only redoes Ref(3).
        Call Ref(3)
    End Sub
    '///// 
    Private Sub Option1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Option2.CheckedChanged, Option1.CheckedChanged, Option4.CheckedChanged, Option3.CheckedChanged
        Call Ref(3)
    End Sub
    '///// 
    Private Sub CHK_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK.CheckedChanged
        If CHK.Checked Then
            CHK.Text = "Draft && Confirm"
            ' US becomes "U" when drafts are included and empty for confirmed entries only. Ref(1)
            ' and Ref(3) are rerun so both views follow the new setting.
            US = "U"
        Else
            CHK.Text = "Confirm Only"
            US = ""
        End If
        Call Ref(1)
        Call Ref(3)
    End Sub
    '///// 
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PurF11.KeyDown, PurF12.KeyDown, Note.KeyDown, Quality.KeyDown, NameE.KeyDown, NameA.KeyDown, SCode.KeyDown, NoTKE.KeyDown, NoPecE.KeyDown, Origin.KeyDown, SColor.KeyDown, Maker.KeyDown, Place.KeyDown, Source.KeyDown, Mensure.KeyDown, SGroup.KeyDown, VAT.KeyDown, NH.KeyDown, NumHigh.KeyDown, NumLow.KeyDown, SMoney.KeyDown, DefType2.KeyDown, DefType1.KeyDown, PurF22.KeyDown, PurF21.KeyDown, NumNow1.KeyDown
        ' Enter acts as Tab, moving focus to the next control in tab order. The two handlers below
        ' do the same for other controls.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    '///// 
    Private Sub Type1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Serial1.KeyDown, Type1.KeyDown, Serial2.KeyDown, NumType.KeyDown, Type2.KeyDown, Gift.KeyDown, NumT.KeyDown, TypeG2.KeyDown, TypeG1.KeyDown, Sale06.KeyDown, Sale05.KeyDown, Sale04.KeyDown, Sale03.KeyDown, Sale01.KeyDown, Sale02.KeyDown, Sale16.KeyDown, Sale15.KeyDown, Sale14.KeyDown, Sale13.KeyDown, Sale11.KeyDown, Sale12.KeyDown, NumIn2.KeyDown, NumOut2.KeyDown, NumIn1.KeyDown, NumOut1.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    '///// 
    Private Sub Pur01_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FNum1.KeyDown, Gather.KeyDown, ASale1.KeyDown, WSale1.KeyDown, OSale1.KeyDown, LSale1.KeyDown, Pur06.KeyDown, Pur05.KeyDown, Pur04.KeyDown, Pur03.KeyDown, Pur01.KeyDown, Pur02.KeyDown, WSale2.KeyDown, OSale2.KeyDown, LSale2.KeyDown, Pur16.KeyDown, Pur15.KeyDown, Pur14.KeyDown, Pur13.KeyDown, Pur11.KeyDown, Pur12.KeyDown, FNum2.KeyDown, NumNow2.KeyDown, Rased2.KeyDown, Rased1.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    '///// 
    Private Sub CodeG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NameG.KeyDown, CodeG.KeyDown
        On Error Resume Next
        ' ENTER NEXT STEP /////
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        Else
            ' F4 opens the lookup form only when Users_CheckL(11) is true. The current code and
            ' name are passed through tCode and tName as its starting filter.
            If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
                Dim FrmTemp As New FrmALE6
                tCode = CodeG.Text
                tName = NameG.Text
                i = FrmTemp.ShowDialog(Me)
                ' OK or Yes copies column 1 of the chosen row into CodeG, which then runs the code
                ' lookup.
                If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CodeG.Text = FrmTemp.DG.Item(1, FrmTemp.DG.CurrentRow.Index).Value
                ' The dialog is disposed only after its grid has been read, since its selected row
                ' is needed above.
                FrmTemp.Dispose()
            End If
        End If
    End Sub
    '///// 
    Private Sub Text2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text2.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter first writes the editor's value into the cell at LastCol and LastRow, then
                ' moves to the next visible column to the right. For example, with 7 columns, the
                ' cursor at column 4 and columns 5 and 6 hidden, the loop ends at 6 and the next
                ' row's first cell is selected.
                Call PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                If LastCol < (DG2.ColumnCount - 1) Then
                    i = DG2.CurrentCell.ColumnIndex
                    Do While i < DG2.ColumnCount - 1
                        i += 1
                        If DG2.Columns(i).Visible Then DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i) : Exit Do
                    Loop
                    If i = DG2.ColumnCount - 1 AndAlso Not DG2.Columns(i).Visible Then DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(0)
                Else
                    ' On the last column the cursor wraps to the next row's first cell, except on
                    ' the grid's last row, where it stays.
                    If (DG2.CurrentRow.Index + 1 = DG2.RowCount) Then Exit Select
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(0)
                End If
            Case Keys.Escape
                ' Escape hides the editor without calling PSetCellValue, so the typed value is
                ' dropped and the cell keeps its old content.
                bDoNotEdit = False
                Text2.Visible = False
                DG2.Focus()
            Case Keys.Up
                ' Up and Down save the value, return focus to the grid and replay the arrow key
                ' there, so the grid moves its own current row.
                Call PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                Call PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub
    '///// 
    Private Sub ACombo2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo2.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Works like the Text2 editor for Enter and Escape. This combo editor has no Up or
                ' Down handling, so those keys stay inside the list.
                Call PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                If LastCol < (DG2.ColumnCount - 1) Then
                    i = DG2.CurrentCell.ColumnIndex
                    Do While i < DG2.ColumnCount - 1
                        i += 1
                        If DG2.Columns(i).Visible Then DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i) : Exit Do
                    Loop
                    If i = DG2.ColumnCount - 1 AndAlso Not DG2.Columns(i).Visible Then DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(0)
                Else
                    If (DG2.CurrentRow.Index + 1 = DG2.RowCount) Then Exit Select
                    DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(0)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo2.Visible = False
                DG2.Focus()
        End Select
    End Sub
End Class
