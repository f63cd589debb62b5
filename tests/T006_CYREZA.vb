Imports Xunit
Imports JK_Bibliotekax_4

''' <summary>
''' 006: the tray program that has Optima aggregate qualifying RO documents into WZ documents.
''' </summary>
Public Class T006_CYREZA

    ''' <summary>
    ''' Writes one setting with its display text as the key; the assertions read such keys back
    ''' through Rejestr_Odczytaj with the same False flag.
    ''' </summary>
    Private Shared Sub Ustaw(ByVal _Klucz As String, ByVal _Wartosc As String)
        JK_Rejestry.Rejestr_Zapisz(_Klucz, _Wartosc, False)
    End Sub

    ''' <summary>
    ''' The settings of a run: only this test's documents (numbers starting with _Numer), buffer mode.
    ''' </summary>
    Private Shared Sub Ustawienia(ByVal _Numer As String, ByVal _Bufor As String, ByVal _Podmien As String, ByVal _Demo As Boolean)
        ' True selects the connection to the CDN_Firma company database, which every query in
        ' these tests uses.
        Baza.Ustaw_Polaczenie(True)
        Ustaw("Dokumenty od dnia (yyyy-mm-dd)", "2020-01-01")
        ' The filter is pasted into SQL as text. With _Numer "RO/6G/" it becomes TrN_NumerPelny
        ' like 'RO/6G/%' followed by Znacznik and a closing quote, so a run only sees its own
        ' test's documents.
        Ustaw("Dodatkowy filtr SQL dokumentów", "TrN_NumerPelny like '" & _Numer & "%" & Znacznik & "'")
        ' These comma lists are also passed verbatim to dbo.CYREZA by Tabela_CYREZA, so the two
        ' places must change together.
        Ustaw("Atrybut dokumentu (ID, ID2, ID3, ...)", "92,999")
        Ustaw("Wartość atrybutu dokumentu (Gotówka,PayU,...)", "Gotówka,PayU")
        Ustaw("Wartość nazwa płatności dokumentu (Gotówka,PayU,...)", "Gotówka,PayU")
        ' -1 takes documents both in and out of the buffer, 1 takes only buffered ones and 0 only
        ' non-buffered ones, as the buffer test shows.
        Ustaw("Przekształcaj dokumenty (Bufor): -1 Tak oraz NIE; 1 Tak; 0 NIE <-1/1/0>", _Bufor)
        Ustaw("Podmien operatora na ostatnio modyfikującego - Tak, pozostaw operatora ustawionego w nakładce - Nie", _Podmien)
        ' Each form starts with automatic generation off; the timer test turns it on and checks
        ' that 1 and then 0 are written back.
        Ustaw("Automatyczne generowanie", "0")
        ' Demo mode is a shared flag that stays as set for the next test, so every test here sets
        ' it through this method.
        Module_JK_Licencja._Czy_Wersja_Demo = _Demo
    End Sub

    ''' <summary>
    ''' Starts the program's main form (the default instance its module reaches) and runs the steps.
    ''' </summary>
    Private Shared Function Z_Oknem(ByVal _Kroki As Action(Of CYREZA.Form1)) As List(Of String)
        ' Uruchom runs the body on its single UI thread and returns the texts of the modal windows
        ' it answered.
        Return Uruchom(Sub()
                           ' Closes a status window still open from an earlier run, so status text
                           ' read afterwards belongs to this run.
                           Module_Form_Status.Form_Status_Zamknij_Okno()
                           Try
                               CYREZA.My.MyProject.Forms.Form1.Show()
                               _Kroki(CYREZA.My.MyProject.Forms.Form1)
                           Finally
                               ' Setting the default instance to Nothing disposes it, so the next
                               ' access builds a fresh Form1 whose startup runs again; the restart
                               ' test relies on this.
                               CYREZA.My.MyProject.Forms.Form1 = Nothing
                           End Try
                       End Sub)
    End Function

    Private Shared Function Generuj_Teraz() As List(Of String)
        ' Callers here ignore the returned window texts and check the database instead.
        Return Z_Oknem(Sub(f) f.Button_Generuj_Teraz.PerformClick())
    End Function

    Private Shared Function WZ(ByVal _RO As Integer) As DataTable
        ' Lists documents linked to the given RO through TraNagRelacje with relation type 308 and
        ' document type 306. They are ordered by source warehouse, so the multi-warehouse test can
        ' compare warehouse IDs in order.
        Return Baza.SQL("CDN_Firma", "SELECT TrN_TrNID, TrN_MagZrdId, TrN_OpeModID FROM CDN.TraNagRelacje INNER JOIN CDN.TraNag ON TrR_TrNId = TrN_TrNID " &
                                     "WHERE TrR_FaId = @p0 AND TrR_FaTyp = 308 AND TrN_TypDokumentu = 306 ORDER BY TrN_MagZrdId", _RO)
    End Function

    Private Shared Function Gotowka() As Integer
        ' Each call inserts another payment form row named 'Gotówka', the name the settings'
        ' 'Gotówka,PayU' list holds.
        Return Wstaw("INSERT INTO CDN.FormyPlatnosci (FPl_Nazwa) VALUES ('Gotówka')")
    End Function

    <Fact>
    Public Sub Start_tworzy_funkcje_czyta_ustawienia_a_w_demo_nie_generuje()
        ' Demo mode is on, so starting must create dbo.CYREZA and store the interval, while the
        ' click generates no WZ.
        Ustawienia("RO/6D/", "-1", "Nie", True)
        ' Dropping the function first makes the count of 1 below prove that the start created it.
        Baza.SQL("CDN_Firma", "IF OBJECT_ID(N'[dbo].[CYREZA]') IS NOT NULL DROP FUNCTION dbo.CYREZA")
        Using _Klucz = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\JK\" & JK_Bibliotekax_4.My.MyProject.Application.Info.AssemblyName)
            ' Removing Interwal means the 60 read later must be the default written at start.
            _Klucz.DeleteValue("Interwal", False)
        End Using
        Dim _Mag As Integer = Magazyn("6D")
        Dim _RO As Integer = RO("RO/6D/", 0, Gotowka(), {Towar("6D", _Mag, 5, 5, 50), _Mag, 1})
        Dim _Uzycia As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Uzycia_Aplikacji.log")
        ' Deleting the usage log makes the single line asserted below come from this start alone.
        IO.File.Delete(_Uzycia)
        Dim _Tytul As String = "", _Interwal As Integer
        Z_Oknem(Sub(f)
                    _Tytul = f.Text
                    _Interwal = f.Timer_Wykonaj.Interval
                    f.Button_Generuj_Teraz.PerformClick()
                End Sub)
        Assert.Matches("^Generuj RO do WZ \[ver\.[\d.]+\]  wersja demo$", _Tytul)
        ' The registry holds 60 seconds and the timer gets 60 × 1000 = 60000 ms.
        Assert.Equal({"60", "60000"}, {JK_Rejestry.Rejestr_Odczytaj("Interwal", False), _Interwal.ToString})
        Assert.Equal(1, CInt(Wartosc("SELECT COUNT(*) FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[CYREZA]')")))
        Assert.Equal(0, WZ(_RO).Rows.Count)
        Assert.Single(IO.File.ReadAllLines(_Uzycia))
    End Sub

    <Fact>
    Public Sub Generowanie_robi_WZ_w_kazdym_magazynie_pomija_wydane_i_podmienia_operatora()
        Ustawienia("RO/6G/", "-1", "Tak", False)
        Dim _MagA As Integer = Magazyn("6GA"), _MagB As Integer = Magazyn("6GB")
        Dim _X As Integer = Towar("6GX", _MagA, 10, 10, 100), _Y As Integer = Towar("6GY", _MagB, 10, 10, 100), _Z As Integer = Towar("6GZ", _MagA, 10, 10, 100)
        ' _R1 has lines in two warehouses and the 'Gotówka' payment form, so one WZ per warehouse
        ' is expected.
        Dim _R1 As Integer = RO("RO/6G/1", 0, Gotowka(), {_X, _MagA, 2}, {_Y, _MagB, 3})
        Dim _R2 As Integer = RO("RO/6G/2", 0, Nothing, {_Z, _MagA, 1})
        ' _R2 has no payment form and qualifies only through attribute 92 set to 'PayU'.
        Baza.SQL("CDN_Firma", "INSERT INTO CDN.DokAtrybuty (DAt_TrNId, DAt_DeAId, DAt_WartoscTxt) VALUES (@p0, 92, 'PayU')", _R2)
        ' Records every line of _R2 as already released in its full quantity, so _R2 must be
        ' skipped.
        Baza.SQL("CDN_Firma", "INSERT INTO CDN.TraSElem (TrS_TrEID, TrS_TrEIdWydania, TrS_Ilosc) SELECT TrE_TrEID, 999, TrE_Ilosc FROM CDN.TraElem WHERE TrE_TrNId = @p0", _R2)
        Generuj_Teraz()
        Assert.False(CYREZA.GenerujDokumenty.GenerujDokumenty_BLAD)
        Dim _WZ As DataTable = WZ(_R1)
        Assert.Equal({_MagA, _MagB}, _WZ.Rows.Cast(Of DataRow).Select(Function(w) CInt(w("TrN_MagZrdId"))))
        ' Podmien is Tak, so each WZ and the RO carry 77 as the last modifying operator.
        Assert.All(_WZ.Rows.Cast(Of DataRow), Sub(w) Assert.Equal(77, CInt(w("TrN_OpeModID"))))
        Assert.Equal(77, CInt(Wartosc("SELECT TrN_OpeModID FROM CDN.TraNag WHERE TrN_TrNID = @p0", _R1)))
        ' Each item started with 10: X drops by 2 to 8, Y drops by 3 to 7, and Z keeps 10 because
        ' _R2 was skipped.
        Assert.Equal({8D, 7D, 10D}, {Zasob(_X), Zasob(_Y), Zasob(_Z)})
        Assert.Equal(0, WZ(_R2).Rows.Count)
        ' After generation, dbo.CYREZA no longer returns any RO/6G/ document.
        Assert.Equal(0, Tabela_CYREZA("-1", "RO/6G/").Rows.Count)
    End Sub

    Private Shared Function Tabela_CYREZA(ByVal _Bufor As String, ByVal _Numer As String) As DataTable
        ' _Bufor is concatenated unquoted, so it must be a number such as -1; the other arguments
        ' repeat the settings' literals.
        Return Baza.SQL("CDN_Firma", "SELECT TrnID FROM dbo.CYREZA('2020-01-01', '92,999', 'Gotówka,PayU', 'Gotówka,PayU', " & _Bufor & ") AS C INNER JOIN CDN.TraNag ON C.TrnID = TrN_TrNID " &
                                     "WHERE TrN_NumerPelny LIKE @p0", _Numer & "%" & Znacznik)
    End Function

    <Fact>
    Public Sub Ustawienie_bufora_wybiera_dokumenty_z_bufora_albo_spoza_niego()
        Ustawienia("RO/6B/", "1", "Nie", False)
        Dim _Mag As Integer = Magazyn("6B")
        ' The second argument is 1 here and 0 for _Zatwierdzony, and with setting 1 only this one
        ' is converted.
        Dim _W_Buforze As Integer = RO("RO/6B/1", 1, Gotowka(), {Towar("6B1", _Mag, 10, 10, 100), _Mag, 1})
        Dim _Zatwierdzony As Integer = RO("RO/6B/2", 0, Gotowka(), {Towar("6B2", _Mag, 10, 10, 100), _Mag, 1})
        Generuj_Teraz()
        Assert.Equal({1, 0}, {WZ(_W_Buforze).Rows.Count, WZ(_Zatwierdzony).Rows.Count})
        ' Podmien is Nie, so the WZ keeps operator 1 instead of the last modifier.
        Assert.Equal(1, CInt(WZ(_W_Buforze).Rows(0)("TrN_OpeModID")))
        ' Changing the registry between runs switches the selection; the first WZ count stays 1,
        ' so a converted document is not converted again.
        Ustaw("Przekształcaj dokumenty (Bufor): -1 Tak oraz NIE; 1 Tak; 0 NIE <-1/1/0>", "0")
        Generuj_Teraz()
        Assert.Equal({1, 1}, {WZ(_W_Buforze).Rows.Count, WZ(_Zatwierdzony).Rows.Count})
    End Sub

    <Fact>
    Public Sub Blad_generowania_zatrzymuje_petle_i_zostawia_okno_statusu()
        Ustawienia("RO/6E/", "-1", "Nie", False)
        Dim _Mag As Integer = Magazyn("6E")
        ' This item gets only two arguments, unlike the others, and the run is expected to report
        ' 'Brak towaru'.
        Dim _RO As Integer = RO("RO/6E/", 0, Gotowka(), {Towar("6E", _Mag, 10), _Mag, 1})
        Dim _Status As String = ""
        Dim _Generuj As Action(Of CYREZA.Form1) = Sub(f)
                                                      f.Button_Generuj_Teraz.PerformClick()
                                                      ' The status text is read inside the same run,
                                                      ' before the next Z_Oknem closes the status window.
                                                      _Status = Module_Form_Status.Form_Status_Formatka.RichTextBox_Opis.Text
                                                  End Sub
        Z_Oknem(_Generuj)
        Assert.True(CYREZA.GenerujDokumenty.GenerujDokumenty_BLAD)
        Assert.Contains("Błąd generowania dokumentu : RO/6E/" & Znacznik, _Status)
        Assert.Contains("Brak towaru 6E" & Znacznik, _Status)
        Assert.Equal(0, WZ(_RO).Rows.Count)
        ' The failed RO is still returned by dbo.CYREZA, so a later run will pick it up again.
        Assert.Equal({_RO}, Tabela_CYREZA("-1", "RO/6E/").Rows.Cast(Of DataRow).Select(Function(w) CInt(w(0))))
        ' A receipt the aggregation counts as failed (its line released past its quantity) is such an error too;
        ' a good receipt after it in the same run still gets its WZ.
        Ustawienia("RO/6A/", "-1", "Nie", False)
        _Mag = Magazyn("6A")
        _RO = RO("RO/6A/1", 0, Gotowka(), {Towar("6A", _Mag, 10, 10, 100), _Mag, 2})
        ' Marks 3 as released against a line of quantity 2, which is the over-release the comment
        ' above describes.
        Baza.SQL("CDN_Firma", "INSERT INTO CDN.TraSElem (TrS_TrEID, TrS_TrEIdWydania, TrS_Ilosc) SELECT TrE_TrEID, 999, 3 FROM CDN.TraElem WHERE TrE_TrNId = @p0", _RO)
        Dim _Dobry As Integer = RO("RO/6A/2", 0, Gotowka(), {Towar("6A2", _Mag, 10, 10, 100), _Mag, 1})
        Z_Oknem(_Generuj)
        Assert.True(CYREZA.GenerujDokumenty.GenerujDokumenty_BLAD)
        Assert.Contains("Błąd generowania dokumentu : RO/6A/1" & Znacznik, _Status)
        Assert.Contains("AgregujDokumenty2: błędów 1", _Status)
        ' The failed RO gets no WZ, but _Dobry, created after it, still gets one.
        Assert.Equal({0, 1}, {WZ(_RO).Rows.Count, WZ(_Dobry).Rows.Count})
    End Sub

    <Fact>
    Public Sub Tryb_automatyczny_i_interwal_wracaja_po_ponownym_starcie_a_licznik_odlicza()
        Ustawienia("RO/6T/", "-1", "Nie", True)
        Z_Oknem(Sub(f)
                    ' The controls' handlers write Interwal and Automatyczne generowanie, which
                    ' are checked after the window is dropped.
                    f.NumericUpDown1.Value = 30
                    f.CheckBox_SprawdzajAutomatycznie.Checked = True
                End Sub)
        Assert.Equal({"30", "1"}, {JK_Rejestry.Rejestr_Odczytaj("Interwal", False), JK_Rejestry.Rejestr_Odczytaj("Automatyczne generowanie", False)})
        Dim _Stan As String = "", _Licznik As String = ""
        Z_Oknem(Sub(f)
                    ' The fresh form must restore the checkbox, 30, 30 × 1000 = 30000 ms and a
                    ' running timer from the registry.
                    _Stan = String.Join("|", f.CheckBox_SprawdzajAutomatycznie.Checked, f.NumericUpDown1.Value, f.Timer_Wykonaj.Interval, f.Timer_Wykonaj.Enabled)
                    Dim _Czas As Stopwatch = Stopwatch.StartNew
                    ' Pumps messages so the timer can tick, for at most 2.5 s or until __czas is
                    ' no longer above 28.
                    While _Czas.ElapsedMilliseconds < 2500 AndAlso f.__czas > 28
                        Application.DoEvents()
                    End While
                    _Licznik = f.Label_kolejne.Text
                    ' Unchecking writes 0 back, which is asserted below and leaves automatic
                    ' generation off for later tests.
                    f.CheckBox_SprawdzajAutomatycznie.Checked = False
                End Sub)
        Assert.Equal("True|30|30000|True", _Stan)
        Assert.Equal("Kojejne generowanie za 29 sekund.", _Licznik)
        Assert.Equal("0", JK_Rejestry.Rejestr_Odczytaj("Automatyczne generowanie", False))
    End Sub

End Class
