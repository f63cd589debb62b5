''' <summary>
''' Okno statusu: kolejne linie opisu pracy. Linia zaczynająca się od #C to błąd, #P ostrzeżenie,
''' #Z sukces; znacznik nie jest pokazywany.
''' </summary>
Public Class JK_Form_Status
    Inherits Form

    Public WithEvents RichTextBox_Opis As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True, .BackColor = Color.White}

    Public Sub New()
        Text = "Status"
        ClientSize = New Size(640, 320)
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(RichTextBox_Opis)
    End Sub

    Public Sub Dodaj_Opis(ByVal _Opis As String)
        Dim _Kolor As Color = Color.Black
        Select Case Strings.Left(_Opis, 2)
            Case "#C" : _Kolor = Color.Red
            Case "#P" : _Kolor = Color.DarkOrange
            Case "#Z" : _Kolor = Color.Green
        End Select
        If _Kolor <> Color.Black Then _Opis = Mid(_Opis, 3)
        Dim _Poczatek As Integer = RichTextBox_Opis.TextLength
        RichTextBox_Opis.AppendText(Format(Now, "HH:mm:ss") & "  " & _Opis & vbNewLine)
        RichTextBox_Opis.Select(_Poczatek, RichTextBox_Opis.TextLength - _Poczatek)
        RichTextBox_Opis.SelectionColor = _Kolor
        RichTextBox_Opis.Select(RichTextBox_Opis.TextLength, 0)
        RichTextBox_Opis.ScrollToCaret()
    End Sub

End Class

Public Module Module_Form_Status

    ''' <summary>
    ''' Okno statusu; Nothing zanim pojawi się pierwszy opis. Zamknięte okno jest tworzone na nowo
    ''' przy następnym opisie.
    ''' </summary>
    Public Form_Status_Formatka As JK_Form_Status

    ''' <summary>
    ''' Dopisuje linię do okna statusu i pokazuje je.
    ''' </summary>
    ''' <param name="_Wyczysc">True czyści okno przed dopisaniem.</param>
    ''' <param name="_Tytul">Tytuł okna, jeżeli nie jest pusty.</param>
    Public Sub Form_Status_Dodaj_Opis(ByVal _Opis As String, Optional ByVal _Wyczysc As Boolean = False, Optional ByVal _Tytul As String = "")
        If Form_Status_Formatka Is Nothing OrElse Form_Status_Formatka.IsDisposed Then Form_Status_Formatka = New JK_Form_Status
        If _Wyczysc Then Form_Status_Formatka.RichTextBox_Opis.Clear()
        If _Tytul <> "" Then Form_Status_Formatka.Text = _Tytul
        Form_Status_Formatka.Dodaj_Opis(_Opis)
        If Not Form_Status_Formatka.Visible Then Form_Status_Formatka.Show()
        Form_Status_Formatka.Refresh()
    End Sub

    Public Sub Form_Status_Zamknij_Okno()
        If Form_Status_Formatka IsNot Nothing Then Form_Status_Formatka.Close()
    End Sub

End Module
