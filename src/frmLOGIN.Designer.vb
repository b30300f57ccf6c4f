<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLOGIN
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLOGIN))
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboSQLServer = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtPASS = New System.Windows.Forms.TextBox
        Me.txtUSER = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.opt認証2 = New System.Windows.Forms.RadioButton
        Me.opt認証1 = New System.Windows.Forms.RadioButton
        Me.btnChk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "SQL Server(&S):"
        '
        'cboSQLServer
        '
        Me.cboSQLServer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboSQLServer.FormattingEnabled = True
        Me.cboSQLServer.Location = New System.Drawing.Point(4, 30)
        Me.cboSQLServer.Name = "cboSQLServer"
        Me.cboSQLServer.Size = New System.Drawing.Size(341, 20)
        Me.cboSQLServer.Sorted = True
        Me.cboSQLServer.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtPASS)
        Me.GroupBox1.Controls.Add(Me.txtUSER)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.opt認証2)
        Me.GroupBox1.Controls.Add(Me.opt認証1)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 72)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(341, 119)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "サーバーにログオンする"
        '
        'txtPASS
        '
        Me.txtPASS.Enabled = False
        Me.txtPASS.Location = New System.Drawing.Point(110, 86)
        Me.txtPASS.MaxLength = 24
        Me.txtPASS.Name = "txtPASS"
        Me.txtPASS.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPASS.Size = New System.Drawing.Size(218, 19)
        Me.txtPASS.TabIndex = 6
        '
        'txtUSER
        '
        Me.txtUSER.Enabled = False
        Me.txtUSER.Location = New System.Drawing.Point(110, 63)
        Me.txtUSER.MaxLength = 24
        Me.txtUSER.Name = "txtUSER"
        Me.txtUSER.Size = New System.Drawing.Size(218, 19)
        Me.txtUSER.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(29, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "パスワード(&P):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "ユーザー名(&U):"
        '
        'opt認証2
        '
        Me.opt認証2.AutoSize = True
        Me.opt認証2.Location = New System.Drawing.Point(15, 40)
        Me.opt認証2.Name = "opt認証2"
        Me.opt認証2.Size = New System.Drawing.Size(158, 16)
        Me.opt認証2.TabIndex = 2
        Me.opt認証2.Text = "SQL Server 認証を使用(&Q)"
        Me.opt認証2.UseVisualStyleBackColor = True
        '
        'opt認証1
        '
        Me.opt認証1.AutoSize = True
        Me.opt認証1.Checked = True
        Me.opt認証1.Location = New System.Drawing.Point(15, 18)
        Me.opt認証1.Name = "opt認証1"
        Me.opt認証1.Size = New System.Drawing.Size(145, 16)
        Me.opt認証1.TabIndex = 1
        Me.opt認証1.TabStop = True
        Me.opt認証1.Text = "Windows 認証を使用(&W)"
        Me.opt認証1.UseVisualStyleBackColor = True
        '
        'btnChk
        '
        Me.btnChk.Location = New System.Drawing.Point(4, 237)
        Me.btnChk.Name = "btnChk"
        Me.btnChk.Size = New System.Drawing.Size(98, 23)
        Me.btnChk.TabIndex = 3
        Me.btnChk.Text = "接続の確認(&T)"
        Me.btnChk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(242, 238)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(103, 22)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(133, 238)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(103, 22)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'frmLOGIN
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(352, 273)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnChk)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cboSQLServer)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLOGIN"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SQL Tool(SQL Server 2005用)"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboSQLServer As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPASS As System.Windows.Forms.TextBox
    Friend WithEvents txtUSER As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents opt認証2 As System.Windows.Forms.RadioButton
    Friend WithEvents opt認証1 As System.Windows.Forms.RadioButton
    Friend WithEvents btnChk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
