' Toolbar buttons, shortcut keys and field events for a stock-item card form. Its state is kept in
' form-level values such as NumRec, Ok, FileName and NumG, and in the datasets DS and DS1. Loading
' fills the lookup lists and shows record T_NumRec. New and Exit offer a save through S_Save and
' then check the Ok flag, while Barcode copies the current Stock_A row into a local Access report
' file and passes it to ClassReportA.Print_Crystal. The CodeG and NameG lookups feed each other
' through their TextChanged events, and grid edits are committed from Text2 and ACombo2 through
' PSetCellValue.
Imports System.IO
Imports MySql.Data.MySqlClient
Partial Public Class FrmANA6
    Inherits System.Windows.Forms.Form
    '------------------------------------------------------------------
    Private Sub CmdBarCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdBarCode.Click
        ' With Resume Next, any failing step, such as a missing report file or column, is skipped
        ' and the following lines still run.
        On Error Resume Next

        ' Val turns the typed label count into a number, so blank or non-numeric input gives 0 and
        ' nothing happens. For example, "3" produces three report rows.
        i = Val(InputBox(LMessage(30), STitle, "1"))
        If i > 0 Then
            Dim Rs As New ADODB.Recordset
            Dim k As Integer
            ' Loads only the record currently shown, NumRec, and the loop copies row 0 of it as
            ' many times as requested.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumRec, "Stock_A", DS)
            ' Leaving here when the record is missing means the report database is never opened or
            ' emptied.
            If DS.Tables("Stock_A") Is Nothing OrElse DS.Tables("Stock_A").Rows.Count = 0 Then Exit Sub

            ' Closes a connection left open by an earlier run, so Open below works on a closed
            ' object.
            If dbTemp.State = ADODB.ObjectStateEnum.adStateOpen Then dbTemp.Close()
            dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
            ' Both report tables are emptied first, so the printout holds only this batch of
            ' labels and one Constants row.
            dbTemp.Execute("Delete * From [Stock_A]")
            dbTemp.Execute("Delete * From [Constants]")
            'Insert Restore For Stock_A 
            Open_Rec(dbTemp, Rs, "Select * From [Stock_A]")
            ' Each copy gets a sequence number from 1 to i, and every other field repeats the
            ' source row. For example, an input of 3 writes rows numbered 1, 2 and 3, all with the
            ' same Code and prices.
            For k = 1 To i
                Rs.AddNew()
                Rs.Fields("Number").Value = k
                Rs.Fields("Code").Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                Rs.Fields("NameA").Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                Rs.Fields("NameE").Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                Rs.Fields("NoPec").Value = DS.Tables("Stock_A").Rows(0).Item("NoPec").ToString
                Rs.Fields("SGroup").Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                Rs.Fields("Quality").Value = DS.Tables("Stock_A").Rows(0).Item("Quality").ToString
                Rs.Fields("Mensure").Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                Rs.Fields("Color").Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                Rs.Fields("Type1").Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                Rs.Fields("Type2").Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                Rs.Fields("Serial1").Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                Rs.Fields("Serial2").Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                Rs.Fields("NumType").Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                Rs.Fields("DefType").Value = DS.Tables("Stock_A").Rows(0).Item("DefType").ToString
                Rs.Fields("Money").Value = DS.Tables("Stock_A").Rows(0).Item("Money").ToString
                Rs.Fields("RMoney").Value = DS.Tables("Stock_A").Rows(0).Item("RMoney").ToString
                Rs.Fields("Sale01").Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString
                Rs.Fields("Sale02").Value = DS.Tables("Stock_A").Rows(0).Item("Sale02").ToString
                Rs.Fields("Sale03").Value = DS.Tables("Stock_A").Rows(0).Item("Sale03").ToString
                Rs.Fields("Sale04").Value = DS.Tables("Stock_A").Rows(0).Item("Sale04").ToString
                Rs.Fields("Sale05").Value = DS.Tables("Stock_A").Rows(0).Item("Sale05").ToString
                Rs.Fields("Sale06").Value = DS.Tables("Stock_A").Rows(0).Item("Sale06").ToString
                Rs.Fields("Sale11").Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString
                Rs.Fields("Sale12").Value = DS.Tables("Stock_A").Rows(0).Item("Sale12").ToString
                Rs.Fields("Sale13").Value = DS.Tables("Stock_A").Rows(0).Item("Sale13").ToString
                Rs.Fields("Sale14").Value = DS.Tables("Stock_A").Rows(0).Item("Sale14").ToString
                Rs.Fields("Sale15").Value = DS.Tables("Stock_A").Rows(0).Item("Sale15").ToString
                Rs.Fields("Sale16").Value = DS.Tables("Stock_A").Rows(0).Item("Sale16").ToString
                Rs.Update()
            Next

            ' Reuses the same recordset for a single Constants row holding the record number, the
            ' three user titles and the digit count for the report.
            Open_Rec(dbTemp, Rs, "Select * From [Constants]")
            Rs.AddNew()
            Rs.Fields("Number").Value = NumRec
            Rs.Fields("Title1").Value = Users_Title1
            Rs.Fields("Title2").Value = Users_Title2
            Rs.Fields("Title3").Value = Users_Title3
            Rs.Fields("Digits").Value = Users_Digits
            Rs.Update()
            Rs.Close()
            dbTemp.Close()

            ' After the report file is written, its Stock_A table is read back through ReportCon
            ' into DataReportSet, which is printed and then cleared, so the next print starts
            ' empty.
            DS.Clear()
            ReportCon.Open()
            DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Stock_A]", ReportCon)
            DataReportAdapter.Fill(DataReportSet, "Stock_A")
            ReportCon.Close()
            ClassReportA.Print_Crystal(DataReportSet, 50, False)
            DataReportSet.Clear()
        End If
    End Sub
    '------------------------------------------------------------------
    Private Sub CmdNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok is reset before the prompt. If S_Save runs and leaves Ok False, the card is not
        ' cleared below.
        Ok = True
        Dim i As Integer
        If CmdSave.Enabled = True And Users_Check(0) = True Then
            ' The style values add up: AbortRetryIgnore (2) plus OkCancel (1) equals 3, the value
            ' of YesNoCancel, so the box shows Yes, No and Cancel, which is why vbYes and vbCancel
            ' are tested.
            i = MsgBox(LMessage(18), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question + MsgBoxStyle.OkCancel, STitle)
            If i = vbCancel Then
                Exit Sub
            Else
                Me.Cursor = Cursors.WaitCursor
                ' Choosing No skips saving but still goes on to clear the card, dropping the
                ' unsaved edits.
                If i = vbYes Then S_Save()
            End If
        End If

        If Ok Then
            ' Marks the form as adding a new item, with record number 0, before Fill_Card(False)
            ' resets the fields.
            New_Edit(3) = True
            NumRec = 0
            Fill_Card(False)
            SCode.Focus()
        End If
        ' Restores the cursor on every path that gets this far, including the one where no prompt
        ' was shown.
        Me.Cursor = Cursors.Default
    End Sub
    '------------------------------------------------------------------
    Private Sub CmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save()
    End Sub
    '------------------------------------------------------------------
    Private Sub CmdMove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdMove.Click
        Dim NewFrmBAA44 As New FrmBAA44

        ' Stages the item code and group in the shared t-values before the movement form is
        ' created, with measure and colour left blank.
        tCode = SCode.Text
        tMensure = ""
        tGroup = SGroup.Text
        tColor = ""

        ' Users_Check(10) decides whether the movement form opens modeless, leaving this card
        ' usable, or modal.
        If Users_Check(10) Then
            NewFrmBAA44.Show(Me)
        Else
            NewFrmBAA44.ShowDialog(Me)
        End If
    End Sub
    '------------------------------------------------------------------
    Private Sub CmdPrice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPrice.Click
        On Error Resume Next
        ' Nothing is deleted without an item code.
        If SCode.Text = "" Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = MsgBoxResult.Yes Then
            Open_Net()
            ' After confirmation, every Stock_D row whose CodeB equals this item's code is
            ' removed. Quotes are doubled so a code containing an apostrophe stays inside the SQL
            ' string literal.
            Data_Delete("Stock_D", " Where [CodeB] = '" & Replace(SCode.Text, "'", "''") & "'")
            Close_Net()
        End If
    End Sub
    '------------------------------------------------------------------
    Private Sub CmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim i As Integer
        ' Prompts only when there are unsaved edits (Save enabled) and Users_Check(3) is on, using
        ' the same three-button arithmetic as New. Otherwise the form closes at once.
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            i = MsgBox(LMessage(17), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.Question + MsgBoxStyle.OkCancel, STitle)
            If i = vbCancel Then
                Exit Sub
            Else
                Ok = True
                Me.Cursor = Cursors.WaitCursor
                If i = vbYes Then S_Save()
                Me.Cursor = Cursors.Default

                ' After a Yes, the form closes only if Ok is still True following S_Save. A No
                ' closes it without saving.
                If Ok Then Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub
    '------------------------------------------------------------------
    Private Sub Cmd_Photo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmd_Photo.Click
        On Error Resume Next
        With FrmMain.OpenFileDialog1
            .Filter = "JPEG Files|*.jpg|Bitmap Files|*.bmp|GIF Files|*.GIF|PNG Files|*.PNG"
            .FileName = ""
            .DefaultExt = "JPEG"
            .Title = "Add a photo from file ..."
            ' ValidateNames is off, so the dialog does not reject unusual file names.
            .ValidateNames = False
            .InitialDirectory = Users_Text04
            .ShowDialog()
        End With
        ' FileName was cleared before the dialog opened, so it is still empty only when the user
        ' cancelled.
        If FrmMain.OpenFileDialog1.FileName <> "" Then
            ' Only the bare file name is kept, not its folder. The picture is then loaded from
            ' Users_Text04 joined directly to that name, so the file must be in that folder, and
            ' Users_Text04 must end with a path separator.
            FileName = FrmMain.OpenFileDialog1.SafeFileName
            Cmd_Del.Enabled = True
            Picx1.Load(Users_Text04 & FileName)
        End If
    End Sub

    Private Sub Cmd_Del_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmd_Del.Click
        ' Only the link to the photo is cleared: the field, the Delete button and the displayed
        ' image. No file on disk is touched.
        FileName = ""
        Cmd_Del.Enabled = False
        Picx1.ImageLocation = ""
        Picx1.Refresh()
    End Sub

    Private Sub Picx1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Picx1.DoubleClick
        On Error Resume Next
        ' Opens the photo from the Users_Text04 folder in the program Windows associates with its
        ' file type.
        If FileName <> "" Then System.Diagnostics.Process.Start(Users_Text04 & FileName)
    End Sub
    '------------------------------------------------------------------

    Private Sub FrmANA6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' A form-level KeyDown sees keys typed in child controls only when KeyPreview is on. Each
        ' shortcut focuses its button and sends Enter, so the button's own Click handler does the
        ' work, and F9 and F10 work only while their buttons are enabled.
        If e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    '------------------------------------------------------------------ 
    Private Sub FrmANA6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The lookup lists and combo sources are filled before Fill_Card(True) shows record
        ' T_NumRec, and then the dataset view and position display are set up.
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
        FillDataSetAndView()
        ShowPosition()
    End Sub
    '------------------------------------------------------------------ 
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' SMoney, LRMoney and LSolM are kept in step by index, which only works if all three lists
        ' are filled in the same order.
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
    End Sub
    '------------------------------------------------------------------ 
    Private Sub Type1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Type1.TextChanged, Type1.SelectedIndexChanged
        ' Runs on every keystroke as well as on list selection, so captions follow the text as it
        ' is typed. Resume Next covers a grid that does not yet have columns 5 and 6.
        On Error Resume Next
        Read_TypeG2()
        Label79.Text = Type1.Text
        GroupBox5.Text = " " & Type1.Text & " "
        GroupBox7.Text = " " & Type1.Text & " "
        GroupBox2.Text = " " & Type1.Text & " "
        ' When Users_Check(11) is off, grid columns 5 and 6 are titled with both current type
        ' names, so either handler refreshes both headers.
        If Users_Check(11) = False Then
            DG2.Columns(5).HeaderText = Type1.Text
            DG2.Columns(6).HeaderText = Type2.Text
        End If
    End Sub
    '------------------------------------------------------------------ 
    Private Sub Type2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Type2.TextChanged, Type2.SelectedIndexChanged
        ' Mirror of the Type1 handler for the second unit type, updating its label and three
        ' group-box captions.
        On Error Resume Next
        Read_TypeG2()
        Label80.Text = Type2.Text
        GroupBox6.Text = " " & Type2.Text & " "
        GroupBox8.Text = " " & Type2.Text & " "
        GroupBox9.Text = " " & Type2.Text & " "
        If Users_Check(11) = False Then
            DG2.Columns(5).HeaderText = Type1.Text
            DG2.Columns(6).HeaderText = Type2.Text
        End If
    End Sub
    '------------------------------------------------------------------ 
    Private Sub CodeG_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CodeG.TextChanged
        On Error Resume Next
        If CodeG.Text <> "" Then
            ' The Gather filter is written per database: SQL Server compares it with the quoted
            ' text 'False', while other databases receive the bare literal False. SSP(1) adds a
            ' further condition to both forms.
            If DatabaseType = DBType.SqlServer Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CodeG.Text, "'", "''") & "' And [Gather] = '" & "False" & "'" & SSP(1), "Stock_A", DS1)
            Else
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CodeG.Text, "'", "''") & "' And [Gather] = " & "False" & "" & SSP(1), "Stock_A", DS1)
            End If
            ' The first matching non-gathered item supplies NumG and NameG. Setting NameG here
            ' fires NameG_TextChanged, but that handler queries only while CodeG is empty, so the
            ' two events do not call each other in a loop.
            If DS1.Tables("Stock_A").Rows.Count > 0 Then
                NumG = Val(DS1.Tables("Stock_A").Rows(0).Item("Number").ToString)
                NameG.Text = DS1.Tables("Stock_A").Rows(0).Item("NameA").ToString
                Read_TypeG1()
            Else
                NameG.Text = ""
                NumG = 0
                TypeG1.Text = ""
            End If
            ' DS1's Stock_A table is emptied after each lookup, so it holds no rows between
            ' keystrokes.
            DS1.Tables("Stock_A").Clear()
        Else
            ' Clearing the code also clears the linked name, NumG and TypeG1.
            NameG.Text = ""
            NumG = 0
            TypeG1.Text = ""
        End If
    End Sub
    '------------------------------------------------------------------ 
    Private Sub NameG_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameG.TextChanged
        On Error Resume Next
        ' A search by name runs only when no code is entered, and the name must match NameA
        ' exactly, so a partly typed name leaves NumG at 0.
        If NameG.Text <> "" And CodeG.Text = "" Then
            If DatabaseType = DBType.SqlServer Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [NameA] = '" & Replace(NameG.Text, "'", "''") & "' And [Gather] = '" & "False" & "'" & SSP(1), "Stock_A", DS1)
            Else
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [NameA] = '" & Replace(NameG.Text, "'", "''") & "' And [Gather] = " & "False" & "" & SSP(1), "Stock_A", DS1)
            End If
            If DS1.Tables("Stock_A").Rows.Count > 0 Then
                NumG = Val(DS1.Tables("Stock_A").Rows(0).Item("Number").ToString)
                ' Writing CodeG fires CodeG_TextChanged, which queries again by code and fills
                ' NameG and TypeG1 from that row.
                CodeG.Text = DS1.Tables("Stock_A").Rows(0).Item("Code").ToString
            Else
                NumG = 0
            End If
            DS1.Tables("Stock_A").Clear()
        End If
    End Sub
    '------------------------------------------------------------------ 
    Private Sub Pur06_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pur06.TextChanged, Pur01.TextChanged, PurF11.TextChanged, PurF12.TextChanged, NumType.TextChanged, Sale01.TextChanged, Sale02.TextChanged, Sale03.TextChanged, Sale04.TextChanged, Sale05.TextChanged, Sale06.TextChanged
        On Error Resume Next
        ' Val returns 0 for blank or non-numeric text, so NumType falls back to 1 to prevent
        ' division by zero. Writing NumType raises this same handler again, this time with 1.
        If Val(NumType.Text) = 0 Then NumType.Text = 1
        ' Users_Check(11) picks the direction of conversion. For example, with Sale01 = 120,
        ' NumType = 12 and 2 digits, Sale11 becomes 10 when dividing or 1440 when multiplying.
        If Users_Check(11) = True Then
            ' Math.Round uses round-half-to-even by default, so 1 / 8 = 0.125 rounded to 2 digits
            ' gives 0.12, not 0.13.
            Pur11.Text = Math.Round(Val(Pur01.Text) / Val(NumType.Text), Users_Digits)
            Pur16.Text = Math.Round(Val(Pur06.Text) / Val(NumType.Text), Users_Digits)
            PurF21.Text = Math.Round(Val(PurF11.Text) / Val(NumType.Text), Users_Digits)
            PurF22.Text = Math.Round(Val(PurF12.Text) / Val(NumType.Text), Users_Digits)

            Sale11.Text = Math.Round(Val(Sale01.Text) / Val(NumType.Text), Users_Digits)
            Sale12.Text = Math.Round(Val(Sale02.Text) / Val(NumType.Text), Users_Digits)
            Sale13.Text = Math.Round(Val(Sale03.Text) / Val(NumType.Text), Users_Digits)
            Sale14.Text = Math.Round(Val(Sale04.Text) / Val(NumType.Text), Users_Digits)
            Sale15.Text = Math.Round(Val(Sale05.Text) / Val(NumType.Text), Users_Digits)
            Sale16.Text = Math.Round(Val(Sale06.Text) / Val(NumType.Text), Users_Digits)
        Else
            Pur11.Text = Math.Round(Val(Pur01.Text) * Val(NumType.Text), Users_Digits)
            Pur16.Text = Math.Round(Val(Pur06.Text) * Val(NumType.Text), Users_Digits)
            PurF21.Text = Math.Round(Val(PurF11.Text) * Val(NumType.Text), Users_Digits)
            PurF22.Text = Math.Round(Val(PurF12.Text) * Val(NumType.Text), Users_Digits)

            Sale11.Text = Math.Round(Val(Sale01.Text) * Val(NumType.Text), Users_Digits)
            Sale12.Text = Math.Round(Val(Sale02.Text) * Val(NumType.Text), Users_Digits)
            Sale13.Text = Math.Round(Val(Sale03.Text) * Val(NumType.Text), Users_Digits)
            Sale14.Text = Math.Round(Val(Sale04.Text) * Val(NumType.Text), Users_Digits)
            Sale15.Text = Math.Round(Val(Sale05.Text) * Val(NumType.Text), Users_Digits)
            Sale16.Text = Math.Round(Val(Sale06.Text) * Val(NumType.Text), Users_Digits)
        End If
    End Sub
    '------------------------------------------------------------------ 
    Private Sub Stock_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Stock.SelectedIndexChanged
        ' Changing the chosen store refreshes view 3 through Ref.
        Ref(3)
    End Sub
    '------------------------------------------------------------------ 
    Private Sub Option1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Option2.CheckedChanged, Option1.CheckedChanged, Option3.CheckedChanged, Option4.CheckedChanged
        ' All four option buttons share this handler, and each change refreshes view 3.
        Ref(3)
    End Sub
    '------------------------------------------------------------------ 
    Private Sub CHK_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK.CheckedChanged
        ' Switches the checkbox caption between two labels and sets US to "U" when checked or
        ' empty otherwise, and then refreshes views 1 and 3 with the new value.
        If CHK.Checked Then
            CHK.Text = "مرحلة وغير مرحلة"
            US = "U"
        Else
            CHK.Text = "مرحلة فقط"
            US = ""
        End If
        Ref(1)
        Ref(3)
    End Sub
    '------------------------------------------------------------------ 
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PurF11.KeyDown, PurF12.KeyDown, Note.KeyDown, Quality.KeyDown, NameE.KeyDown, NameA.KeyDown, SCode.KeyDown, NoTK.KeyDown, NoPec.KeyDown, Origin.KeyDown, SColor.KeyDown, Maker.KeyDown, Place.KeyDown, Source.KeyDown, Mensure.KeyDown, SGroup.KeyDown, VAT.KeyDown, NH.KeyDown, NumHigh.KeyDown, NumLow.KeyDown, SMoney.KeyDown, DefType2.KeyDown, DefType1.KeyDown, PurF22.KeyDown, PurF21.KeyDown, NumNow1.KeyDown
        ' Enter is turned into Tab, moving focus to the next control in tab order. The next two
        ' handlers do the same for other groups of fields.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    '------------------------------------------------------------------ 
    Private Sub Type1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Serial1.KeyDown, Serial2.KeyDown, Type1.KeyDown, Type2.KeyDown, Sale01.KeyDown, Sale02.KeyDown, Sale03.KeyDown, Sale04.KeyDown, Sale05.KeyDown, Sale06.KeyDown, Sale11.KeyDown, Sale12.KeyDown, Sale13.KeyDown, Sale14.KeyDown, Sale15.KeyDown, Sale16.KeyDown, NumT.KeyDown, TypeG1.KeyDown, TypeG2.KeyDown, NumIn1.KeyDown, NumIn2.KeyDown, NumOut1.KeyDown, NumOut2.KeyDown, NumType.KeyDown, Gift.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    '------------------------------------------------------------------ 
    Private Sub Pur01_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Pur01.KeyDown, Pur02.KeyDown, Pur03.KeyDown, Pur04.KeyDown, Pur05.KeyDown, Pur06.KeyDown, Pur11.KeyDown, Pur12.KeyDown, Pur13.KeyDown, Pur14.KeyDown, Pur15.KeyDown, Pur16.KeyDown, OSale1.KeyDown, WSale1.KeyDown, ASale1.KeyDown, LSale1.KeyDown, Gather.KeyDown, OSale2.KeyDown, WSale2.KeyDown, LSale2.KeyDown, Rased1.KeyDown, Rased2.KeyDown, FNum1.KeyDown, FNum2.KeyDown, NumNow2.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    '------------------------------------------------------------------ 
    Private Sub CodeG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CodeG.KeyDown, NameG.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_CheckL(11) = True Then
            Dim NewFrmSearch As New FrmALA6

            tCode = CodeG.Text
            tName = NameG.Text
            i = NewFrmSearch.ShowDialog(Me)

            ' OK or Yes copies column 1 of the chosen row into CodeG, which then runs the code
            ' lookup.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                CodeG.Text = NewFrmSearch.DG.Item(1, NewFrmSearch.DG.CurrentRow.Index).Value
            End If
            NewFrmSearch.Dispose()
        End If
    End Sub
    '------------------------------------------------------------------ 
    Private Sub Text2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text2.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter 'If the user has pressed the enter key 
                ' The typed value is written to cell LastCol and LastRow of grid 2 before focus
                ' returns to the grid.
                Call PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                ' Scans right from the current column for the next visible one. For example, with
                ' columns 0 to 6, the cursor on 4 and column 5 hidden, the scan skips 5 and lands
                ' on 6.
                If LastCol < DG2.ColumnCount - 1 Then
                    i = DG2.CurrentCell.ColumnIndex
                    Do While i < DG2.ColumnCount - 1
                        i = i + 1
                        If DG2.Columns(i).Visible Then
                            DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    ' When the scan finds no visible column to the right, the cursor moves to the
                    ' first cell of the next row.
                    If i = DG2.ColumnCount - 1 And Not DG2.Columns(i).Visible Then DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(0)
                Else
                    ' From the last column the cursor wraps to column 0 of the next row, except on
                    ' the final row, where it stays.
                    If DG2.CurrentRow.Index + 1 <> DG2.RowCount Then DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(0)
                End If
            Case Keys.Escape
                ' Escape hides the editor without calling PSetCellValue, so the typed value is
                ' discarded, and bDoNotEdit is cleared.
                bDoNotEdit = False
                Text2.Visible = False
                DG2.Focus()
            Case Keys.Up
                ' Up and Down also commit the value first, then send the arrow key to the grid so
                ' it moves one row.
                Call PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                Call PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub
    '------------------------------------------------------------------ 
    Private Sub ACombo2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo2.KeyDown
        ' Same commit and move logic as Text2_KeyDown for the combo-box editor. Up and Down are
        ' not handled here, so they reach the combo box itself.
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter 'If the user has pressed the enter key 
                Call PSetCellValue(2, LastCol, LastRow)
                DG2.Focus()
                If LastCol < DG2.ColumnCount - 1 Then
                    i = DG2.CurrentCell.ColumnIndex
                    Do While i < DG2.ColumnCount - 1
                        i = i + 1
                        If DG2.Columns(i).Visible Then
                            DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = DG2.ColumnCount - 1 And Not DG2.Columns(i).Visible Then DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(0)
                Else
                    If DG2.CurrentRow.Index + 1 <> DG2.RowCount Then DG2.CurrentCell = DG2.Rows(DG2.CurrentRow.Index + 1).Cells(0)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ' Escape hides the combo and returns focus to the grid without writing the value.
                ACombo2.Visible = False
                DG2.Focus()
        End Select
    End Sub
    '--------------------------------------------- ---------------------
End Class
