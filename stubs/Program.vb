' Stand-in for SQL Server (stubs/): starts one TDS listener per instance in standin.json on
' loopback and the SQL Server Browser on UDP 1434. The queries are answered by PostgreSQL.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.Json
Imports System.Threading

Public Class InstanceSettings
    Public Property Name As String
    Public Property Port As Integer
    Public Property Version As String
End Class

Public Class StandInSettings
    Public Property ServerName As String
    Public Property BrowserAddress As String
    ' Where PostgreSQL listens for SQL Server sign-in (user and password handed on as they are).
    Public Property Postgres As String
    ' A superuser connection used for Windows sign-in, which then works as the mapped role.
    Public Property PostgresAdmin As String
    Public Property Instances As List(Of InstanceSettings)
End Class

Module Program
    Public Settings As StandInSettings

    Function Main(args As String()) As Integer
        Dim file = If(args.Length > 0, args(0), Path.Combine(AppContext.BaseDirectory, "standin.json"))
        Settings = JsonSerializer.Deserialize(Of StandInSettings)(IO.File.ReadAllText(file))
        For Each inst In Settings.Instances
            Dim i = inst
            For Each address In {IPAddress.Loopback, IPAddress.IPv6Loopback}
                Dim listener As New TcpListener(address, i.Port)
                Try
                    listener.Start()
                Catch ex As SocketException
                    If address.Equals(IPAddress.Loopback) Then Throw
                    Continue For
                End Try
                Dim l = listener
                Call New Thread(Sub() Accept(l, i)) With {.IsBackground = True}.Start()
            Next
            Console.WriteLine("instance " & i.Name & " (" & i.Version & ") on port " & i.Port)
        Next
        Browser()
        Return 0
    End Function

    Sub Accept(listener As TcpListener, inst As InstanceSettings)
        Do
            Dim client = listener.AcceptTcpClient()
            Call New Thread(Sub() Call New TdsSession(client, inst).Run()) With {.IsBackground = True}.Start()
        Loop
    End Sub

    ' SQL Server Browser: 0x02/0x03 ask for every instance, 0x04 + name for one.
    Sub Browser()
        Using udp As New UdpClient(New IPEndPoint(IPAddress.Parse(Settings.BrowserAddress), 1434))
            Console.WriteLine("browser on " & Settings.BrowserAddress & ":1434")
            Do
                Dim remote As New IPEndPoint(IPAddress.Any, 0)
                Dim req = udp.Receive(remote)
                If req.Length = 0 Then Continue Do
                Dim sb As New StringBuilder
                For Each inst In Settings.Instances
                    If req(0) = 4 Then
                        Dim wanted = Encoding.ASCII.GetString(req, 1, req.Length - 1).TrimEnd(ChrW(0))
                        If Not String.Equals(wanted, inst.Name, StringComparison.OrdinalIgnoreCase) Then Continue For
                    ElseIf req(0) <> 2 AndAlso req(0) <> 3 Then
                        Continue For
                    End If
                    sb.Append("ServerName;" & Settings.ServerName & ";InstanceName;" & inst.Name & ";IsClustered;No;Version;" & inst.Version & ";tcp;" & inst.Port & ";;")
                Next
                If sb.Length = 0 Then Continue Do
                Dim text = Encoding.ASCII.GetBytes(sb.ToString())
                Dim reply(text.Length + 2) As Byte
                reply(0) = 5
                reply(1) = CByte(text.Length And 255)
                reply(2) = CByte(text.Length >> 8)
                text.CopyTo(reply, 3)
                udp.Send(reply, reply.Length, remote)
            Loop
        End Using
    End Sub
End Module
