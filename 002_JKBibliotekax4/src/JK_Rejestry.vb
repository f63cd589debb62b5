Imports Microsoft.Win32

''' <summary>
''' Ustawienia programu w rejestrze: HKEY_CURRENT_USER\Software\JK\(nazwa programu), a wspólne
''' dla wszystkich programów w HKEY_CURRENT_USER\Software\JK.
''' </summary>
Public Module JK_Rejestry

    Private Function Klucz(ByVal _Wspolny As Boolean) As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("Software\JK" & IIf(_Wspolny, "", "\" & My.Application.Info.AssemblyName))
    End Function

    ''' <summary>
    ''' Zapisuje wartość jako tekst.
    ''' </summary>
    Public Sub Rejestr_Zapisz(ByVal _Nazwa As String, ByVal _Wartosc As Object, ByVal _Wspolny As Boolean)
        Using _Klucz As RegistryKey = Klucz(_Wspolny)
            _Klucz.SetValue(_Nazwa, (_Wartosc & "").ToString)
        End Using
    End Sub

    ''' <summary>
    ''' Odczytuje wartość. Brakujący klucz daje wartość domyślną z DGV_Par_Dodatkowe, a gdy jej tam
    ''' nie ma, pusty tekst.
    ''' </summary>
    Public Function Rejestr_Odczytaj(ByVal _Nazwa As String, ByVal _Wspolny As Boolean) As String
        Using _Klucz As RegistryKey = Klucz(_Wspolny)
            Dim _Wartosc As Object = _Klucz.GetValue(_Nazwa)
            If _Wartosc IsNot Nothing Then Return _Wartosc.ToString
        End Using
        For Each _Parametr As String() In DGV_Par_Dodatkowe
            If _Parametr(0) = _Nazwa Then Return _Parametr(1)
        Next
        Return ""
    End Function

    Public Function Rejestr_Czy_jest(ByVal _Nazwa As String, ByVal _Wspolny As Boolean) As Boolean
        Using _Klucz As RegistryKey = Klucz(_Wspolny)
            Return _Klucz.GetValue(_Nazwa) IsNot Nothing
        End Using
    End Function

    ''' <summary>
    ''' Katalog programu Optima (ustawienie "Sciezka_Optima"); domyślnie katalog tego programu.
    ''' </summary>
    Public Function Rejestr_Odczytaj_Sciezka_Optima() As String
        Dim _Sciezka As String = Rejestr_Odczytaj("Sciezka_Optima", False).Trim
        Return IIf(_Sciezka = "", My.Application.Info.DirectoryPath, _Sciezka)
    End Function

End Module
