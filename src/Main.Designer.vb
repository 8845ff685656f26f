<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.Strip1 = New System.Windows.Forms.MenuStrip()
        Me.ex = New System.Windows.Forms.ToolStripMenuItem()
        Me.cn = New System.Windows.Forms.ToolStripMenuItem()
        Me.com = New System.Windows.Forms.ToolStripMenuItem()
        Me.key = New System.Windows.Forms.ToolStripMenuItem()
        Me.ヘルプToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.gb1 = New System.Windows.Forms.GroupBox()
        Me.rb5 = New System.Windows.Forms.RadioButton()
        Me.rb4 = New System.Windows.Forms.RadioButton()
        Me.rb3 = New System.Windows.Forms.RadioButton()
        Me.txt1 = New System.Windows.Forms.TextBox()
        Me.Serial1 = New System.IO.Ports.SerialPort(Me.components)
        Me.gb2 = New System.Windows.Forms.GroupBox()
        Me.rb2 = New System.Windows.Forms.RadioButton()
        Me.rb1 = New System.Windows.Forms.RadioButton()
        Me.btn1 = New System.Windows.Forms.Button()
        Me.txt2 = New System.Windows.Forms.TextBox()
        Me.Tim1 = New System.Windows.Forms.Timer(Me.components)
        Me.nbt = New System.Windows.Forms.Button()
        Me.cbt = New System.Windows.Forms.Button()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.cb1 = New System.Windows.Forms.ComboBox()
        Me.cb2 = New System.Windows.Forms.ComboBox()
        Me.zlb = New System.Windows.Forms.Label()
        Me.Monitor_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.Strip1.SuspendLayout()
        Me.gb1.SuspendLayout()
        Me.gb2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Strip1
        '
        Me.Strip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ex, Me.cn, Me.com, Me.key, Me.ヘルプToolStripMenuItem})
        Me.Strip1.Location = New System.Drawing.Point(0, 0)
        Me.Strip1.Name = "Strip1"
        Me.Strip1.Size = New System.Drawing.Size(294, 24)
        Me.Strip1.TabIndex = 10
        Me.Strip1.Text = "MenuStrip1"
        '
        'ex
        '
        Me.ex.AutoToolTip = True
        Me.ex.Name = "ex"
        Me.ex.Size = New System.Drawing.Size(43, 20)
        Me.ex.Text = "終了"
        Me.ex.ToolTipText = "アプリケーションを終了します。"
        '
        'cn
        '
        Me.cn.AutoToolTip = True
        Me.cn.Name = "cn"
        Me.cn.Size = New System.Drawing.Size(43, 20)
        Me.cn.Text = "接続"
        Me.cn.ToolTipText = "シリアルポートを接続/切断します。"
        '
        'com
        '
        Me.com.AutoToolTip = True
        Me.com.Name = "com"
        Me.com.Size = New System.Drawing.Size(67, 20)
        Me.com.Text = "接続設定"
        Me.com.ToolTipText = "シリアルポートの設定を行います。"
        '
        'key
        '
        Me.key.Enabled = False
        Me.key.Name = "key"
        Me.key.Size = New System.Drawing.Size(41, 20)
        Me.key.Text = "Key"
        '
        'ヘルプToolStripMenuItem
        '
        Me.ヘルプToolStripMenuItem.Name = "ヘルプToolStripMenuItem"
        Me.ヘルプToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ヘルプToolStripMenuItem.Text = "ヘルプ"
        '
        'gb1
        '
        Me.gb1.BackColor = System.Drawing.SystemColors.Control
        Me.gb1.Controls.Add(Me.rb5)
        Me.gb1.Controls.Add(Me.rb4)
        Me.gb1.Controls.Add(Me.rb3)
        Me.gb1.Location = New System.Drawing.Point(188, 40)
        Me.gb1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gb1.Name = "gb1"
        Me.gb1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gb1.Size = New System.Drawing.Size(98, 96)
        Me.gb1.TabIndex = 11
        Me.gb1.TabStop = False
        Me.gb1.Text = "機能区分"
        '
        'rb5
        '
        Me.rb5.AutoSize = True
        Me.rb5.BackColor = System.Drawing.Color.Lime
        Me.rb5.Location = New System.Drawing.Point(22, 68)
        Me.rb5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.rb5.Name = "rb5"
        Me.rb5.Size = New System.Drawing.Size(55, 16)
        Me.rb5.TabIndex = 2
        Me.rb5.Text = "操作  "
        Me.rb5.UseVisualStyleBackColor = False
        '
        'rb4
        '
        Me.rb4.AutoSize = True
        Me.rb4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rb4.Location = New System.Drawing.Point(22, 46)
        Me.rb4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.rb4.Name = "rb4"
        Me.rb4.Size = New System.Drawing.Size(55, 16)
        Me.rb4.TabIndex = 1
        Me.rb4.Text = "表示  "
        Me.rb4.UseVisualStyleBackColor = False
        '
        'rb3
        '
        Me.rb3.AutoSize = True
        Me.rb3.BackColor = System.Drawing.Color.Yellow
        Me.rb3.Checked = True
        Me.rb3.Location = New System.Drawing.Point(22, 24)
        Me.rb3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.rb3.Name = "rb3"
        Me.rb3.Size = New System.Drawing.Size(55, 16)
        Me.rb3.TabIndex = 0
        Me.rb3.TabStop = True
        Me.rb3.Text = "確認  "
        Me.rb3.UseVisualStyleBackColor = False
        '
        'txt1
        '
        Me.txt1.BackColor = System.Drawing.SystemColors.Control
        Me.txt1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt1.Cursor = System.Windows.Forms.Cursors.Default
        Me.txt1.Enabled = False
        Me.txt1.Font = New System.Drawing.Font("GungsuhChe", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt1.ForeColor = System.Drawing.SystemColors.Control
        Me.txt1.Location = New System.Drawing.Point(82, 191)
        Me.txt1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txt1.Name = "txt1"
        Me.txt1.ReadOnly = True
        Me.txt1.Size = New System.Drawing.Size(130, 13)
        Me.txt1.TabIndex = 17
        '
        'Serial1
        '
        Me.Serial1.Parity = System.IO.Ports.Parity.Odd
        Me.Serial1.PortName = "COM0"
        Me.Serial1.ReadTimeout = 300
        Me.Serial1.WriteTimeout = 5000
        '
        'gb2
        '
        Me.gb2.BackColor = System.Drawing.SystemColors.Control
        Me.gb2.Controls.Add(Me.rb2)
        Me.gb2.Controls.Add(Me.rb1)
        Me.gb2.Location = New System.Drawing.Point(12, 40)
        Me.gb2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gb2.Name = "gb2"
        Me.gb2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.gb2.Size = New System.Drawing.Size(153, 76)
        Me.gb2.TabIndex = 12
        Me.gb2.TabStop = False
        Me.gb2.Text = "機種選択"
        '
        'rb2
        '
        Me.rb2.AutoSize = True
        Me.rb2.Checked = True
        Me.rb2.Location = New System.Drawing.Point(17, 46)
        Me.rb2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.rb2.Name = "rb2"
        Me.rb2.Size = New System.Drawing.Size(118, 16)
        Me.rb2.TabIndex = 1
        Me.rb2.TabStop = True
        Me.rb2.Text = "ロープ, MRLE, リニア"
        Me.rb2.UseVisualStyleBackColor = True
        '
        'rb1
        '
        Me.rb1.AutoSize = True
        Me.rb1.Location = New System.Drawing.Point(17, 24)
        Me.rb1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.rb1.Name = "rb1"
        Me.rb1.Size = New System.Drawing.Size(76, 16)
        Me.rb1.TabIndex = 0
        Me.rb1.TabStop = True
        Me.rb1.Text = "ECO, 油圧"
        Me.rb1.UseVisualStyleBackColor = True
        '
        'btn1
        '
        Me.btn1.Enabled = False
        Me.btn1.Location = New System.Drawing.Point(12, 123)
        Me.btn1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btn1.Name = "btn1"
        Me.btn1.Size = New System.Drawing.Size(153, 43)
        Me.btn1.TabIndex = 18
        Me.btn1.Text = "決定"
        Me.btn1.UseVisualStyleBackColor = True
        '
        'txt2
        '
        Me.txt2.BackColor = System.Drawing.SystemColors.Control
        Me.txt2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt2.Cursor = System.Windows.Forms.Cursors.Default
        Me.txt2.Enabled = False
        Me.txt2.Font = New System.Drawing.Font("GungsuhChe", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt2.ForeColor = System.Drawing.SystemColors.Control
        Me.txt2.Location = New System.Drawing.Point(82, 209)
        Me.txt2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.txt2.Name = "txt2"
        Me.txt2.ReadOnly = True
        Me.txt2.Size = New System.Drawing.Size(130, 13)
        Me.txt2.TabIndex = 19
        '
        'Tim1
        '
        Me.Tim1.Interval = 1000
        '
        'nbt
        '
        Me.nbt.Location = New System.Drawing.Point(12, 194)
        Me.nbt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.nbt.Name = "nbt"
        Me.nbt.Size = New System.Drawing.Size(45, 35)
        Me.nbt.TabIndex = 20
        Me.nbt.Text = "Num"
        Me.nbt.UseVisualStyleBackColor = True
        '
        'cbt
        '
        Me.cbt.Location = New System.Drawing.Point(241, 191)
        Me.cbt.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cbt.Name = "cbt"
        Me.cbt.Size = New System.Drawing.Size(45, 35)
        Me.cbt.TabIndex = 21
        Me.cbt.Text = "Chr"
        Me.cbt.UseVisualStyleBackColor = True
        '
        'Timer2
        '
        Me.Timer2.Interval = 3000
        '
        'cb1
        '
        Me.cb1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb1.FormattingEnabled = True
        Me.cb1.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "M", "F", "S"})
        Me.cb1.Location = New System.Drawing.Point(13, 170)
        Me.cb1.Name = "cb1"
        Me.cb1.Size = New System.Drawing.Size(59, 20)
        Me.cb1.TabIndex = 22
        '
        'cb2
        '
        Me.cb2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb2.FormattingEnabled = True
        Me.cb2.Items.AddRange(New Object() {"ENTER", "OFF", "ON", "UP", "DOWN", "DISP IN | A", "SEL OUT| B", "             | C", "DISP STATE | D", "ENT CALL | E", "TEST | F", "GO ON", "GO BACK", "CLEAR"})
        Me.cb2.Location = New System.Drawing.Point(171, 164)
        Me.cb2.Name = "cb2"
        Me.cb2.Size = New System.Drawing.Size(115, 20)
        Me.cb2.TabIndex = 23
        '
        'zlb
        '
        Me.zlb.AutoSize = True
        Me.zlb.Location = New System.Drawing.Point(109, 175)
        Me.zlb.Name = "zlb"
        Me.zlb.Size = New System.Drawing.Size(25, 12)
        Me.zlb.TabIndex = 24
        Me.zlb.Text = "Non"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(294, 231)
        Me.Controls.Add(Me.zlb)
        Me.Controls.Add(Me.cb2)
        Me.Controls.Add(Me.cb1)
        Me.Controls.Add(Me.btn1)
        Me.Controls.Add(Me.cbt)
        Me.Controls.Add(Me.nbt)
        Me.Controls.Add(Me.gb2)
        Me.Controls.Add(Me.gb1)
        Me.Controls.Add(Me.Strip1)
        Me.Controls.Add(Me.txt2)
        Me.Controls.Add(Me.txt1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.Strip1
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(310, 270)
        Me.MinimumSize = New System.Drawing.Size(310, 270)
        Me.Name = "Main"
        Me.Text = "TELMERIO メンテナンスツール"
        Me.Strip1.ResumeLayout(False)
        Me.Strip1.PerformLayout()
        Me.gb1.ResumeLayout(False)
        Me.gb1.PerformLayout()
        Me.gb2.ResumeLayout(False)
        Me.gb2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Strip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents gb1 As System.Windows.Forms.GroupBox
    Friend WithEvents cn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents com As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txt1 As System.Windows.Forms.TextBox
    Friend WithEvents ex As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Serial1 As System.IO.Ports.SerialPort
    Friend WithEvents gb2 As System.Windows.Forms.GroupBox
    Friend WithEvents rb5 As System.Windows.Forms.RadioButton
    Friend WithEvents rb4 As System.Windows.Forms.RadioButton
    Friend WithEvents rb3 As System.Windows.Forms.RadioButton
    Friend WithEvents rb2 As System.Windows.Forms.RadioButton
    Friend WithEvents rb1 As System.Windows.Forms.RadioButton
    Friend WithEvents btn1 As System.Windows.Forms.Button
    Friend WithEvents txt2 As System.Windows.Forms.TextBox
    Friend WithEvents ヘルプToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tim1 As System.Windows.Forms.Timer
    Friend WithEvents key As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents nbt As System.Windows.Forms.Button
    Friend WithEvents cbt As System.Windows.Forms.Button
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents cb1 As System.Windows.Forms.ComboBox
    Friend WithEvents cb2 As System.Windows.Forms.ComboBox
    Friend WithEvents zlb As System.Windows.Forms.Label
    Friend WithEvents Monitor_Timer As System.Windows.Forms.Timer

End Class
