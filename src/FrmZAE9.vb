''' <summary>
''' A form for moving stock records from a source code (F_Code) to a destination code (T_Code). Each
''' code box looks itself up in Stock_A on every text change, showing the name and keeping its
''' Number; OK is enabled only while both Numbers are nonzero. On confirmation, CmdOk_Click rewrites
''' rows in Stock_D and Stock_G that carry the source code so they carry the destination's code,
''' Number, name and SGroup. F4 in either box opens a FrmALE6 picker whose chosen code is written
''' back into that box, which reruns the lookup.
''' </summary>
Public Class FrmZAE9
    ' Items
    Dim DS As New DataSet
    ''' <summary>
    ''' Destination row's SGroup, written into Stock_G on OK.
    ''' </summary>
    Dim SGroup As String = ""

    ''' <summary>
    ''' Number of the matched source and destination rows; 0 means no match, and OK needs both
    ''' nonzero.
    ''' </summary>
    Dim FNumCode, TNumCode As Integer
    Private Sub FrmZAE9_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TNumCode = 0

        F_Name.Text = ""
        FNumCode = 0

        T_Name.Text = ""
    End Sub
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        On Error GoTo UpdateFailed
        If MsgBox(LMessage(35), vbQuestion + vbYesNo, STitle) = vbYes Then
            Me.Cursor = Cursors.WaitCursor
            ' Both updates match on the source code, with single quotes doubled for the SQL
            ' literal; Stock_D is rewritten before Stock_G.
            Data_UpDate("Stock_D", "[CodeB] = '" & Replace(T_Code.Text, "'", "''") & "'", " Where [CodeB] = '" & Replace(F_Code.Text, "'", "''") & "'")
            ' The Stock_G row takes every identifying value from the destination row read in
            ' T_Code_TextChanged.
            Data_UpDate("Stock_G", "[NumCode] = " & TNumCode & ", [Code] = '" & Replace(T_Code.Text, "'", "''") & "', [Name] = '" & Replace(T_Name.Text, "'", "''") & "', [SGroup] = '" & Replace(SGroup, "'", "''") & "'", " Where [Code] = '" & Replace(F_Code.Text, "'", "''") & "'")
            Me.Cursor = Cursors.Default
            MessageBox.Show("The moving process was successful, Re-Order the arrangement", STitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End If
        Exit Sub
' An error in either update lands here: the cursor is reset, Err.Description is shown and the form
' stays open.
UpdateFailed:
        Me.Cursor = Cursors.Default
        MessageBox.Show(Err.Description, STitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub


    Private Sub F_Code_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F_Code.TextChanged
        On Error Resume Next
        If F_Code.Text <> "" Then
            read_To_Dataset("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(F_Code.Text, "'", "''") & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                F_Name.Text = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                ' Val of a blank or non-numeric Number gives 0, which disables OK just like a
                ' missing row.
                FNumCode = Val(DS.Tables("Stock_A").Rows(0)("Number").ToString)
                ' Example: source Number 5 with no destination match gives 5 <> 0 And 0 <> 0 =
                ' False, so OK stays disabled.
                CmdOk.Enabled = (FNumCode <> 0 And TNumCode <> 0)
            Else
                F_Name.Text = ""
                FNumCode = 0
                CmdOk.Enabled = False
            End If
            ' Both lookups share the Stock_A table in DS, so it is emptied after each read.
            DS.Tables("Stock_A").Clear()
        Else
            F_Name.Text = ""
            FNumCode = 0
            CmdOk.Enabled = False
        End If
    End Sub

    Private Sub T_Code_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T_Code.TextChanged
        On Error Resume Next
        If T_Code.Text <> "" Then
            read_To_Dataset("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(T_Code.Text, "'", "''") & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                T_Name.Text = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                TNumCode = Val(DS.Tables("Stock_A").Rows(0)("Number").ToString)
                ' SGroup is only replaced on a match; on a miss TNumCode is 0, so OK cannot use
                ' the old value.
                SGroup = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                CmdOk.Enabled = (FNumCode <> 0 And TNumCode <> 0)
            Else
                T_Name.Text = ""
                TNumCode = 0
                CmdOk.Enabled = False
            End If
            DS.Tables("Stock_A").Clear()
        Else
            T_Name.Text = ""
            TNumCode = 0
            CmdOk.Enabled = False
        End If
    End Sub

    Private Sub F_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles F_Code.KeyDown
        On Error Resume Next
        ' The picker opens only when Users_CheckL(11) is True; the shared tCode and tName are set
        ' from this box first.
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim X As New FrmALE6
            Dim N As Integer
            tCode = F_Code.Text
            tName = F_Name.Text
            N = X.ShowDialog(Me)
            If N = Windows.Forms.DialogResult.OK Or N = Windows.Forms.DialogResult.Yes Then
                ' Column 1 of the picker's current row becomes the code; setting Text fires
                ' F_Code_TextChanged.
                F_Code.Text = X.DG.Item(1, X.DG.CurrentRow.Index).Value
            End If
            X.Dispose()
        End If
    End Sub

    Private Sub T_Code_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T_Code.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_CheckL(11) Then
            Dim X As New FrmALE6
            Dim N As Integer
            tCode = T_Code.Text
            tName = T_Name.Text
            N = X.ShowDialog(Me)
            If N = Windows.Forms.DialogResult.OK Or N = Windows.Forms.DialogResult.Yes Then
                ' Same as the source picker, filling T_Code and so rerunning T_Code_TextChanged.
                T_Code.Text = X.DG.Item(1, X.DG.CurrentRow.Index).Value
            End If
            X.Dispose()
        End If
    End Sub
End Class
