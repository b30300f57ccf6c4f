<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDOC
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDOC))
        Me.btnDOC = New System.Windows.Forms.Button
        Me.cboDB = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.dv = New System.Windows.Forms.DataGridView
        Me.選択 = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.テーブル名 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.作成日 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.修正日 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.説明 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar
        Me.btnALL = New System.Windows.Forms.Button
        Me.btnKai = New System.Windows.Forms.Button
        CType(Me.dv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDOC
        '
        Me.btnDOC.Location = New System.Drawing.Point(437, 13)
        Me.btnDOC.Name = "btnDOC"
        Me.btnDOC.Size = New System.Drawing.Size(105, 26)
        Me.btnDOC.TabIndex = 7
        Me.btnDOC.Text = "作成(&G)"
        Me.btnDOC.UseVisualStyleBackColor = True
        '
        'cboDB
        '
        Me.cboDB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDB.FormattingEnabled = True
        Me.cboDB.Location = New System.Drawing.Point(14, 24)
        Me.cboDB.Name = "cboDB"
        Me.cboDB.Size = New System.Drawing.Size(234, 20)
        Me.cboDB.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "データベース名(&D):"
        '
        'dv
        '
        Me.dv.AllowUserToAddRows = False
        Me.dv.AllowUserToDeleteRows = False
        Me.dv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.選択, Me.テーブル名, Me.作成日, Me.修正日, Me.説明})
        Me.dv.Location = New System.Drawing.Point(12, 92)
        Me.dv.Name = "dv"
        Me.dv.RowHeadersVisible = False
        Me.dv.RowTemplate.Height = 21
        Me.dv.Size = New System.Drawing.Size(530, 308)
        Me.dv.TabIndex = 8
        '
        '選択
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.NullValue = "False"
        Me.選択.DefaultCellStyle = DataGridViewCellStyle1
        Me.選択.FalseValue = ""
        Me.選択.HeaderText = "選択"
        Me.選択.IndeterminateValue = ""
        Me.選択.Name = "選択"
        Me.選択.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.選択.TrueValue = ""
        Me.選択.Width = 60
        '
        'テーブル名
        '
        Me.テーブル名.HeaderText = "テーブル名"
        Me.テーブル名.Name = "テーブル名"
        Me.テーブル名.ReadOnly = True
        '
        '作成日
        '
        Me.作成日.HeaderText = "作成日"
        Me.作成日.Name = "作成日"
        Me.作成日.ReadOnly = True
        Me.作成日.Width = 90
        '
        '修正日
        '
        Me.修正日.HeaderText = "修正日"
        Me.修正日.Name = "修正日"
        Me.修正日.ReadOnly = True
        Me.修正日.Width = 90
        '
        '説明
        '
        Me.説明.HeaderText = "説明"
        Me.説明.Name = "説明"
        Me.説明.ReadOnly = True
        Me.説明.Width = 140
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripProgressBar1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 412)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(556, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 9
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(439, 17)
        Me.ToolStripStatusLabel1.Spring = True
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
        '
        'btnALL
        '
        Me.btnALL.Location = New System.Drawing.Point(14, 60)
        Me.btnALL.Name = "btnALL"
        Me.btnALL.Size = New System.Drawing.Size(75, 26)
        Me.btnALL.TabIndex = 10
        Me.btnALL.Text = "全てを選択"
        Me.btnALL.UseVisualStyleBackColor = True
        '
        'btnKai
        '
        Me.btnKai.Location = New System.Drawing.Point(95, 60)
        Me.btnKai.Name = "btnKai"
        Me.btnKai.Size = New System.Drawing.Size(75, 26)
        Me.btnKai.TabIndex = 11
        Me.btnKai.Text = "全てを解除"
        Me.btnKai.UseVisualStyleBackColor = True
        '
        'frmDOC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(556, 434)
        Me.Controls.Add(Me.btnKai)
        Me.Controls.Add(Me.btnALL)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.dv)
        Me.Controls.Add(Me.btnDOC)
        Me.Controls.Add(Me.cboDB)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDOC"
        Me.Text = "ドキュメント"
        CType(Me.dv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnDOC As System.Windows.Forms.Button
    Friend WithEvents cboDB As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dv As System.Windows.Forms.DataGridView
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents btnALL As System.Windows.Forms.Button
    Friend WithEvents btnKai As System.Windows.Forms.Button
    Friend WithEvents 選択 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents テーブル名 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 作成日 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 修正日 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents 説明 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
