Imports Xunit
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.Module_JK_Tabele

''' <summary>
''' 002: the library's SQL layer against the SQL Server stand-in, as the programs call it.
''' </summary>
Public Class T002_Tabele

    ''' <summary>
    ''' The result is whatever Ustal_Connection puts in the form's Tag, turned into a Boolean on
    ''' return. A Tag left as Nothing gives False.
    ''' </summary>
    Private Function Polacz(ByVal _Optima As Boolean, Optional ByVal _Odpowiedz As Func(Of Form, DialogResult) = Nothing) As Boolean
        Dim _Tag As Object = Nothing
        Uruchom(Sub()
                    Using _Forma As New Form
                        Ustal_Connection(_Forma, True)
                        _Tag = _Forma.Tag
                    End Using
                End Sub, _Odpowiedz)
        Return _Tag
    End Function

    <Fact>
    Public Sub Polaczenie_z_rejestru_i_zapytania_w_kazdej_formie()
        ' False selects the connection whose database is ERPXL_Firma, as the assertion on
        ' _Serwer_Baza below shows.
        Baza.Ustaw_Polaczenie(False)
        ' Dropping the table first lets CREATE succeed on every run.
        Baza.SQL("ERPXL_Firma", "IF OBJECT_ID(N'[dbo].[T_Tabele]') IS NOT NULL DROP TABLE dbo.T_Tabele")
        Assert.True(Polacz(False))
        Assert.Equal("ERPXL_Firma", _Serwer_Baza)
        Assert.True(Tabela_WykonajPolecenie("CREATE TABLE dbo.T_Tabele (Id int IDENTITY(1,1) NOT NULL, Nazwa nvarchar(50) NULL, Kwota decimal(15,2) NULL)"))
        Assert.True(Tabela_WykonajPolecenie("INSERT INTO dbo.T_Tabele (Nazwa, Kwota) VALUES (N'Żółw', 12.5), (N'Ala', 3)", False, 0))
        Assert.Equal(2, Tabela_Select("Nazwa", "dbo.T_Tabele").Rows.Count)
        ' "top(1)" goes in the column list and the two last arguments are WHERE and ORDER BY.
        ' Nazwa DESC ranks "Żółw" before "Ala", and 12.5 × 2 = 25.00.
        Dim _Wynik As DataTable = Tabela_Select("top(1) Nazwa, Kwota * 2 as Podwojna", "dbo.T_Tabele", "Kwota > 1", "Nazwa DESC")
        ' The comma is replaced so the check holds under a culture that writes a decimal comma.
        Assert.Equal({"Żółw", "25.00"}, {_Wynik.Rows(0)("Nazwa"), _Wynik.Rows(0)("Podwojna").ToString.Replace(",", ".")})
        Assert.Equal("ERPXL_Firma", Tabela_Select("Baz_NazwaBazy", "CDN.Bazy", "Baz_Nazwa = 'Firma'", "", True, 0).Rows(0)(0))
        ' 12.5 + 3 = 15.5.
        Assert.Equal(15.5D, CDec(Tabela_WykonajPolecenie_ExecuteReader("select sum(Kwota) as Suma from dbo.T_Tabele").Rows(0)("Suma")))
    End Sub

    <Fact>
    Public Sub Blad_polecenia_trafia_do_statusu_i_logu_a_nastepne_polecenie_go_czysci()
        Baza.Ustaw_Polaczenie(False)
        Assert.True(Polacz(False))
        ' Errors are routed to the status window and the log only, with no message box that would
        ' stop the test.
        JK_Module1._Bledy_Do_Komunikatu = False
        JK_Module1._Bledy_Do_Statusu = True
        JK_Module1._Bledy_Do_Logu = True
        Dim _Log As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Bledy.log")
        ' The log is deleted first so its text comes only from this test.
        IO.File.Delete(_Log)
        Dim _Tabela As DataTable = Nothing
        Uruchom(Sub() _Tabela = Tabela_Select("*", "dbo.Nie_Ma_Takiej"))
        ' A failing SELECT returns an empty table, not Nothing.
        Assert.Equal(0, _Tabela.Rows.Count)
        Assert.Contains("Nie_Ma_Takiej", JK_Module1._Bledy_Ostatni_Komunikat)
        Assert.Contains("Nie_Ma_Takiej", Module_Form_Status.Form_Status_Formatka.RichTextBox_Opis.Text)
        Assert.DoesNotContain("#C", Module_Form_Status.Form_Status_Formatka.RichTextBox_Opis.Text)
        Assert.Contains("Nie_Ma_Takiej", IO.File.ReadAllText(_Log))
        Assert.False(Tabela_WykonajPolecenie("UPDATE dbo.Nie_Ma_Takiej SET x = 1"))
        Assert.True(Tabela_WykonajPolecenie("SELECT 1"))
        ' A command that succeeds clears the last error message left by the failed UPDATE.
        Assert.Equal("", JK_Module1._Bledy_Ostatni_Komunikat)
        ' The status window is closed so it does not stay open into other tests.
        Uruchom(Sub() Module_Form_Status.Form_Status_Zamknij_Okno())
    End Sub

    <Fact>
    Public Sub Okno_polaczenia_pyta_gdy_polaczenie_zawodzi_a_rezygnacja_daje_Tag_False()
        Baza.Ustaw_Polaczenie(True)
        ' The registry names a database that does not exist, so the connection fails and
        ' Form_Polaczenie is shown.
        JK_Rejestry.Rejestr_Zapisz("Serwer_Baza_Akronim", "CDN_Nie_Ma", False)
        JK_Module1._Bledy_Do_Komunikatu = False
        Assert.False(Polacz(True, Function(f) If(TypeOf f Is Form_Polaczenie, DialogResult.Cancel, DialogResult.None)))
        Assert.True(Polacz(True, Function(f)
                                     If Not TypeOf f Is Form_Polaczenie Then Return DialogResult.None
                                     ' The akronim box sits in the window's first container. After
                                     ' CDN_Firma is typed there, AcceptButton retries, the
                                     ' connection succeeds, and the value is saved to the
                                     ' registry.
                                     f.Controls(0).Controls("Serwer_Baza_Akronim").Text = "CDN_Firma"
                                     CType(f, Form_Polaczenie).AcceptButton.PerformClick()
                                     Return DialogResult.None
                                 End Function))
        Assert.Equal("CDN_Firma", JK_Rejestry.Rejestr_Odczytaj("Serwer_Baza_Akronim", False))
    End Sub

    <Fact>
    Public Sub Polaczenie_z_Optima_tworzy_funkcje_stanu_towaru_na_dzien()
        Baza.Ustaw_Polaczenie(True)
        ' The function is dropped so the check shows that connecting to Optima creates it again.
        Baza.SQL("CDN_Firma", "IF OBJECT_ID(N'[dbo].[JK_Dostepne_MAG_TWR]') IS NOT NULL DROP FUNCTION dbo.JK_Dostepne_MAG_TWR")
        Assert.True(Polacz(True))
        Baza.SQL("CDN_Firma", "DELETE FROM CDN.TwrIlosci WHERE TwI_TwrId = 9001; INSERT INTO CDN.TwrIlosci (TwI_TwrId, TwI_MagId, TwI_Data, TwI_Ilosc, TwI_Rezerwacje, TwI_Braki) " &
                              "VALUES (9001, 1, '2024-01-01', 10, 2, 0), (9001, 1, '2024-02-01', 4, 1, 3)")
        Dim _Stan As Func(Of String, DataRow) = Function(d) Tabela_Select("*", "dbo.JK_Dostepne_MAG_TWR('" & d & "', 1, 9001)").Rows.Cast(Of DataRow).FirstOrDefault
        ' On 15 January the 1 January row applies: 10 in stock, 10 − 2 reserved = 8 available, 0
        ' short. On 1 February that day's row applies: 4, 4 − 1 = 3, 3.
        Assert.Equal({10D, 8D, 0D}, {_Stan("2024-01-15")("Ilosc"), _Stan("2024-01-15")("TwI_Dostepne"), _Stan("2024-01-15")("TwI_Braki")})
        Assert.Equal({4D, 3D, 3D}, {_Stan("2024-02-01")("Ilosc"), _Stan("2024-02-01")("TwI_Dostepne"), _Stan("2024-02-01")("TwI_Braki")})
        ' Before the first row there is no stock row, so no row comes back.
        Assert.Null(_Stan("2023-12-31"))
    End Sub

End Class
