' Routes main-menu and toolbar clicks in FrmMain to card and list forms, picking the
' Arabic-captioned form family when xLang is 0 and the English one otherwise. Most handlers follow
' the same path: write shared values such as tCodeR, T_NumRec, tGroup or an entry of New_Edit,
' create the target form with New, then open it owned by this window. Permission lookups
' (Users_EmpChk, Users_CheckL) decide which of two forms opens, for example FrmAAA2 or FrmANA2.
' Users_Check(10) decides whether the form opens modeless with Show or modal with ShowDialog.
' Because the shared values are written before the form is shown, any that the form reads from
' Load onward already hold this click's values, and the next click overwrites them.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Management
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports MySql.Data.MySqlClient

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the customer screen with tCodeR set to the retail-customer label in the active
    ''' language. Users_EmpChk(18) picks the form. True opens FrmAAA2/FrmAAE2 with no further setup.
    ''' False opens FrmANA2/FrmANE2 after T_NumRec is reset to 0 and Users_EmpChk(13) is copied into
    ''' New_Edit(1). Example: with xLang 1, Users_EmpChk(18) False and Users_Check(10) True, tCodeR
    ''' becomes "Retail Customer", T_NumRec becomes 0, and FrmANE2 opens modeless.
    ''' </summary>
    Private Sub MenuA21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA21.Click
        ' Only xLang 0 takes the Arabic branch; any other value, not just 1, falls to the English
        ' branch.
        If xLang = 0 Then
            tCodeR = "زبون تجزئة"
            ' tCodeR is assigned before this test and before either form is constructed, so both
            ' form families receive the same label.
            If Users_EmpChk(18) = True Then
                Dim P As FrmAAA2 = New FrmAAA2
                If Users_Check(10) = True Then
                    ' Show returns at once, so several of these windows can be open together, each
                    ' owned by FrmMain. ShowDialog, in the Else branch, blocks this handler until
                    ' the form closes.
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANA2 = New FrmANA2
                ' T_NumRec and New_Edit(1) are reset only on this branch. The FrmAAA2 branch
                ' leaves whatever an earlier click stored in them.
                T_NumRec = 0
                New_Edit(1) = Users_EmpChk(13)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        Else
            ' The English branch mirrors the Arabic one step for step. Only the label text and the
            ' form classes (FrmAAE2, FrmANE2) differ.
            tCodeR = "Retail Customer"
            If Users_EmpChk(18) = True Then
                Dim P As FrmAAE2 = New FrmAAE2
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANE2 = New FrmANE2
                T_NumRec = 0
                New_Edit(1) = Users_EmpChk(13)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same routing as MenuA21, differing only in tCodeR, which here holds the wholesale-customer
    ''' label. That string is the only value this handler sets differently from MenuA21.
    ''' </summary>
    Private Sub MenuA22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA22.Click
        If xLang = 0 Then
            tCodeR = "زبون جملة"
            If Users_EmpChk(18) = True Then
                Dim P As FrmAAA2 = New FrmAAA2
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                ' New_Edit(1) is recomputed from Users_EmpChk(13) on every click rather than kept
                ' from the previous one, so a permission change takes effect on the next open.
                Dim P As FrmANA2 = New FrmANA2
                T_NumRec = 0
                New_Edit(1) = Users_EmpChk(13)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        Else
            tCodeR = "Wholesale Customer"
            If Users_EmpChk(18) = True Then
                Dim P As FrmAAE2 = New FrmAAE2
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANE2 = New FrmANE2
                T_NumRec = 0
                New_Edit(1) = Users_EmpChk(13)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same routing with the top-customers label. Both the Arabic and English texts here match the
    ''' ones MenuA33 assigns, so the two handlers hand identical tCodeR values to different form
    ''' families.
    ''' </summary>
    Private Sub MenuA23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA23.Click
        If xLang = 0 Then
            tCodeR = "كبار الزبائن"
            If Users_EmpChk(18) = True Then
                Dim P As FrmAAA2 = New FrmAAA2
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANA2 = New FrmANA2
                T_NumRec = 0
                New_Edit(1) = Users_EmpChk(13)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        Else
            tCodeR = "Top Customers"
            If Users_EmpChk(18) = True Then
                Dim P As FrmAAE2 = New FrmAAE2
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANE2 = New FrmANE2
                T_NumRec = 0
                New_Edit(1) = Users_EmpChk(13)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Bound only to ToolA3's click. Unlike MenuA31 to MenuA34, it gates on Users_EmpChk(6) rather
    ''' than Users_EmpChk(8) and starts by clearing tCodeR. Only the FrmANA3/FrmANE3 branch then
    ''' fills tCodeR with the retail-team label, so FrmAAA3/FrmAAE3 open with tCodeR empty.
    ''' </summary>
    Private Sub MenuA3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolA3.Click
        If xLang = 0 Then
            tCodeR = ""
            If Users_EmpChk(6) = True Then
                Dim P As FrmAAA3 = New FrmAAA3
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANA3 = New FrmANA3
                T_NumRec = 0
                ' This assignment runs after New FrmANA3 has finished, so the form's constructor
                ' still sees the empty string. Only code running from Load onward sees the
                ' retail-team label.
                tCodeR = "فريق التجزئة"
                ' The team forms use New_Edit index 23, filled from Users_EmpChk(3), where the
                ' customer handlers use index 1 filled from Users_EmpChk(13).
                New_Edit(23) = Users_EmpChk(3)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        Else
            tCodeR = ""
            If Users_EmpChk(6) = True Then
                Dim P As FrmAAE3 = New FrmAAE3
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANE3 = New FrmANE3
                T_NumRec = 0
                ' Same ordering as the Arabic branch: tCodeR is written after New FrmANE3, so only
                ' code from Load onward sees "Retail Team".
                tCodeR = "Retail Team"
                New_Edit(23) = Users_EmpChk(3)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Menu route to the team screen for the retail team. Users_EmpChk(8) chooses between
    ''' FrmAAA3/FrmAAE3 and FrmANA3/FrmANE3. Unlike MenuA3, tCodeR is set before either form is
    ''' constructed, so even the constructor sees the label.
    ''' </summary>
    Private Sub MenuA31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA31.Click
        If xLang = 0 Then
            tCodeR = "فريق التجزئة"
            If Users_EmpChk(8) = True Then
                Dim P As FrmAAA3 = New FrmAAA3
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANA3 = New FrmANA3
                ' T_NumRec is zeroed and New_Edit(23) refreshed only when the FrmANA3 family
                ' opens. The FrmAAA3 branch writes neither.
                T_NumRec = 0
                New_Edit(23) = Users_EmpChk(3)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        Else
            tCodeR = "Retail Team"
            If Users_EmpChk(8) = True Then
                Dim P As FrmAAE3 = New FrmAAE3
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANE3 = New FrmANE3
                T_NumRec = 0
                New_Edit(23) = Users_EmpChk(3)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same routing as MenuA31 with the wholesale-team label. The label is the only value that
    ''' differs between these team handlers.
    ''' </summary>
    Private Sub MenuA32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA32.Click
        If xLang = 0 Then
            tCodeR = "فريق الجملة"
            If Users_EmpChk(8) = True Then
                Dim P As FrmAAA3 = New FrmAAA3
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANA3 = New FrmANA3
                T_NumRec = 0
                New_Edit(23) = Users_EmpChk(3)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        Else
            tCodeR = "Wholesale Team"
            If Users_EmpChk(8) = True Then
                Dim P As FrmAAE3 = New FrmAAE3
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANE3 = New FrmANE3
                T_NumRec = 0
                New_Edit(23) = Users_EmpChk(3)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the team forms with the top-customers label, the same strings MenuA23 passes to the
    ''' customer forms. Only the form family (FrmAAA3 versus FrmAAA2) and the permission indices
    ''' separate the two clicks.
    ''' </summary>
    Private Sub MenuA33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA33.Click
        If xLang = 0 Then
            tCodeR = "كبار الزبائن"
            If Users_EmpChk(8) = True Then
                Dim P As FrmAAA3 = New FrmAAA3
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANA3 = New FrmANA3
                T_NumRec = 0
                New_Edit(23) = Users_EmpChk(3)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        Else
            tCodeR = "Top Customers"
            If Users_EmpChk(8) = True Then
                Dim P As FrmAAE3 = New FrmAAE3
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANE3 = New FrmANE3
                T_NumRec = 0
                New_Edit(23) = Users_EmpChk(3)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same team routing with the promotion-team label. It is the last of the four handlers that
    ''' differ only in tCodeR.
    ''' </summary>
    Private Sub MenuA34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA34.Click
        If xLang = 0 Then
            tCodeR = "فريق الترويج"
            If Users_EmpChk(8) = True Then
                Dim P As FrmAAA3 = New FrmAAA3
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANA3 = New FrmANA3
                T_NumRec = 0
                New_Edit(23) = Users_EmpChk(3)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        Else
            tCodeR = "Promotion Team"
            If Users_EmpChk(8) = True Then
                Dim P As FrmAAE3 = New FrmAAE3
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANE3 = New FrmANE3
                T_NumRec = 0
                New_Edit(23) = Users_EmpChk(3)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Opens the default form instance by class name instead of calling New, so repeated clicks
    ''' reuse the single instance VB keeps for each form class. It always opens modal and consults
    ''' neither Users_Check(10) nor any permission lookup.
    ''' </summary>
    Private Sub MenuA4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA4.Click
        If xLang = 0 Then
            FrmAAA4.ShowDialog(Me)
        Else
            FrmAAE4.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Same default-instance, always-modal pattern as MenuA4. No shared value is written before the
    ''' dialog opens.
    ''' </summary>
    Private Sub MenuA5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA5.Click
        If xLang = 0 Then
            FrmAAA5.ShowDialog(Me)
        Else
            FrmAAE5.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Reached from both MenuA6 and ToolA6. Permissions come from Users_CheckL here, not
    ''' Users_EmpChk. Users_CheckL(20) True opens FrmAAA6/FrmAAE6 directly. Otherwise tGroup is
    ''' cleared, T_NumRec zeroed and New_Edit(3) set from Users_CheckL(13) before FrmANA6/FrmANE6
    ''' opens.
    ''' </summary>
    Private Sub MenuA6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA6.Click, ToolA6.Click
        If xLang = 0 Then
            If Users_CheckL(20) = True Then
                Dim P As FrmAAA6 = New FrmAAA6
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANA6 = New FrmANA6
                T_NumRec = 0
                ' tGroup is emptied, as in MenuB44 to MenuB46, so a value left by an earlier
                ' screen does not carry into this one. The FrmAAA6 branch does not clear it.
                tGroup = ""
                New_Edit(3) = Users_CheckL(13)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        Else
            ' The English branch repeats the same checks in the same order; only the form classes
            ' change to FrmAAE6/FrmANE6.
            If Users_CheckL(20) = True Then
                Dim P As FrmAAE6 = New FrmAAE6
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            Else
                Dim P As FrmANE6 = New FrmANE6
                T_NumRec = 0
                tGroup = ""
                New_Edit(3) = Users_CheckL(13)
                If Users_Check(10) = True Then
                    P.Show(Me)
                Else
                    P.ShowDialog(Me)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' No permission lookup and no shared-state setup: the language picks the class, and
    ''' Users_Check(10) picks modeless or modal.
    ''' </summary>
    Private Sub MenuA7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuA7.Click
        If xLang = 0 Then
            Dim P As FrmAAA7 = New FrmAAA7
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmAAE7 = New FrmAAE7
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reached from both MenuB1 and ToolB1. A fresh FrmBAA1 or FrmBAE1 is created on each click, so
    ''' in modeless mode repeated clicks stack several copies.
    ''' </summary>
    Private Sub MenuB1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB1.Click, ToolB1.Click
        If xLang = 0 Then
            Dim P As FrmBAA1 = New FrmBAA1
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE1 = New FrmBAE1
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Like MenuB1, bound to both a menu item and a toolbar button, with nothing written to shared
    ''' state before the form opens.
    ''' </summary>
    Private Sub MenuB2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB2.Click, ToolB2.Click
        If xLang = 0 Then
            Dim P As FrmBAA2 = New FrmBAA2
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE2 = New FrmBAE2
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first of a run of handlers, MenuB31 through MenuB54 except MenuB44 to MenuB46, that only
    ''' pick the FrmBAA or FrmBAE class by xLang and the display mode by Users_Check(10).
    ''' </summary>
    Private Sub MenuB31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB31.Click
        If xLang = 0 Then
            Dim P As FrmBAA31 = New FrmBAA31
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE31 = New FrmBAE31
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same two-way choice as MenuB31, with no shared state touched.
    ''' </summary>
    Private Sub MenuB32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB32.Click
        If xLang = 0 Then
            Dim P As FrmBAA32 = New FrmBAA32
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE32 = New FrmBAE32
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern: language picks the class, Users_Check(10) the display mode.
    ''' </summary>
    Private Sub MenuB33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB33.Click
        If xLang = 0 Then
            Dim P As FrmBAA33 = New FrmBAA33
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE33 = New FrmBAE33
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, for the FrmBAA41/FrmBAE41 pair.
    ''' </summary>
    Private Sub MenuB41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB41.Click
        If xLang = 0 Then
            Dim P As FrmBAA41 = New FrmBAA41
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE41 = New FrmBAE41
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, for the FrmBAA42/FrmBAE42 pair.
    ''' </summary>
    Private Sub MenuB42_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB42.Click
        If xLang = 0 Then
            Dim P As FrmBAA42 = New FrmBAA42
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE42 = New FrmBAE42
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, for the FrmBAA43/FrmBAE43 pair.
    ''' </summary>
    Private Sub MenuB43_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB43.Click
        If xLang = 0 Then
            Dim P As FrmBAA43 = New FrmBAA43
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE43 = New FrmBAE43
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears tGroup, tColor, tMensure and tCode before showing FrmBAA44/FrmBAE44, in both display
    ''' modes and both languages. The clears run after New, so the constructor still sees the
    ''' previous values; only code from Load on gets the empty strings.
    ''' </summary>
    Private Sub MenuB44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB44.Click
        If xLang = 0 Then
            Dim P As FrmBAA44 = New FrmBAA44
            If Users_Check(10) = True Then
                tGroup = ""
                tColor = ""
                tMensure = ""
                tCode = ""
                P.Show(Me)
            Else
                tGroup = ""
                tColor = ""
                tMensure = ""
                tCode = ""
                P.ShowDialog(Me)
            End If
        Else
            ' The four resets are repeated in each of the four branches. A new shared value the
            ' form should start empty would need adding to every branch.
            Dim P As FrmBAE44 = New FrmBAE44
            If Users_Check(10) = True Then
                tGroup = ""
                tColor = ""
                tMensure = ""
                tCode = ""
                P.Show(Me)
            Else
                tGroup = ""
                tColor = ""
                tMensure = ""
                tCode = ""
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears only tGroup before opening. tColor, tMensure and tCode keep whatever MenuB44 or other
    ''' code last stored.
    ''' </summary>
    Private Sub MenuB45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB45.Click
        If xLang = 0 Then
            Dim P As FrmBAA45 = New FrmBAA45
            If Users_Check(10) = True Then
                tGroup = ""
                P.Show(Me)
            Else
                tGroup = ""
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE45 = New FrmBAE45
            If Users_Check(10) = True Then
                tGroup = ""
                P.Show(Me)
            Else
                tGroup = ""
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as MenuB45: tGroup alone is emptied after construction and before the form is shown.
    ''' </summary>
    Private Sub MenuB46_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB46.Click
        If xLang = 0 Then
            Dim P As FrmBAA46 = New FrmBAA46
            If Users_Check(10) = True Then
                tGroup = ""
                P.Show(Me)
            Else
                tGroup = ""
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE46 = New FrmBAE46
            If Users_Check(10) = True Then
                tGroup = ""
                P.Show(Me)
            Else
                tGroup = ""
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Back to the plain pattern with no shared-state writes.
    ''' </summary>
    Private Sub MenuB47_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB47.Click
        If xLang = 0 Then
            Dim P As FrmBAA47 = New FrmBAA47
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE47 = New FrmBAE47
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Plain pattern, for the FrmBAA48/FrmBAE48 pair.
    ''' </summary>
    Private Sub MenuB48_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB48.Click
        If xLang = 0 Then
            Dim P As FrmBAA48 = New FrmBAA48
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE48 = New FrmBAE48
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Plain pattern, for the FrmBAA49/FrmBAE49 pair.
    ''' </summary>
    Private Sub MenuB49_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB49.Click
        If xLang = 0 Then
            Dim P As FrmBAA49 = New FrmBAA49
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE49 = New FrmBAE49
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Plain pattern, for the FrmBAA51/FrmBAE51 pair.
    ''' </summary>
    Private Sub MenuB51_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB51.Click
        If xLang = 0 Then
            Dim P As FrmBAA51 = New FrmBAA51
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE51 = New FrmBAE51
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Plain pattern, for the FrmBAA52/FrmBAE52 pair.
    ''' </summary>
    Private Sub MenuB52_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB52.Click
        If xLang = 0 Then
            Dim P As FrmBAA52 = New FrmBAA52
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE52 = New FrmBAE52
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Plain pattern, for the FrmBAA53/FrmBAE53 pair.
    ''' </summary>
    Private Sub MenuB53_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB53.Click
        If xLang = 0 Then
            Dim P As FrmBAA53 = New FrmBAA53
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE53 = New FrmBAE53
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Last handler of the run: it picks FrmBAA54 or FrmBAE54 by xLang and opens it modeless or
    ''' modal by Users_Check(10), with no shared state written.
    ''' </summary>
    Private Sub MenuB54_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuB54.Click
        If xLang = 0 Then
            Dim P As FrmBAA54 = New FrmBAA54
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        Else
            Dim P As FrmBAE54 = New FrmBAE54
            If Users_Check(10) = True Then
                P.Show(Me)
            Else
                P.ShowDialog(Me)
            End If
        End If
    End Sub

End Class
