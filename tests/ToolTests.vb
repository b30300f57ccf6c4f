Imports SQLtool2005

' The rules in TOOL.vb and classDB.vb that every window's job rests on.
Public Class ToolTests

    <Fact>
    Public Sub 置換_fills_each_placeholder()
        Dim r = TOOL.置換("{TABLE}|{SP}|{VIEW}|{FIELD}|{TYPE}|{SIZE}|{TAB}|{CHARSIZE()}|{CHARSIZE}", "T", "F", "nvarchar", "20")
        ' Table, SP and view placeholders all take the table name, {TAB} becomes a tab character,
        ' and for a character type both size forms wrap the size in parentheses.
        Assert.Equal("T|T|T|F|nvarchar|20|" & Chr(9) & "|(20)|(20)", r)
    End Sub

    <Theory>
    <InlineData("varchar", "(8)")>
    <InlineData("char", "(8)")>
    <InlineData("nchar", "(8)")>
    <InlineData("int", "")>
    <InlineData("VARCHAR", "")>
    Public Sub 置換_CHARSIZE_only_for_character_types_case_sensitive(typ As String, expected As String)
        ' Only lower-case character type names get a size, so "VARCHAR" and "int" yield empty text
        ' in both positions.
        Assert.Equal(expected & "/" & expected, TOOL.置換("{CHARSIZE()}/{CHARSIZE}", "T", "F", typ, "8"))
    End Sub

    <Fact>
    Public Sub 置換_decimal_overload_gives_precision_and_scale_to_CHARSIZE_parens_only()
        ' For decimal, precision 10 and scale 2 give "(10,2)" in {CHARSIZE()}, {CHARSIZE} stays
        ' empty and the size "9" is not used.
        Assert.Equal("decimal(10,2)/", TOOL.置換("{TYPE}{CHARSIZE()}/{CHARSIZE}", "T", "F", "decimal", "9", 10, 2))
        Assert.Equal("nchar(3)/(3)", TOOL.置換("{TYPE}{CHARSIZE()}/{CHARSIZE}", "T", "F", "nchar", "3", 0, 0))
        Assert.Equal("int/", TOOL.置換("{TYPE}{CHARSIZE()}/{CHARSIZE}", "T", "F", "int", "4", 10, 0))
    End Sub

    <Fact>
    Public Sub GetDbNull_default_trim_and_format()
        Assert.Equal("", TOOL.GetDbNull(DBNull.Value))
        ' The default comes back as given, here the number 0 rather than "0.00".
        Assert.Equal(0, TOOL.GetDbNull(DBNull.Value, 0, "0.00"))
        Assert.Equal("abc", TOOL.GetDbNull("  abc "))
        ' Passing False as the fourth argument keeps the surrounding spaces.
        Assert.Equal("  abc ", TOOL.GetDbNull("  abc ", "", "", False))
        Assert.Equal("2024/01/02", TOOL.GetDbNull(New Date(2024, 1, 2), "", "yyyy/MM/dd"))
        Assert.Equal(5, TOOL.GetDbNull(5, 0))
    End Sub

    <Fact>
    Public Sub ConnectionString_for_each_認証()
        Dim db As New classDB
        ' The none mode gives an empty string whatever server, user or password is passed.
        Assert.Equal("", db.ConnectionString("d", "s", classDB.認証.none, "u", "p"))
        Assert.Equal("SERVER=s;Database=d;Trusted_Connection=YES;", db.ConnectionString("d", "s", classDB.認証.windows認証, "u", "p"))
        Assert.Equal("SERVER=s;Database=d;User ID=""u"";password=""p"";", db.ConnectionString("d", "s", classDB.認証.SQL認証, "u", "p"))
    End Sub
End Class
