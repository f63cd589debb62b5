Imports Xunit
Imports JK_Bibliotekax_4.Module_JK_Funkcje

''' <summary>
''' 002: the library's public calls, called as their callers call them.
''' </summary>
Public Class T002_Biblioteka

    <Fact>
    Public Sub Liczby_binarne_min_max_przecinek_i_puste_wartosci()
        ' "101" read as binary gives 5. "12" contains a non-binary digit and gives 0.
        Assert.Equal(5, JK_DecimalBinary("101", True))
        Assert.Equal("101", JK_DecimalBinary(5, False))
        Assert.Equal(0, JK_DecimalBinary("12", True))
        Assert.Equal(7, JK_MAX(3, 7))
        Assert.Equal(3, JK_MIN(3, 7))
        ' String arguments are compared as strings, so "b" is the larger.
        Assert.Equal("b", JK_MAX("a", "b"))
        Assert.Equal("12.5", JK_Przecinek_To_Kropka("12,5"))
        Assert.Equal("125", JK_Przecinek_To_Kropka(125))
        Assert.Equal("x", JK_Nothing(Nothing, "x"))
        ' JK_Nothing replaces only Nothing; DBNull passes through. JK_Null is the reverse: DBNull
        ' becomes 0, and Nothing stays Nothing.
        Assert.Equal(DBNull.Value, JK_Nothing(DBNull.Value, "x"))
        Assert.Equal(0, JK_Null(DBNull.Value, 0))
        Assert.Null(JK_Null(Nothing, 0))
    End Sub

    <Fact>
    Public Sub Teksty_biale_znaki_podzial_ostatni_znak_i_dopisywanie()
        ' Each whitespace character is replaced one for one: CR, LF and Tab give three
        ' underscores.
        Assert.Equal("a__b_", JK_Replace_WhiteSpace("a" & vbCrLf & "b" & vbTab, "_"c))
        Dim _Podzielony As String = Komunikat_Podziel(New String("x"c, 450))
        ' 450 characters split into 200, 200 and 50. The result starts with "|", so Split yields
        ' an empty first part.
        Assert.Equal({0, 200, 200, 50}, _Podzielony.Split("|"c).Select(Function(c) c.Length))
        ' 195 "a"s, a space and 100 "b"s: the break falls after the space, giving 196 (space
        ' included) and 100, not a cut at 200.
        Assert.Equal({0, 196, 100}, Komunikat_Podziel(New String("a"c, 195) & " " & New String("b"c, 100)).Split("|"c).Select(Function(c) c.Length))
        ' A line break becomes the "|" separator.
        Assert.Equal("|linia|druga", Komunikat_Podziel("linia" & vbNewLine & "druga"))
        Assert.Equal("C:\Mapa\", JK_LastChar("C:\Mapa", "\"))
        ' The "\" is appended only when it is missing.
        Assert.Equal("C:\", JK_LastChar("C:\", "\"))
        Assert.Equal("abc;", JK_Czy_Puste("abc", ";", True))
        Assert.Equal(";abc", JK_Czy_Puste("abc", ";", False))
        ' A value made only of spaces is returned unchanged; only non-empty text gets ";" added,
        ' after it for True and before it for False.
        Assert.Equal("  ", JK_Czy_Puste("  ", ";", True))
    End Sub

    <Fact>
    Public Sub Konwersja_znakow_zmienia_tylko_Mazovia_na_Windows1250()
        ' Only the Mazovia-to-Windows1250 direction changes Chr(165), into Chr(209). The other
        ' pairs leave the text as it is.
        Assert.Equal("a" & Chr(209), JK_Konwertuj_Tekst(Standard_Znakow.Mazovia, Standard_Znakow.Windows1250, "a" & Chr(165)))
        Assert.Equal("a" & Chr(165), JK_Konwertuj_Tekst(Standard_Znakow.Windows1250, Standard_Znakow.Mazovia, "a" & Chr(165)))
        Assert.Equal("a" & Chr(165), JK_Konwertuj_Tekst(Standard_Znakow.LatinII, Standard_Znakow.LatinII, "a" & Chr(165)))
    End Sub

    <Fact>
    Public Sub Klawisze_cyfry_separatory_i_klawisze_sterujace()
        Dim _Znak As Func(Of Char, KeyPressEventArgs) = Function(c) New KeyPressEventArgs(c)
        Assert.True(JK_Czy_Digital(_Znak("7"c)))
        Assert.True(JK_Czy_Digital(_Znak(","c)))
        ' Besides digits, JK_Czy_Digital accepts the comma and Backspace (ChrW(8)). JK_Czy_Int
        ' accepts Enter (13) but rejects the comma.
        Assert.True(JK_Czy_Digital(_Znak(ChrW(8))))
        Assert.False(JK_Czy_Digital(_Znak("a"c)))
        Assert.True(JK_Czy_Int(_Znak("7"c)))
        Assert.True(JK_Czy_Int(_Znak(ChrW(13))))
        Assert.False(JK_Czy_Int(_Znak(","c)))
    End Sub

    <Fact>
    Public Sub NIP_bez_znakow_z_prefiksem_kraju()
        Assert.Equal("1234567890", JK_NIP_usun_znaki("123-456-78 90"))
        Assert.Equal("PL1234567890", JK_NIP_usun_znaki("PL 123-456-78-90"))
        Assert.Equal("DE123456789", JK_NIP_usun_znaki("DE123456789"))
        ' Separators are stripped and the PL and DE prefixes are kept; "XX" is dropped. Lowercase
        ' "pl" comes back uppercase, and Nothing gives "".
        Assert.Equal("123456789", JK_NIP_usun_znaki("XX123456789"))
        Assert.Equal("PL123", JK_NIP_usun_znaki("pl123"))
        Assert.Equal("", JK_NIP_usun_znaki(Nothing))
    End Sub

    <Fact>
    Public Sub Kr_koduje_i_dekoduje_w_obu_kierunkach_takze_DLL()
        Dim _Haslo As String = "Tajne Hasło 1"
        ' Applying True then False, or False then True, gives back the input. The "DLL" key gives
        ' different output that still round-trips, and the unknown key "inne" gives "".
        Assert.Equal(_Haslo, JK_Kr(JK_Kr(_Haslo, True), False))
        Assert.Equal(_Haslo, JK_Kr(JK_Kr(_Haslo, False), True))
        Assert.Equal(_Haslo, JK_Kr(JK_Kr(_Haslo, True, "DLL"), False, "DLL"))
        Assert.NotEqual(JK_Kr(_Haslo, True), JK_Kr(_Haslo, True, "DLL"))
        Assert.Equal("", JK_Kr(_Haslo, True, "inne"))
    End Sub

    <Fact>
    Public Sub Ping_otwartego_i_zamknietego_portu()
        ' Port 0 lets the system pick a free port, which is read back from LocalEndpoint.
        Dim _Nasluch As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        _Nasluch.Start()
        Dim _Port As Integer = CType(_Nasluch.LocalEndpoint, Net.IPEndPoint).Port
        Assert.True(JK_Ping("127.0.0.1", _Port) >= 0)
        _Nasluch.Stop()
        ' After Stop nothing listens on the port, and JK_Ping returns -1.
        Assert.Equal(-1L, JK_Ping("127.0.0.1", _Port))
    End Sub

    <Fact>
    Public Sub Redukcja_pamieci_zglasza_niepowodzenie_zamiast_wyjatku()
        Assert.False(JK_Redukuj_Pamiec())
    End Sub

    <Fact>
    Public Sub Dzwieki_wracaja_do_wywolujacego()
        Dim _Czas As Stopwatch = Stopwatch.StartNew
        JK_Powiedz(True)
        JK_Powiedz(False)
        JK_Powiedz_Co(IO.File.ReadAllBytes(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Rozpoczynam.wav")), True)
        JK_Powiedz_Co(IO.File.ReadAllBytes(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Rozpoczynam.wav")), False)
        ' Both sound routines and both wait flags must return. The ten-second bound fails the test
        ' if any call blocks.
        Assert.True(_Czas.Elapsed.TotalSeconds < 10)
    End Sub

    ''' <summary>
    ''' The JPK_VAT writer as a program calls it: the seller's name comes from the first row, and a
    ''' row it cannot write (a wrong date, a net of zero) stops the export, leaves no file and
    ''' gives the form back.
    ''' </summary>
    <Fact>
    Public Sub JPK_sprzedawca_z_pierwszego_wiersza_a_zly_wiersz_przerywa_eksport_bez_pliku()
        Dim _Pulpit As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        IO.Directory.CreateDirectory(_Pulpit)
        ' Earlier exports are deleted so Single and Empty below see only this test's files.
        For Each _Stary As String In IO.Directory.GetFiles(_Pulpit, "Plik jpk eksport dnia *.xml") : IO.File.Delete(_Stary) : Next
        Dim _Tabela As New DataTable
        For Each _Kolumna As String In {"Sprzedawca", "Nr", "Data", "Netto", "Vat"} : _Tabela.Columns.Add(_Kolumna) : Next
        _Tabela.Rows.Add("Firma X", "F/1", "2024-03-02", "100", "23")
        Dim _Wlaczona As Boolean
        ' Each call writes from a fresh form with the desktop chosen as the target folder. It
        ' records whether the form is enabled again afterwards.
        Dim _Zapisz = Function() Uruchom(Sub()
                                             Using f As New Form
                                                 f.Show()
                                                 JK_Zapisz_PLIK_JPK_VAT3(f, "2024-03-01", "2024-03-31", "jpk", _Tabela, "Sprzedawca", "Nr", "Data", "Netto", "Vat", "")
                                                 _Wlaczona = f.Enabled
                                             End Using
                                         End Sub, Wybierz_Pulpit())
        _Zapisz()
        Dim _Plik As String = IO.Directory.GetFiles(_Pulpit, "Plik jpk eksport dnia *.xml").Single
        Dim tns As XNamespace = "http://jpk.mf.gov.pl/wzor/2017/11/13/1113/"
        ' The seller name in Podmiot1 comes from the first row's "Sprzedawca" column.
        Assert.Equal("Firma X", XDocument.Load(_Plik).Root.Element(tns + "Podmiot1").Element(tns + "PelnaNazwa").Value)
        ' The good file is removed so each bad run can be checked for leaving no file at all.
        IO.File.Delete(_Plik)
        ' Each bad row (an unreadable date, or a net and VAT of 0) is added as row 1 after the
        ' good row. It is removed at the end of the pass, so every pass starts from the single
        ' good row.
        For Each _Zly As String() In {New String() {"zła data", "100", "23"}, New String() {"2024-03-03", "0", "0"}}
            _Tabela.Rows.Add("Firma X", "F/2", _Zly(0), _Zly(1), _Zly(2))
            Dim _Okna As List(Of String) = _Zapisz()
            Assert.Empty(IO.Directory.GetFiles(_Pulpit, "Plik jpk eksport dnia *.xml"))
            ' Even when the export is stopped, the form must be enabled again.
            Assert.True(_Wlaczona)
            Assert.Contains(_Okna, Function(t) t.Contains("Przerywam pracę!"))
            Assert.DoesNotContain(_Okna, Function(t) t.Contains("Zakończono eksport"))
            _Tabela.Rows.RemoveAt(1)
        Next
    End Sub

End Class
