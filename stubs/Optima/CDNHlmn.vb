' Stand-in for Optima's COM API (CDNHlmn interop) for this project's runs and tests: warehouse and
' trade documents (DokumentyHaMag, DokumentHaMag, their lines and deliveries) and the aggregation
' service. Plain but real, on the company database of the session:
'   Save of a new document writes CDN.TraNag (number "<definition symbol>/<n>/<year>", n counted per
'   definition and year; TrN_RazemNetto = net total of the lines; TrN_OpeModID = the operator) and
'   its lines in CDN.TraElem; a changed document (header) is written again; relations from
'   DodajRelacje and from the aggregation go to CDN.TraNagRelacje.
'   Stock (CDN.TwrZasoby lots and CDN.TwrIlosci quantities) moves for these types only: a line of
'   RW (304) or WZ (306) takes its quantity from the lots of the document's warehouse (first the
'   lots given in Dostawy, as much as was set there, then the oldest), one CDN.TraSElem row per
'   lot, and Save fails when the lots do not cover it; a line of PW (303) makes a new lot per
'   delivery (CDN.TraSElem row, CDN.TwrZasoby row, attributes in CDN.TraSElemCechy, date-format
'   attributes as days after 1800-12-28). Documents of other types (RO, PA, corrections) write
'   header and lines only. A document in the buffer moves stock as one out of it does.
'   Quantities are in the line's unit (Ilosc = IloscJM, no unit conversion). Lines added to an
'   already saved document are not written.
'   AgregujDokumenty2 makes, for each document of the recordset, a WZ in the given warehouse with
'   the lines not yet released there; its lines release the source lines (CDN.TraSElem rows on the
'   source line with TrS_TrEIdWydania = the WZ line), related 308 -> 306 in CDN.TraNagRelacje.
'   Delete removes the documents with their lines, lots taken (given back) or made (taken away).
Imports System.Runtime.InteropServices

Namespace CDNHlmn

    Public Interface IDokumentHaMag
        ReadOnly Property ID As Integer
        ReadOnly Property NumerPelny As String
        Property TypDokumentu As Integer
        Property Rodzaj As Integer
        Property DataDok As Date
        Property DataWys As Date
        ReadOnly Property Numerator As OP_KASBOLib.Numerator
        Property Podmiot As Object
        Property MagazynZrodlowyID As Integer
        Property Bufor As Integer
        Property Korekta As Integer
        Property OryginalID As Integer
        Property Uwagi As String
        ReadOnly Property Elementy As CDNBase.ClientCollectionClass
        Sub DodajRelacje(ByVal _Dokumenty As ADODB.Recordset, ByVal _Parametr1 As Object, ByVal _Typ As Integer, ByVal _Parametr2 As Object, ByVal _ID As Integer)
    End Interface

    Public Interface DokumentHaMag
        Inherits IDokumentHaMag
    End Interface

    Public Class DokumentHaMagClass
        Implements DokumentHaMag

        Friend ReadOnly Sesja As CDNBase.AdoSession
        Friend PodID As Object, PodNazwa As String = "", RazemNetto As Double
        ''' <summary>
        ''' Relations to write: {TrNId, FaId, FaTyp}; an ID 0 is this document.
        ''' </summary>
        Friend ReadOnly Relacje As New List(Of Integer())
        Private _ID As Integer, _NumerPelny As String = "", _OryginalID As Integer, _Stan As String = ""
        Private ReadOnly _Numerator As New OP_KASBOLib.Numerator
        Private ReadOnly _Elementy As CDNBase.ClientCollectionClass

        Friend Sub New(ByVal _Sesja As CDNBase.AdoSession)
            Sesja = _Sesja
            _Elementy = New CDNBase.ClientCollectionClass(Function() New ElementHaMagClass(Me))
            _Sesja.Dokumenty.Add(Me)
        End Sub

        Public ReadOnly Property ID As Integer Implements IDokumentHaMag.ID
            Get
                Return _ID
            End Get
        End Property

        Public ReadOnly Property NumerPelny As String Implements IDokumentHaMag.NumerPelny
            Get
                Return _NumerPelny
            End Get
        End Property

        Public Property TypDokumentu As Integer Implements IDokumentHaMag.TypDokumentu
        Public Property Rodzaj As Integer Implements IDokumentHaMag.Rodzaj
        Public Property DataDok As Date = Today Implements IDokumentHaMag.DataDok
        Public Property DataWys As Date = Today Implements IDokumentHaMag.DataWys
        Public Property Podmiot As Object Implements IDokumentHaMag.Podmiot
        Public Property MagazynZrodlowyID As Integer Implements IDokumentHaMag.MagazynZrodlowyID
        ''' <summary>
        ''' A new document goes to the buffer (1) unless set to 0.
        ''' </summary>
        Public Property Bufor As Integer = 1 Implements IDokumentHaMag.Bufor
        Public Property Korekta As Integer Implements IDokumentHaMag.Korekta
        Public Property Uwagi As String = "" Implements IDokumentHaMag.Uwagi
        Public Property ModOpeId As Integer

        Public ReadOnly Property Numerator As OP_KASBOLib.Numerator Implements IDokumentHaMag.Numerator
            Get
                Return _Numerator
            End Get
        End Property

        Public ReadOnly Property Elementy As CDNBase.ClientCollectionClass Implements IDokumentHaMag.Elementy
            Get
                Return _Elementy
            End Get
        End Property

        ''' <summary>
        ''' The corrected document: setting it takes its warehouse, contractor and lines.
        ''' </summary>
        Public Property OryginalID As Integer Implements IDokumentHaMag.OryginalID
            Get
                Return _OryginalID
            End Get
            Set(ByVal value As Integer)
                Dim _Oryginal As DataTable = Sesja.Tabela("SELECT TrN_MagZrdId, TrN_PodId, TrN_PodNazwa1 FROM CDN.TraNag WHERE TrN_TrNID = @p0", value)
                If _Oryginal.Rows.Count = 0 Then Throw New COMException("Nie znaleziono dokumentu TrN_TrNID = " & value & ".")
                _OryginalID = value
                MagazynZrodlowyID = Nz(_Oryginal.Rows(0)("TrN_MagZrdId"), 0)
                PodID = Nz(_Oryginal.Rows(0)("TrN_PodId"), Nothing)
                PodNazwa = _Oryginal.Rows(0)("TrN_PodNazwa1") & ""
                _Elementy.Lista.Clear()
                Wczytaj_Linie(value)
            End Set
        End Property

        ''' <summary>
        ''' The documents of the recordset become related to this one (of type _Typ) as their source;
        ''' written at the next Save. The other arguments are accepted as given.
        ''' </summary>
        Public Sub DodajRelacje(ByVal _Dokumenty As ADODB.Recordset, ByVal _Parametr1 As Object, ByVal _Typ As Integer, ByVal _Parametr2 As Object, ByVal _ID As Integer) Implements IDokumentHaMag.DodajRelacje
            For Each _Dokument As Integer In _Dokumenty.Identyfikatory
                Relacje.Add({_Dokument, 0, _Typ})
            Next
        End Sub

        Friend Sub Wczytaj(ByVal _Wiersz As DataRow)
            _ID = _Wiersz("TrN_TrNID")
            _NumerPelny = _Wiersz("TrN_NumerPelny") & ""
            TypDokumentu = Nz(_Wiersz("TrN_TypDokumentu"), 0)
            Rodzaj = Nz(_Wiersz("TrN_Rodzaj"), 0)
            DataDok = Nz(_Wiersz("TrN_DataDok"), Today)
            DataWys = Nz(_Wiersz("TrN_DataWys"), Today)
            Bufor = Nz(_Wiersz("TrN_Bufor"), 0)
            MagazynZrodlowyID = Nz(_Wiersz("TrN_MagZrdId"), 0)
            PodID = Nz(_Wiersz("TrN_PodId"), Nothing)
            PodNazwa = _Wiersz("TrN_PodNazwa1") & ""
            Uwagi = _Wiersz("TrN_Opis") & ""
            Korekta = Nz(_Wiersz("TrN_Korekta"), 0)
            _OryginalID = Nz(_Wiersz("TrN_OryginalId"), 0)
            ModOpeId = Nz(_Wiersz("TrN_OpeModID"), 0)
            RazemNetto = Nz(_Wiersz("TrN_RazemNetto"), 0)
            Wczytaj_Linie(_ID)
            _Stan = Stan()
        End Sub

        Private Sub Wczytaj_Linie(ByVal _TrNID As Integer)
            For Each _Linia As DataRow In Sesja.Tabela(Linie & " WHERE TrE_TrNId = @p0 ORDER BY TrE_TrEID", _TrNID).Rows
                CType(_Elementy.AddNew, ElementHaMagClass).Wczytaj(_Linia)
            Next
        End Sub

        Friend Const Linie As String = "SELECT TrE_TrEID, TrE_TwrId, Twr_Kod, Twr_JM, TrE_JM, TrE_TwrOpis, TrE_Ilosc, TrE_IloscJM, TrE_Cena, " &
            "TrE_Ilosc - ISNULL((SELECT SUM(ABS(TrS_Ilosc)) FROM CDN.TraSElem WHERE TrS_TrEID = TrE_TrEID AND TrS_TrEIdWydania <> 0), 0) AS Do_Wydania " &
            "FROM CDN.TraElem INNER JOIN CDN.Towary ON TrE_TwrId = Twr_TwrId"

        ''' <summary>
        ''' Header values written to CDN.TraNag (@p1 ... @p9 of the UPDATE below).
        ''' </summary>
        Private Function Naglowek() As Object()
            If TypeOf Podmiot Is CDNHeal.Kontrahent Then
                PodID = CType(Podmiot, CDNHeal.Kontrahent).Wiersz("Knt_KntId")
                PodNazwa = CType(Podmiot, CDNHeal.Kontrahent).Wiersz("Knt_Nazwa1") & ""
            End If
            Return {DataDok, DataWys, Bufor, MagazynZrodlowyID, PodID, PodNazwa, Uwagi, Korekta, _OryginalID}
        End Function

        Private Function Stan() As String
            Return String.Join("|", Naglowek())
        End Function

        Friend Sub Zapisz(ByVal _P As CDNBase.Polecenia)
            Dim _Nowy As Boolean = _ID = 0
            If _Nowy Then
                Dim _Definicja As DataRow = If(Numerator.DefinicjaDokumentu Is Nothing, Nothing, Numerator.DefinicjaDokumentu.Wiersz)
                If _Definicja Is Nothing Then
                    Dim _Definicje As DataTable = _P.Tabela("SELECT * FROM CDN.DefinicjeDokumentow WHERE DDf_Klasa = @p0 ORDER BY DDf_DDfID", TypDokumentu)
                    If _Definicje.Rows.Count = 0 Then Throw New COMException("Brak definicji dokumentu typu " & TypDokumentu & ".")
                    _Definicja = _Definicje.Rows(0)
                End If
                Dim _Numer As Integer = _P.Tabela("SELECT ISNULL(MAX(TrN_NumerNr), 0) + 1 FROM CDN.TraNag WHERE TrN_DDfId = @p0 AND YEAR(TrN_DataDok) = @p1",
                                                  _Definicja("DDf_DDfID"), DataDok.Year).Rows(0)(0)
                _NumerPelny = _Definicja("DDf_Symbol") & "/" & _Numer & "/" & DataDok.Year
                _ID = _P.Dodaj("INSERT INTO CDN.TraNag (TrN_TypDokumentu, TrN_Rodzaj, TrN_NumerPelny, TrN_NumerNr, TrN_DDfId) VALUES (@p0, @p1, @p2, @p3, @p4)",
                               TypDokumentu, Rodzaj, _NumerPelny, _Numer, _Definicja("DDf_DDfID"))
                RazemNetto = 0
                For Each _Element As ElementHaMagClass In _Elementy
                    RazemNetto += _Element.Zapisz(_P)
                Next
            End If
            If _Nowy OrElse Stan() <> _Stan Then
                _P.Wykonaj("UPDATE CDN.TraNag SET TrN_DataDok = @p1, TrN_DataWys = @p2, TrN_DataOpe = @p1, TrN_Bufor = @p3, TrN_MagZrdId = @p4, TrN_PodId = @p5, " &
                           "TrN_PodNazwa1 = @p6, TrN_Opis = @p7, TrN_Korekta = @p8, TrN_OryginalId = @p9, TrN_RazemNetto = @p10, TrN_OpeModID = @p11 WHERE TrN_TrNID = @p0",
                           New Object() {_ID}.Concat(Naglowek()).Concat({Math.Round(RazemNetto, 2), Sesja.OperatorID}).ToArray)
            End If
            ' A document that gets a relation is changed by the session's operator.
            For Each _Relacja As Integer() In Relacje
                Dim _TrNId As Integer = If(_Relacja(0) = 0, _ID, _Relacja(0)), _FaId As Integer = If(_Relacja(1) = 0, _ID, _Relacja(1))
                _P.Wykonaj("INSERT INTO CDN.TraNagRelacje (TrR_TrNId, TrR_TrNTyp, TrR_FaId, TrR_FaTyp) SELECT TrN_TrNID, TrN_TypDokumentu, @p1, @p2 FROM CDN.TraNag WHERE TrN_TrNID = @p0",
                           _TrNId, _FaId, _Relacja(2))
                _P.Wykonaj("UPDATE CDN.TraNag SET TrN_OpeModID = @p1 WHERE TrN_TrNID = @p0", _FaId, Sesja.OperatorID)
            Next
        End Sub

        ''' <summary>
        ''' After a failed Save: a new document is new again.
        ''' </summary>
        Friend Sub Wycofaj()
            _ID = 0
            _NumerPelny = ""
            If TypDokumentu <> 303 Then Exit Sub
            For Each _Element As ElementHaMagClass In _Elementy
                For Each _Dostawa As DostawaElemClass In _Element.Dostawy
                    _Dostawa.TrSIdDost = 0
                Next
            Next
        End Sub

        Friend Sub Zapisany()
            Relacje.Clear()
            _Stan = Stan()
        End Sub

        Friend Shared Sub Usun(ByVal _P As CDNBase.Polecenia, ByVal _ID As Integer)
            Dim _Naglowek As DataTable = _P.Tabela("SELECT TrN_TypDokumentu, TrN_DataDok FROM CDN.TraNag WHERE TrN_TrNID = @p0", _ID)
            If _Naglowek.Rows.Count = 0 Then Exit Sub
            Dim _Typ As Integer = Nz(_Naglowek.Rows(0)(0), 0), _Data As Date = Nz(_Naglowek.Rows(0)(1), Today)
            Const Linie_Dokumentu As String = "(SELECT TrE_TrEID FROM CDN.TraElem WHERE TrE_TrNId = @p0)"
            For Each _S As DataRow In _P.Tabela("SELECT * FROM CDN.TraSElem WHERE TrS_TrEIdWydania = 0 AND TrS_TrEID IN " & Linie_Dokumentu, _ID).Rows
                If _Typ = 303 Then
                    ' the lot this receipt made is gone
                    _P.Wykonaj("DELETE FROM CDN.TwrZasoby WHERE TwZ_TrSIdDost = @p0", _S("TrS_TrSID"))
                    _P.Wykonaj("DELETE FROM CDN.TraSElemCechy WHERE TsC_TrSID = @p0", _S("TrS_TrSID"))
                    Zmien_Ilosc(_P, _S("TrS_TwrId"), _S("TrS_MagId"), _Data, -_S("TrS_Ilosc"))
                ElseIf _Typ = 304 OrElse _Typ = 306 Then
                    ' what this release took goes back to its lot
                    If IsDBNull(_S("TrS_TrSIdDost")) OrElse _P.Wykonaj("UPDATE CDN.TwrZasoby SET TwZ_Ilosc = TwZ_Ilosc + @p1, TwZ_Wartosc = TwZ_Wartosc + @p2 WHERE TwZ_TrSIdDost = @p0",
                                                                       _S("TrS_TrSIdDost"), _S("TrS_Ilosc"), _S("TrS_Wartosc")) = 0 Then
                        _P.Wykonaj("INSERT INTO CDN.TwrZasoby (TwZ_TwrId, TwZ_MagId, TwZ_TrSIdDost, TwZ_Data, TwZ_Ilosc, TwZ_Wartosc) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                                   _S("TrS_TwrId"), _S("TrS_MagId"), _S("TrS_TrSIdDost"), _Data, _S("TrS_Ilosc"), _S("TrS_Wartosc"))
                    End If
                    Zmien_Ilosc(_P, _S("TrS_TwrId"), _S("TrS_MagId"), _Data, _S("TrS_Ilosc"))
                End If
            Next
            _P.Wykonaj("DELETE FROM CDN.TraSElem WHERE TrS_TrEID IN " & Linie_Dokumentu & " OR TrS_TrEIdWydania IN " & Linie_Dokumentu, _ID)
            _P.Wykonaj("DELETE FROM CDN.TraElem WHERE TrE_TrNId = @p0", _ID)
            _P.Wykonaj("DELETE FROM CDN.TraNagRelacje WHERE TrR_TrNId = @p0 OR TrR_FaId = @p0", _ID)
            _P.Wykonaj("DELETE FROM CDN.TraNag WHERE TrN_TrNID = @p0", _ID)
        End Sub

    End Class

    Public Class ElementHaMagClass

        Friend ReadOnly Dokument As DokumentHaMagClass
        ''' <summary>
        ''' The source line this line releases (aggregation); 0 for none.
        ''' </summary>
        Friend Zrodlo As Integer
        Private _Towar As Object, _WartoscNetto As Double?
        Private ReadOnly _Dostawy As New CDNBase.ClientCollectionClass(Function() New DostawaElemClass)

        Friend Sub New(ByVal _Dokument As DokumentHaMagClass)
            Dokument = _Dokument
        End Sub

        Public Property TowarID As Integer
        Public Property TowarKod As String = ""
        Public Property JM As String = ""
        Public Property TowarOpis As String = ""
        Public Property IloscJM As Double
        Public Property CenaT As Double

        Public ReadOnly Property Ilosc As Double
            Get
                Return IloscJM
            End Get
        End Property

        ''' <summary>
        ''' Setting the item (a CDN.Towary object) sets the code, the unit and the description.
        ''' </summary>
        Public Property Towar As Object
            Get
                Return _Towar
            End Get
            Set(ByVal value As Object)
                Dim _Wiersz As DataRow = CType(value, CDNHeal.Towar).Wiersz
                _Towar = value
                TowarID = _Wiersz("Twr_TwrId")
                TowarKod = _Wiersz("Twr_Kod") & ""
                JM = _Wiersz("Twr_JM") & ""
                TowarOpis = _Wiersz("Twr_Nazwa") & ""
            End Set
        End Property

        ''' <summary>
        ''' Quantity times price unless set; setting it sets the price. A release line without a
        ''' price is worth what its lots were worth.
        ''' </summary>
        Public Property WartoscNetto As Double
            Get
                Return If(_WartoscNetto.HasValue, _WartoscNetto.Value, Math.Round(Ilosc * CenaT, 2))
            End Get
            Set(ByVal value As Double)
                _WartoscNetto = value
                If Ilosc <> 0 Then CenaT = Math.Round(value / Ilosc, 2)
            End Set
        End Property

        Public ReadOnly Property Dostawy As CDNBase.ClientCollectionClass
            Get
                Return _Dostawy
            End Get
        End Property

        Private ReadOnly Property Wydanie As Boolean
            Get
                Return Dokument.TypDokumentu = 304 OrElse Dokument.TypDokumentu = 306
            End Get
        End Property

        ''' <summary>
        ''' A release line lists in Dostawy the item's lots in the document's warehouse (kept with
        ''' what was set when called again); a receipt line gives its new deliveries (one is added
        ''' when there is none) the item's delivery attributes, in slots 1-10.
        ''' </summary>
        Public Sub UstawDostawy()
            If Wydanie Then
                For Each _Zasob As DataRow In Dokument.Sesja.Tabela("SELECT TwZ_TrSIdDost, TwZ_Ilosc FROM CDN.TwrZasoby WHERE TwZ_TwrId = @p0 AND TwZ_MagId = @p1 AND TwZ_Ilosc > 0 " &
                                                                     "ORDER BY TwZ_Data, TwZ_TwZId", TowarID, Dokument.MagazynZrodlowyID).Rows
                    If Not _Dostawy.Lista.Cast(Of DostawaElemClass).Any(Function(d) d.TrSIdDost = Nz(_Zasob("TwZ_TrSIdDost"), 0)) Then
                        CType(_Dostawy.AddNew, DostawaElemClass).Dostepna(Nz(_Zasob("TwZ_TrSIdDost"), 0), _Zasob("TwZ_Ilosc"))
                    End If
                Next
            Else
                Dim _Cechy As DataTable = Dokument.Sesja.Tabela("SELECT DeA_DeAId, DeA_Format, DeA_Kod FROM CDN.TwrAtrybuty INNER JOIN CDN.DefAtrybuty ON TwA_DeAId = DeA_DeAId " &
                                                                "WHERE TwA_TwrId = @p0 AND TwA_CzyObowiazkowyDostawy = 1 ORDER BY TwA_TwAId", TowarID)
                If _Dostawy.Count = 0 Then _Dostawy.AddNew()
                For Each _Dostawa As DostawaElemClass In _Dostawy
                    For _N As Integer = 1 To Math.Min(10, _Cechy.Rows.Count)
                        _Dostawa.Ustaw_Ceche(_N, _Cechy.Rows(_N - 1))
                    Next
                Next
            End If
        End Sub

        Friend Sub Wczytaj(ByVal _Linia As DataRow)
            TowarID = _Linia("TrE_TwrId")
            TowarKod = _Linia("Twr_Kod") & ""
            JM = Nz(_Linia("TrE_JM"), _Linia("Twr_JM")) & ""
            TowarOpis = _Linia("TrE_TwrOpis") & ""
            IloscJM = Nz(_Linia("TrE_IloscJM"), 0)
            If IloscJM = 0 Then IloscJM = Nz(_Linia("TrE_Ilosc"), 0)
            CenaT = Nz(_Linia("TrE_Cena"), 0)
        End Sub

        Private Const Wstaw_SElem As String = "INSERT INTO CDN.TraSElem (TrS_TrEID, TrS_TrSIdDost, TrS_TrEIdWydania, TrS_TwrId, TrS_MagId, TrS_Rodzaj, TrS_DataOpe, TrS_Ilosc, TrS_Wartosc) " &
                                              "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)"

        ''' <summary>
        ''' Writes the line with its stock movement; returns its net value.
        ''' </summary>
        Friend Function Zapisz(ByVal _P As CDNBase.Polecenia) As Double
            Dim _Mag As Integer = Dokument.MagazynZrodlowyID, _Wartosc As Double = WartoscNetto
            Dim _Partie As List(Of Object()) = If(Wydanie, Pobierz_Partie(_P), New List(Of Object()))
            If Wydanie AndAlso CenaT = 0 AndAlso Not _WartoscNetto.HasValue Then _Wartosc = _Partie.Sum(Function(p) CDbl(p(2)))
            Dim _TrEID As Integer = _P.Dodaj("INSERT INTO CDN.TraElem (TrE_TrNId, TrE_TwrId, TrE_MagId, TrE_Ilosc, TrE_IloscJM, TrE_JM, TrE_TwrOpis, TrE_Cena, TrE_WartoscNetto) " &
                                            "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8)", Dokument.ID, TowarID, _Mag, Ilosc, IloscJM, JM, TowarOpis, CenaT, _Wartosc)
            For Each _Partia As Object() In _Partie
                _P.Wykonaj(Wstaw_SElem, _TrEID, _Partia(0), 0, TowarID, _Mag, Dokument.Rodzaj, Dokument.DataDok, _Partia(1), _Partia(2))
                If Zrodlo <> 0 Then _P.Wykonaj(Wstaw_SElem, Zrodlo, _Partia(0), _TrEID, TowarID, _Mag, Dokument.Rodzaj, Dokument.DataDok, _Partia(1), _Partia(2))
            Next
            If Dokument.TypDokumentu = 303 Then Przyjmij(_P, _TrEID, _Wartosc)
            If Wydanie OrElse Dokument.TypDokumentu = 303 Then Zmien_Ilosc(_P, TowarID, _Mag, Dokument.DataDok, If(Wydanie, -Ilosc, Ilosc))
            Return _Wartosc
        End Function

        ''' <summary>
        ''' Takes the line's quantity from the lots: {lot, quantity, value} per lot taken.
        ''' </summary>
        Private Function Pobierz_Partie(ByVal _P As CDNBase.Polecenia) As List(Of Object())
            Dim _Zasoby As DataTable = _P.Tabela("SELECT TwZ_TwZId, TwZ_TrSIdDost, TwZ_Ilosc, TwZ_Wartosc FROM CDN.TwrZasoby WHERE TwZ_TwrId = @p0 AND TwZ_MagId = @p1 AND TwZ_Ilosc > 0 " &
                                                 "ORDER BY TwZ_Data, TwZ_TwZId", TowarID, Dokument.MagazynZrodlowyID)
            Dim _Partie As New List(Of Object()), _Zostalo As Double = Ilosc
            Dim _Pobierz = Function(_Zasob As DataRow, _Ile As Double) As Double
                               Dim _Jest As Double = _Zasob("TwZ_Ilosc"), _Wartosc_Jest As Double = _Zasob("TwZ_Wartosc")
                               _Ile = Math.Round(Math.Min(_Ile, Math.Min(_Jest, _Zostalo)), 4)
                               If _Ile <= 0 Then Return 0
                               Dim _Wartosc As Double = If(_Ile = _Jest, _Wartosc_Jest, Math.Round(_Wartosc_Jest * _Ile / _Jest, 2))
                               _Zasob("TwZ_Ilosc") = _Jest - _Ile
                               _Zasob("TwZ_Wartosc") = _Wartosc_Jest - _Wartosc
                               _Zostalo = Math.Round(_Zostalo - _Ile, 4)
                               _Partie.Add({Nz(_Zasob("TwZ_TrSIdDost"), Nothing), _Ile, _Wartosc})
                               If _Ile = _Jest Then
                                   _P.Wykonaj("DELETE FROM CDN.TwrZasoby WHERE TwZ_TwZId = @p0", _Zasob("TwZ_TwZId"))
                               Else
                                   _P.Wykonaj("UPDATE CDN.TwrZasoby SET TwZ_Ilosc = @p1, TwZ_Wartosc = @p2 WHERE TwZ_TwZId = @p0", _Zasob("TwZ_TwZId"), _Jest - _Ile, _Wartosc_Jest - _Wartosc)
                               End If
                               Return _Ile
                           End Function
            For Each _Dostawa As DostawaElemClass In _Dostawy
                Dim _Wskazano As Double = _Dostawa.Ilosc
                For Each _Zasob As DataRow In _Zasoby.Rows
                    If _Wskazano > 0 AndAlso Nz(_Zasob("TwZ_TrSIdDost"), 0) = _Dostawa.TrSIdDost Then _Wskazano -= _Pobierz(_Zasob, _Wskazano)
                Next
            Next
            For Each _Zasob As DataRow In _Zasoby.Rows
                _Pobierz(_Zasob, _Zostalo)
            Next
            If _Zostalo > 0 Then Throw New COMException("Brak towaru " & TowarKod & " w magazynie dokumentu: brakuje " & _Zostalo & " " & JM & ".")
            Return _Partie
        End Function

        ''' <summary>
        ''' A receipt line: one new lot per delivery (a delivery without a quantity takes the rest).
        ''' </summary>
        Private Sub Przyjmij(ByVal _P As CDNBase.Polecenia, ByVal _TrEID As Integer, ByVal _Wartosc As Double)
            If _Dostawy.Count = 0 Then _Dostawy.AddNew()
            Dim _Mag As Integer = Dokument.MagazynZrodlowyID, _Zostalo As Double = Ilosc
            For Each _Dostawa As DostawaElemClass In _Dostawy
                Dim _Ile As Double = If(_Dostawa.Ilosc > 0, Math.Min(_Dostawa.Ilosc, _Zostalo), _Zostalo)
                If _Ile <= 0 Then Continue For
                Dim _Wartosc_Dostawy As Double = Math.Round(_Wartosc * _Ile / Ilosc, 2)
                _Zostalo -= _Ile
                _Dostawa.TrSIdDost = _P.Dodaj(Wstaw_SElem, _TrEID, Nothing, 0, TowarID, _Mag, Dokument.Rodzaj, Dokument.DataDok, _Ile, _Wartosc_Dostawy)
                _P.Wykonaj("INSERT INTO CDN.TwrZasoby (TwZ_TwrId, TwZ_MagId, TwZ_TrSIdDost, TwZ_Data, TwZ_Ilosc, TwZ_Wartosc) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                           TowarID, _Mag, _Dostawa.TrSIdDost, Dokument.DataDok, _Ile, _Wartosc_Dostawy)
                Dim _Kolumny As New List(Of String) From {"TsC_TrSID"}, _Wartosci As New List(Of Object) From {_Dostawa.TrSIdDost}
                For _N As Integer = 1 To 10
                    _Kolumny.AddRange({"TsC_Cecha" & _N & "_DeAId", "TsC_Cecha" & _N & "_Format", "TsC_Cecha" & _N & "_Kod", "TsC_Cecha" & _N & "_Wartosc"})
                    _Wartosci.AddRange(_Dostawa.Cecha(_N))
                Next
                _P.Wykonaj("INSERT INTO CDN.TraSElemCechy (" & String.Join(", ", _Kolumny) & ") VALUES (" & String.Join(", ", _Kolumny.Select(Function(k, i) "@p" & i)) & ")",
                           _Wartosci.ToArray)
            Next
        End Sub

    End Class

    ''' <summary>
    ''' A delivery of a line: on a release line a lot it may take from, on a receipt line a new lot
    ''' with its attributes.
    ''' </summary>
    Public Class DostawaElemClass

        Private _Ilosc As Double, _Dostepne As Double = Double.MaxValue
        Private ReadOnly Kody(10) As String

        Public Property TrSIdDost As Integer

        ''' <summary>
        ''' On a lot of a release line, no more than the lot holds.
        ''' </summary>
        Public Property Ilosc As Double
            Get
                Return _Ilosc
            End Get
            Set(ByVal value As Double)
                _Ilosc = Math.Min(value, _Dostepne)
            End Set
        End Property

        Public Property Cecha1_DeAId As Integer
        Public Property Cecha1_Format As Integer
        Public Property Cecha1_Wartosc As Object
        Public Property Cecha2_DeAId As Integer
        Public Property Cecha2_Format As Integer
        Public Property Cecha2_Wartosc As Object
        Public Property Cecha3_DeAId As Integer
        Public Property Cecha3_Format As Integer
        Public Property Cecha3_Wartosc As Object
        Public Property Cecha4_DeAId As Integer
        Public Property Cecha4_Format As Integer
        Public Property Cecha4_Wartosc As Object
        Public Property Cecha5_DeAId As Integer
        Public Property Cecha5_Format As Integer
        Public Property Cecha5_Wartosc As Object
        Public Property Cecha6_DeAId As Integer
        Public Property Cecha6_Format As Integer
        Public Property Cecha6_Wartosc As Object
        Public Property Cecha7_DeAId As Integer
        Public Property Cecha7_Format As Integer
        Public Property Cecha7_Wartosc As Object
        Public Property Cecha8_DeAId As Integer
        Public Property Cecha8_Format As Integer
        Public Property Cecha8_Wartosc As Object
        Public Property Cecha9_DeAId As Integer
        Public Property Cecha9_Format As Integer
        Public Property Cecha9_Wartosc As Object
        Public Property Cecha10_DeAId As Integer
        Public Property Cecha10_Format As Integer
        Public Property Cecha10_Wartosc As Object

        Friend Sub Dostepna(ByVal _TrSIdDost As Integer, ByVal _Ilosc As Double)
            TrSIdDost = _TrSIdDost
            _Dostepne = _Ilosc
        End Sub

        Friend Sub Ustaw_Ceche(ByVal _N As Integer, ByVal _Atrybut As DataRow)
            CallByName(Me, "Cecha" & _N & "_DeAId", CallType.Let, _Atrybut("DeA_DeAId"))
            CallByName(Me, "Cecha" & _N & "_Format", CallType.Let, Nz(_Atrybut("DeA_Format"), 0))
            Kody(_N) = _Atrybut("DeA_Kod") & ""
        End Sub

        ''' <summary>
        ''' Slot _N as written to CDN.TraSElemCechy: {DeAId, Format, Kod, Wartosc}; a date of format 4
        ''' as days after 1800-12-28.
        ''' </summary>
        Friend Function Cecha(ByVal _N As Integer) As Object()
            Dim _DeAId As Integer = CallByName(Me, "Cecha" & _N & "_DeAId", CallType.Get)
            If _DeAId = 0 Then Return {Nothing, Nothing, Nothing, Nothing}
            Dim _Format As Integer = CallByName(Me, "Cecha" & _N & "_Format", CallType.Get)
            Dim _Wartosc As Object = CallByName(Me, "Cecha" & _N & "_Wartosc", CallType.Get)
            If _Format = 4 AndAlso TypeOf _Wartosc Is Date Then _Wartosc = DateDiff(DateInterval.Day, #12/28/1800#, _Wartosc)
            Return {_DeAId, _Format, Kody(_N), If(_Wartosc Is Nothing, Nothing, _Wartosc.ToString)}
        End Function

    End Class

    <ProgId("CDN.DokumentyHaMag")>
    Public Class DokumentyHaMag
        Implements CDNBase.IObiektSesji

        Friend Property Sesja As CDNBase.AdoSession Implements CDNBase.IObiektSesji.Sesja

        ''' <summary>
        ''' The first document matching the filter (SQL on CDN.TraNag), with its lines.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal _Filtr As String) As DokumentHaMag
            Get
                Dim _Wynik As DataTable = Sesja.Tabela("SELECT * FROM CDN.TraNag WHERE " & _Filtr & " ORDER BY TrN_TrNID")
                If _Wynik.Rows.Count = 0 Then Throw New COMException("Nie znaleziono dokumentu (" & _Filtr & ").")
                Dim _Dokument As New DokumentHaMagClass(Sesja)
                _Dokument.Wczytaj(_Wynik.Rows(0))
                Return _Dokument
            End Get
        End Property

        Public Function AddNew() As DokumentHaMag
            Return New DokumentHaMagClass(Sesja)
        End Function

        ''' <summary>
        ''' The documents matching the filter are deleted at the session's next Save.
        ''' </summary>
        Public Sub Delete(ByVal _Filtr As String)
            For Each _Wiersz As DataRow In Sesja.Tabela("SELECT TrN_TrNID FROM CDN.TraNag WHERE " & _Filtr).Rows
                Sesja.Do_Usuniecia.Add(_Wiersz(0))
            Next
        End Sub

    End Class

    <ProgId("CDN.SerwisHaMag")>
    Public Class SerwisHaMag
        Implements CDNBase.IObiektSesji

        Friend Property Sesja As CDNBase.AdoSession Implements CDNBase.IObiektSesji.Sesja

        ''' <summary>
        ''' For each document of _Dokumenty (of type _Typ) makes a document of type _TypDocelowy in
        ''' warehouse _MagazynID with its lines there not yet released, written at the session's
        ''' Save. _Sukcesy and _Bledy are set to this call's counts of the documents made and of those
        ''' with nothing to release; _Komunikat gets the id of the last document that failed and is
        ''' left as it is when all succeed.
        ''' </summary>
        Public Sub AgregujDokumenty2(ByVal _Typ As Integer, ByVal _Dokumenty As ADODB.Recordset, ByVal _MagazynID As Integer, ByVal _TypDocelowy As Integer,
                                     ByRef _Sukcesy As Integer, ByRef _Bledy As Integer, ByRef _Komunikat As Integer)
            _Sukcesy = 0
            _Bledy = 0
            For Each _ID As Integer In _Dokumenty.Identyfikatory
                Dim _Zrodlo As DataTable = Sesja.Tabela("SELECT TrN_Bufor, TrN_PodId, TrN_PodNazwa1 FROM CDN.TraNag WHERE TrN_TrNID = @p0 AND TrN_TypDokumentu = @p1", _ID, _Typ)
                Dim _Linie As DataRow() = Sesja.Tabela(DokumentHaMagClass.Linie & " WHERE TrE_TrNId = @p0 AND TrE_MagId = @p1 ORDER BY TrE_TrEID", _ID, _MagazynID).Select("Do_Wydania > 0")
                If _Zrodlo.Rows.Count = 0 OrElse _Linie.Length = 0 Then
                    _Bledy += 1
                    _Komunikat = _ID
                    Continue For
                End If
                Dim _Dokument As New DokumentHaMagClass(Sesja) With {.TypDokumentu = _TypDocelowy, .Rodzaj = _TypDocelowy * 1000, .MagazynZrodlowyID = _MagazynID,
                                                                     .Bufor = Nz(_Zrodlo.Rows(0)("TrN_Bufor"), 0), .PodID = Nz(_Zrodlo.Rows(0)("TrN_PodId"), Nothing),
                                                                     .PodNazwa = _Zrodlo.Rows(0)("TrN_PodNazwa1") & ""}
                For Each _Linia As DataRow In _Linie
                    Dim _Element As ElementHaMagClass = _Dokument.Elementy.AddNew
                    _Element.Wczytaj(_Linia)
                    _Element.IloscJM = _Linia("Do_Wydania")
                    _Element.Zrodlo = _Linia("TrE_TrEID")
                Next
                _Dokument.Relacje.Add({0, _ID, _Typ})
                _Sukcesy += 1
            Next
        End Sub

    End Class

    Friend Module Wartosci

        Friend Function Nz(ByVal _Wartosc As Object, ByVal _Domyslna As Object) As Object
            Return If(_Wartosc Is Nothing OrElse IsDBNull(_Wartosc), _Domyslna, _Wartosc)
        End Function

        ''' <summary>
        ''' The item's quantity in the warehouse (CDN.TwrIlosci) from day _Data on changes by _Zmiana.
        ''' </summary>
        Friend Sub Zmien_Ilosc(ByVal _P As CDNBase.Polecenia, ByVal _TwrID As Integer, ByVal _MagID As Integer, ByVal _Data As Date, ByVal _Zmiana As Double)
            If _P.Tabela("SELECT TwI_TwIId FROM CDN.TwrIlosci WHERE TwI_TwrId = @p0 AND TwI_MagId = @p1 AND TwI_Data = @p2", _TwrID, _MagID, _Data.Date).Rows.Count = 0 Then
                Dim _Przed As DataTable = _P.Tabela("SELECT TOP 1 TwI_Ilosc, TwI_Rezerwacje FROM CDN.TwrIlosci WHERE TwI_TwrId = @p0 AND TwI_MagId = @p1 AND TwI_Data < @p2 " &
                                                    "ORDER BY TwI_Data DESC, TwI_TwIId DESC", _TwrID, _MagID, _Data.Date)
                _P.Wykonaj("INSERT INTO CDN.TwrIlosci (TwI_TwrId, TwI_MagId, TwI_Data, TwI_Ilosc, TwI_Rezerwacje) VALUES (@p0, @p1, @p2, @p3, @p4)", _TwrID, _MagID, _Data.Date,
                           If(_Przed.Rows.Count = 0, 0, _Przed.Rows(0)(0)), If(_Przed.Rows.Count = 0, 0, _Przed.Rows(0)(1)))
            End If
            _P.Wykonaj("UPDATE CDN.TwrIlosci SET TwI_Ilosc = TwI_Ilosc + @p3 WHERE TwI_TwrId = @p0 AND TwI_MagId = @p1 AND TwI_Data >= @p2", _TwrID, _MagID, _Data.Date, _Zmiana)
        End Sub

    End Module

End Namespace
