' Lets the user pick a SQL Server, an authentication mode and credentials, test them, and save
' them to My.Settings. On load the form broadcasts a SQL Server Browser query, parses each UDP
' reply into SQLComboItem entries for cboSQLServer, then restores the saved server, user, password
' and mode. btnChk_Click opens a connection to master with the current choices and reads the
' database list to prove access, while btnOK_Click writes the choices back to My.Settings, storing
' the password through TOOL._暗号 that the load handler reverses with TOOL._復号.
' cboSQLServer_DrawItem paints each entry with a version colour swatch beside its name.
Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class frmLOGIN


    ''' <summary>
    ''' Tests the current choices without saving them. A picked list entry supplies its ServerName,
    ''' while typed text (SelectedIndex -1) is used as the server name unchanged; success or the
    ''' exception message is shown in a message box.
    ''' </summary>
    Private Sub btnChk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChk.Click

        Dim svName As String
        Dim user As String
        Dim pass As String

        If (Me.cboSQLServer.SelectedIndex = -1) Then
            svName = Me.cboSQLServer.Text
        Else
            Dim C As SQLComboItem
            C = CType(Me.cboSQLServer.SelectedItem, SQLComboItem)
            svName = C.ServerName
        End If
        user = Me.txtUSER.Text
        pass = Me.txtPASS.Text

        Dim 認証FLG As classDB.認証

        ' Select Case True takes the first checked option; if neither radio button is checked the
        ' mode is none.
        Select Case True
            Case Me.opt認証1.Checked
                認証FLG = classDB.認証.windows認証
            Case Me.opt認証2.Checked
                認証FLG = classDB.認証.SQL認証
            Case Else
                認証FLG = classDB.認証.none
        End Select

        Dim sql As String
        sql = ""

        Try


            Using sqlConnection1 As New SqlConnection
                ' The connection targets the master database, so the test needs no application
                ' database to exist yet.
                sqlConnection1.ConnectionString = TOOL.DB.ConnectionString("master", svName, 認証FLG, user, pass)
                sqlConnection1.Open()

                ' ServerVersion is the server's version text; one starting with "09" picks
                ' sys.databases, any other picks sysdatabases.
                If sqlConnection1.ServerVersion.StartsWith("09") Then
                    '(SQL Server 2005)
                    sql = "select name from sys.databases order by name"
                Else
                    sql = "select name from sysdatabases order by name"
                End If

                Using sqlCommand1 As New SqlCommand
                    With sqlCommand1
                        .CommandText = sql
                        .CommandType = CommandType.Text
                        .Connection = sqlConnection1
                    End With
                    Dim sqlReader1 As SqlDataReader
                    sqlReader1 = sqlCommand1.ExecuteReader()
                    ' Reads through every row without keeping any name; getting past this loop
                    ' means the login could query the database list, and any reader error falls to
                    ' the Catch below.
                    Do

                    Loop While sqlReader1.Read
                    sqlReader1.Close()
                End Using

                sqlConnection1.Close()

                MsgBox("接続が成功しました。", vbInformation, "接続確認")
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, "接続確認")
        End Try
    End Sub

    'SQL Serverログインフォームロード時に、ローカルTCPネットワーク上の SQL2005サーバを検索して
    'コンボボックス(cboSQLServer)に候補を表示する
    Private Sub frmLOGIN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Showing the form and pumping messages first lets it paint before the browse below blocks
        ' the UI thread for at least the one-second receive timeout.
        Me.Show()
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        Try
            ' SQL Server Browser listens on UDP port 1434, and the single byte 2 asks every
            ' instance at My.Settings.BrowserAddress to reply. The 1000 ms receive timeout is
            ' what ends the loop below.
            Using udpClient As UdpClient = New UdpClient()
                Dim sendBytes As Byte() = {2}
                udpClient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, 1000)
                udpClient.Send(sendBytes, sendBytes.Length, My.Settings.BrowserAddress, 1434)


                ' Receive overwrites this endpoint with each sender's address, so replies are
                ' accepted from any host.
                Dim responseEndPoint As IPEndPoint = New IPEndPoint(IPAddress.Any, 0)

                While True
                    Try

                        Dim receiveBytes As Byte() = udpClient.Receive(responseEndPoint)

                        ' startOffSet ends at the index of the first zero byte, or at Length if
                        ' there is none. Example: bytes 05 40 00 followed by text give 2, so
                        ' decoding starts at index 3; a zero at index 0 gives 0 and the reply is
                        ' skipped.
                        Dim startOffSet As Integer = -1

                        For startOffSet = 0 To receiveBytes.Length - 1
                            If receiveBytes(startOffSet) = 0 Then
                                Exit For
                            End If
                        Next

                        ' No zero byte (both length bytes set): the text follows the 0x05 and the
                        ' two-byte length.
                        If startOffSet = receiveBytes.Length Then startOffSet = 2
                        If (startOffSet > 0) Then
                            ' Encoding.Default is the system ANSI code page; everything after the
                            ' offset becomes one string.
                            Dim decoded As String = Encoding.Default.GetString(receiveBytes, startOffSet + 1, receiveBytes.Length - startOffSet - 1)

                            Dim valueNext As Boolean = False
                            Dim SQLServerDic As Dictionary(Of String, String) = New Dictionary(Of String, String)()
                            Dim key As String = ""
                            ' instanceCount is the number of ServerName words seen minus one, so
                            ' -1 means this reply held no instance.
                            Dim instanceCount As Integer = -1

                            ' The text is alternating key;value words. valueNext is True when the
                            ' next word is the value for key, so a value that equals a key name is
                            ' not taken as a key.
                            For Each word As String In Split(decoded, ";")
                                If Not valueNext Then
                                    If word = "ServerName" Then
                                        instanceCount = instanceCount + 1

                                        ' Each ServerName after the first closes the previous
                                        ' instance, which is added before its fields are cleared.
                                        ' An empty or MSSQLSERVER instance name is the default
                                        ' instance, so only the host name is listed; otherwise the
                                        ' entry is host\instance.
                                        If instanceCount > 0 Then
                                            If SQLServerDic("InstanceName").Length = 0 OrElse SQLServerDic("InstanceName") = "MSSQLSERVER" Then
                                                Me.cboSQLServer.Items.Add(New SQLComboItem(SQLServerDic("ServerName").ToString(), SQLServerDic("Version").ToString()))
                                            Else
                                                Me.cboSQLServer.Items.Add(New SQLComboItem(SQLServerDic("ServerName").ToString() & "\" & SQLServerDic("InstanceName").ToString(), SQLServerDic("Version").ToString()))
                                            End If
                                        End If

                                        ' Resetting all three keys keeps a field missing from the
                                        ' next instance from throwing KeyNotFoundException or
                                        ' carrying over the previous instance's value.
                                        SQLServerDic("ServerName") = ""
                                        SQLServerDic("InstanceName") = ""
                                        SQLServerDic("Version") = ""
                                    End If

                                    ' Unknown keys clear valueNext, so their values are read as
                                    ' keys and then dropped. Example:
                                    ' ServerName;PC1;InstanceName;SQLEXPRESS;IsClustered;No;Version;V
                                    ' gives the entry PC1\SQLEXPRESS with Version V.
                                    Select Case word
                                        Case "ServerName", "InstanceName", "Version"
                                            key = word
                                            valueNext = True
                                            Continue For
                                        Case Else
                                            key = ""
                                            valueNext = False
                                    End Select
                                Else
                                    SQLServerDic(key) = word
                                    valueNext = False
                                End If
                            Next

                            ' The last instance has no following ServerName to close it, so it is
                            ' added here.
                            If instanceCount >= 0 Then
                                If SQLServerDic("InstanceName").Length = 0 OrElse SQLServerDic("InstanceName") = "MSSQLSERVER" Then
                                    Me.cboSQLServer.Items.Add(New SQLComboItem(SQLServerDic("ServerName").ToString(), SQLServerDic("Version").ToString()))
                                Else
                                    Me.cboSQLServer.Items.Add(New SQLComboItem(SQLServerDic("ServerName").ToString() & "\" & SQLServerDic("InstanceName").ToString(), SQLServerDic("Version").ToString()))
                                End If
                            End If

                        End If
                    Catch ex As Exception
                        'タイムアウト
                        Exit While
                    End Try
                End While
            End Using
        Catch ex As Exception

        End Try

        ' Saved values are restored after the list is filled; the server is set as text, so a
        ' saved name need not be one of the listed entries.
        Me.cboSQLServer.Text = My.Settings.SQLServer
        Me.txtUSER.Text = My.Settings.USER
        ' An empty stored password is shown as empty without passing through TOOL._復号.
        If My.Settings.PASS.Length = 0 Then
            Me.txtPASS.Text = ""
        Else
            Me.txtPASS.Text = TOOL._復号(My.Settings.PASS)
        End If
        ' The classDB.認証 value written by btnOK_Click. Any other value is reset to none, which
        ' leaves the designer default of Windows authentication.
        Select Case My.Settings.認証
            Case classDB.認証.windows認証
                Me.opt認証1.Checked = True
            Case classDB.認証.SQL認証
                Me.opt認証2.Checked = True
            Case Else
                My.Settings.認証 = classDB.認証.none
        End Select
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Closes without writing anything to My.Settings.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Owner-draws one list entry: a 60-pixel colour swatch holding the version text at the left,
    ''' then the server name beside it.
    ''' </summary>
    Private Sub cboSQLServer_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboSQLServer.DrawItem

        Dim cbo As ComboBox = CType(sender, ComboBox)
        ' -1 comes when there is no item to draw (no selection, or an empty list).
        If e.Index < 0 Then Exit Sub

        ' 描画するフォントの準備
        Dim ft As New Font(e.Font.FontFamily, 8)

        ' ブラシを作成するための色
        Dim brushColor As New Color
        Dim str As String

        Dim C As SQLComboItem = CType(cbo.Items(e.Index), SQLComboItem)

        ' The two appended spaces keep Substring(0, 1) valid when Version is empty; that case
        ' yields a space and LightGray. A Version starting with 8 draws Aqua, one starting with 9
        ' draws Lime.
        str = C.Version & "  "
        Select Case str.Substring(0, 1)
            Case "8"
                brushColor = Color.Aqua
            Case "9"
                brushColor = Color.Lime
            Case Else
                brushColor = Color.LightGray
        End Select

        ' 背景を描画する
        e.DrawBackground()
        ' 領域の指定
        Dim vrect As New Rectangle(2, e.Bounds.Top + 2, 60, e.Bounds.Height - 4)
        ' 指定された色で，四角形の内部全体を描画
        Using br As New SolidBrush(brushColor)
            e.Graphics.FillRectangle(br, vrect)
        End Using
        ' 文字を描画する
        ' ※必要なら Brushes を他の色に変えてもよい
        e.Graphics.DrawString(str, _
            ft, _
            Brushes.Black, _
        New RectangleF(3, e.Bounds.Top + 2, 60, e.Bounds.Height - 4))

        ' Items(e.Index).ToString is SQLComboItem.ToString, that is ServerName, drawn 62 pixels
        ' right of the swatch's left edge.
        e.Graphics.DrawString(cbo.Items(e.Index).ToString, _
            e.Font, _
            Brushes.Black, _
            New RectangleF(e.Bounds.X + vrect.Width + 2, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height))

        e.DrawFocusRectangle()
        ' ft is created on every draw call, so it is disposed here each time.
        ft.Dispose()

    End Sub

    ''' <summary>
    ''' List entry for cboSQLServer. ToString returns ServerName, which is what the combo box shows
    ''' as its text and what DrawItem writes; Version only colours the swatch and is saved by
    ''' btnOK_Click.
    ''' </summary>
    Public Structure SQLComboItem
        Public ServerName As String
        Public Version As String

        Public Overrides Function ToString() As String
            Return Me.ServerName
        End Function

        Public Sub New(ByVal S As String, ByVal v As String)
            Me.ServerName = S
            Me.Version = v
        End Sub

    End Structure

    ''' <summary>
    ''' Windows authentication uses the current account, so the user and password boxes are
    ''' disabled; each of these handlers runs on every Checked change of its own button, unchecking
    ''' included.
    ''' </summary>
    Private Sub opt認証1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt認証1.CheckedChanged
        Me.txtUSER.Enabled = False
        Me.txtPASS.Enabled = False
    End Sub
    Private Sub opt認証2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt認証2.CheckedChanged
        Me.txtUSER.Enabled = True
        Me.txtPASS.Enabled = True
    End Sub

    ''' <summary>
    ''' Saves the choices for later use. A typed server has no known version, so SQLVersion is
    ''' cleared; a listed one stores both its ServerName and its Version.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If (Me.cboSQLServer.SelectedIndex = -1) Then
            My.Settings.SQLServer = Me.cboSQLServer.Text
            My.Settings.SQLVersion = ""
        Else
            My.Settings.SQLServer = CType(Me.cboSQLServer.SelectedItem, SQLComboItem).ServerName
            My.Settings.SQLVersion = CType(Me.cboSQLServer.SelectedItem, SQLComboItem).Version
        End If

        My.Settings.USER = Me.txtUSER.Text
        ' The password is stored only through TOOL._暗号, and frmLOGIN_Load reverses it with
        ' TOOL._復号.
        My.Settings.PASS = TOOL._暗号(Me.txtPASS.Text)
        ' Same mapping as btnChk_Click; frmLOGIN_Load reads this value back to check the matching
        ' radio button.
        Select Case True
            Case Me.opt認証1.Checked
                My.Settings.認証 = classDB.認証.windows認証
            Case Me.opt認証2.Checked
                My.Settings.認証 = classDB.認証.SQL認証
            Case Else
                My.Settings.認証 = classDB.認証.none
        End Select

        Me.Close()

    End Sub
End Class
