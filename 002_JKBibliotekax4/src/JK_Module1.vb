''' <summary>
''' Wspólne ustawienia programu: lista parametrów dodatkowych i obsługa błędów.
''' </summary>
Public Module JK_Module1

    ''' <summary>
    ''' Parametry dodatkowe programu: każdy element to String() {nazwa klucza w rejestrze, wartość domyślna}.
    ''' </summary>
    Public DGV_Par_Dodatkowe As New ArrayList

    ''' <summary>
    ''' Ta sama lista parametrów, dopisywana przez AddNew.
    ''' </summary>
    Public MyApp_Par_Dodatkowe As New Par_Dodatkowe

    Public _Bledy_Do_Komunikatu As Boolean = True
    Public _Bledy_Do_Logu As Boolean = True
    Public _Bledy_Do_Statusu As Boolean = False
    ''' <summary>
    ''' Ostatni błąd; pusty gdy ostatnia operacja się udała.
    ''' </summary>
    Public _Bledy_Ostatni_Komunikat As String = ""

    ''' <summary>
    ''' Zgłasza błąd tam, gdzie wskazują _Bledy_Do_Komunikatu, _Bledy_Do_Logu i _Bledy_Do_Statusu,
    ''' i zapamiętuje go w _Bledy_Ostatni_Komunikat. Log to plik Bledy.log w katalogu programu.
    ''' </summary>
    Public Sub JK_Blad(ByVal _Opis As String)
        _Bledy_Ostatni_Komunikat = _Opis
        If _Bledy_Do_Logu Then
            Try
                IO.File.AppendAllText(IO.Path.Combine(My.Application.Info.DirectoryPath, "Bledy.log"), Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & _Opis & vbNewLine)
            Catch ex As Exception
            End Try
        End If
        If _Bledy_Do_Statusu Then Form_Status_Dodaj_Opis("#C" & _Opis)
        If _Bledy_Do_Komunikatu Then Form_Komunikat_Module.JK_Komunikat(Form_Komunikat_Module._Tlo.Czerwone, Form_Komunikat_Module._Ikona.Blad, "Błąd", _Opis, "")
    End Sub

End Module

Public Class Par_Dodatkowe

    ''' <summary>
    ''' Dopisuje parametr z wartością domyślną do DGV_Par_Dodatkowe.
    ''' </summary>
    Public Sub AddNew(ByVal _Nazwa As String, ByVal _Domyslna As String, ByVal _Opis As String, ByVal _Wartosci As Object)
        DGV_Par_Dodatkowe.Add(New String() {_Nazwa, _Domyslna})
    End Sub

End Class
