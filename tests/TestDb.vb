<Assembly: ForgetAnswers>
''' <summary>
''' What the tests share: a fresh MariaDB database made by the program itself (Create_Database) on
''' the server that DataBase.Mdb names, with Admin signed in, and answers for the program's modal
''' message and input boxes.
''' </summary>
Public Module TestDb

    ''' <summary>Drops database Name if it is there, creates it through the program and signs Admin in.</summary>
    Public Sub NewDatabase(ByVal Name As String)
        GetConnection()
        Using Con As New MySqlConnection(SrvrConnectionString), Com As New MySqlCommand("DROP DATABASE IF EXISTS `" & Name & "`", Con)
            Con.Open() : Com.ExecuteNonQuery()
        End Using
        Create_Database(Name)
        Assert.True(PassGo)
        Assert.True(Users_Login("Admin", ""))
    End Sub

    ''' <summary>The value of the first column of the first row of SQL on the open database.</summary>
    Public Function Scalar(ByVal SQL As String) As Object
        Dim DSet As New DataSet
        Read_To_DataSet(SQL, "Scalar", DSet)
        If DSet.Tables("Scalar").Rows.Count = 0 Then Return Nothing
        Return DSet.Tables("Scalar").Rows(0)(0)
    End Function

    ''' <summary>
    ''' Answers the next modal boxes the program shows, in order: each answer is typed into the
    ''' box's text field when it has one (InputBox, a list to type a name into) and then the box's
    ''' button with that text, or else its first button, is pressed. Call before the action that
    ''' shows them. A message box that comes when no answer is left is closed by its first button,
    ''' and its text is kept in Unexpected, so that no test waits on it.
    ''' </summary>
    Public Sub Answer(ParamArray Answers() As String)
        Pending = New Queue(Of String)(Answers)
        Unexpected = ""
        If Watcher Is Nothing Then
            Watcher = New Timer With {.Interval = 200}
            AddHandler Watcher.Tick, AddressOf Watch
            Watcher.Start()
        End If
    End Sub

    Public Unexpected As String = ""

    ''' <summary>
    ''' Does Act with table Table renamed for the moment, so that what the program reads or writes
    ''' there fails, and returns the text of the message boxes it showed.
    ''' </summary>
    Public Function WithoutTable(ByVal Table As String, ByVal Act As Action) As String
        Data_Execute("RENAME TABLE [" & Table & "] TO [" & Table & "_x]")
        Try
            Answer() : Act()
        Finally
            Data_Execute("RENAME TABLE [" & Table & "_x] TO [" & Table & "]")
        End Try
        Return Unexpected
    End Function
    Private Pending As New Queue(Of String)
    Private Watcher As Timer

    Private Sub Watch(ByVal sender As Object, ByVal e As EventArgs)
        ' The newest modal form is the one waiting for an answer; an older one may be left by another test.
        For I As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            Dim F As Form = Application.OpenForms(I)
            If Not F.Modal OrElse Not F.Visible Then Continue For
            If Pending.Count = 0 AndAlso Not F.GetType().FullName.Contains("MessageBox") Then Continue For
            Dim Buttons As New List(Of Button)
            Dim Boxes As New List(Of Control)
            Collect(F, Buttons, Boxes)
            Dim Text As String = ""
            If Pending.Count > 0 Then
                Text = Pending.Dequeue()
            Else
                For Each C As Control In F.Controls : Unexpected &= C.Text & " " : Next
                Unexpected &= F.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(F)
            End If
            If Boxes.Count > 0 AndAlso Text <> "" AndAlso Not Buttons.Exists(Function(B) B.Text.Replace("&", "") = Text) Then Boxes(0).Text = Text
            Dim Chosen As Button = Buttons.Find(Function(B) B.Text.Replace("&", "") = Text)
            If Chosen Is Nothing AndAlso Buttons.Count > 0 Then Chosen = Buttons(0)
            If Chosen IsNot Nothing Then Chosen.PerformClick() Else F.Close()
            Exit Sub
        Next
    End Sub

    Private Sub Collect(ByVal Parent As Control, ByVal Buttons As List(Of Button), ByVal Boxes As List(Of Control))
        For Each C As Control In Parent.Controls
            If TypeOf C Is Button Then Buttons.Add(C)
            If (TypeOf C Is TextBox OrElse (TypeOf C Is ComboBox AndAlso CType(C, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList)) AndAlso C.Visible Then Boxes.Add(C)
            Collect(C, Buttons, Boxes)
        Next
    End Sub

End Module

''' <summary>Drops the answers a test left unused, so that they can't press another test's buttons.</summary>
Public Class ForgetAnswers
    Inherits Xunit.Sdk.BeforeAfterTestAttribute

    Public Overrides Sub After(ByVal methodUnderTest As MethodInfo)
        Answer()
    End Sub

End Class
