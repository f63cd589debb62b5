Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Dodatkowe funkcje ogólnego przeznaczenia.
''' </summary>
''' <remarks></remarks>
Public Module Module_JK_Funkcje

    Private __Co_Powiedziec As Object

    Private Declare Auto Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal procHandle As IntPtr, ByVal min As Int32, ByVal max As Int32) As Boolean

    Private BW As New System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Konwetuje liczbę dziesiętną na binarną lub odwrotnie.
    ''' </summary>
    ''' <param name="_Wejscie">Dane wejściowe. Np: 101 lub 5.</param>
    ''' <param name="_Czy_Bin_To_Dec">Jeżeli Ture to binary to format dziesietny. Jeżeli false to na odworót.</param>
    ''' <returns>Zwraca przeliconą liczbę lub 0 w przypadku błędu.</returns>
    ''' <remarks></remarks>
    Public Function JK_DecimalBinary(ByVal _Wejscie As Object, ByVal _Czy_Bin_To_Dec As Boolean)
        JK_Czy_Demo_DLL("JK_DecimalBinary")
        ' The result type depends on direction: an Integer from binary text ("101" gives 5), a
        ' String from a number (5 gives "101"). A failure returns 0 or "0", which looks like a
        ' real zero.
        If _Czy_Bin_To_Dec = True Then
            Try
                Return Convert.ToInt32(_Wejscie, 2)
            Catch ex As Exception
                Return 0
            End Try
        Else
            Try
                Return Convert.ToString(_Wejscie, 2)
            Catch ex As Exception
                Return "0"
            End Try
        End If
    End Function

    Sub JK_Zapisz_PLIK_JPK_VAT3(ByVal _Forma As Form,
                                ByVal _DataOd As String,
                                ByVal _DataDo As String,
                                ByVal _pierwotna_nazwa_Pliku As String,
                                ByVal _DataTable As DataTable,
                                ByVal _Pole_NazwaSprzedawcy As String,
                                ByVal _Pole_NrDokumentu As String,
                                ByVal _Pole_DataSprzedazy As String,
                                ByVal _Pole_Netto As String,
                                ByVal _Pole_Vat As String,
                                Optional ByVal _Pole_NIP As String = "brak",
                                Optional ByVal _Pole_Nazwa As String = "",
                                Optional ByVal _Pole_Imie As String = "",
                                Optional ByVal _Pole_Nazwisko As String = "",
                                Optional ByVal _Pole_Miasto As String = "",
                                Optional ByVal _Pole_Adres1 As String = "",
                                Optional ByVal _Pole_Adres2 As String = "",
                                Optional ByVal _Pole_stVAT As String = "")

        Dim jk_Progres As New JK_Progres
        Dim _Nazwa_Sprzedawcy As String = ""
        Try
            ' The seller name comes from the first row. With no rows, or no such column, the
            ' argument itself is used, so a caller may pass the name directly.
            _Nazwa_Sprzedawcy = _DataTable.Rows(0)(_Pole_NazwaSprzedawcy)
        Catch ex As Exception
            _Nazwa_Sprzedawcy = _Pole_NazwaSprzedawcy
        End Try
        Dim _Nazwa_Apka As String = My.Application.Info.AssemblyName & "_v" & My.Application.Info.Version.ToString
        Dim rows As DataRow() = _DataTable.Select()

        'Wybieram katalog zapisu
        Dim fb As New FolderBrowserDialog
        ' On Cancel nothing is written and the form stays enabled.
        If fb.ShowDialog = DialogResult.OK Then
            _Forma.Enabled = False
            jk_Progres.Label.Text = "Eksport dokumentów..."
            JK_Progres_Pokaz_Center_Form(_Forma, jk_Progres)

            'Tworze plik.
            Dim utf8Encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("UTF-8")
            ' The timestamp to the second keeps repeated exports apart. False means an existing
            ' file of that name is overwritten.
            Dim _Plik As String = JK_LastChar(fb.SelectedPath, "\") &
                                  "Plik " & _pierwotna_nazwa_Pliku & " eksport dnia " & Format(Now(), "yyy-MM-dd HH-mm-ss") & ".xml"
            Dim writer As TextWriter = New StreamWriter(_Plik, False, utf8Encoding)

            'Nagłówek
            writer.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
            writer.WriteLine("<tns:JPK xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:tns=""http://jpk.mf.gov.pl/wzor/2017/11/13/1113/"" xmlns:etd=""http://crd.gov.pl/xml/schematy/dziedzinowe/mf/2016/01/25/eD/DefinicjeTypy/"">")
            writer.WriteLine("<tns:Naglowek>")
            writer.WriteLine("<tns:KodFormularza wersjaSchemy=""1-1"" kodSystemowy=""JPK_VAT (3)"">JPK_VAT</tns:KodFormularza>")
            writer.WriteLine("<tns:WariantFormularza>3</tns:WariantFormularza>")
            writer.WriteLine("<tns:CelZlozenia>0</tns:CelZlozenia>")
            writer.WriteLine("<tns:DataWytworzeniaJPK>" & Format(Now(), "yyyy-MM-ddTHH:mm:ss") & "</tns:DataWytworzeniaJPK>")
            ' Both dates are written exactly as passed.
            writer.WriteLine("<tns:DataOd>" & _DataOd & "</tns:DataOd>")
            writer.WriteLine("<tns:DataDo>" & _DataDo & "</tns:DataDo>")
            writer.WriteLine("<tns:NazwaSystemu>ExampleSoft (" & _Nazwa_Apka & ")</tns:NazwaSystemu>")
            writer.WriteLine("</tns:Naglowek>")
            writer.WriteLine("<tns:Podmiot1>")
            writer.WriteLine("<tns:NIP>" & JK_NIP_usun_znaki(_Licencja_NIP.ToString) & "</tns:NIP>")
            writer.WriteLine("<tns:PelnaNazwa>" & _Nazwa_Sprzedawcy.Trim & "</tns:PelnaNazwa>")
            writer.WriteLine("</tns:Podmiot1>")

            Dim _Licznik_Naglowka As Integer = 0
            Dim _Suma_Vat As Double = 0
            Dim _Przerwano As Boolean = False
            Try
                For Each row As DataRow In rows
                    'Sprawdzam czy nie ma daty...
                    Dim _DataRekord As Date
                    Try
                        ' The first 10 characters are tried first, so a text holding both date and
                        ' time still converts. If that fails, the whole value is converted directly.
                        _DataRekord = Mid(row(_Pole_DataSprzedazy).ToString, 1, 10) 'Jak juz jest data.
                    Catch ex As Exception
                        Try
                            _DataRekord = row(_Pole_DataSprzedazy)
                        Catch exxx As Exception
                            'Jak mamy błędny format daty
                            JK_Komunikat(_Tlo.Czerwone,
                                         _Ikona.ICO_Uwaga,
                                         "",
                                         "Błędny format daty!||Data: " & row(_Pole_DataSprzedazy) & "||Przerywam pracę!",
                                         "",
                                         _Button_Ikona.ICO_OK, "", _Button_Ikona.ICO_Brak, True, -1, DialogResult.OK)
                            ' The export stops here, and the unfinished file is deleted below.
                            _Przerwano = True
                            Exit For
                        End Try
                    End Try

                    ' Dates are compared as text, so _DataOd must already be in yyyy-MM-dd form. The
                    ' upper bound gets the literal suffix " 99:99:99": for an end date D the bound
                    ' reads "D 99:99:99", and a record formatted as just D is a prefix of it and sorts
                    ' below it, so the last day is included.
                    If Format(_DataRekord, "yyyy-MM-dd") >= _DataOd And Format(_DataRekord, "yyyy-MM-dd") <= Format(CDate(_DataDo), "yyyy-MM-dd 99:99:99") Then
                        jk_Progres.Label.Text = "Eksport dokumentu: " & row(_Pole_NrDokumentu)
                        ' DoEvents lets the progress label repaint inside the loop; the form is
                        ' disabled, so clicks on it are ignored meanwhile.
                        Application.DoEvents()
                        _Licznik_Naglowka += 1

                        writer.WriteLine("<tns:SprzedazWiersz>")
                        writer.WriteLine("<tns:LpSprzedazy>" & _Licznik_Naglowka & "</tns:LpSprzedazy>")
                        ' The default field name is "brak", so a caller that omits it reads a column
                        ' of that name. Passing an empty string writes "brak" without reading any
                        ' column.
                        If _Pole_NIP.Trim <> "" Then
                            ' & "" turns DBNull into an empty string. The cleaned NIP only decides
                            ' emptiness; the trimmed raw value is what gets written, or "brak" when
                            ' nothing is left.
                            writer.WriteLine("<tns:NrKontrahenta>" & IIf(JK_NIP_usun_znaki(row(_Pole_NIP) & "").Trim = "", "brak", (row(_Pole_NIP) & "").ToString.Trim) & "</tns:NrKontrahenta>")
                        Else
                            writer.WriteLine("<tns:NrKontrahenta>brak</tns:NrKontrahenta>")
                        End If

                        'Obsługa nazwy klienta
                        Dim _Nazwa As String = ""

                        ' Name parts join in the order name, first name, surname, with one space
                        ' between non-empty parts; "", "A", "B" gives "A B".
                        If _Pole_Nazwa.Trim <> "" Then
                            _Nazwa = (row(_Pole_Nazwa) & "").ToString.Trim
                        End If
                        If _Pole_Imie.Trim <> "" Then
                            _Nazwa &= IIf((_Nazwa.Trim = ""), "", " ") & (row(_Pole_Imie) & "").ToString.Trim
                        End If
                        If _Pole_Nazwisko.Trim <> "" Then
                            _Nazwa &= IIf((_Nazwa.Trim = ""), "", " ") & (row(_Pole_Nazwisko) & "").ToString.Trim
                        End If


                        ' "\N" is a literal backslash and N, since VB strings have no escapes. The
                        ' ampersand becomes a space because a bare & makes the XML unreadable; angle
                        ' brackets and quotes are escaped.
                        writer.WriteLine("<tns:NazwaKontrahenta>" & Security.SecurityElement.Escape(_Nazwa.Replace("\N", "").Replace("&", " ").Trim) & "</tns:NazwaKontrahenta>")

                        'Obsługiwam adres
                        Dim _Adres As String = ""

                        If _Pole_Miasto.Trim <> "" Then
                            _Adres = (row(_Pole_Miasto) & "").ToString.Trim
                        End If
                        If _Pole_Adres1.Trim <> "" Then
                            _Adres &= IIf((_Adres.Trim = ""), "", " ") & (row(_Pole_Adres1) & "").ToString.Trim
                        End If
                        If _Pole_Adres2.Trim <> "" Then
                            _Adres &= IIf((_Adres.Trim = ""), "", " ") & (row(_Pole_Adres2) & "").ToString.Trim
                        End If

                        writer.WriteLine("<tns:AdresKontrahenta>" & Security.SecurityElement.Escape(_Adres.Replace("&", " ").Trim) & "</tns:AdresKontrahenta>")
                        writer.WriteLine("<tns:DowodSprzedazy>" & Security.SecurityElement.Escape(row(_Pole_NrDokumentu).ToString) & "</tns:DowodSprzedazy>")
                        writer.WriteLine("<tns:DataWystawienia>" & Format(_DataRekord, "yyyy-MM-dd") & "</tns:DataWystawienia>")
                        writer.WriteLine("<tns:DataSprzedazy>" & Format(_DataRekord, "yyyy-MM-dd") & "</tns:DataSprzedazy>")

                        Dim _Vat As Integer = 0
                        If _Pole_stVAT.Trim <> "" Then
                            ' The rate column must hold a fraction: 0.23 times 100 gives 23. A column
                            ' holding 23 would give 2300 and match no case below. An empty value
                            ' counts as rate 0.
                            _Vat = CDbl(IIf((row(_Pole_stVAT) & "").ToString.Replace(".", ",").Trim = "", 0, (row(_Pole_stVAT) & "").ToString.Replace(".", ","))) * 100
                        Else
                            ' JK_Null turns DBNull into 0. Dots become commas because CDbl parses with
                            ' the current culture, which is expected to use a decimal comma.
                            Dim _Kwota_Vat As Double = Math.Round(CDbl(JK_Null(row(_Pole_Vat), 0).ToString.Replace(".", ",")), 2, MidpointRounding.AwayFromZero)
                            Dim _Kwota_Netto As Double = Math.Round(CDbl(JK_Null(row(_Pole_Netto), 0).ToString.Replace(".", ",")), 2, MidpointRounding.AwayFromZero)

                            ' Without a rate column the rate comes from the amounts: VAT 23.00 on net
                            ' 100.00 gives 23, and VAT 8.00 on net 100.00 gives 8. The result goes
                            ' into an Integer, so it is rounded once more. A net of zero gives an
                            ' infinite or NaN ratio, and the conversion to Integer then throws.
                            _Vat = Math.Round((_Kwota_Vat * 100) / _Kwota_Netto, 2, MidpointRounding.AwayFromZero)
                        End If
                        ' Only rates 0, 5, 7/8 and 22/23 write amount fields. A row with any other
                        ' rate still gets a number, and its VAT still goes into the control total.
                        Select Case _Vat

                            Case 0
                                ' Amounts are rounded to 2 places away from zero, and the comma goes
                                ' back to a dot because the XML needs a dot decimal: 1234,5 is written
                                ' as 1234.5.
                                writer.WriteLine("<tns:K_13>" & Math.Round(CDbl(JK_Null(row(_Pole_Netto), 0).ToString.Replace(".", ",")), 2, MidpointRounding.AwayFromZero).ToString.Replace(",", ".") & "</tns:K_13>") 'Do 3 m-ca mogą być same 0 (Wartość sprzedaży netto)

                            Case 5
                                writer.WriteLine("<tns:K_15>" & Math.Round(CDbl(JK_Null(row(_Pole_Netto), 0).ToString.Replace(".", ",")), 2, MidpointRounding.AwayFromZero).ToString.Replace(",", ".") & "</tns:K_15>") 'Do 3 m-ca mogą być same 0 (Wartość sprzedaży netto)
                                writer.WriteLine("<tns:K_16>" & Math.Round(CDbl(JK_Null(row(_Pole_Vat), 0).ToString.Replace(".", ",")), 2, MidpointRounding.AwayFromZero).ToString.Replace(",", ".") & "</tns:K_16>") 'Kwota podatku należnego

                            Case 7, 8
                                writer.WriteLine("<tns:K_17>" & Math.Round(CDbl(JK_Null(row(_Pole_Netto), 0).ToString.Replace(".", ",")), 2, MidpointRounding.AwayFromZero).ToString.Replace(",", ".") & "</tns:K_17>") 'Do 3 m-ca mogą być same 0 (Wartość sprzedaży netto)
                                writer.WriteLine("<tns:K_18>" & Math.Round(CDbl(JK_Null(row(_Pole_Vat), 0).ToString.Replace(".", ",")), 2, MidpointRounding.AwayFromZero).ToString.Replace(",", ".") & "</tns:K_18>") 'Kwota podatku należnego

                            Case 22, 23
                                writer.WriteLine("<tns:K_19>" & Math.Round(CDbl(JK_Null(row(_Pole_Netto), 0).ToString.Replace(".", ",")), 2, MidpointRounding.AwayFromZero).ToString.Replace(",", ".") & "</tns:K_19>") 'Do 3 m-ca mogą być same 0 (Wartość sprzedaży netto)
                                writer.WriteLine("<tns:K_20>" & Math.Round(CDbl(JK_Null(row(_Pole_Vat), 0).ToString.Replace(".", ",")), 2, MidpointRounding.AwayFromZero).ToString.Replace(",", ".") & "</tns:K_20>") 'Kwota podatku należnego

                        End Select

                        ' Each row is rounded before it is added, and the total is rounded again when
                        ' written to drop Double error.
                        _Suma_Vat += Math.Round(CDbl(JK_Null(row(_Pole_Vat), 0).ToString.Replace(".", ",")), 2, MidpointRounding.AwayFromZero) ' Łączna suma podatku należnego (VAT)

                        writer.WriteLine("</tns:SprzedazWiersz>")
                        ' Each finished row is flushed, so the file holds whole rows written so far.
                        writer.Flush()
                    End If
                Next
            Catch ex As Exception
                ' A row that cannot be written (an amount that is not a number, a net of zero)
                ' stops the export as a wrong date does.
                JK_Komunikat(_Tlo.Czerwone,
                             _Ikona.ICO_Uwaga,
                             "",
                             "Błąd eksportu!||" & ex.Message & "||Przerywam pracę!",
                             "",
                             _Button_Ikona.ICO_OK, "", _Button_Ikona.ICO_Brak, True, -1, DialogResult.OK)
                _Przerwano = True
            End Try
            If _Przerwano Then
                ' A stopped export leaves no file, so no truncated declaration looks complete.
                writer.Close()
                File.Delete(_Plik)
                JK_Progres_Ukryj(jk_Progres)
                _Forma.Enabled = True
                Exit Sub
            End If
            ' The control section is written only when at least one row fell in the range.
            ' LiczbaWierszySprzedazy then equals the last LpSprzedazy.
            If _Licznik_Naglowka > 0 Then
                writer.WriteLine("<tns:SprzedazCtrl>")
                writer.WriteLine("<tns:LiczbaWierszySprzedazy>" & _Licznik_Naglowka & "</tns:LiczbaWierszySprzedazy>")
                writer.WriteLine("<tns:PodatekNalezny>" & Math.Round(_Suma_Vat, 2, MidpointRounding.AwayFromZero).ToString.Replace(",", ".") & "</tns:PodatekNalezny>")
                writer.WriteLine("</tns:SprzedazCtrl>")
            End If

            writer.WriteLine("</tns:JPK>")
            writer.Flush()
            writer.Close()
            JK_Progres_Ukryj(jk_Progres)

            _Forma.Enabled = True
            JK_Komunikat(_Tlo.Zielone,
                         _Ikona.ICO_Informacja,
                         "",
                         "||Zakończono eksport dokumentów.||Dokumenty zapisano w " & JK_LastChar(fb.SelectedPath, "\"),
                         "",
                         _Button_Ikona.ICO_OK,
                         "",
                         _Button_Ikona.ICO_Brak,
                         True, -1,
                         Windows.Forms.DialogResult.OK)
        End If
    End Sub

    ''' <summary>
    ''' PING odpowiednik.
    ''' </summary>
    ''' <param name="_IP"></param>
    ''' <param name="_Port"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function JK_Ping(ByVal _IP As String, ByVal _Port As Integer) As Long
        ' The result is elapsed time in ticks of 100 ns, so 10,000 means 1 ms; -1 means the
        ' connection failed. DateTime.Now has a coarse resolution, so short times may read as 0.
        Dim pocz As Long = Now.Ticks
        Dim sock As New System.Net.Sockets.TcpClient()

        ' These timeouts apply to reads and writes after connecting. Connect itself waits for the
        ' system connection timeout.
        sock.ReceiveTimeout = 100
        sock.SendTimeout = 100
        sock.NoDelay = True
        Try
            sock.Connect(_IP, _Port)
            Return Now.Ticks - pocz
        Catch ex As Exception
            'Brak połączenia
            Return -1
        Finally
            sock.Close()
        End Try
    End Function

    ''' <summary>
    ''' Redukuje zużycie pamięci operacyjnej przez bieżący proces. Zwraca True jeżeli się udało.
    ''' </summary>
    ''' <returns>Zwraca True jeżeli się udało.</returns>
    ''' <remarks></remarks>
    Public Function JK_Redukuj_Pamiec() As Boolean
        JK_Czy_Demo_DLL("JK_Redukuj_Pamiec")
        Try
            Dim objCurrentProcess As Process = Process.GetCurrentProcess
            ' Collecting and then waiting for finalizers frees managed memory first, so the trim
            ' below works on a smaller heap.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            ' Passing -1 as both minimum and maximum asks Windows to remove as many pages as
            ' possible from the working set. Its Boolean result is not checked, so True is
            ' returned whenever the call completes.
            SetProcessWorkingSetSize(objCurrentProcess.Handle, -1, -1)
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Zapewnia, że na końcu będzie dodany ostatni znak.
    ''' Np.  C:\Mapa  -> C:\Mapa\
    ''' </summary>
    ''' <param name="_Par">Sprawdzany ciąg.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JK_LastChar(ByVal _Par As String, ByVal _Char As String) As String
        JK_Czy_Demo_DLL("JK_LastChar")
        JK_LastChar = _Par
        ' InStrRev gives the 1-based position of the last match, which equals the length only when
        ' the text already ends with _Char: "C:\Mapa" becomes "C:\Mapa\", "C:\" stays. An empty
        ' string is returned unchanged. A _Char longer than one character never matches the
        ' length, so it is always appended.
        If InStrRev(_Par, _Char) <> _Par.Length Then
            JK_LastChar = _Par & _Char
        End If
    End Function

    ''' <summary>
    ''' Sprawdza maksymalną wartość.
    ''' </summary>
    ''' <param name="_Par1"></param>
    ''' <param name="_Par2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JK_MAX(ByVal _Par1 As Object, ByVal _Par2 As Object)
        JK_Czy_Demo_DLL("JK_MAX")
        ' Ties return _Par2. The comparison is late-bound, so both values must be comparable.
        If _Par1 <= _Par2 Then
            Return _Par2
        Else
            Return _Par1
        End If
    End Function

    ''' <summary>
    ''' Sprawdza minimalną wartość.
    ''' </summary>
    ''' <param name="_Par1"></param>
    ''' <param name="_Par2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JK_MIN(ByVal _Par1 As Object, ByVal _Par2 As Object)
        JK_Czy_Demo_DLL("JK_MIN")
        ' Ties return _Par1.
        If _Par1 > _Par2 Then
            Return _Par2
        Else
            Return _Par1
        End If
    End Function

    ''' <summary>
    ''' Jeżei wartość jest puste zwraca zadaną wartość.
    ''' </summary>
    ''' <param name="_par1">Wartosc</param>
    ''' <param name="_par2">Zwraca nowa</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JK_Nothing(ByVal _par1 As Object, ByVal _par2 As Object)
        JK_Czy_Demo_DLL("JK_Nothing")
        JK_Nothing = _par1
        ' Only Nothing is replaced. DBNull.Value is not Nothing; JK_Null handles database values.
        If IsNothing(_par1) Then JK_Nothing = _par2
    End Function

    ''' <summary>
    ''' Jeżei wartość jest DbNull zwraca zadaną wartość. 
    ''' Stosowane w bazie MSSQL gdzie w zapytaniu masz pole NULL, a nie daty.
    ''' </summary>
    ''' <param name="_par1">Wartosc</param>
    ''' <param name="_par2">Zwraca nowa</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JK_Null(ByVal _par1 As Object, ByVal _par2 As Object)
        JK_Czy_Demo_DLL("JK_Null")
        JK_Null = _par1
        ' Only DBNull is replaced; Nothing passes through.
        If IsDBNull(_par1) Then JK_Null = _par2
    End Function

    ''' <summary>
    ''' Zamienia przecinek na kropke w typie globalnym na kropke.
    ''' </summary>
    ''' <param name="_par">Referencja do obiektu.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JK_Przecinek_To_Kropka(ByRef _par As Object) As String
        JK_Czy_Demo_DLL("JK_Przecinek_To_Kropka")
        ' InStr returns a position, and any non-zero position counts as True. The argument is
        ' ByRef but never changed.
        If InStr(_par.ToString, ",") Then
            JK_Przecinek_To_Kropka = Replace(_par.ToString, ",", ".")
        Else
            JK_Przecinek_To_Kropka = _par.ToString
        End If
    End Function

    ''' <summary>
    ''' "Mówi" początek lub koniec prac.
    ''' </summary>
    ''' <param name="_Poczatek">Jeżeli true to mowi początek. Jeżeli false to mowi koniec.</param>
    ''' <remarks></remarks>
    Sub JK_Powiedz(ByVal _Poczatek As Boolean)
        JK_Czy_Demo_DLL("JK_Powiedz")
        If _Poczatek = True Then
            My.Computer.Audio.Play(My.Resources.Rozpoczynam, AudioPlayMode.WaitToComplete)
        Else
            My.Computer.Audio.Play(My.Resources.Zakokonczylem, AudioPlayMode.WaitToComplete)
        End If
    End Sub

    ''' <summary>
    ''' Sprawdza czy text nie jest pusty. Jeżeli nie to dodaje znaki.
    ''' </summary>
    ''' <param name="_Sprawd">Sprawdzany tekst.</param>
    ''' <param name="_Dodaj">Jeżeli nie jest pusty to dodawa do niego znaki.</param>
    ''' <param name="_Czy_Na_Koncu">Jeżeli true to na końcu. False na początku.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JK_Czy_Puste(ByVal _Sprawd As String, ByVal _Dodaj As String, ByVal _Czy_Na_Koncu As Boolean) As String
        ' Text of only spaces counts as empty and is returned untrimmed. "abc", ";", True gives
        ' "abc;".
        If _Sprawd.Trim <> "" Then
            If _Czy_Na_Koncu = True Then
                Return _Sprawd & _Dodaj 'Dodajemy na końcu.
            Else
                Return _Dodaj & _Sprawd 'Dodajemy na początku.
            End If
        End If
        Return _Sprawd  'Zwracamy pusty.
    End Function

    ''' <summary>
    ''' Mówi co podasz jako kod.
    ''' </summary>
    ''' <param name="_Co_Powiedziec"></param>
    ''' <param name="_Czekac"></param>
    ''' <remarks></remarks>
    Sub JK_Powiedz_Co(ByVal _Co_Powiedziec As Object, ByVal _Czekac As Boolean)
        JK_Czy_Demo_DLL("JK_Powiedz_Co")
        If _Czekac = True Then
            My.Computer.Audio.Play(_Co_Powiedziec, AudioPlayMode.WaitToComplete)
        Else
            AddHandler BW.DoWork, AddressOf BW_DoWork
            BW.WorkerReportsProgress = True
            BW.WorkerSupportsCancellation = True
            ' The sound is kept at module level for BW_DoWork; a later call replaces it.
            __Co_Powiedziec = _Co_Powiedziec
            ' BW_DoWork is called directly, so playback starts on the calling thread. Background
            ' mode returns without waiting.
            BW_DoWork()
        End If
    End Sub

    Private Sub BW_DoWork()
        My.Computer.Audio.Play(__Co_Powiedziec, AudioPlayMode.Background)
        BW.CancelAsync()
    End Sub

    ''' <summary>
    ''' Procedura prostego koduje/dekoduje ciąg tekstowy.
    ''' </summary>
    ''' <param name="_Par1">Ciąg wejściowy.</param>
    ''' <param name="_Kr">Kierunek. True to deko, gre false to koduje.</param>
    ''' <param name="_Par2">*Opcjonalne. Jeżeli podasz cokolwiek jest to kod DLL. Lepiej wogóle nie podawać.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JK_Kr(ByVal _Par1 As String, ByVal _Kr As Boolean, Optional ByVal _Par2 As String = "") As String
        JK_Kr = ""
        Dim _X As Integer

        ' Each direction undoes the other: a shift added one way is subtracted the other way. A
        ' _Par2 other than "" or "DLL" returns "".
        If _Par2 = "" Then
            If _Kr = True Then
                For _X = 1 To _Par1.Length
                    ' _X / 2 differs from _X \ 2 only for odd _X: 3 / 2 is 1.5 but 3 \ 2 is 1. Odd
                    ' and even positions get different shifts.
                    If _X / 2 <> _X \ 2 Then
                        JK_Kr = JK_Kr & Chr(Asc(Mid(_Par1, _X, 1)) + 15)
                    Else
                        JK_Kr = JK_Kr & Chr(Asc(Mid(_Par1, _X, 1)) - 12)
                    End If
                Next
            Else
                For _X = 1 To _Par1.Length
                    If _X / 2 <> _X \ 2 Then
                        JK_Kr = JK_Kr & Chr(Asc(Mid(_Par1, _X, 1)) - 15)
                    Else
                        JK_Kr = JK_Kr & Chr(Asc(Mid(_Par1, _X, 1)) + 12)
                    End If
                Next
            End If
        ElseIf _Par2 = "DLL" Then
            If _Kr = True Then
                For _X = 1 To _Par1.Length
                    If _X / 2 <> _X \ 2 Then
                        JK_Kr = JK_Kr & Chr(Asc(Mid(_Par1, _X, 1)) + 13)
                    Else
                        JK_Kr = JK_Kr & Chr(Asc(Mid(_Par1, _X, 1)) - 14)
                    End If
                Next
            Else
                For _X = 1 To _Par1.Length
                    If _X / 2 <> _X \ 2 Then
                        JK_Kr = JK_Kr & Chr(Asc(Mid(_Par1, _X, 1)) - 13)
                    Else
                        JK_Kr = JK_Kr & Chr(Asc(Mid(_Par1, _X, 1)) + 14)
                    End If
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Sprawdza czy jest cyfra 0-9, przecinek, kropka lub enter.
    ''' </summary>
    ''' <param name="e">Argumenty tekstbox (Procedura e).</param>
    ''' <returns>True jeżeli jest zgodne wprowadzanie.</returns>
    ''' <remarks></remarks>
    Public Function JK_Czy_Digital(ByRef e As KeyPressEventArgs) As Boolean
        JK_Czy_Digital = True
        ' Tab (9), Backspace (8) and Enter (13) always pass. The allowed set also holds a space.
        ' Setting e.Handled is left to the caller.
        If (Asc(e.KeyChar) <> 9) And (Asc(e.KeyChar) <> 8) And (Asc(e.KeyChar) <> 13) And (Asc(e.KeyChar) <> 13) Then
            If InStr("0123456789,. ", e.KeyChar) = 0 Then JK_Czy_Digital = False
        End If
    End Function

    ''' <summary>
    ''' Sprawdza czy jest cyfra 0-9 lub enter.
    ''' </summary>
    ''' <param name="e">Argumenty tekstbox (Procedura e).</param>
    ''' <returns>True jeżeli jest zgodne wprowadzanie.</returns>
    ''' <remarks></remarks>
    Public Function JK_Czy_Int(ByRef e As KeyPressEventArgs) As Boolean
        JK_Czy_Int = True
        If (Asc(e.KeyChar) <> 9) And (Asc(e.KeyChar) <> 8) And (Asc(e.KeyChar) <> 13) And (Asc(e.KeyChar) <> 13) Then
            If InStr("0123456789", e.KeyChar) = 0 Then JK_Czy_Int = False
        End If
    End Function

    ''' <summary>
    ''' Zamienia białe miejsce na _Zamien_Na.
    ''' </summary>
    ''' <param name="_String"></param>
    ''' <param name="_Zamien_Na"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JK_Replace_WhiteSpace(ByVal _String As String, Optional ByVal _Zamien_Na As Char = " "c) As String
        ' Each whitespace character is replaced one for one, so length is kept; a CR LF pair
        ' becomes two replacement characters.
        Dim chars() As Char = _String.ToCharArray
        For i As Integer = 0 To chars.Length - 1
            If Char.IsWhiteSpace(chars(i)) Then chars(i) = _Zamien_Na
        Next
        Return New String(chars)
    End Function

    ''' <summary>
    ''' Dzieli tekst na części o długości 200 znaków.
    ''' </summary>
    ''' <param name="_Tekst">Tekst</param>
    ''' <param name="_Znak_Podzialu">Opcjonalny znak podziału.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Komunikat_Podziel(ByVal _Tekst As String, Optional ByVal _Znak_Podzialu As String = "|") As String
        Dim Znak As Integer
        Dim Starter As Integer

        _Tekst = _Tekst.Trim
        Dim wol As Integer = _Tekst.Length
        Starter = 1
        Dim pom As String
        Dim z As String = ""

        ' Each chunk is at most 200 characters and breaks after the last space in it, keeping the
        ' space; with no space it cuts at 200. A 450-character text without spaces gives chunks of
        ' 200, 200 and 50.
        While wol > 200
            pom = Mid(_Tekst, 1, 200)
            Znak = InStrRev(pom, " ")
            If Znak <= 0 Then Znak = 200
            z &= _Znak_Podzialu & Mid(pom, 1, Znak)
            Starter = Znak + 1
            _Tekst = Mid(_Tekst, Starter)
            wol = _Tekst.Length
        End While
        ' Every chunk, the first included, is preceded by the separator. Empty text gives the
        ' separator alone.
        z &= _Znak_Podzialu & _Tekst

        ' Line breaks become "|" even when a different separator was given.
        Return Replace(z, vbNewLine, "|")
    End Function

    Public Sub oo()
    End Sub

    Public Enum Standard_Znakow
        ''' <summary>
        ''' Windows1250
        ''' </summary>
        ''' <remarks></remarks>
        Windows1250 = 0
        ''' <summary>
        ''' Latin II
        ''' </summary>
        ''' <remarks></remarks>
        LatinII = 1
        ''' <summary>
        ''' Mazovia, CP852
        ''' </summary>
        ''' <remarks></remarks>
        Mazovia = 2
    End Enum

    ''' <summary>
    ''' Zmany standardu kodowania liter.
    ''' </summary>
    ''' <param name="format_we">Standard wejsciowy.</param>
    ''' <param name="format_wy">Standard wyjśiowy.</param>
    ''' <param name="tekst">Tekst do konwersji.</param>
    ''' <returns>Zwraca zmieniony tekst.</returns>
    ''' <remarks></remarks>
    Public Function JK_Konwertuj_Tekst(ByVal format_we As Standard_Znakow, ByVal format_wy As Standard_Znakow, ByVal tekst As String) As String
        ' The three tables are parallel, 18 codes each; the same index stands for the same letter
        ' in each standard.
        Dim _esc_latin2 As Integer() = New Integer() { _
 165, 198, 202, 163, 209, 211, 140, 143, 175, 185, 230, 234, 179, 241, 243, 156, 159, 191}
        Dim _esc_cp852 As Integer() = New Integer() { _
 164, 143, 168, 157, 227, 224, 151, 141, 189, 165, 134, 169, 136, 228, 162, 152, 171, 190}
        Dim _esc_win1250 As Integer() = New Integer() { _
 143, 149, 144, 156, 165, 163, 152, 160, 161, 134, 141, 145, 146, 164, 162, 158, 166, 167}
        ' Only the Mazovia to Windows1250 pair changes the text; every other pair returns it
        ' unchanged.
        If format_we <> format_wy Then
            Select Case format_we

                Case Standard_Znakow.Mazovia
                    Select Case format_wy
                        Case Standard_Znakow.Mazovia
                            Return tekst
                        Case Standard_Znakow.LatinII
                            Return tekst
                        Case Standard_Znakow.Windows1250
                            Dim wynik As String = ""
                            For Each c As Char In tekst.ToCharArray
                                ' A character whose code is in _esc_win1250 is replaced by the
                                ' code at the same index of _esc_latin2; others are copied. Asc
                                ' uses the system ANSI code page.
                                If Array.IndexOf(_esc_win1250, Asc(c)) > -1 Then
                                    wynik &= Chr(_esc_latin2(Array.IndexOf(_esc_win1250, Asc(c))))
                                Else
                                    wynik &= c
                                End If
                            Next
                            Return wynik
                    End Select

                Case Standard_Znakow.LatinII
                    Select Case format_wy
                        Case Standard_Znakow.Mazovia
                            Return tekst
                        Case Standard_Znakow.LatinII
                            Return tekst
                        Case Standard_Znakow.Windows1250
                            Return tekst
                    End Select

                Case Standard_Znakow.Windows1250
                    Select Case format_wy
                        Case Standard_Znakow.Mazovia
                            Return tekst
                        Case Standard_Znakow.LatinII
                            Return tekst
                        Case Standard_Znakow.Windows1250
                            Return tekst
                    End Select

            End Select
        Else
            Return tekst
        End If
    End Function

    ''' <summary>
    ''' Sprawdza czy jest podane pole NIP. Jeżeli w kraju z podanego typu istnieje ptencjalny NIP z prefiksem typu PL typu, 
    ''' Który jest zapisany w teksście. Pomija go.
    ''' </summary>
    ''' <param name="_NIP">Tekst do sprawdzenia.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JK_NIP_usun_znaki(ByVal _NIP As String) As String
        ' & "" turns Nothing into an empty string.
        Dim _CleanNIP As String = (_NIP & "").Replace(" ", "").Replace("-", "").Trim
        ' Lower and upper case differ only when the text holds a letter; without letters the
        ' cleaned text is returned as is.
        If _CleanNIP.ToLower <> _CleanNIP.ToUpper Then
            Dim chars() As Char = _CleanNIP.ToCharArray
            Dim _DozolonyZnak As String = ""
            For Each c As Char In chars
                If IsNumeric(c) Then _DozolonyZnak &= c
            Next
            Dim _dlugoscNIP As Integer = _CleanNIP.Length
            Dim _DlugoscDozolonego As Integer = _DozolonyZnak.Trim.Length
            ' At least two non-digit characters are needed before a country prefix is looked for;
            ' this also keeps the Mid start at 1 or more.
            If _dlugoscNIP >= _DlugoscDozolonego + 2 Then
                'Mamy alpanumeryczne pole i musimy pomnić wyszukać wyszukać symbol kraju.
                Dim _SymboleKraju() As String = New String() {"AF", "AL", "DZ", "AD", "AO", "AI", "AQ", "AG", "SA", "AR", "AM", "AW", "AU", "AT", _
                            "AZ", "BS", "BH", "BD", "BB", "BE", "BZ", "BJ", "BM", "BT", "BY", "MM", "BO", "BQ", "BA", "BW", "BR", "BN", _
                            "IO", "VG", "BG", "BF", "BI", "CL", "CN", "HR", "CW", "CY", "TD", "ME", "CZ", "UM", "DK", "CD", "DM", "DO", "DJ", "EG", _
                            "EC", "ER", "EE", "ET", "FK", "FJ", "PH", "FI", "FR", "TF", "GA", "GM", "GS", "GH", "GI", "GR", "GD", "GL", "GE", "GU", _
                            "GG", "GF", "GY", "GP", "GT", "GW", "GQ", "GN", "HT", "ES", "NL", "HN", "HK", "IN", "ID", "IQ", "IR", "IE", "IS", "IL", _
                            "JM", "JP", "YE", "JE", "JO", "KY", "KH", "CM", "CA", "QA", "KZ", "KE", "KG", "KI", "CO", "KM", "CG", "KR", "KP", "CR", _
                            "CU", "KW", "LA", "LS", "LB", "LR", "LY", "LI", "LT", "LU", "LV", "MK", "MG", "YT", "MO", "MW", "MV", "MY", "ML", "MT", _
                            "MP", "MA", "MQ", "MR", "MU", "MX", "FM", "MD", "MC", "MN", "MS", "MZ", "NA", "NR", "NP", "DE", "NE", "NG", "NI", "NU", _
                            "NF", "NO", "NC", "NZ", "OM", "PK", "PW", "PS", "PA", "PG", "PY", "PE", "PN", "PF", "PL", "PR", "PT", "TW", "ZA", "CF", _
                            "CV", "RE", "RU", "RO", "RW", "EH", "KN", "LC", "VC", "BL", "MF", "PM", "SV", "AS", "WS", "SM", "SN", "RS", "SC", "SL", _
                            "SG", "SX", "SK", "SI", "SO", "LK", "US", "SZ", "SD", "SR", "SJ", "SY", "CH", "SE", "TJ", "TH", "TZ", "TL", "TG", "TK", _
                            "TO", "TT", "TN", "TR", "TM", "TC", "TV", "UG", "UA", "UY", "UZ", "VU", "WF", "VA", "VE", "HU", "GB", "VN", "IT", "CI", _
                            "BV", "CX", "IM", "SH", "AX", "CK", "VI", "HM", "CC", "MH", "FO", "SB", "ST", "ZM", "ZW", "AE"}
                ' The two characters right before the digits are checked, assuming the digits come
                ' last: "PL123" has length 5 and 3 digits, so Mid starts at 1 and reads "PL". A
                ' lower-case "pl" is found as well.
                If Array.IndexOf(_SymboleKraju, Mid(_CleanNIP, _dlugoscNIP - _DlugoscDozolonego - 1, 2).ToUpper) > -1 Then
                    _DozolonyZnak = Mid(_CleanNIP, _dlugoscNIP - _DlugoscDozolonego - 1, 2).ToUpper & _DozolonyZnak
                End If
            End If
            Return (_DozolonyZnak.Trim)
        Else
            Return _CleanNIP
        End If
    End Function

    ''' <summary>
    ''' Zapisuje użycie programu (czas, program, wersja, użytkownik) w pliku Uzycia_Aplikacji.log
    ''' w katalogu programu; wołane po każdym przebiegu zegara. Błąd zapisu jest pomijany.
    ''' </summary>
    Public Sub JK_UploadFile_UzyciaAplikacji_Timer()
        Try
            File.AppendAllText(Path.Combine(My.Application.Info.DirectoryPath, "Uzycia_Aplikacji.log"), Format(Now, "yyyy-MM-dd HH:mm:ss") & vbTab & My.Application.Info.AssemblyName &
                               vbTab & My.Application.Info.Version.ToString & vbTab & Environment.UserName & vbNewLine)
        Catch ex As Exception
        End Try
    End Sub

End Module
