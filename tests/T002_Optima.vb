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
''' 002 (issue 6): Optima login through the library and the documents its API stand-in writes.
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

    <Fact>
    Public Sub PW_robi_partie_z_cechami_a_RW_bierze_wskazana_partie()
        Baza.Ustaw_Polaczenie(True)
        Assert.True(Zaloguj())
        Dim _Sesja = Module_OPT.JK_OPT_Sesja
        Dim _Mag As Integer = Magazyn("M2"), _Twr As Integer = Towar("T2", _Mag, 4, 4, 8)
        Dim _Cecha As Integer = Wstaw("INSERT INTO CDN.DefAtrybuty (DeA_Kod, DeA_Format) VALUES (@p0, 4)", "WAZNOSC" & Znacznik)
        Baza.SQL("CDN_Firma", "INSERT INTO CDN.TwrAtrybuty (TwA_TwrId, TwA_DeAId, TwA_CzyObowiazkowyDostawy) VALUES (@p0, @p1, 1)", _Twr, _Cecha)
        Dim _Nowy = Function(_Typ As Integer, _Symbol As String) As CDNHlmn.DokumentHaMag
                        Dim _D As CDNHlmn.DokumentHaMag = _Sesja.CreateObject("CDN.DokumentyHaMag").AddNew
                        _D.TypDokumentu = _Typ
                        _D.Rodzaj = _Typ * 1000
                        _D.Numerator.DefinicjaDokumentu = _Sesja.CreateObject("CDN.DefinicjeDokumentow").Item("DDf_Symbol='" & _Symbol & "'")
                        _D.Podmiot = _Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_KntID= 1")
                        _D.MagazynZrodlowyID = CType(_Sesja.CreateObject("CDN.Magazyny").Item("Mag_Symbol='M2" & Znacznik & "'"), CDNHeal.MagazynClass).ID
                        Dim _E As CDNHlmn.ElementHaMagClass = _D.Elementy.AddNew
                        _E.Towar = _Sesja.CreateObject("CDN.Towary").Item("Twr_TwrID=" & _Twr)
                        Return _D
                    End Function

        Dim _PW = _Nowy(303, "PW")
        Dim _Wyrob As CDNHlmn.ElementHaMagClass = _PW.Elementy(0)
        _Wyrob.IloscJM = 5
        _Wyrob.WartoscNetto = 50
        Dim _Dostawa As CDNHlmn.DostawaElemClass = _Wyrob.Dostawy.AddNew
        _Wyrob.UstawDostawy()
        Assert.Equal({_Cecha, 4}, {_Dostawa.Cecha1_DeAId, _Dostawa.Cecha1_Format})
        _Dostawa.Cecha1_Wartosc = #12/31/1800#
        _Sesja.Save()
        Assert.Matches("^PW/\d+/" & Today.Year & "$", _PW.NumerPelny)
        Assert.Equal("3", Wartosc("SELECT TsC_Cecha1_Wartosc FROM CDN.TraSElemCechy WHERE TsC_TrSID = @p0 AND TsC_Cecha1_DeAId = @p1", _Dostawa.TrSIdDost, _Cecha))
        Assert.Equal(9D, Zasob(_Twr))

        Dim _RW = _Nowy(304, "RW")
        Dim _Surowiec As CDNHlmn.ElementHaMagClass = _RW.Elementy(0)
        _Surowiec.UstawDostawy()
        Dim _Z_PW As CDNHlmn.DostawaElemClass = _Surowiec.Dostawy.Cast(Of CDNHlmn.DostawaElemClass).Single(Function(d) d.TrSIdDost = _Dostawa.TrSIdDost)
        _Z_PW.Ilosc = 7
        Assert.Equal(5.0, _Z_PW.Ilosc)
        _Surowiec.IloscJM = 6
        _Sesja.Save()
        Assert.Equal({5D, 1D}, Baza.SQL("CDN_Firma", "SELECT TrS_Ilosc FROM CDN.TraSElem INNER JOIN CDN.TraElem ON TrS_TrEID = TrE_TrEID WHERE TrE_TrNId = @p0 ORDER BY TrS_TrSID", _RW.ID).Rows.Cast(Of DataRow).Select(Function(w) CDec(w(0))))
        Assert.Equal(52D, CDec(Wartosc("SELECT trn_razemnetto FROM cdn.tranag WHERE trn_trnid = @p0", _RW.ID)))
        Assert.Equal(3D, Zasob(_Twr))
        Dim _Odczytany As CDNHlmn.IDokumentHaMag = _Sesja.CreateObject("CDN.DokumentyHaMag")("TrN_TrNID = " & _RW.ID)
        Assert.Equal({"T2" & Znacznik, "6"}, {_Odczytany.Elementy(0).TowarKod, _Odczytany.Elementy(0).IloscJM.ToString})
        Module_OPT.Wylogowanie()
    End Sub

    <Fact>
    Public Sub Agregacja_RO_robi_WZ_z_relacja_i_wydaniem_a_usuniecie_WZ_je_cofa()
        Baza.Ustaw_Polaczenie(True)
        Assert.True(Zaloguj())
        Dim _Sesja = Module_OPT.JK_OPT_Sesja
        Dim _MagA As Integer = Magazyn("A2"), _MagB As Integer = Magazyn("B2")
        Dim _X As Integer = Towar("X2", _MagA, 10, 1, 5, 9, 90), _Y As Integer = Towar("Y2", _MagB, 10, 10, 100)
        Dim _RO As Integer = RO("RO/A2/", 0, Nothing, {_X, _MagA, 4}, {_Y, _MagB, 2})
        Dim _Agreguj = Function() As Integer()
                           Dim _Lista As ADODB.Recordset = _Sesja.CreateObject("ADODB.Recordset")
                           _Lista.Open("select ID= " & _RO, _Sesja.Connection, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                           Dim _Sukcesy, _Bledy As Integer, _Komunikat As Object = Nothing
                           CType(_Sesja.CreateObject("CDN.SerwisHaMag"), CDNHlmn.SerwisHaMag).AgregujDokumenty2(308, _Lista, _MagA, 306, _Sukcesy, _Bledy, _Komunikat)
                           _Sesja.Save()
                           Return {_Sukcesy, _Bledy}
                       End Function
        Assert.Equal({1, 0}, _Agreguj())
        Dim _WZ As Integer = Wartosc("SELECT TrR_TrNId FROM CDN.TraNagRelacje WHERE TrR_FaId = @p0 AND TrR_FaTyp = 308 AND TrR_TrNTyp = 306", _RO)
        Assert.Equal(_MagA, CInt(Wartosc("SELECT TrN_MagZrdId FROM CDN.TraNag WHERE TrN_TrNID = @p0 AND TrN_TypDokumentu = 306", _WZ)))
        Dim _Wydano As String = "SELECT SUM(TrS_Ilosc) FROM CDN.TraSElem INNER JOIN CDN.TraElem ON TrS_TrEID = TrE_TrEID WHERE TrE_TrNId = @p0 AND TrE_TwrId = @p1 AND TrS_TrEIdWydania <> 0"
        Assert.Equal(4D, CDec(Wartosc(_Wydano, _RO, _X)))
        Assert.Equal(DBNull.Value, Wartosc(_Wydano, _RO, _Y))
        Assert.Equal({6D, 10D}, {Zasob(_X), Zasob(_Y)})
        Assert.Equal({0, 1}, _Agreguj())

        CType(_Sesja.CreateObject("CDN.DokumentyHaMag"), CDNHlmn.DokumentyHaMag).Delete("TrN_TrNID = " & _WZ)
        _Sesja.Save()
        Assert.Equal(10D, Zasob(_X))
        Assert.Equal(DBNull.Value, Wartosc(_Wydano, _RO, _X))
        Assert.Equal(0, CInt(Wartosc("SELECT COUNT(*) FROM CDN.TraNagRelacje WHERE TrR_FaId = @p0", _RO)))
        Module_OPT.Wylogowanie()
    End Sub

End Class
