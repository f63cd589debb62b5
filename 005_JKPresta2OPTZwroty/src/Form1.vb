Imports JK_Bibliotekax_4

''' <summary>
''' Zwroty ze sklepu PrestaShop jako korekty paragonów w Optimie: czuwanie co minutę lub generowanie
''' na żądanie.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Each entry pairs a setting name with its default text. The timer tick reads the returns
    ''' status setting back under the exact same name, so renaming an entry breaks that read.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        JK_Module1.DGV_Par_Dodatkowe = New ArrayList
        JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Sklep01", "adres serwera;użytkownik;hasło;nazwa bazy danych"})
        JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Stany Magazynowe", "adres serwera;użytkownik;hasło;nazwa bazy danych"})
        JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Statusy zamówień ze zwrotem (id, id2, ...)", "7"})
        JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Paragony od dnia (yyyy-mm-dd)", "2020-01-01"})
        JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Oznaczaj pobrane dokumenty", "TAK"})
        JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Kontroluj czy był pobrany dokument", "TAK"})
        JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Przy testach odczytaj ostatnie x zapisów", "100"})
        JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"PA/FA do bufora", "NIE"})
        JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Atrybut z wartością TAK oznaczający że należy wysyłać stan magazynowy", "SKLEP"})
        JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Wymagane moduły Optimy <KB;KB+;HA;HA+;KP;KH;KH+>", "KB;HA"})

        ' These switches are all set before Ustal_Connection runs.
        Module_JK_Tabele._Wspolpraca_Z_Optima = True
        JK_Module1._Bledy_Do_Komunikatu = False
        JK_Module1._Bledy_Do_Logu = True
        JK_Module1._Bledy_Do_Statusu = True
        ' Ustal_Connection reports its result through the form's Tag.
        Ustal_Connection(Me, True)
        ' A False Tag ends the whole process at once with End, before the form is ever shown.
        If Me.Tag = False Then End
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Presta2OPT Zwroty [" & _Licencja_Wersja & " ver." & My.Application.Info.Version.ToString & "]"
        ' Watching starts off, matching TSB_C unchecked, until the button is checked.
        TSL_Status.Text = "Status  - czuwanie wstrzymane"
    End Sub

    Private Sub TSB_C_CheckedChanged(sender As Object, e As EventArgs) Handles TSB_C.CheckedChanged
        ' Enabling the timer starts the minute count again from zero.
        Timer_Czuwanie.Enabled = TSB_C.Checked
        TSL_Status.Text = "Status " & IIf(TSB_C.Checked, " - czuwanie ", " - czuwanie wstrzymane")
    End Sub

    ''' <summary>
    ''' Jedno generowanie; zegar stoi na czas pracy.
    ''' </summary>
    Private Sub Timer_Czuwanie_Tick(sender As Object, e As EventArgs) Handles Timer_Czuwanie.Tick
        ' The timer is stopped for the run so no tick queues up behind a long generation.
        ' Afterwards it restarts only if watching is still checked.
        Timer_Czuwanie.Enabled = False
        ' The status list is read from settings on every run, so an edited value applies from the
        ' next run without a restart.
        GenerujDokumenty.ps_orders_current_state = Rejestr_Odczytaj("Statusy zamówień ze zwrotem (id, id2, ...)", False).Trim
        GenerujDokumenty.Generuj_Dokumenty()
        Timer_Czuwanie.Enabled = TSB_C.Checked
    End Sub

    Private Sub TSB_Generuj_Click(sender As Object, e As EventArgs) Handles TSB_Generuj.Click
        ' A manual run goes through the same tick code. While watching is on, it also restarts the
        ' interval.
        Timer_Czuwanie_Tick(sender, e)
    End Sub

End Class
