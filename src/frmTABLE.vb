' Builds text from the columns of a SQL Server table using a user-written format, and copies the
' result to the clipboard. Loading the form lists the server's databases in cboDB. Choosing a
' database fills cboTABLE with its tables. The Find button reads each column of the chosen table
' and turns it into one output line through 置換. The format box takes placeholder tokens from the
' F-buttons. The last database, table and format are stored in My.Settings when Find runs, and
' restored on the next load.
Imports System.Data.SqlClient

Public Class frmTABLE
    ''' <summary>
    ''' 読み込み
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">イベント データを格納している EventArgs</param>
    Private Sub frmTABLE_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strSQL As String = ""
        Try
            '新しい接続を設定
            Using oConnection As New SqlConnection() '接続(セッション)オブジェクトを作成
                ' The database list comes from a connection built with the name "master".
                oConnection.ConnectionString = DB.ConnectionString("master")
                oConnection.Open()
                ' ServerVersion is a string. Only a version that starts with "09" (the 2005
                ' branch) uses the sys.databases catalog view. Any other version, older or newer,
                ' takes the sysdatabases branch.
                If oConnection.ServerVersion.StartsWith("09") Then
                    '2005用
                    strSQL = "select name from sys.databases order by name"
                Else
                    strSQL = "select name from sysdatabases order by name"
                End If
                Using oCommand As New SqlCommand
                    With oCommand '*** SQLコマンドの設定
                        .CommandText = strSQL
                        .CommandType = CommandType.Text
                        .Connection = oConnection
                    End With
                    Dim oReader As SqlDataReader = oCommand.ExecuteReader
                    ' The list is cleared just before it is refilled. If the connection or the
                    ' query fails, the catch is reached before this line, and the list keeps
                    ' whatever it held before.
                    cboDB.Items.Clear()
                    Do While oReader.Read '*** データがある間は繰り返し処理
                        cboDB.Items.Add(TOOL.GetDbNull(oReader!name))
                    Loop
                    oReader.Close()
                End Using
                oConnection.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try
        ' This runs after the try block, so it runs even when listing failed. It must come before
        ' the table line. If the saved database is in the list, selecting it raises
        ' cboDB_SelectedIndexChanged, which fills cboTABLE, and only then can the saved table be
        ' found in that list.
        cboDB.SelectedItem = My.Settings.TABLE最終デバイス
        cboTABLE.SelectedItem = My.Settings.TABLEテーブル
        txtFmt.Text = My.Settings.TABLEFormat
    End Sub
    ''' <summary>
    ''' データベース選択変更
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">イベント データを格納している EventArgs</param>
    Private Sub cboDB_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDB.SelectedIndexChanged
        ' The table list is cleared before the connection is attempted. A database that cannot be
        ' opened or queried therefore leaves the list empty instead of showing tables from the
        ' previous database.
        cboTABLE.Items.Clear()
        Dim oConnection As SqlConnection
        Dim oCommand As SqlCommand
        Dim oReader As SqlDataReader
        Dim strSQL As String = ""

        oConnection = New SqlConnection()
        oCommand = New SqlCommand()
        Try
            ' The database name is read from the combo text, so the table list always follows the
            ' current selection.
            oConnection.ConnectionString = DB.ConnectionString(cboDB.Text)
            oConnection.Open()
            If oConnection.ServerVersion.StartsWith("09") Then
                '2005
                strSQL &= "select tbl.name AS name"
                strSQL &= " FROM sys.tables AS tbl"
                strSQL &= " WHERE"
                ' The CASE yields 1 for tables shipped with the server and for tables marked with
                ' the microsoft_database_tools_support extended property. Only rows whose value
                ' casts to bit 0 are kept, so the list holds just the user's own tables, sorted by
                ' name.
                strSQL &= " (CAST("
                strSQL &= "  case "
                strSQL &= "     when tbl.is_ms_shipped = 1 then 1"
                strSQL &= "     when ("
                strSQL &= "         select "
                strSQL &= "             major_id "
                strSQL &= "         from "
                strSQL &= "             sys.extended_properties "
                strSQL &= "         where "
                strSQL &= "             major_id = tbl.object_id and "
                strSQL &= "             minor_id = 0 and "
                strSQL &= "             class = 1 and "
                strSQL &= "             name = N'microsoft_database_tools_support') "
                strSQL &= "         is not null then 1"
                strSQL &= "     else 0"
                strSQL &= " end          "
                strSQL &= "              AS bit)=0)"
                strSQL &= " ORDER BY tbl.name asc"

            Else
                '2000
                strSQL &= "select o.name"
                strSQL &= " from sysobjects o"
                strSQL &= " where OBJECTPROPERTY(o.id, N'IsUserTable') = 1"
            End If
            With oCommand '*** SQLコマンドの設定
                .CommandText = strSQL
                .CommandType = CommandType.Text
                .Connection = oConnection
            End With
            oReader = oCommand.ExecuteReader
            Do While oReader.Read '*** データがある間は繰り返し処理
                cboTABLE.Items.Add(TOOL.GetDbNull(oReader!name))
            Loop
            oReader.Close()
            oConnection.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        Finally
            ' Dispose runs in Finally, so the connection is released whether the query succeeded
            ' or the error box was shown.
            oConnection.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Fxボタン
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">イベント データを格納している EventArgs</param>
    Private Sub btnFx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnF1.Click, btnF2.Click, btnF3.Click, btnF4.Click, btnF5.Click, btnF7.Click

        ' One handler serves all the F-buttons and picks the token by button name. SelectedText
        ' replaces any selection, or inserts at the caret when nothing is selected.
        Dim btn As Button = CType(sender, Button)
        Select Case btn.Name
            Case "btnF1"
                txtFmt.SelectedText = "{TABLE}"
            Case "btnF2"
                txtFmt.SelectedText = "{FIELD}"
            Case "btnF3"
                txtFmt.SelectedText = "{TYPE}"
            Case "btnF4"
                txtFmt.SelectedText = "{SIZE}"
            Case "btnF5"
                txtFmt.SelectedText = "{CHARSIZE()}"
            Case "btnF6"
                txtFmt.SelectedText = "{CHARSIZE}"
            Case "btnF7"
                txtFmt.SelectedText = "{TAB}"
        End Select
        ' Focus goes back to the format box, so the user can keep typing after the inserted token.
        txtFmt.Focus()
    End Sub
    ''' <summary>
    ''' 検索
    ''' </summary>
    ''' <param name="sender">イベントソース</param>
    ''' <param name="e">イベント データを格納している EventArgs</param>
    Private Sub btnFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFind.Click
        ' Find needs a chosen database. The method returns before the wait cursor is set, so no
        ' cursor reset is needed on this path.
        If cboDB.SelectedIndex = -1 Then
            MsgBox("データベースを選択してください。", MsgBoxStyle.Information, "検索")
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Dim strSQL As String = ""
        Dim str文字行 As New Text.StringBuilder
        Try
            '新しい接続を設定
            Using oConnection As New SqlConnection() '接続(セッション)オブジェクトを作成
                oConnection.ConnectionString = DB.ConnectionString(cboDB.Text)
                '接続(セッション)を作成
                oConnection.Open()
                If oConnection.ServerVersion.StartsWith("09") Then
                    strSQL &= "SELECT   tbl.name    AS TBL,"
                    strSQL &= "         clmns.name  AS FLD,"
                    strSQL &= "         usrt.name   AS TYP,"
                    strSQL &= "         clmns.precision AS precision,"
                    strSQL &= "         clmns.scale     AS scale,"
                    ' For nchar and nvarchar, max_length counts bytes, so it is halved to give
                    ' characters. For example, nvarchar(50) has max_length 100, which gives
                    ' FLDSIZE 50. A max_length of -1 (the max types) is left as -1.
                    strSQL &= " CAST(CASE WHEN baset.name IN (N'nchar', N'nvarchar') AND clmns.max_length <> -1 THEN clmns.max_length/2 ELSE clmns.max_length END AS int) AS [FLDSIZE]"
                    strSQL &= " FROM sys.tables AS tbl"
                    strSQL &= " INNER JOIN sys.all_columns AS clmns ON clmns.object_id=tbl.object_id "
                    strSQL &= " LEFT OUTER JOIN sys.types AS usrt ON usrt.user_type_id = clmns.user_type_id"
                    ' This second join to sys.types keeps only system types, so for a column of an
                    ' alias type, baset holds the underlying base type. The nchar/nvarchar test
                    ' uses that base type, while TYP reports the type name as declared.
                    strSQL &= " LEFT OUTER JOIN sys.types AS baset ON baset.user_type_id = clmns.system_type_id and baset.user_type_id = baset.system_type_id"
                    strSQL &= " WHERE tbl.name = @TableName"
                    strSQL &= " ORDER BY clmns.column_id"
                Else
                    ' In this branch, the same halving is applied to nvarchar, nchar and ntext
                    ' lengths, based on the type name in systypes.
                    strSQL &= "select o.name TBL,c.name FLD,t.name TYP,"
                    strSQL &= " c.xprec [precision],"
                    strSQL &= " c.xscale  [scale],"
                    strSQL &= " (CASE t.name "
                    strSQL &= " WHEN 'nvarchar' THEN c.length / 2 "
                    strSQL &= " WHEN 'nchar' THEN  c.length / 2 "
                    strSQL &= " WHEN 'ntext' THEN  c.length / 2 "
                    strSQL &= " ELSE c.length END ) FLDSIZE"
                    strSQL &= " from sysobjects o"
                    strSQL &= " left join syscolumns c on c.id = o.id"
                    strSQL &= " inner join systypes t on c.xtype = t.xusertype"
                    ' QUOTENAME brackets the table name before object_id resolves it, so names
                    ' containing spaces or other special characters still match.
                    strSQL &= " where o.id = object_id(QUOTENAME(@TableName))"
                    strSQL &= " and OBJECTPROPERTY(o.id, N'IsUserTable') = 1"
                    strSQL &= " order by c.colid"
                End If
                Using oCommand As New SqlCommand
                    With oCommand '*** SQLコマンドの設定
                        .CommandText = strSQL
                        .CommandType = CommandType.Text
                        .Connection = oConnection
                        ' CStr of an empty selection concatenated with "" gives an empty string,
                        ' so the parameter always has a value. With no table chosen, the query
                        ' simply returns no rows.
                        .Parameters.AddWithValue("@TableName", CStr(cboTABLE.SelectedItem) & "")
                    End With
                    Dim oReader As SqlDataReader = oCommand.ExecuteReader
                    Do While oReader.Read '*** データがある間は繰り返し処理
                        ' Each column becomes one line. The format text is passed to 置換 together
                        ' with the table name, column name, type, size, precision and scale. For
                        ' precision and scale, 0 is passed as the second argument of GetDbNull.
                        str文字行.AppendLine(置換(txtFmt.Text, GetDbNull(oReader!TBL), _
                            GetDbNull(oReader!FLD), _
                            GetDbNull(oReader!TYP), GetDbNull(oReader!FLDSIZE), GetDbNull(oReader!precision, 0), GetDbNull(oReader!scale, 0)))
                    Loop
                    oReader.Close()
                End Using
                oConnection.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "検索")
        End Try
        ' These steps run after the try block. Lines built before an error are still shown and
        ' copied. Passing True to SetDataObject keeps the text on the clipboard after the
        ' application exits.
        txtCopy.Text = str文字行.ToString
        Clipboard.SetDataObject(str文字行.ToString, True)
        str文字行 = Nothing
        '
        My.Settings.TABLE最終デバイス = cboDB.SelectedItem
        My.Settings.TABLEテーブル = cboTABLE.SelectedItem
        My.Settings.TABLEFormat = txtFmt.Text
        '
        Me.Cursor = Cursors.Default
    End Sub
    '
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        保存(txtFmt)
    End Sub
    '
    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click
        開く(txtFmt)
    End Sub

End Class
