Imports System.Reflection
Imports Xunit
Imports JK_Bibliotekax_4
Imports JK_OPT_Produkcja_RO

''' <summary>
''' 004: RO orders for products with their recipes, generating RW and PW per checked order.
''' </summary>
Public Class T004_ProdukcjaRO

    ''' <summary>
    ''' Holds the ids that Wyrob creates: product P, components S1 to S3 and warehouses MagA and
    ''' MagB. The tests use them as SQL parameters and in DataTable filters.
    ''' </summary>
    Private Class Dane
        Public P, S1, S2, S3, MagA, MagB As Integer
    End Class

    ''' <summary>
    ''' Every setting the form reads is written here before Z_Oknem opens the form, because the
    ''' values are only read back by the program itself.
    ''' </summary>
    Private Shared Sub Ustaw(ByVal _Klucz As String, ByVal _Wartosc As String)
        JK_Rejestry.Rejestr_Zapisz(_Klucz, _Wartosc, False)
    End Sub

    ''' <summary>
    ''' Product xP (mandatory delivery attributes SERIA, TERMIN; values from the setting), default recipe
    ''' R1 for 2: 3 S1 (price 10; lots 6 for 60, 4 for 48 in A), 1 S2 (2.50; lot 10 for 20 in A), 2 opak
    ''' of S3 (5, 2 per opak; lot 10 for 40 in B); R2 for 8: 1 S1. The list shows products x... only.
    ''' </summary>
    Private Shared Function Wyrob(ByVal _X As String) As Dane
        ' The warehouse codes come from the prefix. For "4S" they are 4SA and 4SB, which is what
        ' the Magazyn column shows once Tekst has stripped Znacznik.
        Dim d As New Dane With {.MagA = Magazyn(_X & "A"), .MagB = Magazyn(_X & "B")}
        ' The two lot pairs give unit prices 60/6 = 10 and 48/4 = 12. The lot grid lists them as
        ' 6x10 and 4x12, and Pobierz picks a lot by exactly these prices.
        d.S1 = Towar(_X & "S1", d.MagA, 10, 6, 60, 4, 48)
        ' The S2 lot of 10 for 20 has a unit cost of 2, while the list price set below is 2.5.
        ' Both figures turn up later as separate S2 RW line values.
        d.S2 = Towar(_X & "S2", d.MagA, 10, 10, 20)
        ' The S3 lot of 10 for 40 is in warehouse B. The recipe asks for 2 opak of 2 pieces each,
        ' so the RW from B carries 4 pieces worth 40.
        d.S3 = Towar(_X & "S3", d.MagB, 10, 10, 40)
        ' These are the list prices (TwC_TwCNumer 1) that fill the Cena column. S3's Cena shows as
        ' 10 because its line is in opak: 5 × 2.
        Baza.SQL("CDN_Firma", "INSERT INTO CDN.TwrCeny (TwC_TwrID, TwC_TwCNumer, TwC_Wartosc) VALUES (@p0, 1, 10), (@p1, 1, 2.5), (@p2, 1, 5)", d.S1, d.S2, d.S3)
        ' The code becomes e.g. 4SP plus Znacznik. With KOD shown and EAN hidden, the order's name
        ' cell reads "[4SP] " + CRLF + "Wyrób".
        d.P = Wstaw("INSERT INTO CDN.Towary (Twr_Kod, Twr_Nazwa, Twr_EAN, Twr_Produkt) VALUES (@p0, 'Wyrób', '590', 1)", _X & "P" & Znacznik)
        ' R1 is the default recipe for 2 pieces. An order of 4 therefore opens with multiplier 4 /
        ' 2 = 2: S1 3 × 2 = 6 (value 60), S2 1 × 2 = 2 (value 5), S3 2 × 2 = 4 opak (value 40).
        Dim _R1 As Integer = Wstaw("INSERT INTO CDN.ProdReceptury (PdR_TwrId, PdR_Kod, PdR_Nazwa, PdR_Ilosc, PdR_Domyslna) VALUES (@p0, 'R1', 'zwykła', 2, 1)", d.P)
        ' R2 is for 8 pieces and is not the default. Choosing it for an order of 4 gives
        ' multiplier 0.5, so S1 becomes 0.5 with value 5.
        Dim _R2 As Integer = Wstaw("INSERT INTO CDN.ProdReceptury (PdR_TwrId, PdR_Kod, PdR_Nazwa, PdR_Ilosc, PdR_Domyslna) VALUES (@p0, 'R2', 'duża', 8, 0)", d.P)
        ' @p4 and @p5 are MagA and MagB. Only the S3 line uses the 'opak' unit with factor 2;
        ' every other line is in szt with factor 1.
        Baza.SQL("CDN_Firma", "INSERT INTO CDN.ProdSkladniki (PdS_PdRId, PdS_TwrId, PdS_MagId, PdS_IloscJM, PdS_Jm, PdS_JMPrzelicznikL) VALUES " &
                              "(@p0, @p1, @p4, 3, 'szt', 1), (@p0, @p2, @p4, 1, 'szt', 1), (@p0, @p3, @p5, 2, 'opak', 2), (@p6, @p1, @p4, 1, 'szt', 1)", _R1, d.S1, d.S2, d.S3, d.MagA, d.MagB, _R2)
        ' Both attributes are marked mandatory for delivery on the product. Each attribute code
        ' carries Znacznik so that its definition is unique to this run.
        For Each _Cecha As String() In {New String() {"SERIA", "1"}, New String() {"TERMIN", "4"}}
            Baza.SQL("CDN_Firma", "INSERT INTO CDN.TwrAtrybuty (TwA_TwrId, TwA_DeAId, TwA_CzyObowiazkowyDostawy) VALUES (@p0, @p1, 1)", d.P,
                     Wstaw("INSERT INTO CDN.DefAtrybuty (DeA_Kod, DeA_Format) VALUES (@p0, @p1)", _Cecha(0) & Znacznik, CInt(_Cecha(1))))
        Next
        ' The LIKE pattern keeps the order list to products whose code starts with the prefix and
        ' ends with Znacznik. An order for "4XP" therefore never shows in a list filtered on "4L".
        Ustaw("Dodatkowy filtr SQL dokumentów RO", "Twr_Kod like '" & _X & "%" & Znacznik & "'")
        ' The value is pairs of "query # attribute code" joined by ^. The two queries yield S-X
        ' and 80000, which appear as SERIA=S-X;TERMIN=80000 in the delivery grid and as the PW's
        ' feature values.
        Ustaw("SQL wstawiający wartość do cechy PW <SQL # Kod_Cechy ^ SQL2 # Kod_Cechy2 ^ ...>", "select 'S-' + 'X' # SERIA" & Znacznik & " ^ select 80000 # termin" & Znacznik)
        Return d
    End Function

    ''' <summary>
    ''' Runs the steps on the program's main form (its default instance). The test process's command
    ''' line is no parameter of the program, so the form is told there is none, as Load tells it.
    ''' </summary>
    Private Shared Function Z_Oknem(ByVal _Kroki As Action(Of Form1), Optional ByVal _Odpowiedz As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        Baza.Ustaw_Polaczenie(True)
        ' The tests search the returned list for message texts, e.g. the multiplier change or the
        ' DEMO refusal. _Odpowiedz lets a test answer a specific window.
        Return Uruchom(Sub()
                           ' Closing the status window first means a later read of
                           ' Form_Status_Formatka shows only what this run produced.
                           Module_Form_Status.Form_Status_Zamknij_Okno()
                           Dim f As Form1 = JK_OPT_Produkcja_RO.My.MyProject.Forms.Form1
                           Try
                               ' The flag must be set before Show, so that loading the form
                               ' already treats the run as having no parameters.
                               Parametr(f, False)
                               f.Show()
                               _Kroki(f)
                           Finally
                               ' The generation test switches the demo flag off mid-run. Restoring
                               ' it in Finally keeps later tests seeing the "[DEMO ver." title.
                               Module_JK_Licencja._Czy_Wersja_Demo = True
                               f.Close()
                               ' Clearing the default instance makes the next call build a new
                               ' Form1 instead of reusing the one closed above.
                               JK_OPT_Produkcja_RO.My.MyProject.Forms.Form1 = Nothing
                           End Try
                       End Sub, _Odpowiedz)
    End Function

    Private Shared Sub Parametr(ByVal f As Form1, ByVal _Jest As Boolean)
        ' The flag is reached by reflection on the private instance field _czy_sa_param. If that
        ' field is renamed, GetField returns Nothing and SetValue throws.
        GetType(Form1).GetField("_czy_sa_param", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, _Jest)
    End Sub

    ''' <summary>Types into the cell as a user does.</summary>
    Private Shared Sub Wpisz(ByVal _Siatka As DataGridView, ByVal _Wiersz As DataGridViewRow, ByVal _Kolumna As String, ByVal _Tekst As String)
        ' Making the cell current and editing it through the EditingControl runs the grid's own
        ' end-edit path. The form therefore parses and validates the raw text, e.g. "3,333" or
        ' "-1", as it would for typed input.
        _Siatka.CurrentCell = _Wiersz.Cells(_Kolumna)
        _Siatka.BeginEdit(True)
        _Siatka.EditingControl.Text = _Tekst
        _Siatka.EndEdit()
    End Sub

    Private Shared Function Tekst(ByVal _Wartosc As Object) As String
        ' Numbers are formatted invariantly with at most four decimals, so 2.50 gives "2.5" and
        ' 60.0000 gives "60". Every other value is concatenated with "". Znacznik is then removed
        ' so the expected strings stay fixed across runs.
        Return If(TypeOf _Wartosc Is Decimal OrElse TypeOf _Wartosc Is Double, CDec(_Wartosc).ToString("0.####", Globalization.CultureInfo.InvariantCulture), _Wartosc & "").Replace(Znacznik, "")
    End Function

    Private Shared Function Lista(ByVal f As Form1) As String
        ' Only visible rows count, because the form's filters hide rows rather than removing them
        ' from the grid.
        Return String.Join(",", f.DGV_UZ.Rows.Cast(Of DataGridViewRow).Where(Function(w) w.Visible).Select(Function(w) Tekst(w.Cells("DGV_UZ_NumerPelny").Value)))
    End Function

    ''' <summary>The components shown, code:column;column..., by code.</summary>
    Private Shared Function Surowce(ByVal f As Form1, ByVal ParamArray _Kolumny As String()) As String
        ' Substring(2) drops the two-character test prefix, so "4SS1" reads as "S1". Sorting makes
        ' the result independent of the grid's row order.
        Return String.Join(" ", f.DGV_Surowce.Rows.Cast(Of DataGridViewRow).Where(Function(w) w.Visible).
                               Select(Function(w) Tekst(w.Cells("DGV_Surowce_Kod").Value).Substring(2) & ":" & String.Join(";", _Kolumny.Select(Function(k) Tekst(w.Cells("DGV_Surowce_" & k).Value)))).OrderBy(Function(t) t))
    End Function

    Private Shared Function Surowiec(ByVal f As Form1, ByVal _Kod As String) As DataGridViewRow
        ' Single throws unless exactly one component code ends with _Kod. Making the row current
        ' also switches the lot grid to that component, which is why tests call this just to
        ' change component.
        Dim _Wiersz As DataGridViewRow = f.DGV_Surowce.Rows.Cast(Of DataGridViewRow).Single(Function(w) Tekst(w.Cells("DGV_Surowce_Kod").Value).EndsWith(_Kod))
        f.DGV_Surowce.CurrentCell = _Wiersz.Cells("DGV_Surowce_Kod")
        Return _Wiersz
    End Function

    ''' <summary>Types the quantity to take from the lot of this price (the first lot for 0).</summary>
    Private Shared Sub Pobierz(ByVal f As Form1, ByVal _Cena As Decimal, ByVal _Ilosc As String)
        ' With _Cena = 0 the first lot is taken; this is used for S2, which has a single lot.
        ' Otherwise the lot is matched on its unit price, e.g. 12 for the 4-for-48 lot.
        Wpisz(f.DGV_Cechy, f.DGV_Cechy.Rows.Cast(Of DataGridViewRow).First(Function(w) _Cena = 0 OrElse CDec(w.Cells("Cena").Value) = _Cena), "DGV_Cechy_IloscDoPobrania", _Ilosc)
    End Sub

    <Fact>
    Public Sub Start_tworzy_obiekty_bazy_a_zamowienie_pokazuje_recepture_cechy_i_partie()
        ' The objects are dropped so the test can show that opening the form creates them again.
        Dim _Obiekty As String() = {"FUNCTION JK_Dostepne_Dostawy2", "FUNCTION JK_Dostepne_Dostawy", "FUNCTION JK_ATR_Data_to_String", "TABLE JK_OPT_Produkcja_RO"}
        ' The type word is dropped, so "TABLE JK_OPT_Produkcja_RO" becomes
        ' OBJECT_ID(N'[dbo].[JK_OPT_Produkcja_RO]') IS NOT NULL.
        Dim _Jest = Function(o As String) "OBJECT_ID(N'[dbo].[" & o.Split(" "c)(1) & "]') IS NOT NULL"
        For Each _Obiekt As String In _Obiekty
            ' The IF guard lets the DROP run on a database where the object does not yet exist.
            Baza.SQL("CDN_Firma", "IF " & _Jest(_Obiekt) & " DROP " & _Obiekt)
        Next
        Dim d As Dane = Wyrob("4S")
        RO("RO/4S/", 0, Nothing, {d.P, d.MagA, 4})
        Ustaw("Pokaż KOD <Tak/Nie>", "Tak")
        Ustaw("Pokaż EAN <Tak/Nie>", "Nie")
        Dim _Stan As New List(Of String)
        Z_Oknem(Sub(f)
                    _Stan.Add(f.Text.StartsWith("OPT Produkcja [DEMO ver.") & "|" & Lista(f) & "|" & Tekst(f.DGV_UZ.Rows(0).Cells("DGV_UZ_Nazwa").Value))
                    ' Selecting the row is what loads the recipe, the components and the delivery
                    ' attributes that the following lines read.
                    f.DGV_UZ.Rows(0).Selected = True
                    _Stan.Add(Tekst(f.NumericUpDown_Wielokrotnosc.Value) & "|" & f.ComboBox_Receptura.Text & "|" & Surowce(f, "JMsurowca", "Ilosc", "Cena", "Wartosc", "Magazyn"))
                    _Stan.Add(String.Join(";", f.DGV_Dostawy.Rows.Cast(Of DataGridViewRow).Select(Function(w) Tekst(w.Cells("DGV_Dostawy_KOD").Value) & "=" & Tekst(w.Cells("DGV_Dostawy_Wartosc").Value))))
                    Surowiec(f, "S1")
                    ' Expected "True|4x12;6x10": the lot grid is visible and holds S1's two lots,
                    ' sorted as text.
                    _Stan.Add(f.DGV_Cechy.Visible & "|" & String.Join(";", f.DGV_Cechy.Rows.Cast(Of DataGridViewRow).Select(Function(w) Tekst(w.Cells("Ilość").Value) & "x" & Tekst(w.Cells("Cena").Value)).OrderBy(Function(t) t)))
                End Sub)
        Assert.Equal({"True|RO/4S/|[4SP] " & vbCrLf & "Wyrób",
                      "2|[R1] zwykła|S1:szt;6;10;60;4SA S2:szt;2;2.5;5;4SA S3:opak;4;10;40;4SB",
                      "SERIA=S-X;TERMIN=80000", "True|4x12;6x10"}, _Stan)
        ' Replacing " IS NOT NULL" with " = object_id" turns the same condition into a sys.objects
        ' filter. Each object must then be counted exactly once.
        Assert.All(_Obiekty, Sub(o) Assert.Equal(1, CInt(Wartosc("SELECT COUNT(*) FROM sys.objects WHERE " & _Jest(o).Replace(" IS NOT NULL", " = object_id")))))
    End Sub

    <Fact>
    Public Sub Lista_widoki_filtry_parametr_i_braki_na_dzien()
        Dim d As Dane = Wyrob("4L")
        ' A1 and A2 stay open and make up the normal list.
        Dim _A1 As Integer = RO("RO/4L/A1", 0, Nothing, {d.P, d.MagA, 4}), _A2 As Integer = RO("RO/4L/A2", 0, Nothing, {d.P, d.MagA, 2})
        Dim _B As Integer = RO("RO/4L/B", 0, Nothing, {d.P, d.MagA, 4})
        ' C gets TrN_ZwroconoCalaIlosc = 3, which is enough to move it into the "stare" list
        ' alongside B.
        Baza.SQL("CDN_Firma", "UPDATE CDN.TraNag SET TrN_ZwroconoCalaIlosc = 3 WHERE TrN_TrNID = @p0", RO("RO/4L/C", 0, Nothing, {d.P, d.MagA, 4}))
        RO("RO/4L/D", 1, Nothing, {d.P, d.MagA, 4})
        ' E's product code starts with 4X, so the 4L filter setting keeps E out of every list
        ' below.
        RO("RO/4L/E", 0, Nothing, {Wstaw("INSERT INTO CDN.Towary (Twr_Kod, Twr_Produkt) VALUES (@p0, 1)", "4XP" & Znacznik), d.MagA, 4})
        ' A shortage of 7 for S1 dated five days ago. The shortage view reads 7 for today and 0
        ' for a date ten days back, before this row.
        Baza.SQL("CDN_Firma", "INSERT INTO CDN.TwrIlosci (TwI_TwrId, TwI_MagId, TwI_Data, TwI_Braki) VALUES (@p0, @p1, @p2, 7)", d.S1, d.MagA, Today.AddDays(-5))
        Dim _Widoki As New List(Of String)
        ' The shortage is read from the DataTable behind the components grid, not from a grid
        ' cell, after the first order has been reselected.
        Dim _Braki = Function(f As Form1) As String
                         f.DGV_UZ.Rows(0).Selected = True
                         Return Tekst(CType(f.DGV_Surowce.DataSource, DataTable).Select("PdS_TwrId = " & d.S1)(0)("Braki"))
                     End Function
        Z_Oknem(Sub(f)
                    ' B is recorded as handled while the form is already open, so it only leaves
                    ' the normal list after Button_Odswiez requeries.
                    Baza.SQL("CDN_Firma", "INSERT INTO JK_OPT_Produkcja_RO (JK_OPT_Produkcja_RO_TrnID, JK_OPT_Produkcja_RO_TwrID, JK_OPT_Produkcja_RO_TreID, JK_OPT_Produkcja_RW_TwrID, " &
                                          "JK_OPT_Produkcja_PW_TwrID) SELECT TrE_TrNId, TrE_TwrId, TrE_TrEID, 0, 0 FROM CDN.TraElem WHERE TrE_TrNId = @p0", _B)
                    f.Button_Odswiez.PerformClick()
                    _Widoki.Add(Lista(f))
                    f.RadioButton_stare.Checked = True
                    _Widoki.Add(Lista(f))
                    ' The answer function cancels the "Przełączenie listy" prompt only while
                    ' _Widoki holds two entries, i.e. for this switch alone. "stare" therefore
                    ' stays checked and the old list stays shown.
                    f.RadioButton_normalne.Checked = True
                    _Widoki.Add(f.RadioButton_stare.Checked & ":" & Lista(f))
                    f.RadioButton_normalne.Checked = True
                    ' The lowercase text still finds RO/4L/A2, so the filter is not
                    ' case-sensitive.
                    f.TextBox_UZ_Filtruj.Text = "4l/a2"
                    f.Button_Filtruj_UZ.PerformClick()
                    _Widoki.Add(Lista(f))
                    f.Button_Odswiez.PerformClick()
                    ' After a refresh the filter still applies, and the grid holds a single row
                    ' rather than hiding the others.
                    _Widoki.Add(f.DGV_UZ.Rows.Count & ":" & Lista(f))
                    f.TextBox_UZ_Filtruj.Text = ""
                    ' The parameter string carries an order id padded with spaces. Together with
                    ' the flag set to True, a refresh lists only that order.
                    f.Parameters = " " & _A1 & " "
                    Parametr(f, True)
                    f.Button_Odswiez.PerformClick()
                    _Widoki.Add(Lista(f))
                    Parametr(f, False)
                    f.RadioButton_UZ_BrakProduktuNaDzien.Checked = True
                    _Widoki.Add(Lista(f) & ":" & _Braki(f))
                    ' Moving the date before the shortage row's date drops S1's shortage from 7 to
                    ' 0, while the list itself stays the same.
                    f.DTP_StanNa.Value = Today.AddDays(-10)
                    _Widoki.Add(Lista(f) & ":" & _Braki(f))
                End Sub, Function(o) If(o.Controls.Cast(Of Control).Any(Function(c) c.Text.Contains("Przełączenie listy")) AndAlso _Widoki.Count = 2, DialogResult.Cancel, DialogResult.None))
        Assert.Equal({"RO/4L/A1,RO/4L/A2", "RO/4L/B,RO/4L/C", "True:RO/4L/B,RO/4L/C", "RO/4L/A2", "1:RO/4L/A2", "RO/4L/A1",
                      "RO/4L/A1,RO/4L/A2:7", "RO/4L/A1,RO/4L/A2:0"}, _Widoki)
    End Sub

    <Fact>
    Public Sub Receptura_mnozniki_ilosci_i_ceny_z_reki_filtr_i_zmiana()
        Dim d As Dane = Wyrob("4R")
        RO("RO/4R/", 0, Nothing, {d.P, d.MagA, 4})
        ' Q: its default recipe has no components; Z: no default recipe, its only one has no components.
        Dim _Q As Integer = Wstaw("INSERT INTO CDN.Towary (Twr_Kod, Twr_Produkt) VALUES (@p0, 1)", "4RQ" & Znacznik), _Z As Integer = Wstaw("INSERT INTO CDN.Towary (Twr_Kod, Twr_Produkt) VALUES (@p0, 1)", "4RZ" & Znacznik)
        Baza.SQL("CDN_Firma", "INSERT INTO CDN.ProdReceptury (PdR_TwrId, PdR_Kod, PdR_Nazwa, PdR_Ilosc, PdR_Domyslna) VALUES (@p0, 'Q', 'pusta', 1, 1), (@p1, 'Z', 'pusta', 1, 0)", _Q, _Z)
        RO("RO/4R/Q", 0, Nothing, {_Q, d.MagA, 2})
        RO("RO/4R/Z", 0, Nothing, {_Z, d.MagA, 2})
        Dim _Stan As New List(Of String)
        Dim _Okna = Z_Oknem(Sub(f)
                                _Stan.Add(Lista(f))
                                f.DGV_UZ.Rows(0).Selected = True
                                f.NumericUpDown_Wielokrotnosc.Value = 3
                                ' Expected per line is Ilosc0 × 3 + 0.5. S1: 3 × 3 + 0.5 = 9.5,
                                ' worth 95. S2: 1 × 3 + 0.5 = 3.5 at 2.5, worth 8.75. S3: 6.5 at
                                ' 10, worth 65.
                                f.NumericUpDown_Wielokrotnosc_DOD.Value = 0.5D
                                _Stan.Add(Surowce(f, "Ilosc0", "Ilosc", "Wartosc"))
                                Wpisz(f.DGV_Surowce, Surowiec(f, "S2"), "DGV_Surowce_IloscZreki", "4")
                                ' S2's value becomes 4 × 3.333 = 13.332, and the grid keeps it as
                                ' 13.33.
                                Wpisz(f.DGV_Surowce, Surowiec(f, "S2"), "DGV_Surowce_CenaZreki", "3,333")
                                ' A negative hand price is refused: S1's CenaZreki stays 0, its
                                ' value stays 95 and the cell turns Red.
                                Wpisz(f.DGV_Surowce, Surowiec(f, "S1"), "DGV_Surowce_CenaZreki", "-1")
                                _Stan.Add(Surowce(f, "IloscZreki", "CenaZreki", "Wartosc") & "|" & Surowiec(f, "S1").Cells("DGV_Surowce_CenaZreki").Style.BackColor.Name)
                                f.DGV_UZ.ClearSelection()
                                ' Reselecting the same order keeps the multipliers 3 and 0.5 and
                                ' the hand-entered S2 value of 13.33. The "s2" filter then shows
                                ' S2 only.
                                f.DGV_UZ.Rows(0).Selected = True
                                f.TextBox_Surowce_Filtruj.Text = "s2"
                                f.Button_Filtruj_Surowce.PerformClick()
                                _Stan.Add(Tekst(f.NumericUpDown_Wielokrotnosc.Value) & ";" & Tekst(f.NumericUpDown_Wielokrotnosc_DOD.Value) & "|" & Surowce(f, "Ilosc", "Wartosc"))
                                f.DGV_UZ.ClearSelection()
                                f.DGV_UZ.Rows(1).Selected = True
                                _Stan.Add(f.ComboBox_Receptura.Text & "|" & Surowce(f, "Ilosc"))
                                f.DGV_UZ.ClearSelection()
                                f.DGV_UZ.Rows(2).Selected = True
                                ' Z has no default recipe, so the recipe is picked from the combo
                                ' box. The expected multiplier is 1 and the list stays empty.
                                f.ComboBox_Receptura.SelectedIndex = 0
                                _Stan.Add(Tekst(f.NumericUpDown_Wielokrotnosc.Value) & "|" & f.ComboBox_Receptura.Text & "|" & Surowce(f, "Ilosc"))
                                f.DGV_UZ.ClearSelection()
                                f.DGV_UZ.Rows(0).Selected = True
                                f.TextBox_Surowce_Filtruj.Text = ""
                                ' Switching order 0 to R2 (for 8) sets the multiplier to 4 / 8 =
                                ' 0.5 and the extra to 0. S1 becomes 0.5 worth 5, and the earlier
                                ' hand values are gone.
                                f.ComboBox_Receptura.SelectedIndex = 1
                                _Stan.Add(Tekst(f.NumericUpDown_Wielokrotnosc.Value) & ";" & Tekst(f.NumericUpDown_Wielokrotnosc_DOD.Value) & "|" & Surowce(f, "Ilosc", "Wartosc"))
                            End Sub)
        Assert.Equal({"RO/4R/,RO/4R/Q,RO/4R/Z", "S1:3;9.5;95 S2:1;3.5;8.75 S3:2;6.5;65", "S1:0;0;95 S2:4;3.333;13.33 S3:0;0;65|Red", "3;0.5|S2:3.5;13.33",
                      "[Q] pusta|", "1|[Z] pusta|", "0.5;0|S1:0.5;5"}, _Stan)
        ' The change from 3 to 0.5 is reported in a window with four decimals and comma
        ' separators.
        Assert.Contains(_Okna, Function(t) t.Contains("Zmieniono wielokrotność receptury") AndAlso t.Contains("z: 3,0000 na: 0,5000"))
    End Sub

    <Fact>
    Public Sub Dodanie_surowca_z_okna_wyboru_i_usuniecie_pozycji_receptury()
        Dim d As Dane = Wyrob("4D")
        RO("RO/4D/", 0, Nothing, {d.P, d.MagA, 4})
        Dim _S4 As Integer = Towar("4DS4", d.MagB, 0), _Q As Integer = Wstaw("INSERT INTO CDN.Towary (Twr_Kod, Twr_Produkt) VALUES (@p0, 1)", "4DQ" & Znacznik)
        Baza.SQL("CDN_Firma", "INSERT INTO CDN.ProdReceptury (PdR_TwrId, PdR_Kod, PdR_Ilosc, PdR_Domyslna) VALUES (@p0, 'Q', 1, 1)", _Q)
        RO("RO/4D/Q", 0, Nothing, {_Q, d.MagA, 1})
        ' S4 costs 12 per piece and has an 'opak' unit of 6 pieces. 1.5 opak picked in the dialog
        ' therefore shows Cena 12 × 6 = 72 and Wartosc 1.5 × 72 = 108.
        Baza.SQL("CDN_Firma", "INSERT INTO CDN.TwrCeny (TwC_TwrID, TwC_TwCNumer, TwC_Wartosc) VALUES (@p0, 1, 12); INSERT INTO CDN.TwrJMZ (TwJZ_TwrID, TwJZ_JM, TwJZ_JMPrzelicznikL) VALUES (@p0, 'opak', 6)", _S4)
        ' Only Form2 is handled here; any other window gets DialogResult.None. The dialog is
        ' filled with product, unit, warehouse 4DB and quantity 1.5, then confirmed with OK.
        Dim _Wybor = Function(_Okno As Form) As DialogResult
                         Dim _Dialog As Form2 = TryCast(_Okno, Form2)
                         If _Dialog Is Nothing Then Return DialogResult.None
                         _Dialog.TextBox_Filtr.Text = "4ds4" & Znacznik
                         _Dialog.DGV_Towary.Rows(0).Selected = True
                         _Dialog.ComboBox_JM.SelectedIndex = _Dialog.ComboBox_JM.FindStringExact("opak")
                         _Dialog.ComboBox_Magazyn.SelectedIndex = _Dialog.ComboBox_Magazyn.FindStringExact("4DB" & Znacznik)
                         _Dialog.NumericUpDown_Ilosc.Value = 1.5D
                         _Dialog.Button_OK.PerformClick()
                         Return DialogResult.None
                     End Function
        Dim _Stan As New List(Of String)
        Z_Oknem(Sub(f)
                    f.DGV_UZ.Rows(0).Selected = True
                    f.Button_Dodaj_Surowiec.PerformClick()
                    ' A component added by hand is marked "z ręki", carries its quantity in
                    ' IloscZreki and has a LightBlue code cell. Recipe lines show an empty
                    ' Receptura and IloscZreki 0.
                    _Stan.Add(Surowce(f, "Receptura", "JMsurowca", "IloscZreki", "Cena", "Wartosc", "Magazyn") & "|" & Surowiec(f, "S4").Cells("DGV_Surowce_Kod").Style.BackColor.Name)
                    Surowiec(f, "S2")
                    f.Button_Usun_Surowiec.PerformClick()
                    Surowiec(f, "S4")
                    f.Button_Usun_Surowiec.PerformClick()
                    f.DGV_UZ.ClearSelection()
                    f.DGV_UZ.Rows(0).Selected = True
                    ' After the order is reselected only S1:6 S3:4 remain. Both the removed recipe
                    ' line S2 and the added S4 stay removed after the reload.
                    _Stan.Add(Surowce(f, "Ilosc"))
                    f.DGV_UZ.ClearSelection()
                    f.DGV_UZ.Rows(1).Selected = True
                    ' The order whose recipe has no components still accepts a hand-added
                    ' component, which then becomes its only row.
                    f.Button_Dodaj_Surowiec.PerformClick()
                    _Stan.Add(Surowce(f, "Receptura", "IloscZreki"))
                End Sub, _Wybor)
        Assert.Equal({"S1:;szt;0;10;60;4DA S2:;szt;0;2.5;5;4DA S3:;opak;0;10;40;4DB S4:z ręki;opak;1.5;72;108;4DB|LightBlue", "S1:6 S3:4", "S4:z ręki;1.5"}, _Stan)
    End Sub

    <Fact>
    Public Sub Partie_przyjmuja_ilosc_do_stanu_partii_i_potrzeby_surowca()
        Dim d As Dane = Wyrob("4P")
        RO("RO/4P/", 0, Nothing, {d.P, d.MagA, 4})
        Dim _Stan As New List(Of String)
        Z_Oknem(Sub(f)
                    Dim _Pobrania = Function() String.Join(";", f.DGV_Cechy.Rows.Cast(Of DataGridViewRow).Select(Function(w) Tekst(w.Cells("Cena").Value) & "=" & Tekst(w.Cells("DGV_Cechy_IloscDoPobrania").Value)).OrderBy(Function(t) t))
                    f.DGV_UZ.Rows(0).Selected = True
                    Surowiec(f, "S1")
                    ' S1 needs 6 (3 × 2). The 8 typed for the price-10 lot is capped at that lot's
                    ' 6. The 1 for the price-12 lot would raise the total to 7, so it becomes 0.
                    Pobierz(f, 10, "8")
                    Pobierz(f, 12, "1")
                    _Stan.Add(_Pobrania())
                    ' 2.5 + 3 = 5.5 fits both the need of 6 and the 4-piece lot, so both are kept.
                    ' Switching to S2 and back shows they survive the switch.
                    Pobierz(f, 10, "2,5")
                    Pobierz(f, 12, "3")
                    Surowiec(f, "S2")
                    Pobierz(f, 0, "-1")
                    Surowiec(f, "S1")
                    _Stan.Add(_Pobrania())
                    ' A negative quantity for the price-12 lot resets it to 0, while the 2.5 on
                    ' the other lot stays.
                    Pobierz(f, 12, "-2")
                    Surowiec(f, "S2")
                    Surowiec(f, "S1")
                    _Stan.Add(_Pobrania())
                End Sub)
        Assert.Equal({"10=6;12=0", "10=2.5;12=3", "10=2.5;12=0"}, _Stan)
    End Sub

    <Fact>
    Public Sub Generuj_w_demo_staje_a_z_licencja_robi_RW_z_partiami_i_PW_z_cechami()
        Dim d As Dane = Wyrob("4G")
        Dim _RO As Integer = RO("RO/4G/A", 0, Nothing, {d.P, d.MagA, 4})
        Dim _Inny As Integer = Wstaw("INSERT INTO CDN.Towary (Twr_Kod, Twr_Produkt) VALUES (@p0, 1)", "4GQ" & Znacznik)
        ' The second product's recipe uses S2, and its mandatory KOLOR attribute has no value in
        ' the feature setting. RO/4G/B is therefore skipped with a warning.
        Baza.SQL("CDN_Firma", "INSERT INTO CDN.ProdSkladniki (PdS_PdRId, PdS_TwrId, PdS_MagId, PdS_IloscJM) VALUES (@p0, @p1, @p2, 1); " &
                              "INSERT INTO CDN.TwrAtrybuty (TwA_TwrId, TwA_DeAId, TwA_CzyObowiazkowyDostawy) VALUES (@p3, @p4, 1)",
                 Wstaw("INSERT INTO CDN.ProdReceptury (PdR_TwrId, PdR_Kod, PdR_Domyslna) VALUES (@p0, 'Q', 1)", _Inny), d.S2, d.MagA, _Inny,
                 Wstaw("INSERT INTO CDN.DefAtrybuty (DeA_Kod) VALUES (@p0)", "KOLOR" & Znacznik))
        RO("RO/4G/B", 0, Nothing, {_Inny, d.MagA, 1})
        RO("RO/4G/C", 0, Nothing, {d.P, d.MagA, 2})
        ' PW documents go to warehouse 4GB, so the PW is later found by TrN_MagZrdId = MagB.
        Ustaw("Symbol magazynu PW", "4GB" & Znacznik)
        Ustaw("Wiązać dokumenty <Tak/Nie>", "Tak")
        Dim _Status As String = "", _Lista As String = ""
        Dim _Okna = Z_Oknem(Sub(f)
                                f.DGV_UZ.Rows(0).Selected = True
                                Surowiec(f, "S1")
                                ' The lots picked for S1 are 2 at price 10 and 4 at price 12. Its
                                ' RW line has two lot links (TraSElem).
                                Pobierz(f, 10, "2")
                                Pobierz(f, 12, "4")
                                Surowiec(f, "S2")
                                Pobierz(f, 0, "1")
                                f.DGV_UZ.Rows(0).Cells("DGV_UZ_Generuj").Value = True
                                f.DGV_UZ.Rows(1).Cells("DGV_UZ_Generuj").Value = True
                                ' Rows 0 and 1 are checked for generation. In demo mode the click
                                ' only shows the DEMO message: the list keeps all three orders and
                                ' S1's stock stays at 10.
                                f.Button_Generuj.PerformClick()
                                _Lista = Lista(f) & "|" & Tekst(Zasob(d.S1))
                                Module_JK_Licencja._Czy_Wersja_Demo = False
                                ' The "s1" component filter only hides rows. The RW lines for S2
                                ' and S3 are still generated below.
                                f.TextBox_Surowce_Filtruj.Text = "s1"
                                f.Button_Generuj.PerformClick()
                                _Status = Module_Form_Status.Form_Status_Formatka.RichTextBox_Opis.Text
                                ' Afterwards only B (skipped) and C (unchecked) remain in the
                                ' list.
                                _Lista &= "|" & Lista(f)
                            End Sub)
        Assert.Contains("Uwaga: Dla dokumentu RO/4G/B" & Znacznik & " nie uzupełniono cech partii dostawy! Pomijam generowanie dokumentu!", _Status)
        Assert.Contains(_Okna, Function(t) t.Contains("Wersja DEMO nie generuje dokumentów!"))
        Assert.Equal("RO/4G/A,RO/4G/B,RO/4G/C|10|RO/4G/B,RO/4G/C", _Lista)
        Dim _Zapis As DataRow = Baza.SQL("CDN_Firma", "SELECT * FROM JK_OPT_Produkcja_RO WHERE JK_OPT_Produkcja_RO_TrnID = @p0", _RO).Rows(0)
        ' Documents of type below 308 that have a line for S1, S3 or P: the RW from A, the RW from
        ' B and the PW.
        Dim _Dokumenty As DataTable = Baza.SQL("CDN_Firma", "SELECT * FROM CDN.TraNag WHERE TrN_TypDokumentu < 308 AND TrN_TrNID IN (SELECT TrE_TrNId FROM CDN.TraElem WHERE TrE_TwrId IN (@p0, @p1, @p2))", d.S1, d.S3, d.P)
        Dim _Dokument = Function(_Warunek As String) _Dokumenty.Select(_Warunek)(0)
        Dim _RW_A As DataRow = _Dokument("TrN_TypDokumentu = 304 AND TrN_MagZrdId = " & d.MagA), _RW_B As DataRow = _Dokument("TrN_TypDokumentu = 304 AND TrN_MagZrdId = " & d.MagB)
        ' The record columns named _TwrID hold document ids. The RW one is resolved to a
        ' TrN_TrNID, and the PW one must equal the PW found by type and warehouse.
        Dim _PW As DataRow = _Dokument("TrN_TypDokumentu = 303 AND TrN_MagZrdId = " & d.MagB), _RW As DataRow = _Dokument("TrN_TrNID = " & CInt(_Zapis("JK_OPT_Produkcja_RW_TwrID")))
        Assert.Equal({3, CInt(_PW(0))}, {_Dokumenty.Rows.Count, CInt(_Zapis("JK_OPT_Produkcja_PW_TwrID"))})
        ' The PW value is the sum of both RWs: 64.5 + 40 = 104.5. RW A's 64.5 is made of S1 60, S2
        ' 2 and S2 2.5.
        Assert.Equal({"64.5", "40", "104.5"}, {Tekst(_RW_A("TrN_RazemNetto")), Tekst(_RW_B("TrN_RazemNetto")), Tekst(_PW("TrN_RazemNetto"))})
        ' Each document's description names the order and the other document's full number, giving
        ' a cross-reference in both directions.
        Assert.Equal({"do: RO/4G/A" & Znacznik & " # " & _PW("TrN_NumerPelny"), "do: RO/4G/A" & Znacznik & " # " & _RW("TrN_NumerPelny")}, {_RW("TrN_Opis"), _PW("TrN_Opis")})
        Dim _Linie = Function(_ID As Integer) String.Join(" ", Baza.SQL("CDN_Firma", "SELECT TrE_TwrId, TrE_IloscJM, TrE_WartoscNetto, (SELECT COUNT(*) FROM CDN.TraSElem WHERE TrS_TrEID = TrE_TrEID) FROM CDN.TraElem " &
                                                                                  "WHERE TrE_TrNId = @p0 ORDER BY TrE_TwrId, TrE_TrEID", _ID).Rows.Cast(Of DataRow).Select(Function(w) String.Join(";", w.ItemArray.Select(AddressOf Tekst))))
        Assert.Equal({d.S1 & ";6;60;2 " & d.S2 & ";1;2;1 " & d.S2 & ";1;2.5;1", d.S3 & ";4;40;1", d.P & ";4;104.5;1"},
                     {_Linie(_RW_A(0)), _Linie(_RW_B(0)), _Linie(_PW(0))})
        ' Stocks after generation: S1 10 − 6 = 4, S2 10 − 2 = 8, S3 10 − 4 = 6, and P gains the 4
        ' produced.
        Assert.Equal({4D, 8D, 6D, 4D}, {Zasob(d.S1), Zasob(d.S2), Zasob(d.S3), Zasob(d.P)})
        Assert.Equal({"S-X", "80000"}, Baza.SQL("CDN_Firma", "SELECT TsC_Cecha1_Wartosc, TsC_Cecha2_Wartosc FROM CDN.TraSElemCechy INNER JOIN CDN.TraSElem ON TsC_TrSID = TrS_TrSID " &
                                                             "INNER JOIN CDN.TraElem ON TrS_TrEID = TrE_TrEID WHERE TrE_TrNId = @p0", _PW(0)).Rows(0).ItemArray)
        ' Exactly one relation links the PW to the RW, with TrR_FaTyp 304.
        Assert.Equal(1, CInt(Wartosc("SELECT COUNT(*) FROM CDN.TraNagRelacje WHERE TrR_TrNId = @p0 AND TrR_FaId = @p1 AND TrR_FaTyp = 304", _PW(0), _RW(0))))
    End Sub

End Class
