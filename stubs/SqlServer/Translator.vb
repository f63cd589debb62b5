' Stand-in for Microsoft SQL Server for this project's tests and runs: the T-SQL tokenizer, the
' statement parser and the rewriter that turns T-SQL text into PostgreSQL text.
Imports System.Text

''' <summary>
''' Turns T-SQL text into PostgreSQL text. Tokenize splits the source into Tok values, and Parse,
''' with StmtEnd, groups them into Stmt trees for blocks and control flow. A TSql instance then
''' rewrites each plain statement through Sql, Expr and Rw, where SelectFix and the table helpers
''' edit the token list first. Rw turns known functions, variables and hints into Raw tokens that
''' Emit prints unchanged. Sql resets OutNames, InsertTable and Verb on each call, so they describe
''' the latest statement it translated.
''' </summary>
Friend Enum TK
  Word    ' bare word: keyword or identifier
  Ident   ' [bracketed] or "quoted" identifier; T holds the name
  Str     ' string literal (N'...' too); T holds the content
  Num
  Var     ' @name or @@name
  Op
  Raw     ' PostgreSQL text made by the rewriter, emitted as it is
End Enum

Friend Class Tok
  Public K As TK, T As String
  Sub New(k As TK, t As String)
    Me.K = k : Me.T = t
  End Sub
  Function W(ParamArray words() As String) As Boolean
    If K <> TK.Word Then Return False
    For Each x In words
      If String.Equals(T, x, StringComparison.OrdinalIgnoreCase) Then Return True
    Next
    Return False
  End Function
  Function O(s As String) As Boolean
    Return K = TK.Op AndAlso T = s
  End Function
  ReadOnly Property U As String
    Get
      Return If(K = TK.Word, T.ToUpperInvariant(), "")
    End Get
  End Property
End Class

' One parsed T-SQL statement: plain SQL or a control-flow form.
Friend Class Stmt
  Public Kind As String       ' SQL, BLOCK, IF, WHILE, DECLARE, CURSOR, SET, SETOPT, RETURN, FETCH, TRAN, FUNC, ...
  Public Toks As New List(Of Tok)
  Public Cond As List(Of Tok)
  Public Kids As New List(Of Stmt)
  Public Name As String
  Public Names As New List(Of String)
End Class

Friend Class TSql
  Shared ReadOnly StmtStart As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
    "INSERT", "UPDATE", "DELETE", "DECLARE", "IF", "WHILE", "BEGIN", "RETURN", "PRINT", "EXEC", "EXECUTE", "FETCH", "OPEN", "CLOSE",
    "DEALLOCATE", "BREAK", "CONTINUE", "CREATE", "DROP", "ALTER", "TRUNCATE", "USE", "COMMIT", "ROLLBACK", "SAVE", "GOTO", "MERGE", "SET", "SELECT"}
  Shared ReadOnly Hints As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
    "NOLOCK", "READUNCOMMITTED", "UPDLOCK", "ROWLOCK", "HOLDLOCK", "NOWAIT", "READPAST", "TABLOCK", "TABLOCKX", "XLOCK"}

  ' functions that only change their name (COUNT also gives int, as in SQL Server)
  Shared ReadOnly Renames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
    {"ISNULL", "COALESCE("}, {"COUNT", "CAST(count("}, {"COUNT_BIG", "count("}, {"CHAR", "chr("}, {"NCHAR", "chr("}, {"SPACE", "repeat(' ', "},
    {"REPLICATE", "repeat("}, {"UNICODE", "ascii("}, {"LEN", "tds_len("}, {"CHARINDEX", "tds_charindex("}, {"OBJECT_ID", "tds_object_id("},
    {"YEAR", "tds_year("}, {"MONTH", "tds_month("}, {"DAY", "tds_day("}}

  ' -- tokens
  Shared Function Tokenize(s As String) As List(Of Tok)
    Dim r As New List(Of Tok), i = 0, n = s.Length
    While i < n
      Dim c = s(i), nx = If(i + 1 < n, s(i + 1), ChrW(0))
      If Char.IsWhiteSpace(c) Then
        i += 1
      ElseIf c = "-"c AndAlso nx = "-"c Then
        While i < n AndAlso s(i) <> vbLf : i += 1 : End While
      ElseIf c = "/"c AndAlso nx = "*"c Then
        Dim d = 0
        Do
          If s.Substring(i).StartsWith("/*") Then d += 1 : i += 2 : Continue Do
          If s.Substring(i).StartsWith("*/") Then d -= 1 : i += 2 : If d = 0 Then Exit Do Else Continue Do
          i += 1
        Loop While i < n
      ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso nx = "'"c) Then
        If c <> "'"c Then i += 1
        r.Add(New Tok(TK.Str, Quoted(s, i, "'"c)))
      ElseIf c = "["c Then
        r.Add(New Tok(TK.Ident, Quoted(s, i, "]"c)))
      ElseIf c = """"c Then
        r.Add(New Tok(TK.Ident, Quoted(s, i, """"c)))
      ElseIf c = "@"c Then
        Dim j = i + 1
        If j < n AndAlso s(j) = "@"c Then j += 1
        While j < n AndAlso IsWordChar(s(j)) : j += 1 : End While
        r.Add(New Tok(TK.Var, s.Substring(i, j - i))) : i = j
      ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso Char.IsDigit(nx)) Then
        Dim j = i
        While j < n AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "."c OrElse ("+-".Contains(s(j)) AndAlso "eE".Contains(s(j - 1))))
          j += 1
        End While
        r.Add(New Tok(TK.Num, s.Substring(i, j - i))) : i = j
      ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
        Dim j = i + 1
        While j < n AndAlso IsWordChar(s(j)) : j += 1 : End While
        r.Add(New Tok(TK.Word, s.Substring(i, j - i))) : i = j
      Else
        Dim two = If(i + 1 < n, s.Substring(i, 2), "")
        If {"<>", "!=", ">=", "<=", "!<", "!>", "+=", "-=", "*=", "/=", "::", "||"}.Contains(two) Then
          r.Add(New Tok(TK.Op, two)) : i += 2
        Else
          r.Add(New Tok(TK.Op, c.ToString())) : i += 1
        End If
      End If
    End While
    Return r
  End Function

  Shared Function IsWordChar(c As Char) As Boolean
    Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "$"c OrElse c = "#"c OrElse c = "@"c
  End Function

  ' Reads a quoted item starting at s(i) (the opening quote), doubling the closing quote escapes it.
  Shared Function Quoted(s As String, ByRef i As Integer, close As Char) As String
    Dim sb As New StringBuilder : i += 1
    While i < s.Length
      If s(i) = close Then
        If i + 1 < s.Length AndAlso s(i + 1) = close Then sb.Append(close) : i += 2 : Continue While
        i += 1 : Return sb.ToString()
      End If
      sb.Append(s(i)) : i += 1
    End While
    Throw New TdsError(105, "Unclosed quotation mark after the character string '" & sb.ToString() & "'.")
  End Function

  Shared Function QuoteId(name As String) As String
    Return """" & name.ToLowerInvariant().Replace("""", """""") & """"
  End Function

  Shared Function Lit(s As String) As String
    Return "'" & s.Replace("'", "''") & "'"
  End Function

  Shared Function Render(t As Tok) As String
    Select Case t.K
      Case TK.Word
        If t.T.StartsWith("#") OrElse t.T.Any(Function(ch) ch > ChrW(127)) Then Return QuoteId(t.T)
        Return t.T
      Case TK.Ident : Return QuoteId(t.T)
      Case TK.Str : Return Lit(t.T)
      Case TK.Var : Return QuoteId(t.T)
      Case Else : Return t.T
    End Select
  End Function

  Shared Function Emit(t As List(Of Tok), Optional a As Integer = 0, Optional b As Integer = -1) As String
    If b < 0 Then b = t.Count
    Dim sb As New StringBuilder
    For i = a To b - 1
      Dim x = t(i)
      If i > a Then
        Dim p = t(i - 1)
        Dim glue = p.O("(") OrElse p.O(".") OrElse x.O(")") OrElse x.O(",") OrElse x.O(".") OrElse x.O(";") OrElse
             (x.O("(") AndAlso (p.K = TK.Word OrElse p.K = TK.Ident))
        If Not glue Then sb.Append(" "c)
      End If
      sb.Append(Render(x))
    Next
    Return sb.ToString()
  End Function

  Shared Function Match(t As List(Of Tok), i As Integer) As Integer
    Dim d = 0
    For j = i To t.Count - 1
      If t(j).O("(") Then d += 1
      If t(j).O(")") Then d -= 1 : If d = 0 Then Return j
    Next
    Throw New TdsError(102, "Incorrect syntax: missing ')'.")
  End Function

  ' Comma-separated ranges at depth 0 of t(a..b-1).
  Shared Function SplitTop(t As List(Of Tok), a As Integer, b As Integer) As List(Of Integer())
    Dim r As New List(Of Integer()), d = 0, s = a
    For j = a To b - 1
      If t(j).O("(") Then d += 1
      If t(j).O(")") Then d -= 1
      If d = 0 AndAlso t(j).O(",") Then r.Add({s, j}) : s = j + 1
    Next
    If b > s Then r.Add({s, b})
    Return r
  End Function

  Shared Function Part(t As List(Of Tok), a As Integer, b As Integer) As List(Of Tok)
    Return t.GetRange(a, Math.Max(0, b - a))
  End Function

  ' -- types
  ' Maps the T-SQL type at t(i) (with its "(args)") to a PostgreSQL type; returns the index after it.
  Shared Function MapType(t As List(Of Tok), i As Integer, ByRef pg As String, Optional inCast As Boolean = False) As Integer
    Dim name = t(i).T.ToLowerInvariant(), j = i + 1, args = ""
    If j < t.Count AndAlso t(j).O("(") Then
      Dim k = Match(t, j)
      args = String.Join(",", Part(t, j + 1, k).Where(Function(x) Not x.O(",")).Select(Function(x) x.T)).ToLowerInvariant()
      j = k + 1
    End If
    If name = "double" AndAlso j < t.Count AndAlso t(j).W("PRECISION") Then j += 1
    Dim n1 = 0 : Integer.TryParse(args.Split(","c)(0), n1)
    Select Case name
      Case "int", "integer" : pg = "integer"
      Case "bigint" : pg = "bigint"
      ' tinyint becomes smallint here, so negatives and values above 255 are accepted, unlike SQL
      ' Server, where tinyint holds only 0 to 255.
      Case "smallint", "tinyint" : pg = "smallint"
      Case "bit" : pg = "boolean"
      Case "decimal", "numeric", "dec" : pg = "numeric(" & If(args = "", "18,0", args) & ")"
      Case "money" : pg = "numeric(19,4)"
      Case "smallmoney" : pg = "numeric(10,4)"
      Case "float", "double" : pg = If(args <> "" AndAlso n1 <= 24, "real", "double precision")
      Case "real" : pg = "real"
      ' smalldatetime keeps milliseconds here, unlike SQL Server, where it stores whole minutes;
      ' datetime keeps exact milliseconds here, while SQL Server rounds it to steps of .000, .003
      ' or .007 seconds.
      Case "datetime", "smalldatetime" : pg = "timestamp(3)"
      ' Precision is capped at 6 digits, and 6 is the default, unlike SQL Server, where datetime2
      ' defaults to and allows 7 fractional digits.
      Case "datetime2" : pg = "timestamp(" & If(args = "", 6, Math.Min(n1, 6)) & ")"
      Case "date" : pg = "date"
      Case "time" : pg = "time"
      Case "datetimeoffset" : pg = "timestamptz"
      Case "char", "nchar", "character"
        ' A char without a length in CAST or CONVERT gives unbounded text here, unlike SQL Server,
        ' which uses length 30 there.
        pg = If(args = "", If(inCast, "text", "char(1)"), "char(" & args & ")")
      Case "varchar", "nvarchar", "sysname"
        ' varchar or nvarchar without a length becomes text everywhere here, unlike SQL Server,
        ' which uses length 1 in declarations and 30 in CAST and CONVERT.
        pg = If(args = "" OrElse args = "max", If(name = "sysname", "varchar(128)", "text"), "varchar(" & args & ")")
      Case "text", "ntext" : pg = "text"
      Case "uniqueidentifier" : pg = "uuid"
      ' rowversion and timestamp become a plain bytea column here, unlike SQL Server, which sets
      ' such a column itself on every insert and update.
      Case "binary", "varbinary", "image", "rowversion", "timestamp" : pg = "bytea"
      Case "xml" : pg = "xml"
      Case Else : pg = name & If(args = "", "", "(" & args & ")")
    End Select
    Return j
  End Function

  ' -- statement parser
  Shared Function Parse(t As List(Of Tok)) As List(Of Stmt)
    Dim i = 0
    Return ParseList(t, i, False)
  End Function

  Shared Function ParseList(t As List(Of Tok), ByRef i As Integer, untilEnd As Boolean) As List(Of Stmt)
    Dim r As New List(Of Stmt)
    While i < t.Count
      If t(i).O(";") Then i += 1 : Continue While
      If untilEnd AndAlso t(i).W("END") Then Exit While
      r.Add(ParseOne(t, i))
    End While
    Return r
  End Function

  Shared Function ParseOne(t As List(Of Tok), ByRef i As Integer) As Stmt
    Dim s As New Stmt, w = t(i).U, nx = If(i + 1 < t.Count, t(i + 1), New Tok(TK.Op, ""))
    Select Case w
      Case "BEGIN"
        If nx.W("TRAN", "TRANSACTION") Then
          s.Kind = "TRAN" : s.Name = "BEGIN" : i += 2 : SkipName(t, i) : Return s
        End If
        ' TRY...CATCH is rejected with error 156 here, while SQL Server supports it.
        If nx.W("TRY", "CATCH") Then Throw New TdsError(156, "BEGIN TRY/CATCH is not supported by this stand-in.")
        s.Kind = "BLOCK" : i += 1
        s.Kids = ParseList(t, i, True)
        If i < t.Count Then i += 1 Else Throw New TdsError(102, "Incorrect syntax: BEGIN without END.")
        Return s
      Case "COMMIT", "ROLLBACK", "SAVE"
        s.Kind = "TRAN" : s.Name = w : i += 1
        If i < t.Count AndAlso t(i).W("TRAN", "TRANSACTION", "WORK") Then i += 1
        s.Names.Add(SkipName(t, i)) : Return s
      Case "IF", "WHILE"
        s.Kind = w : i += 1
        Dim a = i, d = 0
        While i < t.Count
          If t(i).O("(") Then d += 1
          If t(i).O(")") Then d -= 1
          If d = 0 AndAlso i > a AndAlso t(i).K = TK.Word AndAlso StmtStart.Contains(t(i).T) Then Exit While
          i += 1
        End While
        s.Cond = Part(t, a, i)
        s.Kids.Add(ParseOne(t, i))
        If w = "IF" AndAlso i < t.Count AndAlso t(i).W("ELSE") Then i += 1 : s.Kids.Add(ParseOne(t, i))
        Return s
      Case "DECLARE"
        If nx.K = TK.Word AndAlso i + 2 < t.Count AndAlso t(i + 2).W("CURSOR", "INSENSITIVE", "SCROLL") Then
          s.Kind = "CURSOR" : s.Name = nx.T : i += 2
          While Not t(i).W("FOR") : i += 1 : End While
          i += 1
          Dim a = i : i = StmtEnd(t, i)
          s.Toks = Part(t, a, i) : Return s
        End If
        s.Kind = "DECLARE"
      Case "SET"
        s.Kind = If(nx.K = TK.Var, "SET", "SETOPT")
      Case "RETURN"
        s.Kind = "RETURN" : i += 1
        If i >= t.Count OrElse t(i).O(";") OrElse (t(i).K = TK.Word AndAlso (StmtStart.Contains(t(i).T) OrElse t(i).W("END", "ELSE")) AndAlso Not t(i).W("SELECT")) Then Return s
        Dim a = i : i = StmtEnd(t, i - 1)
        s.Toks = Part(t, a, i) : Return s
      Case "OPEN", "CLOSE", "DEALLOCATE"
        s.Kind = w : i += 1 : If i < t.Count AndAlso t(i).W("GLOBAL") Then i += 1
        s.Name = t(i).T : i += 1 : Return s
      Case "FETCH"
        s.Kind = "FETCH" : i += 1
        If t(i).W("NEXT", "PRIOR", "FIRST", "LAST") Then i += 1
        If t(i).W("FROM") Then i += 1
        s.Name = t(i).T : i += 1
        If i < t.Count AndAlso t(i).W("INTO") Then
          Do
            i += 1 : s.Names.Add(t(i).T) : i += 1
          Loop While i < t.Count AndAlso t(i).O(",")
        End If
        Return s
      Case "BREAK", "CONTINUE"
        s.Kind = w : i += 1 : Return s
      Case "USE"
        s.Kind = "USE" : i += 1 : s.Name = t(i).T : i += 1 : Return s
      Case "PRINT"
        s.Kind = "PRINT"
      Case "CREATE", "ALTER"
        Dim k = i + 1
        If t(k).W("OR") Then k += 2
        If t(k).W("FUNCTION", "FUNC", "PROCEDURE", "PROC", "VIEW", "TRIGGER") Then
          s.Kind = If(t(k).W("VIEW"), "SQL", "FUNC") : s.Toks = Part(t, i, t.Count) : i = t.Count : Return s
        End If
        s.Kind = "SQL"
      Case Else
        s.Kind = "SQL"
    End Select
    Dim st = i : i = StmtEnd(t, i)
    s.Toks = Part(t, st, i)
    Return s
  End Function

  Shared Function SkipName(t As List(Of Tok), ByRef i As Integer) As String
    If i < t.Count AndAlso (t(i).K = TK.Ident OrElse t(i).K = TK.Var OrElse (t(i).K = TK.Word AndAlso Not StmtStart.Contains(t(i).T) AndAlso Not t(i).W("END", "ELSE"))) Then
      i += 1 : Return t(i - 1).T
    End If
    Return ""
  End Function

  ' Index just after the statement that starts at t(a).
  Shared Function StmtEnd(t As List(Of Tok), a As Integer) As Integer
    Dim first = t(a).U, d = 0, cases = 0, sel = False, j = a + 1
    While j < t.Count
      Dim x = t(j)
      If x.O("(") Then d += 1
      If x.O(")") Then
        If d = 0 Then Return j
        d -= 1
      End If
      If d = 0 Then
        If x.O(";") Then Return j
        Dim w = x.U, pv = t(j - 1)
        If w = "CASE" Then cases += 1
        If w = "END" Then
          If cases = 0 Then Return j
          cases -= 1
        End If
        If w = "ELSE" AndAlso cases = 0 Then Return j
        If w = "VALUES" Then sel = True
        If w = "SELECT" Then
          If pv.W("UNION", "ALL", "EXCEPT", "INTERSECT") OrElse ((first = "INSERT" OrElse first = "WITH") AndAlso Not sel) Then
            sel = True
          Else
            Return j
          End If
        ElseIf w = "SET" Then
          If first <> "UPDATE" AndAlso first <> "MERGE" Then Return j
        ElseIf x.K = TK.Word AndAlso StmtStart.Contains(x.T) AndAlso Not pv.W("ON", "FOR", "INSTEAD") Then
          If Not (w = "EXEC" AndAlso first = "INSERT" AndAlso Not sel) Then Return j
        End If
      End If
      j += 1
    End While
    Return j
  End Function

  ' -- expression rewriting
  Public VarText As Func(Of String, String)        ' renders @name / @@name
  Public Spellings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

  Sub New(varText As Func(Of String, String))
    Me.VarText = varText
  End Sub

  Function Raw(s As String) As Tok
    Return New Tok(TK.Raw, s)
  End Function

  ' Rewrites t(a..b-1) into PostgreSQL tokens.
  Function Rw(t As List(Of Tok), Optional a As Integer = 0, Optional b As Integer = -1) As List(Of Tok)
    If b < 0 Then b = t.Count
    Dim o As New List(Of Tok), i = a
    While i < b
      Dim x = t(i)
      If x.K = TK.Word AndAlso i + 1 < b AndAlso t(i + 1).O("(") AndAlso (i = a OrElse Not t(i - 1).O(".")) Then
        Dim c = Match(t, i + 1), args = SplitTop(t, i + 2, c), done = True, pre As String = Nothing
        ' ISNULL becomes COALESCE, so the result type follows PostgreSQL's COALESCE rules, while
        ' SQL Server's ISNULL takes the type of its first argument.
        If Renames.TryGetValue(x.T, pre) Then
          o.Add(Raw(pre)) : o.AddRange(Rw(t, i + 2, c)) : o.Add(Raw(If(x.U = "COUNT", ") AS integer)", ")")))
          i = c + 1 : Continue While
        End If
        Select Case x.U
          ' SYSDATETIME yields three fractional digits here, unlike SQL Server, where it returns
          ' datetime2 with seven.
          Case "GETDATE", "SYSDATETIME", "CURRENT_TIMESTAMP" : o.Add(Raw("LOCALTIMESTAMP(3)"))
          Case "GETUTCDATE", "SYSUTCDATETIME" : o.Add(Raw("(now() AT TIME ZONE 'utc')"))
          Case "NEWID" : o.Add(Raw("gen_random_uuid()"))
          ' SCOPE_IDENTITY is rendered like @@IDENTITY here, unlike SQL Server, where @@IDENTITY
          ' also sees identity values made by triggers in other scopes.
          Case "SCOPE_IDENTITY" : o.Add(Raw(VarText("@@IDENTITY")))
          Case "DB_NAME" : o.Add(Raw("current_database()"))
          Case "CAST"
            Dim k = i + 2, d = 0
            While Not (d = 0 AndAlso t(k).W("AS"))
              If t(k).O("(") Then d += 1
              If t(k).O(")") Then d -= 1
              k += 1
            End While
            Dim pg = "" : MapType(t, k + 1, pg, True)
            o.Add(Raw("CAST(")) : o.AddRange(Rw(t, i + 2, k)) : o.Add(Raw(" AS " & pg & ")"))
          Case "CONVERT"
            Dim pg = "" : MapType(t, args(0)(0), pg, True)
            Dim e = Emit(Rw(t, args(1)(0), args(1)(1)))
            Dim style = If(args.Count > 2, Emit(Rw(t, args(2)(0), args(2)(1))), "")
            If style <> "" AndAlso (pg.StartsWith("timestamp") OrElse pg = "date") Then
              o.Add(Raw("CAST(tds_todatetime(" & e & ", " & style & ") AS " & pg & ")"))
            ElseIf style <> "" AndAlso (pg.Contains("char") OrElse pg = "text") Then
              o.Add(Raw("CAST(tds_tochar(" & e & ", " & style & ") AS " & pg & ")"))
            Else
              o.Add(Raw("CAST(" & e & " AS " & pg & ")"))
            End If
          Case "DATEADD", "DATEDIFF", "DATEPART"
            o.Add(Raw("tds_" & x.U.ToLowerInvariant() & "(" & Lit(t(args(0)(0)).T.ToLowerInvariant())))
            For Each r In args.Skip(1)
              o.Add(Raw(", ")) : o.AddRange(Rw(t, r(0), r(1)))
            Next
            o.Add(Raw(")"))
          Case "IIF"
            o.Add(Raw("(CASE WHEN ")) : o.AddRange(Rw(t, args(0)(0), args(0)(1))) : o.Add(Raw(" THEN "))
            o.AddRange(Rw(t, args(1)(0), args(1)(1))) : o.Add(Raw(" ELSE ")) : o.AddRange(Rw(t, args(2)(0), args(2)(1))) : o.Add(Raw(" END)"))
          Case Else : done = False
        End Select
        If done Then i = c + 1 : Continue While
      End If
      If x.W("DEFAULT") AndAlso o.Count > 0 AndAlso (o(o.Count - 1).O(",") OrElse o(o.Count - 1).O("(")) AndAlso InCall(t, i) Then
        ' DEFAULT arguments of a function call: trailing ones are left out, so PostgreSQL uses the defaults
        Dim k = i
        While k + 2 < b AndAlso t(k + 1).O(",") AndAlso t(k + 2).W("DEFAULT") : k += 2 : End While
        If k + 1 < b AndAlso t(k + 1).O(")") Then
          If o(o.Count - 1).O(",") Then o.RemoveAt(o.Count - 1)
          i = k + 1 : Continue While
        End If
      End If
      If x.W("LIKE") Then
        ' Every LIKE becomes the case-insensitive ILIKE, unlike SQL Server, where LIKE follows the
        ' collation and is case-sensitive under a case-sensitive one.
        o.Add(Raw("ILIKE"))
      ElseIf x.W("CURRENT_TIMESTAMP") Then
        o.Add(Raw("LOCALTIMESTAMP(3)"))
      ElseIf x.K = TK.Var Then
        o.Add(Raw(VarText(x.T)))
      ElseIf x.K = TK.Str AndAlso o.Count > 0 AndAlso o(o.Count - 1).W("AS") Then
        o.Add(New Tok(TK.Ident, x.T))
      ElseIf x.O("(") AndAlso IsHint(t, i, b) Then
        Dim c = Match(t, i)
        If o.Count > 0 AndAlso o(o.Count - 1).W("WITH") Then o.RemoveAt(o.Count - 1)
        i = c
      Else
        o.Add(x)
      End If
      i += 1
    End While
    ' "+" next to a string literal joins strings
    For j = 0 To o.Count - 1
      ' Whether + becomes || depends only on a neighbouring string literal, so two string
      ' variables or columns keep +, unlike SQL Server, which concatenates by operand type.
      If o(j).O("+") AndAlso j > 0 AndAlso j < o.Count - 1 AndAlso (o(j - 1).K = TK.Str OrElse o(j + 1).K = TK.Str) Then o(j) = New Tok(TK.Op, "||")
    Next
    Return o
  End Function

  ' True when t(i) sits directly inside the parentheses of a function call.
  Shared Function InCall(t As List(Of Tok), i As Integer) As Boolean
    Dim d = 0
    For k = i - 1 To 1 Step -1
      If t(k).O(")") Then d += 1
      If t(k).O("(") Then
        If d = 0 Then Return (t(k - 1).K = TK.Word OrElse t(k - 1).K = TK.Ident) AndAlso Not t(k - 1).W("VALUES", "IN")
        d -= 1
      End If
    Next
    Return False
  End Function

  Shared Function IsHint(t As List(Of Tok), i As Integer, b As Integer) As Boolean
    If i = 0 OrElse Not (t(i - 1).W("WITH") OrElse ((t(i - 1).K = TK.Word OrElse t(i - 1).K = TK.Ident) AndAlso Not StmtStart.Contains(t(i - 1).T) AndAlso
               Not t(i - 1).W("IN", "EXISTS", "AS", "VALUES", "ON", "AND", "OR", "NOT", "WHERE", "THEN", "ELSE", "WHEN", "FROM", "JOIN"))) Then Return False
    Dim c = Match(t, i)
    If c >= b OrElse c = i + 1 Then Return False
    For k = i + 1 To c - 1
      If Not (t(k).O(",") OrElse (t(k).K = TK.Word AndAlso Hints.Contains(t(k).T))) Then Return False
    Next
    Return True
  End Function

  ' -- statements
  Public OutNames As List(Of String)     ' result column names of the last translated SELECT (Nothing = "*")
  Public InsertTable As String           ' target of the last translated INSERT
  Public Verb As String

  ' Translates one plain SQL statement (not a control-flow form).
  Function Sql(src As List(Of Tok)) As String
    Dim t = New List(Of Tok)(src)
    OutNames = Nothing : InsertTable = Nothing : Verb = If(t.Count > 0, t(0).U, "")
    Select Case Verb
      Case "CREATE"
        If t.Count > 2 AndAlso t(1).W("TABLE") Then Return CreateTable(t)
        If t.Count > 3 AndAlso t.Take(4).Any(Function(x) x.W("INDEX")) Then t = StripStorage(t)
      Case "ALTER"
        If t.Count > 3 AndAlso t(1).W("TABLE") Then t = AlterTable(t)
      Case "DELETE"
        If t.Count > 1 AndAlso Not t(1).W("FROM") Then t.Insert(1, New Tok(TK.Word, "FROM"))
      Case "UPDATE"
        Dim d = 0, inSet = False, k = 1
        While k < t.Count
          If t(k).O("(") Then d += 1
          If t(k).O(")") Then d -= 1
          If d = 0 AndAlso t(k).W("SET") Then
            inSet = True
          ElseIf d = 0 AndAlso t(k).W("FROM", "WHERE") Then
            inSet = False
          ElseIf inSet AndAlso d = 0 AndAlso (t(k - 1).W("SET") OrElse t(k - 1).O(",")) Then
            While k + 2 < t.Count AndAlso t(k + 1).O(".") : t.RemoveRange(k, 2) : End While
          End If
          k += 1
        End While
      Case "INSERT"
        Dim k = 1
        If t(k).W("INTO") Then k += 1
        Dim a = k
        While k < t.Count AndAlso (t(k).K = TK.Word OrElse t(k).K = TK.Ident)
          k += 1
          If k < t.Count AndAlso t(k).O(".") Then k += 1 Else Exit While
        End While
        InsertTable = Emit(Part(t, a, k))
        Dim op = t.FindIndex(Function(x) x.W("OUTPUT"))
        If op > 0 Then
          Dim e = op + 1
          While Not t(e).W("VALUES", "SELECT", "DEFAULT") : e += 1 : End While
          Dim ret = Part(t, op + 1, e).Where(Function(x) Not x.W("INSERTED") AndAlso Not x.O(".")).ToList()
          t.RemoveRange(op, e - op)
          t.Add(New Tok(TK.Word, "RETURNING")) : t.AddRange(ret)
        End If
    End Select
    SelectFix(t)
    Return Emit(Rw(t))
  End Function

  ' Translates an expression (or a VALUES list); subqueries get their SELECT fixes.
  Function Expr(src As List(Of Tok)) As String
    Dim t = New List(Of Tok)(src), keep = OutNames
    SelectFix(t) : OutNames = keep
    Return Emit(Rw(t))
  End Function

  ' DECLARE @a type [= expr], ... -> (name, PostgreSQL type, initial value tokens or Nothing)
  Shared Function Decls(t As List(Of Tok)) As List(Of Tuple(Of String, String, List(Of Tok)))
    Dim r As New List(Of Tuple(Of String, String, List(Of Tok)))
    For Each x In SplitTop(t, 1, t.Count)
      Dim k = x(0) + 1
      If t(k).W("AS") Then k += 1
      ' DECLARE of a TABLE or CURSOR variable fails with 16916 here, while SQL Server supports
      ' both.
      If t(k).W("TABLE", "CURSOR") Then Throw New TdsError(16916, "DECLARE " & t(k).T & " is supported only as a function's return table here.")
      Dim pg = "" : k = MapType(t, k, pg)
      r.Add(Tuple.Create(t(x(0)).T, pg, If(k < x(1) AndAlso t(k).O("="), Part(t, k + 1, x(1)), Nothing)))
    Next
    Return r
  End Function

  ' TOP n -> LIMIT n, "name = expr" items -> "expr AS name", INTO #t -> INTO TEMP; names of the first SELECT.
  Sub SelectFix(t As List(Of Tok))
    Dim i = 0
    While i < t.Count
      If t(i).W("SELECT") Then
        Dim d = 0, e = i + 1
        While e < t.Count
          If t(e).O("(") Then d += 1
          If t(e).O(")") Then d -= 1 : If d < 0 Then Exit While
          If d = 0 AndAlso (t(e).O(";") OrElse t(e).W("UNION", "EXCEPT", "INTERSECT")) Then Exit While
          e += 1
        End While
        Dim j = i + 1, limit = ""
        If j < t.Count AndAlso t(j).W("DISTINCT", "ALL") Then j += 1
        If j < t.Count AndAlso t(j).W("TOP") Then
          Dim k = j + 1
          If t(k).O("(") Then
            Dim c = Match(t, k) : limit = Emit(Rw(t, k + 1, c)) : k = c + 1
          Else
            limit = t(k).T : k += 1
          End If
          ' TOP n PERCENT drops the limit and returns every row, and WITH TIES is skipped, unlike
          ' SQL Server, which returns that share of rows plus rows tied with the last.
          If k < t.Count AndAlso t(k).W("PERCENT") Then limit = "" : k += 1
          If k + 1 < t.Count AndAlso t(k).W("WITH") AndAlso t(k + 1).W("TIES") Then k += 2
          t.RemoveRange(j, k - j) : e -= k - j
          If limit <> "" Then t.Insert(e, Raw("LIMIT " & limit))
        End If
        ' the select list
        Dim le = j : d = 0
        While le < e
          If t(le).O("(") Then d += 1
          If t(le).O(")") Then d -= 1
          If d = 0 AndAlso t(le).W("FROM", "INTO", "WHERE", "GROUP", "ORDER", "HAVING") Then Exit While
          le += 1
        End While
        If le < t.Count AndAlso t(le).W("INTO") AndAlso le + 1 < t.Count AndAlso t(le + 1).T.StartsWith("#") Then t.Insert(le + 1, New Tok(TK.Word, "TEMP"))
        Dim names As New List(Of String), items = SplitTop(t, j, le)
        For q = items.Count - 1 To 0 Step -1
          Dim r = items(q)
          If r(1) - r(0) > 2 AndAlso (t(r(0)).K = TK.Word OrElse t(r(0)).K = TK.Ident OrElse t(r(0)).K = TK.Str) AndAlso t(r(0) + 1).O("=") Then
            Dim nm = t(r(0)) : t.RemoveRange(r(0), 2)
            t.Insert(r(1) - 2, New Tok(TK.Word, "AS")) : t.Insert(r(1) - 1, New Tok(TK.Ident, nm.T))
          End If
        Next
        If OutNames Is Nothing AndAlso d = 0 AndAlso TopLevel(t, i) Then
          For Each r In SplitTop(t, j, IndexAfterList(t, j))
            names.Add(ItemName(t, r(0), r(1)))
          Next
          OutNames = names
        End If
      End If
      i += 1
    End While
  End Sub

  Shared Function TopLevel(t As List(Of Tok), i As Integer) As Boolean
    Dim d = 0
    For k = 0 To i - 1
      If t(k).O("(") Then d += 1
      If t(k).O(")") Then d -= 1
    Next
    Return d = 0
  End Function

  Shared Function IndexAfterList(t As List(Of Tok), j As Integer) As Integer
    Dim d = 0
    While j < t.Count
      If t(j).O("(") Then d += 1
      If t(j).O(")") Then d -= 1 : If d < 0 Then Exit While
      If d = 0 AndAlso (t(j).O(";") OrElse t(j).K = TK.Raw OrElse t(j).W("FROM", "INTO", "WHERE", "GROUP", "ORDER", "HAVING", "UNION", "EXCEPT", "INTERSECT")) Then Exit While
      j += 1
    End While
    Return j
  End Function

  ' The result column name of one select-list item: alias, column name, "" for an expression, Nothing for *.
  Shared Function ItemName(t As List(Of Tok), a As Integer, b As Integer) As String
    Dim last = t(b - 1)
    If last.O("*") Then Return Nothing
    If b - a >= 2 AndAlso t(b - 2).W("AS") Then Return last.T
    If last.K = TK.Ident OrElse last.K = TK.Word Then
      Dim plain = True
      For k = a To b - 1
        If Not (t(k).K = TK.Word OrElse t(k).K = TK.Ident OrElse t(k).O(".")) Then plain = False
      Next
      If plain AndAlso (b - a = 1 OrElse t(b - 2).O(".")) Then Return last.T
      If b - a >= 2 AndAlso Not t(b - 2).O(".") AndAlso (t(b - 2).K <> TK.Op OrElse t(b - 2).O(")")) AndAlso Not last.W("END", "NULL") Then Return last.T
    End If
    Return ""
  End Function

  ' CREATE TABLE: types mapped, IDENTITY, storage options dropped; names recorded for spelling.
  Function CreateTable(t As List(Of Tok)) As String
    Dim p = t.FindIndex(Function(x) x.O("(")), q = Match(t, p)
    Dim o As New List(Of Tok) From {New Tok(TK.Word, "CREATE")}
    If t(2).T.StartsWith("#") Then o.Add(New Tok(TK.Word, "TEMP"))
    o.Add(New Tok(TK.Word, "TABLE")) : o.AddRange(Part(t, 2, p)) : o.Add(New Tok(TK.Op, "("))
    Spell(t(p - 1).T)
    Dim first = True
    For Each r In SplitTop(t, p + 1, q)
      If Not first Then o.Add(New Tok(TK.Op, ","))
      first = False
      o.AddRange(ColumnDef(t, r(0), r(1)))
    Next
    o.Add(New Tok(TK.Op, ")"))
    Return Emit(Rw(o))
  End Function

  Function ColumnDef(t As List(Of Tok), a As Integer, b As Integer) As List(Of Tok)
    Dim o As New List(Of Tok), k = a
    If Not t(a).W("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "INDEX") Then
      Spell(t(a).T) : o.Add(t(a))
      Dim pg = "" : k = MapType(t, a + 1, pg) : o.Add(Raw(pg))
    End If
    While k < b
      Dim x = t(k)
      If x.W("IDENTITY") Then
        Dim s = "1", n = "1"
        If k + 1 < b AndAlso t(k + 1).O("(") Then
          Dim c = Match(t, k + 1), ar = SplitTop(t, k + 2, c)
          s = Emit(Part(t, ar(0)(0), ar(0)(1))) : n = Emit(Part(t, ar(1)(0), ar(1)(1))) : k = c
        End If
        o.Add(Raw("GENERATED BY DEFAULT AS IDENTITY (START WITH " & s & " INCREMENT BY " & n & ")"))
      ElseIf x.W("CLUSTERED", "NONCLUSTERED", "ROWGUIDCOL", "SPARSE", "ASC", "DESC") Then
      ElseIf x.W("WITH") AndAlso k + 1 < b AndAlso t(k + 1).O("(") Then
        k = Match(t, k + 1)
      ElseIf x.W("ON", "TEXTIMAGE_ON") AndAlso k + 1 < b AndAlso (t(k + 1).K = TK.Ident OrElse t(k + 1).W("PRIMARY")) Then
        k += 1
      ElseIf x.W("COLLATE") Then
        ' COLLATE and its name are dropped, so no column collation is applied, unlike SQL Server,
        ' which uses the named one.
        k += 1
      ElseIf x.W("NOT") AndAlso k + 2 < b AndAlso t(k + 1).W("FOR") Then
        k += 2
      Else
        o.Add(x)
      End If
      k += 1
    End While
    Return o
  End Function

  Shared Function StripStorage(t As List(Of Tok)) As List(Of Tok)
    Dim o As New List(Of Tok), k = 0
    While k < t.Count
      If t(k).W("CLUSTERED", "NONCLUSTERED") Then
      ElseIf t(k).W("WITH") AndAlso k + 1 < t.Count AndAlso t(k + 1).O("(") Then
        k = Match(t, k + 1)
      ElseIf t(k).W("ON") AndAlso k + 1 < t.Count AndAlso (t(k + 1).W("PRIMARY") OrElse (t(k + 1).K = TK.Ident AndAlso k + 2 = t.Count)) Then
        k += 1
      Else
        o.Add(t(k))
      End If
      k += 1
    End While
    Return o
  End Function

  ' ALTER TABLE t ADD a int, b int -> ALTER TABLE t ADD COLUMN a integer, ADD COLUMN b integer
  Function AlterTable(t As List(Of Tok)) As List(Of Tok)
    Dim k = t.FindIndex(Function(x) x.W("ADD"))
    If k < 0 OrElse t(k + 1).W("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "COLUMN") Then Return t
    Dim o = Part(t, 0, k), first = True
    For Each r In SplitTop(t, k + 1, t.Count)
      If Not first Then o.Add(New Tok(TK.Op, ","))
      first = False
      o.Add(Raw("ADD COLUMN")) : o.AddRange(ColumnDef(t, r(0), r(1)))
    Next
    Return o
  End Function

  Sub Spell(name As String)
    If name <> "" AndAlso Not name.StartsWith("@") Then Spellings(name.ToLowerInvariant()) = name
  End Sub
End Class

' An error reported to the client as a SQL Server error number and message.
Friend Class TdsError
  Inherits Exception
  Public Number As Integer, Cls As Byte
  Sub New(number As Integer, msg As String, Optional cls As Byte = 16)
    MyBase.New(msg)
    Me.Number = number : Me.Cls = cls
  End Sub
End Class
