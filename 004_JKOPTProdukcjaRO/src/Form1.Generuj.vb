' Generates warehouse documents for each production order ticked in the DGV_UZ grid. For every
' ticked order whose attribute values are all filled in, it creates one RW per warehouse from the
' raw materials in DGV_Surowce, then one PW for the finished product. It then links the two
' through remarks and, optionally, a document relation, and records the pair in
' JK_OPT_Produkcja_RO. One session, created after automatic login, is shared by every order. Each
' document is saved as soon as it is built, so a later failure leaves earlier documents in the
' database. Per-order data comes from the row's Tag array and from the components grid once the
' row is selected, and a run without errors ends by reloading the grids.
Imports ADODB
Imports CDNBase
Imports CDNHeal
Imports CDNHlmn
Imports JK_Bibliotekax_4
Imports OP_KASBOLib
Partial Public Class Form1
    Inherits Form_Pusta

    ''' <summary>
    ''' Runs the whole generation on the UI thread with the form disabled. Every exit after the form
    ''' is disabled sets Me.Enabled back to True before returning.
    ''' </summary>
    Private Sub Button_Generuj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Generuj.Click
        ' In demo mode the handler returns before the form is disabled and before any login, so
        ' this early exit needs no clean-up.
        If _Czy_Wersja_Demo Then
            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czarne, JK_Funkcje_Graficzne._Ikona.Wykrzyknik, "", "||Wersja DEMO nie generuje dokumentów!", "", JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, Windows.Forms.DialogResult.OK, -1, "", JK_Funkcje_Graficzne._Button_Ikona.Brak)
            Exit Sub
        End If


        ' Disabling the form blocks user input while the grids are read row by row. The normal end
        ' and each error exit re-enable it.
        Me.Enabled = False

        'Pobranie danych do generowania
        If JK_CDN_LogowanieAutomatyczne("KB;HA+", Nothing) = True Then

            ' Reached only when the automatic login succeeds; otherwise no document is made and
            ' control goes straight to the refresh check at the end. This one session builds and
            ' saves every RW and PW in the loop until Wylogowanie is called.
            JK_OPT_Sesja = JK_OPT_Login.CreateSession
            ' Collects a {TypDokumentu, ID} pair for each RW and PW saved during the run, in save
            ' order.
            Dim lista_mag_Dok_PW_RW As New ArrayList
            Dim Dok_RW As CDNHlmn.DokumentHaMag
            Dim Dok_PW As CDNHlmn.DokumentHaMag


            ' Each order's raw materials are read from the components grid, so the component filter
            ' is cleared first; otherwise the RW would hold only the components it shows.
            TextBox_Surowce_Filtruj.Text = ""
            ' Each row is selected in turn. The RW code then reads DGV_Surowce and
            ' DGV_UZ.SelectedRows(0) right after the selection, so each order's documents depend
            ' on it.
            DGV_UZ.ClearSelection()
            For Each Wiersz As DataGridViewRow In DGV_UZ.Rows
                Wiersz.Selected = True
                ' Only ticked orders are generated; the other rows are selected and passed over.
                If Wiersz.Cells("DGV_UZ_Generuj").Value = True Then
                    ' Tag(4) holds the order's attribute rows. One blank TwA_WartoscTxt, counting
                    ' spaces as blank, skips the whole order with a warning and no documents. An
                    ' empty table counts as complete.
                    Dim Czy_Wszystkie_Cechy_Uzupelnione As Boolean = True
                    For Each WIERSZ2 As DataRow In Wiersz.Tag(4).rows
                        If WIERSZ2.Item("TwA_WartoscTxt").ToString.Trim = "" Then
                            Czy_Wszystkie_Cechy_Uzupelnione = False
                            Exit For
                        End If
                    Next
                    If Czy_Wszystkie_Cechy_Uzupelnione = True Then


                        'BEGIN DOKUMENTY HA MAG


                        'Generowanie dokumentu RW
                        ' An order with no raw materials gets no RW, and none from the order before.
                        Dok_RW = Nothing
                        ' IDs of the RWs saved for this order, one per warehouse, summed later
                        ' into the PW value.
                        Dim Dokumenty_RW As New List(Of Integer)
                        If DGV_Surowce.Rows.Count > 0 Then
                            Dim Tab As DataTable = DGV_Surowce.DataSource
                            ' Distinct warehouse symbols, kept in first-seen order. For example,
                            ' rows in warehouses A, B, A give two RWs: first A, then B.
                            Dim Lista As New ArrayList
                            For Each Wiersz2 As DataRow In Tab.Rows
                                If Lista.IndexOf(Wiersz2("Mag_Symbol")) = -1 Then
                                    Lista.Add(Wiersz2("Mag_Symbol"))
                                End If
                            Next
                            For Each Mag As String In Lista
                                Try
                                    ' This Numerator is replaced by the document's own a few lines
                                    ' below, and only its DefinicjaDokumentu is set.
                                    Dim Numerator_RW As New OP_KASBOLib.Numerator

                                    Form_Status_Dodaj_Opis("Zakładam dokument RW...", False)
                                    'Dodanie naglowka dok mag
                                    Dim Seria_RW As Object = JK_OPT_Sesja.CreateObject("CDN.DefinicjeDokumentow").Item("DDf_Symbol='" & JK_Rejestry.Rejestr_Odczytaj("Symbol dokumentu RW", False).Trim.Replace("'", "''") & "'")
                                    Dok_RW = JK_OPT_Sesja.CreateObject("CDN.DokumentyHaMag").addnew

                                    ' Document and issue dates are both today, passed as
                                    ' yyyy-MM-dd text.
                                    Dok_RW.DataDok = Format(Now, "yyyy-MM-dd")
                                    Dok_RW.DataWys = Format(Now, "yyyy-MM-dd")
                                    Dok_RW.Rodzaj = 304000
                                    Dok_RW.TypDokumentu = 304
                                    Numerator_RW = Dok_RW.Numerator
                                    Numerator_RW.DefinicjaDokumentu = CType(Seria_RW, CDNHeal.DefinicjaDokumentu)
                                    ' Every RW and PW generated here uses the contractor with
                                    ' Knt_KntID 1.
                                    Dok_RW.Podmiot = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_KntID= 1")
                                    Dim Magazyn_RW As MagazynClass = JK_OPT_Sesja.CreateObject("CDN.Magazyny").Item("Mag_Symbol='" & Mag.Replace("'", "''") & "'")
                                    Dok_RW.MagazynZrodlowyID = Magazyn_RW.ID
                                    ' Bufor is set to 0 only when the registry value is Tak, in
                                    ' any case and trimmed. Otherwise the new document keeps its
                                    ' starting value.
                                    If JK_Rejestry.Rejestr_Odczytaj("Czy wyciągać dokumenty z bufora <Tak/Nie>", False).Trim.ToUpper = "TAK" Then
                                        Dok_RW.Bufor = 0
                                    End If

                                    ' Components of this warehouse only; rows whose Twr_Typ is not
                                    ' 1 get no RW line.
                                    For Each TWR As DataRow In Tab.Select("Mag_Symbol = '" & Mag.Replace("'", "''") & "'")
                                        If TWR("Twr_Typ") = 1 Then

                                            Dim Pozycja_Rw As ElementHaMagClass
                                            Pozycja_Rw = Dok_RW.Elementy.AddNew
                                            ' Placeholder quantity. Every branch after the lot
                                            ' loop overwrites IloscJM.
                                            Pozycja_Rw.IloscJM = 0.0001
                                            Pozycja_Rw.Towar = JK_OPT_Sesja.CreateObject("CDN.Towary").Item("Twr_TwrID=" & CType(TWR("PdS_TwrId"), Integer))
                                            Pozycja_Rw.JM = TWR("PdS_Jm")
                                            ' The description names the product of the order
                                            ' currently selected in DGV_UZ.
                                            Pozycja_Rw.TowarOpis = "do wyrobu: " & DGV_UZ.SelectedRows(0).Cells("DGV_UZ_Nazwa").Value


                                            Form_Status_Dodaj_Opis("      dodaję pozycję: KOD: " & Pozycja_Rw.TowarKod & " z podziałem na partie dostaw...", False)

                                            ' Total quantity assigned to lots for this line. It
                                            ' decides which of the three branches below sets the
                                            ' final quantity.
                                            Dim Ilosc_Sumaryczna_SE As Double = 0
                                            ' Tag(3) holds the order's lots as arrays: (0) the
                                            ' source element ID, (1) the quantity, (2) the product
                                            ' ID. Only lots of this product with a positive
                                            ' quantity are used.
                                            For Each LOT_SE As Object In Wiersz.Tag(3)
                                                If Pozycja_Rw.TowarID = LOT_SE(2) Then
                                                    If LOT_SE(1) > 0 Then

                                                        ' Commas become dots so that an ID formatted with a
                                                        ' comma decimal separator still reads as one number
                                                        ' in the SQL filter. The lot's attribute row is
                                                        ' tried first, and the plain element row only when
                                                        ' none exists.
                                                        Dim Tab_LOT_SE As DataTable = Tabela_Select("*", "CDN.TraSElemCechy", "TsC_TrSID = " & LOT_SE(0).ToString.Replace(",", "."), "", False, 0)

                                                        If Tab_LOT_SE.Rows.Count > 0 Then
                                                            ' Deliveries are loaded, and the one whose TrSIdDost
                                                            ' equals the looked-up ID receives the lot quantity.
                                                            ' A lot with no matching delivery adds nothing to
                                                            ' the total.
                                                            Pozycja_Rw.UstawDostawy()
                                                            Dim Dostawy_SE_LOT As CDNBase.ClientCollectionClass = Pozycja_Rw.Dostawy
                                                            For Each DOSTAWA_SE_LOT As CDNHlmn.DostawaElemClass In Dostawy_SE_LOT
                                                                If DOSTAWA_SE_LOT.TrSIdDost = Tab_LOT_SE.Rows(0).Item("TsC_TrSID") Then
                                                                    DOSTAWA_SE_LOT.Ilosc = LOT_SE(1)
                                                                    Ilosc_Sumaryczna_SE = Ilosc_Sumaryczna_SE + DOSTAWA_SE_LOT.Ilosc
                                                                    Form_Status_Dodaj_Opis("      dodano pozycję: KOD: " & Pozycja_Rw.TowarKod & " z podziałem na partie dostaw - ilość: " & DOSTAWA_SE_LOT.Ilosc, False)
                                                                End If
                                                            Next
                                                        Else

                                                            ' Fallback for lots that have no attribute row: the
                                                            ' match is made on the element row itself.
                                                            Dim Tab_SE As DataTable = Tabela_Select("*", "CDN.TraSElem", "TrS_TrSID = " & LOT_SE(0).ToString.Replace(",", "."), "", False, 0)

                                                            If Tab_SE.Rows.Count > 0 Then
                                                                Pozycja_Rw.UstawDostawy()
                                                                Dim Dostawy_SE As CDNBase.ClientCollectionClass = Pozycja_Rw.Dostawy
                                                                For Each DOSTAWA_SE As CDNHlmn.DostawaElemClass In Dostawy_SE
                                                                    If DOSTAWA_SE.TrSIdDost = Tab_SE.Rows(0).Item("TrS_TrSID") Then
                                                                        DOSTAWA_SE.Ilosc = LOT_SE(1)
                                                                        Ilosc_Sumaryczna_SE = Ilosc_Sumaryczna_SE + DOSTAWA_SE.Ilosc
                                                                        Form_Status_Dodaj_Opis("      dodano pozycję: KOD: " & Pozycja_Rw.TowarKod & " z podziałem na dostawy bez partii dostaw - ilość: " & DOSTAWA_SE.Ilosc, False)
                                                                    End If
                                                                Next
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Next

                                            ' No lot quantity was assigned, so the line takes the
                                            ' hand-entered quantity and price when they are above
                                            ' 0. Otherwise it takes PDS_IloscJM and the Cena
                                            ' column, with no lot split.
                                            If Ilosc_Sumaryczna_SE = 0 Then
                                                Form_Status_Dodaj_Opis("#P          nie dodano dla towaru: " & Pozycja_Rw.TowarKod & " ilości z podziałem na partie dostaw", False)
                                                Pozycja_Rw.IloscJM = IIf(TWR("IloscZreki") > 0, TWR("IloscZreki"), TWR("PDS_IloscJM"))
                                                Pozycja_Rw.CenaT = IIf(TWR("CenaZreki") > 0, TWR("CenaZreki"), TWR("Cena"))

                                                Form_Status_Dodaj_Opis("#P          dodaję pozycję: KOD: " & Pozycja_Rw.TowarKod & ", Ilość: " & Pozycja_Rw.IloscJM & ", bez podziału na partie dostaw", False)

                                            ElseIf Ilosc_Sumaryczna_SE < IIf(TWR("IloscZreki") > 0, TWR("IloscZreki"), TWR("PDS_IloscJM")) Then

                                                ' The lots cover only part of the need. This line
                                                ' keeps the lot total, and a second line for the
                                                ' same product carries the rest. For example, a need
                                                ' of 10 with lots of 6 gives lines of 6 and 4.
                                                Pozycja_Rw.IloscJM = Ilosc_Sumaryczna_SE

                                                ' Pozycja_Rw now points at the new line; the lot
                                                ' line above keeps the quantity just set.
                                                Pozycja_Rw = Dok_RW.Elementy.AddNew
                                                Pozycja_Rw.Towar = JK_OPT_Sesja.CreateObject("CDN.Towary").Item("Twr_TwrID=" & CType(TWR("PdS_TwrId"), Integer))
                                                Pozycja_Rw.JM = TWR("PdS_Jm")
                                                Pozycja_Rw.CenaT = IIf(TWR("CenaZreki") > 0, TWR("CenaZreki"), TWR("Cena"))
                                                Pozycja_Rw.TowarOpis = "do wyrobu: " & DGV_UZ.SelectedRows(0).Cells("DGV_UZ_Nazwa").Value
                                                Pozycja_Rw.IloscJM = IIf(TWR("IloscZreki") > 0, TWR("IloscZreki"), TWR("PDS_IloscJM")) - Ilosc_Sumaryczna_SE
                                                Pozycja_Rw.CenaT = IIf(TWR("CenaZreki") > 0, TWR("CenaZreki"), TWR("Cena"))

                                                Form_Status_Dodaj_Opis("          dodaję pozycję: KOD: " & Pozycja_Rw.TowarKod & ", Ilość: " & Pozycja_Rw.IloscJM & ", bez podziału na partie dostaw", False)
                                            Else
                                                ' The lots cover the need or more, so the line takes
                                                ' the full lot total even above the required
                                                ' quantity. For example, a need of 10 with lots of
                                                ' 12 gives 12.
                                                Pozycja_Rw.IloscJM = Ilosc_Sumaryczna_SE
                                                Pozycja_Rw.CenaT = IIf(TWR("CenaZreki") > 0, TWR("CenaZreki"), TWR("Cena"))
                                            End If


                                        End If

                                    Next


                                    Form_Status_Dodaj_Opis("Zapisuję dokument RW do bazy...", False)
                                    ' Each warehouse's RW is saved on its own before the next
                                    ' warehouse or the PW is built. Its ID then goes into both
                                    ' lists.
                                    JK_OPT_Sesja.save()
                                    lista_mag_Dok_PW_RW.Add({Dok_RW.TypDokumentu, Dok_RW.ID})
                                    Dokumenty_RW.Add(Dok_RW.ID)
                                    Form_Status_Dodaj_Opis("#ZZapisałem dokument RW (" & Dok_RW.NumerPelny & ") do bazy.", False)

                                Catch ex As Exception

                                    ' Any RW error ends the whole run. The remaining warehouses,
                                    ' this order's PW and all later orders are not generated, RWs
                                    ' already saved stay in the database, and the refresh at the
                                    ' end is skipped.
                                    If IsNothing(ex.InnerException) = False Then
                                        Form_Status_Dodaj_Opis("#CBłąd: " & ex.Message & " " & ex.InnerException.Message, False)
                                    Else
                                        Form_Status_Dodaj_Opis("#CBłąd: " & ex.Message, False)
                                    End If

                                    Wylogowanie()
                                    Me.Enabled = True
                                    Exit Sub

                                End Try

                            Next
                        End If

                        Try
                            'Generowanie dokumentu PW

                            Dim Numerator_PW As New OP_KASBOLib.Numerator

                            Form_Status_Dodaj_Opis("Zakładam dokument PW...", False)

                            ' The PW series comes from its own registry value, quoted the same way
                            ' as the RW series.
                            Dim Seria_PW As Object = JK_OPT_Sesja.CreateObject("CDN.DefinicjeDokumentow").Item("DDf_Symbol='" & JK_Rejestry.Rejestr_Odczytaj("Symbol dokumentu PW", False).Trim.Replace("'", "''") & "'")
                            Dok_PW = JK_OPT_Sesja.CreateObject("CDN.DokumentyHaMag").addnew

                            Dok_PW.DataDok = Format(Now, "yyyy-MM-dd")
                            Dok_PW.DataWys = Format(Now, "yyyy-MM-dd")
                            Dok_PW.Rodzaj = 303000
                            Dok_PW.TypDokumentu = 303
                            Numerator_PW = Dok_PW.Numerator
                            Numerator_PW.DefinicjaDokumentu = CType(Seria_PW, CDNHeal.DefinicjaDokumentu)
                            Dok_PW.Podmiot = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_KntID= 1")

                            ' The PW warehouse is read from the registry, not from the components,
                            ' and is set in MagazynZrodlowyID as on the RW.
                            Dim Magazyn_PW As MagazynClass = JK_OPT_Sesja.CreateObject("CDN.Magazyny").Item("Mag_Symbol='" & JK_Rejestry.Rejestr_Odczytaj("Symbol magazynu PW", False).Trim.Replace("'", "''") & "'")
                            Dok_PW.MagazynZrodlowyID = Magazyn_PW.ID
                            If JK_Rejestry.Rejestr_Odczytaj("Czy wyciągać dokumenty z bufora <Tak/Nie>", False).Trim.ToUpper = "TAK" Then
                                Dok_PW.Bufor = 0
                            End If

                            Dim Pozycja_Pw As ElementHaMagClass = Dok_PW.Elementy.AddNew()
                            ' Tag(7) is the quantity of finished product; the same value is
                            ' assigned again after the attribute loop.
                            Pozycja_Pw.IloscJM = Wiersz.Tag(7)
                            Pozycja_Pw.Towar = JK_OPT_Sesja.CreateObject("CDN.Towary").Item("Twr_TwrID=" & Wiersz.Cells("DGV_UZ_TwrID").Value)

                            Dim Tabela_Dostaw_Wyrobu As DataTable = Wiersz.Tag(4)

                            Dim Ilosc_Do_Dostaw_Wyrobu As Double = 0

                            Dim Dostawy As CDNBase.ClientCollectionClass = Pozycja_Pw.Dostawy
                            ' A single delivery is added for the product. The loop below fills its
                            ' ten attribute slots from the order's attribute rows.
                            Dim Dostawa_Wyrobu As CDNHlmn.DostawaElemClass = Dostawy.AddNew
                            Pozycja_Pw.UstawDostawy()
                            ' Each attribute row is matched against the ten slots by DeA_DeAId. A
                            ' failure on one row is reported in the status window, and the other
                            ' attributes still fill and the PW is still saved.
                            For Each Wier As DataRow In Tabela_Dostaw_Wyrobu.Rows
                                Try
                                    If Dostawa_Wyrobu.Cecha1_DeAId = Wier("DeA_DeAId") Then
                                        If Dostawa_Wyrobu.Cecha1_Format = 4 Then
                                            ' A format 4 attribute holds a day count as text,
                                            ' which becomes a date when added to the base date
                                            ' written here. For example, 10 gives that base date
                                            ' plus ten days. Values of other formats are copied as
                                            ' text.
                                            Dim cecha_Data As Date = DateAdd(DateInterval.Day, Wier("TwA_WartoscTxt"), #12/28/1800#)
                                            Dostawa_Wyrobu.Cecha1_Wartosc = cecha_Data
                                        Else
                                            Dostawa_Wyrobu.Cecha1_Wartosc = Wier("TwA_WartoscTxt").ToString
                                        End If
                                    End If
                                    If Dostawa_Wyrobu.Cecha2_DeAId = Wier("DeA_DeAId") Then
                                        If Dostawa_Wyrobu.Cecha2_Format = 4 Then
                                            Dim cecha_Data As Date = DateAdd(DateInterval.Day, Wier("TwA_WartoscTxt"), #12/28/1800#)
                                            Dostawa_Wyrobu.Cecha2_Wartosc = cecha_Data
                                        Else
                                            Dostawa_Wyrobu.Cecha2_Wartosc = Wier("TwA_WartoscTxt").ToString
                                        End If
                                    End If
                                    If Dostawa_Wyrobu.Cecha3_DeAId = Wier("DeA_DeAId") Then
                                        If Dostawa_Wyrobu.Cecha3_Format = 4 Then
                                            Dim cecha_Data As Date = DateAdd(DateInterval.Day, Wier("TwA_WartoscTxt"), #12/28/1800#)
                                            Dostawa_Wyrobu.Cecha3_Wartosc = cecha_Data
                                        Else
                                            Dostawa_Wyrobu.Cecha3_Wartosc = Wier("TwA_WartoscTxt").ToString
                                        End If
                                    End If
                                    If Dostawa_Wyrobu.Cecha4_DeAId = Wier("DeA_DeAId") Then
                                        If Dostawa_Wyrobu.Cecha4_Format = 4 Then
                                            Dim cecha_Data As Date = DateAdd(DateInterval.Day, Wier("TwA_WartoscTxt"), #12/28/1800#)
                                            Dostawa_Wyrobu.Cecha4_Wartosc = cecha_Data
                                        Else
                                            Dostawa_Wyrobu.Cecha4_Wartosc = Wier("TwA_WartoscTxt").ToString
                                        End If
                                    End If
                                    If Dostawa_Wyrobu.Cecha5_DeAId = Wier("DeA_DeAId") Then
                                        If Dostawa_Wyrobu.Cecha5_Format = 4 Then
                                            Dim cecha_Data As Date = DateAdd(DateInterval.Day, Wier("TwA_WartoscTxt"), #12/28/1800#)
                                            Dostawa_Wyrobu.Cecha5_Wartosc = cecha_Data
                                        Else
                                            Dostawa_Wyrobu.Cecha5_Wartosc = Wier("TwA_WartoscTxt").ToString
                                        End If
                                    End If
                                    If Dostawa_Wyrobu.Cecha6_DeAId = Wier("DeA_DeAId") Then
                                        If Dostawa_Wyrobu.Cecha6_Format = 4 Then
                                            Dim cecha_Data As Date = DateAdd(DateInterval.Day, Wier("TwA_WartoscTxt"), #12/28/1800#)
                                            Dostawa_Wyrobu.Cecha6_Wartosc = cecha_Data
                                        Else
                                            Dostawa_Wyrobu.Cecha6_Wartosc = Wier("TwA_WartoscTxt").ToString
                                        End If
                                    End If
                                    If Dostawa_Wyrobu.Cecha7_DeAId = Wier("DeA_DeAId") Then
                                        If Dostawa_Wyrobu.Cecha7_Format = 4 Then
                                            Dim cecha_Data As Date = DateAdd(DateInterval.Day, Wier("TwA_WartoscTxt"), #12/28/1800#)
                                            Dostawa_Wyrobu.Cecha7_Wartosc = cecha_Data
                                        Else
                                            Dostawa_Wyrobu.Cecha7_Wartosc = Wier("TwA_WartoscTxt").ToString
                                        End If
                                    End If
                                    If Dostawa_Wyrobu.Cecha8_DeAId = Wier("DeA_DeAId") Then
                                        If Dostawa_Wyrobu.Cecha8_Format = 4 Then
                                            Dim cecha_Data As Date = DateAdd(DateInterval.Day, Wier("TwA_WartoscTxt"), #12/28/1800#)
                                            Dostawa_Wyrobu.Cecha8_Wartosc = cecha_Data
                                        Else
                                            Dostawa_Wyrobu.Cecha8_Wartosc = Wier("TwA_WartoscTxt").ToString
                                        End If
                                    End If
                                    If Dostawa_Wyrobu.Cecha9_DeAId = Wier("DeA_DeAId") Then
                                        If Dostawa_Wyrobu.Cecha9_Format = 4 Then
                                            Dim cecha_Data As Date = DateAdd(DateInterval.Day, Wier("TwA_WartoscTxt"), #12/28/1800#)
                                            Dostawa_Wyrobu.Cecha9_Wartosc = cecha_Data
                                        Else
                                            Dostawa_Wyrobu.Cecha9_Wartosc = Wier("TwA_WartoscTxt").ToString
                                        End If
                                    End If
                                    If Dostawa_Wyrobu.Cecha10_DeAId = Wier("DeA_DeAId") Then
                                        If Dostawa_Wyrobu.Cecha10_Format = 4 Then
                                            Dim cecha_Data As Date = DateAdd(DateInterval.Day, Wier("TwA_WartoscTxt"), #12/28/1800#)
                                            Dostawa_Wyrobu.Cecha10_Wartosc = cecha_Data
                                        Else
                                            Dostawa_Wyrobu.Cecha10_Wartosc = Wier("TwA_WartoscTxt").ToString
                                        End If
                                    End If

                                Catch ex As Exception
                                    ' The message names the failing attribute by DeA_Kod, so the
                                    ' user can see which value did not fit.
                                    Form_Status_Dodaj_Opis("#CBłąd cechy " & Wier("DeA_Kod") & ": " & ex.Message, False)
                                    oo()
                                End Try
                            Next

                            Pozycja_Pw.IloscJM = Wiersz.Tag(7)

                            ' With the price-list option chosen, no value or price is set on the
                            ' PW line in this block.
                            If RadioButton_CenaCennik.Checked Then
                                oo()
                            Else
                                ' The PW net value is the sum of the RW net totals in cdn.tranag,
                                ' over every RW saved for this order (one per warehouse); 0 when
                                ' the order has no raw materials.
                                Dim kwota_dok_pw As Double = 0
                                For Each ID_RW As Integer In Dokumenty_RW
                                    ' A missing cdn.tranag row makes Rows(0) throw, which ends the
                                    ' run through the PW error path. For example, RWs of 120.50
                                    ' and 30.00 give 150.50.
                                    Dim dod_tabela_dok_pw As DataTable = Tabela_Select(" trn_razemnetto", "cdn.tranag", "trn_trnid = " & ID_RW, "", False, 0)
                                    kwota_dok_pw += dod_tabela_dok_pw.Rows(0).Item("trn_razemnetto")
                                Next
                                Form_Status_Dodaj_Opis("#P      Wartość z RW: " & kwota_dok_pw, False)
                                ' The RO quantity from Tag(2) and the recipe factor are only
                                ' written to the status window; neither enters the PW value. The
                                ' factor is the first Iloscsurowca of the Tag(0) rows, or 0 when
                                ' there are none.
                                Dim ilość_RO As Double = Wiersz.Tag(2)
                                Form_Status_Dodaj_Opis("#P      Ilość z RO: " & ilość_RO, False)
                                Dim przelicznik_receptury As Double = CType(Wiersz.Tag(0), DataRow()).Select(Function(w) w.Item("Iloscsurowca")).FirstOrDefault()
                                Form_Status_Dodaj_Opis("#P      przelicznik receptury: " & przelicznik_receptury, False)
                                ' The whole RW value goes on the single PW line. The CenaT logged
                                ' next is read back from the line after this assignment.
                                Pozycja_Pw.WartoscNetto = kwota_dok_pw
                                Form_Status_Dodaj_Opis("    Pozycja_PW.CenaT = " & Pozycja_Pw.CenaT, False)
                            End If

                            Form_Status_Dodaj_Opis("      dodaję pozycję: KOD: " & Pozycja_Pw.TowarKod & ", Ilość: " & Pozycja_Pw.Ilosc & ", Cena: " & Pozycja_Pw.CenaT, False)

                            Form_Status_Dodaj_Opis("Zapisuję dokument PW do bazy...", False)
                            ' The PW is saved before the remarks and relation are set, so its
                            ' NumerPelny and ID are used below.
                            JK_OPT_Sesja.save()
                            lista_mag_Dok_PW_RW.Add({Dok_PW.TypDokumentu, Dok_PW.ID})
                            Form_Status_Dodaj_Opis("#ZZapisałem dokument PW (" & Dok_PW.NumerPelny & ") do bazy.", False)

                        Catch ex As Exception

                            ' Same exit as an RW failure: the RWs already saved for this order
                            ' stay without a PW, and no later order is processed.
                            If IsNothing(ex.InnerException) = False Then
                                Form_Status_Dodaj_Opis("#CBłąd: " & ex.Message & " " & ex.InnerException.Message, False)
                            Else
                                Form_Status_Dodaj_Opis("#CBłąd: " & ex.Message, False)
                            End If

                            Wylogowanie()
                            Me.Enabled = True
                            Exit Sub

                        End Try


                        'POWIĄZANIE DOKUMENTÓW 
                        Try
                            ' With no RW, Dok_RW?.NumerPelny is Nothing and concatenates as empty
                            ' text, so the remark ends with "# ". With several warehouses only the
                            ' last RW is named. Each remark has its own Try, so a failure here is
                            ' only logged and the run goes on.
                            Dok_PW.Uwagi = "do: " & DGV_UZ.SelectedRows(0).Cells("DGV_UZ_NumerPelny").Value & " # " & Dok_RW?.NumerPelny
                        Catch ex As Exception
                            If IsNothing(ex.InnerException) = False Then
                                Form_Status_Dodaj_Opis("#CBłąd: " & ex.Message & " " & ex.InnerException.Message, False)
                            Else
                                Form_Status_Dodaj_Opis("#CBłąd: " & ex.Message, False)
                            End If
                        End Try
                        Try
                            ' Only the last saved RW gets this remark; RWs for earlier warehouses
                            ' of the same order keep none.
                            If Dok_RW IsNot Nothing Then Dok_RW.Uwagi = "do: " & DGV_UZ.SelectedRows(0).Cells("DGV_UZ_NumerPelny").Value & " # " & Dok_PW.NumerPelny
                        Catch ex As Exception
                            If IsNothing(ex.InnerException) = False Then
                                Form_Status_Dodaj_Opis("#CBłąd: " & ex.Message & " " & ex.InnerException.Message, False)
                            Else
                                Form_Status_Dodaj_Opis("#CBłąd: " & ex.Message, False)
                            End If
                        End Try


                        Try
                            ' The relation is created only when the registry value is Tak and the
                            ' order has an RW. The recordset carries a single ID column holding the
                            ' PW document ID, and is closed once the relation has it.
                            If JK_Rejestry.Rejestr_Odczytaj("Wiązać dokumenty <Tak/Nie>", False).Trim.ToUpper = "TAK" AndAlso Dok_RW IsNot Nothing Then

                                Dim kon_Relacja_Rw_Pw As CDNHlmn.SerwisHaMag = JK_OPT_Sesja.CreateObject("CDN.SerwisHaMag")
                                Dim Z_Rel As ADODB.Recordset = JK_OPT_Sesja.CreateObject("ADODB.Recordset")
                                Z_Rel.Open("select ID= " & Dok_PW.ID, JK_OPT_Sesja.Connection, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CommandTypeEnum.adCmdText)
                                Dok_RW.DodajRelacje(Z_Rel, 0, 304, 0, Dok_PW.ID)
                                Z_Rel.Close()

                            End If

                            ' Called after the remarks and the optional relation are set, whether
                            ' or not a relation was made.
                            JK_OPT_Sesja.save()
                            oo()


                            ' One row is written per generated order, with count 1, the order, product
                            ' and TreID values, and the RW and PW document IDs. With several
                            ' warehouses, the RW ID is the one saved last; with no RW it is 0.
                            Tabela_WykonajPolecenie("insert into JK_OPT_Produkcja_RO (JK_OPT_Produkcja_RO_TrnID, JK_OPT_Produkcja_RO_TwrID, JK_OPT_Produkcja_RO_IleGenerowan, JK_OPT_Produkcja_RO_TreID, JK_OPT_Produkcja_RW_TwrID, JK_OPT_Produkcja_PW_TwrID) values (" & Wiersz.Cells("DGV_UZ_TrnID").Value & ", " & Wiersz.Cells("DGV_UZ_TwrID").Value & ", 1, " & Wiersz.Cells("DGV_UZ_TreID").Value & ", " & If(Dok_RW?.ID, 0) & ", " & Dok_PW.ID & ")", False, 0)
                            oo()

                        Catch ex As Exception

                            If IsNothing(ex.InnerException) = False Then
                                Form_Status_Dodaj_Opis("#CBłąd: " & ex.Message & " " & ex.InnerException.Message, False)
                            Else
                                Form_Status_Dodaj_Opis("#CBłąd: " & ex.Message, False)
                            End If

                            ' Same exit as an RW or PW failure: the documents saved for this order
                            ' stay.
                            Wylogowanie()
                            Me.Enabled = True
                            Exit Sub

                        End Try

                        'END DOKUMENT PW

                    Else
                        Form_Status_Dodaj_Opis("#PUwaga: Dla dokumentu " & Wiersz.Cells("DGV_UZ_NumerPelny").Value & " nie uzupełniono cech partii dostawy! Pomijam generowanie dokumentu!", False)

                    End If
                End If
            Next

            ' On the normal path the session ends here, after all orders. Error exits call
            ' Wylogowanie themselves before returning.
            Wylogowanie()
        End If

        ''Jeżeli nie ma błędów to odświeżam dane
        If _Bledy_Ostatni_Komunikat.Trim = "" Then
            '''Zamykam okno ze statusem jeżeli tak zaznaczono w rejestrach
            If JK_Rejestry.Rejestr_Odczytaj("Czy zamykać automatycznie okno statusu jak nie ma błędów <Tak/Nie>", False).Trim.ToUpper = "TAK" Then Form_Status_Zamknij_Okno()

            ' Also reached after a failed login. The counters, the ticked list and both grids are
            ' reset and reloaded only when _Bledy_Ostatni_Komunikat is blank after trimming.
            NumericUpDown_Wielokrotnosc.Value = 1
            NumericUpDown_Wielokrotnosc_DOD.Value = 0
            Lista_Zaznaczonych = New ArrayList
            Wczytaj_Dane()
            DGV_UZ.ClearSelection()
            Wczytaj_Dane_Surowce()
        End If


        ' Runs on every path that reaches the end, including a failed login or a run that logged
        ' errors.
        Me.Enabled = True

        ' End stops the whole application at once. It is reached only on the normal path, because
        ' the error exits return earlier.
        If _czy_sa_param = True Then End

    End Sub

End Class
