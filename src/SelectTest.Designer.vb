<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectTest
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
        Me.btn1 = New System.Windows.Forms.Button()
        Me.btn2 = New System.Windows.Forms.Button()
        Me.btn3 = New System.Windows.Forms.Button()
        Me.btn4 = New System.Windows.Forms.Button()
        Me.btn5 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btn1
        '
        Me.btn1.Location = New System.Drawing.Point(12, 12)
        Me.btn1.Name = "btn1"
        Me.btn1.Size = New System.Drawing.Size(260, 44)
        Me.btn1.TabIndex = 0
        Me.btn1.Text = ""
        Me.btn1.UseVisualStyleBackColor = True
        Me.btn1.Visible = False
        '
        'btn2
        '
        Me.btn2.Location = New System.Drawing.Point(12, 64)
        Me.btn2.Name = "btn2"
        Me.btn2.Size = New System.Drawing.Size(260, 44)
        Me.btn2.TabIndex = 1
        Me.btn2.Text = ""
        Me.btn2.UseVisualStyleBackColor = True
        Me.btn2.Visible = False
        '
        'btn3
        '
        Me.btn3.Location = New System.Drawing.Point(12, 116)
        Me.btn3.Name = "btn3"
        Me.btn3.Size = New System.Drawing.Size(260, 44)
        Me.btn3.TabIndex = 2
        Me.btn3.Text = ""
        Me.btn3.UseVisualStyleBackColor = True
        Me.btn3.Visible = False
        '
        'btn4
        '
        Me.btn4.Location = New System.Drawing.Point(12, 168)
        Me.btn4.Name = "btn4"
        Me.btn4.Size = New System.Drawing.Size(260, 44)
        Me.btn4.TabIndex = 3
        Me.btn4.Text = ""
        Me.btn4.UseVisualStyleBackColor = True
        Me.btn4.Visible = False
        '
        'btn5
        '
        Me.btn5.Location = New System.Drawing.Point(12, 220)
        Me.btn5.Name = "btn5"
        Me.btn5.Size = New System.Drawing.Size(260, 44)
        Me.btn5.TabIndex = 4
        Me.btn5.Text = ""
        Me.btn5.UseVisualStyleBackColor = True
        Me.btn5.Visible = False
        '
        'SelectTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 272)
        Me.Controls.Add(Me.btn5)
        Me.Controls.Add(Me.btn4)
        Me.Controls.Add(Me.btn3)
        Me.Controls.Add(Me.btn2)
        Me.Controls.Add(Me.btn1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "SelectTest"
        Me.ShowIcon = False
        Me.Text = ""
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn1 As System.Windows.Forms.Button
    Friend WithEvents btn2 As System.Windows.Forms.Button
    Friend WithEvents btn3 As System.Windows.Forms.Button
    Friend WithEvents btn4 As System.Windows.Forms.Button
    Friend WithEvents btn5 As System.Windows.Forms.Button
End Class
