' Menu and toolbar click handlers for the main form, each opening one child form. Most handlers
' choose between a pair of form classes by xLang. A value of 0 picks the first class of the pair,
' where invoice labels are Arabic text, and any other value picks the second, where they are
' English. Handlers that create a New form read Users_Check(10) to open it either modelessly with
' Show(Me) or modally with ShowDialog(Me). Invoice handlers also write the shared fields T_NumRec,
' tNoInv, New_Edit and tTPay before the form opens, and a permission check picks between two form
' classes.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.ComponentModel

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens FrmBAA61 when xLang is 0, otherwise FrmBAE61. A new instance is built on every click.
    ''' With Users_Check(10) True, several copies can be open at once, each owned by FrmMain. With
    ''' it False, ShowDialog blocks this handler and input to FrmMain until the copy closes. The
    ''' same shape repeats in every handler below that uses New.
    ''' </summary>
    Private Sub MenuB61_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuB61.Click
        If (xLang = 0) Then
            Dim FrmNABody As New FrmBAA61
            If Users_Check(10) = True Then
                ' Show returns at once. Because Me is passed as owner, the form stays above
                ' FrmMain and is minimized and closed along with it.
                FrmNABody.Show(Me)
            Else
                ' ShowDialog does not return until the form is closed, so the handler finishes
                ' only after the user is done with it.
                FrmNABody.ShowDialog(Me)
            End If
        Else
            Dim FrmNEBody As New FrmBAE61
            If Users_Check(10) = True Then
                FrmNEBody.Show(Me)
            Else
                FrmNEBody.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same shape as MenuB61 with FrmBAA62 and FrmBAE62. Only the two class names differ.
    ''' </summary>
    Private Sub MenuB62_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuB62.Click
        If (xLang = 0) Then
            Dim FrmNABody As New FrmBAA62
            If Users_Check(10) = True Then
                FrmNABody.Show(Me)
            Else
                FrmNABody.ShowDialog(Me)
            End If
        Else
            Dim FrmNEBody As New FrmBAE62
            If Users_Check(10) = True Then
                FrmNEBody.Show(Me)
            Else
                FrmNEBody.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same shape as MenuB61 with FrmBAA63 and FrmBAE63.
    ''' </summary>
    Private Sub MenuB63_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuB63.Click
        If (xLang = 0) Then
            Dim FrmNABody As New FrmBAA63
            If Users_Check(10) = True Then
                FrmNABody.Show(Me)
            Else
                FrmNABody.ShowDialog(Me)
            End If
        Else
            Dim FrmNEBody As New FrmBAE63
            If Users_Check(10) = True Then
                FrmNEBody.Show(Me)
            Else
                FrmNEBody.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same shape as MenuB61 with FrmBAA64 and FrmBAE64.
    ''' </summary>
    Private Sub MenuB64_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuB64.Click
        If (xLang = 0) Then
            Dim FrmNABody As New FrmBAA64
            If Users_Check(10) = True Then
                FrmNABody.Show(Me)
            Else
                FrmNABody.ShowDialog(Me)
            End If
        Else
            Dim FrmNEBody As New FrmBAE64
            If Users_Check(10) = True Then
                FrmNEBody.Show(Me)
            Else
                FrmNEBody.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same shape as MenuB61 with FrmBAA65 and FrmBAE65.
    ''' </summary>
    Private Sub MenuB65_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuB65.Click
        If (xLang = 0) Then
            Dim FrmNABody As New FrmBAA65
            If Users_Check(10) = True Then
                FrmNABody.Show(Me)
            Else
                FrmNABody.ShowDialog(Me)
            End If
        Else
            Dim FrmNEBody As New FrmBAE65
            If Users_Check(10) = True Then
                FrmNEBody.Show(Me)
            Else
                FrmNEBody.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same shape as MenuB61 with FrmBAA66 and FrmBAE66.
    ''' </summary>
    Private Sub MenuB66_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuB66.Click
        If (xLang = 0) Then
            Dim FrmNABody As New FrmBAA66
            If Users_Check(10) = True Then
                FrmNABody.Show(Me)
            Else
                FrmNABody.ShowDialog(Me)
            End If
        Else
            Dim FrmNEBody As New FrmBAE66
            If Users_Check(10) = True Then
                FrmNEBody.Show(Me)
            Else
                FrmNEBody.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same shape as MenuB61 with FrmBAA7 and FrmBAE7. The local names FrmNAType and FrmNEType
    ''' change nothing in the behaviour.
    ''' </summary>
    Private Sub MenuB7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuB7.Click
        If (xLang = 0) Then
            Dim FrmNAType As New FrmBAA7
            If Users_Check(10) = True Then
                FrmNAType.Show(Me)
            Else
                FrmNAType.ShowDialog(Me)
            End If
        Else
            Dim FrmNEType As New FrmBAE7
            If Users_Check(10) = True Then
                FrmNEType.Show(Me)
            Else
                FrmNEType.ShowDialog(Me)
            End If
        End If
    End Sub

#Region "Customers"

    ''' <summary>
    ''' Unlike the handlers above, no New instance is made here, so every click shows the same
    ''' FrmCNA1 or FrmCNE1 object. It always opens modally, whatever Users_Check(10) holds.
    ''' </summary>
    Private Sub MenuC1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuC1.Click
        If (xLang = 0) Then
            FrmCNA1.ShowDialog(Me)
        Else
            FrmCNE1.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Shows FrmCNA2 or FrmCNE2 modally, then runs Majeda and UnMajeda.
    ''' </summary>
    Private Sub MenuC2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuC2.Click
        If (xLang = 0) Then
            FrmCNA2.ShowDialog(Me)
        Else
            FrmCNE2.ShowDialog(Me)
        End If
        ' Because ShowDialog blocks, Majeda runs only after the dialog has closed. UnMajeda always
        ' follows it, whatever the dialog returned, since the result is never checked.
        Majeda()
        UnMajeda()
    End Sub

    ''' <summary>
    ''' Like MenuC1: one reused FrmCAA4 or FrmCAE4 object, always modal.
    ''' </summary>
    Private Sub MenuC4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuC4.Click
        If (xLang = 0) Then
            FrmCAA4.ShowDialog(Me)
        Else
            FrmCAE4.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Like MenuC1: one reused FrmCAA5 or FrmCAE5 object, always modal.
    ''' </summary>
    Private Sub MenuC5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuC5.Click
        If (xLang = 0) Then
            FrmCAA5.ShowDialog(Me)
        Else
            FrmCAE5.ShowDialog(Me)
        End If
    End Sub

#End Region
#Region "Invoices"

    ''' <summary>
    ''' Handles both the menu item and the ToolI11 toolbar button. T_NumRec and tNoInv are set
    ''' before the permission branch, so both possible forms open with them. Users_CheckL(69) True
    ''' opens FrmSAA11 or FrmSAE11. False opens FrmSNA11 or FrmSNE11, after Users_CheckL(63) is
    ''' copied into New_Edit(9). Example: with xLang 1 and check 69 False, tNoInv becomes "Sales",
    ''' New_Edit(9) takes check 63's result, and FrmSNE11 opens.
    ''' </summary>
    Private Sub MenuI11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuI11.Click, ToolI11.Click
        If (xLang = 0) Then
            T_NumRec = 0

            ' The label depends only on the language branch. This Arabic text and "Sales" in the
            ' other branch go into the same field.
            tNoInv = "مبيعات"

            If Users_CheckL(69) = True Then
                Dim FrmNArcat As New FrmSAA11
                If Users_Check(10) = True Then
                    FrmNArcat.Show(Me)
                Else
                    FrmNArcat.ShowDialog(Me)
                End If
            Else
                Dim FrmNAItem As New FrmSNA11
                ' Written before the form is shown, so code the form runs as it opens already sees
                ' this slot. The FrmSAA11 path leaves New_Edit(9) unchanged.
                New_Edit(9) = Users_CheckL(63)
                If Users_Check(10) = True Then
                    FrmNAItem.Show(Me)
                Else
                    FrmNAItem.ShowDialog(Me)
                End If
            End If
        Else

            T_NumRec = 0
            tNoInv = "Sales"

            If Users_CheckL(69) = True Then
                Dim FrmNAType As New FrmSAE11
                If Users_Check(10) = True Then
                    FrmNAType.Show(Me)
                Else
                    FrmNAType.ShowDialog(Me)
                End If
            Else
                Dim FrmNEItem As New FrmSNE11
                New_Edit(9) = Users_CheckL(63)
                If Users_Check(10) = True Then
                    FrmNEItem.Show(Me)
                Else
                    FrmNEItem.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as MenuI11 and uses the same checks 69 and 63. It writes New_Edit(10) instead of slot
    ''' 9, and tNoInv gets "Returned Sales" or the Arabic label.
    ''' </summary>
    Private Sub MenuI12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuI12.Click, ToolI12.Click
        If (xLang = 0) Then
            T_NumRec = 0
            tNoInv = "مر.مبيعات"

            If Users_CheckL(69) = True Then
                Dim FrmNArcat As New FrmSAA12
                If Users_Check(10) = True Then
                    FrmNArcat.Show(Me)
                Else
                    FrmNArcat.ShowDialog(Me)
                End If
            Else
                Dim FrmNAItem As New FrmSNA12
                ' Slot 10 is this handler's own, so opening MenuI11 afterwards does not overwrite
                ' it.
                New_Edit(10) = Users_CheckL(63)
                If Users_Check(10) = True Then
                    FrmNAItem.Show(Me)
                Else
                    FrmNAItem.ShowDialog(Me)
                End If
            End If
        Else

            T_NumRec = 0
            tNoInv = "Returned Sales"

            If Users_CheckL(69) = True Then
                Dim FrmNAType As New FrmSAE12
                If Users_Check(10) = True Then
                    FrmNAType.Show(Me)
                Else
                    FrmNAType.ShowDialog(Me)
                End If
            Else
                Dim FrmNEItem As New FrmSNE12
                New_Edit(10) = Users_CheckL(63)
                If Users_Check(10) = True Then
                    FrmNEItem.Show(Me)
                Else
                    FrmNEItem.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern with the check pair 79 and 73. Check 79 chooses FrmSAA13/FrmSAE13 over
    ''' FrmSNA13/FrmSNE13, and check 73 fills New_Edit(11).
    ''' </summary>
    Private Sub MenuI13_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuI13.Click, ToolI13.Click
        If (xLang = 0) Then
            T_NumRec = 0
            tNoInv = "إخراج"

            If Users_CheckL(79) = True Then
                Dim FrmNArcat As New FrmSAA13
                If Users_Check(10) = True Then
                    FrmNArcat.Show(Me)
                Else
                    FrmNArcat.ShowDialog(Me)
                End If
            Else
                Dim FrmNAItem As New FrmSNA13
                New_Edit(11) = Users_CheckL(73)
                If Users_Check(10) = True Then
                    FrmNAItem.Show(Me)
                Else
                    FrmNAItem.ShowDialog(Me)
                End If
            End If
        Else

            T_NumRec = 0
            tNoInv = "Products Out"

            If Users_CheckL(79) = True Then
                Dim FrmNAType As New FrmSAE13
                If Users_Check(10) = True Then
                    FrmNAType.Show(Me)
                Else
                    FrmNAType.ShowDialog(Me)
                End If
            Else
                Dim FrmNEItem As New FrmSNE13
                New_Edit(11) = Users_CheckL(73)
                If Users_Check(10) = True Then
                    FrmNEItem.Show(Me)
                Else
                    FrmNEItem.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shares checks 79 and 73 with MenuI13 but writes New_Edit(13). No handler in this class
    ''' writes slot 12.
    ''' </summary>
    Private Sub MenuI14_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuI14.Click, ToolI14.Click
        If (xLang = 0) Then
            T_NumRec = 0
            tNoInv = "إدخال"

            If Users_CheckL(79) = True Then
                Dim FrmNArcat As New FrmSAA14
                If Users_Check(10) = True Then
                    FrmNArcat.Show(Me)
                Else
                    FrmNArcat.ShowDialog(Me)
                End If
            Else
                Dim FrmNAItem As New FrmSNA14
                New_Edit(13) = Users_CheckL(73)
                If Users_Check(10) = True Then
                    FrmNAItem.Show(Me)
                Else
                    FrmNAItem.ShowDialog(Me)
                End If
            End If
        Else

            T_NumRec = 0
            tNoInv = "Products In"

            If Users_CheckL(79) = True Then
                Dim FrmNAType As New FrmSAE14
                If Users_Check(10) = True Then
                    FrmNAType.Show(Me)
                Else
                    FrmNAType.ShowDialog(Me)
                End If
            Else
                Dim FrmNEItem As New FrmSNE14
                New_Edit(13) = Users_CheckL(73)
                If Users_Check(10) = True Then
                    FrmNEItem.Show(Me)
                Else
                    FrmNEItem.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses Users_EmpChk instead of Users_CheckL. Check 39 picks FrmSAA15/FrmSAE15, and check 33
    ''' fills New_Edit(19) on the other path.
    ''' </summary>
    Private Sub MenuI15_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuI15.Click, ToolI15.Click
        If (xLang = 0) Then
            T_NumRec = 0
            tNoInv = "مر.إخراج"

            If Users_EmpChk(39) = True Then
                Dim FrmNArcat As New FrmSAA15
                If Users_Check(10) = True Then
                    FrmNArcat.Show(Me)
                Else
                    FrmNArcat.ShowDialog(Me)
                End If
            Else
                Dim FrmNAItem As New FrmSNA15
                ' Slot 19 comes from Users_EmpChk(33), not from a Users_CheckL value as in the
                ' other invoice handlers.
                New_Edit(19) = Users_EmpChk(33)
                If Users_Check(10) = True Then
                    FrmNAItem.Show(Me)
                Else
                    FrmNAItem.ShowDialog(Me)
                End If
            End If
        Else

            T_NumRec = 0
            tNoInv = "Returned Out"

            If Users_EmpChk(39) = True Then
                Dim FrmNAType As New FrmSAE15
                If Users_Check(10) = True Then
                    FrmNAType.Show(Me)
                Else
                    FrmNAType.ShowDialog(Me)
                End If
            Else
                Dim FrmNEItem As New FrmSNE15
                New_Edit(19) = Users_EmpChk(33)
                If Users_Check(10) = True Then
                    FrmNEItem.Show(Me)
                Else
                    FrmNEItem.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike MenuI11 to MenuI15, T_NumRec and tNoInv are written only on the FrmSNA16/FrmSNE16
    ''' path. When Users_CheckL(117) is True, both fields keep whatever the last handler stored.
    ''' Checks 117 and 113 are shared with MenuI5, which writes New_Edit(17) where this handler
    ''' writes New_Edit(4).
    ''' </summary>
    Private Sub MenuI16_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuI16.Click
        If (xLang = 0) Then
            If Users_CheckL(117) = True Then
                Dim FrmNArcat As New FrmSAA16
                If Users_Check(10) = True Then
                    FrmNArcat.Show(Me)
                Else
                    FrmNArcat.ShowDialog(Me)
                End If
            Else
                Dim FrmNAItem As New FrmSNA16
                ' Set after the form object is constructed but before it is shown, so only code
                ' the form runs on opening sees the new values.
                T_NumRec = 0
                tNoInv = "طلب شراء"
                New_Edit(4) = Users_CheckL(113)
                If Users_Check(10) = True Then
                    FrmNAItem.Show(Me)
                Else
                    FrmNAItem.ShowDialog(Me)
                End If
            End If
        Else

            If Users_CheckL(117) = True Then
                Dim FrmNAType As New FrmSAE16
                If Users_Check(10) = True Then
                    FrmNAType.Show(Me)
                Else
                    FrmNAType.ShowDialog(Me)
                End If
            Else
                Dim FrmNEItem As New FrmSNE16
                T_NumRec = 0
                tNoInv = "Purchase Order"
                New_Edit(4) = Users_CheckL(113)
                If Users_Check(10) = True Then
                    FrmNEItem.Show(Me)
                Else
                    FrmNEItem.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Three-way choice. With check 109 True, FrmSAA2 or FrmSAE2 opens and no shared field changes.
    ''' Otherwise tTPay, T_NumRec, tNoInv and New_Edit(18) are set, and Users_EmpChk(100) picks the
    ''' form. Example: xLang 1, 109 False and 100 True give tTPay = To_English(Users_Kind), tNoInv =
    ''' "POS Cash", and FrmSNE22 opens.
    ''' </summary>
    Private Sub MenuI2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuI2.Click, ToolI2.Click
        If (xLang = 0) Then
            If Users_CheckL(109) = True Then
                Dim FrmNArcatW As New FrmSAA2
                If Users_Check(10) = True Then
                    FrmNArcatW.Show(Me)
                Else
                    FrmNArcatW.ShowDialog(Me)
                End If
            Else
                ' The Arabic branch stores Users_Kind unchanged. The English branch passes it
                ' through To_English first.
                tTPay = Users_Kind
                T_NumRec = 0
                tNoInv = "نقاط البيع"

                New_Edit(18) = Users_CheckL(103)
                ' Both sub-forms get identical shared values, so only the class differs between
                ' the FrmSNA21 and FrmSNA22 paths.
                If Users_EmpChk(100) = False Then
                    Dim FrmNAItemW As New FrmSNA21
                    If Users_Check(10) = True Then
                        FrmNAItemW.Show(Me)
                    Else
                        FrmNAItemW.ShowDialog(Me)
                    End If
                Else
                    ' Reuses the name FrmNAItemW. Each Dim is scoped to its own If block, so the
                    ' two declarations do not clash.
                    Dim FrmNAItemW As New FrmSNA22
                    If Users_Check(10) = True Then
                        FrmNAItemW.Show(Me)
                    Else
                        FrmNAItemW.ShowDialog(Me)
                    End If
                End If
            End If
        Else
            If Users_CheckL(109) = True Then
                Dim FrmNTypeW As New FrmSAE2
                If Users_Check(10) = True Then
                    FrmNTypeW.Show(Me)
                Else
                    FrmNTypeW.ShowDialog(Me)
                End If
            Else
                ' tTPay is written before T_NumRec and tNoInv, but all three are in place before
                ' either form is shown.
                tTPay = To_English(Users_Kind)
                T_NumRec = 0
                tNoInv = "POS Cash"
                New_Edit(18) = Users_CheckL(103)
                If Users_EmpChk(100) = False Then
                    Dim FrmNEItemW As New FrmSNE21
                    If Users_Check(10) = True Then
                        FrmNEItemW.Show(Me)
                    Else
                        FrmNEItemW.ShowDialog(Me)
                    End If
                Else
                    Dim FrmNEItemW As New FrmSNE22
                    If Users_Check(10) = True Then
                        FrmNEItemW.Show(Me)
                    Else
                        FrmNEItemW.ShowDialog(Me)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same shape as MenuI16. Check 89 picks FrmSAA3/FrmSAE3, and check 83 fills New_Edit(15) only
    ''' on the FrmSNA3/FrmSNE3 path. T_NumRec and tNoInv change only on that path too.
    ''' </summary>
    Private Sub MenuI3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuI3.Click
        If (xLang = 0) Then
            If Users_CheckL(89) = True Then
                Dim FrmNArcat As New FrmSAA3
                If Users_Check(10) = True Then
                    FrmNArcat.Show(Me)
                Else
                    FrmNArcat.ShowDialog(Me)
                End If
            Else
                Dim FrmNAItem As New FrmSNA3
                T_NumRec = 0
                tNoInv = "تجميع"
                New_Edit(15) = Users_CheckL(83)
                If Users_Check(10) = True Then
                    FrmNAItem.Show(Me)
                Else
                    FrmNAItem.ShowDialog(Me)
                End If
            End If
        Else

            If Users_CheckL(89) = True Then
                Dim FrmNAType As New FrmSAE3
                If Users_Check(10) = True Then
                    FrmNAType.Show(Me)
                Else
                    FrmNAType.ShowDialog(Me)
                End If
            Else
                Dim FrmNEItem As New FrmSNE3
                T_NumRec = 0
                tNoInv = "Collection Of Items"
                New_Edit(15) = Users_CheckL(83)
                If Users_Check(10) = True Then
                    FrmNEItem.Show(Me)
                Else
                    FrmNEItem.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same shape as MenuI16 with checks 99 and 93 and slot 16. tNoInv is never written here, so it
    ''' keeps the label of whichever invoice handler ran last, or its starting value if none has
    ''' run.
    ''' </summary>
    Private Sub MenuI41_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuI41.Click
        If (xLang = 0) Then
            If Users_CheckL(99) = True Then
                Dim FrmNArcat As New FrmSAA41
                If Users_Check(10) = True Then
                    FrmNArcat.Show(Me)
                Else
                    FrmNArcat.ShowDialog(Me)
                End If
            Else
                Dim FrmNAItem As New FrmSNA41
                T_NumRec = 0
                ' T_NumRec is reset to 0 even though tNoInv is left alone.
                New_Edit(16) = Users_CheckL(93)
                If Users_Check(10) = True Then
                    FrmNAItem.Show(Me)
                Else
                    FrmNAItem.ShowDialog(Me)
                End If
            End If
        Else

            If Users_CheckL(99) = True Then
                Dim FrmNAType As New FrmSAE41
                If Users_Check(10) = True Then
                    FrmNAType.Show(Me)
                Else
                    FrmNAType.ShowDialog(Me)
                End If
            Else
                Dim FrmNEItem As New FrmSNE41
                T_NumRec = 0
                New_Edit(16) = Users_CheckL(93)
                If Users_Check(10) = True Then
                    FrmNEItem.Show(Me)
                Else
                    FrmNEItem.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same shape as MenuI16. Check 129 picks FrmSAA42/FrmSAE42, check 123 fills New_Edit(20), and
    ''' tNoInv gets "Loading" or its Arabic label.
    ''' </summary>
    Private Sub MenuI42_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuI42.Click
        If (xLang = 0) Then
            If Users_CheckL(129) = True Then
                Dim FrmNArcat As New FrmSAA42
                If Users_Check(10) = True Then
                    FrmNArcat.Show(Me)
                Else
                    FrmNArcat.ShowDialog(Me)
                End If
            Else
                Dim FrmNAItem As New FrmSNA42
                T_NumRec = 0
                tNoInv = "تحميل"
                New_Edit(20) = Users_CheckL(123)
                If Users_Check(10) = True Then
                    FrmNAItem.Show(Me)
                Else
                    FrmNAItem.ShowDialog(Me)
                End If
            End If
        Else

            If Users_CheckL(129) = True Then
                Dim FrmNAType As New FrmSAE42
                If Users_Check(10) = True Then
                    FrmNAType.Show(Me)
                Else
                    FrmNAType.ShowDialog(Me)
                End If
            Else
                Dim FrmNEItem As New FrmSNE42
                T_NumRec = 0
                tNoInv = "Loading"
                New_Edit(20) = Users_CheckL(123)
                If Users_Check(10) = True Then
                    FrmNEItem.Show(Me)
                Else
                    FrmNEItem.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Also handles ToolI5. It uses the same checks 117 and 113 as MenuI16, so one permission
    ''' setting steers both handlers toward their FrmSA forms at once. Their New_Edit slots stay
    ''' separate: 17 here and 4 there.
    ''' </summary>
    Private Sub MenuI5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuI5.Click, ToolI5.Click
        If (xLang = 0) Then
            If Users_CheckL(117) = True Then
                Dim FrmNArcat As New FrmSAA5
                If Users_Check(10) = True Then
                    FrmNArcat.Show(Me)
                Else
                    FrmNArcat.ShowDialog(Me)
                End If
            Else
                Dim FrmNAItem As New FrmSNA5
                T_NumRec = 0
                tNoInv = "طلب بيع"
                ' Same source check as MenuI16's New_Edit(4), so both slots get the value of check
                ' 113, each when its own handler runs.
                New_Edit(17) = Users_CheckL(113)
                If Users_Check(10) = True Then
                    FrmNAItem.Show(Me)
                Else
                    FrmNAItem.ShowDialog(Me)
                End If
            End If
        Else

            If Users_CheckL(117) = True Then
                Dim FrmNAType As New FrmSAE5
                If Users_Check(10) = True Then
                    FrmNAType.Show(Me)
                Else
                    FrmNAType.ShowDialog(Me)
                End If
            Else
                Dim FrmNEItem As New FrmSNE5
                T_NumRec = 0
                tNoInv = "Draft Order"
                New_Edit(17) = Users_CheckL(113)
                If Users_Check(10) = True Then
                    FrmNEItem.Show(Me)
                Else
                    FrmNEItem.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

#End Region
#Region "Category"

    ''' <summary>
    ''' Also handles ToolQ1. Both branches declare FrmNArcat, and each declaration lives only inside
    ''' its own branch.
    ''' </summary>
    Private Sub MenuQ1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuQ1.Click, ToolQ1.Click
        If (xLang = 0) Then
            Dim FrmNArcat As New FrmQAA1
            If Users_Check(10) = True Then
                FrmNArcat.Show(Me)
            Else
                FrmNArcat.ShowDialog(Me)
            End If
        Else

            Dim FrmNArcat As New FrmQAE1
            If Users_Check(10) = True Then
                FrmNArcat.Show(Me)
            Else
                FrmNArcat.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as MenuQ1 with FrmQAA2 and FrmQAE2, and it also handles ToolQ2.
    ''' </summary>
    Private Sub MenuQ2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuQ2.Click, ToolQ2.Click
        If (xLang = 0) Then
            Dim FrmNArcat As New FrmQAA2
            If Users_Check(10) = True Then
                FrmNArcat.Show(Me)
            Else
                FrmNArcat.ShowDialog(Me)
            End If
        Else

            Dim FrmNArcat As New FrmQAE2
            If Users_Check(10) = True Then
                FrmNArcat.Show(Me)
            Else
                FrmNArcat.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as MenuQ1 with FrmQAA3 and FrmQAE3. It is reachable only from the menu.
    ''' </summary>
    Private Sub MenuQ3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuQ3.Click
        If (xLang = 0) Then
            Dim FrmNArcat As New FrmQAA3
            If Users_Check(10) = True Then
                FrmNArcat.Show(Me)
            Else
                FrmNArcat.ShowDialog(Me)
            End If
        Else

            Dim FrmNArcat As New FrmQAE3
            If Users_Check(10) = True Then
                FrmNArcat.Show(Me)
            Else
                FrmNArcat.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as MenuQ1 with FrmQAA4 and FrmQAE4.
    ''' </summary>
    Private Sub MenuQ4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuQ4.Click
        If (xLang = 0) Then
            Dim FrmNArcat As New FrmQAA4
            If Users_Check(10) = True Then
                FrmNArcat.Show(Me)
            Else
                FrmNArcat.ShowDialog(Me)
            End If
        Else

            Dim FrmNArcat As New FrmQAE4
            If Users_Check(10) = True Then
                FrmNArcat.Show(Me)
            Else
                FrmNArcat.ShowDialog(Me)
            End If
        End If
    End Sub

#End Region
#Region "Tools"

    ''' <summary>
    ''' Calculator is shown modelessly with no owner passed, so it is not minimized or closed with
    ''' FrmMain. Without New, each click shows the same object.
    ''' </summary>
    Private Sub MenuZ1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuZ1.Click
        ' The program's own calculator: the system's Calc.exe is not there on every system.
        Calculator.Show()
    End Sub

    ''' <summary>
    ''' No New instance and no Users_Check(10) test, so FrmStrA or FrmStrE always opens modally as
    ''' the same object each time.
    ''' </summary>
    Private Sub MenuZ2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuZ2.Click
        If (xLang = 0) Then
            FrmStrA.ShowDialog(Me)
        Else
            FrmStrE.ShowDialog(Me)
        End If
    End Sub

    Private Sub MenuZ3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuZ3.Click
        ' The only form here with no xLang branch: FrmAbout serves both languages and always opens
        ' modally.
        FrmAbout.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Same shape as MenuQ1 with FrmZAA4 and FrmZAE4. A fresh instance is opened modelessly or
    ''' modally depending on Users_Check(10).
    ''' </summary>
    Private Sub MenuZ4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuZ4.Click
        If (xLang = 0) Then
            Dim FrmNArcat As New FrmZAA4
            If Users_Check(10) = True Then
                FrmNArcat.Show(Me)
            Else
                FrmNArcat.ShowDialog(Me)
            End If
        Else
            Dim FrmNArcat As New FrmZAE4
            If Users_Check(10) = True Then
                FrmNArcat.Show(Me)
            Else
                FrmNArcat.ShowDialog(Me)
            End If
        End If
    End Sub

#End Region
End Class
