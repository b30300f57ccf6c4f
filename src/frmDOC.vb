Option Explicit On
''' <summary>
''' Form that lists the server's databases and the chosen database's user tables with creation date,
''' modification date and description. It writes a Word 2003 XML table-definition document for the
''' ticked tables.
''' </summary>
Public Class frmDOC
    ''' <summary>
    ''' Values held by the selection column; only TurnedOn counts as a selected table.
    ''' </summary>
    Public Enum LightStatus
        ''' <summary>
        ''' Unknown is the column's IndeterminateValue. Because the column is not three-state, a
        ''' click never stores it, and the grid fill writes TurnedOff for every new row, so in
        ''' practice only code could put Unknown into a cell. The click handler and the XML builder
        ''' treat it like TurnedOff, since both test only for TurnedOn.
        ''' </summary>
        Unknown
        TurnedOn
        TurnedOff
    End Enum

    ''' <summary>
    ''' The designer's check column uses empty strings for true, false and indeterminate, so a tick
    ''' could not be told apart from no tick. This column stores LightStatus values instead, and
    ''' every selection test compares against LightStatus.TurnedOn.
    ''' </summary>
    Private Function CreateCheckBoxColumn() As DataGridViewCheckBoxColumn
        ' The column is built in code so that TrueValue, FalseValue and IndeterminateValue can be
        ' LightStatus members rather than the designer's settings. frmDOC_Load puts the returned
        ' column at index 0, the position that every reader of the tick relies on.
        Dim column As New DataGridViewCheckBoxColumn()
        column.HeaderText = "選択"
        ' Ticking a cell stores these enum values, so the tests compare against LightStatus rather
        ' than a Boolean.
        column.TrueValue = LightStatus.TurnedOn
        column.FalseValue = LightStatus.TurnedOff
        column.IndeterminateValue = LightStatus.Unknown
        ' With ThreeState off, a click only toggles between TurnedOn and TurnedOff, so the user
        ' never produces Unknown.
        column.ThreeState = False
        ' Automatic sorting lets a header click order the rows by the stored LightStatus value,
        ' through the enum's underlying numbers 0, 1 and 2. A tick stays with its row when rows
        ' move, because every reader reaches it through Rows(i).Cells(0). btnDOC_Click then visits
        ' the tables in the sorted order.
        column.SortMode = DataGridViewColumnSortMode.Automatic
        ' ValueType tells the grid that these cells hold LightStatus, which matches the values
        ' written by the grid fill, the two buttons and the click handler. The painting handler
        ' also draws a cell only when its value really is a LightStatus.
        column.ValueType = GetType(LightStatus)
        Return column
    End Function
    ''' <summary>
    ''' Hides the progress bar, swaps in the enum check column, then fills the database list.
    ''' </summary>
    Private Sub frmDOC_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The design-time label text is cleared so the status strip starts empty. btnDOC_Click
        ' writes each table name here while it works and clears the label again when it finishes
        ' or fails to connect.
        ToolStripStatusLabel1.Text = ""
        ' The bar stays hidden until document generation begins. It is shown just before the table
        ' loop and hidden again after the save dialog, or at once when a table's connection cannot
        ' be opened.
        ToolStripProgressBar1.Visible = False
        ' The replacement must stay at index 0, since the rest of the form reads the tick through
        ' Cells(0). Removing first and inserting at 0 keeps the other four columns where they
        ' were.
        Me.dv.Columns.RemoveAt(0)
        ' dv_CellContentClick and dv_CellPainting also recognise the tick column only by
        ' e.ColumnIndex being 0. Inserting anywhere else would leave the tick unpainted by the
        ' custom code and unread by btnDOC_Click.
        Me.dv.Columns.Insert(0, CreateCheckBoxColumn())

        Dim sqlTXT As String = ""
        Try
            ' Using disposes the connection even when opening or reading throws. The Catch below
            ' then shows the message, and loading goes on to the last-database restore, so the
            ' form opens in any case.
            Using cn As SqlClient.SqlConnection = New SqlClient.SqlConnection
                ' The database list is always read from master, whichever database is chosen
                ' later.
                cn.ConnectionString = TOOL.DB.ConnectionString("master")
                ' If the server cannot be reached, the exception skips the query, and the combo
                ' box is not filled from master for this load.
                cn.Open()
                ' Server versions starting with 09 use sys.databases; others use sysdatabases.
                ' Both return a name column.
                If cn.ServerVersion.StartsWith("09") = True Then
                    sqlTXT = "select name from sys.databases " _
                           & "order by name"
                Else
                    sqlTXT = "select name from sysdatabases " _
                           & "order by name"
                End If
                ' The command is disposed by its Using block when the loop ends. The reader is
                ' closed on the next lines, and leaving the connection's Using closes the
                ' connection it reads from.
                Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand
                    With cm
                        .CommandText = sqlTXT
                        .CommandType = CommandType.Text
                        .Connection = cn
                    End With
                    ' ExecuteReader runs the single SELECT built above. Its rows come back already
                    ' sorted by name, so the combo box lists databases alphabetically without a
                    ' Sorted setting being needed.
                    Dim dr As SqlClient.SqlDataReader = cm.ExecuteReader
                    ' Items are cleared only after the query has run. A query that fails therefore
                    ' leaves earlier items in place, and a successful one replaces them
                    ' completely.
                    Me.cboDB.Items.Clear()
                    While dr.Read()
                        ' Each name passes through TOOL.GetDbNull before it becomes an item. These
                        ' items are what the SelectedItem assignment at the end of this method
                        ' matches against, and what btnDOC_Click later saves back to the settings.
                        Me.cboDB.Items.Add(TOOL.GetDbNull(dr.Item("name"), "", "", True))
                    End While
                    dr.Close()
                End Using
                cn.Close()
            End Using
        Catch ex As Exception
            ' Errors are shown, not rethrown. A failed list query still lets the form open, and
            ' the restore below then works against whatever the list holds.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try
        ' Restores the last used database. When that name is in the list, the selection raises
        ' SelectedIndexChanged and the table grid fills at once.
        Me.cboDB.SelectedItem = My.Settings.DOC最終デバイス
    End Sub
    ''' <summary>
    ''' テーブルリスト作成
    ''' </summary>
    Private Sub cboDB_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDB.SelectedIndexChanged
        ' sqlTXT starts empty, so in the first branch the += fragments build the query from
        ' nothing. Each fragment there begins with a space, so no two joined pieces run together.
        Dim sqlTXT As String = ""
        Try
            Using cn As SqlClient.SqlConnection = New SqlClient.SqlConnection
                ' The connection targets the chosen database by name, taken from the combo box
                ' text, which is the selected item here. frmDOC_Load used the same helper with
                ' "master" for the database list.
                cn.ConnectionString = TOOL.DB.ConnectionString(Me.cboDB.Text)
                cn.Open()
                ' Server versions starting with 09 are read through sys.tables and
                ' sys.extended_properties. Any other version goes to sysobjects and sysproperties.
                If cn.ServerVersion.StartsWith("09") = True Then
                    sqlTXT += " select tbl.name AS name,"
                    sqlTXT += " tbl.create_date AS create_date,"
                    sqlTXT += " tbl.modify_date AS modify_date,"
                    sqlTXT += " xp.value AS Description"
                    sqlTXT += "  FROM sys.tables AS tbl"
                    ' A left join, so tables without an MS_Description still appear. class 1 with
                    ' minor_id 0 is a description of the table itself, not of a column.
                    sqlTXT += " left outer join sys.extended_properties xp on "
                    sqlTXT += " 	xp.name in (N'MS_Description') "
                    ' major_id is compared with the object id found from the table's name, which
                    ' ties the description row to this table.
                    sqlTXT += " 	and (class = 1) AND (minor_id = 0) and (major_id = OBJECT_ID(tbl.name))"
                    ' Drops tables shipped by Microsoft and tables carrying the
                    ' microsoft_database_tools_support property, so only user tables are listed.
                    sqlTXT += "  WHERE"
                    ' The CASE yields 1 for tables to exclude and 0 for the rest. Casting to bit
                    ' and comparing with 0 keeps only the 0 rows. For example, a table with
                    ' is_ms_shipped = 1 stops at the first WHEN, gets 1, and is dropped from the
                    ' list.
                    sqlTXT += "  (CAST("
                    sqlTXT += "   case "
                    sqlTXT += "      when tbl.is_ms_shipped = 1 then 1"
                    sqlTXT += "      when ("
                    ' The subquery returns the table's own object id when the
                    ' microsoft_database_tools_support property exists, and NULL otherwise. The IS
                    ' NOT NULL test after it therefore only checks whether such a property is
                    ' present.
                    sqlTXT += "          select "
                    sqlTXT += "              major_id "
                    sqlTXT += "          from "
                    sqlTXT += "              sys.extended_properties "
                    sqlTXT += "          where "
                    sqlTXT += "              major_id = tbl.object_id and "
                    sqlTXT += "              minor_id = 0 and "
                    sqlTXT += "              class = 1 and "
                    sqlTXT += "              name = N'microsoft_database_tools_support') "
                    sqlTXT += "          is not null then 1"
                    sqlTXT += "      else 0"
                    sqlTXT += "  end          "
                    sqlTXT += "               AS bit)=0)"
                    ' Rows arrive sorted by table name. btnDOC_Click walks the grid rows in
                    ' display order, so the document lists tables in this order unless the user
                    ' re-sorts the grid first.
                    sqlTXT += "  ORDER BY tbl.name asc"
                Else
                    ' Lists every object with IsUserTable = 1 and reads its table-level
                    ' description from sysproperties with type 3 and smallid 0.
                    sqlTXT = ""
                    ' This branch has no ORDER BY, so the grid shows tables in whatever order the
                    ' server returns them, and the document follows that order.
                    sqlTXT += "select o.name,"
                    ' crdate and refdate are aliased to create_date and modify_date, so the fill
                    ' loop below reads the same column names from either branch.
                    sqlTXT += " crdate as create_date,"
                    sqlTXT += " refdate as modify_date,"
                    sqlTXT += " pt.value as Description"
                    sqlTXT += " from sysobjects o"
                    sqlTXT += " left outer join sysproperties "
                    sqlTXT += " pt on pt.id = o.id and pt.smallid = 0 and pt.type = 3 and pt.name = 'MS_Description'"
                    sqlTXT += " where OBJECTPROPERTY(o.id, N'IsUserTable') = 1"
                End If
                Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand
                    With cm
                        .CommandText = sqlTXT
                        .CommandType = CommandType.Text
                        .Connection = cn
                    End With
                    ' A single reader feeds the loop below. Each row it returns becomes one grid
                    ' row, so the grid ends up with as many rows as the query returned.
                    Dim dr As SqlClient.SqlDataReader = cm.ExecuteReader
                    ' Clears the grid first so tables of the previous database do not remain. If
                    ' reading fails below, rows already added stay.
                    Me.dv.RowCount = 0
                    While dr.Read()
                        With Me.dv
                            ' The added row is always last, so RowCount - 1 addresses it in the
                            ' lines below.
                            .Rows.Add(1)
                            ' Must be a LightStatus value so the selection tests see it as
                            ' unticked.
                            .Rows(.RowCount - 1).Cells(0).Value = LightStatus.TurnedOff
                            ' Only the tick cell is editable; the other columns are read-only.
                            .Rows(.RowCount - 1).Cells(0).ReadOnly = False
                            ' Every column except the tick is found through its designer column
                            ' field's Index. Those columns may move in the grid without breaking
                            ' these writes; only the tick is tied to a fixed position.
                            .Rows(.RowCount - 1).Cells(テーブル名.Index).Value = TOOL.GetDbNull(dr.Item("name"), "", "", True)
                            ' Both dates pass through TOOL.GetDbNull together with the format
                            ' string yyyy/MM/dd HH:mm:ss, and the cells store whatever it returns.
                            ' The date columns are for display only and are not read again when
                            ' the document is built.
                            .Rows(.RowCount - 1).Cells(作成日.Index).Value = TOOL.GetDbNull(dr.Item("create_date"), "yyyy/MM/dd HH:mm:ss", "", True)
                            .Rows(.RowCount - 1).Cells(修正日.Index).Value = TOOL.GetDbNull(dr.Item("modify_date"), "yyyy/MM/dd HH:mm:ss", "", True)
                            ' Description is NULL for tables without an MS_Description, because
                            ' the join that supplies it is a left outer join.
                            .Rows(.RowCount - 1).Cells(説明.Index).Value = TOOL.GetDbNull(dr.Item("Description"), "", "", True)
                        End With
                    End While
                    dr.Close()
                End Using
                cn.Close()
            End Using
        Catch ex As Exception
            ' Any failure, such as a database the login cannot open, is reported here. The grid
            ' keeps the rows added before the failure, which may be none, so a partial list can
            ' remain on screen.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both buttons. btnALL ticks every row, and any other sender (btnKai) unticks every
    ''' row, so renaming btnALL changes the behaviour.
    ''' </summary>
    Private Sub btnALL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnALL.Click, btnKai.Click
        ' ON OFF FLG
        Dim flg As Boolean = (DirectCast(sender, Button).Name = "btnALL")
        ' With no rows, RowCount - 1 is -1 and the loop body never runs, so clicking either button
        ' on an empty grid does nothing.
        For i As Integer = 0 To (Me.dv.RowCount - 1)
            If flg = True Then
                ' The enum is written straight into the cell. dv_CellPainting then draws the new
                ' state from it, and btnDOC_Click counts it as selected.
                Me.dv.Rows(i).Cells(0).Value = LightStatus.TurnedOn
            Else
                ' Every row is set to TurnedOff, including any row still holding Unknown, so after
                ' this button no table counts as selected.
                Me.dv.Rows(i).Cells(0).Value = LightStatus.TurnedOff
            End If
        Next i
    End Sub

    ' Mono's check box cell ignores TrueValue/FalseValue: a click toggles from, and stores, a
    ' Boolean, and a LightStatus value paints as no tick. So a click on the tick cell flips the
    ' LightStatus value here (the edit holds the click until then on both runtimes), and the
    ' glyph is drawn from it.
    Private Sub dv_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dv.CellContentClick
        ' Clicks on other columns, and on the header row where RowIndex is -1, are ignored. Only
        ' tick cells toggle.
        If e.ColumnIndex <> 0 OrElse e.RowIndex < 0 Then Exit Sub
        ' Any value other than TurnedOn counts as not ticked, including Unknown, so a click on
        ' such a cell turns it on.
        Dim ticked As Boolean = (Me.dv(0, e.RowIndex).Value = LightStatus.TurnedOn)
        ' The grid's own pending toggle is discarded first, so a later commit of that edit cannot
        ' overwrite the value written on the next line.
        Me.dv.CancelEdit()
        ' For example, TurnedOff becomes TurnedOn, TurnedOn becomes TurnedOff, and Unknown becomes
        ' TurnedOn. The new value then goes through the painting handler like any other change.
        Me.dv(0, e.RowIndex).Value = If(ticked, LightStatus.TurnedOff, LightStatus.TurnedOn)
    End Sub

    ''' <summary>
    ''' This handler draws the tick column from the stored LightStatus. A cell whose value is not a
    ''' LightStatus, such as one that is still Nothing, exits early and keeps the grid's own
    ''' painting.
    ''' </summary>
    Private Sub dv_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles dv.CellPainting
        If e.ColumnIndex <> 0 OrElse e.RowIndex < 0 OrElse Not TypeOf e.Value Is LightStatus Then Exit Sub
        ' The background, border and selection are painted, but the content foreground is left
        ' out. That way the grid's own check glyph is not drawn underneath the one drawn next.
        e.Paint(e.CellBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.ContentForeground)
        ' The glyph is treated as 13 by 13 pixels and centred with integer division. For example,
        ' in a cell 60 wide and 22 high at (0, 0) the box lands at (23, 4), because (60 - 13) \ 2
        ' = 23 and (22 - 13) \ 2 = 4.
        CheckBoxRenderer.DrawCheckBox(e.Graphics, New Point(e.CellBounds.X + (e.CellBounds.Width - 13) \ 2, e.CellBounds.Y + (e.CellBounds.Height - 13) \ 2),
            If(e.Value = LightStatus.TurnedOn, VisualStyles.CheckBoxState.CheckedNormal, VisualStyles.CheckBoxState.UncheckedNormal))
        ' Handled tells the grid to skip its default painting for this cell. Without it, the grid
        ' would paint over the glyph drawn above.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Checks that a database and at least one table are chosen and builds the Word 2003 XML in
    ''' four string builders. It then writes them to the file the user picks.
    ''' </summary>
    Private Sub btnDOC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDOC.Click
        ' データベース選択チェック 
        If Me.cboDB.Text = "" Then
            ' The method stops here before any XML is built, and focus moves to the combo box so
            ' the user can pick a database at once.
            MsgBox("データベースを選択してください。", MsgBoxStyle.Information, Me.Text)
            Me.cboDB.Focus()
            Exit Sub
        End If
        ' テーブル選択チェック
        Dim TBLCNT As Integer = 0
        For i As Integer = 0 To (Me.dv.RowCount - 1)
            ' Cell values are Objects, so the comparison with the enum is made at run time.
            If Me.dv.Rows(i).Cells(0).Value = LightStatus.TurnedOn Then
                ' TBLCNT is the total number of ticked rows. Besides guarding the build below, it
                ' is the divisor for the progress percentage in the table loop.
                TBLCNT += 1
            End If
        Next i
        If TBLCNT = 0 Then
            ' This message is shown when the grid is empty or when nothing is ticked. No file
            ' dialog appears, and the last-database setting is not saved.
            MsgBox("テーブルを選択してください。", MsgBoxStyle.Information, Me.Text)
            Me.dv.Focus()
            Exit Sub
        End If
        '' ＸＭＬ文字
        Dim sb As New System.Text.StringBuilder
        Dim sbTitle As New System.Text.StringBuilder
        Dim sbTOC As New System.Text.StringBuilder
        Dim sbDOC As New System.Text.StringBuilder

        ' The declaration says UTF-8, matching the Encoding.UTF8 writer used when saving.
        sb.Append("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>")
        ' This processing instruction lets Windows hand the .xml file to Word instead of a plain
        ' XML viewer.
        sb.Append("<?mso-application progid=""Word.Document""?>")
        sb.Append("<w:wordDocument")
        ' Every element below uses one of the prefixes declared here: w, v, w10, sl, aml, wx, o,
        ' dt and wsp. Removing a declaration whose prefix is still used would make the saved file
        ' invalid XML.
        sb.Append(" xmlns:w=""http://schemas.microsoft.com/office/word/2003/wordml""")
        sb.Append(" xmlns:v=""urn:schemas-microsoft-com:vml""")
        sb.Append(" xmlns:w10=""urn:schemas-microsoft-com:office:word""")
        sb.Append(" xmlns:sl=""http://schemas.microsoft.com/schemaLibrary/2003/core""")
        sb.Append(" xmlns:aml=""http://schemas.microsoft.com/aml/2001/core""")
        sb.Append(" xmlns:wx=""http://schemas.microsoft.com/office/word/2003/auxHint""")
        sb.Append(" xmlns:o=""urn:schemas-microsoft-com:office:office""")
        sb.Append(" xmlns:dt=""uuid:C2F41010-65B3-11d1-A29F-00AA00C14882""")
        sb.Append(" xmlns:wsp=""http://schemas.microsoft.com/office/word/2003/wordml/sp2""")
        sb.Append(" w:macrosPresent=""no""")
        sb.Append(" w:embeddedObjPresent=""no""")
        sb.Append(" w:ocxPresent=""no""")
        ' xml:space preserve on the root element keeps spaces inside text runs as written, for
        ' example spaces in table names and descriptions.
        sb.Append(" xml:space=""preserve"">")
        sb.Append("<w:ignoreElements w:val=""http://schemas.microsoft.com/office/word/2003/wordml/sp2""/>")
        sb.Append("<o:DocumentProperties>")
        ' Names and descriptions are escaped (& < > " '), so that they stay text in the XML.
        sb.Append("<o:Title>" & System.Security.SecurityElement.Escape(Me.cboDB.Text) & "</o:Title>")
        sb.Append("<o:Author>" & System.Security.SecurityElement.Escape(My.User.Name) & "</o:Author>")
        sb.Append("<o:LastAuthor>" & System.Security.SecurityElement.Escape(My.User.Name) & "</o:LastAuthor>")
        ' Revision and TotalTime are fixed values written the same way for every document; nothing
        ' counts them.
        sb.Append("<o:Revision>2</o:Revision>")
        sb.Append("<o:TotalTime>0</o:TotalTime>")
        ' ISO 8601 (yyyy-MM-ddTHH:mm:ss), whatever the current culture.
        sb.Append("<o:Created>" & Date.Now.ToString("s") & "</o:Created>")
        sb.Append("<o:LastSaved>" & Date.Now.ToString("s") & "</o:LastSaved>")
        ' This count is fixed and not taken from the generated content.
        sb.Append("<o:CharactersWithSpaces>28406</o:CharactersWithSpaces>")
        sb.Append("<o:Version>11.8106</o:Version>")
        sb.Append("</o:DocumentProperties>")
        ' Fonts referenced by the styles and runs below.
        sb.Append("<w:fonts>")
        ' The defaults are Century for Latin text, ＭＳ 明朝 for East Asian text and Times New Roman
        ' for complex scripts. These slots apply wherever a run names no font of its own.
        sb.Append("<w:defaultFonts w:ascii=""Century"" w:fareast=""ＭＳ 明朝"" w:h-ansi=""Century"" w:cs=""Times New Roman""/>")
        ' Each w:font entry carries the font's panose, charset, family, pitch and signature values
        ' exactly as written. The entries named with a leading @ describe the vertical-text forms
        ' of the same two Japanese fonts.
        sb.Append("<w:font w:name=""ＭＳ 明朝"">")
        sb.Append("<w:altName w:val=""MS Mincho""/>")
        sb.Append("<w:panose-1 w:val=""02020609040205080304""/>")
        sb.Append("<w:charset w:val=""80""/>")
        sb.Append("<w:family w:val=""Roman""/>")
        sb.Append("<w:pitch w:val=""fixed""/>")
        sb.Append("<w:sig w:usb-0=""A00002BF"" w:usb-1=""68C7FCFB"" w:usb-2=""00000010"" w:usb-3=""00000000"" w:csb-0=""0002009F"" w:csb-1=""00000000""/>")
        sb.Append("</w:font>")
        sb.Append("<w:font w:name=""ＭＳ ゴシック"">")
        sb.Append("<w:altName w:val=""MS Gothic""/>")
        sb.Append("<w:panose-1 w:val=""020B0609070205080204""/>")
        sb.Append("<w:charset w:val=""80""/><w:family w:val=""Modern""/>")
        sb.Append("<w:pitch w:val=""fixed""/>")
        sb.Append("<w:sig w:usb-0=""A00002BF"" w:usb-1=""68C7FCFB"" w:usb-2=""00000010"" w:usb-3=""00000000"" w:csb-0=""0002009F"" w:csb-1=""00000000""/>")
        sb.Append("</w:font>")
        sb.Append("<w:font w:name=""Century"">")
        sb.Append("<w:panose-1 w:val=""02040604050505020304""/>")
        sb.Append("<w:charset w:val=""00""/>")
        sb.Append("<w:family w:val=""Roman""/>")
        sb.Append("<w:pitch w:val=""variable""/>")
        sb.Append("<w:sig w:usb-0=""00000287"" w:usb-1=""00000000"" w:usb-2=""00000000"" w:usb-3=""00000000"" w:csb-0=""0000009F"" w:csb-1=""00000000""/>")
        sb.Append("</w:font>")
        sb.Append("<w:font w:name=""@ＭＳ 明朝"">")
        sb.Append("<w:panose-1 w:val=""02020609040205080304""/>")
        sb.Append("<w:charset w:val=""80""/>")
        sb.Append("<w:family w:val=""Roman""/>")
        sb.Append("<w:pitch w:val=""fixed""/>")
        sb.Append("<w:sig w:usb-0=""A00002BF"" w:usb-1=""68C7FCFB"" w:usb-2=""00000010"" w:usb-3=""00000000"" w:csb-0=""0002009F"" w:csb-1=""00000000""/>")
        sb.Append("</w:font>")
        sb.Append("<w:font w:name=""@ＭＳ ゴシック"">")
        sb.Append("<w:panose-1 w:val=""020B0609070205080204""/>")
        sb.Append("<w:charset w:val=""80""/>")
        sb.Append("<w:family w:val=""Modern""/>")
        sb.Append("<w:pitch w:val=""fixed""/>")
        sb.Append("<w:sig w:usb-0=""A00002BF"" w:usb-1=""68C7FCFB"" w:usb-2=""00000010"" w:usb-3=""00000000"" w:csb-0=""0002009F"" w:csb-1=""00000000""/>")
        sb.Append("</w:font>")
        sb.Append("</w:fonts>")
        ' Paragraphs link to styles by id, not by name. The ids defined here are a, 1, a0, a1, a2,
        ' 10, a3 and 2 to 9. In the body, only id 1 is named, by the table headings written into
        ' sbDOC.
        sb.Append("<w:styles>")
        sb.Append("<w:versionOfBuiltInStylenames w:val=""4""/>")
        sb.Append("<w:latentStyles w:defLockedState=""off"" w:latentStyleCount=""156""/>")
        ' Style a is the default paragraph style. It applies to every paragraph without a pStyle,
        ' which covers the cover page, the contents page and every table cell.
        sb.Append("<w:style w:type=""paragraph"" w:default=""on"" w:styleId=""a"">")
        sb.Append("<w:name w:val=""Normal""/>")
        sb.Append("<wx:uiName wx:val=""標準""/>")
        sb.Append("<w:pPr>")
        ' Widow control off and justified alignment apply to every paragraph based on this style.
        ' Most paragraphs below override the alignment with their own jc of center, left or right.
        sb.Append("<w:widowControl w:val=""off""/>")
        sb.Append("<w:jc w:val=""both""/>")
        sb.Append("</w:pPr>")
        sb.Append("<w:rPr>")
        sb.Append("<wx:font wx:val=""Century""/>")
        sb.Append("<w:kern w:val=""2""/>")
        ' Font sizes are in half-points: 21 is 10.5 pt here. Elsewhere 20, 24, 36 and 72 are 10,
        ' 12, 18 and 36 pt.
        sb.Append("<w:sz w:val=""21""/>")
        sb.Append("<w:sz-cs w:val=""24""/>")
        sb.Append("<w:lang w:val=""EN-US"" w:fareast=""JA"" w:bidi=""AR-SA""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:style>")
        ' Table headings are written with this style id 1 and outline level 0. This lets a table
        ' of contents inserted in Word list one entry per table.
        sb.Append("<w:style w:type=""paragraph"" w:styleId=""1"">")
        ' heading 1 is based on Normal (a) and names Normal as the next style, so text typed after
        ' a heading in Word goes back to Normal.
        sb.Append("<w:name w:val=""heading 1""/>")
        sb.Append("<wx:uiName wx:val=""見出し 1""/>")
        sb.Append("<w:basedOn w:val=""a""/>")
        sb.Append("<w:next w:val=""a""/>")
        sb.Append("<w:rsid w:val=""00AB1116""/>")
        sb.Append("<w:pPr>")
        sb.Append("<w:pStyle w:val=""1""/>")
        ' keepNext keeps a heading on the same page as the paragraph that follows it, here the
        ' first row of its table.
        sb.Append("<w:keepNext/>")
        sb.Append("<w:outlineLvl w:val=""0""/>")
        sb.Append("</w:pPr>")
        sb.Append("<w:rPr>")
        ' Headings use Arial for Latin text and ＭＳ ゴシック for East Asian text, at size 24, which is
        ' 12 pt.
        sb.Append("<w:rFonts w:ascii=""Arial"" w:fareast=""ＭＳ ゴシック"" w:h-ansi=""Arial""/>")
        sb.Append("<wx:font wx:val=""Arial""/>")
        sb.Append("<w:sz w:val=""24""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:style>")
        ' a0 is the default character style, and the Hyperlink style a3 below is based on it.
        sb.Append("<w:style w:type=""character"" w:default=""on"" w:styleId=""a0"">")
        sb.Append("<w:name w:val=""Default Paragraph Font""/>")
        sb.Append("<wx:uiName wx:val=""段落フォント""/>")
        sb.Append("<w:semiHidden/>")
        sb.Append("</w:style>")
        ' Normal Table has cell margins of 0 at the top and bottom and 108 on the left and right.
        ' The generated tables set their own left and right margins of 99.
        sb.Append("<w:style w:type=""table"" w:default=""on"" w:styleId=""a1"">")
        sb.Append("<w:name w:val=""Normal Table""/>")
        sb.Append("<wx:uiName wx:val=""標準の表""/>")
        sb.Append("<w:semiHidden/>")
        sb.Append("<w:rPr>")
        sb.Append("<wx:font wx:val=""Century""/>")
        sb.Append("</w:rPr>")
        sb.Append("<w:tblPr>")
        sb.Append("<w:tblInd w:w=""0"" w:type=""dxa""/>")
        sb.Append("<w:tblCellMar>")
        sb.Append("<w:top w:w=""0"" w:type=""dxa""/>")
        ' Cell margins are in twentieths of a point, so 108 is 5.4 pt.
        sb.Append("<w:left w:w=""108"" w:type=""dxa""/>")
        sb.Append("<w:bottom w:w=""0"" w:type=""dxa""/>")
        sb.Append("<w:right w:w=""108"" w:type=""dxa""/>")
        sb.Append("</w:tblCellMar>")
        sb.Append("</w:tblPr>")
        sb.Append("</w:style>")
        sb.Append("<w:style w:type=""list"" w:default=""on"" w:styleId=""a2"">")
        sb.Append("<w:name w:val=""No List""/>")
        sb.Append("<wx:uiName wx:val=""リストなし""/>")
        sb.Append("<w:semiHidden/>")
        sb.Append("</w:style>")
        ' toc 1 gets style id 10 because id 1 is already taken by heading 1. toc 2 to toc 9 reuse
        ' ids 2 to 9.
        sb.Append("<w:style w:type=""paragraph"" w:styleId=""10"">")
        sb.Append("<w:name w:val=""toc 1""/>")
        sb.Append("<wx:uiName wx:val=""目次 1""/>")
        sb.Append("<w:basedOn w:val=""a""/>")
        sb.Append("<w:next w:val=""a""/>")
        ' autoRedefine and semiHidden are set on every toc style from 1 to 9 alike. Only the
        ' indent differs from one level to the next.
        sb.Append("<w:autoRedefine/>")
        sb.Append("<w:semiHidden/>")
        sb.Append("<w:rsid w:val=""00AB1116""/>")
        sb.Append("<w:pPr>")
        ' pStyle repeats the style's own id, 10 here, just as toc 2 to toc 9 repeat the ids 2 to
        ' 9.
        sb.Append("<w:pStyle w:val=""10""/>")
        sb.Append("</w:pPr>")
        sb.Append("<w:rPr>")
        sb.Append("<wx:font wx:val=""Century""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:style>")
        sb.Append("<w:style w:type=""character"" w:styleId=""a3"">")
        ' The Hyperlink style is blue (RGB 0000FF) with a single underline, and it is based on the
        ' default character style a0.
        sb.Append("<w:name w:val=""Hyperlink""/>")
        sb.Append("<wx:uiName wx:val=""ハイパーリンク""/>")
        sb.Append("<w:basedOn w:val=""a0""/>")
        sb.Append("<w:rsid w:val=""00AB1116""/>")
        sb.Append("<w:rPr>")
        sb.Append("<w:color w:val=""0000FF""/>")
        sb.Append("<w:u w:val=""single""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:style>")
        sb.Append("<w:style w:type=""paragraph"" w:styleId=""2"">")
        sb.Append("<w:name w:val=""toc 2""/>")
        sb.Append("<wx:uiName wx:val=""目次 2""/>")
        sb.Append("<w:basedOn w:val=""a""/>")
        sb.Append("<w:next w:val=""a""/>")
        sb.Append("<w:autoRedefine/>")
        sb.Append("<w:semiHidden/>")
        sb.Append("<w:rsid w:val=""00AB1116""/>")
        sb.Append("<w:pPr>")
        sb.Append("<w:pStyle w:val=""2""/>")
        ' Each toc level indents a further 100 hundredths of a character, one character per level.
        sb.Append("<w:ind w:left-chars=""100""/>")
        sb.Append("</w:pPr>")
        sb.Append("<w:rPr>")
        sb.Append("<wx:font wx:val=""Century""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:style>")
        sb.Append("<w:style w:type=""paragraph"" w:styleId=""3"">")
        sb.Append("<w:name w:val=""toc 3""/>")
        sb.Append("<wx:uiName wx:val=""目次 3""/>")
        sb.Append("<w:basedOn w:val=""a""/>")
        sb.Append("<w:next w:val=""a""/>")
        sb.Append("<w:autoRedefine/>")
        sb.Append("<w:semiHidden/>")
        sb.Append("<w:rsid w:val=""00AB1116""/>")
        sb.Append("<w:pPr>")
        sb.Append("<w:pStyle w:val=""3""/>")
        ' toc 3 indents 200, which is two characters. Each later level adds 100, so toc 9 ends at
        ' 800, or eight characters.
        sb.Append("<w:ind w:left-chars=""200""/>")
        sb.Append("</w:pPr>")
        sb.Append("<w:rPr>")
        sb.Append("<wx:font wx:val=""Century""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:style>")
        sb.Append("<w:style w:type=""paragraph"" w:styleId=""4"">")
        sb.Append("<w:name w:val=""toc 4""/>")
        sb.Append("<wx:uiName wx:val=""目次 4""/>")
        sb.Append("<w:basedOn w:val=""a""/>")
        sb.Append("<w:next w:val=""a""/>")
        sb.Append("<w:autoRedefine/>")
        sb.Append("<w:semiHidden/>")
        sb.Append("<w:rsid w:val=""00AB1116""/>")
        sb.Append("<w:pPr>")
        sb.Append("<w:pStyle w:val=""4""/>")
        sb.Append("<w:ind w:left-chars=""300""/>")
        sb.Append("</w:pPr>")
        sb.Append("<w:rPr>")
        sb.Append("<wx:font wx:val=""Century""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:style>")
        sb.Append("<w:style w:type=""paragraph"" w:styleId=""5"">")
        sb.Append("<w:name w:val=""toc 5""/>")
        sb.Append("<wx:uiName wx:val=""目次 5""/>")
        sb.Append("<w:basedOn w:val=""a""/>")
        sb.Append("<w:next w:val=""a""/>")
        sb.Append("<w:autoRedefine/>")
        sb.Append("<w:semiHidden/>")
        sb.Append("<w:rsid w:val=""00AB1116""/>")
        sb.Append("<w:pPr>")
        sb.Append("<w:pStyle w:val=""5""/>")
        sb.Append("<w:ind w:left-chars=""400""/>")
        sb.Append("</w:pPr>")
        sb.Append("<w:rPr>")
        sb.Append("<wx:font wx:val=""Century""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:style>")
        sb.Append("<w:style w:type=""paragraph"" w:styleId=""6"">")
        sb.Append("<w:name w:val=""toc 6""/>")
        sb.Append("<wx:uiName wx:val=""目次 6""/>")
        sb.Append("<w:basedOn w:val=""a""/>")
        sb.Append("<w:next w:val=""a""/>")
        sb.Append("<w:autoRedefine/>")
        sb.Append("<w:semiHidden/>")
        sb.Append("<w:rsid w:val=""00AB1116""/>")
        sb.Append("<w:pPr>")
        sb.Append("<w:pStyle w:val=""6""/>")
        sb.Append("<w:ind w:left-chars=""500""/>")
        sb.Append("</w:pPr>")
        sb.Append("<w:rPr>")
        sb.Append("<wx:font wx:val=""Century""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:style>")
        sb.Append("<w:style w:type=""paragraph"" w:styleId=""7"">")
        sb.Append("<w:name w:val=""toc 7""/>")
        sb.Append("<wx:uiName wx:val=""目次 7""/>")
        sb.Append("<w:basedOn w:val=""a""/>")
        sb.Append("<w:next w:val=""a""/>")
        sb.Append("<w:autoRedefine/>")
        sb.Append("<w:semiHidden/>")
        sb.Append("<w:rsid w:val=""00AB1116""/>")
        sb.Append("<w:pPr>")
        sb.Append("<w:pStyle w:val=""7""/>")
        sb.Append("<w:ind w:left-chars=""600""/>")
        sb.Append("</w:pPr>")
        sb.Append("<w:rPr>")
        sb.Append("<wx:font wx:val=""Century""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:style>")
        sb.Append("<w:style w:type=""paragraph"" w:styleId=""8"">")
        sb.Append("<w:name w:val=""toc 8""/>")
        sb.Append("<wx:uiName wx:val=""目次 8""/>")
        sb.Append("<w:basedOn w:val=""a""/>")
        sb.Append("<w:next w:val=""a""/>")
        sb.Append("<w:autoRedefine/>")
        sb.Append("<w:semiHidden/>")
        sb.Append("<w:rsid w:val=""00AB1116""/>")
        sb.Append("<w:pPr>")
        sb.Append("<w:pStyle w:val=""8""/>")
        sb.Append("<w:ind w:left-chars=""700""/>")
        sb.Append("</w:pPr>")
        sb.Append("<w:rPr>")
        sb.Append("<wx:font wx:val=""Century""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:style>")
        sb.Append("<w:style w:type=""paragraph"" w:styleId=""9"">")
        sb.Append("<w:name w:val=""toc 9""/>")
        sb.Append("<wx:uiName wx:val=""目次 9""/>")
        sb.Append("<w:basedOn w:val=""a""/>")
        sb.Append("<w:next w:val=""a""/>")
        sb.Append("<w:autoRedefine/>")
        sb.Append("<w:semiHidden/>")
        sb.Append("<w:rsid w:val=""00AB1116""/>")
        sb.Append("<w:pPr>")
        sb.Append("<w:pStyle w:val=""9""/>")
        sb.Append("<w:ind w:left-chars=""800""/>")
        sb.Append("</w:pPr>")
        sb.Append("<w:rPr>")
        sb.Append("<wx:font wx:val=""Century""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:style>")
        sb.Append("</w:styles>")
        ' These document settings open the file in print layout at 100 percent zoom and tell Word
        ' not to embed system fonts.
        sb.Append("<w:docPr>")
        sb.Append("<w:view w:val=""print""/>")
        sb.Append("<w:zoom w:percent=""100""/>")
        sb.Append("<w:doNotEmbedSystemFonts/>")
        sb.Append("<w:bordersDontSurroundHeader/>")
        sb.Append("<w:bordersDontSurroundFooter/>")
        sb.Append("<w:attachedTemplate w:val=""""/>")
        ' 840 twentieths of a point is 42 pt between default tab stops.
        sb.Append("<w:defaultTabStop w:val=""840""/>")
        ' The horizontal drawing grid spacing of 105 twentieths of a point is 5.25 pt, half of the
        ' 10.5 pt body text size set in the Normal style.
        sb.Append("<w:drawingGridHorizontalSpacing w:val=""105""/>")
        sb.Append("<w:displayHorizontalDrawingGridEvery w:val=""0""/>")
        sb.Append("<w:displayVerticalDrawingGridEvery w:val=""2""/>")
        sb.Append("<w:punctuationKerning/>")
        sb.Append("<w:characterSpacingControl w:val=""CompressPunctuation""/>")
        sb.Append("<w:optimizeForBrowser/>")
        sb.Append("<w:validateAgainstSchema/>")
        sb.Append("<w:saveInvalidXML w:val=""off""/>")
        sb.Append("<w:ignoreMixedContent w:val=""off""/>")
        sb.Append("<w:alwaysShowPlaceholderText w:val=""off""/>")
        ' These compatibility switches change how Word lays out Asian text, punctuation and
        ' tables. The builder writes them unchanged for every document.
        sb.Append("<w:compat>")
        sb.Append("<w:spaceForUL/>")
        sb.Append("<w:balanceSingleByteDoubleByteWidth/>")
        sb.Append("<w:doNotLeaveBackslashAlone/>")
        sb.Append("<w:ulTrailSpace/>")
        sb.Append("<w:doNotExpandShiftReturn/>")
        sb.Append("<w:adjustLineHeightInTable/>")
        sb.Append("<w:breakWrappedTables/>")
        sb.Append("<w:snapToGridInCell/>")
        sb.Append("<w:wrapTextWithPunct/>")
        sb.Append("<w:useAsianBreakRules/>")
        sb.Append("<w:dontGrowAutofit/>")
        sb.Append("<w:useFELayout/>")
        sb.Append("</w:compat>")
        ' The list includes 00AB1116, the value written on every paragraph and row below.
        sb.Append("<wsp:rsids>")
        ' rsidRoot is 00AB1116, the same value carried by the paragraphs, rows and section
        ' properties written below.
        sb.Append("<wsp:rsidRoot wsp:val=""00AB1116""/>")
        sb.Append("<wsp:rsid wsp:val=""0001188C""/>")
        sb.Append("<wsp:rsid wsp:val=""00256E06""/>")
        sb.Append("<wsp:rsid wsp:val=""002D11F5""/>")
        sb.Append("<wsp:rsid wsp:val=""003F5202""/>")
        sb.Append("<wsp:rsid wsp:val=""0058228B""/>")
        sb.Append("<wsp:rsid wsp:val=""005855BB""/>")
        sb.Append("<wsp:rsid wsp:val=""00742474""/>")
        sb.Append("<wsp:rsid wsp:val=""00762FB3""/>")
        sb.Append("<wsp:rsid wsp:val=""008021D6""/>")
        sb.Append("<wsp:rsid wsp:val=""00933E4C""/>")
        sb.Append("<wsp:rsid wsp:val=""00971A54""/>")
        sb.Append("<wsp:rsid wsp:val=""00AB1116""/>")
        sb.Append("<wsp:rsid wsp:val=""00AD7A8E""/>")
        sb.Append("<wsp:rsid wsp:val=""00B36D54""/>")
        sb.Append("<wsp:rsid wsp:val=""00EB7567""/>")
        sb.Append("<wsp:rsid wsp:val=""00F450D1""/>")
        sb.Append("<wsp:rsid wsp:val=""00F71BBD""/>")
        sb.Append("</wsp:rsids>")
        sb.Append("</w:docPr>")
        ' w:body holds one wx:sect. sb opens both, sbTOC and sbDOC add their content inside them,
        ' and sbTitle closes them.
        sb.Append("<w:body>")
        sb.Append("<wx:sect>")
        ' Eleven empty centred paragraphs (0 To 10) push the database name down the cover page.
        ' The two loops below add four each.
        For i As Integer = 0 To 10
            ' Each of these paragraphs is centred and has no runs, so it only adds the height of
            ' one empty line.
            sb.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
            sb.Append("<w:pPr>")
            sb.Append("<w:jc w:val=""center""/>")
            sb.Append("</w:pPr>")
            sb.Append("</w:p>")
        Next i
        ' The paragraph mark of this line is size 36 (18 pt), while the run holding the name is 72
        ' (36 pt). The name therefore prints twice as large as the paragraph mark.
        sb.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
        sb.Append("<w:pPr>")
        sb.Append("<w:jc w:val=""center""/>")
        sb.Append("<w:rPr>")
        sb.Append("<w:sz w:val=""36""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:pPr>")
        sb.Append("<w:r>")
        sb.Append("<w:rPr>")
        sb.Append("<w:sz w:val=""72""/>")
        sb.Append("</w:rPr>")
        ' The cover shows the same escaped database name as the o:Title property, at 36 pt.
        sb.Append("<w:t>" & System.Security.SecurityElement.Escape(Me.cboDB.Text) & "</w:t>")
        sb.Append("</w:r>")
        sb.Append("</w:p>")
        ' Four centred empty paragraphs separate the database name from the title line below.
        For i As Integer = 0 To 3
            sb.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
            sb.Append("<w:pPr>")
            sb.Append("<w:jc w:val=""center""/>")
            sb.Append("</w:pPr>")
            sb.Append("</w:p>")
        Next i
        sb.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
        sb.Append("<w:pPr>")
        sb.Append("<w:jc w:val=""center""/>")
        sb.Append("<w:rPr>")
        sb.Append("<w:rFonts w:hint=""fareast""/>")
        sb.Append("<w:sz w:val=""36""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:pPr>")
        sb.Append("<w:r>")
        sb.Append("<w:rPr>")
        sb.Append("<w:rFonts w:hint=""fareast""/>")
        sb.Append("<wx:font wx:val=""ＭＳ 明朝""/>")
        sb.Append("<w:sz w:val=""36""/>")
        sb.Append("</w:rPr>")
        ' The fixed title テーブル定義 is written without Escape, since it contains none of the
        ' characters that Escape replaces.
        sb.Append("<w:t>テーブル定義</w:t>")
        sb.Append("</w:r>")
        sb.Append("</w:p>")
        ' Four more empty paragraphs separate the title line from the date at the bottom of the
        ' cover.
        For i As Integer = 0 To 3
            sb.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
            sb.Append("<w:pPr>")
            sb.Append("<w:jc w:val=""center""/>")
            sb.Append("</w:pPr>")
            sb.Append("</w:p>")
        Next i
        sb.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
        sb.Append("<w:pPr>")
        sb.Append("<w:jc w:val=""center""/>")
        sb.Append("<w:rPr>")
        sb.Append("<w:sz w:val=""36""/>")
        sb.Append("</w:rPr>")
        sb.Append("</w:pPr>")
        sb.Append("<w:r>")
        sb.Append("<w:rPr>")
        sb.Append("<w:sz w:val=""36""/>")
        sb.Append("</w:rPr>")
        ' Date.Today has no time part, so VB's conversion to text prints only the date, in the
        ' current culture's format.
        sb.Append("<w:t>" & Date.Today & "</w:t>")
        sb.Append("</w:r>")
        sb.Append("</w:p>" & vbCrLf)

        '' 目次
        sbTOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
        sbTOC.Append("<w:pPr>")
        sbTOC.Append("<w:jc w:val=""left""/>")
        sbTOC.Append("<w:rPr>")
        sbTOC.Append("<w:sz w:val=""36""/>")
        sbTOC.Append("</w:rPr>")
        sbTOC.Append("</w:pPr>")
        sbTOC.Append("<w:r>")
        sbTOC.Append("<w:rPr>")
        sbTOC.Append("<w:sz w:val=""36""/>")
        sbTOC.Append("</w:rPr>")
        sbTOC.Append("<w:br w:type=""page""/>")
        sbTOC.Append("</w:r>")
        sbTOC.Append("<w:r>")
        sbTOC.Append("<w:rPr>")
        sbTOC.Append("<w:rFonts w:hint=""fareast""/>")
        sbTOC.Append("<wx:font wx:val=""ＭＳ 明朝""/>")
        sbTOC.Append("<w:sz w:val=""36""/>")
        sbTOC.Append("</w:rPr>")
        sbTOC.Append("<w:t>目　次</w:t>")
        sbTOC.Append("</w:r>")
        sbTOC.Append("</w:p>")
        sbTOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
        sbTOC.Append("<w:pPr>")
        sbTOC.Append("<w:jc w:val=""center""/>")
        sbTOC.Append("</w:pPr>")
        sbTOC.Append("</w:p>")
        sbTOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
        sbTOC.Append("<w:pPr>")
        sbTOC.Append("<w:jc w:val=""center""/>")
        sbTOC.Append("<w:rPr>")
        sbTOC.Append("<w:sz w:val=""36""/>")
        sbTOC.Append("</w:rPr>")
        sbTOC.Append("</w:pPr>")
        sbTOC.Append("<w:r>")
        sbTOC.Append("<w:rPr>")
        sbTOC.Append("<w:sz w:val=""36""/>")
        sbTOC.Append("</w:rPr>")
        ' No table of contents field is written. The page only carries this request, which the
        ' reader replaces in Word with a contents table built from the heading 1 paragraphs.
        sbTOC.Append("<w:t>目次を挿入してください。</w:t>")
        sbTOC.Append("</w:r>")
        sbTOC.Append("</w:p>" & vbCrLf)

        ' Counts ticked tables handled so far, for the progress bar.
        Dim docCnt As Integer = 0
        ' True while a table heading and its w:tbl are written and not yet closed.
        Dim tblOpen As Boolean = False
        ' The bar is shown before the loop, and each ticked table then sets its value, up to 100
        ' after the last one.
        Me.ToolStripProgressBar1.Visible = True
        ' The row index i serves three purposes: it finds the grid row, it is tested for the tick,
        ' and it becomes the bookmark id and _Toc number of that table's heading.
        For i As Integer = 0 To (Me.dv.Rows.Count - 1)
            ' This is the same test as in the counting loop. Refresh only repaints and does not
            ' handle user input, so the ticks cannot change in between, and docCnt reaches exactly
            ' TBLCNT at the last ticked row.
            If Me.dv.Rows(i).Cells(0).Value = LightStatus.TurnedOn Then
                ' docCnt is raised before the table is queried. The progress value set after the
                ' table is written therefore counts this table as done.
                docCnt += 1
                ' The name is taken from the grid cell, so it is exactly the name the table list
                ' query returned. It reaches the column query only through the @TBL parameter.
                Dim TBL As String = Me.dv.Rows(i).Cells(テーブル名.Index).Value
                '' プログレスバー表示
                Me.ToolStripStatusLabel1.Text = TBL
                ' The loop runs on the UI thread; Refresh repaints the status strip so the current
                ' table name shows while work goes on.
                Me.StatusStrip1.Refresh()
                '
                Dim sqlTXT As String
                ' A new connection is opened for every ticked table and closed when its Using
                ' ends. With ten ticked tables, ten connections are opened one after another.
                Using cn As New SqlClient.SqlConnection
                    Try
                        cn.ConnectionString = TOOL.DB.ConnectionString(Me.cboDB.Text)
                        cn.Open()
                    Catch ex As Exception
                        ' Nothing is written when the database cannot be opened.
                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, Me.Text)
                        Me.ToolStripStatusLabel1.Text = ""
                        Me.ToolStripProgressBar1.Visible = False
                        ' Leaving here skips the save dialog, so everything built so far is
                        ' discarded, and the last database is not written to the settings.
                        Exit Sub
                    End Try
                    sqlTXT = ""
                    ' The same version test as for the table list chooses between catalog views
                    ' and the older system tables. Both branches return the aliases read below.
                    If cn.ServerVersion.StartsWith("09") = True Then
                        ' The loop below reads FLD, TYP, FLDSIZE, キー, NULL許可, 照合順序, 規定値, 説明 and
                        ' テーブル説明 by name, so each branch must return every one of these aliases.
                        sqlTXT += " select tbl.name AS TBL,"
                        sqlTXT += " tbl.create_date AS create_date,"
                        sqlTXT += " tbl.modify_date AS modify_date,"
                        sqlTXT += " xp.value AS テーブル説明,"
                        sqlTXT += "         clmns.name  AS FLD,"
                        sqlTXT += "         usrt.name   AS TYP,"
                        ' max_length counts bytes, so nchar and nvarchar are halved to characters:
                        ' nvarchar(50) has max_length 100 and shows 50. The -1 of an nvarchar(max)
                        ' column is not halved and shows as -1.
                        sqlTXT += " CAST(CASE WHEN baset.name IN (N'nchar', N'nvarchar') AND clmns.max_length <> -1 THEN clmns.max_length/2 ELSE clmns.max_length END AS int) AS [FLDSIZE],"
                        ' 1 when the joins to the primary key's sys.indexes row and its
                        ' sys.index_columns find this column, else 0. This drives the fill of the
                        ' number cell.
                        sqlTXT += " (CASE WHEN ind_c.object_id IS NULL THEN 0 ELSE 1 END) AS キー,"
                        ' Cast to tinyint so both branches give 0 or 1 for the check-mark test.
                        sqlTXT += " CAST(clmns.is_nullable AS tinyint) AS NULL許可,"
                        ' collation_name is NULL for columns that are not character types, such as
                        ' int. For those columns TOOL.GetDbNull receives a DBNull.
                        sqlTXT += " clmns.collation_name as 照合順序,"
                        ' The definition is the text the server stores for the default. For
                        ' example, a default of 0 is typically stored as ((0)) and getdate() as
                        ' (getdate()), and the document prints that text.
                        sqlTXT += " defCst.definition AS 規定値,"
                        sqlTXT += " xpFLD.value AS 説明"
                        sqlTXT += "  FROM sys.tables AS tbl"
                        ' The inner join gives one row per column. All the joins after it are left
                        ' outer, so a missing type, description, default or key only leaves NULLs
                        ' and never drops a column.
                        sqlTXT += " INNER JOIN sys.all_columns AS clmns ON clmns.object_id=tbl.object_id "
                        ' TYP comes from usrt, the type the column was declared with, so a column
                        ' of an alias type shows the alias name rather than its base type.
                        sqlTXT += " LEFT OUTER JOIN sys.types AS usrt ON usrt.user_type_id = clmns.user_type_id"
                        ' Joining on user_type_id = system_type_id keeps only built-in types, so
                        ' baset is the base type even when usrt is an alias type. The halving rule
                        ' tests this base type name.
                        sqlTXT += " LEFT OUTER JOIN sys.types AS baset ON baset.user_type_id = clmns.system_type_id and baset.user_type_id = baset.system_type_id"
                        sqlTXT += " left outer join sys.extended_properties xp on "
                        sqlTXT += " 	xp.name in (N'MS_Description') "
                        sqlTXT += " 	and (class = 1) AND (minor_id = 0) and (major_id = OBJECT_ID(tbl.name))"
                        sqlTXT += " left outer join sys.extended_properties xpFLD on "
                        sqlTXT += " 	xpFLD.name in (N'MS_Description') "
                        ' Column descriptions have minor_id equal to the column_id. The table's
                        ' own description has minor_id 0.
                        sqlTXT += " 	and (xpFLD.class = 1) AND (xpFLD.minor_id > 0) and (xpFLD.major_id = clmns.object_id) and (xpFLD.minor_id = clmns.column_id)"
                        ' The default constraint of this column, if any; its definition text is
                        ' printed as is.
                        sqlTXT += " left outer join sys.default_constraints defCst on defCst.parent_object_id = clmns.object_id"
                        sqlTXT += "     and defCst.parent_column_id = clmns.column_id "
                        ' A table has at most one primary key, so this join adds no extra rows.
                        ' For a table without a primary key, ind and ind_c are NULL and every
                        ' column's キー is 0.
                        sqlTXT += " left outer join sys.indexes ind ON ind.object_id = tbl.object_id and ind.is_primary_key = 1 "
                        sqlTXT += " left outer join sys.index_columns ind_c on ind_c.object_id = ind.object_id and ind_c.index_id = ind.index_id and ind_c.column_id = clmns.column_id"
                        sqlTXT += "  WHERE"
                        sqlTXT += "  tbl.name = @TBL AND "
                        sqlTXT += "  (CAST("
                        sqlTXT += "   case "
                        sqlTXT += "      when tbl.is_ms_shipped = 1 then 1"
                        sqlTXT += "      when ("
                        sqlTXT += "          select "
                        sqlTXT += "              major_id "
                        sqlTXT += "          from "
                        sqlTXT += "              sys.extended_properties "
                        sqlTXT += "          where "
                        sqlTXT += "              major_id = tbl.object_id and "
                        sqlTXT += "              minor_id = 0 and "
                        sqlTXT += "              class = 1 and "
                        sqlTXT += "              name = N'microsoft_database_tools_support') "
                        sqlTXT += "          is not null then 1"
                        sqlTXT += "      else 0"
                        sqlTXT += "  end          "
                        sqlTXT += "               AS bit)=0)"
                        ' One row per column in definition order, which gives the numbering in the
                        ' document.
                        sqlTXT += " ORDER BY clmns.column_id ASC"
                    Else
                        ' The older branch builds its query with += from an empty sqlTXT, and its
                        ' first fragment needs no leading space.
                        sqlTXT += "select o.name TBL,c.name FLD,t.name TYP,"
                        ' Here length is also in bytes. nvarchar, nchar and ntext are halved, so
                        ' nchar(10) with length 20 shows 10.
                        sqlTXT += " (CASE t.name "
                        sqlTXT += " WHEN 'nvarchar' THEN c.length / 2 "
                        sqlTXT += " WHEN 'nchar' THEN  c.length / 2 "
                        sqlTXT += " WHEN 'ntext' THEN  c.length / 2 "
                        sqlTXT += " ELSE c.length END ) FLDSIZE,"
                        ' This alias is spelled null許可 in lower case. SqlDataReader looks a name
                        ' up case-sensitively first and then without regard to case, so
                        ' dr.Item("NULL許可") below still finds it.
                        sqlTXT += " c.isnullable null許可,"
                        sqlTXT += " c.collation 照合順序,"
                        ' The table description repeats on every column row, but the loop below
                        ' reads it only for the first row, when the heading is written.
                        sqlTXT += " pt.value テーブル説明,"
                        sqlTXT += " k.text 規定値,"
                        ' The derived table ik holds columns of the table's index whose same-named
                        ' object has xtype PK, so キー is 1 only for those columns.
                        sqlTXT += " (CASE WHEN ik.xtype = 'PK' THEN 1 ELSE 0 END) キー,"
                        sqlTXT += " p.value 説明"
                        sqlTXT += " from sysobjects o"
                        sqlTXT += " left join syscolumns c on c.id = o.id"
                        sqlTXT += " inner join systypes t on c.xtype = t.xusertype"
                        sqlTXT += " left outer join sysproperties "
                        ' type 4 with smallid = colid is a column-level MS_Description. type 3
                        ' with smallid 0 below is the table's own.
                        sqlTXT += " p on p.id = c.id and p.smallid = c.colid and p.type = 4 and p.name = 'MS_Description'"
                        sqlTXT += " left outer join sysproperties "
                        sqlTXT += " pt on pt.id = o.id and pt.smallid = 0 and pt.type = 3 and pt.name = 'MS_Description'"
                        sqlTXT += " left outer join syscomments "
                        ' cdefault is the id of the column's default object, and its text comes
                        ' from syscomments.
                        sqlTXT += " k on k.id = c.cdefault "
                        sqlTXT += " left outer join ("
                        ' The derived table lists, for this table only, each index key column
                        ' together with the xtype of the object that shares the index's name. Only
                        ' rows whose xtype is PK are kept.
                        sqlTXT += " select o.id,ik.colid,oi.xtype from dbo.sysobjects o"
                        sqlTXT += " left outer join sysindexes i on i.id = o.id"
                        sqlTXT += " left outer join sysindexkeys ik on ik.id = i.id and ik.indid = i.indid"
                        ' A primary key constraint and its index share a name, and the
                        ' constraint's parent_obj is the table. This join is what links an index
                        ' to the PK constraint.
                        sqlTXT += " left outer join sysobjects oi on oi.parent_obj = i.id and oi.name=i.name"
                        ' QUOTENAME puts the name in brackets so object_id resolves names that
                        ' contain spaces or other special characters.
                        sqlTXT += " where o.id = object_id(QUOTENAME(@TBL)) and OBJECTPROPERTY(o.id, N'IsUserTable') = 1"
                        sqlTXT += " and oi.xtype='PK'"
                        sqlTXT += " ) ik on ik.id = o.id and ik.colid = c.colid"
                        sqlTXT += " where o.id = object_id(QUOTENAME(@TBL)) and OBJECTPROPERTY(o.id, N'IsUserTable') = 1"
                        sqlTXT += " order by c.colid"
                    End If
                    ' The command runs whichever of the two query texts was chosen, with one
                    ' parameter bound to the table name.
                    Using cm As New SqlClient.SqlCommand()
                        With cm
                            .CommandText = sqlTXT
                            .CommandType = CommandType.Text
                            .Connection = cn
                            ' The table name travels as a parameter, not spliced into the SQL
                            ' text.
                            .Parameters.AddWithValue("@TBL", TBL)
                        End With
                        ' Counts column rows of the current table; 0 means the heading and header
                        ' row are still to be written.
                        Dim acnt As Integer = 0
                        ' Using closes the reader if writing a row throws. The explicit Close
                        ' after the loop covers the normal path.
                        Using dr As SqlClient.SqlDataReader = cm.ExecuteReader()
                            ' Each Read yields one column of the current table, in the order the
                            ' query sorted them. Each pass writes exactly one table row into
                            ' sbDOC.
                            While dr.Read()
                                ' The heading and header row are written only when the first
                                ' column row arrives, so a table whose query returns no rows adds
                                ' nothing to the document.
                                If acnt = 0 Then
                                    ' シートが切り替わるので Section 分割
                                    If tblOpen Then
                                        ' The previous table's w:tbl and wx:sub-section are closed
                                        ' before this one opens. The final table is closed after
                                        ' the loop instead, through the same tblOpen flag.
                                        sbDOC.Append("</w:tbl>" & vbCrLf)
                                        sbDOC.Append("</wx:sub-section>" & vbCrLf)
                                    End If
                                    ' The flag is set as soon as a table is opened and stays True
                                    ' for the rest of the loop. The check after the loop then
                                    ' knows a last table needs closing.
                                    tblOpen = True
                                    ' Each table gets its own wx:sub-section, holding its heading
                                    ' paragraph and its w:tbl.
                                    sbDOC.Append("<wx:sub-section>")
                                    sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                    sbDOC.Append("<w:pPr>")
                                    ' Heading 1 style from the header, so each table heading sits
                                    ' at outline level 0 for the table of contents.
                                    sbDOC.Append("<w:pStyle w:val=""1""/>")
                                    sbDOC.Append("</w:pPr>")
                                    sbDOC.Append("<w:r>")
                                    sbDOC.Append("<w:fldChar w:fldCharType=""end""/>")
                                    sbDOC.Append("</w:r>")
                                    sbDOC.Append("<w:r>")
                                    ' Each table starts on a new page.
                                    sbDOC.Append("<w:br w:type=""page""/>")
                                    sbDOC.Append("</w:r>")
                                    ' The bookmark id and the _Toc name use the grid row index i,
                                    ' which differs for every table, so ids stay unique within the
                                    ' document.
                                    sbDOC.Append("<aml:annotation aml:id=""" & i & """ w:type=""Word.Bookmark.Start"" w:name=""_Toc" & i & """/>")
                                    ' The run between the bookmark start and end holds the heading
                                    ' text. For grid row 5, for example, the bookmark is named
                                    ' _Toc5 and carries id 5 at both ends.
                                    sbDOC.Append("<w:r>")
                                    sbDOC.Append("<w:t>")
                                    ' The heading takes the name from the grid row, the same name
                                    ' the query was filtered by through @TBL.
                                    sbDOC.Append(System.Security.SecurityElement.Escape(Me.dv.Rows(i).Cells(テーブル名.Index).Value))
                                    ' The table description is appended in brackets only when one
                                    ' exists. For example, a table Orders with description 受注
                                    ' becomes "Orders(受注)".
                                    If Not IsDBNull(dr.Item("テーブル説明")) Then
                                        sbDOC.Append("(" & System.Security.SecurityElement.Escape(TOOL.GetDbNull(dr.Item("テーブル説明"), "", "", True)) & ")")
                                    End If
                                    sbDOC.Append("</w:t>")
                                    sbDOC.Append("</w:r>")
                                    ' The end marker reuses i, which pairs it with the start
                                    ' marker written before the heading text.
                                    sbDOC.Append("<aml:annotation aml:id=""" & i & """ w:type=""Word.Bookmark.End""/>")
                                    sbDOC.Append("</w:p>")

                                    ' Fixed layout keeps the grid widths instead of fitting
                                    ' columns to their content.
                                    sbDOC.Append("<w:tbl>")
                                    sbDOC.Append("<w:tblPr>")
                                    sbDOC.Append("<w:tblW w:w=""0"" w:type=""auto""/>")
                                    sbDOC.Append("<w:tblBorders>")
                                    ' Border w:sz is in eighths of a point, so 4 draws a
                                    ' half-point line. The same line is used on all four outer
                                    ' edges and on the inside horizontal and vertical edges.
                                    sbDOC.Append("<w:top w:val=""single"" w:sz=""4"" wx:bdrwidth=""10"" w:space=""0"" w:color=""auto""/>")
                                    sbDOC.Append("<w:left w:val=""single"" w:sz=""4"" wx:bdrwidth=""10"" w:space=""0"" w:color=""auto""/>")
                                    sbDOC.Append("<w:bottom w:val=""single"" w:sz=""4"" wx:bdrwidth=""10"" w:space=""0"" w:color=""auto""/>")
                                    sbDOC.Append("<w:right w:val=""single"" w:sz=""4"" wx:bdrwidth=""10"" w:space=""0"" w:color=""auto""/>")
                                    sbDOC.Append("<w:insideH w:val=""single"" w:sz=""4"" wx:bdrwidth=""10"" w:space=""0"" w:color=""auto""/>")
                                    sbDOC.Append("<w:insideV w:val=""single"" w:sz=""4"" wx:bdrwidth=""10"" w:space=""0"" w:color=""auto""/>")
                                    sbDOC.Append("</w:tblBorders>")
                                    sbDOC.Append("<w:tblLayout w:type=""Fixed""/>")
                                    sbDOC.Append("<w:tblCellMar>")
                                    ' Left and right cell margins of 99 twentieths of a point, or
                                    ' 4.95 pt, replace the 108 from the Normal Table style for
                                    ' this table.
                                    sbDOC.Append("<w:left w:w=""99"" w:type=""dxa""/>")
                                    sbDOC.Append("<w:right w:w=""99"" w:type=""dxa""/>")
                                    sbDOC.Append("</w:tblCellMar>")
                                    sbDOC.Append("</w:tblPr>" & vbCrLf)

                                    ' The grid widths are in twentieths of a point and sum to
                                    ' 15704 (567+2835+1701+680+850+2268+2268+4535). That is the
                                    ' landscape page width of 16838 minus the 567 left and right
                                    ' margins set in the section properties, so the table fills
                                    ' the text width exactly. A change to one width or margin
                                    ' needs a matching change to the others.
                                    sbDOC.Append("<w:tblGrid>")
                                    sbDOC.Append("<w:gridCol w:w=""567""/>")
                                    sbDOC.Append("<w:gridCol w:w=""2835""/>")
                                    sbDOC.Append("<w:gridCol w:w=""1701""/>")
                                    sbDOC.Append("<w:gridCol w:w=""680""/>")
                                    sbDOC.Append("<w:gridCol w:w=""850""/>")
                                    sbDOC.Append("<w:gridCol w:w=""2268""/>")
                                    sbDOC.Append("<w:gridCol w:w=""2268""/>")
                                    sbDOC.Append("<w:gridCol w:w=""4535""/>")
                                    sbDOC.Append("</w:tblGrid>" & vbCrLf)
                                    ' The header row has eight cells with the captions №, 列名,
                                    ' データ型, 長さ, NULL, 照合順序, 規定値 and 説明, in the same order as the
                                    ' data cells below. Only the lines of this row are ended with
                                    ' vbCrLf.
                                    sbDOC.Append("<w:tr wsp:rsidR=""00AB1116"" wsp:rsidTr=""00AB1116"">" & vbCrLf)
                                    ' tblPrEx sets the top and bottom cell margins of this row to
                                    ' 0, and each data row below repeats the same setting.
                                    sbDOC.Append("<w:tblPrEx>" & vbCrLf)
                                    sbDOC.Append("<w:tblCellMar>" & vbCrLf)
                                    sbDOC.Append("<w:top w:w=""0"" w:type=""dxa""/>" & vbCrLf)
                                    sbDOC.Append("<w:bottom w:w=""0"" w:type=""dxa""/>" & vbCrLf)
                                    sbDOC.Append("</w:tblCellMar>" & vbCrLf)
                                    sbDOC.Append("</w:tblPrEx>" & vbCrLf)
                                    ' Each header cell repeats its column's grid width in tcW. The
                                    ' data cells below use the same eight widths in the same
                                    ' order, and the three lists must stay in step.
                                    sbDOC.Append("<w:tc>" & vbCrLf)
                                    sbDOC.Append("<w:tcPr>" & vbCrLf)
                                    ' Only the number column carries a cell-level bottom border,
                                    ' in the header and in each data row.
                                    sbDOC.Append("<w:tcW w:w=""567"" w:type=""dxa""/>" & vbCrLf)
                                    sbDOC.Append("<w:tcBorders>" & vbCrLf)
                                    sbDOC.Append("<w:bottom w:val=""single"" w:sz=""4"" wx:bdrwidth=""10"" w:space=""0"" w:color=""auto""/>" & vbCrLf)
                                    sbDOC.Append("</w:tcBorders>" & vbCrLf)
                                    ' The header cells all use fill auto. Only the number cell of
                                    ' a data row can get a coloured fill.
                                    sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>" & vbCrLf)
                                    sbDOC.Append("</w:tcPr>" & vbCrLf)
                                    sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRPr=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">" & vbCrLf)
                                    sbDOC.Append("<w:pPr>" & vbCrLf)
                                    sbDOC.Append("<w:jc w:val=""center""/>" & vbCrLf)
                                    sbDOC.Append("<w:rPr>" & vbCrLf)
                                    sbDOC.Append("<w:sz w:val=""20""/>" & vbCrLf)
                                    sbDOC.Append("</w:rPr>" & vbCrLf)
                                    sbDOC.Append("</w:pPr>" & vbCrLf)
                                    sbDOC.Append("<w:r>" & vbCrLf)
                                    sbDOC.Append("<w:rPr>" & vbCrLf)
                                    sbDOC.Append("<w:sz w:val=""20""/>" & vbCrLf)
                                    sbDOC.Append("</w:rPr>" & vbCrLf)
                                    sbDOC.Append("<w:t>№</w:t>" & vbCrLf)
                                    sbDOC.Append("</w:r>" & vbCrLf)
                                    sbDOC.Append("</w:p>" & vbCrLf)
                                    sbDOC.Append("</w:tc>" & vbCrLf)
                                    ' From the second header cell on, each caption run that holds
                                    ' Japanese text carries the fareast hint and the ＭＳ 明朝 font,
                                    ' all at size 20, which is 10 pt.
                                    sbDOC.Append("<w:tc>")
                                    sbDOC.Append("<w:tcPr>")
                                    sbDOC.Append("<w:tcW w:w=""2835"" w:type=""dxa""/>")
                                    sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                    sbDOC.Append("</w:tcPr>")
                                    sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRPr=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                    sbDOC.Append("<w:pPr>")
                                    sbDOC.Append("<w:jc w:val=""center""/>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    sbDOC.Append("</w:pPr>")
                                    sbDOC.Append("<w:r>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:rFonts w:hint=""fareast""/>")
                                    sbDOC.Append("<wx:font wx:val=""ＭＳ 明朝""/>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    sbDOC.Append("<w:t>列名</w:t>")
                                    sbDOC.Append("</w:r>")
                                    sbDOC.Append("</w:p>")
                                    sbDOC.Append("</w:tc>" & vbCrLf)
                                    sbDOC.Append("<w:tc>")
                                    sbDOC.Append("<w:tcPr>")
                                    sbDOC.Append("<w:tcW w:w=""1701"" w:type=""dxa""/>")
                                    sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                    sbDOC.Append("</w:tcPr>")
                                    sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRPr=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                    sbDOC.Append("<w:pPr>")
                                    sbDOC.Append("<w:jc w:val=""center""/>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    sbDOC.Append("</w:pPr>")
                                    sbDOC.Append("<w:r>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:rFonts w:hint=""fareast""/>")
                                    sbDOC.Append("<wx:font wx:val=""ＭＳ 明朝""/>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    sbDOC.Append("<w:t>データ型</w:t>")
                                    sbDOC.Append("</w:r>")
                                    sbDOC.Append("</w:p>")
                                    sbDOC.Append("</w:tc>" & vbCrLf)
                                    sbDOC.Append("<w:tc>")
                                    sbDOC.Append("<w:tcPr>")
                                    sbDOC.Append("<w:tcW w:w=""680"" w:type=""dxa""/>")
                                    sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                    sbDOC.Append("</w:tcPr>")
                                    sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRPr=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                    sbDOC.Append("<w:pPr>")
                                    sbDOC.Append("<w:jc w:val=""center""/>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    sbDOC.Append("</w:pPr>")
                                    sbDOC.Append("<w:r>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:rFonts w:hint=""fareast""/>")
                                    sbDOC.Append("<wx:font wx:val=""ＭＳ 明朝""/>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    sbDOC.Append("<w:t>長さ</w:t>")
                                    sbDOC.Append("</w:r>")
                                    sbDOC.Append("</w:p>")
                                    sbDOC.Append("</w:tc>" & vbCrLf)
                                    sbDOC.Append("<w:tc>")
                                    sbDOC.Append("<w:tcPr>")
                                    sbDOC.Append("<w:tcW w:w=""850"" w:type=""dxa""/>")
                                    sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                    sbDOC.Append("</w:tcPr>")
                                    sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRPr=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                    sbDOC.Append("<w:pPr>")
                                    sbDOC.Append("<w:jc w:val=""center""/>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    sbDOC.Append("</w:pPr>")
                                    sbDOC.Append("<w:r>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    ' The NULL caption is Latin text, so its run has no East Asian
                                    ' font hint, unlike the Japanese captions around it.
                                    sbDOC.Append("<w:t>NULL</w:t>")
                                    sbDOC.Append("</w:r>")
                                    sbDOC.Append("</w:p>")
                                    sbDOC.Append("</w:tc>" & vbCrLf)
                                    sbDOC.Append("<w:tc>")
                                    sbDOC.Append("<w:tcPr>")
                                    sbDOC.Append("<w:tcW w:w=""2268"" w:type=""dxa""/>")
                                    sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                    sbDOC.Append("</w:tcPr>")
                                    sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRPr=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                    sbDOC.Append("<w:pPr>")
                                    sbDOC.Append("<w:jc w:val=""center""/>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    sbDOC.Append("</w:pPr>")
                                    sbDOC.Append("<w:r>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:rFonts w:hint=""fareast""/>")
                                    sbDOC.Append("<wx:font wx:val=""ＭＳ 明朝""/>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    sbDOC.Append("<w:t>照合順序</w:t>")
                                    sbDOC.Append("</w:r>")
                                    sbDOC.Append("</w:p>")
                                    sbDOC.Append("</w:tc>" & vbCrLf)
                                    sbDOC.Append("<w:tc>")
                                    sbDOC.Append("<w:tcPr>")
                                    sbDOC.Append("<w:tcW w:w=""2268"" w:type=""dxa""/>")
                                    sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                    sbDOC.Append("</w:tcPr>")
                                    sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRPr=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                    sbDOC.Append("<w:pPr>")
                                    sbDOC.Append("<w:jc w:val=""center""/>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    sbDOC.Append("</w:pPr>")
                                    sbDOC.Append("<w:r>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:rFonts w:hint=""fareast""/>")
                                    sbDOC.Append("<wx:font wx:val=""ＭＳ 明朝""/>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    sbDOC.Append("<w:t>規定値</w:t>")
                                    sbDOC.Append("</w:r>")
                                    sbDOC.Append("</w:p>")
                                    sbDOC.Append("</w:tc>" & vbCrLf)
                                    sbDOC.Append("<w:tc>")
                                    sbDOC.Append("<w:tcPr>")
                                    sbDOC.Append("<w:tcW w:w=""4535"" w:type=""dxa""/>")
                                    sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                    sbDOC.Append("</w:tcPr>")
                                    sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRPr=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                    sbDOC.Append("<w:pPr>")
                                    sbDOC.Append("<w:jc w:val=""center""/>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    sbDOC.Append("</w:pPr>")
                                    sbDOC.Append("<w:r>")
                                    sbDOC.Append("<w:rPr>")
                                    sbDOC.Append("<w:rFonts w:hint=""fareast""/>")
                                    sbDOC.Append("<wx:font wx:val=""ＭＳ 明朝""/>")
                                    sbDOC.Append("<w:sz w:val=""20""/>")
                                    sbDOC.Append("</w:rPr>")
                                    sbDOC.Append("<w:t>説明</w:t>")
                                    sbDOC.Append("</w:r>")
                                    sbDOC.Append("</w:p>")
                                    sbDOC.Append("</w:tc>" & vbCrLf)
                                    ' The header row is complete. From here, each Read adds one
                                    ' data row under it until the reader runs out of rows for this
                                    ' table.
                                    sbDOC.Append("</w:tr>" & vbCrLf)
                                End If
                                ' acnt is raised before the row is written, so the first column is
                                ' numbered 1, and numbering restarts for each table.
                                acnt += 1
                                ' Each data row repeats the header's eight cells in the same order
                                ' and widths: number, name, type, length, NULL mark, collation,
                                ' default and description.
                                sbDOC.Append("<w:tr wsp:rsidR=""00AB1116"" wsp:rsidTr=""00AB1116"">")
                                sbDOC.Append("<w:tblPrEx>")
                                sbDOC.Append("<w:tblCellMar>")
                                sbDOC.Append("<w:top w:w=""0"" w:type=""dxa""/>")
                                sbDOC.Append("<w:bottom w:w=""0"" w:type=""dxa""/>")
                                sbDOC.Append("</w:tblCellMar>")
                                sbDOC.Append("</w:tblPrEx>")
                                sbDOC.Append("<w:tc>")
                                sbDOC.Append("<w:tcPr>")
                                sbDOC.Append("<w:tcW w:w=""567"" w:type=""dxa""/>")
                                sbDOC.Append("<w:tcBorders>")
                                sbDOC.Append("<w:bottom w:val=""single"" w:sz=""4"" wx:bdrwidth=""10"" w:space=""0"" w:color=""auto""/>")
                                sbDOC.Append("</w:tcBorders>")
                                ' A key column gets the FF99CC fill on its number cell; all other
                                ' cells keep fill auto.
                                If TOOL.GetDbNull(dr.Item("キー"), 1, "", True) = 1 Then
                                    sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""FF99CC""/>")
                                Else
                                    sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                End If
                                sbDOC.Append("</w:tcPr>")
                                sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                sbDOC.Append("<w:pPr>")
                                sbDOC.Append("<w:jc w:val=""center""/>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("</w:pPr>")
                                sbDOC.Append("<w:r>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("<w:t>")
                                ' acnt is written as a plain integer, so the first column of every
                                ' table shows 1, the second 2, and so on.
                                sbDOC.Append(acnt)
                                sbDOC.Append("</w:t>")
                                sbDOC.Append("</w:r>")
                                sbDOC.Append("</w:p>")
                                sbDOC.Append("</w:tc>")
                                sbDOC.Append("<w:tc>")
                                sbDOC.Append("<w:tcPr>")
                                sbDOC.Append("<w:tcW w:w=""2835"" w:type=""dxa""/>")
                                sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                sbDOC.Append("</w:tcPr>")
                                sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                sbDOC.Append("<w:pPr>")
                                sbDOC.Append("<w:jc w:val=""left""/>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:rFonts w:hint=""fareast""/>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("</w:pPr>")
                                sbDOC.Append("<w:r>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:rFonts w:hint=""fareast""/>")
                                sbDOC.Append("<wx:font wx:val=""ＭＳ 明朝""/>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("<w:t>")
                                ' The column name is escaped, so a name containing & or < stays
                                ' text inside w:t.
                                sbDOC.Append(System.Security.SecurityElement.Escape(TOOL.GetDbNull(dr.Item("FLD"), "", "", True)))
                                sbDOC.Append("</w:t>")
                                sbDOC.Append("</w:r>")
                                sbDOC.Append("</w:p>")
                                sbDOC.Append("</w:tc>")
                                sbDOC.Append("<w:tc>")
                                sbDOC.Append("<w:tcPr>")
                                sbDOC.Append("<w:tcW w:w=""1701"" w:type=""dxa""/>")
                                sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                sbDOC.Append("</w:tcPr>")
                                sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                sbDOC.Append("<w:pPr>")
                                sbDOC.Append("<w:jc w:val=""left""/>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:rFonts w:hint=""fareast""/>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("</w:pPr>")
                                sbDOC.Append("<w:r>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("<w:t>")
                                ' The type name is escaped like the other text values. For a
                                ' column declared nvarchar(50) this cell shows nvarchar, and its
                                ' length goes in the next cell.
                                sbDOC.Append(System.Security.SecurityElement.Escape(TOOL.GetDbNull(dr.Item("TYP"), "", "", True)))
                                sbDOC.Append("</w:t>")
                                sbDOC.Append("</w:r>")
                                sbDOC.Append("</w:p>")
                                sbDOC.Append("</w:tc>")
                                sbDOC.Append("<w:tc>")
                                sbDOC.Append("<w:tcPr>")
                                sbDOC.Append("<w:tcW w:w=""680"" w:type=""dxa""/>")
                                sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                sbDOC.Append("</w:tcPr>")
                                sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                sbDOC.Append("<w:pPr>")
                                ' Lengths are right-aligned so digits line up.
                                sbDOC.Append("<w:jc w:val=""right""/>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:rFonts w:hint=""fareast""/>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("</w:pPr>")
                                sbDOC.Append("<w:r>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("<w:t>")
                                ' FLDSIZE is a number, so it is written without Escape. For
                                ' example, an int column shows 4, its size in bytes, and a
                                ' varchar(max) column shows -1 in the newer branch.
                                sbDOC.Append(TOOL.GetDbNull(dr.Item("FLDSIZE"), "", "", True))
                                sbDOC.Append("</w:t>")
                                sbDOC.Append("</w:r>")
                                sbDOC.Append("</w:p>")
                                sbDOC.Append("</w:tc>")
                                sbDOC.Append("<w:tc>")
                                sbDOC.Append("<w:tcPr>")
                                sbDOC.Append("<w:tcW w:w=""850"" w:type=""dxa""/>")
                                sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                sbDOC.Append("</w:tcPr>")
                                sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                sbDOC.Append("<w:pPr>")
                                sbDOC.Append("<w:jc w:val=""center""/>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("</w:pPr>")
                                sbDOC.Append("<w:r>")
                                sbDOC.Append("<w:rPr>")
                                ' All font slots are set to ＭＳ 明朝 so the check mark and the
                                ' full-width space use that font.
                                sbDOC.Append("<w:rFonts w:ascii=""ＭＳ 明朝"" w:h-ansi=""ＭＳ 明朝"" w:cs=""ＭＳ 明朝"" w:hint=""fareast""/>")
                                sbDOC.Append("<wx:font wx:val=""ＭＳ 明朝""/>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("<w:t>")
                                ' NULL許可 is 1 when the column accepts NULL, which prints a check
                                ' mark. Otherwise a full-width space goes into the cell.
                                If TOOL.GetDbNull(dr.Item("NULL許可"), 0, "", True) = 1 Then
                                    ' The check mark goes into the run that the rFonts setting
                                    ' above puts in ＭＳ 明朝.
                                    sbDOC.Append("✓")
                                Else
                                    sbDOC.Append("　")
                                End If
                                sbDOC.Append("</w:t>")
                                sbDOC.Append("</w:r>")
                                sbDOC.Append("</w:p>")
                                sbDOC.Append("</w:tc>")
                                sbDOC.Append("<w:tc>")
                                sbDOC.Append("<w:tcPr>")
                                sbDOC.Append("<w:tcW w:w=""2268"" w:type=""dxa""/>")
                                sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                sbDOC.Append("</w:tcPr>")
                                sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                sbDOC.Append("<w:pPr>")
                                sbDOC.Append("<w:jc w:val=""left""/>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("</w:pPr>")
                                sbDOC.Append("<w:r>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("<w:t>")
                                ' The collation name is escaped and left-aligned. Non-character
                                ' columns show whatever TOOL.GetDbNull returns for NULL.
                                sbDOC.Append(System.Security.SecurityElement.Escape(TOOL.GetDbNull(dr.Item("照合順序"), "", "", True)))
                                sbDOC.Append("</w:t>")
                                sbDOC.Append("</w:r>")
                                sbDOC.Append("</w:p>")
                                sbDOC.Append("</w:tc>")
                                sbDOC.Append("<w:tc>")
                                sbDOC.Append("<w:tcPr>")
                                sbDOC.Append("<w:tcW w:w=""2268"" w:type=""dxa""/>")
                                sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                sbDOC.Append("</w:tcPr>")
                                sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                sbDOC.Append("<w:pPr>")
                                sbDOC.Append("<w:jc w:val=""left""/>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:rFonts w:hint=""fareast""/>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("</w:pPr>")
                                sbDOC.Append("<w:r>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("<w:t>")
                                ' The default text is escaped, so a default such as ('A&B') is
                                ' stored as ('A&amp;B') in the XML and still prints unchanged in
                                ' Word.
                                sbDOC.Append(System.Security.SecurityElement.Escape(TOOL.GetDbNull(dr.Item("規定値"), "", "", True)))
                                sbDOC.Append("</w:t>")
                                sbDOC.Append("</w:r>")
                                sbDOC.Append("</w:p>")
                                sbDOC.Append("</w:tc>")
                                sbDOC.Append("<w:tc>")
                                sbDOC.Append("<w:tcPr>")
                                sbDOC.Append("<w:tcW w:w=""4535"" w:type=""dxa""/>")
                                sbDOC.Append("<w:shd w:val=""clear"" w:color=""auto"" w:fill=""auto""/>")
                                sbDOC.Append("</w:tcPr>")
                                sbDOC.Append("<w:p wsp:rsidR=""00AB1116"" wsp:rsidRDefault=""00AB1116"" wsp:rsidP=""00AB1116"">")
                                sbDOC.Append("<w:pPr>")
                                sbDOC.Append("<w:jc w:val=""left""/>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:rFonts w:hint=""fareast""/>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("</w:pPr>")
                                sbDOC.Append("<w:r>")
                                sbDOC.Append("<w:rPr>")
                                sbDOC.Append("<w:rFonts w:hint=""fareast""/>")
                                sbDOC.Append("<wx:font wx:val=""ＭＳ 明朝""/>")
                                sbDOC.Append("<w:sz w:val=""20""/>")
                                sbDOC.Append("</w:rPr>")
                                sbDOC.Append("<w:t>")
                                ' This is the column's own MS_Description from the column-level
                                ' join, not the table description shown in the heading.
                                sbDOC.Append(System.Security.SecurityElement.Escape(TOOL.GetDbNull(dr.Item("説明"), "", "", True)))
                                sbDOC.Append("</w:t>")
                                sbDOC.Append("</w:r>")
                                sbDOC.Append("</w:p>")
                                sbDOC.Append("</w:tc>")
                                ' The row is closed here. The w:tbl itself stays open until the
                                ' next table's first row arrives or the loop ends.
                                sbDOC.Append("</w:tr>")
                            End While
                            ' Closing the reader ends this table's rows. The connection closes
                            ' when its Using block ends just after, before the progress value is
                            ' updated.
                            dr.Close()
                        End Using
                    End Using
                End Using
                ' Percent of ticked tables done. For example, 3 of 4 gives 75, and 2 of 3 gives
                ' 66.67, which CInt rounds to 67. TBLCNT is at least 1 here because of the check
                ' above, and the last table gives exactly 100.
                Me.ToolStripProgressBar1.Value = CInt((docCnt * 100) / TBLCNT)
            End If
        Next i
        ' Closes the last table only when one was written.
        If tblOpen Then
            sbDOC.Append("</w:tbl>" & vbCrLf)
            sbDOC.Append("</wx:sub-section>" & vbCrLf)
        End If

        ' The sectPr goes at the end of sbDOC, after the last table, which makes it the last child
        ' of wx:sect in the saved file.
        sbDOC.Append("<w:sectPr wsp:rsidR=""00933E4C"" wsp:rsidRPr=""00AB1116"" wsp:rsidSect=""00AB1116"">")
        ' 16838 by 11906 twentieths of a point is 297 by 210 mm, A4 landscape. The 567 margins are
        ' 10 mm each.
        sbDOC.Append("<w:pgSz w:w=""16838"" w:h=""11906"" w:orient=""landscape""/>")
        ' The top margin of 1417 is about 25 mm, the header distance of 850 about 15 mm, and the
        ' footer distance of 992 about 17.5 mm. Only the left and right margins enter the table
        ' width sum.
        sbDOC.Append("<w:pgMar w:top=""1417"" w:right=""567"" w:bottom=""567"" w:left=""567"" w:header=""850"" w:footer=""992"" w:gutter=""0""/>")
        sbDOC.Append("<w:cols w:space=""425""/>")
        ' A line pitch of 360 twentieths of a point sets the document grid to 18 pt lines.
        sbDOC.Append("<w:docGrid w:line-pitch=""360""/>")
        sbDOC.Append("</w:sectPr>")
        ' Closing tags for the section opened in sb. The sectPr just before them, in sbDOC,
        ' applies to the whole body.
        sbTitle.Append("</wx:sect>" & vbCrLf)
        sbTitle.Append("</w:body>" & vbCrLf)
        sbTitle.Append("</w:wordDocument>")
        '' Write
        Using sfd As New SaveFileDialog
            ' Proposes <database>.xml as the file name.
            sfd.FileName = Me.cboDB.Text & ".xml"
            ' There is one filter entry. The part before | is the label shown in the dialog, and
            ' *.xml is the pattern used to list files.
            sfd.Filter = "XMLファイル(*.xml)|*.xml"
            sfd.Title = "保存先のファイルを選択してください"
            ' RestoreDirectory puts the process's current directory back after the dialog closes,
            ' so choosing a folder here does not move relative paths used elsewhere.
            sfd.RestoreDirectory = True
            sfd.OverwritePrompt = True
            ' OverwritePrompt asks before replacing an existing file, and CheckPathExists rejects
            ' a folder that does not exist, both before ShowDialog returns OK.
            sfd.CheckPathExists = True

            ' On cancel nothing is written, but the status is still cleared and the database name
            ' still saved below.
            If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    ' Encoding.UTF8 writes a byte order mark before the declaration. False
                    ' overwrites an existing file, which the dialog has already confirmed.
                    Using sw As New System.IO.StreamWriter(sfd.FileName, False, System.Text.Encoding.UTF8)
                        ' The file is written in four parts, one from each builder, in the order
                        ' the XML needs.
                        sw.Write(sb.ToString)
                        sw.Write(sbTOC.ToString)
                        sw.Write(sbDOC.ToString)
                        ' Keep this order: header and cover page, contents page, table pages,
                        ' closing tags.
                        sw.Write(sbTitle.ToString)
                        sw.Close()
                    End Using
                Catch ex As Exception
                    ' A write error, such as a read-only target, is shown without the form title.
                    ' The status reset and the settings update after it still run.
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                End Try
            End If
        End Using
        ' These lines drop the method's references to the four builders, which can be large when
        ' many tables are ticked.
        sb = Nothing
        sbTitle = Nothing
        sbTOC = Nothing
        sbDOC = Nothing

        '' プログレスバー表示
        Me.ToolStripStatusLabel1.Text = ""
        ' The bar is hidden once the save dialog has closed, whether or not a file was written.
        Me.ToolStripProgressBar1.Visible = False

        ' Saved so the next load selects this database again.
        My.Settings.DOC最終デバイス = Me.cboDB.SelectedItem
    End Sub

End Class
