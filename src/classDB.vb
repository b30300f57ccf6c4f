''' <summary>
''' Builds SQL Server connection strings: the shorter overloads take the server, auth mode, user and
''' stored password from My.Settings and hand them to the full overload. That overload writes server
''' and database, then either a trusted-connection flag or quoted credentials, depending on the auth
''' mode.
''' </summary>
Public Class classDB
    Enum 認証
        none = 0
        windows認証 = 1
        SQL認証 = 2
    End Enum

    Public Function ConnectionString() As String
        ' The stored password is passed through TOOL._復号 before use, while every other setting is
        ' used as stored.
        ConnectionString = ConnectionString(My.Settings.DATABASE, My.Settings.SQLServer, My.Settings.認証, My.Settings.USER, TOOL._復号(My.Settings.PASS))
    End Function
    Public Function ConnectionString(ByVal DATABASE As String) As String
        ' Only the database differs from the settings, so one server can be pointed at another
        ' catalog.
        Return ConnectionString(DATABASE, My.Settings.SQLServer, My.Settings.認証, My.Settings.USER, TOOL._復号(My.Settings.PASS))
    End Function
    Public Function ConnectionString(ByVal DATABASE As String, ByVal SQLServer As String, ByVal 認証FLG As 認証, ByVal USER As String, ByVal PASS As String) As String
        Dim SB As String
        SB = ""
        Select Case 認証FLG
            ' A mode of none appends nothing, so the caller gets an empty string.
            Case 認証.none

            Case 認証.windows認証
                SB = SB & "SERVER=" & SQLServer & ";"
                SB = SB & "Database=" & DATABASE & ";"
                ' Windows mode uses neither USER nor PASS.
                SB = SB & "Trusted_Connection=YES;"
            Case 認証.SQL認証
                SB = SB & "SERVER=" & SQLServer & ";"
                SB = SB & "Database=" & DATABASE & ";"
                ' Quoted (with inner quotes doubled), so that a ; or = in them stays part of the value.
                SB = SB & "User ID=""" & Replace(USER, """", """""") & """;"
                SB = SB & "password=""" & Replace(PASS, """", """""") & """;"
        End Select
        Return SB
    End Function
End Class
