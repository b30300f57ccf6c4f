<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSP
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSP))
        Me.txtCopy = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnF7 = New System.Windows.Forms.Button
        Me.btnF5 = New System.Windows.Forms.Button
        Me.btnF4 = New System.Windows.Forms.Button
        Me.btnF3 = New System.Windows.Forms.Button
        Me.btnF2 = New System.Windows.Forms.Button
        Me.btnF1 = New System.Windows.Forms.Button
        Me.txtFmt = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnRead = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnFind = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.cboDB = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboSP = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'txtCopy
        '
        Me.txtCopy.AcceptsReturn = True
        Me.txtCopy.AcceptsTab = True
        Me.txtCopy.Location = New System.Drawing.Point(15, 260)
        Me.txtCopy.Multiline = True
        Me.txtCopy.Name = "txtCopy"
        Me.txtCopy.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtCopy.Size = New System.Drawing.Size(528, 163)
        Me.txtCopy.TabIndex = 33
        Me.txtCopy.WordWrap = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 245)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 12)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "結果(&E):"
        '
        'btnF7
        '
        Me.btnF7.Location = New System.Drawing.Point(455, 205)
        Me.btnF7.Name = "btnF7"
        Me.btnF7.Size = New System.Drawing.Size(88, 26)
        Me.btnF7.TabIndex = 31
        Me.btnF7.Text = "ＴＡＢ"
        Me.btnF7.UseVisualStyleBackColor = True
        '
        'btnF5
        '
        Me.btnF5.Location = New System.Drawing.Point(367, 205)
        Me.btnF5.Name = "btnF5"
        Me.btnF5.Size = New System.Drawing.Size(88, 26)
        Me.btnF5.TabIndex = 30
        Me.btnF5.Text = "括弧サイズ"
        Me.btnF5.UseVisualStyleBackColor = True
        '
        'btnF4
        '
        Me.btnF4.Location = New System.Drawing.Point(279, 205)
        Me.btnF4.Name = "btnF4"
        Me.btnF4.Size = New System.Drawing.Size(88, 26)
        Me.btnF4.TabIndex = 29
        Me.btnF4.Text = "フィールドサイズ"
        Me.btnF4.UseVisualStyleBackColor = True
        '
        'btnF3
        '
        Me.btnF3.Location = New System.Drawing.Point(191, 205)
        Me.btnF3.Name = "btnF3"
        Me.btnF3.Size = New System.Drawing.Size(88, 26)
        Me.btnF3.TabIndex = 28
        Me.btnF3.Text = "フィールドタイプ"
        Me.btnF3.UseVisualStyleBackColor = True
        '
        'btnF2
        '
        Me.btnF2.Location = New System.Drawing.Point(103, 205)
        Me.btnF2.Name = "btnF2"
        Me.btnF2.Size = New System.Drawing.Size(88, 26)
        Me.btnF2.TabIndex = 27
        Me.btnF2.Text = "フィールド名"
        Me.btnF2.UseVisualStyleBackColor = True
        '
        'btnF1
        '
        Me.btnF1.Location = New System.Drawing.Point(15, 205)
        Me.btnF1.Name = "btnF1"
        Me.btnF1.Size = New System.Drawing.Size(88, 26)
        Me.btnF1.TabIndex = 26
        Me.btnF1.Text = "ストアード名"
        Me.btnF1.UseVisualStyleBackColor = True
        '
        'txtFmt
        '
        Me.txtFmt.AcceptsReturn = True
        Me.txtFmt.AcceptsTab = True
        Me.txtFmt.Location = New System.Drawing.Point(15, 119)
        Me.txtFmt.Multiline = True
        Me.txtFmt.Name = "txtFmt"
        Me.txtFmt.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFmt.Size = New System.Drawing.Size(528, 80)
        Me.txtFmt.TabIndex = 25
        Me.txtFmt.WordWrap = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 12)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "書式(&E):"
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(438, 70)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(105, 26)
        Me.btnRead.TabIndex = 23
        Me.btnRead.Text = "書式読込(&R)"
        Me.btnRead.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(438, 45)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(105, 26)
        Me.btnSave.TabIndex = 22
        Me.btnSave.Text = "書式保存(&S)"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(438, 16)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(105, 26)
        Me.btnFind.TabIndex = 21
        Me.btnFind.Text = "作成(&G)"
        Me.btnFind.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 12)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "ストアード名(&S)："
        '
        'cboDB
        '
        Me.cboDB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDB.FormattingEnabled = True
        Me.cboDB.Location = New System.Drawing.Point(15, 27)
        Me.cboDB.Name = "cboDB"
        Me.cboDB.Size = New System.Drawing.Size(234, 20)
        Me.cboDB.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 12)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "データベース名(&D):"
        '
        'cboSP
        '
        Me.cboSP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSP.FormattingEnabled = True
        Me.cboSP.Location = New System.Drawing.Point(15, 70)
        Me.cboSP.Name = "cboSP"
        Me.cboSP.Size = New System.Drawing.Size(234, 20)
        Me.cboSP.TabIndex = 34
        '
        'frmSP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(556, 434)
        Me.Controls.Add(Me.cboSP)
        Me.Controls.Add(Me.txtCopy)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnF7)
        Me.Controls.Add(Me.btnF5)
        Me.Controls.Add(Me.btnF4)
        Me.Controls.Add(Me.btnF3)
        Me.Controls.Add(Me.btnF2)
        Me.Controls.Add(Me.btnF1)
        Me.Controls.Add(Me.txtFmt)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnRead)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnFind)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboDB)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSP"
        Me.Text = "ストアード情報"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtCopy As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnF7 As System.Windows.Forms.Button
    Friend WithEvents btnF5 As System.Windows.Forms.Button
    Friend WithEvents btnF4 As System.Windows.Forms.Button
    Friend WithEvents btnF3 As System.Windows.Forms.Button
    Friend WithEvents btnF2 As System.Windows.Forms.Button
    Friend WithEvents btnF1 As System.Windows.Forms.Button
    Friend WithEvents txtFmt As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnRead As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboDB As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboSP As System.Windows.Forms.ComboBox
End Class
