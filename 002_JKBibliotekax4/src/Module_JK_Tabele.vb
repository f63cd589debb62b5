Imports System.Data.SqlClient

''' <summary>
''' Połączenie z bazą SQL Server programu i polecenia SQL. Połączenie jest w rejestrze: Serwer,
''' Serwer_Baza (XL) lub Serwer_Baza_Akronim (Optima), Serwer_User, Serwer_Haslo (przez JK_Kr),
''' Serwer_Integrated_Security, Serwer_Baza_Konfiguracja oraz operator programu Nakladka_Operator i
''' Nakladka_Haslo (przez JK_Kr).
''' </summary>
Public Module Module_JK_Tabele

    Public _Wspolpraca_Z_Optima As Boolean = False
    Public _Wspolpraca_Z_Subiekt As Boolean = False
    ''' <summary>
    ''' False: program pracuje bez bazy SQL.
    ''' </summary>
    Public _Czy_Jest_SQL As Boolean = True
    Public _Sprawdzac_Wersje As Boolean = False

    Public _Serwer As String = ""
    Public _Serwer_Baza As String = ""
    Public _Serwer_User As String = ""
    Public _Serwer_Haslo As String = ""
    Public _Serwer_Integrated_Security As Boolean = False

    Public Connection_Baza As New SqlConnection
    Public Tabela_WykonajPolecenie_Baza_Command As New SqlCommand

    ''' <summary>
    ''' Funkcja stanu towaru na magazynie w dniu @Data z CDN.TwrIlosci (ostatni zapis nie później niż
    ''' @Data); tworzona przy połączeniu z bazą Optimy, gdy jej brakuje.
    ''' </summary>
    Private Const SQL_JK_Dostepne_MAG_TWR As String =
        "CREATE FUNCTION [dbo].[JK_Dostepne_MAG_TWR](@Data DATETIME, @MagId INT, @TwrId INT) RETURNS TABLE AS RETURN " &
        "(SELECT TOP 1 TwI_Ilosc AS Ilosc, TwI_Ilosc - TwI_Rezerwacje AS TwI_Dostepne, TwI_Braki FROM CDN.TwrIlosci " &
        "WHERE TwI_MagId = @MagId AND TwI_TwrId = @TwrId AND TwI_Data <= @Data ORDER BY TwI_Data DESC, TwI_TwIId DESC)"

    Private Function Connection_String(ByVal _Baza As String) As String
        Return New SqlConnectionStringBuilder With {.DataSource = _Serwer, .InitialCatalog = _Baza, .IntegratedSecurity = _Serwer_Integrated_Security,
                                                    .UserID = IIf(_Serwer_Integrated_Security, "", _Serwer_User), .Password = IIf(_Serwer_Integrated_Security, "", _Serwer_Haslo)}.ConnectionString
    End Function

    ''' <summary>
    ''' Ustala połączenie programu. Bez SQL (_Czy_Jest_SQL = False) tylko ustawia Tag formatki na
    ''' True. Gdy połączenia brak lub się nie udaje, a _Pytaj = True, pyta o nie w oknie
    ''' połączenia; po rezygnacji Tag formatki jest False.
    ''' </summary>
    Public Sub Ustal_Connection(ByVal _Forma As Form, ByVal _Pytaj As Boolean)
        _Forma.Tag = True
        If Not _Czy_Jest_SQL Then Exit Sub
        Do
            _Serwer = Rejestr_Odczytaj("Serwer", False).Trim
            _Serwer_Baza = Rejestr_Odczytaj(IIf(_Wspolpraca_Z_Optima, "Serwer_Baza_Akronim", "Serwer_Baza"), False).Trim
            _Serwer_User = Rejestr_Odczytaj("Serwer_User", False)
            _Serwer_Haslo = JK_Kr(Rejestr_Odczytaj("Serwer_Haslo", False), False)
            _Serwer_Integrated_Security = Rejestr_Odczytaj("Serwer_Integrated_Security", False) = "1"
            If _Serwer <> "" Then
                Try
                    Connection_Baza.Dispose()
                    Connection_Baza = New SqlConnection(Connection_String(_Serwer_Baza))
                    Connection_Baza.Open()
                    Tabela_WykonajPolecenie_Baza_Command = New SqlCommand With {.Connection = Connection_Baza, .CommandType = CommandType.Text}
                    Tabeal_STAT()
                    If _Wspolpraca_Z_Optima AndAlso Tabela_Select("*", "sys.objects", "object_id = OBJECT_ID(N'[dbo].[JK_Dostepne_MAG_TWR]')").Rows.Count = 0 Then
                        Tabela_WykonajPolecenie(SQL_JK_Dostepne_MAG_TWR)
                    End If
                    Exit Sub
                Catch ex As Exception
                    JK_Blad("Błąd połączenia z bazą " & _Serwer_Baza & ": " & ex.Message)
                End Try
            End If
            If Not _Pytaj OrElse New Form_Polaczenie().ShowDialog(_Forma) <> DialogResult.OK Then
                _Forma.Tag = False
                Exit Sub
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Jak Ustal_Connection(_Forma, _Pytaj); _Moduly to moduły programu ERP wymagane przez program.
    ''' </summary>
    Public Sub Ustal_Connection(ByVal _Forma As Form, ByVal _Moduly As String, ByVal _Pytaj As Boolean)
        Ustal_Connection(_Forma, _Pytaj)
    End Sub

    ''' <summary>
    ''' Odświeża stan połączenia po jego zmianie: _Czy_Jest_SQL i bieżącą bazę _Serwer_Baza.
    ''' </summary>
    Public Sub Tabeal_STAT()
        _Czy_Jest_SQL = Connection_Baza.State = ConnectionState.Open
        _Serwer_Baza = Connection_Baza.Database
    End Sub

    ''' <summary>
    ''' SELECT _Kolumny FROM _Tabela [WHERE _Warunek] [ORDER BY _Sortuj]. _Konfiguracja = True czyta
    ''' z bazy konfiguracyjnej. _Czas_Oczekiwania to limit czasu w sekundach (0: bez zmiany). Błąd
    ''' daje pustą tabelę i trafia tam, gdzie wskazują ustawienia błędów.
    ''' </summary>
    Public Function Tabela_Select(ByVal _Kolumny As String, ByVal _Tabela As String, Optional ByVal _Warunek As String = "", Optional ByVal _Sortuj As String = "",
                                  Optional ByVal _Konfiguracja As Boolean = False, Optional ByVal _Czas_Oczekiwania As Integer = 0) As DataTable
        Return Tabela_WykonajPolecenie_ExecuteReader("SELECT " & _Kolumny & " FROM " & _Tabela & IIf(_Warunek.Trim <> "", " WHERE " & _Warunek, "") &
                                                     IIf(_Sortuj.Trim <> "", " ORDER BY " & _Sortuj, ""), _Konfiguracja, _Czas_Oczekiwania)
    End Function

    ''' <summary>
    ''' Wykonuje zapytanie i zwraca jego wynik jako tabelę (pustą po błędzie).
    ''' </summary>
    Public Function Tabela_WykonajPolecenie_ExecuteReader(ByVal _SQL As String, Optional ByVal _Konfiguracja As Boolean = False, Optional ByVal _Czas_Oczekiwania As Integer = 0) As DataTable
        Dim _Tabela As New DataTable
        Wykonaj(_SQL, _Konfiguracja, _Czas_Oczekiwania, Sub(_Polecenie)
                                                            Using _Adapter As New SqlDataAdapter(_Polecenie)
                                                                _Adapter.Fill(_Tabela)
                                                            End Using
                                                        End Sub)
        Return _Tabela
    End Function

    ''' <summary>
    ''' Wykonuje polecenie SQL; zwraca True, gdy się udało.
    ''' </summary>
    Public Function Tabela_WykonajPolecenie(ByVal _SQL As String, Optional ByVal _Konfiguracja As Boolean = False, Optional ByVal _Czas_Oczekiwania As Integer = 0) As Boolean
        Return Wykonaj(_SQL, _Konfiguracja, _Czas_Oczekiwania, Sub(_Polecenie) _Polecenie.ExecuteNonQuery())
    End Function

    Private Function Wykonaj(ByVal _SQL As String, ByVal _Konfiguracja As Boolean, ByVal _Czas_Oczekiwania As Integer, ByVal _Akcja As Action(Of SqlCommand)) As Boolean
        _Bledy_Ostatni_Komunikat = ""
        Try
            If _Konfiguracja Then
                Using _Polaczenie As New SqlConnection(Connection_String(Rejestr_Odczytaj("Serwer_Baza_Konfiguracja", False).Trim)), _Polecenie As New SqlCommand(_SQL, _Polaczenie)
                    _Polaczenie.Open()
                    If _Czas_Oczekiwania > 0 Then _Polecenie.CommandTimeout = _Czas_Oczekiwania
                    _Akcja(_Polecenie)
                End Using
            Else
                If Connection_Baza.State <> ConnectionState.Open Then Connection_Baza.Open()
                Tabela_WykonajPolecenie_Baza_Command.CommandText = _SQL
                If _Czas_Oczekiwania > 0 Then Tabela_WykonajPolecenie_Baza_Command.CommandTimeout = _Czas_Oczekiwania
                _Akcja(Tabela_WykonajPolecenie_Baza_Command)
            End If
            Return True
        Catch ex As Exception
            JK_Blad(ex.Message & vbNewLine & _SQL)
            Return False
        End Try
    End Function

End Module

''' <summary>
''' Okno połączenia: serwer, baza, logowanie SQL lub zintegrowane i operator programu ERP. OK
''' zapisuje dane w rejestrze.
''' </summary>
Public Class Form_Polaczenie
    Inherits Form

    Private ReadOnly Pola As New Dictionary(Of String, TextBox)
    Public WithEvents CheckBox_Integrated As New CheckBox With {.Text = "Zintegrowane logowanie (Windows)", .AutoSize = True}

    Public Sub New()
        Text = "Połączenie z bazą danych"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        Dim _Uklad As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(8)}
        Dim _Klucz_Bazy As String = IIf(_Wspolpraca_Z_Optima, "Serwer_Baza_Akronim", "Serwer_Baza")
        For Each _Pole As String() In New String()() {New String() {"Serwer", "Serwer"}, New String() {_Klucz_Bazy, "Baza danych"}, New String() {"Serwer_User", "Użytkownik SQL"},
                                                      New String() {"Serwer_Haslo", "Hasło SQL"}, New String() {"Serwer_Baza_Konfiguracja", "Baza konfiguracyjna"},
                                                      New String() {"Nakladka_Operator", "Operator"}, New String() {"Nakladka_Haslo", "Hasło operatora"}}
            Dim _Haslo As Boolean = _Pole(0).EndsWith("Haslo")
            Dim _Tekst As New TextBox With {.Name = _Pole(0), .Width = 240, .UseSystemPasswordChar = _Haslo,
                                            .Text = IIf(_Haslo, JK_Kr(Rejestr_Odczytaj(_Pole(0), False), False), Rejestr_Odczytaj(_Pole(0), False))}
            Pola.Add(_Pole(0), _Tekst)
            _Uklad.Controls.Add(New Label With {.Text = _Pole(1), .AutoSize = True, .Anchor = AnchorStyles.Left})
            _Uklad.Controls.Add(_Tekst)
        Next
        If Pola("Serwer_Baza_Konfiguracja").Text = "" Then Pola("Serwer_Baza_Konfiguracja").Text = "CDN_KNF_Konfiguracja"
        CheckBox_Integrated.Checked = Rejestr_Odczytaj("Serwer_Integrated_Security", False) = "1"
        _Uklad.Controls.Add(CheckBox_Integrated)
        _Uklad.SetColumnSpan(CheckBox_Integrated, 2)
        Dim _OK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Dim _Anuluj As New Button With {.Text = "Anuluj", .DialogResult = DialogResult.Cancel}
        _Uklad.Controls.Add(_OK)
        _Uklad.Controls.Add(_Anuluj)
        AcceptButton = _OK
        CancelButton = _Anuluj
        AddHandler _OK.Click, AddressOf Zapisz
        Controls.Add(_Uklad)
        ClientSize = New Size(420, 300)
    End Sub

    Private Sub Zapisz(sender As Object, e As EventArgs)
        For Each _Pole As TextBox In Pola.Values
            Rejestr_Zapisz(_Pole.Name, IIf(_Pole.Name.EndsWith("Haslo"), JK_Kr(_Pole.Text, True), _Pole.Text), False)
        Next
        Rejestr_Zapisz("Serwer_Integrated_Security", IIf(CheckBox_Integrated.Checked, "1", "0"), False)
    End Sub

End Class
