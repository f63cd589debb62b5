''' <summary>
''' Licencja programu. Tu żadnej licencji nie da się sprawdzić, więc program działa jako DEMO z
''' ograniczeniami wersji demonstracyjnej, które ma w swoim kodzie.
''' </summary>
Public Module Module_JK_Licencja

    Public _Czy_Wersja_Demo As Boolean = True
    Public _Licencja_Wersja As String = "DEMO"
    Public _Licencja_WersjaNr As Integer = 0
    ''' <summary>
    ''' Nazwa właściciela licencji; pusta bez licencji.
    ''' </summary>
    Public _Licencja_Text As String = ""
    Public _Licencja_NIP As String = ""

    ''' <summary>
    ''' Sprawdza licencję ponownie. Bez licencji do sprawdzenia odpowiedź zawsze brzmi: DEMO.
    ''' </summary>
    Public Function JK_Czy_Demo() As Boolean
        _Czy_Wersja_Demo = True
        _Licencja_Wersja = "DEMO"
        _Licencja_WersjaNr = 0
        _Licencja_Text = ""
        _Licencja_NIP = ""
        Return _Czy_Wersja_Demo
    End Function

    ''' <summary>
    ''' Czy funkcja biblioteki działa w wersji demo.
    ''' </summary>
    Public Function JK_Czy_Demo_DLL(ByVal _Funkcja As String) As Boolean
        Return _Czy_Wersja_Demo
    End Function

    ''' <summary>
    ''' Czy baza danych _Baza działa bez licencji (True). Tu dla każdej bazy True.
    ''' </summary>
    Public Function Sprawdz_Licencje_Bazy(ByVal _Baza As String, ByVal _Czy_Ustawic As Boolean) As Boolean
        Return True
    End Function

End Module
