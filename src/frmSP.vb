' Lets the user pick a database and one of its stored procedures, then renders an editable format
' template once per procedure parameter and puts the combined text in txtCopy and on the
' clipboard. Loading the form lists databases through the master connection and restores the last
' database, procedure and template from My.Settings. Changing the database refills the procedure
' list, and the find button queries each parameter's name, type and size. Each query uses catalog
' views when the server version string starts with "09" and older system tables otherwise, and the
' settings are written back after each search.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Text

Public Class frmSP

    ''' <summary>
    ''' Connects to master to list database names; a failure only shows a message, after which the
    ''' saved selections are still applied.
    ''' </summary>
    Private Sub frmSP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sql As String = ""
        Dim dr As SqlDataReader
        Try
            Using conn As New SqlConnection
                conn.ConnectionString = DB.ConnectionString("master")
                conn.Open()
                ' Version strings starting with "09" query the sys.databases catalog view; any
                ' other version string falls back to the sysdatabases table.
                If conn.ServerVersion.StartsWith("09") Then
                    sql = "select name from sys.databases order by name"
                Else
                    sql = "select name from sysdatabases order by name"
                End If
                Using cm As New SqlCommand
                    With cm
                        .CommandText = sql
                        .CommandType = CommandType.Text
                        .Connection = conn
                    End With
                    dr = cm.ExecuteReader
                    cboDB.Items.Clear()
                    While dr.Read
                        cboDB.Items.Add(GetDbNull(dr("name"), "", "", True))
                    End While
                    dr.Close()
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        End Try

        ' Order matters: when the saved database is in the list, assigning cboDB.SelectedItem
        ' raises cboDB_SelectedIndexChanged, which fills cboSP, so the saved procedure name can
        ' only be matched after this line.
        cboDB.SelectedItem = My.Settings.SP最終デバイス
        cboSP.SelectedItem = My.Settings.SPストアード名
        txtFmt.Text = My.Settings.SPFormat
    End Sub

    ''' <summary>
    ''' Refills cboSP with the procedures of the newly selected database, connecting with a
    ''' connection string built from cboDB.Text.
    ''' </summary>
    Private Sub cboDB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDB.SelectedIndexChanged
        ' Cleared before connecting so a failed connection leaves an empty list rather than the
        ' previous database's procedures.
        cboSP.Items.Clear()
        Dim sql As String = ""
        Dim dr As SqlDataReader
        Try
            Using conn As New SqlConnection
                conn.ConnectionString = DB.ConnectionString(cboDB.Text)
                conn.Open()

                ' Catalog-view branch keeps objects of type P, RF or PC, drops any marked
                ' is_ms_shipped or carrying the microsoft_database_tools_support extended
                ' property, and sorts by name.
                If conn.ServerVersion.StartsWith("09") Then
                    sql &= "SELECT sp.name AS [Name]"
                    sql &= " FROM sys.all_objects AS sp"
                    sql &= " WHERE"
                    sql &= " (sp.type in (N'P' , N'RF' ,N'PC')) and "
                    sql &= " (CAST("
                    sql &= "  case "
                    sql &= "     when sp.is_ms_shipped = 1 then 1"
                    sql &= "     when ("
                    sql &= "         select "
                    sql &= "             major_id "
                    sql &= "         from "
                    sql &= "             sys.extended_properties "
                    sql &= "         where "
                    sql &= "             major_id = sp.object_id and "
                    sql &= "             minor_id = 0 and "
                    sql &= "             class = 1 and "
                    sql &= "             name = N'microsoft_database_tools_support') "
                    sql &= "         is not null then 1"
                    sql &= "     else 0"
                    sql &= " end          "
                    sql &= "              AS bit)=0)"
                    sql &= " ORDER BY [Name] ASC"
                Else
                    ' Legacy branch takes any object that OBJECTPROPERTY reports as IsProcedure,
                    ' with no ORDER BY.
                    sql &= "select o.name"
                    sql &= " from sysobjects o"
                    sql &= " where OBJECTPROPERTY(o.id, N'IsProcedure') = 1"
                End If

                Using cm As New SqlCommand
                    With cm
                        .CommandText = sql
                        .CommandType = CommandType.Text
                        .Connection = conn
                    End With
                    dr = cm.ExecuteReader
                    While dr.Read
                        cboSP.Items.Add(GetDbNull(dr("name"), "", "", True))
                    End While
                    dr.Close()
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a placeholder token at the caret, replacing any selected text, then returns focus so
    ''' typing continues in the template.
    ''' </summary>
    Private Sub btnFx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnF1.Click, btnF2.Click, btnF3.Click, btnF4.Click, btnF5.Click, btnF7.Click
        Select Case CType(sender, Button).Name
            Case "btnF1" : txtFmt.SelectedText = "{TABLE}"
            Case "btnF2" : txtFmt.SelectedText = "{FIELD}"
            Case "btnF3" : txtFmt.SelectedText = "{TYPE}"
            Case "btnF4" : txtFmt.SelectedText = "{SIZE}"
            Case "btnF5" : txtFmt.SelectedText = "{CHARSIZE()}"
            Case "btnF6" : txtFmt.SelectedText = "{CHARSIZE}"
            Case "btnF7" : txtFmt.SelectedText = "{TAB}"
        End Select
        txtFmt.Focus()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        保存(txtFmt)
    End Sub

    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRead.Click
        開く(txtFmt)
    End Sub

    ''' <summary>
    ''' Both combos need a selection; otherwise the user is prompted and focus moves to the combo
    ''' that is empty.
    ''' </summary>
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        If cboDB.SelectedIndex = -1 Then
            MsgBox("データベースを選択してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, Me.Text)
            cboDB.Focus()
            Exit Sub
        End If
        If cboSP.SelectedIndex = -1 Then
            MsgBox("ストアードを選択してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, Me.Text)
            cboSP.Focus()
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Dim sql As String = ""
        Dim sb As StringBuilder = New StringBuilder
        Dim dr As SqlDataReader
        Try
            Using conn As New SqlConnection
                conn.ConnectionString = DB.ConnectionString(cboDB.Text)
                conn.Open()

                ' Catalog-view branch returns one row per parameter, with TBL holding the
                ' procedure name and FLD the parameter name.
                If conn.ServerVersion.StartsWith("09") Then
                    sql = ""
                    sql &= " SELECT   sp.name    AS TBL,"
                    sql &= "          param.name  AS FLD,"
                    sql &= "          usrt.name   AS TYP,"
                    ' Size is in characters for nchar and nvarchar: a max_length of 40 bytes gives
                    ' FLDSIZE 20, while -1 for max length passes through as -1.
                    sql &= "  CAST(CASE WHEN baset.name IN (N'nchar', N'nvarchar') AND param.max_length <> -1 THEN param.max_length/2 ELSE param.max_length END AS int) AS [FLDSIZE]"
                    sql &= " from sys.all_objects as sp"
                    sql &= " INNER JOIN sys.all_parameters AS param ON param.object_id=sp.object_id"
                    sql &= " LEFT OUTER JOIN sys.types AS usrt ON usrt.user_type_id = param.user_type_id"
                    sql &= " LEFT OUTER JOIN sys.types AS baset ON baset.user_type_id = param.system_type_id and baset.user_type_id = baset.system_type_id"
                    ' The procedure name is embedded as a Unicode literal with single quotes
                    ' doubled, so a'b becomes N'a''b'.
                    sql &= " WHERE sp.name=" & "N'" & Replace(cboSP.Text, "'", "''") & "'"
                Else
                    sql = ""
                    sql &= "select o.name TBL,c.name FLD,t.name TYP,"
                    sql &= " (CASE t.name "
                    ' Legacy branch halves the byte length for nvarchar, nchar and ntext; other
                    ' types keep c.length.
                    sql &= " WHEN 'nvarchar' THEN c.length / 2 "
                    sql &= " WHEN 'nchar' THEN  c.length / 2 "
                    sql &= " WHEN 'ntext' THEN  c.length / 2 "
                    sql &= " ELSE c.length END ) FLDSIZE"
                    sql &= " from sysobjects o"
                    sql &= " left join syscolumns c on c.id = o.id"
                    sql &= " inner join systypes t on c.xtype = t.xusertype"
                    ' This branch finds the procedure through the @spname parameter wrapped in
                    ' QUOTENAME; the catalog-view branch does not refer to that parameter even
                    ' though it is added below.
                    sql &= " where o.id = object_id(QUOTENAME(@spname))" & " and OBJECTPROPERTY(o.id, N'IsProcedure') = 1"
                End If
                Using cm As New SqlCommand
                    With cm
                        .CommandText = sql
                        .CommandType = CommandType.Text
                        .Connection = conn
                        .Parameters.AddWithValue("@spname", cboSP.Text)
                    End With
                    dr = cm.ExecuteReader
                    While dr.Read
                        ' Each result row renders the whole template once through 置換 with the
                        ' procedure, parameter, type and size values, so a procedure with three
                        ' parameters yields three lines.
                        sb.AppendLine(置換(txtFmt.Text, GetDbNull(dr("TBL"), "", "", True), GetDbNull(dr("FLD"), "", "", True), GetDbNull(dr("TYP"), "", "", True), GetDbNull(dr("FLDSIZE"), "", "", True)))
                    End While
                    dr.Close()
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            ' On error, execution continues below, so whatever text was collected is still shown
            ' and copied, and the settings are still saved.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "検索")
        End Try
        txtCopy.Text = sb.ToString
        ' Passing True asks the clipboard to keep the text after the application exits.
        Clipboard.SetDataObject(sb.ToString, True)
        sb = Nothing

        ' These values are the ones frmSP_Load restores the next time the form opens.
        My.Settings.SP最終デバイス = CStr(cboDB.SelectedItem)
        My.Settings.SPストアード名 = CStr(cboSP.SelectedItem)
        My.Settings.SPFormat = txtFmt.Text

        Me.Cursor = Cursors.Default
    End Sub

End Class
