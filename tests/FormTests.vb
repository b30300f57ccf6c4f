Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports SQLtool2005

' One test a job, through the windows as Form1's tray menu opens them, against the SQL Server
' stand-in that tests/run.sh starts: localhost is SQL Server 2005, localhost\SQL2000 is 2000.
<Collection("forms")>
Public Class FormTests
    Private Const Server2005 = "localhost"
    ''' <summary>
    ''' A named instance: SqlClient asks the SQL Server Browser on UDP 1434 for its port, which
    ''' Program.Browser answers for a 0x04 request naming SQL2000.
    ''' </summary>
    Private Const Server2000 = "localhost\SQL2000"
    ''' <summary>
    ''' One settings object shared by every test in the class, and Save writes it out, so each test
    ''' sets the values it depends on before opening a window instead of relying on what an earlier
    ''' test left.
    ''' </summary>
    Private Shared ReadOnly Settings As SQLtool2005.My.MySettings = SQLtool2005.My.MySettings.Default

    ' As frmLOGIN's OK stores them.
    Private Shared Sub SignIn(server As String, Optional windows As Boolean = False)
        Settings.SQLServer = server
        ' 1 is Windows sign-in and 2 SQL Server sign-in, as opt認証1 and opt認証2 store them (the 接続設定
        ' test expects 2 after ticking opt認証2); user and password are set for both.
        Settings.認証 = If(windows, 1, 2)
        Settings.USER = "sa"
        Settings.PASS = "StandIn2005"
    End Sub

    ''' <summary>
    ''' Form1 is disposed right after the click, yet the window it opened has to stay in
    ''' Application.OpenForms; Single fails when none or more than one window of type T is open, so
    ''' one left open by an earlier test makes this throw.
    ''' </summary>
    Private Shared Function Open(Of T As Form)(item As Func(Of Form1, ToolStripItem)) As T
        Using main As New Form1
            item(main).PerformClick()
        End Using
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    Private Shared Function Lines(text As String) As String()
        ' Splits on CRLF or LF, drops empty lines and sorts ordinally, so the assertions ignore
        ' output order: "b" & vbCrLf & "a" & vbLf & vbLf gives {"a", "b"}.
        Return text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).OrderBy(Function(s) s, StringComparer.Ordinal).ToArray()
    End Function

    Private Shared Function Items(c As ComboBox) As String()
        ' CStr on each item, so the combo box is expected to hold strings, not item objects.
        Return c.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
    End Function

    ' A left click in the middle of a grid cell, as the window gets it from the display.
    Private Shared Sub ClickCell(grid As DataGridView, column As Integer, row As Integer)
        ' A cell that is not shown gives an empty rectangle, and the click would then land at the
        ' grid's top-left corner.
        Dim r = grid.GetCellDisplayRectangle(column, row, False)
        ' lParam packs y in the high 16 bits and x in the low ones: a rectangle at X 0, width 20,
        ' Y 23, height 22 gives x 10, y 34, so (34 << 16) Or 10 = 2228234.
        Dim at = New IntPtr((r.Y + r.Height \ 2) << 16 Or (r.X + r.Width \ 2))
        Dim wndProc = GetType(DataGridView).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' WndProc is protected, hence reflection; wParam 1 is MK_LBUTTON, the left button held
        ' during the press.
        wndProc.Invoke(grid, {Message.Create(grid.Handle, &H201, New IntPtr(1), at)}) ' WM_LBUTTONDOWN
        wndProc.Invoke(grid, {Message.Create(grid.Handle, &H202, IntPtr.Zero, at)}) ' WM_LBUTTONUP
    End Sub

    <Fact>
    Public Sub 接続設定_lists_instances_checks_sign_in_and_stores_settings()
        Using d As New Dialogs
            Settings.認証 = 2
            ' As an exit and a new start do.
            Settings.Save()
            ' Reload reads the saved values back, so the window below starts from what a new start
            ' would see.
            Settings.Reload()
            Dim f = Open(Of frmLOGIN)(Function(m) m.接続ToolStripMenuItem)
            ' ToDictionary throws if the browser lists a server name twice; the versions 9.x and
            ' 8.x are SQL Server 2005 and 2000.
            Dim found = f.cboSQLServer.Items.Cast(Of frmLOGIN.SQLComboItem)().ToDictionary(Function(i) i.ServerName, Function(i) i.Version)
            Assert.StartsWith("9.", found(Server2005))
            Assert.StartsWith("8.", found(Server2000))
            ' Owner drawing asked for no item (index -1), as with no selection.
            Using g = f.CreateGraphics()
                ' Invoke wraps any exception from the owner-drawing handler, so the test fails if
                ' drawing index -1 throws.
                GetType(ComboBox).GetMethod("OnDrawItem", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.cboSQLServer, {New DrawItemEventArgs(g, f.Font, f.cboSQLServer.ClientRectangle, -1, DrawItemState.None)})
            End Using

            f.cboSQLServer.SelectedIndex = f.cboSQLServer.Items.IndexOf(f.cboSQLServer.Items.Cast(Of frmLOGIN.SQLComboItem)().First(Function(i) i.ServerName = Server2000))
            f.opt認証2.Checked = True
            f.txtUSER.Text = "sa"
            f.txtPASS.Text = "wrong"
            f.btnChk.PerformClick()
            Assert.Contains("password authentication failed", d.Messages.Last())
            f.txtPASS.Text = "StandIn2005"
            f.btnChk.PerformClick()
            Assert.Equal("接続が成功しました。", d.Messages.Last())
            ' Windows sign-in with the Kerberos ticket in the cache that KRB5CCNAME names.
            f.opt認証1.Checked = True
            f.btnChk.PerformClick()
            Assert.Equal("接続が成功しました。", d.Messages.Last())
            ' Without a Kerberos ticket (as after kdestroy), Windows sign-in shows SqlClient's error.
            Dim cache = Environment.GetEnvironmentVariable("KRB5CCNAME")
            ' Emptying the pools makes the next check open a new connection and sign in again
            ' instead of reusing the one that just succeeded.
            Data.SqlClient.SqlConnection.ClearAllPools()
            ' Points at a cache that does not exist; it is set back before the assertion so the
            ' later tests sign in with the ticket again.
            Environment.SetEnvironmentVariable("KRB5CCNAME", "FILE:/nonexistent/krb5cc")
            f.btnChk.PerformClick()
            Environment.SetEnvironmentVariable("KRB5CCNAME", cache)
            Assert.Contains("Kerberos", d.Messages.Last())

            f.opt認証2.Checked = True
            ' OK stores the selection in Settings and hides the window, checked below; SQL sign-in
            ' is ticked again first so 認証 ends up 2.
            f.btnOK.PerformClick()
            Assert.Equal(Server2000, Settings.SQLServer)
            Assert.StartsWith("8.", Settings.SQLVersion)
            Assert.Equal("sa", Settings.USER)
            Assert.Equal("StandIn2005", Settings.PASS)
            Assert.Equal(2, Settings.認証)
            Assert.False(f.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' The 2005 instance with SQL sign-in and the 2000 instance with Windows sign-in, so both
    ''' sign-in paths run through this window.
    ''' </summary>
    <Theory>
    <InlineData(Server2005, False)>
    <InlineData(Server2000, True)>
    Public Sub テーブル情報取得_fills_the_template_per_column(server As String, windows As Boolean)
        SignIn(server, windows)
        Settings.TABLE最終デバイス = ""
        Using d As New Dialogs
            Dim f = Open(Of frmTABLE)(Function(m) m.テーブル情報取得ToolStripMenuItem)
            f.btnFind.PerformClick()
            ' Single also proves no other message came before: asking without a database gives
            ' exactly this one prompt.
            Assert.Equal("データベースを選択してください。", d.Messages.Single())
            Assert.Contains("sample", Items(f.cboDB))
            f.cboDB.SelectedItem = "sample"
            ' Sorted here because the window may list the tables in any order.
            Assert.Equal({"customer", "order_line", "orders"}, Items(f.cboTABLE).OrderBy(Function(s) s, StringComparer.Ordinal))
            f.cboTABLE.SelectedItem = "orders"
            f.txtFmt.Text = "{TABLE}.{FIELD} {TYPE}{CHARSIZE()} {SIZE}"
            f.btnFind.PerformClick()
            Assert.Equal({"orders.amount decimal(10,2) 9", "orders.customer_id int 4", "orders.note nvarchar(200) 200", "orders.order_id int 4", "orders.ordered_at datetime 8"}, Lines(f.txtCopy.Text))
            Assert.Equal("orders", Settings.TABLEテーブル)
            ' A database that cannot be opened (the sign-in changed in 接続設定) shows the error.
            Settings.認証 = 2
            ' Changed after the window has opened: selecting master below makes it connect again
            ' with these values.
            Settings.PASS = "wrong"
            f.cboDB.SelectedItem = "master"
            Assert.Contains("password authentication failed", d.Messages.Last())
            ' After the failed connection the table list stays empty.
            Assert.Empty(f.cboTABLE.Items)
            f.Close()
        End Using
    End Sub

    <Theory>
    <InlineData(Server2005)>
    <InlineData(Server2000)>
    Public Sub フィールド検索_finds_columns_by_pattern(server As String)
        SignIn(server)
        Settings.Field最終デバイス = ""
        Using d As New Dialogs
            Dim f = Open(Of frmField)(Function(m) m.フィールド検索ToolStripMenuItem)
            f.btnFind.PerformClick()
            Assert.Equal("データベースを選択してください。", d.Messages.Single())
            f.cboDB.SelectedItem = "sample"
            f.txtFld.Text = "%id"
            f.txtFmt.Text = "{TABLE}.{FIELD}{TAB}{TYPE}{CHARSIZE}"
            f.btnFind.PerformClick()
            ' The %id pattern matches only the id columns, four across the three tables.
            Assert.Equal({"customer.customer_id" & vbTab & "int", "order_line.order_id" & vbTab & "int", "orders.customer_id" & vbTab & "int", "orders.order_id" & vbTab & "int"}, Lines(f.txtCopy.Text))
            f.Close()
        End Using
    End Sub

    <Theory>
    <InlineData(Server2005)>
    <InlineData(Server2000)>
    Public Sub ビュー情報取得_fills_the_template_per_view_column(server As String)
        SignIn(server)
        Settings.VIEW最終デバイス = ""
        Using d As New Dialogs
            Dim f = Open(Of frmVIEW)(Function(m) m.ビュー情報取得ToolStripMenuItem)
            f.cboDB.SelectedItem = "sample"
            f.btnFind.PerformClick()
            Assert.Equal("ビューを選択してください。", d.Messages.Single())
            ' The sample database has exactly one view, listed alone.
            Assert.Equal({"customer_orders"}, Items(f.cboVIEW))
            f.cboVIEW.SelectedItem = "customer_orders"
            f.txtFmt.Text = "{VIEW}.{FIELD} {TYPE}{CHARSIZE()}"
            f.btnFind.PerformClick()
            Assert.Equal({"customer_orders.amount decimal(10,2)", "customer_orders.customer_id int", "customer_orders.name nvarchar(50)", "customer_orders.order_id int", "customer_orders.ordered_at datetime"}, Lines(f.txtCopy.Text))
            f.Close()
        End Using
    End Sub

    <Theory>
    <InlineData(Server2005)>
    <InlineData(Server2000)>
    Public Sub ストアード情報取得_fills_the_template_per_parameter(server As String)
        SignIn(server)
        Settings.SP最終デバイス = ""
        Using d As New Dialogs
            Dim f = Open(Of frmSP)(Function(m) m.ストアード情報取得ToolStripMenuItem)
            f.cboDB.SelectedItem = "sample"
            f.btnFind.PerformClick()
            Assert.Equal("ストアードを選択してください。", d.Messages.Single())
            ' The sample database has exactly one stored procedure, add_order.
            Assert.Equal({"add_order"}, Items(f.cboSP))
            f.cboSP.SelectedItem = "add_order"
            f.txtFmt.Text = "{SP} {FIELD} {TYPE}"
            f.btnFind.PerformClick()
            Assert.Equal({"add_order @p_amount decimal", "add_order @p_name nvarchar", "add_order @p_order_id int"}, Lines(f.txtCopy.Text))
            f.Close()
        End Using
    End Sub

    <Theory>
    <InlineData(Server2005)>
    <InlineData(Server2000)>
    Public Sub ドキュメント_writes_the_ticked_tables(server As String)
        SignIn(server)
        Settings.DOC最終デバイス = ""
        ' A unique name (32 hex digits, format N) so runs do not collide; Dialogs types it into
        ' the save dialog.
        Dim file = Path.Combine(Path.GetTempPath(), "sqltool-doc-" & Guid.NewGuid().ToString("N") & ".xml")
        Using d As New Dialogs(file)
            Dim f = Open(Of frmDOC)(Function(m) m.MenuItem8)
            f.cboDB.SelectedItem = "sample"
            ' Cell 1 holds the table name; ToDictionary throws if a table appears twice in the
            ' grid.
            Dim rows = f.dv.Rows.Cast(Of DataGridViewRow)().ToDictionary(Function(r) CStr(r.Cells(1).Value))
            Assert.Equal({"customer", "order_line", "orders"}, rows.Keys.OrderBy(Function(s) s, StringComparer.Ordinal))
            ' Cell 4 is the table's description and cell 2 a date, as read from the server.
            Assert.Equal("Customers", rows("customer").Cells(4).Value)
            Assert.IsType(Of Date)(rows("customer").Cells(2).Value)

            f.btnDOC.PerformClick()
            Assert.Equal("テーブルを選択してください。", d.Messages.Single())
            f.btnALL.PerformClick()
            ' btnALL ticks every row and btnKai clears them all.
            Assert.All(rows.Values, Sub(r) Assert.Equal(frmDOC.LightStatus.TurnedOn, r.Cells(0).Value))
            f.btnKai.PerformClick()
            Assert.All(rows.Values, Sub(r) Assert.Equal(frmDOC.LightStatus.TurnedOff, r.Cells(0).Value))

            ' Ticked by a click; orders is ticked and unticked again.
            ClickCell(f.dv, 0, rows("customer").Index)
            ' Two clicks on orders toggle it on and off again, leaving customer as the only ticked
            ' table.
            ClickCell(f.dv, 0, rows("orders").Index)
            ClickCell(f.dv, 0, rows("orders").Index)
            Assert.Equal(frmDOC.LightStatus.TurnedOn, rows("customer").Cells(0).Value)
            ' The database cannot be opened now (the sign-in changed in 接続設定): the error, no file.
            Settings.PASS = "wrong"
            f.btnDOC.PerformClick()
            Assert.Contains("password authentication failed", d.Messages.Last())
            ' The failed connection stops the document before any file is written.
            Assert.False(IO.File.Exists(file))
            Settings.PASS = "StandIn2005"
            ' With the password right again the document is written to the file Dialogs gives the
            ' save dialog; it is read only after the window has closed.
            f.btnDOC.PerformClick()
            f.Close()
        End Using
        Dim doc = IO.File.ReadAllText(file)
        IO.File.Delete(file)
        Dim xml = XDocument.Parse(doc)
        Assert.Contains("<w:t>customer(Customers)</w:t>", doc)
        ' orders was unticked, so no heading for it appears.
        Assert.DoesNotContain("<w:t>orders", doc)
        Dim w As XNamespace = "http://schemas.microsoft.com/office/word/2003/wordml"
        ' One array per w:tr row, each entry joining every w:t text inside one w:tc cell, so split
        ' runs read as one string.
        Dim cells = xml.Descendants(w + "tr").Select(Function(tr) tr.Elements(w + "tc").Select(Function(tc) String.Concat(tc.Descendants(w + "t").Select(Function(t) t.Value))).ToArray()).ToList()
        ' header row, then one row per column: number, name, type, size, NULL, collation, default, description
        Assert.Equal(6, cells.Count)
        ' Keyed by the name in cell 1; ToDictionary throws on a repeated name, so each column
        ' appears once.
        Dim byName = cells.Skip(1).ToDictionary(Function(c) c(1))
        Assert.Equal({"created", "customer_id", "name", "points", "rank"}, byName.Keys.OrderBy(Function(s) s, StringComparer.Ordinal))
        Assert.Equal("nvarchar", byName("name")(2))
        Assert.Equal("50", byName("name")(3))
        Assert.Equal("Customer name", byName("name")(7))
        Assert.Equal("Points < 100 & over", byName("points")(7))
        Assert.Equal("✓", byName("rank")(4))
        Assert.Equal("　", byName("points")(4))
        Assert.Contains("abc", byName("rank")(6))
        Assert.Contains("0", byName("points")(6))
        ' Each column once (ToDictionary above), and the key alone coloured: customer's key is its
        ' second column, and the table has a second index.
        Dim byFill = xml.Descendants(w + "tr").Skip(1).ToLookup(Function(tr) tr.Descendants(w + "shd").First().Attribute(w + "fill").Value, Function(tr) tr.Elements(w + "tc").ElementAt(1).Value)
        ' Rows are grouped by the fill of their first w:shd, keyed to the name in the second cell;
        ' First throws for a row without shading, and only customer_id is filled FF99CC while the
        ' other four columns are auto.
        Assert.Equal({"customer_id"}, byFill("FF99CC"))
        Assert.Equal(4, byFill("auto").Count())
    End Sub

    <Fact>
    Public Sub Template_buttons_save_and_read()
        ' A unique temp name; the save button writes to it through the dialog Dialogs answers.
        Dim file = Path.Combine(Path.GetTempPath(), "sqltool-template-" & Guid.NewGuid().ToString("N") & ".txt")
        SignIn(Server2005)
        Using d As New Dialogs(file)
            Dim f = Open(Of frmTABLE)(Function(m) m.テーブル情報取得ToolStripMenuItem)
            f.txtFmt.Text = ""
            f.txtFmt.Focus()
            ' btnF6 is not clicked: the six clicks must give exactly the template below,
            ' placeholders in button order.
            For Each b In {f.btnF1, f.btnF2, f.btnF3, f.btnF4, f.btnF5, f.btnF7}
                b.PerformClick()
            Next
            Dim template = "{TABLE}{FIELD}{TYPE}{SIZE}{CHARSIZE()}{TAB}"
            Assert.Equal(template, f.txtFmt.Text)
            f.btnSave.PerformClick()
            Assert.Equal(template, IO.File.ReadAllText(file))
            ' Changed on disk so that reading back proves the text comes from the file, not from
            ' what was saved.
            IO.File.WriteAllText(file, "{FIELD} read back")
            f.btnRead.PerformClick()
            Assert.Equal("{FIELD} read back", f.txtFmt.Text)
            f.Close()
        End Using
        IO.File.Delete(file)
    End Sub

    ' On a thread of its own, so that the end of its message loop leaves the other tests' alone.
    <Fact>
    Public Sub SQLTool終了_closes_the_open_windows()
        SignIn(Server2005)
        ' Start at -1 and True so that values the thread never set fail the assertions; Join makes
        ' the thread's writes visible here.
        Dim opened = -1, left = -1, iconShown = True
        Dim t As New Threading.Thread(
            Sub()
                Using d As New Dialogs, main As New Form1
                    main.フィールド検索ToolStripMenuItem.PerformClick()
                    main.ビュー情報取得ToolStripMenuItem.PerformClick()
                    opened = Application.OpenForms.OfType(Of frmField)().Count() + Application.OpenForms.OfType(Of frmVIEW)().Count()
                    ' Exit has to close both windows opened above and hide the tray icon before
                    ' the Using block disposes main.
                    main.SQLTool終了ToolStripMenuItem.PerformClick()
                    left = Application.OpenForms.Count
                    iconShown = main.NotifyIcon1.Visible
                End Using
            End Sub)
        t.Start()
        t.Join()
        Assert.Equal(2, opened)
        Assert.Equal(0, left)
        ' A visible icon left at exit hangs or crashes the ending process under Mono.
        Assert.False(iconShown)
    End Sub
End Class
