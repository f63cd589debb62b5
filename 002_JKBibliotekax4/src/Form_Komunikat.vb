''' <summary>
''' Okno komunikatu. JK_Komunikat i jego wyliczenia są dostępne przez Form_Komunikat_Module,
''' Module_Komunikat i JK_Funkcje_Graficzne (te dwie klasy dziedziczą z pierwszej).
''' </summary>
Public Class Form_Komunikat_Module

    ''' <summary>
    ''' The values are positions in the Choose list in JK_Komunikat. Names that share a value
    ''' (Normalne/Jasny, Ciemny/Ciemne) give the same color, and values 4 and 5 also make the text
    ''' white.
    ''' </summary>
    Public Enum _Tlo
        Normalne = 0
        Jasny = 0
        MEDIUM = 1
        Czerwone = 2
        Zielone = 3
        Ciemny = 4
        Ciemne = 4
        Czarne = 5
    End Enum

    ''' <summary>
    ''' Names share values, and Select_Ikona matches by value. So Blad, Bledzik and Zamknij all show
    ''' the error icon, and every value it does not name shows the information icon.
    ''' </summary>
    Public Enum _Ikona
        ICO_Informacja = 0
        Informacja = 0
        Blad = 1
        Bledzik = 1
        Zamknij = 1
        ICO_Uwaga = 2
        Wykrzyknik = 2
        ostrzeżenie = 2
        PYTANIE = 20
    End Enum

    ''' <summary>
    ''' Only value 0 (OK or ICO_OK) has an effect: Dodaj_Przycisk makes that button the Enter-key
    ''' AcceptButton.
    ''' </summary>
    Public Enum _Button_Ikona
        ICO_OK = 0
        OK = 0
        ICO_Brak = 5
        Brak = 5
    End Enum

    ''' <summary>
    ''' Pokazuje komunikat. Znak | w tekście to nowa linia. Pierwszy przycisk zwraca OK (bez tekstu
    ''' nazywa się "OK"), drugi Cancel, trzeci Ignore; przycisk bez tekstu nie jest pokazywany.
    ''' </summary>
    ''' <param name="_Czy_Modalny">True czeka na odpowiedź; False pokazuje okno i zwraca None.</param>
    ''' <param name="_Czas">Po tylu sekundach okno zamyka się z wynikiem _Domyslny; -1 bez limitu.</param>
    ''' <param name="_Szerokosc">Szerokość okna; -1 domyślna.</param>
    Public Shared Function JK_Komunikat(ByVal _Tlo_Okna As _Tlo,
                                        ByVal _Ikona_Okna As _Ikona,
                                        Optional ByVal _Tytul As String = "",
                                        Optional ByVal _Tekst As String = "",
                                        Optional ByVal _Przycisk1 As String = "",
                                        Optional ByVal _Przycisk1_Ikona As _Button_Ikona = _Button_Ikona.OK,
                                        Optional ByVal _Przycisk2 As String = "",
                                        Optional ByVal _Przycisk2_Ikona As _Button_Ikona = _Button_Ikona.Brak,
                                        Optional ByVal _Czy_Modalny As Boolean = True,
                                        Optional ByVal _Czas As Integer = -1,
                                        Optional ByVal _Domyslny As DialogResult = DialogResult.OK,
                                        Optional ByVal _Szerokosc As Integer = -1,
                                        Optional ByVal _Przycisk3 As String = "",
                                        Optional ByVal _Przycisk3_Ikona As _Button_Ikona = _Button_Ikona.Brak) As DialogResult
        Dim _Okno As New Form_Komunikat With {.Text = _Tytul, .DialogResult = _Domyslny}
        ' Choose counts from 1, hence the +1. For example, Czerwone (2) picks the third color,
        ' MistyRose.
        _Okno.BackColor = Choose(_Tlo_Okna + 1, SystemColors.Control, Color.LightSteelBlue, Color.MistyRose, Color.Honeydew, Color.SlateGray, Color.DimGray)
        _Okno.Label_Tekst.Text = _Tekst.Replace("|", vbNewLine)
        _Okno.Label_Tekst.ForeColor = IIf(_Tlo_Okna >= _Tlo.Ciemny, Color.White, Color.Black)
        _Okno.PictureBox_Ikona.Image = Select_Ikona(_Ikona_Okna).ToBitmap
        ' A height of 0 with WordBreak wraps the text at the given width and lets it grow
        ' downward. For example, _Szerokosc 500 wraps at 420, otherwise it wraps at 480; 8 pixels
        ' of margin are added each way.
        _Okno.Label_Tekst.Size = TextRenderer.MeasureText(_Okno.Label_Tekst.Text, _Okno.Label_Tekst.Font, New Size(IIf(_Szerokosc > 0, _Szerokosc - 80, 480), 0), TextFormatFlags.WordBreak) + New Size(8, 8)
        ' The label starts at x 56 and the button panel is 40 high, which is why the margins are
        ' +70 and +60. For example, a 208x38 label gives max(360, 278) by max(100, 98), so
        ' 360x100.
        _Okno.ClientSize = New Size(IIf(_Szerokosc > 0, _Szerokosc, Math.Max(360, _Okno.Label_Tekst.Width + 70)), Math.Max(100, _Okno.Label_Tekst.Height + 60))
        _Okno.Dodaj_Przycisk(IIf(_Przycisk1 = "", "OK", _Przycisk1), DialogResult.OK, _Przycisk1_Ikona)
        If _Przycisk2 <> "" Then _Okno.Dodaj_Przycisk(_Przycisk2, DialogResult.Cancel, _Przycisk2_Ikona)
        If _Przycisk3 <> "" Then _Okno.Dodaj_Przycisk(_Przycisk3, DialogResult.Ignore, _Przycisk3_Ikona)
        ' A _Czas of zero or below means no time limit.
        If _Czas > 0 Then
            Dim _Zegar As New Timer With {.Interval = _Czas * 1000, .Enabled = True}
            ' Disposing the timer in its first tick makes it fire only once. The default result is
            ' set before Close, so a window that timed out reports _Domyslny.
            AddHandler _Zegar.Tick, Sub()
                                        _Zegar.Dispose()
                                        _Okno.DialogResult = _Domyslny
                                        _Okno.Close()
                                    End Sub
        End If
        ' The window is left open and nothing waits for it; its buttons still close it, but their
        ' result is not returned.
        If Not _Czy_Modalny Then
            _Okno.Show()
            Return DialogResult.None
        End If
        ' Returns the pressed button's result, or _Domyslny when the timer closed the window.
        _Okno.ShowDialog()
        Return _Okno.DialogResult
    End Function

    Private Shared Function Select_Ikona(ByVal _Ikona_Okna As _Ikona) As Icon
        Select Case _Ikona_Okna
            Case _Ikona.Blad : Return SystemIcons.Error
            Case _Ikona.ICO_Uwaga : Return SystemIcons.Warning
            Case _Ikona.PYTANIE : Return SystemIcons.Question
            Case Else : Return SystemIcons.Information
        End Select
    End Function

End Class

''' <summary>
''' Adds no members; it offers the shared JK_Komunikat and the enums under another class name.
''' </summary>
Public Class Module_Komunikat
    Inherits Form_Komunikat_Module
End Class

''' <summary>
''' Okno komunikatu: ikona, tekst i przyciski dodawane przez JK_Komunikat.
''' </summary>
Public Class Form_Komunikat
    Inherits Form

    Friend WithEvents PictureBox_Ikona As New PictureBox With {.Location = New Point(12, 12), .Size = New Size(32, 32), .SizeMode = PictureBoxSizeMode.Zoom}
    Friend WithEvents Label_Tekst As New Label With {.Location = New Point(56, 12)}
    Friend WithEvents Panel_Przyciski As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(6)}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        TopMost = True
        Controls.AddRange(New Control() {PictureBox_Ikona, Label_Tekst, Panel_Przyciski})
    End Sub

    Friend Sub Dodaj_Przycisk(ByVal _Tekst As String, ByVal _Wynik As DialogResult, ByVal _Ikona As Form_Komunikat_Module._Button_Ikona)
        Dim _Przycisk As New Button With {.Text = _Tekst, .DialogResult = _Wynik, .AutoSize = True, .MinimumSize = New Size(90, 26)}
        If _Ikona = Form_Komunikat_Module._Button_Ikona.OK Then AcceptButton = _Przycisk
        Panel_Przyciski.Controls.Add(_Przycisk)
        ' Index 0 places the newest button at the right edge. Buttons 1, 2, 3 become children 3,
        ' 2, 1, so they read left to right as 1, 2, 3.
        Panel_Przyciski.Controls.SetChildIndex(_Przycisk, 0)
    End Sub

End Class
