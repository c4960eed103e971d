
''' <summary>
''' The Jet (Access) stand-in as the program's jobs meet it: dates its forms give a Recordset as
''' text, the path FrmCServer upper-cases, and the yes/no columns of the program's own Access copy
''' (File > F6) that the import (File > F7) filters on.
''' </summary>
Public Class JetTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Public Sub New()
        Answer()
    End Sub

    ' The import settings go back to the server; the forms are disposed while the display is there,
    ' and the menus' default instances with them, so that no option chosen here is left for another test.
    Public Sub Dispose() Implements IDisposable.Dispose
        Point(1, "") : Point(2, "") : xLang = 0
        With SALES.My.MyProject.Forms : .FrmImpA2 = Nothing : .FrmImpE2 = Nothing : .FrmCServer = Nothing : .FrmMain = Nothing : End With
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList : F.Dispose() : Next
        GC.Collect() : GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>Runs FrmMain's handler of menu Name, as its click does.</summary>
    Private Shared Sub Menu(ByVal Name As String)
        Dim Main As FrmMain = SALES.My.MyProject.Forms.FrmMain
        If Not Main.Visible Then Main.Show()
        Main.GetType().GetMethod(Name & "_Click", Flags).Invoke(Main, New Object() {Nothing, Nothing})
    End Sub

    ''' <summary>
    ''' Runs each act in turn on the next modal form that opens (message boxes are left to TestDb's
    ''' watcher), once that form's loop waits for input, and then closes the form if the act left it
    ''' open. Idle, unlike a timer, is not raised inside the DoEvents that a form calls while it
    ''' loads, so an act never sees a half-filled form.
    ''' </summary>
    Friend Shared Sub OnForms(ParamArray Acts() As Action(Of Form))
        Dim Q As New Queue(Of Action(Of Form))(Acts), Done As New List(Of Form), Check As EventHandler = Nothing
        Check = Sub()
                    Dim F As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(X) X.Modal AndAlso X.Visible AndAlso Not Done.Contains(X) AndAlso Not X.GetType.Name.Contains("MessageBox"))
                    If F Is Nothing Then Return
                    Dim Act As Action(Of Form) = Q.Dequeue()
                    Done.Add(F) : If Q.Count = 0 Then RemoveHandler Application.Idle, Check
                    Act(F)
                    If F.Visible Then F.Close()
                End Sub
        AddHandler Application.Idle, Check
    End Sub

    ''' <summary>A file dialog's answer: File typed as the name, then Save or Open.</summary>
    Private Shared Function Choose(ByVal File As String) As Action(Of Form)
        Return Sub(D)
                   All(D).OfType(Of ComboBox).First(Function(C) C.Visible AndAlso C.DropDownStyle = ComboBoxStyle.DropDown).Text = File
                   All(D).OfType(Of Button).First(Function(B) B.Visible AndAlso (B.Text = "Save" Or B.Text = "Open")).PerformClick()
               End Sub
    End Function

    Private Shared Function All(ByVal C As Control) As IEnumerable(Of Control)
        Return C.Controls.Cast(Of Control).SelectMany(Function(X) All(X).Prepend(X))
    End Function

    ''' <summary>File > F6 of the open database into File, a lower-case name in a lower-case folder.</summary>
    Private Shared Function Copy(ByVal Name As String) As String
        Dim File As String = IO.Path.Combine(IO.Path.GetTempPath(), "i12_jet", Name)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(File)) : IO.File.Delete(File)
        OnForms(Choose(File))
        Menu("MenuF6")
        Return File
    End Function

    ''' <summary>Points row Lang of File > F7's settings (DataBase.Mdb) at the Access file File, or at the server when File is "".</summary>
    Private Shared Sub Point(ByVal Lang As Integer, ByVal File As String)
        Using Con As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\DataBase.Mdb"), C As New OleDbCommand("UPDATE [ConnectionImport] SET [SType] = ?, [ServerName] = ? WHERE [Lang] = ?", Con)
            Con.Open()
            C.Parameters.AddWithValue("@T", If(File = "", 2, 1)) : C.Parameters.AddWithValue("@N", File) : C.Parameters.AddWithValue("@L", Lang)
            C.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Dates come to the statements' Recordsets as text in the regional (day-first) order: B1 in Arabic, B44 in English.</summary>
    <Fact>
    Public Sub Statements_ShowTheDatesEntered()
        NewDatabase("i12_dates")
        Users_Check(10) = True
        Dim Day As New Date(2026, 12, 5)
        Data_Execute("UPDATE [ACC_A] SET [Code] = 'C1', [Name] = 'Ali', [Mos] = 1, [Money] = 'Dinar' WHERE [Number] = @P0", Add_Rec_Empty(10, "ACC_A"))
        Data_Insert("ACC_D", "[Number], [NumB], [NumInv], [Code], [NoInv], [NoInvE], [SSend], [SP], [Money]", "7, 7, 31, 1, 'سند قبض', 'Receipt', 'مرحل', False, 'Dinar'")
        Data_Execute("INSERT INTO [ACC_E] ([Number], [Num], [Code], [Date], [Maden], [Daen], [Money], [NumDoc]) VALUES (7, 1, 'C1', @P0, 50, 0, 'Dinar', 0)", Day)
        Dim B1 As New FrmBAA1
        B1.Show()
        Answer("إلغاء")
        B1.P05.PerformClick()
        Using A As New OleDbDataAdapter("SELECT [Date] FROM [FrmAN2]", ReportCon), Staged As New DataTable
            A.Fill(Staged)
            Assert.Equal(Day, CDate(Staged.Rows(0)(0)))
        End Using
        B1.Close()
        xLang = 1
        Dim Item As Integer = Add_Rec_Empty(1, "Stock_A"), Doc As Integer = Add_Rec_Empty(5, "Stock_F")
        Data_UpDate("Stock_A", "[Code] = 'I1', [NameA] = 'Pen', [NameE] = 'Pen', [NoPec] = 'مخزنية'", " Where [Number] = " & Item)
        Data_Execute("UPDATE [Stock_F] SET [Date] = @P0, [NumInv] = '1', [CodeInv] = 0, [NoInv] = 'مبيعات', [NoInvE] = 'Sales', [SSend] = 'مرحل', [Pay] = 'صالحة', [PayE] = 'Valid', [Money] = 'Dinar', [SolM] = 1 WHERE [Number] = @P1", Day, Doc)
        Data_Execute("INSERT INTO [Stock_G] ([Number], [Num], [Stock], [NumCode], [Code], [Name], [Date1], [Date2], [Qty], [UPrice], [Total]) VALUES (@P0, 1, 'ST1', @P1, 'I1', 'Pen', @P2, @P2, 2, 5, 10)", Doc, Item, Day)
        SALES.My.MyProject.Forms.FrmMain.Show() : xLang = 1
        Menu("MenuB44")
        Dim B44 As FrmBAE44 = Application.OpenForms.OfType(Of FrmBAE44).Single
        B44.BCode.Text = "I1"
        B44.CmdOk.PerformClick()
        Dim Statement As DataGridView = B44.OwnedForms(0).Controls.Find("DG", True)(0)
        Assert.Equal("05/12/2026", Statement("Date", 0).FormattedValue)
        B44.OwnedForms(0).Close() : B44.Close()
    End Sub

    ''' <summary>Customers come from the program's own Access copy: its yes/no columns match the import's [Tools] = False.</summary>
    <Fact>
    Public Sub ImportCustomers_FromTheProgramsAccessCopy()
        NewDatabase("i12_src")
        Data_Execute("UPDATE [ACC_A] SET [Code] = 'C1', [Name] = 'Ann', [Mos] = 1 WHERE [Number] = @P0", Add_Rec_Empty(10, "ACC_A"))
        Data_Execute("UPDATE [Stock_V] SET [Code] = '1', [Name] = 'Main', [Note] = @P1 WHERE [Number] = @P0", Add_Rec_Empty(17, "Stock_V"), "Ali's")
        Point(1, Copy("i12_src.mdb"))
        NewDatabase("i12_dst")
        OnForms(Sub(F)
                    CType(F, FrmImpA2).RadioButton4.Checked = True
                    CType(F, FrmImpA2).CmdOk.PerformClick()
                End Sub)
        Menu("MenuF7")
        Assert.Equal("Ann", Scalar("SELECT [Name] FROM [ACC_A] WHERE [Code] = 'C1'"))
        Assert.Equal("Ali's", Scalar("SELECT [Note] FROM [Stock_V] WHERE [Name] = 'Main'"))
    End Sub

    ''' <summary>A receipt whose line can't be written here stops the import with the error, and stays unmarked in the copy to come again.</summary>
    <Fact>
    Public Sub ImportReceipt_ThatFailsHere_StaysUnmarkedInTheCopy()
        NewDatabase("i12_rsrc")
        Dim D As Integer = Add_Rec_Empty(12, "ACC_D")
        Data_Execute("UPDATE [ACC_D] SET [Code] = 2, [NumRec] = '1', [NoInv] = 'سند قبض' WHERE [Number] = @P0", D)
        Data_Execute("INSERT INTO [ACC_E] ([Number], [Num], [Code], [Date], [Maden], [Daen], [Money], [NumDoc]) VALUES (@P0, 1, 'C1', @P1, 0, 20, '', 0)", D, Now.Date)
        Dim File As String = Copy("i12_rsrc.mdb")
        Point(1, File)
        NewDatabase("i12_rdst")
        OnForms(Sub(F)
                    CType(F, FrmImpA2).RadioButton4.Checked = True
                    CType(F, FrmImpA2).CmdOk.PerformClick()
                End Sub)
        Dim Boxes As String = WithoutTable("ACC_E", Sub() Menu("MenuF7"))
        Assert.Contains("acc_e", Boxes.ToLower)
        Assert.DoesNotContain("تمت عملية الإستيراد بنجاح", Boxes)
        Using Con As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & File), C As New OleDbCommand("SELECT [Audit] FROM [ACC_D]", Con)
            Con.Open()
            Assert.False(CBool(C.ExecuteScalar()))
        End Using
    End Sub

    ''' <summary>Items come, in English, from an Access file chosen in FrmCServer, which upper-cases its path.</summary>
    <Fact>
    Public Sub ImportItems_FromAFileChosenInTheServerDialog_InEnglish()
        NewDatabase("i12_items")
        Data_UpDate("Stock_A", "[Code] = 'I1', [NameA] = 'Tea'", " Where [Number] = " & Add_Rec_Empty(1, "Stock_A"))
        Dim File As String = Copy("i12_items.mdb")
        NewDatabase("i12_items2")
        xLang = 1
        OnForms(Sub(F)
                    CType(F, FrmImpE2).CmdServer.PerformClick()
                    CType(F, FrmImpE2).CmdOk.PerformClick()
                End Sub,
                Sub(S)
                    CType(S, FrmCServer).Option2.Checked = True
                    CType(S, FrmCServer).CmdEdit.PerformClick()
                    CType(S, FrmCServer).OK_Button.PerformClick()
                End Sub,
                Choose(File))
        Menu("MenuF7")
        Assert.Equal("Tea", Scalar("SELECT [NameA] FROM [Stock_A] WHERE [Code] = 'I1'"))
    End Sub

End Class
