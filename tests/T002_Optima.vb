Imports Xunit
Imports JK_Bibliotekax_4

''' <summary>
''' Test data in the Optima database of the stand-in: warehouses, items with lots, RO documents.
''' Codes get a suffix of this run, so runs and tests do not meet.
''' </summary>
Public Module Optima_Dane

    Public ReadOnly Znacznik As String = Now.ToString("HHmmssfff")

    Public Function Wstaw(ByVal _SQL As String, ByVal ParamArray _P As Object()) As Integer
        Return CInt(Baza.SQL("CDN_Firma", _SQL & "; SELECT SCOPE_IDENTITY()", _P).Rows(0)(0))
    End Function

    Public Function Wartosc(ByVal _SQL As String, ByVal ParamArray _P As Object()) As Object
        Return Baza.SQL("CDN_Firma", _SQL, _P).Rows.Cast(Of DataRow).Select(Function(w) w(0)).FirstOrDefault
    End Function

    Public Function Magazyn(ByVal _Symbol As String) As Integer
        Return Wstaw("INSERT INTO CDN.Magazyny (Mag_Symbol) VALUES (@p0)", _Symbol & Znacznik)
    End Function

    ''' <summary>
    ''' An item with stock _Stan in the warehouse (CDN.TwrIlosci) and lots {quantity, value, ...},
    ''' the oldest first; returns its ID.
    ''' </summary>
    Public Function Towar(ByVal _Kod As String, ByVal _MagID As Integer, ByVal _Stan As Decimal, ByVal ParamArray _Partie As Decimal()) As Integer
        Dim _ID As Integer = Wstaw("INSERT INTO CDN.Towary (Twr_Kod, Twr_Nazwa) VALUES (@p0, @p0)", _Kod & Znacznik)
        For _I As Integer = 0 To _Partie.Length - 1 Step 2
            Dim _Partia As Integer = Wstaw("INSERT INTO CDN.TraSElem (TrS_TrEID, TrS_TwrId, TrS_MagId, TrS_Ilosc, TrS_Wartosc) VALUES (0, @p0, @p1, @p2, @p3)", _ID, _MagID, _Partie(_I), _Partie(_I + 1))
            Baza.SQL("CDN_Firma", "INSERT INTO CDN.TwrZasoby (TwZ_TwrId, TwZ_MagId, TwZ_TrSIdDost, TwZ_Data, TwZ_Ilosc, TwZ_Wartosc) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                     _ID, _MagID, _Partia, Today.AddDays(_I - 20), _Partie(_I), _Partie(_I + 1))
        Next
        Baza.SQL("CDN_Firma", "INSERT INTO CDN.TwrIlosci (TwI_TwrId, TwI_MagId, TwI_Data, TwI_Ilosc) VALUES (@p0, @p1, @p2, @p3)", _ID, _MagID, Today.AddDays(-30), _Stan)
        Return _ID
    End Function

    ''' <summary>
    ''' An RO (308) of today, last changed by operator 77, with lines {item, warehouse, quantity}.
    ''' </summary>
    Public Function RO(ByVal _Numer As String, ByVal _Bufor As Integer, ByVal _FPlID As Object, ByVal ParamArray _Pozycje As Integer()()) As Integer
        Dim _ID As Integer = Wstaw("INSERT INTO CDN.TraNag (TrN_TypDokumentu, TrN_Rodzaj, TrN_NumerPelny, TrN_DataDok, TrN_Bufor, TrN_FPlId, TrN_OpeModID) VALUES (308, 308000, @p0, @p1, @p2, @p3, 77)",
                                   _Numer & Znacznik, Today, _Bufor, _FPlID)
        For Each _Pozycja As Integer() In _Pozycje
            Wstaw("INSERT INTO CDN.TraElem (TrE_TrNId, TrE_TwrId, TrE_MagId, TrE_Ilosc, TrE_IloscJM, TrE_Cena) VALUES (@p0, @p1, @p2, @p3, @p3, 10)", _ID, _Pozycja(0), _Pozycja(1), _Pozycja(2))
        Next
        Return _ID
    End Function

    Public Function Zasob(ByVal _TwrID As Integer) As Decimal
        Return If(Wartosc("SELECT SUM(TwZ_Ilosc) FROM CDN.TwrZasoby WHERE TwZ_TwrId = @p0", _TwrID), 0D)
    End Function

End Module

''' <summary>
''' 002: the library's Optima login (Module_OPT): a wrong password is refused and the required modules are saved, the right one opens a session, logging out ends it.
''' </summary>
Public Class T002_Optima

    Private Function Zaloguj() As Boolean
        Dim _Wynik As Boolean
        Uruchom(Sub()
                    Module_Form_Status.Form_Status_Zamknij_Okno()
                    _Wynik = Module_OPT.JK_CDN_LogowanieAutomatyczne("KB;HA", Nothing)
                End Sub)
        Return _Wynik
    End Function

    Private Function Status() As String
        Return Module_Form_Status.Form_Status_Formatka.RichTextBox_Opis.Text
    End Function

    <Fact>
    Public Sub Logowanie_odrzuca_zle_haslo_przyjmuje_dobre_i_zapisuje_moduly()
        Baza.Ustaw_Polaczenie(True, "ADMIN", "zle")
        Using _Klucz = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\JK\" & JK_Bibliotekax_4.My.MyProject.Application.Info.AssemblyName)
            _Klucz.DeleteValue("Wymagane moduły Optimy <KB;KB+;HA;HA+;KP;KH;KH+>", False)
        End Using
        Assert.False(Zaloguj())
        Assert.Contains("problem z modułami", Status())
        Assert.Matches("Błąd logowania do Optimy! \s*Nieprawidłowe hasło operatora ADMIN\.", Status())
        Assert.Equal("KB;HA", JK_Rejestry.Rejestr_Odczytaj("Wymagane moduły Optimy <KB;KB+;HA;HA+;KP;KH;KH+>", False))
        Baza.Ustaw_Polaczenie(True, "ADMIN", "")
        Assert.True(Zaloguj())
        Assert.NotNull(Module_OPT.JK_OPT_Sesja)
        Module_OPT.Wylogowanie()
        Assert.Null(Module_OPT.JK_OPT_Login)
    End Sub

End Class
