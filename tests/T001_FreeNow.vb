Imports Xunit
Imports JK_Bibliotekax_4
Imports JK_FreeNow2JPK_VAT

''' <summary>
''' 001: a user loads a FreeNow export, checks it in the grid and writes the JPK_VAT file.
''' </summary>
Public Class T001_FreeNow

    ''' <summary>
    ''' Every test in this class writes into this one temp folder. Plik_CSV always uses the same
    ''' file name there, so each new export overwrites the previous one.
    ''' </summary>
    Private Shared ReadOnly Katalog As String = IO.Path.Combine(IO.Path.GetTempPath(), "t001")
    ''' <summary>
    ''' The header is kept with commas only. Plik_CSV swaps each comma for the separator in the
    ''' registry, so data rows must be written with that separator already in place.
    ''' </summary>
    Private Const Naglowek As String = "Invoice Number,Issue Date,First Name,Last Name,Passenger Address,Net Amount,Tax Amount"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test. It puts the file
    ''' type back to CSV and the separator back to a comma, so a test that switches to ";" or XLS
    ''' does not carry that into the next test.
    ''' </summary>
    Public Sub New()
        IO.Directory.CreateDirectory(Katalog)
        JK_Rejestry.Rejestr_Zapisz("Obsługa plików <CSV/XLS>", "CSV", False)
        JK_Rejestry.Rejestr_Zapisz("CSV rozdzielane znakiem", ",", False)
    End Sub

    Private Function Plik_CSV(ByVal ParamArray _Wiersze As String()) As String
        Dim _Plik As String = IO.Path.Combine(Katalog, "eksport [03].csv")
        ' The separator is read when the file is written, not when the class is built. After a
        ' test stores ";", the header comes out as "Invoice Number;Issue Date;…" and matches rows
        ' that already use ";". UTF8Encoding(True) writes a byte-order mark in front of the text.
        IO.File.WriteAllText(_Plik, Naglowek.Replace(",", JK_Rejestry.Rejestr_Odczytaj("CSV rozdzielane znakiem", False)) & vbCrLf & String.Join(vbCrLf, _Wiersze), New Text.UTF8Encoding(True))
        Return _Plik
    End Function

    ''' <summary>
    ''' Opens Form1 as the program does and runs the user's steps on it.
    ''' </summary>
    Private Function Z_Oknem(ByVal _Kroki As Action(Of Form1), Optional ByVal _Odpowiedz As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        ' The form lives only for the steps; Using disposes it once they return. The answer
        ' function goes to Uruchom, and the tests search the returned list for message texts.
        Return Uruchom(Sub()
                           Using _Forma As New Form1
                               ' Show comes before the steps so the form's Load work has already
                               ' run. That work sets the title and the DEMO notice, which the
                               ' first test reads.
                               _Forma.Show()
                               _Kroki(_Forma)
                           End Using
                       End Sub, _Odpowiedz)
    End Function

    <Fact>
    Public Sub Start_pokazuje_okno_i_informacje_o_wersji_demo()
        Dim _Tytul As String = ""
        Dim _Okna = Z_Oknem(Sub(f) _Tytul = f.Text)
        Assert.StartsWith("FreeNow 2 JPK VAT [DEMO ver.", _Tytul)
        Assert.Contains(_Okna, Function(t) t.Contains("Wersja DEMO eksportuje dokumenty od pierwszego dnia miesiąca do dziesiątego"))
    End Sub

    <Fact>
    Public Sub Wczytaj_CSV_pokazuje_wiersze_w_kolumnach_formatki()
        ' The first row quotes an address that contains a comma. If the quote were ignored, that
        ' comma would shift every later field, and Net Amount would read " Długa 1" instead of
        ' "100.00". The second row has an empty address and a date with no time.
        Dim _Plik As String = Plik_CSV("FN/1,2024-03-02 10:15,Jan,Żak,""Kraków, Długa 1"",100.00,23.00", "FN/2,2024-03-05,Anna,Nowak,,50.00,4.00")
        Dim _Przycisk As String = "", _Komorki As New List(Of String)
        ' One step routine is shared by both loads. It reads only the first grid row, through
        ' three named columns.
        Dim _Wczytaj As Action(Of Form1) = Sub(f)
                                               f.Button_Wczytaj.PerformClick()
                                               ' The button text and its enabled state are joined
                                               ' into one string, so one assertion checks that the
                                               ' row count (2) reached the caption.
                                               _Przycisk = f.Button_Zapisz.Text & "|" & f.Button_Zapisz.Enabled
                                               For Each _Kolumna As String In {"DGV_Dok_NumerPelny", "DGV_Dok_LastName", "DGV_Dok_Netto"}
                                                   _Komorki.Add(f.DGV_Dok.Rows(0).Cells(_Kolumna).Value.ToString)
                                               Next
                                           End Sub
        ' Wybierz_Plik(_Plik) answers the windows the click opens. The test depends on it
        ' supplying this path.
        Z_Oknem(_Wczytaj, Wybierz_Plik(_Plik))
        Assert.Equal("Rozpocznij import, liczba faktur + paragonów: 2|True", _Przycisk)
        Assert.Equal({"FN/1", "Żak", "100.00"}, _Komorki)
        ' The separator setting: fields split on a semicolon.
        JK_Rejestry.Rejestr_Zapisz("CSV rozdzielane znakiem", ";", False)
        ' With ";" as the separator, both the unquoted "Gdańsk, Morska 2" and the decimal comma in
        ' "10,50" stay inside single fields.
        _Plik = Plik_CSV("FN/3;2024-03-04;Ewa;Lis;Gdańsk, Morska 2;10,50;2,42")
        ' The list is cleared so the second assertion sees only the cells from the semicolon file.
        _Komorki.Clear()
        Z_Oknem(_Wczytaj, Wybierz_Plik(_Plik))
        ' "10,50" comes back unchanged, so the net amount is kept as the text from the file.
        Assert.Equal({"FN/3", "Lis", "10,50"}, _Komorki)
    End Sub

    <Fact>
    Public Sub Wczytaj_anulowany_zostawia_pusta_liste()
        Dim _Stan As String = ""
        Z_Oknem(Sub(f)
                    f.Button_Wczytaj.PerformClick()
                    _Stan = f.DGV_Dok.Rows.Count & "|" & f.Button_Zapisz.Enabled & "|" & f.Button_Zapisz.Text
                End Sub, Wybierz_Plik(Nothing))
        ' A cancelled choice leaves no rows, a disabled button and the caption without a count.
        Assert.Equal("0|False|Rozpocznij import", _Stan)
    End Sub

    <Fact>
    Public Sub Konfiguracja_XLS_czyta_arkusz_Sheet1_a_bez_niego_pokazuje_blad()
        Dim _Dobry As String = IO.Path.Combine(Katalog, "eksport.xlsx"), _Zly As String = IO.Path.Combine(Katalog, "inny.xlsx")
        ' The good workbook has a sheet named "Sheet1" and one data row. The other workbook names
        ' its sheet "Arkusz", so a reader that looks for "Sheet1" finds nothing there.
        Zapisz_Xlsx(_Dobry, "Sheet1", {"Invoice Number", "Issue Date", "Last Name", "Net Amount", "Tax Amount"}, {"FN/7", "2024-03-04", "Nowak", 10.5, 2.42})
        Zapisz_Xlsx(_Zly, "Arkusz", {"Invoice Number"}, {"FN/8"})
        ' -1 is the starting value. If the steps never run, the later check for 1 fails.
        Dim _Wiersze As Integer = -1
        ' The settings dialog is opened first, so XLS is stored before Wczytaj picks the file.
        ' Kolejno hands the dialogs to Ustaw_XLS and then to the file choice, in that order.
        Dim _Okna = Z_Oknem(Sub(f)
                                f.TSMI_Konfiguracja.PerformClick()
                                f.Button_Wczytaj.PerformClick()
                                _Wiersze = f._DataTable.Rows.Count
                            End Sub, Kolejno(AddressOf Ustaw_XLS, Wybierz_Plik(_Dobry)))
        Assert.Equal("XLS", JK_Rejestry.Rejestr_Odczytaj("Obsługa plików <CSV/XLS>", False))
        Assert.Equal(1, _Wiersze)
        ' No settings step here: the XLS value saved above is still in the registry, so the
        ' sheet-less workbook is read as XLS.
        _Okna = Z_Oknem(Sub(f) f.Button_Wczytaj.PerformClick(), Wybierz_Plik(_Zly))
        ' The error entry must begin with "Błąd|" and name "Sheet1$", the sheet the reader asked
        ' for.
        Assert.Contains(_Okna, Function(t) t.StartsWith("Błąd|") AndAlso t.Contains("Sheet1$"))
    End Sub

    ''' <summary>
    ''' In the settings dialog: sets "Obsługa plików" to XLS and saves.
    ''' </summary>
    Private Function Ustaw_XLS(ByVal _Okno As Form) As DialogResult
        ' Ustaw_XLS is offered every window. Any window that is not a Form_Opcje gets
        ' DialogResult.None and is left alone.
        Dim _Opcje = TryCast(_Okno, Form_Opcje)
        If _Opcje Is Nothing Then Return DialogResult.None
        ' Assert.IsType checks the exact runtime type, so the settings window must be a Form2
        ' itself, not another Form_Opcje.
        Assert.IsType(Of Form2)(_Opcje)
        For Each _Wiersz As DataGridViewRow In _Opcje.DGV_Parametry.Rows
            ' The cell Value is an Object, and it is compared with a string under loose typing.
            ' Only the "Obsługa plików <CSV/XLS>" row gets "XLS".
            If _Wiersz.Cells("Parametr").Value = "Obsługa plików <CSV/XLS>" Then _Wiersz.Cells("Wartosc").Value = "XLS"
        Next
        ' Clicking Zapisz is what writes the value; the registry check after the window closes
        ' depends on it.
        _Opcje.Button_Zapisz.PerformClick()
        Return DialogResult.None
    End Function

    <Fact>
    Public Sub Demo_przestawia_daty_na_1_do_10_dnia_miesiaca()
        Dim _Zakres As String = ""
        Z_Oknem(Sub(f)
                    ' The 17th is outside the first ten days of the month. The form moves both
                    ' pickers to the 1st–10th of March, which gives "2024-03-01..2024-03-10".
                    f.DateTimePicker1.Value = New Date(2024, 3, 17)
                    _Zakres = Format(f.DateTimePicker1.Value, "yyyy-MM-dd") & ".." & Format(f.DateTimePicker2.Value, "yyyy-MM-dd")
                End Sub)
        Assert.Equal("2024-03-01..2024-03-10", _Zakres)
    End Sub

    <Fact>
    Public Sub Zapisz_tworzy_plik_JPK_z_wierszami_z_zakresu()
        ' The three rows are dated 2, 5 and 15 March. With the range set to 1–10 March, only FN/1
        ' and FN/2 should be exported.
        Dim _Plik As String = Plik_CSV("FN/1,2024-03-02,Jan,Żak,Kraków,100.00,23.00", "FN/2,2024-03-05,Anna,Nowak,,50.00,4.00", "FN/3,2024-03-15,Ewa,Lis,,10.00,2.30")
        Dim _Pulpit As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        IO.Directory.CreateDirectory(_Pulpit)
        ' The output name is built from "eksport [03].csv". Each ? in the pattern matches one
        ' bracket. Old files are deleted so Single below finds exactly one.
        For Each _Stary As String In IO.Directory.GetFiles(_Pulpit, "Plik eksport ?03?.csv eksport dnia *.xml") : IO.File.Delete(_Stary) : Next
        Dim _Okna = Z_Oknem(Sub(f)
                                f.Button_Wczytaj.PerformClick()
                                f.DateTimePicker1.Value = New Date(2024, 3, 1)
                                f.Button_Zapisz.PerformClick()
                            End Sub, Kolejno(Wybierz_Plik(_Plik), Wybierz_Pulpit()))
        ' Single throws if the export wrote no file or more than one.
        Dim _Xml = XDocument.Load(IO.Directory.GetFiles(_Pulpit, "Plik eksport ?03?.csv eksport dnia *.xml").Single)
        Dim tns As XNamespace = "http://jpk.mf.gov.pl/wzor/2017/11/13/1113/"
        Dim _Wiersze = _Xml.Root.Elements(tns + "SprzedazWiersz").ToList
        Assert.Equal({"FN/1", "FN/2"}, _Wiersze.Select(Function(w) w.Element(tns + "DowodSprzedazy").Value))
        Assert.Equal("Jan Żak", _Wiersze(0).Element(tns + "NazwaKontrahenta").Value)
        Assert.Equal({"100", "23"}, {_Wiersze(0).Element(tns + "K_19").Value, _Wiersze(0).Element(tns + "K_20").Value})
        ' 23.00 of 100.00 is 23% and 4.00 of 50.00 is 8%, and the two rows land in different field
        ' pairs. Amounts are written without trailing ".00".
        Assert.Equal({"50", "4"}, {_Wiersze(1).Element(tns + "K_17").Value, _Wiersze(1).Element(tns + "K_18").Value})
        Assert.Equal("2", _Xml.Root.Element(tns + "SprzedazCtrl").Element(tns + "LiczbaWierszySprzedazy").Value)
        ' 23 + 4 = 27. FN/3's 2.30 lies outside the range and is not counted.
        Assert.Equal("27", _Xml.Root.Element(tns + "SprzedazCtrl").Element(tns + "PodatekNalezny").Value)
        Assert.Contains(_Okna, Function(t) t.Contains("Zakończono eksport dokumentów."))
    End Sub

End Class
