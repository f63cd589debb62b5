' Reads refunded order lines from a shop's MySQL database and turns each refunded order into a
' PAKOR correction of the matching receipt in Optima, then marks the refunded lines so later runs
' can skip them; it also holds routines that copy or zero stock levels from Optima into MySQL
' tables. Generuj_Dokumenty, the only public method, logs into Optima, loads the shop connection
' from the registry into the shared Tablica_Sklepow, calls Importuj_PA and then logs out.
' Importuj_PA reads that list and the module flags, which are read from the registry once when the
' module is first used, and writes each step to Form1's status bar and the status log. Every
' connection is a four-part semicolon-separated registry value whose parts are passed in order to
' each MySQL call, the fourth being shown as the database name. The stock routines fill
' Tablica_Stanow the same way and match Optima goods, chosen by a configured attribute, to MySQL
' rows by product code.
Imports CDNHeal
Imports CDNHlmn
Imports OP_KASBOLib
Imports JK_Bibliotekax_4
Module GenerujDokumenty
    Public dostawa_presta_nazwa() As String
    Public dostawa_optima_nazwa() As String
    Public platnosc_presta_nazwa() As String
    Public platnosc_optima_FPL() As String
    Public platnosc_optima_kod_usl() As String
    Public ps_orders_current_state As String
    ''' <summary>
    ''' Inverted flag: it is False only when the registry value reads "TAK" in any letter case, so
    ''' any other value, including an empty one, turns the marking of imported lines off.
    ''' </summary>
    Public _bez_oznaczania_pobranych_dokumentow As Boolean = IIf(JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Oznaczaj pobrane dokumenty", False).ToUpper = "TAK", False, True)
    ''' <summary>
    ''' Inverted like the flag above: "TAK" makes it False, which adds the W_Optimie&lt;&gt;1 filter
    ''' to the queries and switches on the receipt-number ordering and LIMIT in Importuj_PA.
    ''' </summary>
    Public _bez_kontroli_pobranych_dokumentow As Boolean = IIf(JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Kontroluj czy był pobrany dokument", False).ToUpper = "TAK", False, True)
    ''' <summary>
    ''' Holds String arrays of exactly four connection parts taken from the registry; index 0 to 3
    ''' are handed unchanged to every MySQL call, and index 3 is shown as the database name.
    ''' </summary>
    Public Tablica_Sklepow As New ArrayList
    Public Tablica_Sklepow_FZ As New ArrayList
    ''' <summary>
    ''' Same four-part layout as Tablica_Sklepow, but filled and cleared by each stock routine on
    ''' its own, so it only holds the connection of the routine that ran last.
    ''' </summary>
    Public Tablica_Stanow As New ArrayList
    Public ilosc_dni_do_ro As Integer = 0
    Public _Do_RO As Boolean = False
    ''' <summary>
    ''' True only when the registry value is "TAK" in any letter case; it is read once, when the
    ''' module is first used.
    ''' </summary>
    Public _Do_Bufora As Boolean = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("PA/FA do bufora", False).ToUpper = "TAK"
    Public _Dokument_TypNB As Integer = 1
    Private Sub Ufiskalnij()

    End Sub
    ''' <summary>
    ''' For each shop it reads the orders that have refunded lines and a history entry in the
    ''' configured states, finds the receipt that Optima already holds for the order, and builds a
    ''' buffered correction holding only the refunded lines with negative quantities. Each order is
    ''' saved in its own Optima session, and the MySQL lines are marked only after that save
    ''' succeeds.
    ''' </summary>
    Private Sub Importuj_PA()
        Dim _ok As Boolean
        Dim _Status_Print As String = Form1.TSL_Status.Text
        Form1.Refresh()
        Form1.TSL_Status.Text = "Importowanie paragonów..."
        Form1.TS_Lewy.Refresh()
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
        _ok = False
        ' Each element is a four-part String array from Tablica_Sklepow; DoEvents keeps the form
        ' responsive between shops.
        For Each elem_Tablica_Sklepow In Tablica_Sklepow
            My.Application.DoEvents()
            Form1.TSL_Status.Text = "Łączenie z bazą : " & elem_Tablica_Sklepow(3).ToString
            Form1.TS_Lewy.Refresh()
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)

            Dim _paragony_ze_sklepu As System.Data.DataTable = Nothing
            ' Grouped by order (see the call below), so an order yields one row: the per-product
            ' detail rows and its history entries that pass the filter collapse, and the refund
            ' date is the latest of those entries.
            Dim _column_select As String = "max(oh.date_add) as 'Data wykonania zwrotu', od.id_order, par.nr_paragonu as 'Numer_Paragonu'"
            ' Per-line columns for one order; product_id is read twice, and the "Indeks produktu"
            ' copy is later compared as text with the Optima TowarKod of each correction line.
            Dim _column_select_2 As String = "od.id_order as 'Numer zamówienia', od.id_order_detail as 'Numer pomocniczy zamówienia', od.product_id as 'ID produktu', od.product_id as 'Indeks produktu', o.date_add as 'Data złożenia zamówienia',par.date_add as 'Data wystawienia paragonu', par.nr_paragonu as 'Numer_Paragonu', od.product_name as 'Nazwa produktu', od.product_quantity as 'Ilość zakupiona', od.product_quantity_refunded as 'Ilość zwrócona', od.unit_price_tax_excl as 'Cena sprzedaży netto', od.unit_price_tax_incl as 'Cena sprzedaży brutto', oh.date_add as 'Data wykonania zwrotu', oh.id_order_state as 'Status zamówienia', od.W_Optimie as 'W optimie'"

            ' LEFT JOINs keep detail rows that have no receipt or no history. The history join
            ' repeats a detail row once for each history entry that passes the filter.
            Dim _table As String = "ps_order_detail od LEFT JOIN ps_orders o on o.id_order = od.id_order LEFT JOIN ps_order_history oh on oh.id_order = od.id_order LEFT JOIN ps_paragony par on par.id_order = od.id_order LEFT JOIN ps_product pro on pro.id_product = od.product_id"
            ' The start date comes from the registry and is escaped. ps_orders_current_state is
            ' inserted raw into IN (...), so it must hold a non-empty, comma-separated list of
            ' state ids, or the query fails. Only lines with a refunded quantity above zero are
            ' read.
            Dim _where As String = "oh.date_add >= '" & Tekst_MySQL(JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Paragony od dnia (yyyy-mm-dd)", False).Trim) & "' AND oh.id_order_state  in (" & GenerujDokumenty.ps_orders_current_state & ") AND od.product_quantity_refunded > 0 " & IIf(_bez_kontroli_pobranych_dokumentow, "", " and od.W_Optimie<>1 ")

            Dim kontrolka As ToolStripControlHost
            ' The last item of ToolStrip2 must host a DateTimePicker; any other control makes the
            ' cast throw, and that exception reaches the catch in Generuj_Dokumenty.
            kontrolka = Form1.ToolStrip2.Items.Item(Form1.ToolStrip2.Items.Count - 1)
            Dim kontrolka2 As DateTimePicker = kontrolka.Control
            If kontrolka2.Checked Then
                ' In MySQL, convert(..., char(10)) keeps the first ten characters of the datetime,
                ' so "2023-05-04 13:10:00" becomes "2023-05-04" and is compared with the picker
                ' date in the same format.
                _where = _where + " and convert( oh.date_add ,char(10)) = '" & Format(kontrolka2.Value, "yyyy-MM-dd") & "'"
            End If
            ' The fourth argument orders and limits the rows only when already-imported lines are
            ' filtered out. The registry count is inserted raw after LIMIT, so it must be a
            ' number.
            _paragony_ze_sklepu = Tabela_Select_MySQL(_column_select, _table, _where & " group by od.id_order, par.nr_paragonu", IIf(_bez_kontroli_pobranych_dokumentow, "", "par.nr_paragonu DESC LIMIT " & JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Przy testach odczytaj ostatnie x zapisów", False)), elem_Tablica_Sklepow(0).ToString, elem_Tablica_Sklepow(1).ToString, elem_Tablica_Sklepow(2).ToString, elem_Tablica_Sklepow(3).ToString)

            Form1.TSL_Status.Text = "Importowanie paragonów z bazy " & elem_Tablica_Sklepow(3).ToString
            Form1.TS_Lewy.Refresh()
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)

            Dim Ilosc_All As Integer = _paragony_ze_sklepu.Rows.Count
            Dim Ilosc_curr As Integer = 0
            ' An empty result skips the shop without opening any Optima session.
            If Ilosc_All > 0 Then
                For Each elem As DataRow In _paragony_ze_sklepu.Rows
                    My.Application.DoEvents()
                    ' _ok is set again for every order, so a failure on one order blocks only that
                    ' order's save.
                    _ok = True 'brak blokady bo jest string _where z filtrem

                    ' A new session is created for each order and stored in the shared
                    ' JK_OPT_Sesja, so the correction built below belongs to it and the Save
                    ' further down commits only this order.
                    JK_Bibliotekax_4.Module_OPT.JK_OPT_Sesja = JK_Bibliotekax_4.Module_OPT.JK_OPT_Login.CreateSession
                    ' ps_paragony is LEFT JOINed, so an order without a receipt gives NULL here;
                    ' & "" makes it empty, and the order is reported as having no receipt in Optima.
                    Dim Numer_Paragonu As String = elem("Numer_Paragonu") & ""
                    Ilosc_curr = Ilosc_curr + 1
                    Form1.TSL_Status.Text = "Importowanie PA z bazy " & elem_Tablica_Sklepow(3).ToString & "(Numer_Paragonu = " & Numer_Paragonu & ") (" & Ilosc_curr & " z " & Ilosc_All & ")"
                    Form1.TS_Lewy.Refresh()
                    JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)


                    Try
                        'sprawdza czy paragon jest
                        Dim Tabela As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select("TrN_TrNID", "CDN.TraNag", "(TrN_Bufor = 0 ) and (TrN_Opis LIKE N'%Paragon: " & Tekst_MSSQL(elem("Numer_Paragonu")) & vbCr & "%' )", "", False, 0)
                        If Tabela.Rows.Count > 0 Then

                            ' The correction is created in the buffer and tied to the found
                            ' receipt through OryginalID; if several documents match, the first
                            ' row returned is used.
                            Dim _dok_par As CDNHlmn.DokumentHaMag = JK_Bibliotekax_4.Module_OPT.JK_OPT_Sesja.CreateObject("CDN.DokumentyHaMag").AddNew
                            _dok_par.Rodzaj = 305001
                            _dok_par.TypDokumentu = 305
                            With _dok_par.Numerator
                                .DefinicjaDokumentu = JK_Bibliotekax_4.Module_OPT.JK_OPT_Sesja.CreateObject("CDN.DefinicjeDokumentow").Item("DDf_Symbol='PAKOR'")
                            End With
                            _dok_par.Korekta = 1
                            _dok_par.Bufor = 1
                            _dok_par.OryginalID = Tabela.Rows(0)("TrN_TrNID")

                            ' Both the issue date and the document date come from the latest
                            ' history date found for the order.
                            _dok_par.DataWys = elem("Data wykonania zwrotu")
                            _dok_par.DataDok = elem("Data wykonania zwrotu")
                            Dim _dodane_pozycje As New ArrayList
                            ' The lines are read again for this order alone, with the same state,
                            ' refund and W_Optimie conditions as the main query, so only refunded
                            ' lines are fetched.
                            Dim _gdzie As String = "od.id_order = " & elem("id_order") & "  AND oh.id_order_state  in (" & GenerujDokumenty.ps_orders_current_state & ") AND od.product_quantity_refunded > 0 " & IIf(_bez_kontroli_pobranych_dokumentow, "", " and od.W_Optimie<>1 ")
                            Dim _paragon_pozycja_pamet As System.Data.DataTable
                            _paragon_pozycja_pamet = Tabela_Select_MySQL(_column_select_2, _table, _gdzie, "", elem_Tablica_Sklepow(0).ToString, elem_Tablica_Sklepow(1).ToString, elem_Tablica_Sklepow(2).ToString, elem_Tablica_Sklepow(3).ToString)

                            ' The correction's Elementy are read right after OryginalID is set, so
                            ' this code relies on them already listing the original receipt's
                            ' lines. A detail row repeated by the history join just writes the
                            ' same quantity again.
                            For Each elem_Poz_Par As DataRow In _paragon_pozycja_pamet.Rows
                                For Each Elem_Poz As CDNHlmn.ElementHaMagClass In _dok_par.Elementy

                                    Try
                                        ' Example: a detail row with product_id 57 matches an
                                        ' Optima line whose TowarKod is "57". Every line with that
                                        ' code gets the quantity, and the code is remembered so
                                        ' that the line is kept.
                                        If Elem_Poz.TowarKod = (elem_Poz_Par("Indeks produktu") & "").ToString Then
                                            _dodane_pozycje.Add(Elem_Poz.TowarKod)
                                            ' The returned quantity is stored with a negative
                                            ' sign: 2 units refunded gives IloscJM = -2.
                                            Elem_Poz.IloscJM = elem_Poz_Par("Ilość zwrócona") * -1
                                        End If
                                        JK_Bibliotekax_4.Module_JK_Funkcje.oo()
                                    Catch ex As Exception
                                        Form1.TSL_Status.Text = "Błąd odszukania towaru (TowarKod = " & (elem_Poz_Par("Indeks produktu") & "").ToString & ") w Optimie(Numer_Paragonu = " & Numer_Paragonu & "): " & ex.Message
                                        Form1.TS_Lewy.Refresh()
                                        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#C" + Form1.TSL_Status.Text, False)
                                        ' A failed line does not stop the loop over the other
                                        ' lines, but with _ok False the session for this order is
                                        ' not saved.
                                        _ok = False
                                    End Try
                                Next
                            Next

                            ' sprawdza czy wszystkie pozycje paragonu ktore nie sa zwrotami i pozostale ma usunac

                            For _i = _dok_par.Elementy.Count - 1 To 0 Step -1
                                ' Runs from the last index down so that deleting a line does not
                                ' shift the lines still to be checked. Example: with lines A, B, C
                                ' where only B was refunded, C at index 2 is deleted, B at index 1
                                ' is kept, and A at index 0 is deleted.
                                If _dodane_pozycje.IndexOf(_dok_par.Elementy(_i).TowarKod) = -1 Then
                                    _dok_par.Elementy.Delete(_i)
                                End If
                            Next
                        Else
                            JK_Bibliotekax_4.Module_JK_Funkcje.oo()
                            ' Brak paragonu w Optimie
                            Form1.TSL_Status.Text = "Brak paragonu w Optimie: (Numer_Paragonu = " & Numer_Paragonu & ")"
                            Form1.TS_Lewy.Refresh()
                            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#P" + Form1.TSL_Status.Text, False)
                            ' Without a matching receipt nothing is saved and the lines keep
                            ' W_Optimie unset, so the order is read again on the next run.
                            _ok = False
                        End If
                    Catch ex As Exception
                        ' bład z optimą
                        Form1.TSL_Status.Text = "Błąd (Numer_Paragonu = " & Numer_Paragonu & "): " & ex.Message
                        Form1.TS_Lewy.Refresh()
                        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#C" + Form1.TSL_Status.Text, False)
                        ' Any Optima failure while building the correction, including a missing
                        ' document definition, is logged with the receipt number and blocks the
                        ' save for this order only.
                        _ok = False
                    End Try
                    If _ok Then
                        Try
                            ' Commits the correction built in this order's session; the MySQL
                            ' marking below runs only if this call returns without an exception.
                            JK_Bibliotekax_4.Module_OPT.JK_OPT_Sesja.Save()

                            JK_Bibliotekax_4.Module_JK_Funkcje.JK_Redukuj_Pamiec()
                            ' procedura oznaczania dokumentów ze już były przenoszone
                            If Not _bez_oznaczania_pobranych_dokumentow Then
                                ' Only the refunded lines of the order are marked, so a later
                                ' refund of another line is still read.
                                JK_Bibliotekax_4.Module_MySQL.Tabela_WykonajPolecenie_MySQL("update `ps_order_detail` set `W_Optimie`=1  WHERE `id_order` = " & elem("id_order") & " AND `product_quantity_refunded` > 0", elem_Tablica_Sklepow(0).ToString, elem_Tablica_Sklepow(1).ToString, elem_Tablica_Sklepow(2).ToString, elem_Tablica_Sklepow(3).ToString)
                            End If


                        Catch ex As Exception
                            ' When the save fails the lines are not marked, so the order is picked
                            ' up again on the next run.
                            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd importu paragonów (zapis sesji)!" & vbCrLf & vbCrLf & ex.Message, False)
                        End Try

                    End If
                Next
            End If


        Next
        ' Puts back the idle text, which depends on the TSB_C button, once all shops are
        ' processed.
        Form1.TSL_Status.Text = "Status " & IIf(Form1.TSB_C.Checked = True, " - czuwanie ", " - czuwanie wstrzymane") 'status importu
        Form1.TS_Lewy.Refresh()
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
    End Sub


    Private Sub Dodaj_PA(ByVal _Numer_Obcy_id_order As String, ByVal gen_WZ As Boolean, ByVal poz_array_elem1 As ArrayList, ByVal _dostawa As ArrayList, ByVal _platnosc As ArrayList, ByVal _kwota_rabatu As Double, ByVal _kwota_koszyka As Double, ByVal _klient_id As Integer, ByVal elem_Tablica_Sklepow As Object, ByRef _czy_zapisac_sesje As Boolean, ByVal _Doliczac_Transport As Boolean)
        My.Application.DoEvents()
        Dim _Status_Print As String = ""
    End Sub
    Private Sub Importuj_FZ()


    End Sub
    ''' <summary>
    ''' Sets W_Optimie=1 on the delivery row with the given id, unless marking is switched off by
    ''' the registry flag.
    ''' </summary>
    Private Sub Oznacz_Pobrane_FZ(ByVal _id As Integer, ByVal _serwer As String, ByVal _uzytkownik As String, ByVal _haslo As String, ByVal _baza As String)
        If Not _bez_oznaczania_pobranych_dokumentow Then
            JK_Bibliotekax_4.Module_MySQL.Tabela_WykonajPolecenie_MySQL("update `delivery` set `W_Optimie`=1  WHERE `id` = " & CStr(_id), _serwer, _uzytkownik, _haslo, _baza)
        End If
    End Sub

    Private Function Dodaj_FZ(ByVal poz_array_elem As ArrayList, ByVal _waluta As String, ByVal __pom_id_delivery As Integer, ByRef _czy_zapisac_sesje As Boolean) As Boolean


    End Function
    ''' <summary>
    ''' Does its work only while TSB_I_KPA is checked. It logs into Optima automatically, rebuilds
    ''' the shop list and runs the receipt import; any exception is logged, and logout runs whether
    ''' or not the import failed.
    ''' </summary>
    Sub Generuj_Dokumenty()

        If Form1.TSB_I_KPA.Checked Then
            Try

                ' logowanie automatyczne do importu do cdn
                If JK_Bibliotekax_4.Module_OPT.JK_CDN_LogowanieAutomatyczne("KB;HA", Nothing) Then
                    ' The button is checked a second time after the automatic login, which may
                    ' take a while, so unchecking it in the meantime skips the import.
                    If Form1.TSB_I_KPA.Checked = True Then
                        'generuje dokumenty
                        Dim Sklep_rejestr As String

                        Tablica_Sklepow.Clear()
                        ' The loop runs for x = 1 only, so only the registry value "Sklep01" is
                        ' read. The list is cleared first, which keeps repeated runs from adding
                        ' the same shop twice.
                        For _x = 1 To 1
                            Sklep_rejestr = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Sklep" & Format(_x, "00"), False)
                            Dim Tablica_Sklepow_parametr As String() = Sklep_rejestr.Split(";"c)
                            ' A value is accepted only with exactly four parts and a fourth part
                            ' other than the placeholder text "nazwa bazy danych"; otherwise the
                            ' list stays empty and Importuj_PA does nothing.
                            If Tablica_Sklepow_parametr.Length = 4 Then If Not Tablica_Sklepow_parametr(3) = "nazwa bazy danych" Then Tablica_Sklepow.Add(Tablica_Sklepow_parametr)
                        Next
                        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("wczytano " & Tablica_Sklepow.Count & " sklepów do PA", False)

                        Importuj_PA()

                    End If


                End If


            Catch ex As Exception
                ' The inner exception message is preferred, as it usually carries the underlying
                ' cause of the failure.
                If Not IsNothing(ex.InnerException) Then
                    JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd: " + ex.InnerException.Message, False)
                Else
                    JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd: " + ex.Message, False)
                End If
            End Try

            ' Logout runs after both success and failure, but only inside the TSB_I_KPA branch.
            JK_Bibliotekax_4.Module_OPT.Wylogowanie()

        End If



    End Sub

    ''' <summary>
    ''' Sets to zero, in the stany_magazynowe table of the "Stany Magazynowe" connection, the rows
    ''' for goods that are out of stock in the given Optima warehouse. Rows are only updated; goods
    ''' with no row are just reported.
    ''' </summary>
    Private Sub Wysylaj_Stany_Zeruj(ByVal _Magazyn_id As Integer, ByVal czy_konfiguracja As Boolean, ByVal _magazyn As String)
        Tablica_Stanow.Clear()
        ' Same four-part format and placeholder check as the shop entries, so a malformed value
        ' leaves Tablica_Stanow empty and the loop below does nothing.
        Dim Sklep_rejestr As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Stany Magazynowe", False)
        Dim Tablica_Sklepow_parametr As String() = Sklep_rejestr.Split(";"c)
        If Tablica_Sklepow_parametr.Length = 4 Then If Not Tablica_Sklepow_parametr(3) = "nazwa bazy danych" Then Tablica_Stanow.Add(Tablica_Sklepow_parametr)
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("wczytano " & Tablica_Stanow.Count & " baz stanów magazynoweych", False)

        Dim _Status_Print As String = Form1.TSL_Status.Text
        Form1.Refresh()
        Form1.TSL_Status.Text = "Zerowanie stanów magazynowych..."
        Form1.TS_Lewy.Refresh()
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
        Dim _ok As Boolean = False
        Dim cala_macierz As New ArrayList

        'bazy
        For Each elem_Baza_Stany In Tablica_Stanow
            My.Application.DoEvents()
            Form1.TSL_Status.Text = "Łączenie z bazą : " & elem_Baza_Stany(3).ToString
            Form1.TS_Lewy.Refresh()
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
            My.Application.DoEvents()
            Dim _Nazwa_tabeli As String
            Dim co As String 'tablica_kolumn
            Dim filtr As String
            Dim _Column_to_Order As String
            co = "CDN.Towary.Twr_Kod"
            _Nazwa_tabeli = "CDN.DefAtrybuty INNER JOIN CDN.TwrAtrybuty ON CDN.DefAtrybuty.DeA_DeAId = CDN.TwrAtrybuty.TwA_DeAId RIGHT OUTER JOIN CDN.Towary ON CDN.TwrAtrybuty.TwA_TwrId = CDN.Towary.Twr_TwrId"
            _Column_to_Order = "CDN.Towary.Twr_Kod "
            ' In SQL, AND binds tighter than OR, so a good is picked when its available quantity
            ' for today in warehouse _Magazyn_id is zero, or when it has the configured attribute
            ' with a value other than TAK. The RIGHT OUTER JOIN keeps goods without attributes,
            ' which can only pass through the zero-stock branch.
            filtr = "(ISNULL ((SELECT ISNULL(TwI_Dostepne, 0) AS TwI_Dostepne FROM dbo.JK_Dostepne_MAG_TWR('" & Format(Now, "yyyy-MM-dd") & "', " & _Magazyn_id & ", CDN.Towary.Twr_TwrId) AS JK_Dostepne_MAG_TWR_1), 0) = 0) OR (UPPER(ISNULL(CDN.TwrAtrybuty.TwA_WartoscTxt, N'')) <> N'TAK') AND (CDN.DefAtrybuty.DeA_Kod = '" & Tekst_MSSQL(JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Atrybut z wartością TAK oznaczający że należy wysyłać stan magazynowy", False).ToUpper.Trim) + "')"
            ' A good with several attribute rows can appear more than once; each repeat just sets
            ' the same zero again.
            Dim _Towary As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select(co, _Nazwa_tabeli, filtr, _Column_to_Order, False, 0)
            Dim _stany_magazynowe As DataTable = Nothing
            For Each element As DataRow In _Towary.Rows

                ' The row is matched on both the warehouse name and the product code, both escaped
                ' for MySQL.
                _stany_magazynowe = Tabela_Select_MySQL("* ", "stany_magazynowe", "stmag_magazyn='" & Tekst_MySQL(_magazyn) & "' and stmag_kodtowaru='" & Tekst_MySQL(element("Twr_Kod")) & "'", "", elem_Baza_Stany(0).ToString, elem_Baza_Stany(1).ToString, elem_Baza_Stany(2).ToString, elem_Baza_Stany(3).ToString)


                If _stany_magazynowe.Rows.Count > 0 Then
                    Form1.TSL_Status.Text = "#PZerowanie stanów magazynowych (" & element("Twr_Kod") & ") w bazie " & elem_Baza_Stany(3).ToString
                    ' Writes quantity 0 together with the current local time as the update date.
                    Dim tekst As String = ("update `stany_magazynowe` set `stmag_ilosc`=" + (0).ToString() + " , " & "stmag_data=" + ("'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "'") + " " + " WHERE " + "`stmag_magazyn`='" + Tekst_MySQL(_magazyn) + "' and " + ("`stmag_kodtowaru` = " + ("'" & Tekst_MySQL(element("Twr_Kod")) & "'") + ""))

                    Module_MySQL.Tabela_WykonajPolecenie_MySQL(tekst, elem_Baza_Stany(0).ToString, elem_Baza_Stany(1).ToString, elem_Baza_Stany(2).ToString, elem_Baza_Stany(3).ToString)
                Else
                    ' No row is inserted for a good that is missing in MySQL; only the check is
                    ' logged.
                    Form1.TSL_Status.Text = "(Zerowanie stanów) - Sprawdzam towar " & element("Twr_Kod") & " w bazie " & elem_Baza_Stany(3).ToString

                End If
                Form1.TS_Lewy.Refresh()
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
                My.Application.DoEvents()

            Next
        Next


        Form1.TSL_Status.Text = "Status " & IIf(Form1.TSB_C.Checked = True, " - czuwanie ", " - czuwanie wstrzymane") 'status importu
        Form1.TS_Lewy.Refresh()
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
    End Sub

    ''' <summary>
    ''' Same selection of goods as Wysylaj_Stany_Zeruj, but it writes to the Sklep01 database,
    ''' zeroing ps_product_attribute and ps_stock_available for every combination whose reference
    ''' equals the Optima product code.
    ''' </summary>
    Private Sub Wysylaj_Stany_Zeruj2(ByVal _Magazyn_id As Integer, ByVal czy_konfiguracja As Boolean, ByVal _magazyn As String)
        Tablica_Stanow.Clear()
        Dim Sklep_rejestr As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Sklep01", False)
        Dim Tablica_Sklepow_parametr As String() = Sklep_rejestr.Split(";"c)
        If Tablica_Sklepow_parametr.Length = 4 Then If Not Tablica_Sklepow_parametr(3) = "nazwa bazy danych" Then Tablica_Stanow.Add(Tablica_Sklepow_parametr)
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("wczytano " & Tablica_Stanow.Count & " baz stanów magazynoweych", False)

        Dim _Status_Print As String = Form1.TSL_Status.Text
        Form1.Refresh()
        Form1.TSL_Status.Text = "Zerowanie stanów magazynowych..."
        Form1.TS_Lewy.Refresh()
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
        Dim _ok As Boolean = False
        Dim cala_macierz As New ArrayList

        'bazy
        For Each elem_Baza_Stany In Tablica_Stanow
            My.Application.DoEvents()
            Form1.TSL_Status.Text = "Łączenie z bazą : " & elem_Baza_Stany(3).ToString
            Form1.TS_Lewy.Refresh()
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
            My.Application.DoEvents()
            Dim _Nazwa_tabeli As String
            Dim co As String 'tablica_kolumn
            Dim filtr As String
            Dim _Column_to_Order As String
            co = "CDN.Towary.Twr_Kod"
            _Nazwa_tabeli = "CDN.DefAtrybuty INNER JOIN CDN.TwrAtrybuty ON CDN.DefAtrybuty.DeA_DeAId = CDN.TwrAtrybuty.TwA_DeAId RIGHT OUTER JOIN CDN.Towary ON CDN.TwrAtrybuty.TwA_TwrId = CDN.Towary.Twr_TwrId"
            _Column_to_Order = "CDN.Towary.Twr_Kod "
            filtr = "(ISNULL ((SELECT ISNULL(TwI_Dostepne, 0) AS TwI_Dostepne FROM dbo.JK_Dostepne_MAG_TWR('" & Format(Now, "yyyy-MM-dd") & "', " & _Magazyn_id & ", CDN.Towary.Twr_TwrId) AS JK_Dostepne_MAG_TWR_1), 0) = 0) OR (UPPER(ISNULL(CDN.TwrAtrybuty.TwA_WartoscTxt, N'')) <> N'TAK') AND (CDN.DefAtrybuty.DeA_Kod = '" & Tekst_MSSQL(JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Atrybut z wartością TAK oznaczający że należy wysyłać stan magazynowy", False).ToUpper.Trim) + "')"
            Dim _Towary As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select(co, _Nazwa_tabeli, filtr, _Column_to_Order, False, 0)
            Dim _stany_magazynowe As DataTable = Nothing
            For Each element As DataRow In _Towary.Rows

                ' Only the existence of a combination with this reference is checked; the
                ' warehouse name is not used in this variant.
                _stany_magazynowe = Tabela_Select_MySQL(" reference ", "ps_product_attribute", "reference='" & Tekst_MySQL(element("Twr_Kod")) & "'", "", elem_Baza_Stany(0).ToString, elem_Baza_Stany(1).ToString, elem_Baza_Stany(2).ToString, elem_Baza_Stany(3).ToString)


                If _stany_magazynowe.Rows.Count > 0 Then
                    Form1.TSL_Status.Text = "#PZerowanie stanów magazynowych (" & element("Twr_Kod") & ") w bazie " & elem_Baza_Stany(3).ToString
                    ' Sets quantity 0 on every combination with this reference.
                    Dim tekst As String = ("update `ps_product_attribute` set `quantity`=" + (0).ToString()) +
                                (" WHERE  `reference` = " + "'" + Tekst_MySQL(element("Twr_Kod")) + "'")

                    Module_MySQL.Tabela_WykonajPolecenie_MySQL(tekst, elem_Baza_Stany(0).ToString, elem_Baza_Stany(1).ToString, elem_Baza_Stany(2).ToString, elem_Baza_Stany(3).ToString)

                    ' The subquery takes one combination id (LIMIT 1), so when several
                    ' combinations share the reference only one ps_stock_available row is zeroed.
                    Dim tekst2 As String = ("UPDATE `ps_stock_available` SET `quantity`=" + (0).ToString()) +
                                (" WHERE `ps_stock_available`.`id_product_attribute` = (SELECT `ps_product_attribute`.`id_product_attribute` FROM `ps_product_attribute` WHERE `reference` = '" + Tekst_MySQL(element("Twr_Kod")) + "' LIMIT 1)")

                    Module_MySQL.Tabela_WykonajPolecenie_MySQL(tekst2, elem_Baza_Stany(0).ToString, elem_Baza_Stany(1).ToString, elem_Baza_Stany(2).ToString, elem_Baza_Stany(3).ToString)
                Else
                    Form1.TSL_Status.Text = "(Zerowanie stanów) - Sprawdzam towar " & element("Twr_Kod") & " w bazie " & elem_Baza_Stany(3).ToString

                End If
                Form1.TS_Lewy.Refresh()
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
                My.Application.DoEvents()

            Next
        Next


        Form1.TSL_Status.Text = "Status " & IIf(Form1.TSB_C.Checked = True, " - czuwanie ", " - czuwanie wstrzymane") 'status importu
        Form1.TS_Lewy.Refresh()
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
    End Sub

    ''' <summary>
    ''' Copies today's available quantity in warehouse _Magazyn_id, for each good with the
    ''' configured attribute set to TAK, into stany_magazynowe of the "Stany Magazynowe" connection:
    ''' an existing row for the warehouse and code is updated, otherwise a new row is inserted.
    ''' </summary>
    Private Sub Wysylaj_Stany(ByVal _Magazyn_id As Integer, ByVal czy_konfiguracja As Boolean, ByVal _magazyn As String)
        Tablica_Stanow.Clear()
        Dim Sklep_rejestr As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Stany Magazynowe", False)
        Dim Tablica_Sklepow_parametr As String() = Sklep_rejestr.Split(";"c)
        If Tablica_Sklepow_parametr.Length = 4 Then If Not Tablica_Sklepow_parametr(3) = "nazwa bazy danych" Then Tablica_Stanow.Add(Tablica_Sklepow_parametr)
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("wczytano " & Tablica_Stanow.Count & " baz stanów magazynoweych", False)

        Dim _Status_Print As String = Form1.TSL_Status.Text
        Form1.Refresh()
        Form1.TSL_Status.Text = "Wysyłanie stanów magazynowych..."
        Form1.TS_Lewy.Refresh()
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
        Dim _ok As Boolean = False
        Dim cala_macierz As New ArrayList

        'bazy
        For Each elem_Baza_Stany In Tablica_Stanow
            My.Application.DoEvents()
            Form1.TSL_Status.Text = "Łączenie z bazą : " & elem_Baza_Stany(3).ToString
            Form1.TS_Lewy.Refresh()
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
            My.Application.DoEvents()
            Dim _Nazwa_tabeli As String
            Dim co As String 'tablica_kolumn
            Dim filtr As String
            Dim _Column_to_Order As String

            ' The available quantity comes from the dbo.JK_Dostepne_MAG_twr function for today's
            ' date, and ISNULL turns a missing result into 0.
            co = " Twr_Kod, Twr_TwrID, Twr_JM , isnull(( select ISNULL(TwI_Dostepne, 0) AS TwI_Dostepne from dbo.JK_Dostepne_MAG_twr('" & Format(Now, "yyyy-MM-dd") & "', " & _Magazyn_id & ", twr_twrid ) ),0) as TwI_Dostepne"
            _Nazwa_tabeli = "CDN.DefAtrybuty INNER JOIN CDN.TwrAtrybuty ON CDN.DefAtrybuty.DeA_DeAId = CDN.TwrAtrybuty.TwA_DeAId RIGHT OUTER JOIN CDN.Towary ON CDN.TwrAtrybuty.TwA_TwrId = CDN.Towary.Twr_TwrId"

            _Column_to_Order = "CDN.Towary.Twr_Kod "
            ' The selection is the reverse of the zeroing routines: only goods whose configured
            ' attribute reads TAK are sent.
            filtr = " (UPPER(ISNULL(CDN.TwrAtrybuty.TwA_WartoscTxt, N'')) = N'TAK') AND (CDN.DefAtrybuty.DeA_Kod = '" & Tekst_MSSQL(JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Atrybut z wartością TAK oznaczający że należy wysyłać stan magazynowy", False).ToUpper.Trim) + "')"
            Dim _Towary As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select(co, _Nazwa_tabeli, filtr, _Column_to_Order, czy_konfiguracja, 0)
            Dim _stany_magazynowe As DataTable = Nothing
            For Each element As DataRow In _Towary.Rows
                _stany_magazynowe = Tabela_Select_MySQL("* ", "stany_magazynowe", "stmag_magazyn='" & Tekst_MySQL(_magazyn) & "' and stmag_kodtowaru='" & Tekst_MySQL(element("Twr_Kod")) & "'", "", elem_Baza_Stany(0).ToString, elem_Baza_Stany(1).ToString, elem_Baza_Stany(2).ToString, elem_Baza_Stany(3).ToString)

                'UPDATE/INSERT

                If _stany_magazynowe.Rows.Count > 0 Then
                    Form1.TSL_Status.Text = "Aktualizacja stanów magazynowych (" & element("Twr_Kod") & ") w bazie " & elem_Baza_Stany(3).ToString
                    ' ToString follows the current culture, which may write a decimal comma; the
                    ' comma is replaced so MySQL reads a number, e.g. "12,5" becomes 12.5.
                    Dim tekst As String = ("update `stany_magazynowe` set `stmag_ilosc`=" + (element("TwI_Dostepne").ToString().Replace(",", ".")) + " , " & "stmag_data=" + ("'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "'") + " " + " WHERE " + "`stmag_magazyn`='" + Tekst_MySQL(_magazyn) + "' and " + ("`stmag_kodtowaru` = " + ("'" & Tekst_MySQL(element("Twr_Kod")) & "'") + ""))

                    Module_MySQL.Tabela_WykonajPolecenie_MySQL(tekst, elem_Baza_Stany(0).ToString, elem_Baza_Stany(1).ToString, elem_Baza_Stany(2).ToString, elem_Baza_Stany(3).ToString)
                Else
                    Form1.TSL_Status.Text = "Dopisanie nowego stanu magazynowego (" & element("Twr_Kod") & ") w bazie " & elem_Baza_Stany(3).ToString
                    ' A new row gets the code, the unit, the quantity with its comma changed to a
                    ' dot, the current time and the warehouse name; the text values are escaped
                    ' for MySQL.
                    JK_Bibliotekax_4.Module_MySQL.Tabela_WykonajPolecenie_MySQL("INSERT INTO `stany_magazynowe` (stmag_kodtowaru,stmag_jm,stmag_ilosc,stmag_data,stmag_magazyn) VALUES (" & ("'" & Tekst_MySQL(element("Twr_Kod")) & "',") & ("'" & Tekst_MySQL(element("Twr_JM")) & "'" & ",") & (element("TwI_Dostepne").ToString().Replace(",", ".")) & ",'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "','" & Tekst_MySQL(_magazyn) & "')", elem_Baza_Stany(0).ToString, elem_Baza_Stany(1).ToString, elem_Baza_Stany(2).ToString, elem_Baza_Stany(3).ToString)

                End If
                Form1.TS_Lewy.Refresh()
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
                My.Application.DoEvents()
            Next
        Next


        Form1.TSL_Status.Text = "Status " & IIf(Form1.TSB_C.Checked = True, " - czuwanie ", " - czuwanie wstrzymane") 'status importu
        Form1.TS_Lewy.Refresh()
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
    End Sub

    ''' <summary>
    ''' Sends the same quantities as Wysylaj_Stany to the Sklep01 database, matching combinations by
    ''' reference and updating both ps_product_attribute and ps_stock_available; codes without a
    ''' combination are skipped, with no insert.
    ''' </summary>
    Private Sub Wysylaj_Stany2(ByVal _Magazyn_id As Integer, ByVal czy_konfiguracja As Boolean, ByVal _magazyn As String)
        Tablica_Stanow.Clear()
        Dim Sklep_rejestr As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Sklep01", False)
        Dim Tablica_Sklepow_parametr As String() = Sklep_rejestr.Split(";"c)
        If Tablica_Sklepow_parametr.Length = 4 Then If Not Tablica_Sklepow_parametr(3) = "nazwa bazy danych" Then Tablica_Stanow.Add(Tablica_Sklepow_parametr)
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("wczytano " & Tablica_Stanow.Count & " baz stanów magazynoweych", False)

        Dim _Status_Print As String = Form1.TSL_Status.Text
        Form1.Refresh()
        Form1.TSL_Status.Text = "Wysyłanie stanów magazynowych..."
        Form1.TS_Lewy.Refresh()
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
        Dim _ok As Boolean = False
        Dim cala_macierz As New ArrayList

        'bazy
        For Each elem_Baza_Stany In Tablica_Stanow
            My.Application.DoEvents()
            Form1.TSL_Status.Text = "Łączenie z bazą : " & elem_Baza_Stany(3).ToString
            Form1.TS_Lewy.Refresh()
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
            My.Application.DoEvents()
            Dim _Nazwa_tabeli As String
            Dim co As String 'tablica_kolumn
            Dim filtr As String
            Dim _Column_to_Order As String

            co = " Twr_Kod, Twr_TwrID, Twr_JM , isnull(( select ISNULL(TwI_Dostepne, 0) AS TwI_Dostepne from dbo.JK_Dostepne_MAG_twr('" & Format(Now, "yyyy-MM-dd") & "', " & _Magazyn_id & ", twr_twrid ) ),0) as TwI_Dostepne"
            _Nazwa_tabeli = "CDN.DefAtrybuty INNER JOIN CDN.TwrAtrybuty ON CDN.DefAtrybuty.DeA_DeAId = CDN.TwrAtrybuty.TwA_DeAId RIGHT OUTER JOIN CDN.Towary ON CDN.TwrAtrybuty.TwA_TwrId = CDN.Towary.Twr_TwrId"

            _Column_to_Order = "CDN.Towary.Twr_Kod "
            filtr = " (UPPER(ISNULL(CDN.TwrAtrybuty.TwA_WartoscTxt, N'')) = N'TAK') AND (CDN.DefAtrybuty.DeA_Kod = '" & Tekst_MSSQL(JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Atrybut z wartością TAK oznaczający że należy wysyłać stan magazynowy", False).ToUpper.Trim) + "')"
            Dim _Towary As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select(co, _Nazwa_tabeli, filtr, _Column_to_Order, czy_konfiguracja, 0)
            Dim _stany_magazynowe As DataTable = Nothing
            For Each element As DataRow In _Towary.Rows
                ' Only the existence of a combination with this reference decides whether both
                ' updates run.
                _stany_magazynowe = Tabela_Select_MySQL(" reference ", "ps_product_attribute", "reference ='" & Tekst_MySQL(element("Twr_Kod")) & "'", "", elem_Baza_Stany(0).ToString, elem_Baza_Stany(1).ToString, elem_Baza_Stany(2).ToString, elem_Baza_Stany(3).ToString)

                If _stany_magazynowe.Rows.Count > 0 Then
                    Form1.TSL_Status.Text = "Aktualizacja stanów magazynowych (" & element("Twr_Kod") & ") w bazie " & elem_Baza_Stany(3).ToString
                    ' Every combination with this reference gets the quantity, after the same
                    ' comma-to-dot change as in Wysylaj_Stany.
                    Dim tekst As String = ("update `ps_product_attribute` set `quantity`=" + (element("TwI_Dostepne").ToString().Replace(",", "."))) +
                                (" " +
                                 " WHERE  `reference` = " + "'" + Tekst_MySQL(element("Twr_Kod")) + "'")

                    Module_MySQL.Tabela_WykonajPolecenie_MySQL(tekst, elem_Baza_Stany(0).ToString, elem_Baza_Stany(1).ToString, elem_Baza_Stany(2).ToString, elem_Baza_Stany(3).ToString)

                    ' As in the zeroing variant, only the stock row of the first combination found
                    ' by the subquery is updated.
                    Dim tekst2 As String = ("UPDATE `ps_stock_available` SET `quantity`=" + (element("TwI_Dostepne").ToString().Replace(",", "."))) +
                                (" WHERE `ps_stock_available`.`id_product_attribute` = (SELECT `ps_product_attribute`.`id_product_attribute` FROM `ps_product_attribute` WHERE `reference` = '" + Tekst_MySQL(element("Twr_Kod")) + "' LIMIT 1)")

                    Module_MySQL.Tabela_WykonajPolecenie_MySQL(tekst2, elem_Baza_Stany(0).ToString, elem_Baza_Stany(1).ToString, elem_Baza_Stany(2).ToString, elem_Baza_Stany(3).ToString)
                End If


                Form1.TS_Lewy.Refresh()
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
                My.Application.DoEvents()
            Next
        Next


        Form1.TSL_Status.Text = "Status " & IIf(Form1.TSB_C.Checked = True, " - czuwanie ", " - czuwanie wstrzymane") 'status importu
        Form1.TS_Lewy.Refresh()
        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis(Form1.TSL_Status.Text, False)
    End Sub

    ''' <summary>
    ''' The &amp; "" turns Nothing and DBNull into an empty string. Backslashes are then doubled and
    ''' single quotes doubled, so O'Neil\A becomes O''Neil\\A inside a quoted MySQL literal.
    ''' </summary>
    Private Function Tekst_MySQL(ByVal wartosc As Object) As String
        Return (wartosc & "").ToString.Replace("\", "\\").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Only single quotes are doubled, since T-SQL does not treat backslash as an escape; Nothing
    ''' and DBNull become an empty string.
    ''' </summary>
    Private Function Tekst_MSSQL(ByVal wartosc As Object) As String
        Return (wartosc & "").ToString.Replace("'", "''")
    End Function

End Module
