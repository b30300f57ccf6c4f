' Stand-in for SQL Server (stubs/): TDS token writing and request reading for TdsSession.
Imports System.IO
Imports System.Text
Imports Npgsql

Public Class Writer
    Private ReadOnly ms As New MemoryStream
    Private ReadOnly bw As New BinaryWriter(ms)
    Private Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    Private Shared ReadOnly Day0 As New Date(1900, 1, 1)

    Public Sub B(v As Integer)
        bw.Write(CByte(v And 255))
    End Sub
    Public Sub U16(v As Integer)
        bw.Write(CUShort(v And &HFFFF))
    End Sub
    Public Sub I32(v As Integer)
        bw.Write(v)
    End Sub
    Public Sub I64(v As Long)
        bw.Write(v)
    End Sub
    Public Sub Bytes(data As Byte())
        bw.Write(data)
    End Sub
    Public Sub BVarchar(text As String)
        B(text.Length)
        bw.Write(Encoding.Unicode.GetBytes(text))
    End Sub
    Public Function ToArray() As Byte()
        bw.Flush()
        Return ms.ToArray()
    End Function

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        B(&HE3) : U16(3 + (newValue.Length + oldValue.Length) * 2) : B(type)
        BVarchar(newValue) : BVarchar(oldValue)
    End Sub

    Public Sub ErrorToken(number As Integer, severity As Integer, message As String, server As String)
        B(&HAA) : U16(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4)
        I32(number) : B(1) : B(severity)
        U16(message.Length) : bw.Write(Encoding.Unicode.GetBytes(message))
        BVarchar(server) : BVarchar("") : I32(1)
    End Sub

    ' Integers as INTN, booleans as BITN, other numbers as FLTN(8), dates as DATETIMN and the
    ' rest as NVARCHAR(MAX) text.
    Private Shared Function Kind(t As Type) As Integer
        Select Case t
            Case GetType(Short) : Return 2
            Case GetType(Integer) : Return 4
            Case GetType(Long), GetType(UInteger) : Return 8
            Case GetType(Boolean) : Return 1
            ' Decimal and numeric columns go out as FLTN(8) floats, so a client reads doubles
            ' where SQL Server would send DECIMALN with precision and scale.
            Case GetType(Single), GetType(Double), GetType(Decimal) : Return 9
            Case GetType(Date) : Return 10
            Case Else : Return 0
        End Select
    End Function

    Public Sub ColMetadata(rd As NpgsqlDataReader)
        B(&H81) : U16(rd.FieldCount)
        For i = 0 To rd.FieldCount - 1
            ' Every column is flagged nullable (flags 1), whatever the PostgreSQL column allows.
            I32(0) : U16(1)
            Select Case Kind(rd.GetFieldType(i))
                Case 1 : B(&H68) : B(1)
                Case 2, 4, 8 : B(&H26) : B(Kind(rd.GetFieldType(i)))
                Case 9 : B(&H6D) : B(8)
                Case 10 : B(&H6F) : B(8)
                ' Text goes out as NVARCHAR(MAX) even for an instance whose version is 8, although
                ' SQL Server 2000 has no MAX types.
                Case Else : B(&HE7) : U16(&HFFFF) : bw.Write(Collation)
            End Select
            BVarchar(rd.GetName(i))
        Next
    End Sub

    Public Sub Row(rd As NpgsqlDataReader)
        B(&HD1)
        For i = 0 To rd.FieldCount - 1
            Dim k = Kind(rd.GetFieldType(i))
            If rd.IsDBNull(i) Then
                If k = 0 Then I64(-1) Else B(0)
                Continue For
            End If
            Dim v = rd.GetValue(i)
            Select Case k
                Case 1 : B(1) : B(If(CBool(v), 1, 0))
                Case 2 : B(2) : bw.Write(CShort(v))
                Case 4 : B(4) : bw.Write(CInt(v))
                Case 8 : B(8) : bw.Write(CLng(v))
                Case 9 : B(8) : bw.Write(CDbl(v))
                Case 10
                    Dim d = CDate(v)
                    Dim ticks = CLng(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                    B(8) : I32((d.Date - Day0).Days) : bw.Write(CUInt(Math.Min(ticks, 25919999)))
                Case Else
                    Dim b = Encoding.Unicode.GetBytes(v.ToString())
                    I64(b.Length)
                    If b.Length > 0 Then I32(b.Length) : bw.Write(b)
                    I32(0)
            End Select
        Next
    End Sub
End Class

Public Class Reader
    Private ReadOnly data As Byte()
    Private pos As Integer

    Public Sub New(data As Byte(), start As Integer)
        Me.data = data
        pos = start
    End Sub

    Public ReadOnly Property More As Boolean
        Get
            Return pos < data.Length
        End Get
    End Property
    Public Sub Skip(n As Integer)
        pos += n
    End Sub
    Public Function B() As Byte
        pos += 1
        Return data(pos - 1)
    End Function
    Public Function U16() As Integer
        pos += 2
        Return BitConverter.ToUInt16(data, pos - 2)
    End Function
    Public Function BVarchar() As String
        Dim n = B()
        pos += n * 2
        Return Encoding.Unicode.GetString(data, pos - n * 2, n * 2)
    End Function

    ' A parameter's TYPE_INFO and value: NVARCHAR, as AddWithValue sends strings (PLP beyond
    ' 4000 characters).
    Public Function Value() As Object
        Dim type = B()
        If type <> &HE7 Then Throw New NotSupportedException("parameter type 0x" & Hex(type))
        Dim max = U16()
        pos += 5
        If max <> &HFFFF Then
            Dim n = U16()
            If n = &HFFFF Then Return Nothing
            pos += n
            Return Encoding.Unicode.GetString(data, pos - n, n)
        End If
        Dim total = BitConverter.ToInt64(data, pos)
        pos += 8
        If total = -1 Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim chunk = BitConverter.ToInt32(data, pos)
            pos += 4
            If chunk = 0 Then Exit Do
            ms.Write(data, pos, chunk)
            pos += chunk
        Loop
        Return Encoding.Unicode.GetString(ms.ToArray())
    End Function
End Class
