' Stand-in for Microsoft SQL Server for this project's tests and runs: the TDS side (packets,
' prelogin, login, SQL batch, RPC sp_executesql, transaction manager requests, attention, tokens).
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports System.Threading

Friend Class ColT
  Public Ty As Byte, Len As Integer, Prec As Byte, Scale As Byte, CodePage As Integer = 1250
  Sub New(ty As Byte, Optional len As Integer = 0, Optional prec As Byte = 0, Optional scale As Byte = 0)
    Me.Ty = ty : Me.Len = len : Me.Prec = prec : Me.Scale = scale
  End Sub
  ReadOnly Property Plp As Boolean
    Get
      Return (Ty = &HE7 OrElse Ty = &HA5 OrElse Ty = &HA7 OrElse Ty = &HEF OrElse Ty = &HAF OrElse Ty = &HAD) AndAlso Len = &HFFFF
    End Get
  End Property
End Class

' A parameter of sp_executesql or a declared T-SQL variable.
Friend Class Param
  Public Name As String, Value As Object = DBNull.Value, PgType As String, Tds As ColT, Output As Boolean
End Class

' Token stream writer (little-endian, UCS-2 strings)
Friend Class TdsBuf
  Public Ms As New MemoryStream
  Public Shared ReadOnly Collation As Byte() = {&H15, &H4, &HD0, &H0, &H0}   ' Polish, case-insensitive, accent-sensitive
  Public Const DoneTok As Byte = &HFD, ProcTok As Byte = &HFE, InProcTok As Byte = &HFF

  Sub B(v As Integer)
    Ms.WriteByte(CByte(v And &HFF))
  End Sub
  Sub Bytes(v As Byte())
    Ms.Write(v, 0, v.Length)
  End Sub
  Sub U16(v As Integer)
    B(v) : B(v >> 8)
  End Sub
  Sub I32(v As Integer)
    Bytes(BitConverter.GetBytes(v))
  End Sub
  Sub I64(v As Long)
    Bytes(BitConverter.GetBytes(v))
  End Sub
  Sub BVar(s As String)       ' B_VARCHAR
    B(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
  End Sub
  Sub UsVar(s As String)      ' US_VARCHAR
    U16(s.Length) : Bytes(Encoding.Unicode.GetBytes(s))
  End Sub
  Sub Clear()
    Ms.SetLength(0)
  End Sub

  ' Writes a token whose USHORT length follows its type byte.
  Sub Token(ty As Byte, body As Action(Of TdsBuf))
    Dim t As New TdsBuf : body(t)
    B(ty) : U16(CInt(t.Ms.Length)) : Bytes(t.Ms.ToArray())
  End Sub

  Sub EnvChange(kind As Integer, nv As String, ov As String)
    Token(&HE3, Sub(t)
            t.B(kind) : t.BVar(nv) : t.BVar(ov)
          End Sub)
  End Sub
  Sub EnvBin(kind As Integer, nv As Byte(), ov As Byte())
    Token(&HE3, Sub(t)
            t.B(kind) : t.B(nv.Length) : t.Bytes(nv) : t.B(ov.Length) : t.Bytes(ov)
          End Sub)
  End Sub
  Sub Message(isError As Boolean, number As Integer, cls As Byte, msg As String)
    If msg.Length > 4000 Then msg = msg.Substring(0, 4000)
    ' The server name is always SQLSTUB, the procedure name is empty and the line number and state
    ' are always 1, whereas SQL Server reports the real procedure and the line where the error
    ' arose.
    Token(CByte(If(isError, &HAA, &HAB)), Sub(t)
                      t.I32(number) : t.B(1) : t.B(cls) : t.UsVar(msg) : t.BVar("SQLSTUB") : t.BVar("") : t.I32(1)
                    End Sub)
  End Sub
  Sub Done(token As Byte, status As Integer, curCmd As Integer, count As Long)
    B(token) : U16(status) : U16(curCmd) : I64(count)
  End Sub

  Sub ColMetadata(names As List(Of String), types As List(Of ColT))
    B(&H81) : U16(names.Count)
    For i = 0 To names.Count - 1
      ' Every column goes out with user type 0 and flags 0x0001, which mark it nullable, even
      ' where the query could never yield a NULL; SQL Server reports nullability, identity and
      ' updatability column by column.
      I32(0) : U16(&H1) : TypeInfo(types(i))
      Dim n = If(names(i), "") : If n.Length > 128 Then n = n.Substring(0, 128)
      BVar(n)
    Next
  End Sub

  Sub TypeInfo(c As ColT)
    B(c.Ty)
    Select Case c.Ty
      Case &H26, &H68, &H6D, &H6F, &H6E, &H24 : B(c.Len)
      Case &H6A, &H6C : B(c.Len) : B(c.Prec) : B(c.Scale)
      Case &H29, &H2A, &H2B : B(c.Scale)
      Case &HE7, &HEF, &HA7, &HAF : U16(c.Len) : Bytes(Collation)
      Case &HA5, &HAD : U16(c.Len)
    End Select
  End Sub

  Sub Value(c As ColT, v As Object)
    Dim isNull = v Is Nothing OrElse TypeOf v Is DBNull
    Select Case c.Ty
      Case &H26, &H68, &H6D, &H6A, &H6C, &H6F, &H6E, &H24, &H28, &H29, &H2A, &H2B
        If isNull Then B(0) : Return
    End Select
    Select Case c.Ty
      Case &H26
        B(c.Len) : Bytes(BitConverter.GetBytes(Convert.ToInt64(v)).Take(c.Len).ToArray())
      Case &H68
        B(1) : B(If(Convert.ToBoolean(v), 1, 0))
      Case &H6D
        B(c.Len) : Bytes(If(c.Len = 4, BitConverter.GetBytes(Convert.ToSingle(v)), BitConverter.GetBytes(Convert.ToDouble(v))))
      Case &H6E
        B(8) : Dim m = CLng(Decimal.Round(Convert.ToDecimal(v) * 10000D)) : I32(CInt(m >> 32)) : I32(CInt(m And &HFFFFFFFFL))
      Case &H6A, &H6C
        Dim d = Convert.ToDecimal(v), bits = Decimal.GetBits(d), sc = (bits(3) >> 16) And &HFF
        Dim mag = (New BigInteger(bits(2) And &HFFFFFFFFL) << 64) + (New BigInteger(bits(1) And &HFFFFFFFFL) << 32) + New BigInteger(bits(0) And &HFFFFFFFFL)
        If c.Scale >= sc Then mag *= BigInteger.Pow(10, c.Scale - sc) Else mag = BigInteger.Divide(mag + BigInteger.Pow(10, sc - c.Scale) / 2, BigInteger.Pow(10, sc - c.Scale))
        Dim raw = mag.ToByteArray(), n = c.Len - 1
        B(c.Len) : B(If(d < 0, 0, 1))
        For k = 0 To n - 1 : B(If(k < raw.Length, raw(k), 0)) : Next
      Case &H6F
        Dim d = Convert.ToDateTime(v), days = CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays)
        Dim ticks = CLng(Math.Round((d - d.Date).Ticks * 300.0 / TimeSpan.TicksPerSecond))
        If ticks >= 25920000 Then days += 1 : ticks = 0
        B(8) : I32(days) : I32(CInt(ticks))
      Case &H24
        B(16) : Bytes(CType(v, Guid).ToByteArray())
      Case &H28
        B(3) : Bytes(BitConverter.GetBytes(CInt((Convert.ToDateTime(v).Date - DateTime.MinValue).TotalDays)).Take(3).ToArray())
      Case &H29
        B(5) : Bytes(BitConverter.GetBytes(CType(v, TimeSpan).Ticks).Take(5).ToArray())
      Case &H2A
        Dim d = Convert.ToDateTime(v)
        B(8) : Bytes(BitConverter.GetBytes(d.TimeOfDay.Ticks).Take(5).ToArray()) : Bytes(BitConverter.GetBytes(CInt((d.Date - DateTime.MinValue).TotalDays)).Take(3).ToArray())
      Case Else     ' character and binary types
        Dim data As Byte() = Nothing
        If Not isNull Then data = If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.Unicode.GetBytes(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
        If c.Plp Then
          If isNull Then I64(-1) : Return
          I64(data.Length)
          If data.Length > 0 Then I32(data.Length) : Bytes(data)
          I32(0)
        Else
          If isNull Then U16(&HFFFF) : Return
          U16(data.Length) : Bytes(data)
        End If
    End Select
  End Sub
End Class

' Reads the request payloads (little-endian).
Friend Class TdsReader
  Public P As Byte(), I As Integer
  Sub New(p As Byte(), Optional i As Integer = 0)
    Me.P = p : Me.I = i
  End Sub
  Function U8() As Integer
    I += 1 : Return P(I - 1)
  End Function
  Function U16() As Integer
    I += 2 : Return BitConverter.ToUInt16(P, I - 2)
  End Function
  Function I32() As Integer
    I += 4 : Return BitConverter.ToInt32(P, I - 4)
  End Function
  Function I64() As Long
    I += 8 : Return BitConverter.ToInt64(P, I - 8)
  End Function
  Function Take(n As Integer) As Byte()
    Dim r(n - 1) As Byte : Array.Copy(P, I, r, 0, n) : I += n : Return r
  End Function
  Function Ucs(chars As Integer) As String
    Return Encoding.Unicode.GetString(Take(chars * 2))
  End Function
  ' Skips ALL_HEADERS (TDS 7.2+) and returns the end of the headers.
  Sub SkipHeaders()
    Dim total = BitConverter.ToInt32(P, I)
    If total >= 4 AndAlso I + total <= P.Length Then I += total
  End Sub

  Function TypeInfo() As ColT
    Dim c As New ColT(CByte(U8()))
    Select Case c.Ty
      Case &H26, &H68, &H6D, &H6F, &H6E, &H24 : c.Len = U8()
      Case &H6A, &H6C : c.Len = U8() : c.Prec = CByte(U8()) : c.Scale = CByte(U8())
      Case &H28
      Case &H29, &H2A : c.Scale = CByte(U8())
      Case &HE7, &HEF, &HA7, &HAF
        c.Len = U16()
        Dim col = Take(5), lcid = col(0) Or (CInt(col(1)) << 8) Or ((col(2) And &HF) << 16)
        Try
          c.CodePage = Globalization.CultureInfo.GetCultureInfo(lcid).TextInfo.ANSICodePage
        Catch
        End Try
      Case &HA5, &HAD : c.Len = U16()
      Case &H63, &H23 : c.Len = I32() : Take(5)
      Case &H22 : c.Len = I32()
      ' Types with no case above, such as xml (0xF1) or table-valued parameters (0xF3), stop the
      ' request with error 8016, while SQL Server accepts them as RPC parameters.
      Case Else : Throw New TdsError(8016, "Parameter type 0x" & c.Ty.ToString("X2") & " is not supported by this stand-in.")
    End Select
    Return c
  End Function

  Function Value(c As ColT) As Object
    Dim n As Integer
    Select Case c.Ty
      Case &H26, &H68, &H6D, &H6F, &H6E, &H24, &H6A, &H6C, &H28, &H29, &H2A
        n = U8() : If n = 0 Then Return DBNull.Value
      Case &H63, &H23, &H22
        n = I32() : If n = -1 Then Return DBNull.Value
      Case Else
        If c.Len = &HFFFF Then
          Dim total = I64()
          If total = -1 Then Return DBNull.Value
          Dim ms As New MemoryStream
          Do
            Dim k = I32() : If k = 0 Then Exit Do
            ms.Write(P, I, k) : I += k
          Loop
          Return Decode(c, ms.ToArray())
        End If
        n = U16() : If n = &HFFFF Then Return DBNull.Value
    End Select
    Dim st = I, b = Take(n)
    Select Case c.Ty
      Case &H68 : Return b(0) <> 0
      Case &H26
        Select Case n
          Case 1 : Return CShort(b(0))
          Case 2 : Return BitConverter.ToInt16(b, 0)
          Case 4 : Return BitConverter.ToInt32(b, 0)
          Case Else : Return BitConverter.ToInt64(b, 0)
        End Select
      Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
      Case &H6E
        If n = 4 Then Return BitConverter.ToInt32(b, 0) / 10000D
        Return ((CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000D
      Case &H6F
        If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddTicks(CLng(Math.Round(BitConverter.ToUInt32(b, 4) * TimeSpan.TicksPerSecond / 300.0)))
      Case &H6A, &H6C
        Dim mag As New BigInteger(b.Skip(1).Concat({CByte(0)}).ToArray())
        Dim d = CDec(mag) / CDec(BigInteger.Pow(10, c.Scale))
        Return If(b(0) = 0, -d, d)
      Case &H24 : Return New Guid(b)
      Case &H28 : Return DateTime.MinValue.AddDays(b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16))
      Case &H29 : Return New TimeSpan(Ticks(b, 0, n, c.Scale))
      Case &H2A
        Dim tl = n - 3
        Return DateTime.MinValue.AddDays(b(tl) Or (CInt(b(tl + 1)) << 8) Or (CInt(b(tl + 2)) << 16)).AddTicks(Ticks(b, 0, tl, c.Scale))
      Case Else : Return Decode(c, b)
    End Select
  End Function

  Shared Function Ticks(b As Byte(), a As Integer, n As Integer, scale As Integer) As Long
    Dim v As Long = 0
    For k = n - 1 To 0 Step -1 : v = (v << 8) Or b(a + k) : Next
    Return v * CLng(Math.Pow(10, 7 - scale))
  End Function

  Shared Function Decode(c As ColT, b As Byte()) As Object
    Select Case c.Ty
      Case &HE7, &HEF, &H63 : Return Encoding.Unicode.GetString(b)
      Case &HA7, &HAF, &H23
        Try
          Return Encoding.GetEncoding(c.CodePage).GetString(b)
        Catch
          Return Encoding.GetEncoding(28591).GetString(b)
        End Try
      Case Else : Return b
    End Select
  End Function
End Class

' One client connection: reads TDS messages and answers them.
Friend Class TdsConn
  Shared NextSpid As Integer = 50
  Public Shared LoginPassword As String
  ReadOnly Sock As Socket, Ns As NetworkStream
  Dim PacketSize As Integer = 4096, Spid As Integer, Sess As Session
  ReadOnly PollLock As New Object

  Sub New(s As Socket)
    Sock = s : Ns = New NetworkStream(s) : Spid = Interlocked.Increment(NextSpid)
  End Sub

  Sub Run()
    Try
      Dim ty = 0, st = 0, msg = ReadMessage(ty, st)
      If ty = &H12 Then SendPrelogin() : msg = ReadMessage(ty, st)
      If ty <> &H10 OrElse Not Login(msg) Then Return
      Do
        msg = ReadMessage(ty, st)
        If msg Is Nothing Then Exit Do
        If (st And &H18) <> 0 Then Sess.Reset((st And &H10) <> 0)
        Sess.Attention = False
        Select Case ty
          Case 1
            Dim r As New TdsReader(msg) : r.SkipHeaders()
            Execute(Sub() Sess.Batch(Encoding.Unicode.GetString(msg, r.I, msg.Length - r.I), Nothing))
          Case 3 : Execute(Sub() Rpc(msg))
          Case 14 : Execute(Sub() TranRequest(msg))
          Case 6
            Sess.Out.Clear() : Sess.Out.Done(TdsBuf.DoneTok, &H20, 0, 0) : Send()
          Case Else
            Sess.Out.Clear() : Sess.Out.Message(True, 4014, 20, "Unsupported TDS message type " & ty & ".") : Sess.Out.Done(TdsBuf.DoneTok, 2, 0, 0) : Send()
        End Select
      Loop
    Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
    Catch ex As Exception
      Console.Error.WriteLine("connection " & Spid & ": " & ex.ToString())
    Finally
      If Sess IsNot Nothing Then Sess.Close()
      Try
        Sock.Close()
      Catch
      End Try
    End Try
  End Sub

  ' Runs a request while watching the socket for an attention packet, then sends the answer.
  Sub Execute(work As Action)
    Sess.Out.Clear()
    Dim tm As New Timer(AddressOf Poll, Nothing, 100, 100)
    Try
      work()
    Finally
      tm.Dispose()
      SyncLock PollLock
      End SyncLock
    End Try
    If Sess.Attention Then Sess.Out.Clear() : Sess.Out.Done(TdsBuf.DoneTok, &H20, 0, 0)
    Send()
  End Sub

  Sub Poll(state As Object)
    SyncLock PollLock
      Try
        If Sess.Attention Then Return
        If Sock.Available = 0 Then
          If Sock.Poll(0, SelectMode.SelectRead) Then Sess.Attention = True : Sess.Cancel()   ' the client went away
          Return
        End If
        Dim h(7) As Byte
        If Sock.Available < 8 OrElse Sock.Receive(h, 0, 8, SocketFlags.Peek) < 8 OrElse h(0) <> 6 Then Return
        Sock.Receive(h, 0, 8, SocketFlags.None)
        Dim rest = ((CInt(h(2)) << 8) Or h(3)) - 8
        If rest > 0 Then Sock.Receive(New Byte(rest - 1) {}, 0, rest, SocketFlags.None)
        Sess.Attention = True
        Sess.Cancel()
      Catch ex As Exception
        If Session.Log Then Console.Error.WriteLine("poll: " & ex.Message)
      End Try
    End SyncLock
  End Sub

  Function ReadMessage(ByRef ty As Integer, ByRef status As Integer) As Byte()
    Dim ms As New MemoryStream, h(7) As Byte, first = True
    Do
      If Not ReadFull(h, 8) Then Return Nothing
      Dim len = (CInt(h(2)) << 8) Or h(3)
      Dim body(len - 9) As Byte
      If len > 8 AndAlso Not ReadFull(body, len - 8) Then Return Nothing
      If first Then ty = h(0) : status = h(1) : first = False
      ms.Write(body, 0, body.Length)
      If (h(1) And 1) <> 0 Then Return ms.ToArray()
    Loop
  End Function

  Function ReadFull(b As Byte(), n As Integer) As Boolean
    Dim got = 0
    While got < n
      Dim k = Ns.Read(b, got, n - got)
      If k <= 0 Then Return False
      got += k
    End While
    Return True
  End Function

  Sub Send(Optional data As Byte() = Nothing, Optional ty As Byte = 4)
    If data Is Nothing Then data = Sess.Out.Ms.ToArray()
    Dim max = PacketSize - 8, pos = 0, id = 1
    Do
      Dim n = Math.Min(max, data.Length - pos), last = pos + n >= data.Length
      Dim h As Byte() = {ty, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), CByte(Spid >> 8), CByte(Spid And &HFF), CByte(id And &HFF), 0}
      Ns.Write(h, 0, 8) : Ns.Write(data, pos, n)
      pos += n : id += 1
      If last Then Exit Do
    Loop
    Ns.Flush()
  End Sub

  Sub SendPrelogin()
    ' VERSION 15.0.2000, ENCRYPTION = ENCRYPT_NOT_SUP, INSTOPT, THREADID, MARS off
    Dim opts As New List(Of Tuple(Of Byte, Byte())) From {
      Tuple.Create(CByte(0), New Byte() {15, 0, 7, &HD0, 0, 0}), Tuple.Create(CByte(1), New Byte() {2}),
      Tuple.Create(CByte(2), New Byte() {0}), Tuple.Create(CByte(3), New Byte() {}), Tuple.Create(CByte(4), New Byte() {0})}
    Dim hdr As New MemoryStream, body As New MemoryStream, off = opts.Count * 5 + 1
    For Each o In opts
      hdr.WriteByte(o.Item1) : hdr.WriteByte(CByte(off >> 8)) : hdr.WriteByte(CByte(off And &HFF))
      hdr.WriteByte(0) : hdr.WriteByte(CByte(o.Item2.Length))
      body.Write(o.Item2, 0, o.Item2.Length) : off += o.Item2.Length
    Next
    hdr.WriteByte(&HFF) : body.WriteTo(hdr)
    Send(hdr.ToArray())
  End Sub

  Function Login(p As Byte()) As Boolean
    Dim Field = Function(at As Integer) As String
            Return Encoding.Unicode.GetString(p, BitConverter.ToUInt16(p, at), BitConverter.ToUInt16(p, at + 2) * 2)
          End Function
    Dim requested = BitConverter.ToInt32(p, 8)
    Dim integrated = (p(25) And &H80) <> 0
    Dim user = Field(40), db = Field(68)
    Dim po = BitConverter.ToUInt16(p, 44), pn = BitConverter.ToUInt16(p, 46), pw(pn * 2 - 1) As Byte
    For k = 0 To pn * 2 - 1
      Dim b = p(po + k) Xor &HA5
      pw(k) = CByte(((b << 4) Or (b >> 4)) And &HFF)
    Next
    Dim password = Encoding.Unicode.GetString(pw)
    Sess = New Session(Spid)
    Dim fail = Function(number As Integer, msg As String) As Boolean
           Sess.Out.Clear()
           If number <> 18456 Then Sess.Out.Message(True, number, 11, msg)
           Sess.Out.Message(True, 18456, 14, "Login failed for user '" & user & "'.")
           Sess.Out.Done(TdsBuf.DoneTok, 2, 0, 0) : Send()
           Return False
         End Function
    ' When LoginPassword is empty, any SQL login password is accepted. The user name is never
    ' checked, and an integrated-security login is admitted with no authentication exchange,
    ' unlike SQL Server, which always verifies the credentials.
    If Not integrated AndAlso Not String.IsNullOrEmpty(LoginPassword) AndAlso password <> LoginPassword Then Return fail(18456, "")
    If db = "" Then db = Session.DefaultDb
    Try
      Sess.Open(db)
    Catch ex As Exception
      Return fail(4060, "Cannot open database """ & db & """ requested by the login. The login failed." & If(TypeOf ex Is Npgsql.PostgresException, "", " " & ex.Message))
    End Try
    If requested >= 512 AndAlso requested <= 32767 Then PacketSize = requested
    Dim o = Sess.Out
    o.Clear()
    o.EnvChange(1, db, "master")
    o.Message(False, 5701, 0, "Changed database context to '" & db & "'.")
    o.EnvBin(7, TdsBuf.Collation, {})
    o.EnvChange(2, "us_english", "")
    ' The LOGINACK always claims TDS 7.4 and the same server version, whatever TDS version the
    ' client requested, whereas SQL Server answers with the version it negotiated.
    o.Token(&HAD, Sub(t)
             t.B(1) : t.Bytes({&H74, 0, 0, 4}) : t.BVar("Microsoft SQL Server") : t.Bytes({15, 0, 7, &HD0})
           End Sub)
    o.EnvChange(4, PacketSize.ToString(), "4096")
    o.Done(TdsBuf.DoneTok, 0, 0, 0)
    Send()
    Return True
  End Function

  ' RPC: sp_executesql (by id 10 or by name) with its parameters.
  Sub Rpc(msg As Byte())
    Dim r As New TdsReader(msg) : r.SkipHeaders()
    Dim n = r.U16(), proc = ""
    ' Any ProcID other than 10 becomes "#", so procedures SQL Server accepts by ID, such as
    ' sp_prepare (11) or sp_execute (12), end in error 2812 below. By name, too, only
    ' sp_executesql runs, where SQL Server would run any stored procedure.
    If n = &HFFFF Then proc = If(r.U16() = 10, "sp_executesql", "#") Else proc = r.Ucs(n)
    r.U16()
    Dim ps As New List(Of Param)
    While r.I < msg.Length AndAlso msg(r.I) <> &HFF AndAlso msg(r.I) <> &H80
      Dim p As New Param With {.Name = r.Ucs(r.U8())}
      p.Output = (r.U8() And 1) <> 0
      p.Tds = r.TypeInfo() : p.Value = r.Value(p.Tds)
      ps.Add(p)
    End While
    Sess.InProc = True
    Try
      If Not proc.TrimStart("["c).StartsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse ps.Count = 0 Then
        Sess.Out.Message(True, 2812, 16, "Could not find stored procedure '" & proc & "'.")
        Sess.Out.Done(TdsBuf.ProcTok, 2, 0, 0) : Return
      End If
      Dim sql = Convert.ToString(ps(0).Value)
      For Each p In ps.Skip(2) : p.PgType = Session.PgTypeOf(p.Tds) : Next
      Dim ok = Sess.Batch(sql, ps.Skip(2).ToList(), False)
      Dim ord = 2
      For Each p In ps.Skip(2)
        If p.Output Then
          Dim v = Sess.VarValue(p.Name)
          Sess.Out.B(&HAC) : Sess.Out.U16(ord) : Sess.Out.BVar(p.Name) : Sess.Out.B(1) : Sess.Out.I32(0) : Sess.Out.U16(1)
          Sess.Out.TypeInfo(p.Tds) : Sess.Out.Value(p.Tds, v)
        End If
        ord += 1
      Next
      Sess.Out.B(&H79) : Sess.Out.I32(0)
      Sess.Out.Done(TdsBuf.ProcTok, If(ok, 0, 2), 0, 0)
    Finally
      Sess.InProc = False
    End Try
  End Sub

  ' Transaction manager request: begin, commit, rollback, save.
  Sub TranRequest(msg As Byte())
    Dim r As New TdsReader(msg) : r.SkipHeaders()
    Dim kind = r.U16()
    Try
      Select Case kind
        ' The isolation-level byte of the begin request is read and discarded, so the new
        ' transaction keeps the session's current level, while SQL Server applies the requested
        ' level. Kind 6 (promote) also falls to the error below.
        Case 5 : r.U8() : Sess.BeginTran()
        Case 7, 8
          Dim name = r.Ucs(r.U8()), again = r.I < msg.Length AndAlso r.U8() <> 0
          If kind = 7 Then Sess.CommitTran(True) Else Sess.RollbackTran(name)
          If again Then Sess.BeginTran()
        Case 9 : Sess.SaveTran(r.Ucs(r.U8()))
        Case Else : Throw New TdsError(8525, "Distributed transactions are not supported by this stand-in.")
      End Select
      Sess.Out.Done(TdsBuf.DoneTok, 0, 0, 0)
    Catch ex As Exception
      Sess.Fail(ex)
      Sess.Out.Done(TdsBuf.DoneTok, 2, 0, 0)
    End Try
  End Sub
End Class
