''' <summary>
''' Małe okno postępu z opisem w Label.
''' </summary>
Public Class JK_Progres
    Inherits Form

    Public WithEvents Label As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Text = "Proszę czekać..."}
    Public WithEvents ProgressBar As New ProgressBar With {.Dock = DockStyle.Bottom, .Height = 16, .Style = ProgressBarStyle.Marquee}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ControlBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        ClientSize = New Size(320, 70)
        Controls.AddRange(New Control() {Label, ProgressBar})
    End Sub

End Class

''' <summary>
''' To samo okno postępu pod nazwą używaną przez część programów.
''' </summary>
Public Class JK_Progress
    Inherits JK_Progres
End Class

Public Module Module_JK_Progres

    ''' <summary>
    ''' Pokazuje okno postępu na środku formatki.
    ''' </summary>
    Public Sub JK_Progres_Pokaz_Center_Form(ByVal _Forma As Form, ByVal _Progres As JK_Progres)
        _Progres.Location = New Point(_Forma.Left + (_Forma.Width - _Progres.Width) \ 2, _Forma.Top + (_Forma.Height - _Progres.Height) \ 2)
        _Progres.Show(_Forma)
        _Progres.Refresh()
    End Sub

    ''' <summary>
    ''' Chowa okno postępu; może być wołane wielokrotnie.
    ''' </summary>
    Public Sub JK_Progres_Ukryj(ByVal _Progres As JK_Progres)
        _Progres.Hide()
    End Sub

End Module
