' Stand-in for the Microsoft ACE OLEDB provider (Excel sheets and CSV files through OleDb), which
' Mono lacks ("OleDb is not implemented"). Compiled into the programs that read sheets when not
' building on Windows: a type in the program's own source wins over the framework's, so no call
' changes. Only the members the programs call. Excel files are read through ExcelDataReader; CSV
' files as the ACE text driver reads them (first row = header, FORMAT=CSVDelimited or
' FMT=Delimited(x) for another separator, CharacterSet).
' Queries: SELECT [TOP n] * FROM [Sheet$ | file] [WHERE RTRIM(LTRIM([col])) <> '' OR/AND ...].
Imports System.Data.Common
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Zrodlo As String
        Friend ReadOnly Wlasciwosci As String

        Public Sub New(ByVal connectionString As String)
            Dim _Parametry As New DbConnectionStringBuilder With {.ConnectionString = connectionString}
            Zrodlo = _Parametry("Data Source").ToString
            Wlasciwosci = If(_Parametry.ContainsKey("Extended Properties"), _Parametry("Extended Properties").ToString, "")
        End Sub

        Friend ReadOnly Property Czy_Tekst As Boolean
            Get
                Return Wlasciwosci.Trim.StartsWith("Text", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        Friend Function Wlasciwosc(ByVal _Nazwa As String, ByVal _Domyslna As String) As String
            Dim _Wynik As Match = Regex.Match(Wlasciwosci, "(?:^|;)\s*" & _Nazwa & "\s*=\s*([^;]*)", RegexOptions.IgnoreCase)
            Return If(_Wynik.Success, _Wynik.Groups(1).Value.Trim, _Domyslna)
        End Function

        ''' <summary>
        ''' Open only checks that the folder (text mode) or the workbook exists and keeps nothing
        ''' open, and a missing path raises DirectoryNotFoundException or FileNotFoundException; the
        ''' real provider opens a connection and reports such errors as OleDbException.
        ''' </summary>
        Public Sub Open()
            If Czy_Tekst AndAlso Not Directory.Exists(Zrodlo) Then Throw New DirectoryNotFoundException("'" & Zrodlo & "' is not a valid path.")
            If Not Czy_Tekst AndAlso Not File.Exists(Zrodlo) Then Throw New FileNotFoundException("Could not find file '" & Zrodlo & "'.", Zrodlo)
        End Sub

        ''' <summary>
        ''' Close does nothing here, since nothing is held; in the framework it closes the provider
        ''' connection.
        ''' </summary>
        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Friend ReadOnly Tekst As String
        Friend ReadOnly Polaczenie As OleDbConnection

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            Tekst = cmdText
            Polaczenie = connection
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly Polecenie As OleDbCommand

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Polecenie = selectCommand
        End Sub

        ''' <summary>
        ''' Reads the sheet or file named in the query into the table and returns the row count.
        ''' </summary>
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            ' Only SELECT [TOP n] * FROM [name] with an optional WHERE of the RTRIM(LTRIM()) form
            ' is understood, and anything else throws InvalidOperationException; the real provider
            ' runs its full SQL dialect and reports syntax errors as OleDbException.
            Dim _Zapytanie As Match = Regex.Match(Polecenie.Tekst, "^\s*SELECT\s+(?:TOP\s+(\d+)\s+)?\*\s+FROM\s+\[((?:[^\]]|\]\])+)\]\s*(?:WHERE\s+(.+?))?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not _Zapytanie.Success Then Throw New InvalidOperationException("Syntax error in query: " & Polecenie.Tekst)
            Dim _Obiekt As String = _Zapytanie.Groups(2).Value.Replace("]]", "]")
            Dim _Wiersze As List(Of Object()) = If(Polecenie.Polaczenie.Czy_Tekst, Czytaj_CSV(_Obiekt), Czytaj_Arkusz(_Obiekt))
            Dim _Hdr As Boolean = Polecenie.Polaczenie.Wlasciwosc("HDR", "Yes").Equals("Yes", StringComparison.OrdinalIgnoreCase)
            Dim _Kolumny As Integer = If(_Wiersze.Count = 0, 0, _Wiersze.Max(Function(w) w.Length))
            Dim _Nazwy As New List(Of String)
            For _I As Integer = 0 To _Kolumny - 1
                Dim _Nazwa As String = If(_Hdr AndAlso _I < _Wiersze(0).Length, If(_Wiersze(0)(_I), "").ToString.Trim, "")
                If _Nazwa = "" OrElse _Nazwy.Contains(_Nazwa) Then _Nazwa = "F" & (_I + 1)
                _Nazwy.Add(_Nazwa)
            Next
            If _Hdr AndAlso _Wiersze.Count > 0 Then _Wiersze.RemoveAt(0)
            _Wiersze.RemoveAll(Function(w) w.All(Function(v) v Is Nothing OrElse TypeOf v Is String AndAlso CStr(v) = ""))
            For _I As Integer = 0 To _Kolumny - 1
                Dim _Nr As Integer = _I
                ' As the driver does, the column type is guessed from the first rows that hold a value.
                Dim _Pierwsza As Object = _Wiersze.Take(8).Select(Function(w) If(_Nr < w.Length, w(_Nr), Nothing)).FirstOrDefault(Function(v) v IsNot Nothing)
                If Not dataTable.Columns.Contains(_Nazwy(_I)) Then dataTable.Columns.Add(_Nazwy(_I), If(_Pierwsza Is Nothing, GetType(String), _Pierwsza.GetType))
            Next
            Dim _Warunek As String = _Zapytanie.Groups(3).Value
            Dim _Limit As Integer = If(_Zapytanie.Groups(1).Success, CInt(_Zapytanie.Groups(1).Value), Integer.MaxValue)
            Dim _Licznik As Integer = 0
            For Each _Wiersz As Object() In _Wiersze
                If _Licznik >= _Limit Then Exit For
                If _Warunek <> "" AndAlso Not Spelnia(_Warunek, _Nazwy, _Wiersz) Then Continue For
                Dim _Nowy As DataRow = dataTable.NewRow
                For _I As Integer = 0 To Math.Min(_Kolumny, _Wiersz.Length) - 1
                    If _Wiersz(_I) Is Nothing Then Continue For
                    Try
                        _Nowy(_Nazwy(_I)) = Convert.ChangeType(_Wiersz(_I), dataTable.Columns(_Nazwy(_I)).DataType)
                    Catch ex As Exception
                        ' A value that does not fit the column's type reads as NULL, as with the driver.
                    End Try
                Next
                dataTable.Rows.Add(_Nowy)
                _Licznik += 1
            Next
            Return _Licznik
        End Function

        ''' <summary>
        ''' The WHERE forms the programs send: RTRIM(LTRIM([col])) &lt;&gt; '' joined by OR and AND.
        ''' </summary>
        Private Shared Function Spelnia(ByVal _Warunek As String, ByVal _Nazwy As List(Of String), ByVal _Wiersz As Object()) As Boolean
            Return Regex.Split(_Warunek, "\s+OR\s+", RegexOptions.IgnoreCase).Any(
                Function(_Lub) Regex.Split(_Lub, "\s+AND\s+", RegexOptions.IgnoreCase).All(
                    Function(_I)
                        Dim _Warunek_Kolumny As Match = Regex.Match(_I, "^\s*\(?\s*RTRIM\s*\(\s*LTRIM\s*\(\s*\[((?:[^\]]|\]\])+)\]\s*\)\s*\)\s*<>\s*''\s*\)?\s*$", RegexOptions.IgnoreCase)
                        If Not _Warunek_Kolumny.Success Then Throw New InvalidOperationException("Syntax error in WHERE clause: " & _I)
                        Dim _Nr As Integer = _Nazwy.IndexOf(_Warunek_Kolumny.Groups(1).Value.Replace("]]", "]"))
                        If _Nr < 0 Then Throw New InvalidOperationException("No value given for one or more required parameters.")
                        Return _Nr < _Wiersz.Length AndAlso _Wiersz(_Nr) IsNot Nothing AndAlso _Wiersz(_Nr).ToString.Trim <> ""
                    End Function))
        End Function

        Private Function Czytaj_Arkusz(ByVal _Arkusz As String) As List(Of Object())
            Using _Plik As FileStream = File.Open(Polecenie.Polaczenie.Zrodlo, FileMode.Open, FileAccess.Read, FileShare.ReadWrite),
                  _Czytnik As ExcelDataReader.IExcelDataReader = ExcelDataReader.ExcelReaderFactory.CreateReader(_Plik)
                Do
                    If _Czytnik.Name & "$" = _Arkusz Then
                        Dim _Wiersze As New List(Of Object())
                        While _Czytnik.Read()
                            Dim _Wartosci(_Czytnik.FieldCount - 1) As Object
                            For _I As Integer = 0 To _Czytnik.FieldCount - 1
                                _Wartosci(_I) = _Czytnik.GetValue(_I)
                            Next
                            _Wiersze.Add(_Wartosci)
                        End While
                        Return _Wiersze
                    End If
                Loop While _Czytnik.NextResult()
            End Using
            ' A sheet that is not in the workbook gives InvalidOperationException here, where the
            ' provider raises OleDbException.
            Throw New InvalidOperationException("The object '" & _Arkusz & "' was not found in '" & Polecenie.Polaczenie.Zrodlo & "'.")
        End Function

        Private Function Czytaj_CSV(ByVal _Nazwa_Pliku As String) As List(Of Object())
            Dim _Kodowanie As Encoding = Encoding.GetEncoding(CInt(Polecenie.Polaczenie.Wlasciwosc("CharacterSet", "1250")))
            Dim _Tekst As String = File.ReadAllText(Path.Combine(Polecenie.Polaczenie.Zrodlo, _Nazwa_Pliku), _Kodowanie)
            Dim _Znak_Podzialu As Match = Regex.Match(Polecenie.Polaczenie.Wlasciwosci, "FMT\s*=\s*Delimited\((.)\)", RegexOptions.IgnoreCase)
            Dim _Separator As Char = If(_Znak_Podzialu.Success, _Znak_Podzialu.Groups(1).Value(0), ","c)
            Dim _Wiersze As New List(Of Object())
            Dim _Wiersz As New List(Of Object)
            Dim _Pole As New StringBuilder
            Dim _Cudzyslow As Boolean = False
            Dim _I As Integer = 0
            While _I < _Tekst.Length
                Dim _Znak As Char = _Tekst(_I)
                If _Cudzyslow Then
                    If _Znak = """"c AndAlso _I + 1 < _Tekst.Length AndAlso _Tekst(_I + 1) = """"c Then
                        _Pole.Append(""""c)
                        _I += 1
                    ElseIf _Znak = """"c Then
                        _Cudzyslow = False
                    Else
                        _Pole.Append(_Znak)
                    End If
                ElseIf _Znak = """"c Then
                    _Cudzyslow = True
                ElseIf _Znak = _Separator OrElse _Znak = vbLf OrElse _Znak = vbCr Then
                    _Wiersz.Add(If(_Pole.Length = 0, Nothing, _Pole.ToString))
                    _Pole.Clear()
                    If _Znak <> _Separator Then
                        If _Znak = vbCr AndAlso _I + 1 < _Tekst.Length AndAlso _Tekst(_I + 1) = vbLf Then _I += 1
                        _Wiersze.Add(_Wiersz.ToArray)
                        _Wiersz.Clear()
                    End If
                Else
                    _Pole.Append(_Znak)
                End If
                _I += 1
            End While
            If _Pole.Length > 0 OrElse _Wiersz.Count > 0 Then
                _Wiersz.Add(If(_Pole.Length = 0, Nothing, _Pole.ToString))
                _Wiersze.Add(_Wiersz.ToArray)
            End If
            Return _Wiersze
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
