''' <summary>
''' Okno parametrów dodatkowych programu: pokazuje DGV_Par_Dodatkowe z bieżącymi wartościami z
''' rejestru i zapisuje je przyciskiem Zapisz.
''' </summary>
Public Class Form_Opcje
    Inherits Form_Pusta

    ''' <summary>
    ''' Rows cannot be added or deleted, so the grid holds exactly the DGV_Par_Dodatkowe entries
    ''' loaded in Load.
    ''' </summary>
    Public WithEvents DGV_Parametry As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Public WithEvents Button_Zapisz As New Button With {.Text = "Zapisz", .Dock = DockStyle.Bottom, .Height = 30}

    Public Sub New()
        Text = "Konfiguracja"
        ClientSize = New Size(640, 360)
        MinimumSize = New Size(480, 270)
        StartPosition = FormStartPosition.CenterParent
        DGV_Parametry.Columns.Add("Parametr", "Parametr")
        DGV_Parametry.Columns.Add("Wartosc", "Wartość")
        DGV_Parametry.Columns("Parametr").ReadOnly = True
        Controls.Add(Button_Zapisz)
        Controls.Add(DGV_Parametry)
        ' Bringing the Fill grid to the front makes it take only the space left by the
        ' bottom-docked button and the inherited status bar.
        DGV_Parametry.BringToFront()
        ' Hides the inherited Opcje menu so the options window cannot open configuration from
        ' itself.
        TSDDB_Opcje.Visible = False
    End Sub

    Private Sub Form_Opcje_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Cleared first because the same instance is shown again each time.
        DGV_Parametry.Rows.Clear()
        For Each _Parametr As String() In DGV_Par_Dodatkowe
            DGV_Parametry.Rows.Add(_Parametr(0), Rejestr_Odczytaj(_Parametr(0), False))
        Next
    End Sub

    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click
        ' Commits a cell that is still being edited, so its typed value is saved.
        DGV_Parametry.EndEdit()
        For Each _Wiersz As DataGridViewRow In DGV_Parametry.Rows
            Rejestr_Zapisz(_Wiersz.Cells("Parametr").Value, _Wiersz.Cells("Wartosc").Value & "", False)
        Next
        DialogResult = DialogResult.OK
    End Sub

End Class
