Imports MySqlConnector

''' <summary>
''' Zapytania do bazy MySQL (sklep internetowy). Każde wywołanie łączy się z podaną bazą.
''' </summary>
Public Module Module_MySQL

    Private Function Polaczenie(ByVal _Serwer As String, ByVal _Uzytkownik As String, ByVal _Haslo As String, ByVal _Baza As String) As MySqlConnection
        Return New MySqlConnection(New MySqlConnectionStringBuilder With {.Server = _Serwer, .UserID = _Uzytkownik, .Password = _Haslo, .Database = _Baza, .CharacterSet = "utf8mb4"}.ConnectionString)
    End Function

    ''' <summary>
    ''' SELECT _Kolumny FROM _Tabela [WHERE _Warunek] [ORDER BY _Sortuj]; _Sortuj może kończyć się
    ''' klauzulą LIMIT. Błąd daje pustą tabelę i trafia tam, gdzie wskazują ustawienia błędów.
    ''' </summary>
    Public Function Tabela_Select_MySQL(ByVal _Kolumny As String, ByVal _Tabela As String, ByVal _Warunek As String, ByVal _Sortuj As String,
                                        ByVal _Serwer As String, ByVal _Uzytkownik As String, ByVal _Haslo As String, ByVal _Baza As String) As DataTable
        Dim _Wynik As New DataTable
        Dim _SQL As String = "SELECT " & _Kolumny & " FROM " & _Tabela & IIf(_Warunek.Trim <> "", " WHERE " & _Warunek, "") & IIf(_Sortuj.Trim <> "", " ORDER BY " & _Sortuj, "")
        _Bledy_Ostatni_Komunikat = ""
        Try
            Using _Polaczenie As MySqlConnection = Polaczenie(_Serwer, _Uzytkownik, _Haslo, _Baza), _Adapter As New MySqlDataAdapter(_SQL, _Polaczenie)
                _Adapter.Fill(_Wynik)
            End Using
        Catch ex As Exception
            JK_Blad(ex.Message & vbNewLine & _SQL)
        End Try
        Return _Wynik
    End Function

    ''' <summary>
    ''' Wykonuje polecenie w bazie MySQL; zwraca True, gdy się udało.
    ''' </summary>
    Public Function Tabela_WykonajPolecenie_MySQL(ByVal _SQL As String, ByVal _Serwer As String, ByVal _Uzytkownik As String, ByVal _Haslo As String, ByVal _Baza As String) As Boolean
        _Bledy_Ostatni_Komunikat = ""
        Try
            Using _Polaczenie As MySqlConnection = Polaczenie(_Serwer, _Uzytkownik, _Haslo, _Baza), _Polecenie As New MySqlCommand(_SQL, _Polaczenie)
                _Polaczenie.Open()
                _Polecenie.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            JK_Blad(ex.Message & vbNewLine & _SQL)
            Return False
        End Try
    End Function

End Module
