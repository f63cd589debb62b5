''' <summary>
''' Funkcje graficzne formatek. Komunikat (JK_Komunikat i jego wyliczenia) jest też dostępny przez tę klasę.
''' </summary>
Public Class JK_Funkcje_Graficzne
    Inherits Form_Komunikat_Module

    ''' <summary>
    ''' Podświetla przyciski formatki (także w panelach) po najechaniu myszą.
    ''' </summary>
    Public Shared Sub JK_Dodaj_Handler_MouseEnter_Leave(ByVal _Kontrolka As Control)
        For Each _Element As Control In _Kontrolka.Controls
            If TypeOf _Element Is ButtonBase Then
                AddHandler _Element.MouseEnter, Sub(s, e) CType(s, Control).BackColor = SystemColors.ControlLight
                AddHandler _Element.MouseLeave, Sub(s, e) CType(s, Control).BackColor = SystemColors.Control
            End If
            JK_Dodaj_Handler_MouseEnter_Leave(_Element)
        Next
    End Sub

End Class
