Imports Xunit
Imports JK_Bibliotekax_4
Imports JK_Presta2OPT_Zwroty

''' <summary>
''' 005: refunds of the PrestaShop shop (MariaDB, tests/data/sklep.sql) become receipt corrections
''' (PAKOR) in Optima.
''' </summary>
Public Class T005_Zwroty

    ''' <summary>
    ''' The value holds four fields separated by ';'. Every MySQL helper passes them split, in that
    ''' order.
    ''' </summary>
    Private Const Sklep As String = "127.0.0.1;sklep;sklep;sklep"
    ''' <summary>
    ''' Order and product numbers of this run: the products' codes in Optima are their shop ids.
    ''' </summary>
    Private Shared ReadOnly Numer As Integer = CInt(Now.TimeOfDay.TotalSeconds) * 10 + 1000000

    ''' <summary>
    ''' xUnit creates a new instance for each test, so this runs before every test. It marks all
    ''' existing detail lines W_Optimie = 1, leaving only the lines a test inserts as pending.
    ''' </summary>
    Public Sub New()
        Baza.Ustaw_Polaczenie(True)
        JK_Rejestry.Rejestr_Zapisz("Sklep01", Sklep, False)
        ' State 7 is the one Zamowienie gives its orders and history rows, so those orders count
        ' as refunded.
        JK_Rejestry.Rejestr_Zapisz("Statusy zamówień ze zwrotem (id, id2, ...)", "7", False)
        ' Receipts are read from yesterday on, which covers the receipts Zamowienie dates one day
        ' back.
        JK_Rejestry.Rejestr_Zapisz("Paragony od dnia (yyyy-mm-dd)", Format(Today.AddDays(-1), "yyyy-MM-dd"), False)
        JK_Rejestry.Rejestr_Zapisz("Przy testach odczytaj ostatnie x zapisów", "100", False)
        Dim _Sklep = Sklep.Split(";"c)
        Module_MySQL.Tabela_WykonajPolecenie_MySQL("UPDATE ps_order_detail SET W_Optimie = 1", _Sklep(0), _Sklep(1), _Sklep(2), _Sklep(3))
    End Sub

    Private Shared Sub MySQL(ByVal _SQL As String)
        Dim _Sklep = Sklep.Split(";"c)
        ' The helper returns a Boolean, and a failed statement fails the test at this point.
        Assert.True(Module_MySQL.Tabela_WykonajPolecenie_MySQL(_SQL, _Sklep(0), _Sklep(1), _Sklep(2), _Sklep(3)))
    End Sub

    ''' <summary>
    ''' An order with a receipt and two products (3 of the first, 1 of the second), _Zwrot of the
    ''' first refunded and the order in state 7 (refunded); in Optima, the receipt's PA with both lines.
    ''' </summary>
    Private Shared Function Zamowienie(ByVal _Nr As Integer, ByVal _Zwrot As Integer, ByVal _W_Optimie As Boolean) As Integer
        ' The product ids are _Nr + 1 and _Nr + 2. Numer is a multiple of 10, so the tests'
        ' offsets of 10, 20 and 30 keep orders and products apart.
        MySQL("INSERT INTO ps_orders (id_order, current_state, date_add) VALUES (" & _Nr & ", 7, NOW() - INTERVAL 1 DAY)")
        ' Only the first line is refunded (_Zwrot) and may start marked. The second line starts
        ' unrefunded and unmarked.
        MySQL("INSERT INTO ps_order_detail (id_order, product_id, product_name, product_quantity, product_quantity_refunded, W_Optimie) VALUES " &
              "(" & _Nr & ", " & _Nr + 1 & ", 'Kubek', 3, " & _Zwrot & ", " & If(_W_Optimie, 1, 0) & "), (" & _Nr & ", " & _Nr + 2 & ", 'Talerz', 1, 0, 0)")
        MySQL("INSERT INTO ps_order_history (id_order, id_order_state, date_add) VALUES (" & _Nr & ", 7, NOW())")
        ' The receipt number "P" & _Nr is what the import reports when no matching Optima receipt
        ' exists yet.
        MySQL("INSERT INTO ps_paragony (id_order, nr_paragonu, date_add) VALUES (" & _Nr & ", 'P" & _Nr & "', NOW() - INTERVAL 1 DAY)")
        Return _Nr
    End Function

    Private Shared Function PA(ByVal _Nr As Integer) As Integer
        ' The description carries the order number and the receipt number on separate lines.
        Dim _PA As Integer = Optima_Dane.Wstaw("INSERT INTO CDN.TraNag (TrN_TypDokumentu, TrN_Rodzaj, TrN_NumerPelny, TrN_DataDok, TrN_Bufor, TrN_Opis) VALUES (305, 305000, @p0, @p1, 0, @p2)",
                                               "PA/" & _Nr, Today, "Zamówienie " & _Nr & vbCrLf & "Paragon: P" & _Nr & vbCrLf)
        For _Produkt As Integer = _Nr + 1 To _Nr + 2
            ' The product codes are the shop product ids, so each shop line maps to the matching
            ' Optima product.
            Dim _Towar As Integer = Optima_Dane.Wstaw("INSERT INTO CDN.Towary (Twr_Kod, Twr_Nazwa) VALUES (@p0, @p0)", _Produkt.ToString)
            Optima_Dane.Wstaw("INSERT INTO CDN.TraElem (TrE_TrNId, TrE_TwrId, TrE_MagId, TrE_Ilosc, TrE_IloscJM, TrE_Cena) VALUES (@p0, @p1, 1, @p2, @p2, 10)", _PA, _Towar, If(_Produkt = _Nr + 1, 3, 1))
        Next
        Return _PA
    End Function

    ''' <summary>
    ''' The corrections of the receipt: "quantity|kind|buffer" of each line.
    ''' </summary>
    Private Shared Function Korekty(ByVal _PA As Integer) As String()
        ' Corrections are found through TrN_OryginalId and ordered by line id, so earlier
        ' corrections come first. A quantity of -2.0000 prints as "-2".
        Return Baza.SQL("CDN_Firma", "SELECT TrE_IloscJM, TrN_TypDokumentu, TrN_Bufor FROM CDN.TraNag INNER JOIN CDN.TraElem ON TrE_TrNId = TrN_TrNID WHERE TrN_OryginalId = @p0 ORDER BY TrE_TrEID", _PA).
            Rows.Cast(Of DataRow).Select(Function(w) CDec(w(0)).ToString("0.##", Globalization.CultureInfo.InvariantCulture) & "|" & CStr(w(1)) & "|" & CStr(w(2))).ToArray
    End Function

    Private Shared Function W_Optimie(ByVal _Nr As Integer) As String
        Dim _Sklep = Sklep.Split(";"c)
        ' The flags are ordered by id_order_detail, so "1,0" means the first line is marked and
        ' the second is not.
        Return String.Join(",", Module_MySQL.Tabela_Select_MySQL("W_Optimie", "ps_order_detail", "id_order = " & _Nr, "id_order_detail", _Sklep(0), _Sklep(1), _Sklep(2), _Sklep(3)).Rows.Cast(Of DataRow).Select(Function(w) w(0)))
    End Function

    ''' <summary>
    ''' Starts the program's main form and runs the import now, as "Generuj teraz" does.
    ''' </summary>
    Private Shared Function Generuj_Teraz(ByVal _Oznaczaj As Boolean, ByVal _Kontroluj As Boolean) As String
        Dim _Status As String = ""
        Uruchom(Sub()
                    Module_Form_Status.Form_Status_Zamknij_Okno()
                    Dim _Forma As Form1 = JK_Presta2OPT_Zwroty.My.MyProject.Forms.Form1
                    Try
                        _Forma.Show()
                        ' The two static flags are inverted from the arguments and set before the
                        ' click, so the generation run reads them.
                        GenerujDokumenty._bez_oznaczania_pobranych_dokumentow = Not _Oznaczaj
                        GenerujDokumenty._bez_kontroli_pobranych_dokumentow = Not _Kontroluj
                        _Forma.TSB_Generuj.PerformClick()
                        _Status = Module_Form_Status.Form_Status_Formatka.RichTextBox_Opis.Text
                    Finally
                        _Forma.Close()
                    End Try
                End Sub)
        Return _Status
    End Function

    <Fact>
    Public Sub Start_pokazuje_okno_z_czuwaniem_na_zegarze()
        Dim _Stan As String = ""
        Uruchom(Sub()
                    Dim _Forma As Form1 = JK_Presta2OPT_Zwroty.My.MyProject.Forms.Form1
                    _Forma.Show()
                    ' On start, the status reads that watching is paused and the timer is off.
                    ' Clicking TSB_C switches to watching and starts the timer.
                    _Stan = _Forma.Text.StartsWith("Presta2OPT Zwroty [DEMO ver.") & "|" & _Forma.TSL_Status.Text & "|" & _Forma.Timer_Czuwanie.Enabled
                    _Forma.TSB_C.PerformClick()
                    _Stan &= "|" & _Forma.TSL_Status.Text & "|" & _Forma.Timer_Czuwanie.Enabled
                    _Forma.Close()
                End Sub)
        Assert.Equal("True|Status  - czuwanie wstrzymane|False|Status  - czuwanie |True", _Stan)
    End Sub

    <Fact>
    Public Sub Zwrot_jednej_z_dwoch_pozycji_daje_korekte_paragonu_i_oznacza_zamowienie()
        Dim _Nr As Integer = Zamowienie(Numer, 2, False)
        MySQL("INSERT INTO ps_order_history (id_order, id_order_state, date_add) VALUES (" & _Nr & ", 7, NOW() - INTERVAL 1 HOUR)")
        Dim _PA As Integer = PA(_Nr)
        Dim _Status As String = Generuj_Teraz(True, True)
        ' The correction holds only the refunded 2 of the 3 pieces, as type 305 in buffer 1.
        Assert.Equal({"-2|305|1"}, Korekty(_PA))
        Assert.Equal(1, CInt(Optima_Dane.Wartosc("SELECT COUNT(*) FROM CDN.TraNag WHERE TrN_OryginalId = @p0", _PA)))
        Assert.Equal("1,0", W_Optimie(_Nr))
        Assert.DoesNotContain("Błąd", _Status)
        ' A later refund of the other line is read and corrected on its own.
        MySQL("UPDATE ps_order_detail SET product_quantity_refunded = 1 WHERE id_order = " & _Nr & " AND product_id = " & _Nr + 2)
        Generuj_Teraz(True, True)
        Assert.Equal({"-2|305|1", "-1|305|1"}, Korekty(_PA))
        Assert.Equal("1,1", W_Optimie(_Nr))
    End Sub

    <Fact>
    Public Sub Zwrot_bez_paragonu_w_Optimie_czeka_na_nastepny_przebieg()
        Dim _Nr As Integer = Zamowienie(Numer + 10, 1, False)
        ' This order loses its shop receipt, so the import reports it with an empty receipt
        ' number.
        Dim _Bez_Paragonu As Integer = Zamowienie(Numer + 30, 1, False)
        MySQL("DELETE FROM ps_paragony WHERE id_order = " & _Bez_Paragonu)
        Dim _Status As String = Generuj_Teraz(True, True)
        Assert.Contains("Brak paragonu w Optimie: (Numer_Paragonu = P" & _Nr & ")", _Status)
        Assert.Contains("Brak paragonu w Optimie: (Numer_Paragonu = )", _Status)
        Assert.DoesNotContain("Błąd", _Status)
        ' Neither line is marked while the receipt is missing. The next run, after PA exists,
        ' creates the -1 correction.
        Assert.Equal("0,0", W_Optimie(_Nr))
        Dim _PA As Integer = PA(_Nr)
        Generuj_Teraz(True, True)
        Assert.Equal({"-1|305|1"}, Korekty(_PA))
    End Sub

    <Fact>
    Public Sub Oznaczanie_i_kontrola_decyduja_czy_zwrot_jest_czytany_ponownie()
        Dim _Nr As Integer = Zamowienie(Numer + 20, 1, False)
        Dim _PA As Integer = PA(_Nr)
        ' Without marking, the run corrects the receipt but leaves "0,0". The next marking run
        ' therefore reads the refund again and adds a second correction.
        Generuj_Teraz(False, True)
        Assert.Equal("0,0", W_Optimie(_Nr))
        Generuj_Teraz(True, True)
        Assert.Equal(2, Korekty(_PA).Length)
        Assert.Equal("1,0", W_Optimie(_Nr))
        ' Once the line is marked, a run with control adds nothing.
        Generuj_Teraz(True, True)
        Assert.Equal(2, Korekty(_PA).Length)
        ' Turning control off makes the marked refund be read again, giving a third correction.
        Generuj_Teraz(True, False)
        Assert.Equal(3, Korekty(_PA).Length)
    End Sub

End Class
