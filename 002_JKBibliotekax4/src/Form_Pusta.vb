Imports Microsoft.Win32

''' <summary>
''' Formatka bazowa programów: paski statusu (JK_Status_Bar z TS_Lewy, SS_Gorny, SS_Dolny) i menu
''' Opcje z konfiguracją. Konfiguracja woła Konfiguracja_Call programu, a gdy go nie ma, pokazuje
''' okno parametrów _Form_Opcje.
''' </summary>
Public Class Form_Pusta
    Inherits Form

    ''' <summary>
    ''' A single options window, reused for every configuration request. It is Nothing when this
    ''' form is itself a Form_Opcje.
    ''' </summary>
    Public WithEvents _Form_Opcje As Form
    Public WithEvents JK_Status_Bar As Panel
    Public WithEvents TS_Lewy As StatusStrip
    Public WithEvents TSL_Status As ToolStripStatusLabel
    Public WithEvents TS_ProgressBar As ToolStripProgressBar
    Public WithEvents TSDDB_Opcje As ToolStripDropDownButton
    Public WithEvents TSMI_Konfiguracja As ToolStripMenuItem
    ''' <summary>
    ''' Uruchamianie programu przy logowaniu użytkownika (klucz Run w rejestrze); domyślnie ukryte.
    ''' </summary>
    Public WithEvents TSMI_AutoStart As ToolStripMenuItem
    Public WithEvents SS_Gorny As StatusStrip
    Public WithEvents SS_Dolny As StatusStrip

    Private Const Klucz_AutoStart As String = "Software\Microsoft\Windows\CurrentVersion\Run"

    ''' <summary>
    ''' InitializeComponent does not create _Form_Opcje inside a Form_Opcje, because each options
    ''' window would otherwise construct another one without end.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        If Not TypeOf Me Is Form_Opcje Then _Form_Opcje = New Form_Opcje
        TSL_Status = New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
        TS_ProgressBar = New ToolStripProgressBar With {.Style = ProgressBarStyle.Marquee, .Visible = False}
        TSMI_Konfiguracja = New ToolStripMenuItem("Konfiguracja")
        TSMI_AutoStart = New ToolStripMenuItem("Uruchamiaj przy starcie systemu") With {.CheckOnClick = True, .Visible = False}
        TSDDB_Opcje = New ToolStripDropDownButton("Opcje")
        TSDDB_Opcje.DropDownItems.AddRange(New ToolStripItem() {TSMI_Konfiguracja, TSMI_AutoStart})
        TS_Lewy = New StatusStrip With {.Dock = DockStyle.Fill, .SizingGrip = False}
        TS_Lewy.Items.AddRange(New ToolStripItem() {TSL_Status, TS_ProgressBar, TSDDB_Opcje})
        JK_Status_Bar = New Panel With {.Dock = DockStyle.Bottom, .Height = 24}
        JK_Status_Bar.Controls.Add(TS_Lewy)
        SS_Gorny = New StatusStrip With {.Dock = DockStyle.Top, .Visible = False}
        SS_Dolny = New StatusStrip With {.Dock = DockStyle.Bottom, .Visible = False}
        Controls.AddRange(New Control() {JK_Status_Bar, SS_Dolny, SS_Gorny})
        Using _Klucz As RegistryKey = Registry.CurrentUser.CreateSubKey(Klucz_AutoStart)
            TSMI_AutoStart.Checked = _Klucz.GetValue(My.Application.Info.AssemblyName) IsNot Nothing
        End Using
    End Sub

    Private Sub TSMI_Konfiguracja_Click(sender As Object, e As EventArgs) Handles TSMI_Konfiguracja.Click
        ' Looks for a public Konfiguracja_Call on the actual derived type and calls it with no
        ' arguments. The options window is shown only when no such method exists.
        Dim _Konfiguracja As Reflection.MethodInfo = Me.GetType.GetMethod("Konfiguracja_Call")
        If _Konfiguracja IsNot Nothing Then
            _Konfiguracja.Invoke(Me, Nothing)
        ElseIf _Form_Opcje IsNot Nothing Then
            _Form_Opcje.WindowState = FormWindowState.Normal
            _Form_Opcje.StartPosition = FormStartPosition.CenterParent
            _Form_Opcje.ShowDialog(Me)
        End If
    End Sub

    Private Sub TSMI_AutoStart_Click(sender As Object, e As EventArgs) Handles TSMI_AutoStart.Click
        Using _Klucz As RegistryKey = Registry.CurrentUser.CreateSubKey(Klucz_AutoStart)
            ' CheckOnClick has already flipped Checked, so this reads the new state. The quotes
            ' keep a path with spaces intact, and DeleteValue with False does not fail when the
            ' value is missing.
            If TSMI_AutoStart.Checked Then
                _Klucz.SetValue(My.Application.Info.AssemblyName, """" & Application.ExecutablePath & """")
            Else
                _Klucz.DeleteValue(My.Application.Info.AssemblyName, False)
            End If
        End Using
    End Sub

End Class
