' Shows products in DGV_UZ and the ingredients of the selected product in DGV_Surowce, using data
' from the CDN production, goods, warehouse and price tables. The constructor registers the
' adjustable parameters with their defaults and sets up the connection before the form loads.
' Form1_Load builds the ingredient column list, reads the command line and calls Wczytaj_Dane. The
' radio buttons, the refresh button and the filters call Wczytaj_Dane and then
' Wczytaj_Dane_Surowce, which rebuilds the ingredient grid from the array kept in the selected
' product row's Tag. The _load flag keeps the radio handlers idle until Form1_Load has finished.
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne

Imports JK_Bibliotekax_4.JK_Rejestry
Imports JK_Bibliotekax_4.JK_Tabele
Imports JK_Bibliotekax_4.JK_Sortowanie
Imports JK_Bibliotekax_4.Module_JK_SQLe
Imports JK_Bibliotekax_4.JK_Funkcje
Imports JK_Bibliotekax_4.Module_Komunikat
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.JK_Liczby
Imports JK_Bibliotekax_4.Module_JK_Tabele

Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing.Color

Imports System.Windows.Forms
Imports JK_Bibliotekax_4.JK_Papierologia


Imports JK_Bibliotekax_4.Module_JK_Liczby_Slownie

Partial Public Class Form1
    Inherits JK_Bibliotekax_4.Form_Pusta

    ''' <summary>
    ''' Stays True until Form1_Load has built the SELECT text, so radio-button events raised while
    ''' the form is set up do not start a reload.
    ''' </summary>
    Dim _load As Boolean = True
    Dim GenerujDokumenty_BLAD As Boolean = False
    Dim Lista_Zaznaczonych As ArrayList = New ArrayList
    Dim Zaznaczanie As Boolean = False
    Dim Wczytywanie_Danych As Boolean = False
    Dim DGV_UZ_SelectionChanged_Begin As Boolean = False
    ''' <summary>
    ''' The constant columns _ROW_ID_, Receptura, IloscZreki and CenaZreki give each ingredient row
    ''' typed slots for the row id, the recipe name and manually entered quantity and price. The
    ''' value and unit-price columns are appended in Form1_Load.
    ''' </summary>
    Dim Select_Surowce_Wyroby0 As String = " 0 as _ROW_ID_, CDN.ProdReceptury.PdR_Kod, CDN.ProdReceptury.PdR_JM, CDN.ProdReceptury.PdR_TwrId, CDN.ProdReceptury.PdR_Ilosc as IloscSurowca, '' as Receptura, 0.0000 as IloscZreki,  0.00 as CenaZreki, CDN.ProdSkladniki.PdS_TwrId, CDN.ProdSkladniki.PdS_MagId, CDN.ProdSkladniki.PdS_Ilosc, CDN.ProdSkladniki.PdS_Jm,  CDN.ProdSkladniki.PdS_IloscJM , CDN.ProdSkladniki.PdS_IloscJM as PdS_IloscJM0 , CDN.Towary.Twr_Kod, CDN.Towary.Twr_EAN, CDN.Towary.Twr_Nazwa, CDN.Towary.Twr_Typ, CDN.Magazyny.Mag_Symbol, CDN.Towary.Twr_JM, CDN.TwrCeny.TwC_Wartosc, CDN.TwrCeny.TwC_Waluta, TwrCeny_1.TwC_Wartosc AS CenaSurowca"
    Dim Select_Surowce_Wyroby As String = ""
    ''' <summary>
    ''' Unlike From_Surowce_Wyroby, the price table is joined without matching Twr_TwCNumer, so a
    ''' good can yield one row per price record. Here it is only read with top(0), for its column
    ''' layout.
    ''' </summary>
    Dim From_Surowce As String = "CDN.ProdSkladniki INNER JOIN CDN.Towary ON CDN.ProdSkladniki.PdS_TwrId = CDN.Towary.Twr_TwrId INNER JOIN CDN.Magazyny ON CDN.ProdSkladniki.PdS_MagId = CDN.Magazyny.Mag_MagId INNER JOIN CDN.TwrCeny ON CDN.Towary.Twr_TwrId = CDN.TwrCeny.TwC_TwrID INNER JOIN CDN.ProdReceptury ON CDN.ProdSkladniki.PdS_PdRId = CDN.ProdReceptury.PdR_PdRId LEFT OUTER JOIN CDN.Towary AS Towary_1 INNER JOIN CDN.TwrCeny AS TwrCeny_1 ON Towary_1.Twr_TwCNumer = TwrCeny_1.TwC_TwCNumer AND Towary_1.Twr_TwrId = TwrCeny_1.TwC_TwrID ON  CDN.ProdSkladniki.PdS_ProdId = Towary_1.Twr_TwrId"
    Dim From_Surowce_Wyroby As String = "CDN.ProdSkladniki INNER JOIN CDN.Towary ON CDN.ProdSkladniki.PdS_TwrId = CDN.Towary.Twr_TwrId INNER JOIN CDN.Magazyny ON CDN.ProdSkladniki.PdS_MagId = CDN.Magazyny.Mag_MagId INNER JOIN CDN.TwrCeny ON CDN.Towary.Twr_TwrId = CDN.TwrCeny.TwC_TwrID AND CDN.Towary.Twr_TwCNumer = CDN.TwrCeny.TwC_TwCNumer INNER JOIN CDN.ProdReceptury ON CDN.ProdSkladniki.PdS_PdRId = CDN.ProdReceptury.PdR_PdRId LEFT OUTER JOIN CDN.Towary AS Towary_1 INNER JOIN CDN.TwrCeny AS TwrCeny_1 ON Towary_1.Twr_TwCNumer = TwrCeny_1.TwC_TwCNumer AND Towary_1.Twr_TwrId = TwrCeny_1.TwC_TwrID ON  CDN.ProdSkladniki.PdS_ProdId = Towary_1.Twr_TwrId"
    Dim Czy_Wczytywanie_Surowcow As Boolean = False
    Dim _czy_sa_param As Boolean = True
    Dim _Wartosci_Cech As String = ""

    Public Sub New()

        InitializeComponent()

        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe = New ArrayList
        ' Each entry pairs a parameter caption with its default value. The last caption is the
        ' same registry key that Form1_Load reads into _Wartosci_Cech.
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Dodatkowy filtr SQL dokumentów RO", "Twr_Kod like 'Kura%'"})
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Symbol dokumentu PW", "PW"})
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Symbol dokumentu RW", "RW"})
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Symbol magazynu PW", "MAGAZYN"})
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Pokaż KOD <Tak/Nie>", "Tak"})
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Pokaż EAN <Tak/Nie>", "Tak"})
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Czy wyciągać dokumenty z bufora <Tak/Nie>", "Nie"})
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Wymagane moduły Optimy <KB;KB+;HA;HA+;KP;KH;KH+>", "KB;HA+"})
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Wiązać dokumenty <Tak/Nie>", "Nie"})
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Czy zamykać automatycznie okno statusu jak nie ma błędów <Tak/Nie>", "Nie"})
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"SQL wstawiający wartość do cechy PW <SQL # Kod_Cechy ^ SQL2 # Kod_Cechy2 ^ ...>", " select getdate() # Seria ^ select GETDATE() + 100 # Termin "})

        _Wspolpraca_Z_Optima = True
        _Sprawdzac_Wersje = True
        Ustal_Connection(Me, "KB;KP", True)

        ' The program ends at once when the form's Tag is False after Ustal_Connection, so
        ' Sprawdz_Tabele runs only when that check passes.
        If Me.Tag = False Then End

        Sprawdz_Tabele()

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load

        _Czy_Wersja_Demo = _Czy_Wersja_Demo
        Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True), True), False)
        Me.Text = "OPT Produkcja [" & _Licencja_Wersja & " ver." & My.Application.Info.Version.ToString & "]"

        DTP_StanNa.Value = Now

        ' Per-row unit price is TwC_Wartosc * PdS_JMPrzelicznikL / PdS_JMPrzelicznikM, and value
        ' is that times PdS_IloscJM. For example, price 10, converters 1 and 4, quantity 2 gives
        ' cena 2.5 and Wartosc 5.
        Select_Surowce_Wyroby = Select_Surowce_Wyroby0 & " , (CDN.ProdSkladniki.PdS_IloscJM * CDN.TwrCeny.TwC_Wartosc * CDN.ProdSkladniki.PdS_JMPrzelicznikL / CDN.ProdSkladniki.PdS_JMPrzelicznikM) as Wartosc, " &
                              "CDN.TwrCeny.TwC_Wartosc * CDN.ProdSkladniki.PdS_JMPrzelicznikL / CDN.ProdSkladniki.PdS_JMPrzelicznikM as cena "

        ' Cleared before Wczytaj_Dane so that radio-button changes made from here on trigger
        ' reloads.
        _load = False

        _Wartosci_Cech = Rejestr_Odczytaj("SQL wstawiający wartość do cechy PW <SQL # Kod_Cechy ^ SQL2 # Kod_Cechy2 ^ ...>", False).Trim

        Parameters = Command()

        ' A run with no command-line arguments is marked as having no parameters.
        If Parameters.ToString.Trim = "" Then _czy_sa_param = False

        Wczytaj_Dane()

    End Sub

    Private Sub RadioButton_UZ_ALL_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_UZ_ALL.CheckedChanged
        If _load Then Exit Sub

        If RadioButton_UZ_ALL.Checked Then
            ' Switching mode discards the list of marked rows before both grids are reloaded.
            Lista_Zaznaczonych = New ArrayList


            Wczytaj_Dane()
            Wczytaj_Dane_Surowce()


        End If

    End Sub

    Private Sub RadioButton_UZ_BrakSurowca_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_UZ_BrakSurowca.CheckedChanged
        If _load Then Exit Sub

        If RadioButton_UZ_BrakSurowca.Checked Then
            Lista_Zaznaczonych = New ArrayList


            Wczytaj_Dane()
            Wczytaj_Dane_Surowce()

        End If

    End Sub

    Private Sub RadioButton_UZ_BrakSurowcaNaDzien_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_UZ_BrakProduktuNaDzien.CheckedChanged
        If _load Then Exit Sub

        If RadioButton_UZ_BrakProduktuNaDzien.Checked Then
            ' The date picker is usable only in the "missing on a date" mode and is disabled again
            ' when another mode is chosen.
            DTP_StanNa.Enabled = True
            Lista_Zaznaczonych = New ArrayList

            Wczytaj_Dane()
            Wczytaj_Dane_Surowce()
        Else
            DTP_StanNa.Enabled = False
        End If
    End Sub

    Private Sub DTP_StanNa_ValueChanged(sender As Object, e As EventArgs) Handles DTP_StanNa.ValueChanged


        ' Only the product list is reloaded here; the ingredient grid keeps what it shows until
        ' the next Wczytaj_Dane_Surowce call.
        If RadioButton_UZ_BrakProduktuNaDzien.Checked Then Wczytaj_Dane()

    End Sub

    Private Sub Button_Odswiez_Click(sender As Object, e As EventArgs) Handles Button_Odswiez.Click
        If JK_Komunikat(_Tlo.MEDIUM, _Ikona.PYTANIE, "", "||Odświeżenie listy spowoduje skasowanie zmian w recepturach!||Wszystkie receptury zostaną przywrócone do wartości domyślnych!", "Odśwież",, "Nie odświeżaj", , True) = Windows.Forms.DialogResult.OK Then

            ' The multiplier goes back to 1 and the extra amount to 0, matching the promise in the
            ' dialog that recipes return to their defaults.
            NumericUpDown_Wielokrotnosc.Value = 1
            NumericUpDown_Wielokrotnosc_DOD.Value = 0
            Lista_Zaznaczonych = New ArrayList

            Wczytaj_Dane()

            ' With no product row selected, the following Wczytaj_Dane_Surowce takes its
            ' no-selection branch and empties the ingredient grid.
            DGV_UZ.ClearSelection()
            Wczytaj_Dane_Surowce()
        End If

    End Sub

    Private Sub Button_Filtruj_UZ_Click(sender As Object, e As EventArgs) Handles Button_Filtruj_UZ.Click
        Dim i As Integer

        For Each dgv As DataGridViewRow In DGV_UZ.Rows
            ' InStr returns 0 when the text is absent. An empty filter returns 1, so every row
            ' stays visible. A row is hidden only when the text is in neither the document number
            ' nor the name.
            i = InStr(dgv.Cells("DGV_UZ_NumerPelny").Value.ToString.ToUpper, TextBox_UZ_Filtruj.Text.Trim.ToUpper) + InStr(dgv.Cells("DGV_UZ_Nazwa").Value.ToString.ToUpper, TextBox_UZ_Filtruj.Text.Trim.ToUpper)

            If i = 0 Then ' jak nie ma w wierszu 
                dgv.Visible = False

            Else

                dgv.Visible = True

            End If

        Next

        DGV_UZ.Refresh()

        ' Rebuilds the ingredient grid for whatever product row is still selected after rows were
        ' shown or hidden.
        Wczytaj_Dane_Surowce()

    End Sub

    Private Sub Button_Filtruj_Towary_Click(sender As Object, e As EventArgs) Handles Button_Filtruj_Surowce.Click
        Wczytaj_Dane_Surowce()

    End Sub

    Private Sub Wczytaj_Dane_Surowce()

        Dim ds_surowce As DataTable, ds_surowce2 As DataTable
        Dim Filtruj As String
        Dim dr_Receptura() As DataRow
        Dim dr_Filtr() As DataRow

        ' True only while this method rebuilds the ingredient grid.
        Czy_Wczytywanie_Surowcow = True

        ' top(0) returns no rows but gives the column layout, so ds_surowce2 starts as an empty
        ' table with the right columns whenever no recipe rows are available.
        ds_surowce = Tabela_Select(" top(0) " & Select_Surowce_Wyroby, From_Surowce) 'wyświetlam same nazwy kolumn z  dgv_towary

        ds_surowce2 = ds_surowce.Copy

        DGV_Surowce.AutoGenerateColumns = False
        DGV_Surowce.Columns("DGV_Surowce_Receptura").Visible = False

        If DGV_UZ.SelectedRows.Count > 0 Then

            ' The recipe list is refilled from Tag(5) and the current recipe is taken from Tag(6)
            ' only while DGV_UZ_SelectionChanged_Begin is True; other calls keep the combo box as
            ' it is.
            If DGV_UZ_SelectionChanged_Begin = True Then
                ComboBox_Receptura.Items.Clear()

                For Each Nazwa_Receptury As String In DGV_UZ.SelectedRows(0).Tag(5)

                    ComboBox_Receptura.Items.Add(Nazwa_Receptury)


                Next

                ComboBox_Receptura.Text = DGV_UZ.SelectedRows(0).Tag(6)

            Else

            End If


            ' Tag(0) holds the selected product's recipe rows as a DataRow array.
            dr_Receptura = DGV_UZ.SelectedRows(0).Tag(0)

            ' CopyToDataTable cannot build a table from an empty array, so an empty recipe keeps
            ' the empty schema copy instead.
            If dr_Receptura.Count > 0 Then

                ds_surowce2 = dr_Receptura.CopyToDataTable

                DGV_Surowce.DataSource = ds_surowce2


            Else

            End If

            If TextBox_Surowce_Filtruj.Text.Trim <> "" Then

                ' Doubling single quotes keeps the text inside the quoted literal of the Select
                ' expression. The filter runs on this product's table, empty when its recipe is.
                Filtruj = TextBox_Surowce_Filtruj.Text.Trim.Replace("'", "''")

                dr_Filtr = ds_surowce2.Select(" Receptura like  '%" & Filtruj & "%' or " &
                                                                                                   "Twr_Kod like '%" & Filtruj & "%' or " &
                                                                                                   "Twr_EAN like '%" & Filtruj & "%' or " &
                                                                                                   "Twr_Nazwa like '%" & Filtruj & "%' or " &
                                                                                                   "Mag_Symbol like '%" & Filtruj & "%' ")

                ' Clone keeps the columns but drops the rows, so a filter with no matches shows an
                ' empty grid with intact headers.
                If dr_Filtr.Length > 0 Then
                    ds_surowce2 = dr_Filtr.CopyToDataTable
                Else
                    ds_surowce2 = ds_surowce2.Clone
                End If

            End If


            ' Set again here so the grid shows the filtered table when a filter was applied.
            DGV_Surowce.DataSource = ds_surowce2


            For Each dgv As DataGridViewRow In DGV_Surowce.Rows


                If dgv.Cells("DGV_Surowce_Receptura").Value = "z ręki" Then 'jak z ręki to kolumny inne niż ilość i cena z ręki oznaczam na niebiesko

                    For Each ce As DataGridViewCell In dgv.Cells

                        If DGV_Surowce.Columns(ce.ColumnIndex).Name <> "DGV_Surowce_IloscZreki" And DGV_Surowce.Columns(ce.ColumnIndex).Name <> "DGV_Surowce_CenaZreki" Then ce.Style.BackColor = LightBlue

                    Next

                End If

                ' A manual price or quantity is used only when it is above zero; otherwise the
                ' recipe price or quantity is used, and the product is rounded to 2 places away
                ' from zero. For example, CenaZreki 0 and Cena 2.345 with IloscZreki 3 gives 2.345
                ' * 3 = 7.035, stored as 7.04.
                dgv.Cells("DGV_Surowce_Wartosc").Value = Math.Round(IIf(dgv.Cells("DGV_Surowce_CenaZreki").Value > 0, dgv.Cells("DGV_Surowce_CenaZreki").Value, dgv.Cells("DGV_Surowce_Cena").Value) * IIf(dgv.Cells("DGV_Surowce_IloscZreki").Value > 0, dgv.Cells("DGV_Surowce_IloscZreki").Value, dgv.Cells("DGV_Surowce_Ilosc").Value), 2, MidpointRounding.AwayFromZero)

            Next

        Else
            ' With no product row selected, the ingredient grid is unbound and shows nothing.
            DGV_Surowce.DataSource = Nothing

        End If

        ' Leaves no ingredient row highlighted after a rebuild.
        DGV_Surowce.ClearSelection()

        Czy_Wczytywanie_Surowcow = False
    End Sub

End Class
