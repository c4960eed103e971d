''' <summary>
''' Runs a two-operand calculator form. Digit and decimal-point buttons build a number as text in
''' the display label. An operator button stores that value and the operator, and one button reads
''' the display as the second operand and shows the rounded result. ClearDisplay is the shared flag
''' that makes the next digit or point start a fresh number after an operator, a result or an error.
''' The form closes with OK from one button or Enter, and with Cancel on Escape.
''' </summary>
Public Class Calculator

    Private Op As String
    Private Operand1 As Double
    Private Operand2 As Double
    ''' <summary>
    ''' Set after an operator, a result or the "E" error, so the next digit or point replaces the
    ''' display instead of appending to it.
    ''' </summary>
    Private ClearDisplay As Boolean


    Private Sub Bttn0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bttn0.Click, _
        Bttn1.Click, Bttn2.Click, Bttn3.Click, Bttn4.Click, Bttn5.Click, Bttn6.Click, Bttn7.Click, Bttn8.Click, Bttn9.Click
        'If we are starting a new number or if the only
        'digit is 0, then clear the display
        If ClearDisplay Then
            LBlDisplay.Text = "0"
            ClearDisplay = False
        End If

        'If there already is a decimal point, then
        'don't add another
        If LBlDisplay.Text.IndexOf(".") > 0 Then
            LBlDisplay.Text = LBlDisplay.Text + sender.Text
        ElseIf Val(LBlDisplay.Text) = 0 Then
            ' With no point and a value of zero, the digit replaces the display, so pressing 7 on
            ' "0" shows "7" rather than "07".
            LBlDisplay.Text = sender.Text

        Else
            LBlDisplay.Text = LBlDisplay.Text +  _
               sender.Text
        End If

    End Sub
    Private Sub Bttn01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        Bttn01.Click, Bttn02.Click, Bttn03.Click, Bttn04.Click
        'Save the Operator, the first Operand, and get ready
        'for the second one
        Operand1 = Val(LBlDisplay.Text)
        ' The clicked button's caption becomes the operator text, which the Select Case in the
        ' result handler matches.
        Op = sender.text
        ClearDisplay = True

    End Sub
    Private Sub Bttn05_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bttn05.Click
        'Calculate!
        Dim Res As Double

        Operand2 = Val(LBlDisplay.Text)

        Select Case Op

            Case "+"
                Res = Operand1 + Operand2

            Case "-"
                Res = Operand1 - Operand2

            Case "*"
                Res = Operand1 * Operand2

            Case "/"
                If Operand2 <> 0 Then
                    Res = Operand1 / Operand2
                Else
                    LBlDisplay.Text = "E"
                    ' The next digit then resets the display to "0" before adding itself, so "E"
                    ' is never part of a number.
                    ClearDisplay = True
                    Exit Sub
                End If

            ' Reached when no operator has been stored yet, so the result is just the number on
            ' the display.
            Case Else
                Res = Operand2

        End Select

        ' Rounds to three places, so 1 / 3 shows "0.333". The invariant culture keeps "." as the
        ' decimal point that the point checks and Val read.
        LBlDisplay.Text = Math.Round(Res, 3).ToString(System.Globalization.CultureInfo.InvariantCulture)
        ClearDisplay = True
    End Sub
    Private Sub Bttn06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bttn06.Click
        'Backspace
        LBlDisplay.Text = Mid(LBlDisplay.Text, 1, Len(LBlDisplay.Text) - 1)
        ' Deleting the only character leaves an empty string, which is reset to "0".
        If LBlDisplay.Text = "" Then
            LBlDisplay.Text = "0"
        End If
    End Sub
    Private Sub Bttn07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bttn07.Click
        'Clear Entry
        LBlDisplay.Text = "0"
    End Sub
    Private Sub Bttn08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bttn08.Click
        'Add a decimal point to the display
        If ClearDisplay Then
            LBlDisplay.Text = "0"
            ClearDisplay = False
        End If
        If LBlDisplay.Text.IndexOf(".") > 0 Then
            'The display already has a decimal point, so
            'don't add another
        Else
            LBlDisplay.Text = LBlDisplay.Text + "."
        End If
    End Sub
    Private Sub Bttn09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bttn09.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub
    ''' <summary>
    ''' Works on the parsed value, so a trailing point is lost: "5." becomes "-5".
    ''' </summary>
    Private Sub Bttn10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bttn10.Click
        'Add or remove a negative sign
        LBlDisplay.Text = (-1 * Val(LBlDisplay.Text)).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Sub
    Private Sub FrmCalc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        ElseIf e.KeyCode = Keys.Enter Then
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub Calculator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LBlDisplay.Text = "0"
    End Sub
End Class
