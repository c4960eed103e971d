''' <summary>
''' Phone book (menu Z4): the rows of table Phones in a grid, edited in place, found by name or
''' phone, saved (a row needs a first or last name), deleted and printed.
''' </summary>
Public Class FrmZAA4
    ''' <summary>True in FrmZAE4: English texts.</summary>
    Protected English As Boolean = False
    Dim DS As New DataSet
    Dim Fields() As String = {"Code", "FirstName", "LastName", "Phone1", "Phone2", "Phone3", "Fax", "EMail", "Addr1", "Job", "Note"}

    ''' <summary>
    ''' IIf evaluates both texts and returns En once FrmZAE4's constructor has set English.
    ''' </summary>
    Private Function T(ByVal Ar As String, ByVal En As String) As String
        Return IIf(English, En, Ar)
    End Function

    Private Sub Flex_Ref()
        ' Each of the five marks gets SName.Text wrapped in %. An empty search gives %%, which
        ' matches any non-null value. Number is read but has no grid column; it stays in the
        ' DataRow each grid row keeps in Tag.
        Read_To_DataSet_P("SELECT [Number], [" & Join(Fields, "], [") & "] FROM [Phones] Where [FirstName] Like @P0 Or [LastName] Like @P1 Or [Phone1] Like @P2 Or [Phone2] Like @P3 Or [Phone3] Like @P4 Order By [FirstName], [LastName]", "Phones", DS, "%" & SName.Text & "%", "%" & SName.Text & "%", "%" & SName.Text & "%", "%" & SName.Text & "%", "%" & SName.Text & "%")
        ' Loaded rows become Unchanged, so only Grid_To_Table's edits give rows an Added, Modified
        ' or Deleted state.
        DS.Tables("Phones").AcceptChanges()
        ' The leading empty caption makes Captions(I + 1) pair with Fields(I), e.g. Fields(0)
        ' "Code" with "Code".
        Dim Captions() As String = IIf(English, New String() {"", "Code", "First Name", "Last Name", "Phone 1", "Phone 2", "Mobile", "Fax", "E-Mail", "Address", "Job", "Notes"}, New String() {"", "الرمز", "الإسم", "الكنية", "هاتف 1", "هاتف 2", "جوال", "فاكس", "البريد الإلكتروني", "العنوان", "العمل", "ملاحظات"})
        ' Columns are built once; later refreshes only refill the rows.
        If DG.ColumnCount = 0 Then
            For I As Integer = 0 To Fields.Length - 1
                DG.Columns.Add(Fields(I), Captions(I + 1))
            Next
        End If
        Table_To_Grid(DG, DS.Tables("Phones"))
    End Sub

    ''' <summary>Writes the added, changed and deleted rows; False (nothing written) when a row has no name.</summary>
    Private Function S_Save() As Boolean
        Dim Table As DataTable = DS.Tables("Phones")
        Grid_To_Table(DG, Table)
        For Each R As DataRow In Table.Rows
            ' Deleted rows are skipped because their fields can't be read. A first name "" and a
            ' last name " " trim to "", which stops the save before anything is written.
            If R.RowState <> DataRowState.Deleted AndAlso Trim(R("FirstName").ToString & R("LastName").ToString) = "" Then
                MsgBox(T("أدخل الإسم أولاً", "Enter the name first"), MsgBoxStyle.Exclamation, STitle)
                Return False
            End If
        Next
        Open_Net()
        Dim Marks As String = ""
        ' The loop runs to Fields.Length + 1: eleven fields plus UserName and LastDate give marks
        ' @P0 to @P12.
        For I As Integer = 0 To Fields.Length + 1
            Marks &= IIf(I = 0, "", ", ") & "@P" & I
        Next
        For Each R As DataRow In Table.Rows
            If R.RowState = DataRowState.Deleted Then
                ' A deleted row's current values can't be read, so Number comes from its Original
                ' version.
                Data_Execute("DELETE FROM [Phones] Where [Number] = @P0", R("Number", DataRowVersion.Original))
                Continue For
            End If
            Dim Values As New List(Of Object)
            For Each F As String In Fields
                ' A DBNull field is stored as "".
                Values.Add(R(F).ToString)
            Next
            Values.Add(Users_UserName) : Values.Add(Now.Date)
            If R.RowState = DataRowState.Added Then
                Data_Execute("INSERT INTO [Phones] ([" & Join(Fields, "], [") & "], [UserName], [LastDate]) VALUES (" & Marks & ")", Values.ToArray)
            ElseIf R.RowState = DataRowState.Modified Then
                Dim SetList As String = ""
                For I As Integer = 0 To Fields.Length - 1
                    SetList &= "[" & Fields(I) & "] = @P" & I & ", "
                Next
                Values.Add(R("Number"))
                ' With eleven fields, SET uses @P0 to @P10, UserName @P11 and LastDate @P12, and
                ' the Number added last is @P13 in Where.
                Data_Execute("UPDATE [Phones] SET " & SetList & "[UserName] = @P" & Fields.Length & ", [LastDate] = @P" & Fields.Length + 1 & " Where [Number] = @P" & Fields.Length + 2, Values.ToArray)
            End If
        Next
        Close_Net()
        ' Reloading replaces the table's rows and the grid, so the row states written above start
        ' over.
        Flex_Ref()
        Return True
    End Function

    Private Sub FrmZAA4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = T("دليل الهاتف", "Telephone Book")
        P01.Text = T("إغلاق", "Close") : P02.Text = T("حفظ", "Save") : P03.Text = T("حذف", "Delete")
        P06.Text = T("طباعة", "Print") : Label1.Text = T("بحث :", "Find :")
        Flex_Ref()
    End Sub

    Private Sub FrmZAA4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
        If e.KeyCode = Keys.F10 Then S_Save()
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        If e.KeyCode = Keys.Enter Then Flex_Ref()
    End Sub

    Private Sub P01_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P02_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P02.Click
        S_Save()
    End Sub

    Private Sub P03_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P03.Click
        If DG.SelectedRows.Count = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) <> MsgBoxResult.Yes Then Exit Sub
        For Each K As DataGridViewRow In DG.SelectedRows
            ' The new-row placeholder is skipped. Removed rows lose their grid row, so
            ' Grid_To_Table deletes their DataRow and S_Save writes the deletion at once.
            If Not K.IsNewRow Then DG.Rows.Remove(K)
        Next
        S_Save()
    End Sub

    Private Sub P06_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P06.Click
        ' The grid prints under Header, here the form title between asterisks, with no footer.
        Header = "* " & Me.Text & " *" : Footer = ""
        If English Then ClassPrinterE.Print_DataGridView(DG) Else ClassPrinterA.Print_DataGridView(DG)
    End Sub
End Class
