' Reads connection settings from the registry, logs in to the CDNBase application, then turns each
' document returned by the SQL table function dbo.cyreza into a receipt through the CDNHlmn API.
' Generuj_Dokumenty is the entry point: it calls LogowanieAutomatyczne, runs Generuj only if the
' login returned True, and always ends with Wylogowanie. The module fields hold the state these
' steps share: the login, the current session, the document collection, the error flag and two
' option switches. Generuj re-runs the query after each pass until it returns no rows or an error
' is flagged.
Imports Microsoft.Win32
Imports System
Imports System.Data
Imports ADODB
Imports CDNBase
Imports CDNHlmn

Module GenerujDokumenty
    ''' <summary>
    ''' Error flag read by Generuj (to stop its loop) and by Generuj_Dokumenty (to decide whether to
    ''' close the status form). This module only ever sets it to True, so once raised it stays
    ''' raised for later calls in the same process.
    ''' </summary>
    Public GenerujDokumenty_BLAD As Boolean = False
    ''' <summary>
    ''' Filled by LogowanieAutomatyczne and used by Generuj to open a new session for every
    ''' document. Wylogowanie sets it back to Nothing.
    ''' </summary>
    Private Login As CDNBase.ILogin
    ''' <summary>
    ''' Replaced for each processed row in Generuj, so every document is saved through its own
    ''' session.
    ''' </summary>
    Private Sesja As CDNBase.AdoSession

    ''' <summary>
    ''' Document collection bound to the current Sesja and recreated together with it. Generuj
    ''' indexes it with a filter string to fetch a single document.
    ''' </summary>
    Private Dokumenty As CDNHlmn.DokumentyHaMag

    ''' <summary>
    ''' Created in LogowanieAutomatyczne and released in Wylogowanie through UnlockApp.
    ''' </summary>
    Private CDN_Application As CDNBase.Application = Nothing

    ''' <summary>
    ''' When True, Generuj copies the document's modifying operator onto the document and onto the
    ''' related documents from the row's warehouse after generation.
    ''' </summary>
    Public _Podmien_Operatora As Boolean
    ''' <summary>
    ''' Gates only the informational status lines. Error lines are written regardless of this
    ''' switch.
    ''' </summary>
    Public _Pokazuj_Status As Boolean


    ''' <summary>
    ''' Returns True only after the login succeeded, no HASP error was reported, and both a session
    ''' and the document collection were created. Any exception is written to the status form and
    ''' returns False. It does not set GenerujDokumenty_BLAD.
    ''' </summary>
    Private Function LogowanieAutomatyczne(ByVal _Moduly As String) As Boolean
        ' The status bar text is saved here and restored on success, so the temporary login
        ' messages do not stay on the form.
        Dim _Ostatni_Status = Form1.TSL_Status.Text
        LogowanieAutomatyczne = False


        Dim Program_Login As String
        Dim Program_Haslo As String
        Dim _Baza As String

        If _Pokazuj_Status = True Then JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Rozpoczynam logowanie do Optimy...")

        Try
            Program_Login = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Nakladka_Operator", False)
            Program_Haslo = JK_Bibliotekax_4.Module_JK_Funkcje.JK_Kr(JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Nakladka_Haslo", False), False)
            _Baza = ""
            ' The stored database acronym loses its "CDN_" prefix before login; for example,
            ' "CDN_ABC" is passed as "ABC".
            _Baza = Replace(JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Serwer_Baza_Akronim", False), "CDN_", "")

            'utworzenie obiektu Optimy
            CDN_Application = New CDNBase.Application
            ' ustawienie sciezki Optimy - bez tego nie dziala rejestracja ponizej (dll - aplikacja[0])
            JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj_Sciezka_Optima()
            ' The path is applied both to the process working directory and to
            ' My.Computer.FileSystem, so relative lookups made during login resolve against the
            ' application folder.
            System.Environment.CurrentDirectory = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj_Sciezka_Optima
            My.Computer.FileSystem.CurrentDirectory = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj_Sciezka_Optima

            ' The HASP command line is set only when the key exists and its trimmed value is
            ' non-empty. Otherwise the application object keeps its own default.
            If JK_Bibliotekax_4.JK_Rejestry.Rejestr_Czy_jest("Serwer_HASP", False) = True Then
                Dim _serwer_hasp As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Serwer_HASP", False).ToString.Trim
                If _serwer_hasp <> "" Then
                    CDN_Application.HASPServerCommandLine = _serwer_hasp
                End If
            End If

            ' The argument only seeds the registry key when the key is missing. Once the key
            ' exists, its stored value decides which modules are requested, so changing the
            ' caller's module string has no further effect.
            If JK_Bibliotekax_4.JK_Rejestry.Rejestr_Czy_jest("Wymagane moduły Optimy <KB;KB+;HA;HA+;KP;KH;KH+>", False) = False Then
                If _Moduly.Trim <> "" Then
                    JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Wymagane moduły Optimy <KB;KB+;HA;HA+;KP;KH;KH+>", _Moduly, False)
                Else
                    JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Wymagane moduły Optimy <KB;KB+;HA;HA+;KP;KH;KH+>", "", False)
                End If
            End If

            Try
                ' An empty module setting falls through to the plain three-argument login, in
                ' which no module flags are passed.
                If JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Wymagane moduły Optimy <KB;KB+;HA;HA+;KP;KH;KH+>", False).ToString.Trim <> "" Then
                    Dim _Moduly_String As String = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Wymagane moduły Optimy <KB;KB+;HA;HA+;KP;KH;KH+>", False).ToString.Trim.ToUpper
                    ' The setting is upper-cased and split on semicolons without trimming each
                    ' token. For example, "KB;HA" gives "KB" and "HA", while "KB; HA" gives " HA",
                    ' which matches no case below.
                    Dim _Moduly_String_Podziel() As String = _Moduly_String.Split(";"c)

                    Dim _Pytaj_PR As Boolean = False
                    Dim _Pytaj_PN As Boolean = False
                    Dim _Pytaj_ZK As Boolean = False
                    Dim _Pytaj_FA As Boolean = False
                    Dim _Pytaj_MG As Boolean = False
                    Dim _Pytaj_PK As Boolean = False
                    Dim _Pytaj_PO As Boolean = False
                    Dim _Pytaj_AN As Boolean = False
                    Dim _Pytaj_CR As Boolean = False
                    Dim _Pytaj_CRM As Boolean = False
                    Dim _Pytaj_PN2 As Boolean = False
                    Dim _Pytaj_PAK As Boolean = False
                    Dim _Pytaj_BIU As Boolean = False
                    Dim _Pytaj_SRW As Boolean = False
                    Dim _Pytaj_OBD As Boolean = False
                    Dim _Pytaj_KB As Boolean = False
                    Dim _Pytaj_KB2 As Boolean = False
                    Dim _Pytaj_MG2 As Boolean = False

                    ' Each recognised token switches on one flag, and "MAG" and "HA" share the
                    ' same flag. Unknown tokens are ignored and repeated tokens are harmless. For
                    ' "KB;HA", only _Pytaj_KB and _Pytaj_MG become True.
                    For Each _Element As String In _Moduly_String_Podziel
                        Select Case _Element
                            Case "KP"
                                _Pytaj_PR = True
                            Case "KH"
                                _Pytaj_PN = True
                            Case "ST"
                                _Pytaj_ZK = True
                            Case "FA"
                                _Pytaj_FA = True
                            Case "MAG", "HA"
                                _Pytaj_MG = True
                            Case "PK"
                                _Pytaj_PK = True
                            Case "PK+"
                                _Pytaj_PO = True
                            Case "ANL"
                                _Pytaj_AN = True
                            Case "CRM"
                                _Pytaj_CR = True
                            Case "CRM+"
                                _Pytaj_CRM = True
                            Case "KH+"
                                _Pytaj_PN2 = True
                            Case "DET"
                                _Pytaj_PAK = True
                            Case "BIU"
                                _Pytaj_BIU = True
                            Case "SRW"
                                _Pytaj_SRW = True
                            Case "OBD"
                                _Pytaj_OBD = True
                            Case "KB"
                                _Pytaj_KB = True
                            Case "KB+"
                                _Pytaj_KB2 = True
                            Case "HA+"
                                _Pytaj_MG2 = True

                        End Select
                    Next


                    ' The flags are passed in a different order from their declarations (for
                    ' example, _Pytaj_PN2 is third and _Pytaj_CRM is last). Keep this positional
                    ' order when adding a module.
                    Login = CDN_Application.Login(Program_Login, Program_Haslo, _Baza,
                                                  _Pytaj_PR, _
                                                  _Pytaj_PN, _
                                                  _Pytaj_PN2, _
                                                  _Pytaj_ZK, _
                                                  _Pytaj_FA, _
                                                  _Pytaj_MG, _
                                                  _Pytaj_PK, _
                                                  _Pytaj_PO, _
                                                  _Pytaj_CR, _
                                                  _Pytaj_AN, _
                                                  _Pytaj_PAK, _
                                                  _Pytaj_BIU, _
                                                  _Pytaj_SRW, _
                                                  _Pytaj_OBD, _
                                                  _Pytaj_KB, _
                                                  _Pytaj_KB2, _
                                                  _Pytaj_MG2, _
                                                  _Pytaj_CRM)
                Else
                    Login = CDN_Application.Login(Program_Login, Program_Haslo, _Baza)
                End If


            Catch ex As Exception
                If Not IsNothing(ex.InnerException) Then
                    JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd logowania do Optimy - problem z modułami - logowanie wg ustawień operatora! " & vbCrLf & ex.Message & vbCrLf & ex.InnerException.Message)
                Else
                    JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd logowania do Optimy - problem z modułami - logowanie wg ustawień operatora! " & vbCrLf & ex.Message)
                End If
                ' Any failure while parsing modules or logging in with module flags is reported,
                ' then the login is retried without flags. An exception from this retry reaches
                ' the outer Catch.
                Login = CDN_Application.Login(Program_Login, Program_Haslo, _Baza)
            End Try

            ' A non-empty HASP description ends the function with False before any session is
            ' created, so Generuj is not run.
            If CDN_Application.HASPErrorDesc.Trim <> "" Then
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CHASPError (sprawdź w konfiguracji aplikacji ustawienia wymaganych modułów): " & CDN_Application.HASPErrorDesc.Trim)
                Exit Function
            End If

            ' podlaczenie sesji ADO
            Sesja = Login.CreateSession()

            ' *** tworzenie obiektow biznesowych ***
            Dokumenty = Sesja.CreateObject("CDN.DokumentyHaMag", Nothing)
            ' ***************

            Form1.TSL_Status.Text = "Logowanie do Opt!my poprawne."
            If _Pokazuj_Status = True Then JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Logowanie do Opt!my poprawne.")


            ' Success is signalled only at this point, after Sesja and Dokumenty exist, so Generuj
            ' can rely on Login being usable.
            LogowanieAutomatyczne = True
            Form1.TSL_Status.Text = _Ostatni_Status
            If _Pokazuj_Status = True Then JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Logowanie do Optimy poprawne.")

        Catch ex As Exception
            ' On this path the function returns False and GenerujDokumenty_BLAD is not touched.
            ' The caller then skips Generuj and goes straight to logging out.
            If Not IsNothing(ex.InnerException) Then
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd logowania do Optimy! " & vbCrLf & ex.Message & vbCrLf & ex.InnerException.Message)
            Else
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd logowania do Optimy! " & vbCrLf & ex.Message)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Releases only Login and CDN_Application. Any exception is swallowed, including the one
    ''' raised when CDN_Application is already Nothing, so this can be called after a failed or
    ''' partial login.
    ''' </summary>
    Sub Wylogowanie()
        Try
            ' *** zwalnianie obiektow ***
            Login = Nothing
            CDN_Application.UnlockApp()
            CDN_Application = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Processes documents in passes: each pass queries the pending list and handles every row, and
    ''' the loop repeats while rows keep coming back and no error has been flagged. At the end it
    ''' restores the status bar and resets the countdown label shown on Form1.
    ''' </summary>
    Private Sub Generuj()
        Dim _ost_Status = Form1.TSL_Status.Text
        Form1.Refresh()
        Form1.TSP1.Visible = True
        Form1.TS_Lewy.Refresh()
        Form1.TSL_Status.Text = "Generowanie dokumentów..."
        Form1.TS_Lewy.Refresh()

        If _Pokazuj_Status = True Then JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("pobieranie listy dokumentów ...")
        Form1.Refresh()

        ' The query is rebuilt each pass, so registry changes and documents that have already been
        ' converted are reflected in the next pass.
        While True
            Dim _SQL_1 As String = ""
            ' The first four registry values are embedded as quoted strings. The fifth, the
            ' conversion mode (-1, 1 or 0), is embedded unquoted as a number. A non-empty
            ' "additional filter" value is appended verbatim after WHERE.
            _SQL_1 = "select * from dbo.cyreza(" & _
                        "'" & JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Dokumenty od dnia (yyyy-mm-dd)", False).ToString.Trim & "', " & _
                        "'" & JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Atrybut dokumentu (ID, ID2, ID3, ...)", False).ToString.Trim & "', " & _
                        "'" & JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Wartość atrybutu dokumentu (Gotówka,PayU,...)", False).ToString.Trim & "', " & _
                        "'" & JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Wartość nazwa płatności dokumentu (Gotówka,PayU,...)", False).ToString.Trim & "'," & _
                        "" & JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Przekształcaj dokumenty (Bufor): -1 Tak oraz NIE; 1 Tak; 0 NIE <-1/1/0>", False).ToString.Trim & ") AS CYREZA_1 " & _
                         "INNER JOIN CDN.TraNag ON CYREZA_1.TrnID = CDN.TraNag.TrN_TrNID " & _
                         "" & _
                        IIf(JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Dodatkowy filtr SQL dokumentów", False).Trim <> "", " where " & JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Dodatkowy filtr SQL dokumentów", False).Trim, "")


            Dim _DTE As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_WykonajPolecenie_ExecuteReader(_SQL_1)
            ' An empty result is the normal way the loop ends.
            If _DTE.Rows.Count > 0 Then
                ' When the library holds a last error message, the rows are skipped and the While
                ' loop queries again.
                If JK_Bibliotekax_4.JK_Module1._Bledy_Ostatni_Komunikat = "" Then

                    ' A fresh session and document collection are opened for every row, so the
                    ' saves and deletes below affect only this document's work.
                    For Each _DataRow As DataRow In _DTE.Rows

                        ' podlaczenie sesji ADO
                        Sesja = Login.CreateSession()

                        ' *** tworzenie obiektow biznesowych ***
                        Dokumenty = Sesja.CreateObject("CDN.DokumentyHaMag", Nothing)
                        ' ***************


                        Form1.TSL_Status.Text = "Przekształcanie dokumentu : " & _DataRow.Item("Trn_NumerPelny")
                        If _Pokazuj_Status = True Then JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Przekształcanie dokumentu : " & _DataRow.Item("Trn_NumerPelny"))
                        Form1.TS_Lewy.Refresh()

                        Try
                            If _Pokazuj_Status = True Then JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Odszukuję dokument o TrN_TrnID = " & _DataRow.Item("TrnID"))

                            ' The collection indexer takes a filter expression and returns the
                            ' matching document. Its ID is used in every later query for this row.
                            Dim Dokument As IDokumentHaMag = Dokumenty("TrN_TrnID = " & _DataRow.Item("TrnID"))

                            ' *** szukanie wszystkich powiązaych dokumentów, zaraportowanych do danego dokumentu, z pominięciem magazynu źr.
                            Dim _DT_T As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select("TrR_TrNId", _
                                                                         "CDN.TraNagRelacje INNER JOIN CDN.TraNag ON CDN.TraNagRelacje.TrR_TrNId = CDN.TraNag.TrN_TrNID", _
                                                                         "(TrR_FaTyp = 308) AND (TrR_FaId = " & Dokument.ID & ") AND (TrR_TrNTyp = 306)")

                            ' Collects the related type-306 documents that existed before
                            ' aggregation. For example, relation rows 15 and 22 give
                            ' "15,22,-99999".
                            Dim _IDS As String = ""
                            For Each _RCW As DataRow In _DT_T.Rows
                                _IDS &= _RCW.Item("TrR_TrNId") & ","
                            Next
                            ' The trailing sentinel keeps the IN list valid when no relations
                            ' exist; in that case the list is just "-99999".
                            _IDS = _IDS & "-99999"


                            Dim _SerwisHaMag As CDNHlmn.SerwisHaMag = Sesja.CreateObject("CDN.SerwisHaMag")

                            Dim _rsDokumenty As ADODB.Recordset
                            _rsDokumenty = Sesja.CreateObject("ADODB.Recordset")
                            If _Pokazuj_Status = True Then JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Wysyłam polecenie generowania do API...")
                            ' The recordset is the list of documents to aggregate and holds a
                            ' single column, ID, containing this document's ID.
                            _rsDokumenty.Open("select ID= " & Dokument.ID, Sesja.Connection, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)

                            ' *** AgregujDokumenty2 ***
                            ' msg			- komunikat
                            ' sukces_agr	- liczba pozytywnie zagregowanych dokumentow
                            ' blad_agr	- liczba dokumentow w których wystapil blad
                            Dim sukces_agr, blad_agr, msg As Integer
                            ' The aggregation runs with the document's type, the row's MagID and
                            ' type 306. The success count, error count and message are returned
                            ' through the last three ByRef arguments.
                            _SerwisHaMag.AgregujDokumenty2(Dokument.TypDokumentu, _rsDokumenty, _
                                    _DataRow.Item("MagID"), _
                                    306, _
                                    sukces_agr, blad_agr, msg)
                            ' The recordset is closed before the error check, so it is released
                            ' even when the row is then reported as failed.
                            _rsDokumenty.Close()
                            ' A document the aggregation failed on is an error of this receipt:
                            ' nothing is saved or deleted, and the Catch below reports it.
                            If blad_agr > 0 Then Throw New Exception("AgregujDokumenty2: błędów " & blad_agr & ", komunikat " & msg)


                            ' The first save commits the aggregation, so the relation query below
                            ' sees the documents it created.
                            Sesja.Save()


                            ' ** usuwanie transakcji pośrednich ***
                            ' ***********************************
                            Dim _DT_T2 As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select("TrR_TrNId", _
                                                                         "CDN.TraNagRelacje INNER JOIN CDN.TraNag ON CDN.TraNagRelacje.TrR_TrNId = CDN.TraNag.TrN_TrNID", _
                                                                         "(TrR_FaTyp = 308) AND (TrR_FaId = " & Dokument.ID & ") AND (TrR_TrNTyp = 306)")

                            ' Same relation query as _IDS but run after the save. IDs that appear
                            ' here but not in _IDS were produced by this aggregation.
                            Dim _IDS2 As String = ""
                            For Each _RCW As DataRow In _DT_T2.Rows
                                _IDS2 &= _RCW.Item("TrR_TrNId") & ","
                            Next
                            _IDS2 = _IDS2 & "-99999"

                            ' The delete keeps the documents that existed before aggregation and
                            ' any document whose source warehouse is the row's MagID. For example,
                            ' with _IDS "15,-99999" and _IDS2 "15,31,40,-99999", only 31 and 40
                            ' are candidates, and each is removed only if its TrN_MagZrdId differs
                            ' from MagID.
                            Dim _DokumentyHaMag_ As CDNHlmn.DokumentyHaMag = Sesja.CreateObject("CDN.DokumentyHaMag", Nothing)

                            ' Usunięcie wszystkich dokumentow magazynu docelowego, których nie ma w Id-icjach powyżej
                            ' co spowoduje usuniecie dokumentow MM z magazynu bez wzgledu na ich źródło
                            ' Jeżeli dokument pośredni nie był nigdy cofnięty, to nie musimy się na nim skupiać
                            ' ,ponieważ podczas realizacji na dokumencie docelowym pojawą się konsekwentne dokumenty pośrednie
                            ' Dlatego należy tutaj usunąć tylko tę pozostałość jaka powstała po cofnięciu poprzednich dokumentów pośrednich
                            _DokumentyHaMag_.Delete(" Trn_TrnID in (" & _IDS2 & ") and ( NOT (Trn_TrnID in (" & _IDS & ") ) ) and TrN_MagZrdId <> " & _DataRow.Item("MagID"))
                            ' A second save commits the delete separately from the aggregation.
                            Sesja.Save()

                            Call JK_Bibliotekax_4.Module_JK_Funkcje.oo()
                            If _Pokazuj_Status = True Then JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("API wykonało generowanie.")

                            ' *** PODMIANA OPERATORA ***
                            ' **************************
                            Dim _ID_OPE_MOD As Integer = -1
                            ' If reading ModOpeId fails, _ID_OPE_MOD stays -1, which skips the
                            ' update below. The error flag is still raised, so the While loop ends
                            ' after this pass.
                            If _Podmien_Operatora Then
                                If _Pokazuj_Status = True Then JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Odszukuję operatora ostatnio modyfikującego dokument...")
                                Try
                                    _ID_OPE_MOD = CType(Dokument, CDNHlmn.DokumentHaMagClass).ModOpeId
                                Catch ex As Exception
                                    JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd odszukania operatora ostatnio modyfikującego dokument!")
                                    _ID_OPE_MOD = -1
                                    GenerujDokumenty_BLAD = True
                                End Try
                            End If

                            ' The operator is written to the main document and to the _IDS2
                            ' documents whose source warehouse equals MagID, which are the same
                            ' documents the delete above leaves alone. For example, operator 7 on
                            ' document 120 sets TrN_OpeModID = 7 on 120 and on those related rows.
                            If _Podmien_Operatora And Not _ID_OPE_MOD = -1 Then
                                If _Pokazuj_Status = True Then JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("Aktualizuję operatora ostatnio modyfikującego ...")
                                JK_Bibliotekax_4.Module_JK_Tabele.Tabela_WykonajPolecenie("update cdn.tranag set TrN_OpeModID = " & _ID_OPE_MOD & " where TrN_TrNID = " & Dokument.ID)
                                JK_Bibliotekax_4.Module_JK_Tabele.Tabela_WykonajPolecenie("update cdn.tranag set TrN_OpeModID = " & _ID_OPE_MOD & " where  Trn_TrnID in (" & _IDS2 & ") and TrN_MagZrdId = " & _DataRow.Item("MagID"))
                            End If

                            ' Reached only when every step for this row succeeded.
                            Call JK_Bibliotekax_4.Module_JK_Funkcje.JK_Redukuj_Pamiec()
                        Catch ex As Exception
                            ' A failure is reported with its stack trace and flags the error, but
                            ' For Each still continues with the next row. The While loop then
                            ' stops after this pass.
                            If Not IsNothing(ex.InnerException) Then
                                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd generowania dokumentu : " & _DataRow.Item("Trn_NumerPelny") & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf & ex.InnerException.Message)
                            Else
                                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd generowania dokumentu : " & _DataRow.Item("Trn_NumerPelny") & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & ex.StackTrace)
                            End If
                            JK_Bibliotekax_4.Module_Form_Status.Form_Status_Formatka.Select()
                            GenerujDokumenty_BLAD = True
                        End Try

                    Next


                End If
            Else
                Exit While
            End If
            ' An error from any row ends processing after the current pass. Otherwise the query
            ' runs again.
            If GenerujDokumenty_BLAD = True Then Exit While
        End While

        ' The countdown is derived from the timer interval in milliseconds; for example, an
        ' interval of 60000 shows "60 sekund".
        Form1.__czas = CLng(Form1.Timer_Wykonaj.Interval / 1000)
        Form1.Label_kolejne.Text = "Kojejne generowanie za " & Form1.__czas & " sekund."
        Form1.Refresh()

        Form1.TSP1.Visible = False
        Form1.TSL_Status.Text = _ost_Status

    End Sub


    ''' <summary>
    ''' Entry point. The Dokument parameter is not read by this method.
    ''' </summary>
    Public Sub Generuj_Dokumenty(ByVal Dokument As String)

        Try

            ' "KB;HA" only seeds the module registry key when that key is missing (see
            ' LogowanieAutomatyczne).
            If LogowanieAutomatyczne("KB;HA") Then
                Generuj()
            End If
        Catch ex As Exception
            GenerujDokumenty_BLAD = True
            If Not IsNothing(ex.InnerException) Then
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd: " & ex.InnerException.Message)
            Else
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Dodaj_Opis("#CBłąd: " & ex.Message)
            End If
        End Try

        ' Logging out runs after both success and failure, because the Try above catches every
        ' exception.
        Call Wylogowanie()
        ' The status form closes only when no error was flagged, so error messages stay visible to
        ' the user.
        If GenerujDokumenty_BLAD = False Then
            If Not IsNothing(JK_Bibliotekax_4.Module_Form_Status.Form_Status_Formatka) Then
                JK_Bibliotekax_4.Module_Form_Status.Form_Status_Formatka.Close()
            End If
        End If
    End Sub
End Module
