Imports System.Net.Mail
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports MySql.Data.MySqlClient
Imports Microsoft.Win32
Imports System.Data.OleDb

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    '********************************* TOOLSTAB ************************************************

    Private Sub Read_Tools()

        ' Cn is opened on DataBase.Mdb in the application's startup folder and is closed again at
        ' the end of this method.
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath & "\DataBase.Mdb")

        ' Rows are applied in Serial_Number order. If two rows carry the same Tool_Name, the later
        ' row's width and caption win.
        Cmd.CommandText = "Select * From [Tools] Order By [Serial_Number]"
        ' Cmd is also used by xLangMenu_Click, which sets its text and points it at Cn, so both
        ' the text and the connection are set again here before the reader opens.
        Cmd.Connection = Cn
        ' While DR is open, Cn can run no other command.
        DR = Cmd.ExecuteReader
        ' The Try begins only after ExecuteReader returns, so the Finally below always has a
        ' reader to close, and every way out of the loop passes through it, including a cast error
        ' thrown partway.
        Try

        ' Read moves to the next row and returns False after the last one. With an empty Tools
        ' table the body never runs, every button keeps its current state, and
        ' ToolsSeparatorVisible still runs after the Finally.
        Do While DR.Read

            ' Tool_Name values with no Case here are skipped. A button with no row keeps whatever
            ' visibility, width and text it already had.
            Select Case DR("Tool_Name")

                ' Select Case reads Tool_Name once per row and compares it with each literal below
                ' in turn. A row affects a button only when its name matches one of these
                ' literals.
                Case "ToolF2"

                    ' xLang 0 takes Tool_Width and Tool_Caption2, and xLang 1 takes Def_Tool_Width
                    ' and Def_Tool_Caption2. A width of 0 in the active language's column hides
                    ' the button. For any other xLang value no branch runs, so the button keeps
                    ' its current state. Because And evaluates both sides, Tool_Width is read and
                    ' compared even when xLang is 1.
                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ' Only Visible changes in a hide branch, so a hidden button keeps the
                        ' width and caption from its last visible load.
                        ToolF2.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ' With xLang 1 a zero Tool_Width is ignored and only Def_Tool_Width
                        ' decides. The first test fails because its xLang = 0 half is False.
                        ToolF2.Visible = False
                    ElseIf xLang = 0 Then
                        ToolF2.Visible = True
                        ' Visible is set back to True on every load, so a button hidden earlier
                        ' comes back once its width is nonzero again. Width and Text take the
                        ' column values through implicit conversion.
                        ToolF2.Width = DR("Tool_Width")
                        ' If the caption or width column holds DBNull, the implicit conversion to
                        ' String or Integer throws InvalidCastException. The Finally then closes
                        ' DR and Cn, the exception leaves this method, and the later rows and
                        ' ToolsSeparatorVisible are skipped.
                        ToolF2.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolF2.Visible = True
                        ' Example with xLang 1, Tool_Width 0 and Def_Tool_Width 80: the first test
                        ' is 0 = 0 And False, which is False. The second, 80 = 0, is False, and so
                        ' is xLang = 0. This branch then shows the button 80 wide with
                        ' Def_Tool_Caption2.
                        ToolF2.Width = DR("Def_Tool_Width")
                        ToolF2.Text = DR("Def_Tool_Caption2")

                    End If
                    ' Menu text writes a literal ampersand as "&&" because a single "&" marks the
                    ' access key. The tooltip collapses the pair, so "Save && Print" becomes "Save
                    ' & Print". This runs whatever the branch above did, so hidden buttons also
                    ' get a tooltip.
                    ToolF2.ToolTipText = Replace(MenuF2.Text, "&&", "&")

                ' Same width, caption and tooltip rule as ToolF2. The tooltip comes from MenuA2.
                Case "ToolA2"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolA2.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolA2.Visible = False
                    ElseIf xLang = 0 Then
                        ToolA2.Visible = True
                        ToolA2.Width = DR("Tool_Width")
                        ToolA2.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolA2.Visible = True
                        ToolA2.Width = DR("Def_Tool_Width")
                        ToolA2.Text = DR("Def_Tool_Caption2")
                    End If
                    ' The tooltip copies MenuA2.Text as it stands when Read_Tools runs, so a later
                    ' change to that menu text reaches the tooltip only on the next Read_Tools
                    ' call.
                    ToolA2.ToolTipText = Replace(MenuA2.Text, "&&", "&")

                ' Same rule as ToolF2, with the tooltip taken from MenuA3.
                Case "ToolA3"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolA3.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolA3.Visible = False
                    ElseIf xLang = 0 Then
                        ToolA3.Visible = True
                        ToolA3.Width = DR("Tool_Width")
                        ToolA3.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolA3.Visible = True
                        ToolA3.Width = DR("Def_Tool_Width")
                        ToolA3.Text = DR("Def_Tool_Caption2")
                    End If
                    ToolA3.ToolTipText = Replace(MenuA3.Text, "&&", "&")

                Case "ToolA6"

                    ' As in every Case here, the xLang 0 branch never reads Def_Tool_Caption2 and
                    ' the xLang 1 branch never reads Tool_Caption2, so each language keeps its own
                    ' caption in the same row.
                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolA6.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolA6.Visible = False
                    ElseIf xLang = 0 Then
                        ToolA6.Visible = True
                        ToolA6.Width = DR("Tool_Width")
                        ToolA6.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolA6.Visible = True
                        ToolA6.Width = DR("Def_Tool_Width")
                        ToolA6.Text = DR("Def_Tool_Caption2")
                    End If
                    ' Replace with no count replaces every "&&" pair, so "A && B && C" becomes "A
                    ' & B & C". A single access-key "&", as in "&Save", is left as it is.
                    ToolA6.ToolTipText = Replace(MenuA6.Text, "&&", "&")

                ' Same rule as ToolF2. The tooltip comes from MenuI11.
                Case "ToolI11"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolI11.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolI11.Visible = False
                    ElseIf xLang = 0 Then
                        ToolI11.Visible = True
                        ToolI11.Width = DR("Tool_Width")
                        ToolI11.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolI11.Visible = True
                        ToolI11.Width = DR("Def_Tool_Width")
                        ToolI11.Text = DR("Def_Tool_Caption2")
                    End If
                    ToolI11.ToolTipText = Replace(MenuI11.Text, "&&", "&")

                ' Same rule as ToolF2, with the tooltip from MenuI12.
                Case "ToolI12"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolI12.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolI12.Visible = False

                    ElseIf xLang = 0 Then
                        ToolI12.Visible = True
                        ToolI12.Width = DR("Tool_Width")
                        ToolI12.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolI12.Visible = True
                        ToolI12.Width = DR("Def_Tool_Width")
                        ToolI12.Text = DR("Def_Tool_Caption2")
                    End If
                    ToolI12.ToolTipText = Replace(MenuI12.Text, "&&", "&")

                ' ToolI13, ToolI14, ToolI15, ToolI5 and ToolI2 below follow the same rule as
                ' ToolF2, and each takes its tooltip from the Menu item with the same suffix.
                Case "ToolI13"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolI13.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolI13.Visible = False
                    ElseIf xLang = 0 Then
                        ToolI13.Visible = True
                        ToolI13.Width = DR("Tool_Width")
                        ToolI13.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolI13.Visible = True
                        ToolI13.Width = DR("Def_Tool_Width")
                        ToolI13.Text = DR("Def_Tool_Caption2")
                    End If
                    ToolI13.ToolTipText = Replace(MenuI13.Text, "&&", "&")

                Case "ToolI14"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolI14.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolI14.Visible = False
                    ElseIf xLang = 0 Then
                        ' Because Visible is set on every matching row, two ToolI14 rows with
                        ' widths 0 then 60 leave the button shown at 60. In the reverse order it
                        ' ends hidden, with the width 60 kept.
                        ToolI14.Visible = True
                        ToolI14.Width = DR("Tool_Width")
                        ToolI14.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolI14.Visible = True
                        ToolI14.Width = DR("Def_Tool_Width")
                        ToolI14.Text = DR("Def_Tool_Caption2")
                    End If
                    ToolI14.ToolTipText = Replace(MenuI14.Text, "&&", "&")

                Case "ToolI15"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolI15.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolI15.Visible = False
                    ElseIf xLang = 0 Then
                        ToolI15.Visible = True
                        ToolI15.Width = DR("Tool_Width")
                        ToolI15.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolI15.Visible = True
                        ToolI15.Width = DR("Def_Tool_Width")
                        ToolI15.Text = DR("Def_Tool_Caption2")
                    End If
                    ToolI15.ToolTipText = Replace(MenuI15.Text, "&&", "&")

                Case "ToolI5"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolI5.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolI5.Visible = False
                    ElseIf xLang = 0 Then
                        ToolI5.Visible = True
                        ToolI5.Width = DR("Tool_Width")
                        ToolI5.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolI5.Visible = True
                        ToolI5.Width = DR("Def_Tool_Width")
                        ToolI5.Text = DR("Def_Tool_Caption2")
                    End If
                    ToolI5.ToolTipText = Replace(MenuI5.Text, "&&", "&")

                Case "ToolI2"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolI2.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolI2.Visible = False
                    ElseIf xLang = 0 Then
                        ' For xLang 0 only Tool_Width is used. Def_Tool_Width is the xLang 1
                        ' column, not a fallback, so a zero Tool_Width hides the button even when
                        ' Def_Tool_Width is nonzero.
                        ToolI2.Visible = True
                        ToolI2.Width = DR("Tool_Width")
                        ToolI2.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolI2.Visible = True
                        ToolI2.Width = DR("Def_Tool_Width")
                        ToolI2.Text = DR("Def_Tool_Caption2")
                    End If
                    ToolI2.ToolTipText = Replace(MenuI2.Text, "&&", "&")

                ' ToolQ1 and ToolQ2 follow the same rule, with tooltips from MenuQ1 and MenuQ2.
                Case "ToolQ1"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolQ1.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolQ1.Visible = False
                    ElseIf xLang = 0 Then
                        ToolQ1.Visible = True
                        ToolQ1.Width = DR("Tool_Width")
                        ToolQ1.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolQ1.Visible = True
                        ToolQ1.Width = DR("Def_Tool_Width")
                        ToolQ1.Text = DR("Def_Tool_Caption2")
                    End If
                    ToolQ1.ToolTipText = Replace(MenuQ1.Text, "&&", "&")

                Case "ToolQ2"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolQ2.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolQ2.Visible = False
                    ElseIf xLang = 0 Then
                        ToolQ2.Visible = True
                        ToolQ2.Width = DR("Tool_Width")
                        ToolQ2.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolQ2.Visible = True
                        ToolQ2.Width = DR("Def_Tool_Width")
                        ToolQ2.Text = DR("Def_Tool_Caption2")
                    End If
                    ToolQ2.ToolTipText = Replace(MenuQ2.Text, "&&", "&")

                ' Same rule as ToolF2. The tooltip comes from MenuB1.
                Case "ToolB1"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolB1.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolB1.Visible = False
                    ElseIf xLang = 0 Then
                        ToolB1.Visible = True
                        ToolB1.Width = DR("Tool_Width")
                        ToolB1.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolB1.Visible = True
                        ToolB1.Width = DR("Def_Tool_Width")
                        ToolB1.Text = DR("Def_Tool_Caption2")
                    End If
                    ToolB1.ToolTipText = Replace(MenuB1.Text, "&&", "&")

                ' Same rule as ToolF2, with the tooltip from MenuB2.
                Case "ToolB2"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolB2.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolB2.Visible = False
                    ElseIf xLang = 0 Then
                        ToolB2.Visible = True
                        ToolB2.Width = DR("Tool_Width")
                        ToolB2.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolB2.Visible = True
                        ToolB2.Width = DR("Def_Tool_Width")
                        ToolB2.Text = DR("Def_Tool_Caption2")
                    End If
                    ToolB2.ToolTipText = Replace(MenuB2.Text, "&&", "&")

                ' Same rule as ToolF2. Setting ToolExit's width to 0 hides the exit button on the
                ' toolbar, and its tooltip still comes from MenuExit.
                Case "ToolExit"

                    If (DR("Tool_Width") = 0 And xLang = 0) Then
                        ToolExit.Visible = False
                    ElseIf (DR("Def_Tool_Width") = 0 And xLang = 1) Then
                        ToolExit.Visible = False
                    ElseIf xLang = 0 Then
                        ToolExit.Visible = True
                        ToolExit.Width = DR("Tool_Width")
                        ToolExit.Text = DR("Tool_Caption2")
                    ElseIf xLang = 1 Then
                        ToolExit.Visible = True
                        ToolExit.Width = DR("Def_Tool_Width")
                        ToolExit.Text = DR("Def_Tool_Caption2")
                    End If
                    ToolExit.ToolTipText = Replace(MenuExit.Text, "&&", "&")

            End Select
        Loop
        Finally
        ' The reader is closed before the connection it reads from.
        DR.Close()

        ' Being in the Finally, this closes Cn whether the loop finishes or a conversion throws
        ' partway.
        Cn.Close()
        End Try
        ' This runs only after the loop has set every listed button's final visibility and the
        ' connection is closed.
        ToolsSeparatorVisible()
    End Sub

End Class
