''' <summary>
''' The card of one row of a small table, opened by the lists FrmAAA5/FrmAAE5 (stores), FrmCAA4/FrmCAE4
''' (currencies) and FrmCAA5/FrmCAE5 (private shortcuts), each giving its table and fields. It opens on
''' Number T_NumRec (0 for a new row), saves as the other cards do (New_Edit/Is_Save slot NCard),
''' refuses an empty first field or a value of SUnique that another row has, and renames the first
''' field's old value in the Renames places ("Table.Column") when it changes.
''' </summary>
Public Class FrmCardBase
    Inherits System.Windows.Forms.Form

    Friend WithEvents CmdNew As New Button, CmdSave As New Button, CmdExit As New Button
    ''' <summary>
    ''' One TextBox per entry of SFieldNames, in the same order. Each box's Name is its column name,
    ''' which Fill_Card and S_Save use to read and write that column. Boxes(0) is the required field
    ''' whose old value is renamed.
    ''' </summary>
    Friend Boxes As New List(Of TextBox)

    Private Arabic As Boolean, STableName, SHeader As String, NCard, R_New As Integer
    Private SFieldNames(), SCaptions(), SNumbers(), SUnique(), Renames() As String

    Public Sub New(ByVal Arabic As Boolean, ByVal STableName As String, ByVal SHeader As String, ByVal NCard As Integer, ByVal R_New As Integer,
                   ByVal SFieldNames() As String, ByVal SCaptions() As String, ByVal SNumbers() As String, ByVal SUnique() As String, ByVal Renames() As String)
        Me.Arabic = Arabic : Me.STableName = STableName : Me.SHeader = SHeader : Me.NCard = NCard : Me.R_New = R_New
        Me.SFieldNames = SFieldNames : Me.SCaptions = SCaptions : Me.SNumbers = SNumbers : Me.SUnique = SUnique : Me.Renames = Renames
    End Sub

    ''' <summary>
    ''' NumRec is 0 until a row exists. LName holds the first field as loaded or last saved, and is
    ''' empty for a new card. Ok tells CmdNew_Click whether the save it ran got through.
    ''' </summary>
    Private NumRec As Integer = 0, LName As String = "", Ok As Boolean

    ''' <summary>
    ''' Row i sits at y = 20 + i * 32, with the buttons below. For example, 3 fields put the buttons
    ''' at Y = 126 and make the client height 171.
    ''' </summary>
    Private Sub FrmCardBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Arabic Then RightToLeft = Windows.Forms.RightToLeft.Yes : RightToLeftLayout = True
        For i As Integer = 0 To SFieldNames.Length - 1
            Dim L As New Label, T As New TextBox
            L.Text = SCaptions(i) & " :" : L.SetBounds(15, 20 + i * 32, 120, 20)
            T.Name = SFieldNames(i) : T.SetBounds(140, 17 + i * 32, 220, 23)
            Controls.Add(L) : Controls.Add(T) : Boxes.Add(T)
        Next
        Dim Y As Integer = 30 + SFieldNames.Length * 32
        CmdNew.SetBounds(15, Y, 100, 30) : CmdSave.SetBounds(140, Y, 100, 30) : CmdExit.SetBounds(260, Y, 100, 30)
        CmdNew.Text = IIf(Arabic, "جديد", "New") : CmdSave.Text = IIf(Arabic, "حفظ", "Save") : CmdExit.Text = IIf(Arabic, "إغلاق", "Close")
        Controls.AddRange(New Control() {CmdNew, CmdSave, CmdExit})
        ClientSize = New Size(380, Y + 45)
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog : MaximizeBox = False : MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        NumRec = T_NumRec
        Fill_Card()
    End Sub

    Private Sub Fill_Card()
        On Error Resume Next
        LName = ""
        ' Every box is reset first, numeric fields to "0" and others to "". If no row matches
        ' NumRec, the card shows these defaults under a New title.
        For Each T As TextBox In Boxes
            T.Text = IIf(Array.IndexOf(SNumbers, T.Name) >= 0, "0", "")
        Next
        Me.Text = SHeader & IIf(Arabic, " / جديد", " / New")
        Dim Row As DataTable = Read_Table("SELECT * FROM [" & STableName & "] WHERE [Number] = @P0", NumRec)
        If Row.Rows.Count > 0 Then
            For Each T As TextBox In Boxes
                ' With Resume Next, a column missing from the row leaves its box at the default.
                T.Text = Row.Rows(0)(T.Name).ToString
            Next
            LName = Boxes(0).Text
            Me.Text = SHeader & " / " & Format(Row.Rows(0)("LastDate"), R_Date)
        End If
        CmdSave.Enabled = New_Edit(NCard)
        CmdNew.Enabled = Users_CheckL(R_New)
    End Sub

    Private Sub S_Save()
        Ok = False
        ' The checks run before Add_Rec_Empty, so a refused save never creates an empty row.
        If Boxes(0).Text.Trim = "" Then
            MsgBox(IIf(Arabic, "أدخل ", "Type the ") & SCaptions(0) & " !", MsgBoxStyle.Exclamation, STitle)
            Boxes(0).Focus() : Exit Sub
        End If
        For Each F As String In SUnique
            Dim T As TextBox = Boxes(Array.IndexOf(SFieldNames, F))
            ' [Number] <> NumRec keeps the row from matching itself. With NumRec 0, every row is
            ' compared.
            If T.Text.Trim <> "" AndAlso Read_Table("SELECT [Number] FROM [" & STableName & "] WHERE [" & F & "] = @P0 AND [Number] <> @P1", T.Text.Trim, NumRec).Rows.Count > 0 Then
                MsgBox(IIf(Arabic, "القيمة المدخلة موجودة مسبقاً : ", "This value already exists : ") & T.Text, MsgBoxStyle.Exclamation, STitle)
                T.Focus() : Exit Sub
            End If
        Next
        If NumRec = 0 Then NumRec = Add_Rec_Empty(NCard, STableName)
        ' Parameters follow box order, then UserName, LastDate and Number. With 3 boxes,
        ' Values.Count is 6, so UserName is @P3, LastDate @P4 and Number @P5.
        Dim SQL As String = "", Values As New List(Of Object)
        For Each T As TextBox In Boxes
            SQL &= "[" & T.Name & "] = @P" & Values.Count & ", "
            ' Val turns 12abc into 12 and a blank box into 0. Text values are trimmed.
            If Array.IndexOf(SNumbers, T.Name) >= 0 Then Values.Add(Val(T.Text)) Else Values.Add(T.Text.Trim)
        Next
        Values.Add(Users_UserName) : Values.Add(Now.Date) : Values.Add(NumRec)
        Data_Execute("UPDATE [" & STableName & "] SET " & SQL & "[UserName] = @P" & Values.Count - 3 & ", [LastDate] = @P" & Values.Count - 2 & " WHERE [Number] = @P" & Values.Count - 1, Values.ToArray)
        ' A new row has LName empty, so nothing is renamed. Otherwise every row in each Renames
        ' column holding the old value gets the new one.
        If LName <> "" And LName <> Boxes(0).Text.Trim Then
            For Each U As String In Renames
                Dim P() As String = U.Split(".")
                Data_Execute("UPDATE [" & P(0) & "] SET [" & P(1) & "] = @P0 WHERE [" & P(1) & "] = @P1", Boxes(0).Text.Trim, LName)
            Next
        End If
        ' Updating LName stops a second save from renaming again.
        LName = Boxes(0).Text.Trim
        Is_Save(NCard) = True : Ok = True
    End Sub

    Private Sub CmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        Me.Cursor = Cursors.WaitCursor
        S_Save()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        ' Ok starts True, so with no prompt, or a No answer, the card clears. A Yes whose save is
        ' refused leaves Ok False and keeps the card.
        Ok = True
        If CmdSave.Enabled And Users_Check(0) Then
            Dim Msg As MsgBoxResult = MsgBox(LMessage(18), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, STitle)
            If Msg = MsgBoxResult.Cancel Then Exit Sub
            If Msg = MsgBoxResult.Yes Then S_Save()
        End If
        If Ok Then
            ' New_Edit is set before Fill_Card so that the blank card's Save button is enabled.
            New_Edit(NCard) = True : NumRec = 0
            Fill_Card() : Boxes(0).Focus()
        End If
    End Sub

    Private Sub CmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Me.Close()
    End Sub

End Class
