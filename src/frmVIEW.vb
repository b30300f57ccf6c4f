' Lists the server's databases, lists the views of the chosen database, and turns the chosen
' view's columns into text by filling a user-edited template once per column. Load fills cboDB and
' then restores the last database, view and template from My.Settings. Choosing a database
' triggers cboDB_SelectedIndexChanged, which refills cboVIEW. The F-buttons insert placeholder
' tokens into txtFmt. btnFind_Click queries the view's columns, passes each one with the template
' to 置換, shows and copies the combined text, and stores the selections so the next Load can
' restore them.
Imports System.Data.SqlClient
Imports System.Text

Public Class frmVIEW

    ''' <summary>
    ''' The database list must be filled before the saved selections are restored at the end,
    ''' because a saved item can only be selected once it exists in cboDB.Items.
    ''' </summary>
    Private Sub frmVIEW_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strSQL As String = ""
        Dim Reader As SqlDataReader

        Try
            Using MyCn As New SqlConnection()
                MyCn.ConnectionString = DB.ConnectionString("master")
                MyCn.Open()

                ' SqlConnection.ServerVersion has the form "09.00.xxxx" for SQL Server 2005, so
                ' only major version 09 uses the catalog views. Every other version string,
                ' including later ones such as "10.50...", falls through to the older
                ' compatibility view sysdatabases.
                If MyCn.ServerVersion.StartsWith("09") Then
                    strSQL = "select name from sys.databases order by name"

                Else
                    strSQL = "select name from sysdatabases order by name"

                End If

                'sysobject取得
                Using MyCm As New SqlCommand()
                    With MyCm
                        .CommandText = strSQL
                        .CommandType = CommandType.Text
                        .Connection = MyCn
                    End With
                    Reader = MyCm.ExecuteReader

                    cboDB.Items.Clear()
                    While Reader.Read
                        cboDB.Items.Add(GetDbNull(Reader.Item("name"), "", "", True))
                    End While

                    Reader.Close()
                End Using


                MyCn.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try

        '前回の情報を戻す
        cboDB.SelectedItem = My.Settings.VIEW最終デバイス
        ' Setting cboDB.SelectedItem on the line above raises cboDB_SelectedIndexChanged, which
        ' fills cboVIEW. The view can therefore only be restored after the database, so these two
        ' lines must stay in this order.
        cboVIEW.SelectedItem = My.Settings.VIEWビュー名
        txtFmt.Text = My.Settings.VIEWFormat
    End Sub

    ''' <summary>
    ''' Runs on each database change, including the one raised from Load, and rebuilds the view list
    ''' for the database named in cboDB.Text.
    ''' </summary>
    Private Sub cboDB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDB.SelectedIndexChanged
        ' The list is cleared before connecting, so a failed connection leaves cboVIEW empty
        ' instead of showing views from the previously selected database.
        cboVIEW.Items.Clear()

        Dim strSQL As String = ""
        Dim Reader As SqlDataReader

        Try
            Using MyCn As New SqlConnection()

                MyCn.ConnectionString = DB.ConnectionString(cboDB.Text)
                MyCn.Open()

                If MyCn.ServerVersion.StartsWith("09") Then
                    'SQL2005の時

                    strSQL &= "SELECT v.name AS [Name]"
                    strSQL &= " FROM sys.all_views AS v"
                    strSQL &= " WHERE"
                    ' Keeps only type V objects and drops views that are either shipped with the
                    ' server (is_ms_shipped = 1) or tagged with the
                    ' microsoft_database_tools_support extended property, so only user views are
                    ' listed.
                    strSQL &= " (v.type = N'V') and "
                    strSQL &= " (CAST("
                    strSQL &= "  case "
                    strSQL &= "     when v.is_ms_shipped = 1 then 1"
                    strSQL &= "     when ("
                    strSQL &= "         select "
                    strSQL &= "             major_id "
                    strSQL &= "         from "
                    strSQL &= "             sys.extended_properties "
                    strSQL &= "         where "
                    strSQL &= "             major_id = v.object_id and "
                    strSQL &= "             minor_id = 0 and "
                    strSQL &= "             class = 1 and "
                    strSQL &= "             name = N'microsoft_database_tools_support') "
                    strSQL &= "         is not null then 1"
                    strSQL &= "     else 0"
                    strSQL &= " end          "
                    strSQL &= "              AS bit)=0)"
                    strSQL &= " ORDER BY [Name] ASC"
                Else
                    ' The pre-2005 branch has no ORDER BY and no shipped-object filter, so here
                    ' the list order is whatever the server returns.
                    strSQL &= "select o.name"
                    strSQL &= " from sysobjects o"
                    strSQL &= " where OBJECTPROPERTY(o.id, N'IsView') = 1"
                End If

                'sysobject取得
                Using MyCm As New SqlCommand()
                    With MyCm
                        .CommandText = strSQL
                        .CommandType = CommandType.Text
                        .Connection = MyCn
                    End With

                    Reader = MyCm.ExecuteReader

                    While Reader.Read
                        cboVIEW.Items.Add(GetDbNull(Reader.Item("name"), "", "", True))
                    End While

                    Reader.Close()
                End Using

                MyCn.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' btnF6 is checked in the Select Case below but is not in this Handles list.
    ''' </summary>
    Private Sub btnFx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnF7.Click, btnF5.Click, btnF4.Click, btnF3.Click, btnF2.Click, btnF1.Click
        Dim strName As String = CType(sender, Button).Name

        Select Case strName
            Case "btnF1"
                ' SelectedText replaces any highlighted text, or inserts the token at the caret
                ' when nothing is highlighted.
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

        ' Focus returns to txtFmt so the caret stays after the inserted token, ready for the next
        ' insertion.
        txtFmt.Focus()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        保存(Me.txtFmt)
    End Sub

    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click
        開く(Me.txtFmt)
    End Sub


    ''' <summary>
    ''' Requires both a database and a view. Each failure message tells the user which choice is
    ''' missing and moves focus to that combo box.
    ''' </summary>
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        If cboDB.SelectedIndex = -1 Then
            MsgBox("データベースを選択してください。", MsgBoxStyle.Information, Me.Text)
            cboDB.Focus()
            Exit Sub
        End If

        If cboVIEW.SelectedIndex = -1 Then
            MsgBox("ビューを選択してください。", MsgBoxStyle.Information, Me.Text)
            cboVIEW.Focus()
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        Dim strSQL As String = ""

        Dim sbText As StringBuilder = New StringBuilder()
        Dim Reader As SqlDataReader

        Try
            Using MyCn As New SqlConnection()

                MyCn.ConnectionString = DB.ConnectionString(cboDB.Text)
                MyCn.Open()

                If MyCn.ServerVersion.StartsWith("09") Then
                    'SQL2005の時

                    strSQL = ""
                    strSQL &= " SELECT   v.name    AS TBL,"
                    strSQL &= "          clmns.name  AS FLD,"
                    strSQL &= "          usrt.name   AS TYP,"
                    strSQL &= "         clmns.precision AS precision,"
                    strSQL &= "         clmns.scale     AS scale,"
                    'character max_length /2
                    strSQL &= "  CAST(CASE WHEN baset.name IN (N'nchar', N'nvarchar') AND clmns.max_length <> -1 THEN clmns.max_length/2 ELSE clmns.max_length END AS int) AS [FLDSIZE]"
                    ' In the CASE just above, max_length is a byte count. For nchar and nvarchar
                    ' it is halved to give characters, so nvarchar(50) stored as 100 becomes 50. A
                    ' value of -1, which marks (max), is left as -1.
                    strSQL &= " from sys.all_views as v"
                    strSQL &= " INNER JOIN sys.all_columns AS clmns ON clmns.object_id = v.object_id "
                    strSQL &= " LEFT OUTER JOIN sys.types AS usrt ON usrt.user_type_id = clmns.user_type_id"
                    ' The second join to sys.types keeps only rows where user_type_id equals
                    ' system_type_id, which resolves the column's system base type. An alias type
                    ' built on nvarchar is therefore still halved by the CASE above.
                    strSQL &= " LEFT OUTER JOIN sys.types AS baset ON baset.user_type_id = clmns.system_type_id and baset.user_type_id = baset.system_type_id"

                    ' Single quotes are doubled so the view name stays inside the N'...' literal.
                    ' For example, O'Hara becomes N'O''Hara'.
                    strSQL &= " WHERE v.name = N'" & Replace(cboVIEW.Text, "'", "''") & "'"
                    strSQL &= " ORDER BY clmns.column_id ASC"
                Else
                    strSQL = ""
                    strSQL &= "select o.name TBL,c.name FLD,t.name TYP,"
                    strSQL &= " c.xprec [precision],"
                    strSQL &= " c.xscale  [scale],"
                    strSQL &= " (CASE t.name "
                    ' The older branch reads c.length from syscolumns and also halves ntext. The
                    ' 2005 branch halves only nchar and nvarchar.
                    strSQL &= " WHEN 'nvarchar' THEN c.length / 2 "
                    strSQL &= " WHEN 'nchar' THEN  c.length / 2 "
                    strSQL &= " WHEN 'ntext' THEN  c.length / 2 "
                    strSQL &= " ELSE c.length END ) FLDSIZE"
                    strSQL &= " from sysobjects o"
                    strSQL &= " left join syscolumns c on c.id = o.id"
                    strSQL &= " inner join systypes t on c.xtype = t.xusertype"
                    ' The name is escaped twice. First ] is doubled for the [..] identifier, then
                    ' ' is doubled for the string literal, so a]b'c becomes N'[a]]b''c]'.
                    strSQL &= " where o.id = object_id(N'[" & Replace(Replace(cboVIEW.Text, "]", "]]"), "'", "''") & "]') and OBJECTPROPERTY(o.id, N'IsView') = 1"
                End If

                'sysobject取得
                Using MyCm As New SqlCommand()
                    With MyCm
                        .CommandText = strSQL
                        .CommandType = CommandType.Text
                        .Connection = MyCn
                    End With

                    Reader = MyCm.ExecuteReader

                    While Reader.Read
                        ' Each result row produces one line: the template filled by 置換 with the
                        ' table, column, type, size, precision and scale. Precision and scale pass
                        ' 0 to GetDbNull where the other columns pass "".
                        sbText.AppendLine(置換(txtFmt.Text, GetDbNull(Reader.Item("TBL"), "", "", True), _
                                   GetDbNull(Reader.Item("FLD"), "", "", True), _
                                   GetDbNull(Reader.Item("TYP"), "", "", True), _
                                   GetDbNull(Reader.Item("FLDSIZE"), "", "", True), _
                                   GetDbNull(Reader.Item("precision"), 0, "", True), _
                                   GetDbNull(Reader.Item("scale"), 0, "", True)))
                    End While

                    Reader.Close()
                End Using

                MyCn.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "検索")
        End Try

        ' These steps sit outside the Try, so after a query error the text built so far, which may
        ' be empty, is still shown and copied. The selections are saved and the cursor is reset
        ' either way.
        txtCopy.Text = sbText.ToString

        'クリップボードに保存
        Clipboard.SetDataObject(sbText.ToString, True)
        sbText = Nothing

        '最終情報を残す
        My.Settings.VIEW最終デバイス = cboDB.SelectedItem
        ' These values are read back in frmVIEW_Load to restore the database, view and template
        ' the next time the form opens.
        My.Settings.VIEWビュー名 = cboVIEW.SelectedItem
        My.Settings.VIEWFormat = txtFmt.Text

        Me.Cursor = Cursors.Default
    End Sub

End Class
