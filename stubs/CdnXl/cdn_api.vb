' Stand-in for Comarch ERP XL's API library (cdn_api) for this project's runs and tests: only the
' functions and *_20220 structures the project calls. It works on XL's stand-in database through
' SqlClient: XLLogin finds the company database by name in CDN.Bazy of the configuration database
' and checks the operator in CDN.Operatorzy; collective decrees (a header and its entries) are kept
' in CDN.DekretyNag and CDN.DekretyElem. Every function answers 0 on success, else an error code:
'   1 no such session            2 unknown company database       3 unknown operator or wrong password
'   4 no open collective decree  5 entry with no account on either side   6 no such decree
'   7 a database error           8 not available in this stand-in (trade documents, contractors)
' The SQL Server comes from the environment variable CDN_XL_SQL (a connection string without a
' database; default: the SQL Server stand-in on this machine), the configuration database from
' CDN_XL_KONFIGURACJA (default CDN_KNF_Konfiguracja).
Imports System.Data
Imports System.Data.SqlClient

Namespace cdn_api

    Public Class XLLoginInfo_20220
        Public Wersja As Integer
        Public ProgramID As String
        Public Baza As String
        Public OpeIdent As String
        Public OpeHaslo As String
        Public TrybWsadowy As Integer
    End Class

    Public Class XLDekretZbiorczyInfo_20220
        Public Wersja As Integer
        Public Tryb As Integer
        Public GIDFirma As Integer
        Public GIDNumer As Integer
        Public Data As Integer
        Public DataDokumentu As Integer
        Public KwotaDebet As Decimal
        Public KwotaCredit As Decimal
        Public Dziennik As String
        Public Bufor As String
        Public Opis As String
    End Class

    Public Class XLDekretInfo_20220
        Public Wersja As Integer
        Public Tryb As Integer
        Public GIDFirma As Integer
        Public GIDNumer As Integer
        Public Data As Integer
        Public DataDokumentu As Integer
        Public Kwota As Decimal
        Public NumerDokumentu As String
        Public Dziennik As String
        Public Bufor As String
        Public KontoDebet As String
        Public KontoCredit As String
        Public Opis As String
    End Class

    Public Class XLDokumentNagInfo_20220
        Public Wersja As Integer
        Public Typ As Integer
        Public ZamFirma As String
        Public ZamNumer As String
        Public ZamTyp As String
    End Class

    Public Class XLDokumentElemInfo_20220
        Public Wersja As Integer
        Public ZamFirma As String
        Public ZamNumer As String
        Public ZamTyp As String
        Public ZamLp As String
    End Class

    Public Class XLZamkniecieDokumentuInfo_20220
        Public Wersja As Integer
        Public Tryb As Integer
    End Class

    Public Class XLKontrahentInfo_20220
        Public Wersja As Integer
        Public Akronim As String
    End Class

    Public Class cdn_api

        ''' <summary>
        ''' A logged-in session: its company database and the collective decree it has open.
        ''' </summary>
        Private Class Sesja
            Public Polaczenie As String
            Public Dekret_Zbiorczy As Integer = -1
        End Class

        Private Shared ReadOnly Sesje As New Dictionary(Of Integer, Sesja)
        Private Shared Ostatnia_Sesja As Integer = 0

        Private Shared Function Polaczenie(ByVal _Baza As String) As String
            Return New SqlConnectionStringBuilder(If(Environment.GetEnvironmentVariable("CDN_XL_SQL"), "Data Source=127.0.0.1,1433;User ID=sa;Password=")) With {.InitialCatalog = _Baza}.ConnectionString
        End Function

        Private Shared Function Wykonaj(ByVal _Polaczenie As String, ByVal _SQL As String, ByVal ParamArray _Parametry As Object()) As DataTable
            Dim _Wynik As New DataTable
            Using _Laczenie As New SqlConnection(_Polaczenie), _Polecenie As New SqlCommand(_SQL, _Laczenie)
                For _I As Integer = 0 To _Parametry.Length - 1
                    _Polecenie.Parameters.AddWithValue("@p" & _I, If(_Parametry(_I), DBNull.Value))
                Next
                Using _Adapter As New SqlDataAdapter(_Polecenie)
                    _Adapter.Fill(_Wynik)
                End Using
            End Using
            Return _Wynik
        End Function

        Private Shared Function Data(ByVal _Dzien As Integer) As Date
            Return New Date(1800, 12, 28).AddDays(_Dzien)
        End Function

        Public Shared Function XLLogin(ByVal _Info As XLLoginInfo_20220, ByRef _Sesja As Integer) As Integer
            Try
                Dim _Bazy As DataTable = Wykonaj(Polaczenie(If(Environment.GetEnvironmentVariable("CDN_XL_KONFIGURACJA"), "CDN_KNF_Konfiguracja")),
                                                 "SELECT Baz_NazwaBazy FROM CDN.Bazy WHERE Baz_Nazwa = @p0 AND Baz_Nieaktywna = 0", _Info.Baza)
                If _Bazy.Rows.Count = 0 Then Return 2
                Dim _Nowa As New Sesja With {.Polaczenie = Polaczenie(_Bazy.Rows(0)(0).ToString)}
                If Wykonaj(_Nowa.Polaczenie, "SELECT 1 FROM CDN.Operatorzy WHERE Ope_Kod = @p0 AND ISNULL(Ope_Haslo, '') = @p1", _Info.OpeIdent, If(_Info.OpeHaslo, "")).Rows.Count = 0 Then Return 3
                SyncLock Sesje
                    Ostatnia_Sesja += 1
                    Sesje.Add(Ostatnia_Sesja, _Nowa)
                    _Sesja = Ostatnia_Sesja
                End SyncLock
                Return 0
            Catch ex As SqlException
                Return 7
            End Try
        End Function

        Public Shared Function XLLogout(ByVal _Sesja As Integer) As Integer
            SyncLock Sesje
                Return If(Sesje.Remove(_Sesja), 0, 1)
            End SyncLock
        End Function

        ''' <summary>
        ''' Adds the header of a collective decree and keeps it open in the session; fills GIDNumer.
        ''' </summary>
        Public Shared Function XLDodajDekretZbiorczy(ByVal _Sesja As Integer, ByVal _Info As XLDekretZbiorczyInfo_20220) As Integer
            If Not Sesje.ContainsKey(_Sesja) Then Return 1
            Try
                _Info.GIDNumer = CInt(Wykonaj(Sesje(_Sesja).Polaczenie,
                    "INSERT INTO CDN.DekretyNag (DkN_GIDFirma, DkN_Data, DkN_DataDokumentu, DkN_Dziennik, DkN_Bufor, DkN_Opis, DkN_KwotaDebet, DkN_KwotaCredit, DkN_Zamkniety) " &
                    "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, 0); SELECT SCOPE_IDENTITY()",
                    _Info.GIDFirma, Data(_Info.Data), Data(_Info.DataDokumentu), _Info.Dziennik, _Info.Bufor, _Info.Opis, _Info.KwotaDebet, _Info.KwotaCredit).Rows(0)(0))
                Sesje(_Sesja).Dekret_Zbiorczy = _Info.GIDNumer
                Return 0
            Catch ex As SqlException
                Return 7
            End Try
        End Function

        ''' <summary>
        ''' Adds an entry to the session's open collective decree; an entry needs an account on at
        ''' least one side.
        ''' </summary>
        Public Shared Function XLDodajDekretSkladowy(ByVal _Sesja As Integer, ByVal _Info As XLDekretInfo_20220) As Integer
            If Not Sesje.ContainsKey(_Sesja) Then Return 1
            If Sesje(_Sesja).Dekret_Zbiorczy = -1 Then Return 4
            If (If(_Info.KontoDebet, "") & If(_Info.KontoCredit, "")).Trim = "" Then Return 5
            Try
                Wykonaj(Sesje(_Sesja).Polaczenie,
                    "INSERT INTO CDN.DekretyElem (DkE_DkNId, DkE_Data, DkE_DataDokumentu, DkE_Kwota, DkE_NumerDokumentu, DkE_KontoDebet, DkE_KontoCredit, DkE_Opis) " &
                    "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)",
                    Sesje(_Sesja).Dekret_Zbiorczy, Data(_Info.Data), Data(_Info.DataDokumentu), _Info.Kwota, _Info.NumerDokumentu, _Info.KontoDebet, _Info.KontoCredit, _Info.Opis)
                Return 0
            Catch ex As SqlException
                Return 7
            End Try
        End Function

        ''' <summary>
        ''' Fills the amounts and the description of the session's open collective decree.
        ''' </summary>
        Public Shared Function XLSumujDekretZbiorczy(ByVal _Sesja As Integer, ByVal _Info As XLDekretZbiorczyInfo_20220) As Integer
            If Not Sesje.ContainsKey(_Sesja) Then Return 1
            If Sesje(_Sesja).Dekret_Zbiorczy = -1 Then Return 4
            Try
                Dim _Suma As DataRow = Wykonaj(Sesje(_Sesja).Polaczenie,
                    "SELECT ISNULL(SUM(CASE WHEN DkE_KontoDebet <> '' THEN DkE_Kwota ELSE 0 END), 0) AS Debet, ISNULL(SUM(CASE WHEN DkE_KontoCredit <> '' THEN DkE_Kwota ELSE 0 END), 0) AS Credit, " &
                    "(SELECT DkN_Opis FROM CDN.DekretyNag WHERE DkN_GIDNumer = @p0) AS Opis FROM CDN.DekretyElem WHERE DkE_DkNId = @p0", Sesje(_Sesja).Dekret_Zbiorczy).Rows(0)
                _Info.KwotaDebet = _Suma("Debet")
                _Info.KwotaCredit = _Suma("Credit")
                _Info.Opis = _Suma("Opis").ToString
                Return 0
            Catch ex As SqlException
                Return 7
            End Try
        End Function

        ''' <summary>
        ''' Closes the session's open collective decree with the totals of its entries.
        ''' </summary>
        Public Shared Function XLZamknijDekretZbiorczy(ByVal _Sesja As Integer, ByVal _Info As XLDekretZbiorczyInfo_20220) As Integer
            Dim _Wynik As Integer = XLSumujDekretZbiorczy(_Sesja, _Info)
            If _Wynik <> 0 Then Return _Wynik
            Try
                Wykonaj(Sesje(_Sesja).Polaczenie, "UPDATE CDN.DekretyNag SET DkN_KwotaDebet = @p1, DkN_KwotaCredit = @p2, DkN_Zamkniety = 1 WHERE DkN_GIDNumer = @p0",
                        Sesje(_Sesja).Dekret_Zbiorczy, _Info.KwotaDebet, _Info.KwotaCredit)
                _Info.GIDNumer = Sesje(_Sesja).Dekret_Zbiorczy
                Sesje(_Sesja).Dekret_Zbiorczy = -1
                Return 0
            Catch ex As SqlException
                Return 7
            End Try
        End Function

        ''' <summary>
        ''' Deletes the decree GIDNumer of the company GIDFirma with its entries.
        ''' </summary>
        Public Shared Function XLKasujDekret(ByVal _Sesja As Integer, ByVal _Info As XLDekretInfo_20220) As Integer
            If Not Sesje.ContainsKey(_Sesja) Then Return 1
            Try
                If Wykonaj(Sesje(_Sesja).Polaczenie, "SELECT 1 FROM CDN.DekretyNag WHERE DkN_GIDNumer = @p0 AND DkN_GIDFirma = @p1", _Info.GIDNumer, _Info.GIDFirma).Rows.Count = 0 Then Return 6
                Wykonaj(Sesje(_Sesja).Polaczenie, "DELETE FROM CDN.DekretyElem WHERE DkE_DkNId = @p0; DELETE FROM CDN.DekretyNag WHERE DkN_GIDNumer = @p0", _Info.GIDNumer)
                If Sesje(_Sesja).Dekret_Zbiorczy = _Info.GIDNumer Then Sesje(_Sesja).Dekret_Zbiorczy = -1
                Return 0
            Catch ex As SqlException
                Return 7
            End Try
        End Function

        Public Shared Function XLNowyDokument(ByVal _Sesja As Integer, ByRef _ID As Integer, ByVal _Info As XLDokumentNagInfo_20220) As Integer
            Return 8
        End Function

        Public Shared Function XLDodajPozycje(ByVal _ID As Integer, ByVal _Info As XLDokumentElemInfo_20220) As Integer
            Return 8
        End Function

        Public Shared Function XLZamknijDokument(ByVal _ID As Integer, ByVal _Info As XLZamkniecieDokumentuInfo_20220) As Integer
            Return 8
        End Function

        Public Shared Function XLNowyKontrahent(ByVal _Sesja As Integer, ByRef _ID As Integer, ByVal _Info As XLKontrahentInfo_20220) As Integer
            Return 8
        End Function

    End Class

End Namespace
