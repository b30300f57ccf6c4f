''' <summary>
''' Shared helpers for a tool that builds SQL text from templates and moves that text between a text
''' box and files. GetDbNull swaps DBNull for a default and optionally formats or trims other
''' values. The two 置換 overloads fill a template's placeholders with table, field, type and size,
''' the longer one also sizing decimal columns. 保存 and 開く copy a text box's whole content to or from
''' a file picked in a dialog, showing any I/O error in a message box instead of throwing.
''' </summary>
Module TOOL

Public DB As New classDB

Public KEY() As Byte={ &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0 _
                     , &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0 _
                     , &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0 _
                     } 
Public IV() As Byte= { &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

'DB NULL回避
Function GetDbNull(ByRef objData As Object, Optional ByVal objDef As Object = "", Optional ByVal strFMT As String = "", Optional ByVal blnTrim As Boolean = True) As Object
    ' A DBNull yields objDef, an empty string unless the caller passes another default; objData is
    ' never changed despite being ByRef.
    If IsDBNull(objData) Then
        GetDbNull = objDef
    Else
        ' A format wins over trimming: the value goes through Format and is returned untrimmed;
        ' without one, only String values are trimmed, and only when blnTrim is True.
        If strFMT = "" Then
            If TypeOf objData Is String And blnTrim = True Then
                GetDbNull = Trim(objData)
            Else
                GetDbNull = objData
            End If
        Else
            GetDbNull = Format(objData, strFMT)
        End If
    End If
End Function
''' <summary>
''' Every occurrence of each placeholder is replaced, and {TABLE}, {SP} and {VIEW} all take strTBL.
''' For example "{FIELD}{TAB}{TYPE}{CHARSIZE()} NOT NULL" with "name", "nvarchar" and "20" gives
''' "name", a tab, then "nvarchar(20) NOT NULL".
''' </summary>
Function 置換(ByVal strFmt As String, ByVal strTBL As String, ByVal strFLD As String, ByVal strTYP As String, ByVal strFLDSIZE As String) As String
    Dim work As String
    work = strFmt
    work = Replace(work, "{TABLE}", strTBL)
    work = Replace(work, "{SP}", strTBL)
    work = Replace(work, "{VIEW}", strTBL)
    work = Replace(work, "{FIELD}", strFLD)
    work = Replace(work, "{TYPE}", strTYP)
    work = Replace(work, "{SIZE}", strFLDSIZE)
    work = Replace(work, "{TAB}", Chr(9))
    'CHARSIZE(3)の場合は
    '              、yyyy char(　{CHARSIZE()}) NOT NULL 
    Select Case strTYP
        ' Only the four character types get a parenthesised length; any other type, such as "int",
        ' drops the placeholder so "int NOT NULL" results.
        Case "nvarchar", "varchar", "char", "nchar"
            work = Replace(work, "{CHARSIZE()}", "(" & strFLDSIZE & ")")
        Case Else
            work = Replace(work, "{CHARSIZE()}", "")
    End Select
    'CHARSIZEの場合は
    '               、yyyy char(　{CHARSIZE}) NOT NULL 
    Select Case strTYP
        Case "nvarchar", "varchar", "char", "nchar"
            work = Replace(work, "{CHARSIZE}", "(" & strFLDSIZE & ")")
        Case Else
            work = Replace(work, "{CHARSIZE}", "")
    End Select

    置換 = work
End Function
Function 置換(ByVal strFmt As String, ByVal strTBL As String, ByVal strFLD As String, ByVal strTYP As String, ByVal strFLDSIZE As String, ByVal precision As Integer, ByVal scale As Integer) As String
    Dim work As String
    work = strFmt
    work = Replace(work, "{TABLE}", strTBL)
    work = Replace(work, "{SP}", strTBL)
    work = Replace(work, "{VIEW}", strTBL)
    work = Replace(work, "{FIELD}", strFLD)
    work = Replace(work, "{TYPE}", strTYP)
    work = Replace(work, "{SIZE}", strFLDSIZE)
    work = Replace(work, "{TAB}", Chr(9))
    'CHARSIZE(3)の場合は
    '              、yyyy char(　{CHARSIZE()}) NOT NULL 
    Select Case strTYP
        Case "nvarchar", "varchar", "char", "nchar"
            work = Replace(work, "{CHARSIZE()}", "(" & strFLDSIZE & ")")
        ' With precision 10 and scale 2, {CHARSIZE()} becomes "(10,2)", giving "decimal(10,2)".
        Case "decimal"
            work = Replace(work, "{CHARSIZE()}", "(" & CStr(precision) & "," & CStr(scale) & ")")
        Case Else
            work = Replace(work, "{CHARSIZE()}", "")
    End Select
    'CHARSIZEの場合は
    '               、yyyy char(　{CHARSIZE}) NOT NULL 
    Select Case strTYP
        Case "nvarchar", "varchar", "char", "nchar"
            work = Replace(work, "{CHARSIZE}", "(" & strFLDSIZE & ")")
        Case Else
            work = Replace(work, "{CHARSIZE}", "")
    End Select

    置換 = work
End Function


Sub 保存(ByVal txt As System.Windows.Forms.TextBox)
    Dim sfd As New System.Windows.Forms.SaveFileDialog()

    sfd.FileName = "SQLテンプレート.txt"
    '[ファイルの種類]に表示される選択肢を指定する
    sfd.Filter = "テキストファイル(*.TXT)|*.txt|すべてのファイル(*.*)|*.*"
    'タイトルを設定する
    sfd.Title = "保存先のファイルを選択してください"
    'ダイアログボックスを閉じる前に現在のディレクトリを復元するようにする
    sfd.RestoreDirectory = True
    '既に存在するファイル名を指定したとき警告する
    'デフォルトでTrueなのでなくてもよい
    sfd.OverwritePrompt = True
    '存在しないパスが指定されたとき警告を表示する
    'デフォルトでTrueなのでなくてもよい
    sfd.CheckPathExists = True
    'ダイアログを表示する
    If sfd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
        'ファイルを書き込みのために開く
        Try
            ' False overwrites instead of appending; StreamWriter writes UTF-8 by default.
            Using sr As New System.IO.StreamWriter(sfd.FileName, False)
                '内容をすべて書き込む
                sr.Write(txt.Text)
                '閉じる
                sr.Close()
            End Using
        Catch ex As Exception
            ' The error is only shown, so the caller cannot tell whether the save succeeded.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End If

End Sub
Sub 開く(ByRef txt As System.Windows.Forms.TextBox)
    Dim ofd As New System.Windows.Forms.OpenFileDialog()

    '[ファイルの種類]に表示される選択肢を指定する
    ofd.Filter = "テキストファイル(*.TXT)|*.txt|すべてのファイル(*.*)|*.*"
    'タイトルを設定する
    ofd.Title = "開くファイルを選択してください"
    'ダイアログボックスを閉じる前に現在のディレクトリを復元するようにする
    ofd.RestoreDirectory = True
    '存在しないファイルの名前が指定されたとき警告を表示する
    'デフォルトでTrueなのでなくてもよい
    ofd.CheckFileExists = True
    '存在しないパスが指定されたとき警告を表示する
    'デフォルトでTrueなのでなくてもよい
    ofd.CheckPathExists = True

    'ダイアログを表示する
    If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
        'ファイルを開く
        Try

            ' StreamReader takes the encoding from a byte order mark if present, otherwise reads
            ' UTF-8.
            Using sr As New System.IO.StreamReader(ofd.FileName)
                ' The file replaces the text box content; a cancelled dialog or failed read leaves
                ' the text box unchanged.
                txt.Text = sr.ReadToEnd()
                sr.Close()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End If

End Sub

Function _暗号(ByVal PASS As String) As String
    _暗号 = PASS
End Function
Function _復号(ByVal PASS As String) As String
    _復号 = PASS
End Function

End Module
