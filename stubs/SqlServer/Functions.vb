' Stand-in for Microsoft SQL Server for this project's tests and runs: turns CREATE FUNCTION texts
' (inline table functions, scalar functions, multi-statement table functions with cursors) into
' PostgreSQL functions (LANGUAGE sql for inline ones, PL/pgSQL for the others).
Imports System.Text

''' <summary>
''' Compile reads the header into a parameter list and the Types map. It then either makes an inline
''' body a LANGUAGE sql function, typed by passing Describe a copy of the body where each variable
''' is a typed NULL, or walks the other bodies with Pl. Pl gathers declarations and cursors into
''' Decl and turns an INSERT into the returned table variable into RETURN QUERY. Spellings collects
''' the written casing of names.
''' </summary>
Friend Class FuncCompiler
  ReadOnly Describe As Func(Of String, List(Of String()))
  Public Spellings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
  ReadOnly Types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)      ' @variable -> PostgreSQL type
  ReadOnly Cursors As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
  ReadOnly Decl As New StringBuilder
  Dim RetCols As List(Of String()), TableVar As String, IsScalar As Boolean, Tr As TSql

  Sub New(describe As Func(Of String, List(Of String())))
    Me.Describe = describe
  End Sub

  Sub Spell(name As String)
    If Not String.IsNullOrEmpty(name) Then Spellings(name.ToLowerInvariant()) = name
  End Sub

  Function Q(name As String) As String
    Return TSql.QuoteId(name)
  End Function

  ' Returns the PostgreSQL statements that create the function.
  Function Compile(t As List(Of Tok)) As List(Of String)
    Dim isAlter = t(0).W("ALTER") OrElse t(1).W("OR"), k = If(t(1).W("OR"), 4, 2)
    If Not t(k - 1).W("FUNCTION", "FUNC") Then Throw New TdsError(2812, "Only functions can be created by this stand-in (no procedures or triggers).")
    Dim schema = "dbo", name = t(k).T : k += 1
    If t(k).O(".") Then schema = name : name = t(k + 1).T : k += 2
    Spell(name)
    Dim pgName = Q(schema) & "." & Q(name), ps As New List(Of String)
    Tr = New TSql(Function(v) Q(v))
    If t(k).O("(") Then
      Dim c = TSql.Match(t, k)
      For Each r In TSql.SplitTop(t, k + 1, c)
        Dim j = r(0) + 1, pg = ""
        If t(j).W("AS") Then j += 1
        j = TSql.MapType(t, j, pg)
        Types(t(r(0)).T) = pg
        Dim s = Q(t(r(0)).T) & " " & pg
        If j < r(1) AndAlso t(j).O("=") Then s &= " DEFAULT " & TSql.Emit(Tr.Rw(t, j + 1, If(t(r(1) - 1).W("READONLY"), r(1) - 1, r(1))))
        ps.Add(s)
      Next
      k = c + 1
    End If
    If Not t(k).W("RETURNS") Then Throw New TdsError(102, "Incorrect syntax in CREATE FUNCTION: RETURNS expected.")
    k += 1
    Dim ret = "", inline = False
    If t(k).W("TABLE") Then
      inline = True : k += 1
    ElseIf t(k).K = TK.Var Then
      TableVar = t(k).T : k += 2
      Dim c = TSql.Match(t, k) : RetCols = New List(Of String())
      For Each r In TSql.SplitTop(t, k + 1, c)
        ' Constraints and indexes on the returned table are dropped, so duplicate or failing rows
        ' are still returned here, whereas SQL Server enforces PRIMARY KEY, UNIQUE and CHECK on a
        ' table variable.
        If t(r(0)).W("PRIMARY", "UNIQUE", "CONSTRAINT", "CHECK", "INDEX") Then Continue For
        Dim pg = "" : TSql.MapType(t, r(0) + 1, pg)
        RetCols.Add({t(r(0)).T, pg}) : Spell(t(r(0)).T)
      Next
      k = c + 1
      ret = "TABLE (" & String.Join(", ", RetCols.Select(Function(x) Q(x(0)) & " " & x(1))) & ")"
    Else
      IsScalar = True : k = TSql.MapType(t, k, ret)
    End If
    While k < t.Count AndAlso Not t(k).W("AS", "BEGIN", "RETURN") : k += 1 : End While   ' WITH ENCRYPTION, SCHEMABINDING, ...
    If k < t.Count AndAlso t(k).W("AS") Then k += 1
    Dim e = t.Count
    While e > k AndAlso t(e - 1).O(";") : e -= 1 : End While
    Dim result As New List(Of String)
    ' ALTER is done as a drop and a new create, so rights granted on the old function are lost,
    ' whereas SQL Server's ALTER FUNCTION keeps them.
    If isAlter Then result.Add("DROP FUNCTION IF EXISTS " & pgName)
    Dim head = "CREATE FUNCTION " & pgName & "(" & String.Join(", ", ps) & ") RETURNS "
    If inline Then
      If t(k).W("RETURN") Then k += 1
      If t(k).O("(") AndAlso TSql.Match(t, k) = e - 1 Then k += 1 : e -= 1
      Dim body = TSql.Part(t, k, e), sql = Tr.Sql(body)
      If Tr.OutNames IsNot Nothing Then
        For Each nm In Tr.OutNames : Spell(nm) : Next
      End If
      Dim probe = New TSql(Function(v)
                  If Not Types.ContainsKey(v) Then Throw New TdsError(137, "Must declare the scalar variable """ & v & """.")
                  Return "CAST(NULL AS " & Types(v) & ")"
                End Function).Sql(body)
      Dim cols = Describe(probe).Select(Function(x) Q(x(0)) & " " & x(1))
      result.Add(head & "TABLE (" & String.Join(", ", cols) & ") LANGUAGE sql STABLE AS $tds$ " & sql & " $tds$")
    Else
      Dim body As New StringBuilder
      For Each s In TSql.Parse(TSql.Part(t, k, e)) : Pl(s, body) : Next
      result.Add(head & ret & " LANGUAGE plpgsql AS $tds$" & vbLf & "#variable_conflict use_column" & vbLf &
           "DECLARE ""@@fetch_status"" integer := -1; " & Decl.ToString() & vbLf & "BEGIN " & body.ToString() & vbLf & "END $tds$")
    End If
    Return result
  End Function

  ' One T-SQL statement of a function body as PL/pgSQL.
  Sub Pl(s As Stmt, sb As StringBuilder)
    Select Case s.Kind
      Case "BLOCK"
        For Each k In s.Kids : Pl(k, sb) : Next
      Case "IF"
        sb.Append("IF " & Tr.Expr(s.Cond) & " THEN ") : Pl(s.Kids(0), sb)
        If s.Kids.Count > 1 Then sb.Append(" ELSE ") : Pl(s.Kids(1), sb)
        sb.Append(" END IF;" & vbLf)
      Case "WHILE"
        sb.Append("WHILE " & Tr.Expr(s.Cond) & " LOOP ") : Pl(s.Kids(0), sb) : sb.Append(" END LOOP;" & vbLf)
      Case "DECLARE"
        For Each d In TSql.Decls(s.Toks)
          Decl.Append(Q(d.Item1) & " " & d.Item2 & "; ") : Types(d.Item1) = d.Item2
          If d.Item3 IsNot Nothing Then sb.Append(Q(d.Item1) & " := " & Tr.Expr(d.Item3) & ";" & vbLf)
        Next
      Case "CURSOR"
        Decl.Append(Q(s.Name) & " refcursor; ") : Cursors(s.Name) = Tr.Sql(s.Toks)
      Case "OPEN"
        If Not Cursors.ContainsKey(s.Name) Then Throw New TdsError(16916, "A cursor with the name '" & s.Name & "' does not exist.")
        sb.Append("OPEN " & Q(s.Name) & " FOR " & Cursors(s.Name) & ";" & vbLf)
      Case "FETCH"
        sb.Append("FETCH NEXT FROM " & Q(s.Name) & If(s.Names.Count > 0, " INTO " & String.Join(", ", s.Names.Select(AddressOf Q)), "") &
             "; ""@@fetch_status"" := CASE WHEN FOUND THEN 0 ELSE -1 END;" & vbLf)
      Case "CLOSE"
        sb.Append("CLOSE " & Q(s.Name) & ";" & vbLf)
      Case "DEALLOCATE", "SETOPT", "PRINT"
      Case "SET"
        Dim v = s.Toks(1).T, op = s.Toks(2).T, e = Tr.Expr(TSql.Part(s.Toks, 3, s.Toks.Count))
        sb.Append(Q(v) & " := " & If(op = "=", e, Q(v) & " " & op.Substring(0, 1) & " (" & e & ")") & ";" & vbLf)
      Case "RETURN"
        sb.Append(If(IsScalar, "RETURN " & Tr.Expr(s.Toks) & ";", "RETURN;") & vbLf)
      Case "BREAK" : sb.Append("EXIT;" & vbLf)
      Case "CONTINUE" : sb.Append("CONTINUE;" & vbLf)
      Case "SQL" : Sql(s.Toks, sb)
      Case Else : Throw New TdsError(16916, s.Kind & " is not supported inside functions by this stand-in.")
    End Select
  End Sub

  Sub Sql(t As List(Of Tok), sb As StringBuilder)
    Dim j = 1
    If t(0).W("INSERT") Then
      If t(j).W("INTO") Then j += 1
      If t(j).K = TK.Var Then
        If RetCols Is Nothing OrElse Not t(j).T.Equals(TableVar, StringComparison.OrdinalIgnoreCase) Then Throw New TdsError(1087, "Must declare the table variable """ & t(j).T & """.")
        j += 1
        Dim cols = RetCols.Select(Function(x) x(0)).ToList()
        If t(j).O("(") AndAlso Not t(j + 1).W("SELECT") Then
          Dim c = TSql.Match(t, j)
          cols = TSql.SplitTop(t, j + 1, c).Select(Function(r) t(r(0)).T).ToList() : j = c + 1
        End If
        Dim src = TSql.Part(t, j, t.Count), srcSql = If(src(0).W("VALUES"), Tr.Expr(src), Tr.Sql(src))
        Dim list = RetCols.Select(Function(rc)
                       Dim ix = cols.FindIndex(Function(x) x.Equals(rc(0), StringComparison.OrdinalIgnoreCase))
                       Return "CAST(" & If(ix >= 0, "q.c" & (ix + 1), "NULL") & " AS " & rc(1) & ")"
                     End Function)
        sb.Append("RETURN QUERY SELECT " & String.Join(", ", list) & " FROM (" & srcSql & ") AS q(" &
             String.Join(", ", Enumerable.Range(1, cols.Count).Select(Function(n) "c" & n)) & ");" & vbLf)
        Return
      End If
    End If
    If t(0).W("SELECT") AndAlso t.Count > 2 AndAlso t(1).K = TK.Var AndAlso t(2).K = TK.Op AndAlso t(2).T.EndsWith("=") Then
      Dim le = TSql.IndexAfterList(t, 1), sel As New List(Of Tok) From {t(0)}, vars As New List(Of String)
      For Each r In TSql.SplitTop(t, 1, le)
        If sel.Count > 1 Then sel.Add(New Tok(TK.Op, ","))
        Dim op = t(r(0) + 1).T
        If op <> "=" Then sel.AddRange({t(r(0)), New Tok(TK.Op, op.Substring(0, 1)), New Tok(TK.Op, "(")})
        sel.AddRange(TSql.Part(t, r(0) + 2, r(1)))
        If op <> "=" Then sel.Add(New Tok(TK.Op, ")"))
        vars.Add(Q(t(r(0)).T))
      Next
      sel.Add(New Tok(TK.Raw, "INTO " & String.Join(", ", vars)))
      sel.AddRange(TSql.Part(t, le, t.Count))
      sb.Append(Tr.Sql(sel) & ";" & vbLf)
      Return
    End If
    sb.Append(Tr.Sql(t) & ";" & vbLf)
  End Sub
End Class
