<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmField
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmField))
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboDB = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtFld = New System.Windows.Forms.TextBox
        Me.btnFind = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnRead = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtFmt = New System.Windows.Forms.TextBox
        Me.btnF1 = New System.Windows.Forms.Button
        Me.btnF2 = New System.Windows.Forms.Button
        Me.btnF3 = New System.Windows.Forms.Button
        Me.btnF4 = New System.Windows.Forms.Button
        Me.btnF5 = New System.Windows.Forms.Button
        Me.btnF7 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtCopy = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "データベース名(&D):"
        '
        'cboDB
        '
        Me.cboDB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDB.FormattingEnabled = True
        Me.cboDB.Location = New System.Drawing.Point(12, 26)
        Me.cboDB.Name = "cboDB"
        Me.cboDB.Size = New System.Drawing.Size(234, 20)
        Me.cboDB.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "フィールド名(&F):"
        '
        'txtFld
        '
        Me.txtFld.Location = New System.Drawing.Point(12, 69)
        Me.txtFld.Name = "txtFld"
        Me.txtFld.Size = New System.Drawing.Size(234, 19)
        Me.txtFld.TabIndex = 3
        '
        'btnFind
        '
        Me.btnFind.Location = New System.Drawing.Point(435, 15)
        Me.btnFind.Name = "btnFind"
        Me.btnFind.Size = New System.Drawing.Size(105, 26)
        Me.btnFind.TabIndex = 4
        Me.btnFind.Text = "作成(&G)"
        Me.btnFind.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(435, 44)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(105, 26)
        Me.btnSave.TabIndex = 5
        Me.btnSave.Text = "書式保存(&S)"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(435, 69)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(105, 26)
        Me.btnRead.TabIndex = 6
        Me.btnRead.Text = "書式読込(&R)"
        Me.btnRead.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 103)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 12)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "書式(&E):"
        '
        'txtFmt
        '
        Me.txtFmt.AcceptsReturn = True
        Me.txtFmt.AcceptsTab = True
        Me.txtFmt.Location = New System.Drawing.Point(12, 118)
        Me.txtFmt.Multiline = True
        Me.txtFmt.Name = "txtFmt"
        Me.txtFmt.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFmt.Size = New System.Drawing.Size(528, 80)
        Me.txtFmt.TabIndex = 8
        Me.txtFmt.WordWrap = False
        '
        'btnF1
        '
        Me.btnF1.Location = New System.Drawing.Point(12, 204)
        Me.btnF1.Name = "btnF1"
        Me.btnF1.Size = New System.Drawing.Size(88, 26)
        Me.btnF1.TabIndex = 9
        Me.btnF1.Text = "テーブル名"
        Me.btnF1.UseVisualStyleBackColor = True
        '
        'btnF2
        '
        Me.btnF2.Location = New System.Drawing.Point(100, 204)
        Me.btnF2.Name = "btnF2"
        Me.btnF2.Size = New System.Drawing.Size(88, 26)
        Me.btnF2.TabIndex = 10
        Me.btnF2.Text = "フィールド名"
        Me.btnF2.UseVisualStyleBackColor = True
        '
        'btnF3
        '
        Me.btnF3.Location = New System.Drawing.Point(188, 204)
        Me.btnF3.Name = "btnF3"
        Me.btnF3.Size = New System.Drawing.Size(88, 26)
        Me.btnF3.TabIndex = 11
        Me.btnF3.Text = "フィールドタイプ"
        Me.btnF3.UseVisualStyleBackColor = True
        '
        'btnF4
        '
        Me.btnF4.Location = New System.Drawing.Point(276, 204)
        Me.btnF4.Name = "btnF4"
        Me.btnF4.Size = New System.Drawing.Size(88, 26)
        Me.btnF4.TabIndex = 12
        Me.btnF4.Text = "フィールドサイズ"
        Me.btnF4.UseVisualStyleBackColor = True
        '
        'btnF5
        '
        Me.btnF5.Location = New System.Drawing.Point(364, 204)
        Me.btnF5.Name = "btnF5"
        Me.btnF5.Size = New System.Drawing.Size(88, 26)
        Me.btnF5.TabIndex = 13
        Me.btnF5.Text = "括弧サイズ"
        Me.btnF5.UseVisualStyleBackColor = True
        '
        'btnF7
        '
        Me.btnF7.Location = New System.Drawing.Point(452, 204)
        Me.btnF7.Name = "btnF7"
        Me.btnF7.Size = New System.Drawing.Size(88, 26)
        Me.btnF7.TabIndex = 14
        Me.btnF7.Text = "ＴＡＢ"
        Me.btnF7.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 244)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 12)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "結果(&E):"
        '
        'txtCopy
        '
        Me.txtCopy.AcceptsReturn = True
        Me.txtCopy.AcceptsTab = True
        Me.txtCopy.Location = New System.Drawing.Point(12, 259)
        Me.txtCopy.Multiline = True
        Me.txtCopy.Name = "txtCopy"
        Me.txtCopy.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtCopy.Size = New System.Drawing.Size(528, 163)
        Me.txtCopy.TabIndex = 16
        Me.txtCopy.WordWrap = False
        '
        'frmField
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(556, 434)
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
        Me.Controls.Add(Me.txtFld)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboDB)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmField"
        Me.Text = "フィールド検索"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboDB As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFld As System.Windows.Forms.TextBox
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnRead As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtFmt As System.Windows.Forms.TextBox
    Friend WithEvents btnF1 As System.Windows.Forms.Button
    Friend WithEvents btnF2 As System.Windows.Forms.Button
    Friend WithEvents btnF3 As System.Windows.Forms.Button
    Friend WithEvents btnF4 As System.Windows.Forms.Button
    Friend WithEvents btnF5 As System.Windows.Forms.Button
    Friend WithEvents btnF7 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtCopy As System.Windows.Forms.TextBox
End Class
