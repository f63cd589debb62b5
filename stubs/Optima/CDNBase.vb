' Stand-in for Optima's COM API (CDNBase interop) for this project's runs and tests: the
' application, its login and the session through which the callers create business objects. There
' is no COM here; the session reads and writes the same SQL Server database as the program, through
' SqlClient, so the callers' own queries that follow find what Save wrote.
' Setting (environment):
'   CDN_OPT_SQL  SqlClient connection string without a database; company "Firma" is the database
'                CDN_Firma on that server. Default: the SQL Server stand-in on this machine,
'                "Data Source=127.0.0.1,1433;User ID=sa;Password=".
' What it does:
'   Login checks the operator in CDN.Operatorzy (Ope_Kod, Ope_Haslo) and refuses an unknown one or a
'   wrong password with an exception. Module flags and the HASP server are accepted as given (no
'   module licensing here, so HASPErrorDesc stays "").
'   CreateObject creates the class whose ProgId (or full name) is given.
'   Save writes, in one transaction, the deletions asked for by DokumentyHaMag.Delete and the new or
'   changed documents of the session (see CDNHlmn.vb); after a failure nothing is written.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Namespace CDNBase

    Public Class Application

        Public Property HASPServerCommandLine As String = ""

        Public ReadOnly Property HASPErrorDesc As String = ""

        Public Function Login(ByVal _Operator As String, ByVal _Haslo As String, ByVal _Firma As String) As ILogin
            Dim _Serwer As String = Environment.GetEnvironmentVariable("CDN_OPT_SQL")
            If String.IsNullOrEmpty(_Serwer) Then _Serwer = "Data Source=127.0.0.1,1433;User ID=sa;Password="
            Dim _Polaczenie As String = New SqlConnectionStringBuilder(_Serwer) With {.InitialCatalog = "CDN_" & _Firma}.ConnectionString
            Using _P As New Polecenia(_Polaczenie, False)
                Dim _Ope As DataTable = _P.Tabela("SELECT Ope_OpeID, Ope_Haslo FROM CDN.Operatorzy WHERE Ope_Kod = @p0", _Operator)
                If _Ope.Rows.Count = 0 Then Throw New COMException("Operator " & _Operator & " nie istnieje w firmie " & _Firma & ".")
                If (_Ope.Rows(0)("Ope_Haslo") & "") <> (_Haslo & "") Then Throw New COMException("Nieprawidłowe hasło operatora " & _Operator & ".")
                Return New Logowanie With {.Polaczenie = _Polaczenie, .OperatorID = _Ope.Rows(0)("Ope_OpeID")}
            End Using
        End Function

        ''' <summary>
        ''' Login with the required modules, flags in this order; they are accepted as given.
        ''' </summary>
        Public Function Login(ByVal _Operator As String, ByVal _Haslo As String, ByVal _Firma As String, ByVal _PR As Boolean, ByVal _PN As Boolean,
                              ByVal _PN2 As Boolean, ByVal _ZK As Boolean, ByVal _FA As Boolean, ByVal _MG As Boolean, ByVal _PK As Boolean, ByVal _PO As Boolean,
                              ByVal _CR As Boolean, ByVal _AN As Boolean, ByVal _PAK As Boolean, ByVal _BIU As Boolean, ByVal _SRW As Boolean, ByVal _OBD As Boolean,
                              ByVal _KB As Boolean, ByVal _KB2 As Boolean, ByVal _MG2 As Boolean, ByVal _CRM As Boolean) As ILogin
            Return Login(_Operator, _Haslo, _Firma)
        End Function

        ''' <summary>
        ''' Releases the application; nothing is held here.
        ''' </summary>
        Public Sub UnlockApp()
        End Sub

    End Class

    Public Interface ILogin
        Function CreateSession() As AdoSession
    End Interface

    Friend Class Logowanie
        Implements ILogin

        Friend Polaczenie As String, OperatorID As Integer

        Public Function CreateSession() As AdoSession Implements ILogin.CreateSession
            Return New AdoSession(Polaczenie, OperatorID)
        End Function

    End Class

    ''' <summary>
    ''' What CreateObject gives the session to.
    ''' </summary>
    Friend Interface IObiektSesji
        Property Sesja As AdoSession
    End Interface

    Public Class AdoSession

        Friend ReadOnly Polaczenie As String, OperatorID As Integer
        ''' <summary>
        ''' Documents created or read in this session; Save writes the new and changed ones.
        ''' </summary>
        Friend ReadOnly Dokumenty As New List(Of CDNHlmn.DokumentHaMagClass)
        Friend ReadOnly Do_Usuniecia As New List(Of Integer)

        Friend Sub New(ByVal _Polaczenie As String, ByVal _OperatorID As Integer)
            Polaczenie = _Polaczenie
            OperatorID = _OperatorID
        End Sub

        Public ReadOnly Property Connection As ADODB.Connection
            Get
                Return New ADODB.Connection With {.Polaczenie = Polaczenie}
            End Get
        End Property

        Public Function CreateObject(ByVal _Nazwa As String, Optional ByVal _Parametr As Object = Nothing) As Object
            Dim _Typ As Type = GetType(AdoSession).Assembly.GetExportedTypes.FirstOrDefault(
                Function(t) String.Equals(t.FullName, _Nazwa, StringComparison.OrdinalIgnoreCase) OrElse
                            t.GetCustomAttributes(GetType(ProgIdAttribute), False).Cast(Of ProgIdAttribute).Any(Function(a) String.Equals(a.Value, _Nazwa, StringComparison.OrdinalIgnoreCase)))
            If _Typ Is Nothing Then Throw New COMException("Nie można utworzyć obiektu " & _Nazwa & ".")
            Dim _Obiekt As Object = Activator.CreateInstance(_Typ)
            If TypeOf _Obiekt Is IObiektSesji Then CType(_Obiekt, IObiektSesji).Sesja = Me
            Return _Obiekt
        End Function

        Public Sub Save()
            Dim _Nowe As List(Of CDNHlmn.DokumentHaMagClass) = Dokumenty.Where(Function(d) d.ID = 0).ToList
            Try
                Using _P As New Polecenia(Polaczenie, True)
                    For Each _ID As Integer In Do_Usuniecia
                        CDNHlmn.DokumentHaMagClass.Usun(_P, _ID)
                    Next
                    For Each _Dokument As CDNHlmn.DokumentHaMagClass In Dokumenty
                        _Dokument.Zapisz(_P)
                    Next
                    _P.Zatwierdz()
                End Using
            Catch
                For Each _Dokument As CDNHlmn.DokumentHaMagClass In _Nowe
                    _Dokument.Wycofaj()
                Next
                Throw
            End Try
            Do_Usuniecia.Clear()
            For Each _Dokument As CDNHlmn.DokumentHaMagClass In Dokumenty
                _Dokument.Zapisany()
            Next
        End Sub

        Friend Function Tabela(ByVal _SQL As String, ByVal ParamArray _Parametry As Object()) As DataTable
            Using _P As New Polecenia(Polaczenie, False)
                Return _P.Tabela(_SQL, _Parametry)
            End Using
        End Function

        ''' <summary>
        ''' The first row of _Tabela matching the caller's filter.
        ''' </summary>
        Friend Function Wiersz(ByVal _Tabela As String, ByVal _Filtr As String) As DataRow
            Dim _Wynik As DataTable = Tabela("SELECT * FROM " & _Tabela & " WHERE " & _Filtr)
            If _Wynik.Rows.Count = 0 Then Throw New COMException("Nie znaleziono obiektu " & _Tabela & " (" & _Filtr & ").")
            Return _Wynik.Rows(0)
        End Function

    End Class

    ''' <summary>
    ''' A collection of the API's objects: lines of a document, deliveries of a line.
    ''' </summary>
    Public Class ClientCollectionClass
        Implements IEnumerable

        Friend ReadOnly Lista As New ArrayList
        Private ReadOnly Nowy As Func(Of Object)

        Friend Sub New(ByVal _Nowy As Func(Of Object))
            Nowy = _Nowy
        End Sub

        Public Function AddNew() As Object
            Dim _Obiekt As Object = Nowy()
            Lista.Add(_Obiekt)
            Return _Obiekt
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property

        ''' <summary>
        ''' Counted from 0.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal _Indeks As Integer) As Object
            Get
                Return Lista(_Indeks)
            End Get
        End Property

        Public Sub Delete(ByVal _Indeks As Integer)
            Lista.RemoveAt(_Indeks)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Lista.GetEnumerator
        End Function

    End Class

    ''' <summary>
    ''' SQL with parameters @p0, @p1, ... on one connection, in a transaction when asked.
    ''' </summary>
    Friend Class Polecenia
        Implements IDisposable

        Private ReadOnly Polaczenie As SqlConnection, Transakcja As SqlTransaction

        Friend Sub New(ByVal _Polaczenie As String, ByVal _W_Transakcji As Boolean)
            Polaczenie = New SqlConnection(_Polaczenie)
            Polaczenie.Open()
            If _W_Transakcji Then Transakcja = Polaczenie.BeginTransaction
        End Sub

        Private Function Polecenie(ByVal _SQL As String, ByVal _Parametry As Object()) As SqlCommand
            Dim _Polecenie As New SqlCommand(_SQL, Polaczenie, Transakcja)
            For _I As Integer = 0 To _Parametry.Length - 1
                _Polecenie.Parameters.AddWithValue("@p" & _I, If(_Parametry(_I), DBNull.Value))
            Next
            Return _Polecenie
        End Function

        Friend Function Tabela(ByVal _SQL As String, ByVal ParamArray _Parametry As Object()) As DataTable
            Dim _Wynik As New DataTable
            Using _Adapter As New SqlDataAdapter(Polecenie(_SQL, _Parametry))
                _Adapter.Fill(_Wynik)
            End Using
            Return _Wynik
        End Function

        ''' <summary>
        ''' INSERT ... and the identity it gave.
        ''' </summary>
        Friend Function Dodaj(ByVal _SQL As String, ByVal ParamArray _Parametry As Object()) As Integer
            Using _Polecenie As SqlCommand = Polecenie(_SQL & "; SELECT SCOPE_IDENTITY()", _Parametry)
                Return CInt(_Polecenie.ExecuteScalar)
            End Using
        End Function

        Friend Function Wykonaj(ByVal _SQL As String, ByVal ParamArray _Parametry As Object()) As Integer
            Using _Polecenie As SqlCommand = Polecenie(_SQL, _Parametry)
                Return _Polecenie.ExecuteNonQuery
            End Using
        End Function

        Friend Sub Zatwierdz()
            Transakcja.Commit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Transakcja IsNot Nothing Then Transakcja.Dispose()
            Polaczenie.Dispose()
        End Sub

    End Class

End Namespace
