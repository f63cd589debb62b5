' Stand-in for Optima's COM API (CDNHeal and OP_KASBOLib interop) for this project's runs and tests:
' the collections a session creates by ProgId to find a document definition, a contractor, a
' warehouse or an item by the caller's SQL filter, and a document's numerator. Each found object
' keeps its database row, which the documents read when they are saved.
Imports System.Runtime.InteropServices

Namespace CDNHeal

    ''' <summary>
    ''' An object found by a collection: the database row it stands for.
    ''' </summary>
    Public Class Obiekt_Wiersza
        Friend Wiersz As DataRow
    End Class

    ''' <summary>
    ''' A collection of the session: Item(filter) gives the first row of its table matching the filter.
    ''' </summary>
    Public MustInherit Class Kolekcja(Of T As {Obiekt_Wiersza, New})
        Implements CDNBase.IObiektSesji

        Private ReadOnly Tabela As String

        Protected Sub New(ByVal _Tabela As String)
            Tabela = _Tabela
        End Sub

        Friend Property Sesja As CDNBase.AdoSession Implements CDNBase.IObiektSesji.Sesja

        Default Public ReadOnly Property Item(ByVal _Filtr As String) As T
            Get
                Return New T With {.Wiersz = Sesja.Wiersz(Tabela, _Filtr)}
            End Get
        End Property

    End Class

    Public Class DefinicjaDokumentu
        Inherits Obiekt_Wiersza
    End Class

    <ProgId("CDN.DefinicjeDokumentow")>
    Public Class DefinicjeDokumentow
        Inherits Kolekcja(Of DefinicjaDokumentu)
        Public Sub New()
            MyBase.New("CDN.DefinicjeDokumentow")
        End Sub
    End Class

    Public Class Kontrahent
        Inherits Obiekt_Wiersza
    End Class

    <ProgId("CDN.Kontrahenci")>
    Public Class Kontrahenci
        Inherits Kolekcja(Of Kontrahent)
        Public Sub New()
            MyBase.New("CDN.Kontrahenci")
        End Sub
    End Class

    Public Class MagazynClass
        Inherits Obiekt_Wiersza

        Public ReadOnly Property ID As Integer
            Get
                Return Wiersz("Mag_MagId")
            End Get
        End Property

    End Class

    <ProgId("CDN.Magazyny")>
    Public Class Magazyny
        Inherits Kolekcja(Of MagazynClass)
        Public Sub New()
            MyBase.New("CDN.Magazyny")
        End Sub
    End Class

    Public Class Towar
        Inherits Obiekt_Wiersza
    End Class

    <ProgId("CDN.Towary")>
    Public Class Towary
        Inherits Kolekcja(Of Towar)
        Public Sub New()
            MyBase.New("CDN.Towary")
        End Sub
    End Class

End Namespace

Namespace OP_KASBOLib

    ''' <summary>
    ''' A document's numbering: its definition gives the symbol of the number (e.g. RW/1/2026).
    ''' </summary>
    Public Class Numerator
        Public Property DefinicjaDokumentu As CDNHeal.DefinicjaDokumentu
    End Class

End Namespace
