' Stand-in for Optima's COM API (CDNHeal and OP_KASBOLib interop) for this project's runs and tests:
' the collections a session creates by ProgId to find a document definition, a contractor, a
' warehouse or an item by the caller's SQL filter, and a document's numerator. Each found object
' keeps its database row, which the documents read when they are saved.
Imports System.Runtime.InteropServices

Namespace CDNHeal

    Public Class DefinicjaDokumentu
        Friend Wiersz As DataRow
    End Class

    <ProgId("CDN.DefinicjeDokumentow")>
    Public Class DefinicjeDokumentow
        Implements CDNBase.IObiektSesji

        Friend Property Sesja As CDNBase.AdoSession Implements CDNBase.IObiektSesji.Sesja

        Default Public ReadOnly Property Item(ByVal _Filtr As String) As DefinicjaDokumentu
            Get
                Return New DefinicjaDokumentu With {.Wiersz = Sesja.Wiersz("CDN.DefinicjeDokumentow", _Filtr)}
            End Get
        End Property

    End Class

    Public Class Kontrahent
        Friend Wiersz As DataRow
    End Class

    <ProgId("CDN.Kontrahenci")>
    Public Class Kontrahenci
        Implements CDNBase.IObiektSesji

        Friend Property Sesja As CDNBase.AdoSession Implements CDNBase.IObiektSesji.Sesja

        Default Public ReadOnly Property Item(ByVal _Filtr As String) As Kontrahent
            Get
                Return New Kontrahent With {.Wiersz = Sesja.Wiersz("CDN.Kontrahenci", _Filtr)}
            End Get
        End Property

    End Class

    Public Class MagazynClass
        Friend Wiersz As DataRow

        Public ReadOnly Property ID As Integer
            Get
                Return Wiersz("Mag_MagId")
            End Get
        End Property

    End Class

    <ProgId("CDN.Magazyny")>
    Public Class Magazyny
        Implements CDNBase.IObiektSesji

        Friend Property Sesja As CDNBase.AdoSession Implements CDNBase.IObiektSesji.Sesja

        Default Public ReadOnly Property Item(ByVal _Filtr As String) As MagazynClass
            Get
                Return New MagazynClass With {.Wiersz = Sesja.Wiersz("CDN.Magazyny", _Filtr)}
            End Get
        End Property

    End Class

    Public Class Towar
        Friend Wiersz As DataRow
    End Class

    <ProgId("CDN.Towary")>
    Public Class Towary
        Implements CDNBase.IObiektSesji

        Friend Property Sesja As CDNBase.AdoSession Implements CDNBase.IObiektSesji.Sesja

        Default Public ReadOnly Property Item(ByVal _Filtr As String) As Towar
            Get
                Return New Towar With {.Wiersz = Sesja.Wiersz("CDN.Towary", _Filtr)}
            End Get
        End Property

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
