' Drives a customer-facing second screen with an idle slideshow, a running sale view and a paid
' view. Set_Size(0), called on Load, sets the welcome layout, reads the image folder into
' EachFileInMydirectory and starts Timer1 to rotate those images. Set_Size(1) switches to the sale
' layout and stops the timer. After that, Set_Item shows the current item and fills the list from
' the sale grid, and Set_Paid swaps in the payment and change. Each public method runs under On
' Error Resume Next, so a failing step is skipped and the rest still runs.
Imports SALES.Module1
Imports SALES.MdlConnection
Public Class Second_Screen
    Dim DS As New DataSet
    Dim EachFileInMydirectory() As String
    Dim Img As Integer = 0
    Public Sub Set_Item(ByVal Item As String, ByVal Price As String, ByVal DG As DataGridView, ByVal Net As String)
        On Error Resume Next
        Picx0.Visible = False
        Picx1.Visible = True
        ' Single quotes in the code are doubled so the value stays inside the SQL string literal.
        Read_To_DataSet("Select * From [Stock_A] Where [Code] = '" & Replace(Item, "'", "''") & "'", "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            UPrice.Text = Price
            SName.Text = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
            Load_Image(Users_Text04 & DS.Tables("Stock_A").Rows(0).Item("FileName").ToString)
        Else
            UPrice.Text = Price
            SName.Text = Item
        End If
        ' DS is reused on every call, so it is cleared here so this lookup's rows do not carry
        ' into the next one's Rows(0).
        DS.Clear()
        ListView1.Items.Clear()
        SolNet.Text = Users_ACC_T_Currency & " " & Net
        For i = 0 To DG.RowCount - 1
            ' Only grid rows with a value in column 2 are listed. Column 3 gives the name, column
            ' 8 the quantity, and column 12 the price shown to two decimals.
            If DG.Item(2, i).Value <> "" Then
                Dim Items As String = CStr(DG.Item(3, i).Value)
                Dim Qty As String = Val(DG.Item(8, i).Value)
                Price = Users_ACC_T_Currency & " " & Format(Val(DG.Item(12, i).Value), "0.00")
                Dim item1 As New ListViewItem(Items)
                item1.SubItems.Add(Qty)
                item1.SubItems.Add(Price)
                ListView1.Items.Add(item1)
            End If
        Next
    End Sub
    Public Sub Set_Paid(ByVal Payment As String, ByVal Change As String)
        On Error Resume Next
        Picx0.Visible = True
        Picx1.Visible = False
        ' Val gives 0 for non-numeric text, so blank, invalid or negative amounts all display as
        ' 0.00.
        If Val(Payment) > 0 Then
            SName.Text = Users_ACC_T_Currency & " " & Format(Val(Payment), "0.00")
        Else
            SName.Text = Users_ACC_T_Currency & " 0.00"
        End If
        If Val(Change) > 0 Then
            UPrice.Text = Users_ACC_T_ChangeText & " " & Users_ACC_T_Currency & " " & Format(Val(Change), "0.00")
        Else
            UPrice.Text = Users_ACC_T_ChangeText & " " & Users_ACC_T_Currency & " 0.00"
        End If
    End Sub
    Public Sub Load_Image(ByVal File As String)
        On Error Resume Next
        ' A missing or unreadable file is skipped by On Error Resume Next, leaving the previous
        ' picture in place.
        Me.Picx1.Load(File)
    End Sub
    Public Sub Set_Size(ByVal Type As Byte)
        On Error Resume Next
        Picx0.Visible = False
        Picx1.Visible = True
        SName.Width = Me.Width - 24
        UPrice.Width = Me.Width - 24
        If Type = 0 Then
            Picx1.Width = Me.Width - 24
            Img = 0
            Picx1.Height = Me.Height - 66 - 16 - 48 - 24
            EachFileInMydirectory = System.IO.Directory.GetFiles(Users_Text04)
            UPrice.Text = Users_Title1
            SName.Text = Users_ACC_T_WelcomeText
            SolNet.Visible = False
            ListView1.Visible = False
            Label14.Visible = False
            Timer1.Enabled = True
        ElseIf Type = 1 Then
            SolNet.Text = "0.00"
            Label14.Text = Users_ACC_T_AmountDueText
            Timer1.Enabled = False
            Label14.Visible = True
            SolNet.Visible = True
            ListView1.Visible = True
            ' The pictures become squares sized from the form height. For example, a height of 768
            ' gives 768 - 224 = 544 for both width and height.
            Picx0.Height = Me.Height - 66 - 50 - 48 - 60
            Picx1.Height = Me.Height - 66 - 50 - 48 - 60
            Picx0.Width = Picx0.Height
            Picx1.Width = Picx1.Height
            SolNet.Width = Picx1.Height
            SolNet.Top = Me.Height - 89
            Label14.Width = Picx1.Height
            Label14.Top = SolNet.Top + 58
            ListView1.Left = Picx1.Width + 24
            ListView1.Width = Me.Width - ListView1.Left - 12
            ListView1.Height = Me.Height - 66 - 16 - 48 - 24
            ' When xLang is 0 the first set of column headers is used, otherwise the English set.
            If xLang = 0 Then
                ListView1.Columns(0).Text = "إسم الصنف"
                ListView1.Columns(1).Text = "الكمية"
                ListView1.Columns(2).Text = "السعر الإفرادي"
            Else
                ListView1.Columns(0).Text = "Product Name"
                ListView1.Columns(1).Text = "Qty"
                ListView1.Columns(2).Text = "Unit Price"
            End If
            ListView1.Columns(0).Width = ListView1.Width - 150
        End If
    End Sub
    Private Sub Second_Screen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Set_Size(0)
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        On Error Resume Next
        If EachFileInMydirectory Is Nothing Then
            Picx1.Load(Application.StartupPath & "\back.jpg")
        Else
            ' Img runs from 1 to the file count and then wraps to 1, and the file at Img - 1 is
            ' loaded. With 3 files the ticks load indices 0, 1, 2, 0 and so on.
            If Img < EachFileInMydirectory.Length Then
                Img = Img + 1
            Else
                Img = 1
            End If
            ' From the first tick on, the image changes once every 60000 ms.
            Timer1.Interval = 60000
            Call Load_Image(EachFileInMydirectory(Img - 1))
        End If
    End Sub
End Class
