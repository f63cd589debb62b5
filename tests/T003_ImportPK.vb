Imports Xunit
Imports JK_Bibliotekax_4

''' <summary>
''' 003: a user reads an accounting sheet and books it in XL as one collective PK decree.
''' </summary>
Public Class T003_ImportPK

    ''' <summary>
    ''' The workbook is written again by every test's constructor.
    ''' </summary>
    Private Shared ReadOnly Arkusz As String = IO.Path.Combine(IO.Path.GetTempPath(), "t003", "zapis.xlsx")
    ''' <summary>
    ''' This prefix marks the decrees the tests create, so the constructor can delete earlier ones
    ''' with LIKE.
    ''' </summary>
    Private Const Naglowek_Opisu As String = "Import PK test"

    ''' <summary>
    ''' This runs before each test. It points at the XL database and writes the settings the form
    ''' reads at start. It adds company 77 with a NIP in dashed form and four journals of types 464
    ''' and 999, one archived and one with a trailing space.
    ''' </summary>
    Public Sub New()
        Baza.Ustaw_Polaczenie(False)
        JK_Rejestry.Rejestr_Zapisz("Nazwa firmy", "Firma Testowa", False)
        JK_Rejestry.Rejestr_Zapisz("Nazwa arkusza", "Zapis księgowy", False)
        JK_Rejestry.Rejestr_Zapisz("Operator", "Admin", False)
        JK_Rejestry.Rejestr_Zapisz("Hasło", "", False)
        JK_Rejestry.Rejestr_Zapisz("Ścieżka do XL-a", AppDomain.CurrentDomain.BaseDirectory, False)
        Baza.SQL("ERPXL_Firma", "DELETE FROM CDN.Firma WHERE Frm_Nazwa1 = @p0; INSERT INTO CDN.Firma (Frm_GIDTyp, Frm_GIDFirma, Frm_NIP, Frm_Nazwa1) VALUES (0, 77, '123-456-78 90', @p0); " &
                               "DELETE FROM CDN.Nazwy WHERE Naz_GIDFirma = 77; INSERT INTO CDN.Nazwy (Naz_GIDTyp, Naz_GIDFirma, Naz_Nazwa, Naz_Archiwalny) VALUES (464, 77, 'PK ', 0), (464, 77, 'RK', 0), (464, 77, 'ARCH', 1), (999, 77, 'INNE', 0); " &
                               "DELETE FROM CDN.DekretyElem WHERE DkE_DkNId IN (SELECT DkN_GIDNumer FROM CDN.DekretyNag WHERE DkN_Opis LIKE @p1); DELETE FROM CDN.DekretyNag WHERE DkN_Opis LIKE @p1",
                 "Firma Testowa", Naglowek_Opisu & "%")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Arkusz))
        Dim _Wiersze As New List(Of Object()) From {New Object() {"Data", "Kwota", "Nr dokumentu", "Konto Wn", "Konto Ma", "Opis"}}
        For _I As Integer = 1 To 8
            ' There are eight rows dated 1–8 May with amounts 10–80. Row 2 has a blank Wn and an
            ' empty Ma account.
            _Wiersze.Add(New Object() {"2024-05-0" & _I, 10 * _I, "FV/" & _I, If(_I = 2, "  ", "400"), If(_I = 2, "", "201"), "pozycja " & _I})
        Next
        ' The sheet name matches the "Nazwa arkusza" value stored above.
        Zapisz_Xlsx(Arkusz, "Zapis księgowy", _Wiersze.ToArray)
    End Sub

    ''' <summary>
    ''' Opens the program's main form (its default instance, as the program starts it) and runs the steps.
    ''' </summary>
    Private Function Z_Oknem(ByVal _Kroki As Action(Of JK_Import_PK_XL.Form1), Optional ByVal _Odpowiedz As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        Return Uruchom(Sub()
                           ' This is the VB default instance, so every test reaches the same
                           ' My.Forms entry.
                           Dim _Forma As JK_Import_PK_XL.Form1 = JK_Import_PK_XL.My.MyProject.Forms.Form1
                           Try
                               _Forma.Show()
                               _Kroki(_Forma)
                           Finally
                               ' Closing in Finally runs even when a step throws, so the next test
                               ' gets a new default instance. Any status window is closed too.
                               _Forma.Close()
                               If Module_Form_Status.Form_Status_Formatka IsNot Nothing Then Module_Form_Status.Form_Status_Formatka.Close()
                           End Try
                       End Sub, _Odpowiedz)
    End Function

    Private Function Status() As String
        ' Without a status window, Status returns an empty string.
        Return If(Module_Form_Status.Form_Status_Formatka Is Nothing, "", Module_Form_Status.Form_Status_Formatka.RichTextBox_Opis.Text)
    End Function

    <Fact>
    Public Sub Start_laczy_z_baza_XL_firma_i_dzienniki()
        Dim _Stan As String = ""
        Dim _Dzienniki = Function(f As JK_Import_PK_XL.Form1) String.Join(",", CType(f.ComboBox_Dziennik.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) r("Naz_Nazwa")))
        Z_Oknem(Sub(f)
                    _Stan = f.Text.StartsWith("Import PK XL [DEMO ver.") & "|" & _Dzienniki(f) & "|" & f.ComboBox_Importuj_Do_Firmy.Enabled
                    ' Selecting RK and moving focus checks that leaving the controls neither
                    ' refills the journal list nor resets the choice.
                    f.ComboBox_Dziennik.SelectedIndex = 1
                    f.DateTimePicker_DataDokumentu.Focus()
                    f.TextBox_Opis.Focus()
                    _Stan &= "|" & _Dzienniki(f) & "|" & f.ComboBox_Dziennik.Text
                End Sub)
        ' Only PK and RK are listed: the trailing space is gone, and the archived and type-999
        ' entries are left out.
        Assert.Equal("True|PK,RK|False|PK,RK|RK", _Stan)
        Assert.Equal(77, JK_Import_PK_XL.JK_CDNXL.GidFirma_XL)
        ' The NIP is stored without dashes or spaces.
        Assert.Equal("1234567890", JK_Rejestry.Rejestr_Odczytaj("NIP", False))
    End Sub

    <Fact>
    Public Sub Wczytaj_i_Zapisz_ksieguje_dekret_zbiorczy_z_pozycjami()
        Dim _Okna = Z_Oknem(Sub(f)
                                f.Button_Wczytaj.PerformClick()
                                ' The first Zapisz click, with no description, only gives the
                                ' prompt; the second one books.
                                f.Button_Zapisz.PerformClick()
                                f.TextBox_Opis.Text = Naglowek_Opisu
                                f.Button_Zapisz.PerformClick()
                            End Sub, Wybierz_Plik(Arkusz))
        ' Of the eight sheet rows, six are read.
        Assert.Contains(_Okna, Function(t) t.Contains("Wczytano rekordów: 6"))
        Assert.Contains(_Okna, Function(t) t.Contains("Uzupełnij Opis dokumentu!"))
        Dim _Dekret As DataTable = Baza.SQL("ERPXL_Firma", "SELECT DkN_GIDNumer, DkN_Dziennik, DkN_Zamkniety, DkN_KwotaDebet FROM CDN.DekretyNag WHERE DkN_Opis = @p0", Naglowek_Opisu)
        ' 10 + 30 + 40 + 50 + 60 + 70 = 260.00, the six amounts booked.
        Assert.Equal({"PK", "1", "260.00"}, {_Dekret.Rows(0)("DkN_Dziennik").ToString, _Dekret.Rows(0)("DkN_Zamkniety").ToString, CDec(_Dekret.Rows(0)("DkN_KwotaDebet")).ToString("0.00", Globalization.CultureInfo.InvariantCulture)})
        Assert.Equal({"FV/1", "FV/3", "FV/4", "FV/5", "FV/6", "FV/7"}, Baza.SQL("ERPXL_Firma", "SELECT DkE_NumerDokumentu FROM CDN.DekretyElem WHERE DkE_DkNId = @p0 ORDER BY DkE_DkEId", _Dekret.Rows(0)(0)).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString))
    End Sub

    <Fact>
    Public Sub Odrzucona_pozycja_kasuje_dekret_a_bledne_logowanie_nic_nie_ksieguje()
        Dim _Status As String = ""
        Z_Oknem(Sub(f)
                    f.TextBox_Opis.Text = Naglowek_Opisu & " odrzucony"
                    ' The table is filled by hand so each call meets exactly one bad input. The
                    ' Data column is typed Date, and the others are Object so they can hold
                    ' DBNull.
                    JK_Import_PK_XL.JK_CDNXL._DataTable = New DataTable
                    For Each _Kolumna As String In {"Data", "Kwota", "Nr dokumentu", "Konto Wn", "Konto Ma", "Opis"}
                        JK_Import_PK_XL.JK_CDNXL._DataTable.Columns.Add(_Kolumna, If(_Kolumna = "Data", GetType(Date), GetType(Object)))
                    Next
                    JK_Import_PK_XL.JK_CDNXL._DataTable.Rows.Add(#5/1/2024#, 10, "FV/1", "400", "201", "dobra")
                    JK_Import_PK_XL.JK_CDNXL._DataTable.Rows.Add(#5/2/2024#, 20, "FV/2", DBNull.Value, DBNull.Value, "bez kont")
                    ' The row with no accounts makes the component decree fail, and the document
                    ' is deleted again.
                    JK_Import_PK_XL.JK_CDNXL.JK_XLDodajDokumentKHZbiorczy()
                    f.TextBox_Opis.Text = Naglowek_Opisu & " bez kwoty"
                    JK_Import_PK_XL.JK_CDNXL._DataTable.Rows.Clear()
                    JK_Import_PK_XL.JK_CDNXL._DataTable.Rows.Add(#5/3/2024#, DBNull.Value, "FV/3", "400", "201", "bez kwoty")
                    ' This time the amount is DBNull, which also ends in a deleted document.
                    JK_Import_PK_XL.JK_CDNXL.JK_XLDodajDokumentKHZbiorczy()
                    ' A wrong password makes the third call fail at login, before anything is
                    ' booked. The constructor puts the password back to empty for the next test.
                    JK_Rejestry.Rejestr_Zapisz("Hasło", "złe", False)
                    f.TextBox_Opis.Text = Naglowek_Opisu & " bez logowania"
                    JK_Import_PK_XL.JK_CDNXL.JK_XLDodajDokumentKHZbiorczy()
                    _Status = Status()
                End Sub)
        Assert.Contains("Błąd (JK_XLDodajDekretSkladowy): 5", _Status)
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(_Status, "Skasowano błędny dokument\.").Count)
        ' The log-out message appears twice, once for each of the two calls that logged in.
        Assert.Equal(2, Text.RegularExpressions.Regex.Matches(_Status, "Wylogowywano poprawnie\.").Count)
        Assert.Contains("Błąd logowania: 3", _Status)
        ' The pattern with a space after the prefix matches all three descriptions used here, and
        ' none of them may remain.
        Assert.Equal(0, Baza.SQL("ERPXL_Firma", "SELECT DkN_GIDNumer FROM CDN.DekretyNag WHERE DkN_Opis LIKE @p0", Naglowek_Opisu & " %").Rows.Count)
    End Sub

End Class
