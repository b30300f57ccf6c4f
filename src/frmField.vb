' Lists the columns of one SQL Server database's tables and turns each into a line of text built
' from a user-written format. On load the form fills the database list from the master catalog,
' then restores the last search text, database and format from settings. The F buttons insert
' placeholder tokens into the format box. A search queries column metadata in the chosen database
' and feeds each row through 置換; it shows the joined lines, copies them to the clipboard and
' stores the three inputs back in settings for the next load.
Imports System.Data.SqlClient
Imports System.Text

Public Class frmField

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmField_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SQL As String = ""
        Dim dr As SqlDataReader

        Try
            Using cn As New SqlConnection
                cn.ConnectionString = DB.ConnectionString("master")
                cn.Open()
                ' バージョン確認
                If cn.ServerVersion.StartsWith("09") = True Then
                    SQL = "select name from sys.databases order by name"
                Else
                    SQL = "select name from sysdatabases order by name"
                End If
                ' コマンドオブジェクトを作成する
                Using cm As New SqlCommand
                    With cm
                        .CommandText = SQL
                        .CommandType = CommandType.Text
                        .Connection = cn
                    End With
                    ' コマンドを実行し、結果を取り出す
                    dr = cm.ExecuteReader
                    ' The list is cleared first so it holds only the names returned by this query.
                    cboDB.Items.Clear()
                    Do While dr.Read = True
                        cboDB.Items.Add(GetDbNull(dr.Item("name")))
                    Loop
                    dr.Close()
                End Using
                cn.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try

        ' Settings are restored after the Try block, so the inputs come back even when the
        ' database list could not be loaded.
        txtFld.Text = My.Settings.Field検索
        cboDB.SelectedItem = My.Settings.Field最終デバイス
        txtFmt.Text = My.Settings.FieldFormat
    End Sub

    ''' <summary>
    ''' F1～F7ボタン
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnFx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        btnF1.Click, btnF2.Click, btnF3.Click, btnF4.Click, btnF5.Click, btnF7.Click
        ' Dispatches on the control name. Setting SelectedText inserts the token at the caret or
        ' replaces any selected text, and focus returns to the box so typing can continue.
        Select Case CType(sender, Button).Name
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
        txtFmt.Focus()
    End Sub

    ''' <summary>
    ''' 検索
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        ' A SelectedIndex of -1 means no database is chosen, and the search cannot build a
        ' connection without one.
        If cboDB.SelectedIndex = -1 Then
            MsgBox("データベースを選択してください。", MsgBoxStyle.Information, "検索")
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor

        Dim SQL As String = ""
        Dim sb As New StringBuilder
        Dim dr As SqlDataReader

        Try
            Using cn As New SqlConnection
                ' Connects to the chosen database rather than master, so sys.tables and sysobjects
                ' list that database's tables.
                cn.ConnectionString = DB.ConnectionString(cboDB.Text)
                cn.Open()
                ' バージョン確認
                If cn.ServerVersion.StartsWith("09") = True Then
                    SQL &= "SELECT   tbl.name    AS TBL,"
                    SQL &= "         clmns.name  AS FLD,"
                    SQL &= "         usrt.name   AS TYP,"
                    SQL &= "         clmns.precision AS precision,"
                    SQL &= "         clmns.scale     AS scale,"
                    ' max_length is in bytes, so nchar and nvarchar are halved: nvarchar(50) has
                    ' max_length 100 and gives 50. The value -1, used by the max types, is kept
                    ' unchanged.
                    SQL &= " CAST(CASE WHEN baset.name IN (N'nchar', N'nvarchar') AND clmns.max_length <> -1 THEN clmns.max_length/2 ELSE clmns.max_length END AS int) AS [FLDSIZE]"
                    SQL &= " FROM sys.tables AS tbl"
                    ' The column filter is a LIKE on the search text, so % and _ act as wildcards;
                    ' text without them matches only that exact column name.
                    SQL &= " INNER JOIN sys.all_columns AS clmns ON clmns.object_id=tbl.object_id and clmns.name like @fld"
                    SQL &= " LEFT OUTER JOIN sys.types AS usrt ON usrt.user_type_id = clmns.user_type_id"
                    SQL &= " LEFT OUTER JOIN sys.types AS baset ON baset.user_type_id = clmns.system_type_id and baset.user_type_id = baset.system_type_id"
                    ' Rows come out grouped by table, with columns in their defined order.
                    SQL &= " ORDER BY tbl.name ASC,clmns.column_id ASC"
                Else
                    SQL = ""
                    ' This branch also halves ntext, keeps only user tables, and drops rows whose
                    ' left join found no matching column, since c.name is null there.
                    SQL &= "select o.name TBL,c.name FLD,t.name TYP,"
                    SQL &= " c.xprec [precision],"
                    SQL &= " c.xscale  [scale],"
                    SQL &= " (CASE t.name "
                    SQL &= " WHEN 'nvarchar' THEN c.length / 2 "
                    SQL &= " WHEN 'nchar' THEN  c.length / 2 "
                    SQL &= " WHEN 'ntext' THEN  c.length / 2 "
                    SQL &= " ELSE c.length END ) FLDSIZE"
                    SQL &= " from sysobjects o"
                    SQL &= " left join syscolumns c on c.id = o.id and  c.name LIKE @fld"
                    SQL &= " inner join systypes t on c.xtype = t.xusertype"
                    SQL &= " where OBJECTPROPERTY(o.id, N'IsUserTable') = 1"
                    SQL &= " and  not c.name is null"
                End If
                ' コマンドオブジェクトを作成する
                Using cm As New SqlCommand
                    With cm
                        .CommandText = SQL
                        .CommandType = CommandType.Text
                        .Connection = cn
                        ' The search text is bound as a parameter rather than spliced into the SQL
                        ' string.
                        .Parameters.AddWithValue("@fld", txtFld.Text)
                    End With
                    ' コマンドを実行し、結果を取り出す
                    dr = cm.ExecuteReader
                    Do While dr.Read = True
                        ' Each row becomes one output line built by 置換 from the format text and
                        ' the row's values. Precision and scale are passed with 0 as an extra
                        ' argument.
                        sb.AppendLine(置換(txtFmt.Text, GetDbNull(dr.Item("TBL")), GetDbNull(dr.Item("FLD")), GetDbNull(dr.Item("TYP")), GetDbNull(dr.Item("FLDSIZE")), GetDbNull(dr.Item("precision"), 0), GetDbNull(dr.Item("scale"), 0)))
                    Loop
                    dr.Close()
                End Using

                cn.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "検索")
        End Try
        ' After an error, sb still holds any lines read before the failure, possibly none, and
        ' those are shown and copied.
        txtCopy.Text = sb.ToString
        ' Passing True keeps the data on the clipboard after the application exits.
        Clipboard.SetDataObject(sb.ToString, True)
        sb = Nothing

        ' The inputs are saved even after a failed search, because the Catch block does not leave
        ' the method.
        My.Settings.Field最終デバイス = cboDB.SelectedItem
        My.Settings.Field検索 = txtFld.Text
        My.Settings.FieldFormat = txtFmt.Text

        ' The cursor is restored on both the success and the error path.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' 保存
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The format box is handed to TOOL.保存.
        TOOL.保存(txtFmt)
    End Sub

    ''' <summary>
    ''' 読込
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click
        開く(txtFmt)
    End Sub

End Class
