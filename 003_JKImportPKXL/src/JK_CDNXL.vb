''' <summary>
''' Imports rows of the shared _DataTable through the cdn_api library within a logged-in session.
''' One path builds a collective entry out of component entries, another builds a document from a
''' header and positions, and a third adds a single contractor. Login stores the session handle in
''' Sesja_XL, which the session-level calls reuse. Each wrapper writes the last API return code to
''' Wynik_XL, where 0 means success. Calls must run as login, create, add, close, logout, and the
''' collective path deletes its entry when adding components or closing fails. Dates become day
''' counts through JK_Data2XL, and errors are reported to the status form or to message boxes.
''' </summary>
Module JK_CDNXL

    ''' <summary>
    ''' Session handle filled by XLLogin in LogowanieAutomatyczne_XL and passed to each later call
    ''' that takes a session, until XLLogout.
    ''' </summary>
    Public Sesja_XL As Int64
    ''' <summary>
    ''' Last cdn_api return code, 0 meaning success. Przeksztalc_ZS reads it after DodajNaglowek to
    ''' decide whether to go on, so that wrapper must leave the API code here.
    ''' </summary>
    Public Wynik_XL As Int64
    ''' <summary>
    ''' Document handle filled by XLNowyDokument in DodajNaglowek. DodajPozycje and ZamknijNaglowek
    ''' pass it instead of the session.
    ''' </summary>
    Public IDDokumentu As Int64

    Public GidNumer_XL As Integer = 0
    Public GidFirma_XL As Integer = 0
    ''' <summary>
    ''' Written into the Wersja field of every info structure sent to the API, matching the _20220
    ''' structure types.
    ''' </summary>
    Public Wersja_API_XL As Integer = 20220

    ''' <summary>
    ''' Shared across loop iterations in DodajPozycje. Only Wersja and the four Zam fields are set
    ''' per row, so any other field keeps its earlier value.
    ''' </summary>
    Public ElemInfo As New cdn_api.XLDokumentElemInfo_20220
    ''' <summary>
    ''' Source rows for both import paths. Entries read columns by name (Data, Kwota, Nr dokumentu,
    ''' Konto Wn, Konto Ma, Opis), while document header and positions read columns by position 0 to
    ''' 3.
    ''' </summary>
    Public _DataTable As New DataTable
    Public FileName As String = ""

    '----------
    Function JK_XLDodajDokumentKHZbiorczy() As Integer
        Dim Wynik As Boolean
        Dim GidNumer As Integer

        ' When adding components or closing fails, the entry created by JK_XLDodajDekretZbiorczy
        ' is deleted by its GidNumer. Logout happens only after a successful login, and the
        ' function returns 0 in every case, so callers learn the outcome only from the status
        ' form.
        Wynik = LogowanieAutomatyczne_XL()
        If Wynik = True Then
            GidNumer = JK_XLDodajDekretZbiorczy()
            If GidNumer <> -1 Then
                ' Components are added only after the collective entry exists. An empty _DataTable
                ' adds none and goes straight to closing.
                If JK_XLDodajDekretSkladowy() = True Then
                    Wynik = JK_XLZamknijDekretZbiorczy()
                    If Wynik = False Then
                        JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#PJK_XLKasujDekret po JK_XLZamknijDekretZbiorczy", False, "")
                        JK_XLKasujDekret(GidNumer)

                    End If
                Else
                    JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#PJK_XLKasujDekret po JK_XLDodajDekretSkladowy", False, "")
                    JK_XLKasujDekret(GidNumer)
                End If
            Else
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#PJK_XLKasujDekret po JK_XLDodajDekretZbiorczy", False, "")
                JK_XLKasujDekret(GidNumer)
            End If
            Wyloguj_XL()
        End If

        Return 0
    End Function
    '-----------------------
    '-----------------------
    Public Function LogowanieAutomatyczne_XL() As Boolean
        Dim Wynik1 As Boolean
        Dim NazwaOperator_XL As String
        Dim HasloOperator_XL As String
        Dim SerwerNazwa_XL As String
        Dim LoginInfo As cdn_api.XLLoginInfo_20220

        ' Stays False unless XLLogin returns 0. Any exception while reading settings or logging in
        ' also yields False.
        Wynik1 = False

        Call JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Rozpoczynam logowanie...", False, "")
        Try

            NazwaOperator_XL = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Nakladka_Operator", False)
            HasloOperator_XL = JK_Bibliotekax_4.Module_JK_Funkcje.JK_Kr(JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Nakladka_Haslo", False), False, "")

            '---Bierzemy nazwe z comboboxa
            SerwerNazwa_XL = IIf(JK_Bibliotekax_4.Module_JK_Licencja._Licencja_WersjaNr > 0, JK_Import_PK_XL.Form1.ComboBox_Importuj_Do_Firmy.Text.Split(";")(0), Replace(JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Serwer_Baza", False), "ERPXL_", ""))

            '---Zawsze bierzemy to co wybrane
            SerwerNazwa_XL = Replace(JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Serwer_Baza", False), "ERPXL_", "")

            ' The working directory is set to the "Ścieżka do XL-a" registry value before XLLogin,
            ' through both the Environment and the My.Computer properties.
            System.Environment.CurrentDirectory = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Ścieżka do XL-a", False).Trim()
            My.Computer.FileSystem.CurrentDirectory = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Ścieżka do XL-a", False).Trim()

            ' Reset so that a failed login cannot leave an earlier session handle or code in
            ' place.
            Sesja_XL = 0
            Wynik_XL = 0

            LoginInfo = New cdn_api.XLLoginInfo_20220
            With LoginInfo
                .Wersja = Wersja_API_XL
                .ProgramID = My.Application.Info.AssemblyName
                .Baza = SerwerNazwa_XL
                ' Operator name and password for the login are the "Operator" and "Hasło" registry
                ' values as read.
                .OpeIdent = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Operator", False)
                .OpeHaslo = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Hasło", False)
                .TrybWsadowy = 1
            End With
            Wynik_XL = cdn_api.cdn_api.XLLogin(LoginInfo, Sesja_XL)

            If Wynik_XL <> 0 Then
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd logowania: " & Wynik_XL, False, "")
                Wynik1 = False
            Else
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Logowanie do poprawne.", False, "")
                Wynik1 = True
            End If

        Catch ex As Exception
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd logowania! " & vbNewLine & Wynik_XL & vbNewLine & ex.Message, False, "")
            Wynik1 = False

        End Try
        Return Wynik1
    End Function

    '-----------------------
    Function Wyloguj_XL() As Integer

        ' Returns the API code, 0 on success. Sesja_XL keeps its value after logout.
        Wynik_XL = cdn_api.cdn_api.XLLogout(Sesja_XL)

        If Wynik_XL <> 0 Then
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd wylogowywania: " & Wynik_XL, False, "")
        Else
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Wylogowywano poprawnie.", False, "")
        End If

        Return Wynik_XL
    End Function
    '-----------------------
    Function JK_XLDodajDekretZbiorczy() As Integer
        ' Creates the entry with zero debit and credit totals, dated from the form's date picker
        ' and placed in BUFOR. It returns the GIDNumer the API writes into the structure, or -1
        ' when Wynik_XL is nonzero.
        Dim DekretZbiorczy As New cdn_api.XLDekretZbiorczyInfo_20220

        With DekretZbiorczy
            .Wersja = Wersja_API_XL
            .Tryb = 2
            .GIDFirma = GidFirma_XL
            .Data = JK_Data2XL(JK_Import_PK_XL.Form1.DateTimePicker_DataDokumentu.Value)
            .DataDokumentu = JK_Data2XL(JK_Import_PK_XL.Form1.DateTimePicker_DataDokumentu.Value)
            .KwotaDebet = 0
            .KwotaCredit = 0
            .Dziennik = JK_Import_PK_XL.Form1.ComboBox_Dziennik.Text
            .Bufor = "BUFOR"
            .Opis = JK_Import_PK_XL.Form1.TextBox_Opis.Text
        End With

        Wynik_XL = cdn_api.cdn_api.XLDodajDekretZbiorczy(Sesja_XL, DekretZbiorczy)

        If Wynik_XL = 0 Then
            Return DekretZbiorczy.GIDNumer
        Else
            Return -1
        End If
    End Function
    '-----------------------
    Function JK_XLDodajDekretSkladowy() As Boolean
        ' Rows are sent in table order, and the loop stops at the first row that fails conversion
        ' or is rejected. Earlier rows stay added, and the caller then deletes the collective
        ' entry. An empty table returns True.
        Dim Wynik As Boolean = True
        Dim Dekret As cdn_api.XLDekretInfo_20220
        For Each row As DataRow In _DataTable.Rows
            Try
                Dekret = New cdn_api.XLDekretInfo_20220
                With Dekret
                    .Wersja = Wersja_API_XL
                    .Tryb = 2
                    .GIDFirma = GidFirma_XL
                    ' Data takes the form's date while DataDokumentu takes each row's own date.
                    .Data = JK_Data2XL(JK_Import_PK_XL.Form1.DateTimePicker_DataDokumentu.Value)
                    ' Row values are converted implicitly. A DBNull in Data, Kwota, Nr dokumentu or
                    ' Opis throws here; the Catch stops at that row, as at a rejected one.
                    .DataDokumentu = JK_Data2XL(row("Data"))
                    .Kwota = row("Kwota")
                    .NumerDokumentu = row("Nr dokumentu")
                    .Dziennik = JK_Import_PK_XL.Form1.ComboBox_Dziennik.Text
                    .Bufor = "BUFOR"
                    .KontoDebet = JK_Bibliotekax_4.Module_JK_Funkcje.JK_Null(row("Konto Wn"), "")
                    .KontoCredit = JK_Bibliotekax_4.Module_JK_Funkcje.JK_Null(row("Konto Ma"), "")
                    .Opis = row("Opis")
                End With
            Catch ex As Exception
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd (JK_XLDodajDekretSkladowy): " & ex.Message, False, "")
                Wynik = False
                Exit For
            End Try

            ' Reached only when the Try completed, since the Catch exits the loop.
            Wynik_XL = cdn_api.cdn_api.XLDodajDekretSkladowy(Sesja_XL, Dekret)
            If Wynik_XL <> 0 Then
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd (JK_XLDodajDekretSkladowy): " & Wynik_XL, False, "")
                Wynik = False
                Exit For
            Else
                ' Each accepted row is logged by its Opis, so the status form lists what was added
                ' before any failure.
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Dodano pozycję: " & row("Opis"), False, "")
            End If
        Next

        Return Wynik

    End Function
    '-----------------------
    Function JK_XLZamknijDekretZbiorczy() As Boolean
        ' Returns True only when XLZamknijDekretZbiorczy returns 0. On False the caller deletes
        ' the entry.
        Dim DekretZbiorczy As New cdn_api.XLDekretZbiorczyInfo_20220

        With DekretZbiorczy
            .Wersja = Wersja_API_XL
            .Tryb = 2
            .GIDFirma = GidFirma_XL
        End With

        Wynik_XL = cdn_api.cdn_api.XLZamknijDekretZbiorczy(Sesja_XL, DekretZbiorczy)

        If Wynik_XL <> 0 Then
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd (JK_XLZamknijDekretZbiorczy): " & Wynik_XL, False, "")
            Return False
        Else
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Zapisano dokument.", False, "")
            Return True
        End If
    End Function
    '-----------------------
    Sub JK_XLKasujDekret(ByVal GIDNumer As Integer)
        ' The result is only written to the status form. The Sub returns nothing, so callers go on
        ' to logout either way.
        Dim Dekret As New cdn_api.XLDekretInfo_20220
        With Dekret
            .Wersja = Wersja_API_XL
            .Tryb = 2
            .GIDFirma = GidFirma_XL
            .GIDNumer = GIDNumer
        End With

        Wynik_XL = cdn_api.cdn_api.XLKasujDekret(Sesja_XL, Dekret)
        If Wynik_XL <> 0 Then
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd (JK_XLKasujDekret): " & Wynik_XL, False, "")
        Else
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Skasowano błędny dokument.", False, "")
        End If

    End Sub
    '-----------------------
    Function JK_Data2XL(ByVal _Data As Date) As Integer
        ' Counts days from 1800-12-28 to _Data. It rebuilds the first day of _Data's month by
        ' adding years and months to 2000-01-01, takes the day difference, then adds Day - 1, so
        ' any time of day is dropped. For 1801-01-05 the first of the month is 4 days after
        ' 1800-12-28, giving 4 + 5 - 1 = 8.
        Return DateDiff(DateInterval.Day, CDate("1800-12-28"), DateAdd(DateInterval.Month, Month(_Data) - 1, DateAdd(DateInterval.Year, Year(_Data) - 2000, CDate("2000-01-01")))) + _Data.Day - 1
    End Function
    '--- Testy
    Public Sub XLDodajDekretPojedynczy_test()

    End Sub
    '-----------------------
    Function JK_XLSumujDekret() As Boolean
        ' Only Wersja is set before the call. The Opis logged on success is whatever
        ' XLSumujDekretZbiorczy left in the structure.
        Dim Dekret As New cdn_api.XLDekretZbiorczyInfo_20220

        With Dekret
            .Wersja = Wersja_API_XL
        End With

        Wynik_XL = 0
        Wynik_XL = cdn_api.cdn_api.XLSumujDekretZbiorczy(Sesja_XL, Dekret)
        If Wynik_XL <> 0 Then
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd (JK_XLSumujDekret): " & Wynik_XL, False, "")
            Return False
        Else
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Podsumowano dokument: " & Dekret.Opis, False, "")
            Return True
        End If
    End Function
    '-----------------------
    Sub DodajNaglowek()
        ' Reads ZamTyp, ZamFirma and ZamNumer from columns 0, 1 and 2 of the first row, so
        ' _DataTable needs at least one row. On success IDDokumentu holds the new document handle.
        Dim DokInfo As New cdn_api.XLDokumentNagInfo_20220
        '-----------------------

        With DokInfo
            .Wersja = Wersja_API_XL
            .Typ = 4

            .ZamFirma = _DataTable.Rows(0)(1)
            .ZamNumer = _DataTable.Rows(0)(2)
            .ZamTyp = _DataTable.Rows(0)(0)
        End With

        Wynik_XL = 0
        Wynik_XL = cdn_api.cdn_api.XLNowyDokument(Sesja_XL, IDDokumentu, DokInfo)

        If Wynik_XL <> 0 Then
            ' The message box does not change Wynik_XL, so Przeksztalc_ZS still sees the API code
            ' here.
            MsgBox("Błąd dodawania nagłówka: " & Wynik_XL)
        End If
    End Sub
    '-----------------------
    Sub ZamknijNaglowek()
        Dim Zamk As New cdn_api.XLZamkniecieDokumentuInfo_20220
        '-----------------------

        Zamk.Wersja = Wersja_API_XL
        Zamk.Tryb = 0

        Wynik_XL = 0
        ' Takes the document handle, not the session.
        Wynik_XL = cdn_api.cdn_api.XLZamknijDokument(IDDokumentu, Zamk)

        If Wynik_XL <> 0 Then
            ' After either branch Wynik_XL holds the message box result rather than the API code.
            Wynik_XL = MsgBox("Błąd zamykania nagłówka: " & Wynik_XL)
        Else
            Wynik_XL = MsgBox("Poprawnie dodano dokument WZ.")
        End If
    End Sub
    '-----------------------
    Function Pierwszy_wolny_rekord() As Integer
        ' Returns Rows.Count + 2. With 3 rows the test 3 >= 3 first holds at rowIndex 5, and with
        ' an empty table it returns 2.
        Dim rowIndex As Int64 = 2
        Dim NumerWiersza As Integer

        Do
            ' The first free row is the one after the sheet's last row (row 1 is the header).
            If rowIndex - 2 >= _DataTable.Rows.Count Then
                NumerWiersza = Int(rowIndex)
                Exit Do
            End If
            rowIndex += 1
        Loop

        Pierwszy_wolny_rekord = NumerWiersza
    End Function
    Sub DodajPozycje()
        Dim ostatnia_kom As Int64 = Pierwszy_wolny_rekord()
        Dim od_kom As Int64 = 2
        Dim do_kom As Int64
        Dim x As Int64


        ' With 3 rows ostatnia_kom is 5, so the loop runs x = 2 to 4 and reads table rows 0 to 2.
        ' An empty table gives do_kom = 1 and no iteration.
        do_kom = ostatnia_kom - 1

        For x = od_kom To do_kom

            With ElemInfo
                .Wersja = Wersja_API_XL
                .ZamFirma = _DataTable.Rows(x - 2)(1)
                .ZamTyp = _DataTable.Rows(x - 2)(0)
                .ZamNumer = _DataTable.Rows(x - 2)(2)
                .ZamLp = _DataTable.Rows(x - 2)(3)
            End With

            Wynik_XL = 0
            Wynik_XL = cdn_api.cdn_api.XLDodajPozycje(IDDokumentu, ElemInfo)


            If Wynik_XL <> 0 Then
                ' Stops at the first rejected position. Earlier positions stay on the document,
                ' and Przeksztalc_ZS still calls ZamknijNaglowek.
                Wynik_XL = MsgBox("Błąd dodawania pozycji: " & Wynik_XL)
                Exit Sub
            End If

        Next
    End Sub
    '-----------
    Function JK_XLDodajKNT() As Integer
        Dim Wynik As Integer = -1
        '-----------------------
        Try
            ' Returns -1 if login fails, an exception is thrown or XLNowyKontrahent returns an
            ' error. Otherwise it returns the ID filled by XLNowyKontrahent.
            If LogowanieAutomatyczne_XL() = True Then
                Dim ID As Integer = 0
                Dim KNTInfo As New cdn_api.XLKontrahentInfo_20220
                KNTInfo.Wersja = Wersja_API_XL

                ' The contractor is created with only Wersja and the fixed Akronim set.
                KNTInfo.Akronim = "Nowy Kontrahent"
                Dim ret As Integer
                ret = cdn_api.cdn_api.XLNowyKontrahent(Sesja_XL, ID, KNTInfo)
                ' Logs out directly, without the status message Wyloguj_XL writes, and before the
                ' result is checked.
                cdn_api.cdn_api.XLLogout(Sesja_XL)

                If ret = 0 Then Wynik = ID
            End If
        Catch ex As Exception
            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd (JK_XLDodajKNT): " & ex.Message, False, "")
            Wynik = -1
        End Try


        Return Wynik
    End Function
    '-----------
    Public Sub Przeksztalc_ZS()
        Dim Zalogowano As Boolean
        Zalogowano = LogowanieAutomatyczne_XL()
        If Zalogowano = True Then
            ' The order matters. The positions and the close both depend on IDDokumentu from the
            ' header step, so they run only when the header was added.
            DodajNaglowek()
            If Wynik_XL = 0 Then
                DodajPozycje()
                ZamknijNaglowek()
            End If
            ' Logout runs whether or not the header was added.
            Wyloguj_XL()
        End If
    End Sub
End Module
