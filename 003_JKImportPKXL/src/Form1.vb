' A Windows form that imports accounting entries from an Excel sheet and passes them on for
' posting as one collective document in a chosen journal. The constructor connects to the database
' and resolves the company, and it must finish before Load fills the journal list and, by licence
' level, the list of target databases. The file button fills the shared _DataTable from the sheet
' and enables Save. Save needs a description before it hands off to JK_XLDodajDokumentKHZbiorczy.
' Changing the target database reconnects, reloads the journals and disables Save again, so the
' sheet has to be loaded again before saving.
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.Module_JK_Tabele


Imports JK_Bibliotekax_4.Module_JK_SessionInfo
Imports System.IO.Directory
Imports System.Environment
Imports JK_Bibliotekax_4.JK_Rejestry

Imports CDN_Interfejsx_3
Imports System.Data.SqlClient

Public Class Form1

    Public GenerujDokumenty_BLAD As Boolean = False

    Public Form_Status As New JK_Form_Status
    Public JK_Progres As New JK_Progress

    ''' <summary>
    ''' Stays True until Load copies _Czy_Wersja_Demo; while True, Wczytaj_XLS reads at most 6 sheet
    ''' rows.
    ''' </summary>
    Private demo As Boolean = True

    Private _load As Boolean = True

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        demo = _Czy_Wersja_Demo

        SS_Gorny.Visible = True
        SS_Dolny.Visible = True

        Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True, ""), True, ""), False)

        Me.Text = "Import PK XL [" & _Licencja_Wersja & " ver." & My.Application.Info.Version.ToString & "]"
        Me.Refresh()


        ' Lists only non-archived journals of type 464 for GidFirma_XL, which the constructor sets
        ' from the company lookup.
        Dim _DataTable_Dziennik As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select("rtrim(Naz_Nazwa) as Naz_Nazwa", "CDN.Nazwy", "(Naz_GIDTyp = 464) AND (Naz_GIDFirma = " & GidFirma_XL & ") AND (Naz_Archiwalny = 0)", "Naz_Nazwa", False, 0)
        ComboBox_Dziennik.DisplayMember = "Naz_Nazwa"
        ComboBox_Dziennik.DataSource = _DataTable_Dziennik

        DateTimePicker_DataDokumentu.Value = Now

        ComboBox_Importuj_Do_Firmy.Enabled = (_Licencja_WersjaNr > 1)

        ' The configuration button that opens Form2 exists only from licence level 2 upward.
        If _Licencja_WersjaNr > 1 Then
            SS_Dolny.Items.Add("", My.Resources.Resources.KONFIGURACJA_16x16, AddressOf Konfiguracja_Call)
        End If

        ' For levels 2 to 998, the list takes databases for which Sprawdz_Licencje_Bazy returns
        ' False, up to the level number. For example, at level 3 it stops after the third such
        ' database, however many remain.
        If _Licencja_WersjaNr > 1 And _Licencja_WersjaNr < 999 Then ' Jezeli > 1 wersja, wtedy wyswietl spis firm do wyboru
            Call JK_Progres_Pokaz_Center_Form(Me, JK_Progres)
            Dim _DataTable_ListaBaz As DataTable = Tabela_Select("Baz_Nazwa, Baz_NazwaBazy", "CDN.Bazy", "(Baz_Nieaktywna = 0)", "Baz_Nazwa", True, 0)
            My.Application.DoEvents()
            Dim _CTLimit As Integer = 0
            For Each _DataRow As DataRow In _DataTable_ListaBaz.Rows
                My.Application.DoEvents()
                If Sprawdz_Licencje_Bazy(_DataRow("Baz_NazwaBazy"), True) = False Then
                    My.Application.DoEvents()
                    _CTLimit += 1
                    ComboBox_Importuj_Do_Firmy.Items.Add(_DataRow("Baz_Nazwa") & ";" & _DataRow("Baz_NazwaBazy"))
                    If _CTLimit >= _Licencja_WersjaNr Then
                        Exit For
                    End If
                End If
            Next
            My.Application.DoEvents()
            ' The return value is discarded, so this check on the current database does not affect
            ' the list.
            Sprawdz_Licencje_Bazy(_Serwer_Baza, True)
            My.Application.DoEvents()

            ' Setting the index raises SelectedIndexChanged, which reconnects to the first listed
            ' database while the form is still loading.
            If ComboBox_Importuj_Do_Firmy.Items.Count > 0 Then
                ComboBox_Importuj_Do_Firmy.SelectedIndex = 0
            End If

            Call JK_Progres_Ukryj(JK_Progres)
        End If

        ' Level 999 lists every active database without the per-database check or the count limit.
        If _Licencja_WersjaNr = 999 Then ' Jezeli wersja ROZSZERZONA / ADMINISTRATOR, wtedy wyswietl pelny spis firm do wyboru
            Call JK_Progres_Pokaz_Center_Form(Me, JK_Progres)
            My.Application.DoEvents()
            Dim _DataTable_ListaBaz As DataTable = Tabela_Select("Baz_Nazwa, Baz_NazwaBazy", "CDN.Bazy", "(Baz_Nieaktywna = 0)", "Baz_Nazwa", True, 0)

            For Each _DataRow As DataRow In _DataTable_ListaBaz.Rows
                My.Application.DoEvents()
                ComboBox_Importuj_Do_Firmy.Items.Add(_DataRow("Baz_Nazwa") & ";" & _DataRow("Baz_NazwaBazy"))
                My.Application.DoEvents()
            Next

            Call JK_Progres_Ukryj(JK_Progres)
        End If

        My.Application.DoEvents()

        _load = False

        TSL_Status.Visible = True
        TSL_Status.Text = ""

    End Sub

    Public Sub Konfiguracja_Call()
        Dim _Form As New Form2
        _Form.ShowDialog(Me)
    End Sub

    Sub New()
        InitializeComponent()

        ' The later reads of "Nazwa firmy" and "Nazwa arkusza" use these parameter names.
        MyApp_Par_Dodatkowe.AddNew("Operator", "Admin", "", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Hasło", "", "", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Ścieżka do XL-a", "C:\Program Files (x86)\Comarch ERP XL 2019.3\", "", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Nazwa firmy", "GarlaTo", "", Nothing)
        MyApp_Par_Dodatkowe.AddNew("Nazwa arkusza", "Zapis księgowy", "", Nothing)

        Call JK_Dodaj_Handler_MouseEnter_Leave(Me)

        ' These flags are set before Ustal_Connection, so errors during connection setup go to the
        ' log, to a message and to the status bar.
        _Wspolpraca_Z_Optima = False
        _Wspolpraca_Z_Subiekt = False
        _Bledy_Do_Logu = True
        _Bledy_Do_Komunikatu = True
        _Bledy_Do_Statusu = True

        Call Ustal_Connection(Me, "KB;KP", True)

        ' End stops the whole process, so neither the rest of the constructor nor Load runs when
        ' Tag is False here.
        If Me.Tag = False Then
            End
        End If

        ' Apostrophes in the stored company name are doubled to keep the SQL literal valid. When
        ' several companies share the name, the row with the highest Frm_GidNumer is used. If no
        ' row matches, GidNumer_XL and GidFirma_XL keep their earlier values.
        Dim _DT As DataTable = Tabela_Select(" top(1) Frm_GidFirma, Frm_GidNumer, Frm_NIP", "CDN.Firma", "(Frm_Nazwa1 = '" & Replace(JK_Rejestry.Rejestr_Odczytaj("Nazwa firmy", False), "'", "''") & "')", " Frm_GidNumer DESC", False, 0)

        If _DT.Rows.Count > 0 Then
            ' Dashes and spaces are stripped before the NIP is saved, for example "123-456 78"
            ' becomes "12345678".
            Call Rejestr_Zapisz("NIP", Replace(Replace(_DT.Rows(0)("Frm_NIP"), "-", ""), " ", ""), False)
            GidNumer_XL = CInt(_DT.Rows(0)("Frm_GidNumer"))
            GidFirma_XL = CInt(_DT.Rows(0)("Frm_GidFirma"))
        End If
    End Sub

    Private Sub Wczytaj_XLS()
        ' A fresh table and a disabled Save mean a failed or cancelled load never leaves old rows
        ' ready to save.
        _DataTable = New DataTable
        Button_Zapisz.Enabled = False
        OpenFileDialog1.Filter = "Excel 2007|*.xlsx|Excel 97-2003|*.xls"
        OpenFileDialog1.FileName = "*.xlsx"
        OpenFileDialog1.ShowDialog()
        Me.Refresh()

        FileName = OpenFileDialog1.SafeFileName ' Przypisanie zmiennej nazwy pliku - bez -> \ folder


        ' A cancelled dialog leaves the "*.xlsx" pattern as FileName, so this check skips the
        ' import.
        If OpenFileDialog1.FileName <> "*.xls" And OpenFileDialog1.FileName <> "*.xlsx" Then

            Call JK_Progres_Pokaz_Center_Form(Me, JK_Progres)

            Try
                ' HDR=YES makes the first sheet row the column names, which the [Konto Wn] and
                ' [Konto Ma] filter below depends on.
                Dim ConStr As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName & ";Extended Properties='Excel 12.0;HDR=YES';"
                ' The sheet name comes from the "Nazwa arkusza" parameter with "$" appended. Only
                ' rows with a non-blank debit or credit account are read.
                Dim sql As String = "SELECT " & IIf(demo, " TOP  6 ", "") & " * FROM [" & Rejestr_Odczytaj("Nazwa arkusza", False) & "$] where RTRIM(LTRIM([Konto Wn])) <> '' or RTRIM(LTRIM([Konto Ma])) <> ''"
                Using Con As OleDbConnection = New OleDbConnection(ConStr)
                    Con.Open()
                    Dim MyCmd As New OleDbCommand(sql, Con)
                    Dim adapter As New OleDbDataAdapter(MyCmd)
                    adapter.Fill(_DataTable)

                    adapter.Dispose()
                    MyCmd.Dispose()
                    Con.Close()
                    Con.Dispose()
                End Using

                ' Reached only when Fill succeeds; after an exception, Save stays disabled.
                Button_Zapisz.Enabled = True

                Call JK_Progres_Ukryj(JK_Progres)

                Call JK_Komunikat(_Tlo.Ciemny, _Ikona.Informacja, "Informacja", "||Wczytano rekordów: " & _DataTable.Rows.Count, "", _Button_Ikona.OK, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak)

            Catch ex As Exception
                Call JK_Progres_Ukryj(JK_Progres)
                Call JK_Komunikat(_Tlo.Jasny, _Ikona.Zamknij, "Błąd", ex.Message, "", _Button_Ikona.OK, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak)
            End Try

            ' The grid is bound even after a failure, and then shows the empty or partly filled
            ' table.
            DataGridView1.AutoGenerateColumns = True
            DataGridView1.DataSource = _DataTable

            Call JK_Progres_Ukryj(JK_Progres)
        End If
    End Sub

    Private Sub Dodaj_PK()

    End Sub

    Private Sub Button_Wczytaj_Click(sender As Object, e As EventArgs) Handles Button_Wczytaj.Click
        Wczytaj_XLS()
        ' This check runs after loading, so a file loaded with no journals available still leaves
        ' Save disabled.
        If ComboBox_Dziennik.Items.Count = 0 Then
            Call JK_Komunikat(_Tlo.Jasny, _Ikona.Zamknij, "Uwaga!", "||Brak dostępnych dzienników księgowych, import NIE jest możliwy!", "", _Button_Ikona.OK, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak)
            Button_Zapisz.Enabled = False
        End If
    End Sub

    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click
        ' A description made only of spaces counts as empty and blocks the save.
        If TextBox_Opis.Text.Trim <> "" Then
            JK_XLDodajDokumentKHZbiorczy()
        Else
            Call JK_Komunikat(_Tlo.Jasny, _Ikona.Informacja, "", "||Uzupełnij Opis dokumentu!", "", _Button_Ikona.OK, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak)
        End If
    End Sub

    Private Sub ComboBox_Importuj_Do_Firmy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Importuj_Do_Firmy.SelectedIndexChanged
        Dim _DataTable_Dziennik As DataTable
        If _Licencja_WersjaNr > 1 Then
            Dim _Tekst As String = ComboBox_Importuj_Do_Firmy.Text
            Dim _ConnectionString As String
            Dim _Tab() As String
            _Tab = _Tekst.Split(";"c)
            ' The item text is "display name;database name", and only the database name after the
            ' semicolon is used as the catalog.
            _ConnectionString = "Data Source=" & _Serwer & ";Initial Catalog=" & _Tab(1) & ";" & IIf(_Serwer_Integrated_Security, "Integrated Security=True", "user id=" & _Serwer_User & ";password=" & _Serwer_Haslo).ToString
            ' Errors from closing the previous connection are ignored so that a switch can go
            ' ahead even when no usable connection existed.
            Try
                Connection_Baza.Close()
            Catch ex As Exception
            End Try
            Connection_Baza = New SqlConnection(_ConnectionString)
            Connection_Baza.Open()
            Tabela_WykonajPolecenie_Baza_Command = New SqlCommand
            Tabela_WykonajPolecenie_Baza_Command.Connection = Connection_Baza
            Tabela_WykonajPolecenie_Baza_Command.CommandTimeout = 15
            Tabela_WykonajPolecenie_Baza_Command.CommandType = CommandType.Text
            Tabeal_STAT()
        End If
        ' GidFirma_XL does not change when the database is switched, so the journal filter keeps
        ' the company resolved in the constructor.
        _DataTable_Dziennik = Tabela_Select("rtrim(Naz_Nazwa) as Naz_Nazwa", "CDN.Nazwy", "(Naz_GIDTyp = 464) AND (Naz_GIDFirma = " & GidFirma_XL & ") AND (Naz_Archiwalny = 0)", "Naz_Nazwa", False, 0)
        ComboBox_Dziennik.DisplayMember = "Naz_Nazwa"
        ComboBox_Dziennik.DataSource = _DataTable_Dziennik
        ' Rows read while connected to the previous database cannot be saved until the sheet is
        ' loaded again.
        Button_Zapisz.Enabled = False
    End Sub

    Private Sub DateTimePicker_DataDokumentu_LostFocus(sender As Object, e As EventArgs) Handles DateTimePicker_DataDokumentu.LostFocus
        ' As at Load, archived journals are left out, and the chosen journal stays chosen.
        Dim _Dziennik As String = ComboBox_Dziennik.Text
        Dim _DataTable_Dziennik As DataTable = Tabela_Select("rtrim(Naz_Nazwa) as Naz_Nazwa", "CDN.Nazwy", "(Naz_GIDTyp = 464) AND (Naz_GIDFirma = " & GidFirma_XL & ") AND (Naz_Archiwalny = 0)", "Naz_Nazwa", False, 0)
        ComboBox_Dziennik.DisplayMember = "Naz_Nazwa"
        ComboBox_Dziennik.DataSource = _DataTable_Dziennik
        ComboBox_Dziennik.Text = _Dziennik
    End Sub
End Class
