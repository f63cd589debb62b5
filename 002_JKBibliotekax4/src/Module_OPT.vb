''' <summary>
''' Logowanie do Optimy przez jej API dla programów współpracujących z Optimą: operator i hasło
''' nakładki z rejestru (Nakladka_Operator, Nakladka_Haslo), firma z Serwer_Baza_Akronim bez "CDN_",
''' wymagane moduły z rejestru. Po zalogowaniu JK_OPT_Login tworzy sesje, JK_OPT_Sesja to sesja
''' otwarta przy logowaniu.
''' </summary>
Public Module Module_OPT

    Public JK_OPT_Login As CDNBase.ILogin
    Public JK_OPT_Sesja As CDNBase.AdoSession
    Private JK_OPT_Aplikacja As CDNBase.Application

    Private Const Klucz_Moduly As String = "Wymagane moduły Optimy <KB;KB+;HA;HA+;KP;KH;KH+>"
    ''' <summary>
    ''' Moduły w kolejności flag logowania (MAG to to samo co HA).
    ''' </summary>
    Private ReadOnly Kolejnosc_Modulow As String() = {"KP", "KH", "KH+", "ST", "FA", "HA", "PK", "PK+", "CRM", "ANL", "DET", "BIU", "SRW", "OBD", "KB", "KB+", "HA+", "CRM+"}

    ''' <summary>
    ''' Loguje do Optimy i otwiera sesję JK_OPT_Sesja. Listę wymaganych modułów bierze z rejestru;
    ''' _Moduly zapisuje tam, gdy jej brak. Logowanie z modułami, które się nie uda, jest ponawiane
    ''' bez nich. Przebieg i błędy trafiają do okna statusu; po błędzie zwraca False.
    ''' </summary>
    ''' <param name="_Moduly">Np. "KB;HA".</param>
    ''' <param name="_Forma">Formatka, na której pasku statusu pokazać wynik; może być Nothing.</param>
    Public Function JK_CDN_LogowanieAutomatyczne(ByVal _Moduly As String, ByVal _Forma As Form_Pusta) As Boolean
        Form_Status_Dodaj_Opis("Rozpoczynam logowanie do Optimy...")
        Try
            Dim _Operator As String = Rejestr_Odczytaj("Nakladka_Operator", False)
            Dim _Haslo As String = JK_Kr(Rejestr_Odczytaj("Nakladka_Haslo", False), False)
            Dim _Firma As String = Replace(Rejestr_Odczytaj("Serwer_Baza_Akronim", False), "CDN_", "")

            JK_OPT_Aplikacja = New CDNBase.Application
            Environment.CurrentDirectory = Rejestr_Odczytaj_Sciezka_Optima()
            If Rejestr_Odczytaj("Serwer_HASP", False).Trim <> "" Then JK_OPT_Aplikacja.HASPServerCommandLine = Rejestr_Odczytaj("Serwer_HASP", False).Trim
            If Not Rejestr_Czy_jest(Klucz_Moduly, False) Then Rejestr_Zapisz(Klucz_Moduly, _Moduly, False)

            Try
                Dim _Lista As String() = Rejestr_Odczytaj(Klucz_Moduly, False).Trim.ToUpper.Split(";"c).Select(Function(m) If(m = "MAG", "HA", m)).ToArray
                If _Lista.Length = 1 AndAlso _Lista(0) = "" Then
                    JK_OPT_Login = JK_OPT_Aplikacja.Login(_Operator, _Haslo, _Firma)
                Else
                    Dim _F As Boolean() = Kolejnosc_Modulow.Select(Function(m) _Lista.Contains(m)).ToArray
                    JK_OPT_Login = JK_OPT_Aplikacja.Login(_Operator, _Haslo, _Firma, _F(0), _F(1), _F(2), _F(3), _F(4), _F(5), _F(6), _F(7), _F(8), _F(9), _F(10), _F(11),
                                                          _F(12), _F(13), _F(14), _F(15), _F(16), _F(17))
                End If
            Catch ex As Exception
                Form_Status_Dodaj_Opis("#CBłąd logowania do Optimy - problem z modułami - logowanie wg ustawień operatora! " & vbCrLf & Opis_Bledu(ex))
                JK_OPT_Login = JK_OPT_Aplikacja.Login(_Operator, _Haslo, _Firma)
            End Try

            If JK_OPT_Aplikacja.HASPErrorDesc.Trim <> "" Then
                Form_Status_Dodaj_Opis("#CHASPError (sprawdź w konfiguracji aplikacji ustawienia wymaganych modułów): " & JK_OPT_Aplikacja.HASPErrorDesc.Trim)
                Return False
            End If

            JK_OPT_Sesja = JK_OPT_Login.CreateSession
            If _Forma IsNot Nothing Then _Forma.TSL_Status.Text = "Logowanie do Optimy poprawne."
            Form_Status_Dodaj_Opis("Logowanie do Optimy poprawne.")
            Return True
        Catch ex As Exception
            Form_Status_Dodaj_Opis("#CBłąd logowania do Optimy! " & vbCrLf & Opis_Bledu(ex))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Zwalnia logowanie i aplikację Optimy; błędy są pomijane.
    ''' </summary>
    Public Sub Wylogowanie()
        Try
            JK_OPT_Login = Nothing
            JK_OPT_Aplikacja.UnlockApp()
            JK_OPT_Aplikacja = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Private Function Opis_Bledu(ByVal ex As Exception) As String
        Return ex.Message & If(ex.InnerException Is Nothing, "", vbCrLf & ex.InnerException.Message)
    End Function

End Module
