' Stand-in for Microsoft SQL Server for this project's tests and runs: listens on 127.0.0.1 (port
' 1433 by default), one thread per client; --seed runs T-SQL files (batches split by GO) instead.
'   SqlServer.exe [port] [--port N] [--pg "Npgsql connection string"] [--password P] [--log]
'   SqlServer.exe --seed DATABASE file.sql [file2.sql ...] [--pg ...]
' The PostgreSQL connection string may also come from the environment variable SQLSTUB_PG.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading

Module Program
  Function Main(args As String()) As Integer
    Dim port = 1433, seedDb As String = Nothing, files As New List(Of String)
    Dim env = Environment.GetEnvironmentVariable("SQLSTUB_PG")
    If Not String.IsNullOrEmpty(env) Then Session.PgConnStr = env
    Dim i = 0
    While i < args.Length
      Select Case args(i)
        Case "--port" : i += 1 : port = Integer.Parse(args(i))
        Case "--pg" : i += 1 : Session.PgConnStr = args(i)
        Case "--password" : i += 1 : TdsConn.LoginPassword = args(i)
        Case "--default-db" : i += 1 : Session.DefaultDb = args(i)
        Case "--log" : Session.Log = True
        Case "--seed" : i += 1 : seedDb = args(i)
        Case Else
          If seedDb IsNot Nothing Then
            files.Add(args(i))
          ElseIf Not Integer.TryParse(args(i), port) Then
            Console.Error.WriteLine("unknown argument: " & args(i)) : Return 2
          End If
      End Select
      i += 1
    End While
    If seedDb IsNot Nothing Then Return Seed(seedDb, files)
    Dim listener As New TcpListener(IPAddress.Loopback, port)
    listener.Start()
    Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port)
    Do
      Dim s = listener.AcceptSocket()
      s.NoDelay = True
      Dim c As New TdsConn(s)
      Dim th As New Thread(AddressOf c.Run) With {.IsBackground = True}
      th.Start()
    Loop
  End Function

  Function Seed(db As String, files As List(Of String)) As Integer
    Dim s As New Session(0)
    s.Open(db)
    For Each f In files
      ' $(NAME) takes the value of the environment variable NAME, as sqlcmd's scripting variables do
      Dim text = Regex.Replace(File.ReadAllText(f), "\$\((\w+)\)", Function(m) If(Environment.GetEnvironmentVariable(m.Groups(1).Value), m.Value))
      For Each b In Regex.Split(text, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
        If b.Trim() = "" Then Continue For
        If Not s.Batch(b, Nothing) Then
          Console.Error.WriteLine(f & ": " & s.LastError & vbLf & b.Trim())
          Return 1
        End If
      Next
    Next
    s.Close()
    Return 0
  End Function
End Module
