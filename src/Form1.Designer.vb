<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuItem8 = New System.Windows.Forms.ToolStripMenuItem
        Me.ストアード情報取得ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ビュー情報取得ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.テーブル情報取得ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.フィールド検索ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.接続ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.SQLTool終了ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "SQLTool2005"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem8, Me.ストアード情報取得ToolStripMenuItem, Me.ビュー情報取得ToolStripMenuItem, Me.テーブル情報取得ToolStripMenuItem, Me.フィールド検索ToolStripMenuItem, Me.接続ToolStripMenuItem, Me.ToolStripMenuItem1, Me.SQLTool終了ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(164, 164)
        '
        'MenuItem8
        '
        Me.MenuItem8.Name = "MenuItem8"
        Me.MenuItem8.Size = New System.Drawing.Size(163, 22)
        Me.MenuItem8.Text = "ドキュメント"
        '
        'ストアード情報取得ToolStripMenuItem
        '
        Me.ストアード情報取得ToolStripMenuItem.Name = "ストアード情報取得ToolStripMenuItem"
        Me.ストアード情報取得ToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.ストアード情報取得ToolStripMenuItem.Text = "ストアード情報取得"
        '
        'ビュー情報取得ToolStripMenuItem
        '
        Me.ビュー情報取得ToolStripMenuItem.Name = "ビュー情報取得ToolStripMenuItem"
        Me.ビュー情報取得ToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.ビュー情報取得ToolStripMenuItem.Text = "ビュー情報取得"
        '
        'テーブル情報取得ToolStripMenuItem
        '
        Me.テーブル情報取得ToolStripMenuItem.Name = "テーブル情報取得ToolStripMenuItem"
        Me.テーブル情報取得ToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.テーブル情報取得ToolStripMenuItem.Text = "テーブル情報取得"
        '
        'フィールド検索ToolStripMenuItem
        '
        Me.フィールド検索ToolStripMenuItem.Name = "フィールド検索ToolStripMenuItem"
        Me.フィールド検索ToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.フィールド検索ToolStripMenuItem.Text = "フィールド検索"
        '
        '接続ToolStripMenuItem
        '
        Me.接続ToolStripMenuItem.Name = "接続ToolStripMenuItem"
        Me.接続ToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.接続ToolStripMenuItem.Text = "接続設定"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(160, 6)
        '
        'SQLTool終了ToolStripMenuItem
        '
        Me.SQLTool終了ToolStripMenuItem.Name = "SQLTool終了ToolStripMenuItem"
        Me.SQLTool終了ToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.SQLTool終了ToolStripMenuItem.Text = "SQLTool終了"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Name = "Form1"
        Me.ShowInTaskbar = False
        Me.Text = "frmMain"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ストアード情報取得ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ビュー情報取得ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents テーブル情報取得ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents フィールド検索ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 接続ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SQLTool終了ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
