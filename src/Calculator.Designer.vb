<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Calculator
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Calculator))
        Me.Bttn10 = New System.Windows.Forms.Button()
        Me.Bttn09 = New System.Windows.Forms.Button()
        Me.LBlDisplay = New System.Windows.Forms.Label()
        Me.Bttn07 = New System.Windows.Forms.Button()
        Me.Bttn06 = New System.Windows.Forms.Button()
        Me.Bttn04 = New System.Windows.Forms.Button()
        Me.Bttn08 = New System.Windows.Forms.Button()
        Me.Bttn0 = New System.Windows.Forms.Button()
        Me.Bttn02 = New System.Windows.Forms.Button()
        Me.Bttn01 = New System.Windows.Forms.Button()
        Me.Bttn03 = New System.Windows.Forms.Button()
        Me.Bttn05 = New System.Windows.Forms.Button()
        Me.Bttn9 = New System.Windows.Forms.Button()
        Me.Bttn8 = New System.Windows.Forms.Button()
        Me.Bttn7 = New System.Windows.Forms.Button()
        Me.Bttn6 = New System.Windows.Forms.Button()
        Me.Bttn5 = New System.Windows.Forms.Button()
        Me.Bttn4 = New System.Windows.Forms.Button()
        Me.Bttn3 = New System.Windows.Forms.Button()
        Me.Bttn2 = New System.Windows.Forms.Button()
        Me.Bttn1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Bttn10
        '
        Me.Bttn10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn10.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Bttn10.Location = New System.Drawing.Point(79, 231)
        Me.Bttn10.Name = "Bttn10"
        Me.Bttn10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn10.Size = New System.Drawing.Size(61, 48)
        Me.Bttn10.TabIndex = 1
        Me.Bttn10.Text = "-/+"
        Me.Bttn10.UseVisualStyleBackColor = True
        '
        'Bttn09
        '
        Me.Bttn09.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn09.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn09.ForeColor = System.Drawing.Color.Purple
        Me.Bttn09.Location = New System.Drawing.Point(280, 177)
        Me.Bttn09.Name = "Bttn09"
        Me.Bttn09.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn09.Size = New System.Drawing.Size(61, 48)
        Me.Bttn09.TabIndex = 17
        Me.Bttn09.Text = "OK"
        Me.Bttn09.UseVisualStyleBackColor = True
        '
        'LBlDisplay
        '
        Me.LBlDisplay.BackColor = System.Drawing.Color.Black
        Me.LBlDisplay.Font = New System.Drawing.Font("Tahoma", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LBlDisplay.ForeColor = System.Drawing.Color.White
        Me.LBlDisplay.Location = New System.Drawing.Point(12, 11)
        Me.LBlDisplay.Name = "LBlDisplay"
        Me.LBlDisplay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LBlDisplay.Size = New System.Drawing.Size(329, 47)
        Me.LBlDisplay.TabIndex = 69
        Me.LBlDisplay.Text = "0"
        Me.LBlDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Bttn07
        '
        Me.Bttn07.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn07.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn07.Location = New System.Drawing.Point(280, 69)
        Me.Bttn07.Name = "Bttn07"
        Me.Bttn07.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn07.Size = New System.Drawing.Size(61, 48)
        Me.Bttn07.TabIndex = 19
        Me.Bttn07.Text = "C"
        Me.Bttn07.UseVisualStyleBackColor = True
        '
        'Bttn06
        '
        Me.Bttn06.BackgroundImage = CType(resources.GetObject("Bttn06.BackgroundImage"), System.Drawing.Image)
        Me.Bttn06.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Bttn06.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn06.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn06.Location = New System.Drawing.Point(280, 123)
        Me.Bttn06.Name = "Bttn06"
        Me.Bttn06.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn06.Size = New System.Drawing.Size(61, 48)
        Me.Bttn06.TabIndex = 18
        Me.Bttn06.UseVisualStyleBackColor = True
        '
        'Bttn04
        '
        Me.Bttn04.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn04.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn04.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Bttn04.Location = New System.Drawing.Point(213, 69)
        Me.Bttn04.Name = "Bttn04"
        Me.Bttn04.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn04.Size = New System.Drawing.Size(61, 48)
        Me.Bttn04.TabIndex = 15
        Me.Bttn04.Text = "/"
        Me.Bttn04.UseVisualStyleBackColor = True
        '
        'Bttn08
        '
        Me.Bttn08.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn08.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn08.Location = New System.Drawing.Point(146, 231)
        Me.Bttn08.Name = "Bttn08"
        Me.Bttn08.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn08.Size = New System.Drawing.Size(61, 48)
        Me.Bttn08.TabIndex = 2
        Me.Bttn08.Text = "."
        Me.Bttn08.UseVisualStyleBackColor = True
        '
        'Bttn0
        '
        Me.Bttn0.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn0.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn0.Location = New System.Drawing.Point(12, 231)
        Me.Bttn0.Name = "Bttn0"
        Me.Bttn0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn0.Size = New System.Drawing.Size(61, 48)
        Me.Bttn0.TabIndex = 0
        Me.Bttn0.Text = "0"
        Me.Bttn0.UseVisualStyleBackColor = True
        '
        'Bttn02
        '
        Me.Bttn02.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn02.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn02.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Bttn02.Location = New System.Drawing.Point(213, 177)
        Me.Bttn02.Name = "Bttn02"
        Me.Bttn02.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn02.Size = New System.Drawing.Size(61, 48)
        Me.Bttn02.TabIndex = 13
        Me.Bttn02.Text = "-"
        Me.Bttn02.UseVisualStyleBackColor = True
        '
        'Bttn01
        '
        Me.Bttn01.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn01.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn01.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Bttn01.Location = New System.Drawing.Point(213, 231)
        Me.Bttn01.Name = "Bttn01"
        Me.Bttn01.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn01.Size = New System.Drawing.Size(61, 48)
        Me.Bttn01.TabIndex = 12
        Me.Bttn01.Text = "+"
        Me.Bttn01.UseVisualStyleBackColor = True
        '
        'Bttn03
        '
        Me.Bttn03.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn03.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn03.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Bttn03.Location = New System.Drawing.Point(213, 123)
        Me.Bttn03.Name = "Bttn03"
        Me.Bttn03.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn03.Size = New System.Drawing.Size(61, 48)
        Me.Bttn03.TabIndex = 14
        Me.Bttn03.Text = "*"
        Me.Bttn03.UseVisualStyleBackColor = True
        '
        'Bttn05
        '
        Me.Bttn05.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn05.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn05.ForeColor = System.Drawing.Color.Purple
        Me.Bttn05.Location = New System.Drawing.Point(280, 231)
        Me.Bttn05.Name = "Bttn05"
        Me.Bttn05.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn05.Size = New System.Drawing.Size(61, 48)
        Me.Bttn05.TabIndex = 16
        Me.Bttn05.Text = "="
        Me.Bttn05.UseVisualStyleBackColor = True
        '
        'Bttn9
        '
        Me.Bttn9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn9.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn9.Location = New System.Drawing.Point(146, 69)
        Me.Bttn9.Name = "Bttn9"
        Me.Bttn9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn9.Size = New System.Drawing.Size(61, 48)
        Me.Bttn9.TabIndex = 11
        Me.Bttn9.Text = "9"
        Me.Bttn9.UseVisualStyleBackColor = True
        '
        'Bttn8
        '
        Me.Bttn8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn8.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn8.Location = New System.Drawing.Point(79, 69)
        Me.Bttn8.Name = "Bttn8"
        Me.Bttn8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn8.Size = New System.Drawing.Size(61, 48)
        Me.Bttn8.TabIndex = 10
        Me.Bttn8.Text = "8"
        Me.Bttn8.UseVisualStyleBackColor = True
        '
        'Bttn7
        '
        Me.Bttn7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn7.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn7.Location = New System.Drawing.Point(12, 69)
        Me.Bttn7.Name = "Bttn7"
        Me.Bttn7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn7.Size = New System.Drawing.Size(61, 48)
        Me.Bttn7.TabIndex = 9
        Me.Bttn7.Text = "7"
        Me.Bttn7.UseVisualStyleBackColor = True
        '
        'Bttn6
        '
        Me.Bttn6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn6.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn6.Location = New System.Drawing.Point(146, 123)
        Me.Bttn6.Name = "Bttn6"
        Me.Bttn6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn6.Size = New System.Drawing.Size(61, 48)
        Me.Bttn6.TabIndex = 8
        Me.Bttn6.Text = "6"
        Me.Bttn6.UseVisualStyleBackColor = True
        '
        'Bttn5
        '
        Me.Bttn5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn5.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn5.Location = New System.Drawing.Point(79, 123)
        Me.Bttn5.Name = "Bttn5"
        Me.Bttn5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn5.Size = New System.Drawing.Size(61, 48)
        Me.Bttn5.TabIndex = 7
        Me.Bttn5.Text = "5"
        Me.Bttn5.UseVisualStyleBackColor = True
        '
        'Bttn4
        '
        Me.Bttn4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn4.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn4.Location = New System.Drawing.Point(12, 123)
        Me.Bttn4.Name = "Bttn4"
        Me.Bttn4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn4.Size = New System.Drawing.Size(61, 48)
        Me.Bttn4.TabIndex = 6
        Me.Bttn4.Text = "4"
        Me.Bttn4.UseVisualStyleBackColor = True
        '
        'Bttn3
        '
        Me.Bttn3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn3.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn3.Location = New System.Drawing.Point(146, 177)
        Me.Bttn3.Name = "Bttn3"
        Me.Bttn3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn3.Size = New System.Drawing.Size(61, 48)
        Me.Bttn3.TabIndex = 5
        Me.Bttn3.Text = "3"
        Me.Bttn3.UseVisualStyleBackColor = True
        '
        'Bttn2
        '
        Me.Bttn2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn2.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn2.Location = New System.Drawing.Point(79, 177)
        Me.Bttn2.Name = "Bttn2"
        Me.Bttn2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn2.Size = New System.Drawing.Size(61, 48)
        Me.Bttn2.TabIndex = 4
        Me.Bttn2.Text = "2"
        Me.Bttn2.UseVisualStyleBackColor = True
        '
        'Bttn1
        '
        Me.Bttn1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Bttn1.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bttn1.Location = New System.Drawing.Point(12, 177)
        Me.Bttn1.Name = "Bttn1"
        Me.Bttn1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Bttn1.Size = New System.Drawing.Size(61, 48)
        Me.Bttn1.TabIndex = 3
        Me.Bttn1.Text = "1"
        Me.Bttn1.UseVisualStyleBackColor = True
        '
        'Calculator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightBlue
        Me.ClientSize = New System.Drawing.Size(354, 290)
        Me.Controls.Add(Me.Bttn10)
        Me.Controls.Add(Me.Bttn09)
        Me.Controls.Add(Me.LBlDisplay)
        Me.Controls.Add(Me.Bttn07)
        Me.Controls.Add(Me.Bttn06)
        Me.Controls.Add(Me.Bttn04)
        Me.Controls.Add(Me.Bttn08)
        Me.Controls.Add(Me.Bttn0)
        Me.Controls.Add(Me.Bttn02)
        Me.Controls.Add(Me.Bttn01)
        Me.Controls.Add(Me.Bttn03)
        Me.Controls.Add(Me.Bttn05)
        Me.Controls.Add(Me.Bttn9)
        Me.Controls.Add(Me.Bttn8)
        Me.Controls.Add(Me.Bttn7)
        Me.Controls.Add(Me.Bttn6)
        Me.Controls.Add(Me.Bttn5)
        Me.Controls.Add(Me.Bttn4)
        Me.Controls.Add(Me.Bttn3)
        Me.Controls.Add(Me.Bttn2)
        Me.Controls.Add(Me.Bttn1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Calculator"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Virtual Numeric Key Pad ..."
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Bttn10 As System.Windows.Forms.Button
    Friend WithEvents Bttn09 As System.Windows.Forms.Button
    Friend WithEvents LBlDisplay As System.Windows.Forms.Label
    Friend WithEvents Bttn07 As System.Windows.Forms.Button
    Friend WithEvents Bttn06 As System.Windows.Forms.Button
    Friend WithEvents Bttn04 As System.Windows.Forms.Button
    Friend WithEvents Bttn08 As System.Windows.Forms.Button
    Friend WithEvents Bttn0 As System.Windows.Forms.Button
    Friend WithEvents Bttn02 As System.Windows.Forms.Button
    Friend WithEvents Bttn01 As System.Windows.Forms.Button
    Friend WithEvents Bttn03 As System.Windows.Forms.Button
    Friend WithEvents Bttn05 As System.Windows.Forms.Button
    Friend WithEvents Bttn9 As System.Windows.Forms.Button
    Friend WithEvents Bttn8 As System.Windows.Forms.Button
    Friend WithEvents Bttn7 As System.Windows.Forms.Button
    Friend WithEvents Bttn6 As System.Windows.Forms.Button
    Friend WithEvents Bttn5 As System.Windows.Forms.Button
    Friend WithEvents Bttn4 As System.Windows.Forms.Button
    Friend WithEvents Bttn3 As System.Windows.Forms.Button
    Friend WithEvents Bttn2 As System.Windows.Forms.Button
    Friend WithEvents Bttn1 As System.Windows.Forms.Button

End Class
