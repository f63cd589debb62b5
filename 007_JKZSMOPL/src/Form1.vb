Imports JK_Bibliotekax_4

''' <summary>
''' Lista wysłanych komunikatów ZSMOPL (tabela JK_ZSMOPL) i sprawdzanie ich statusu w usłudze.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' The three entries pair setting names with default text; Module_Ustawienia reads the
    ''' certificate pair back by the same names.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        JK_Module1.DGV_Par_Dodatkowe = New ArrayList
        JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Plik certyfikatu", ""})
        JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Hasło do certyfikatu", ""})
        JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Adres usługi statusu komunikatu", " https://ewa-zsmopl.ezdrowie.gov.pl/cxf/statuskomunikatudmz/"})

        Module_JK_Tabele._Wspolpraca_Z_Optima = False
        JK_Module1._Bledy_Do_Komunikatu = True
        JK_Module1._Bledy_Do_Logu = True
        ' Errors go to a message box and the log but not to the status bar.
        JK_Module1._Bledy_Do_Statusu = False
        Ustal_Connection(Me, True)
        ' If connection setup leaves Tag False, End stops the program before the table check
        ' below.
        If Me.Tag = False Then End

        ' The table is created only when sys.objects has no row for it, so the first run makes it
        ' and later runs skip this. The identity key gives the order used for newest first.
        If Tabela_Select("*", "sys.objects", "object_id = OBJECT_ID(N'[dbo].[JK_ZSMOPL]')").Rows.Count = 0 Then
            Tabela_WykonajPolecenie("CREATE TABLE [dbo].[JK_ZSMOPL]([JK_ZSMOPL_ID] [int] IDENTITY(1,1) NOT NULL PRIMARY KEY, [JK_ZSMOPL_IDWysylki] [nvarchar](50) NOT NULL, " &
                                    "[JK_ZSMOPL_Status] [nvarchar](100) NULL, [JK_ZSMOPL_Uwagi] [nvarchar](max) NULL)")
        End If
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "ZSMOPL [" & _Licencja_Wersja & " ver." & My.Application.Info.Version.ToString & "]"
        Odczytaj()
    End Sub

    Private Sub Odczytaj()
        ' Sorting by ID descending puts the most recently inserted messages at the top.
        DGV_Komunikaty.DataSource = Tabela_Select("JK_ZSMOPL_IDWysylki, JK_ZSMOPL_Status, JK_ZSMOPL_Uwagi", "JK_ZSMOPL", "", "JK_ZSMOPL_ID DESC")
    End Sub

    Private Sub TSB_Odczytaj_Click(sender As Object, e As EventArgs) Handles TSB_Odczytaj.Click
        Odczytaj()
    End Sub

    Private Sub TSB_Status_Click(sender As Object, e As EventArgs) Handles TSB_Status.Click
        ' Without a selected row nothing is sent or refreshed.
        If DGV_Komunikaty.SelectedRows.Count = 0 Then Exit Sub
        Dim _IDWysylki As String = DGV_Komunikaty.SelectedRows(0).Cells("JK_ZSMOPL_IDWysylki").Value.ToString
        Try
            Ustaw_Polaczenie_Weryfikacja_Komunikatu()
        Catch ex As Exception
            ' Mono's WCF lacks a member the setup uses, so the call fails before its own Try; the
            ' error is shown the way the setup shows its own.
            JK_Komunikat(_Tlo.Normalne, _Ikona.Blad, "", "Błąd:|" & ex.Message, "", _Button_Ikona.Brak, "", _Button_Ikona.OK, True, -1, DialogResult.OK)
        End Try
        ' This runs whether or not the connection setup above threw, since the Catch only shows
        ' the error.
        Weryfikacja_Komunikatu(_IDWysylki)
        ' The grid is read again so any status stored by the check shows at once.
        Odczytaj()
    End Sub

End Class

Module Module_Ustawienia

    ''' <summary>
    ''' Both properties read the setting on every access, so a changed value applies to the next
    ''' status check without a restart.
    ''' </summary>
    Public ReadOnly Property Plik_certyfikatu As String
        Get
            Return Rejestr_Odczytaj("Plik certyfikatu", False)
        End Get
    End Property

    Public ReadOnly Property Haslo_do_certyfikatu As String
        Get
            Return Rejestr_Odczytaj("Hasło do certyfikatu", False)
        End Get
    End Property

End Module
