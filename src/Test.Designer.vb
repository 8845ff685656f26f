<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Test
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.lbl3 = New System.Windows.Forms.Label()
        Me.txt1 = New System.Windows.Forms.TextBox()
        Me.txt2 = New System.Windows.Forms.TextBox()
        Me.btn1 = New System.Windows.Forms.Button()
        Me.btn2 = New System.Windows.Forms.Button()
        Me.btn3 = New System.Windows.Forms.Button()
        Me.btn4 = New System.Windows.Forms.Button()
        Me.btn5 = New System.Windows.Forms.Button()
        Me.btn6 = New System.Windows.Forms.Button()
        Me.btn7 = New System.Windows.Forms.Button()
        Me.btn8 = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lbl1
        '
        Me.lbl1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl1.Location = New System.Drawing.Point(9, 36)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(286, 220)
        Me.lbl1.TabIndex = 0
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl2.Location = New System.Drawing.Point(9, 12)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(0, 12)
        Me.lbl2.TabIndex = 1
        '
        'lbl3
        '
        Me.lbl3.AutoSize = True
        Me.lbl3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl3.Location = New System.Drawing.Point(9, 262)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(0, 12)
        Me.lbl3.TabIndex = 2
        '
        'txt1
        '
        Me.txt1.BackColor = System.Drawing.SystemColors.Control
        Me.txt1.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt1.Location = New System.Drawing.Point(9, 320)
        Me.txt1.Multiline = True
        Me.txt1.Name = "txt1"
        Me.txt1.ReadOnly = True
        Me.txt1.Size = New System.Drawing.Size(286, 48)
        Me.txt1.TabIndex = 3
        '
        'txt2
        '
        Me.txt2.BackColor = System.Drawing.SystemColors.Control
        Me.txt2.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt2.Location = New System.Drawing.Point(9, 372)
        Me.txt2.Multiline = True
        Me.txt2.Name = "txt2"
        Me.txt2.ReadOnly = True
        Me.txt2.Size = New System.Drawing.Size(286, 48)
        Me.txt2.TabIndex = 4
        '
        'btn1
        '
        Me.btn1.Location = New System.Drawing.Point(305, 12)
        Me.btn1.Name = "btn1"
        Me.btn1.Size = New System.Drawing.Size(130, 42)
        Me.btn1.TabIndex = 5
        Me.btn1.Text = ""
        Me.btn1.UseVisualStyleBackColor = True
        Me.btn1.Visible = False
        '
        'btn2
        '
        Me.btn2.Location = New System.Drawing.Point(305, 62)
        Me.btn2.Name = "btn2"
        Me.btn2.Size = New System.Drawing.Size(130, 42)
        Me.btn2.TabIndex = 6
        Me.btn2.Text = ""
        Me.btn2.UseVisualStyleBackColor = True
        Me.btn2.Visible = False
        '
        'btn3
        '
        Me.btn3.Location = New System.Drawing.Point(305, 112)
        Me.btn3.Name = "btn3"
        Me.btn3.Size = New System.Drawing.Size(130, 42)
        Me.btn3.TabIndex = 7
        Me.btn3.Text = ""
        Me.btn3.UseVisualStyleBackColor = True
        Me.btn3.Visible = False
        '
        'btn4
        '
        Me.btn4.Location = New System.Drawing.Point(305, 162)
        Me.btn4.Name = "btn4"
        Me.btn4.Size = New System.Drawing.Size(130, 42)
        Me.btn4.TabIndex = 8
        Me.btn4.Text = ""
        Me.btn4.UseVisualStyleBackColor = True
        Me.btn4.Visible = False
        '
        'btn5
        '
        Me.btn5.Location = New System.Drawing.Point(305, 212)
        Me.btn5.Name = "btn5"
        Me.btn5.Size = New System.Drawing.Size(130, 42)
        Me.btn5.TabIndex = 9
        Me.btn5.Text = ""
        Me.btn5.UseVisualStyleBackColor = True
        Me.btn5.Visible = False
        '
        'btn6
        '
        Me.btn6.Location = New System.Drawing.Point(305, 262)
        Me.btn6.Name = "btn6"
        Me.btn6.Size = New System.Drawing.Size(130, 42)
        Me.btn6.TabIndex = 10
        Me.btn6.Text = ""
        Me.btn6.UseVisualStyleBackColor = True
        Me.btn6.Visible = False
        '
        'btn7
        '
        Me.btn7.Location = New System.Drawing.Point(305, 312)
        Me.btn7.Name = "btn7"
        Me.btn7.Size = New System.Drawing.Size(130, 42)
        Me.btn7.TabIndex = 11
        Me.btn7.Text = ""
        Me.btn7.UseVisualStyleBackColor = True
        Me.btn7.Visible = False
        '
        'btn8
        '
        Me.btn8.Location = New System.Drawing.Point(305, 378)
        Me.btn8.Name = "btn8"
        Me.btn8.Size = New System.Drawing.Size(130, 42)
        Me.btn8.TabIndex = 12
        Me.btn8.Text = "終了"
        Me.btn8.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'Test
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(444, 432)
        Me.Controls.Add(Me.btn8)
        Me.Controls.Add(Me.btn7)
        Me.Controls.Add(Me.btn6)
        Me.Controls.Add(Me.btn5)
        Me.Controls.Add(Me.btn4)
        Me.Controls.Add(Me.btn3)
        Me.Controls.Add(Me.btn2)
        Me.Controls.Add(Me.btn1)
        Me.Controls.Add(Me.txt2)
        Me.Controls.Add(Me.txt1)
        Me.Controls.Add(Me.lbl3)
        Me.Controls.Add(Me.lbl2)
        Me.Controls.Add(Me.lbl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "Test"
        Me.ShowIcon = False
        Me.Text = ""
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lbl3 As System.Windows.Forms.Label
    Friend WithEvents txt1 As System.Windows.Forms.TextBox
    Friend WithEvents txt2 As System.Windows.Forms.TextBox
    Friend WithEvents btn1 As System.Windows.Forms.Button
    Friend WithEvents btn2 As System.Windows.Forms.Button
    Friend WithEvents btn3 As System.Windows.Forms.Button
    Friend WithEvents btn4 As System.Windows.Forms.Button
    Friend WithEvents btn5 As System.Windows.Forms.Button
    Friend WithEvents btn6 As System.Windows.Forms.Button
    Friend WithEvents btn7 As System.Windows.Forms.Button
    Friend WithEvents btn8 As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
