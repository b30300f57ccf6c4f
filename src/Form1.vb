''' <summary>
''' The form stays minimized and off the taskbar, so the tray icon's menu is how the user reaches
''' the other windows.
''' </summary>
Public Class Form1

    Private Sub SQLTool終了ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SQLTool終了ToolStripMenuItem.Click
        ' Application.Exit closes every open form and ends the message loop, not just this
        ' launcher.
        ' Hidden first: Mono finalizes a visible NotifyIcon at shutdown and removes it from the
        ' tray over the closed X connection, which hangs or crashes the ending process.
        NotifyIcon1.Visible = False
        Application.Exit()
    End Sub

    Private Sub フィールド検索ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles フィールド検索ToolStripMenuItem.Click
        ' Show is modeless, so the tray menu stays usable while this window is open.
        frmField.TopLevel = True
        frmField.Show()
    End Sub

    Private Sub テーブル情報取得ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles テーブル情報取得ToolStripMenuItem.Click
        frmTABLE.TopLevel = True
        frmTABLE.Show()
    End Sub

    Private Sub 接続ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 接続ToolStripMenuItem.Click
        frmLOGIN.TopLevel = True
        frmLOGIN.Show()

    End Sub

    Private Sub ストアード情報取得ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ストアード情報取得ToolStripMenuItem.Click
        frmSP.TopLevel = True
        frmSP.Show()
    End Sub


    Private Sub ビュー情報取得ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ビュー情報取得ToolStripMenuItem.Click
        frmVIEW.TopLevel = True
        frmVIEW.Show()
    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        frmDOC.TopLevel = True
        frmDOC.Show()
    End Sub
End Class
