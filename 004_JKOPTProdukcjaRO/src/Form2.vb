Imports JK_Bibliotekax_4.Module_JK_Tabele

''' <summary>
''' Wybór surowca do receptury: towar z CDN.Towary (filtr po kodzie, EAN i nazwie), jego jednostka,
''' magazyn z CDN.Magazyny i ilość.
''' </summary>
Public Class Form2

    ''' <summary>
    ''' These fields are assigned in Button_OK_Click just before the dialog returns OK, so the
    ''' caller reads them only after an OK result; before that they hold their defaults.
    ''' </summary>
    Public _TowarID As Integer
    Public _TowarKod As String
    Public _TowarEan As String
    Public _TowarNazwa As String
    Public _TowarTyp As Integer
    Public _JM As String
    Public _Magazyn As String
    Public _Ilosc As Decimal

    ''' <summary>
    ''' The warehouse combo shows Mag_Symbol sorted by symbol, and the goods grid starts with an
    ''' empty filter, so every row of CDN.Towary is listed.
    ''' </summary>
    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles Me.Load
        ComboBox_Magazyn.DataSource = Tabela_Select("Mag_Symbol", "CDN.Magazyny", "", "Mag_Symbol")
        ComboBox_Magazyn.DisplayMember = "Mag_Symbol"
        Wczytaj_Towary()
    End Sub

    Private Sub Wczytaj_Towary()
        ' Doubling quotes keeps a typed apostrophe inside the literal. An empty filter passes an
        ' empty condition, and a non-empty one matches code, EAN or name.
        Dim _Filtr As String = TextBox_Filtr.Text.Trim.Replace("'", "''")
        DGV_Towary.DataSource = Tabela_Select("Twr_TwrId, Twr_Kod, Twr_EAN, Twr_Nazwa, Twr_Typ, Twr_JM", "CDN.Towary",
                                              IIf(_Filtr = "", "", "Twr_Kod like '%" & _Filtr & "%' or Twr_EAN like '%" & _Filtr & "%' or Twr_Nazwa like '%" & _Filtr & "%'"), "Twr_Kod")
    End Sub

    ''' <summary>
    ''' Every keystroke queries the database again.
    ''' </summary>
    Private Sub TextBox_Filtr_TextChanged(sender As Object, e As EventArgs) Handles TextBox_Filtr.TextChanged
        Wczytaj_Towary()
    End Sub

    ''' <summary>
    ''' Jednostki wybranego towaru: podstawowa i dodatkowe z CDN.TwrJMZ.
    ''' </summary>
    Private Sub DGV_Towary_SelectionChanged(sender As Object, e As EventArgs) Handles DGV_Towary.SelectionChanged
        ' The combo is cleared first, so an empty selection leaves it empty rather than showing
        ' the previous good's units.
        ComboBox_JM.Items.Clear()
        If DGV_Towary.SelectedRows.Count = 0 Then Exit Sub
        ' The base unit from the grid goes in first, so index 0 is always the base unit and the
        ' extra units follow.
        ComboBox_JM.Items.Add(DGV_Towary.SelectedRows(0).Cells("Twr_JM").Value)
        For Each _Jednostka As DataRow In Tabela_Select("TwJZ_JM", "CDN.TwrJMZ", "TwJZ_TwrID = " & DGV_Towary.SelectedRows(0).Cells("Twr_TwrId").Value).Rows
            ComboBox_JM.Items.Add(_Jednostka("TwJZ_JM"))
        Next
        ' This is safe after the base unit is added, because the list then has at least one item.
        ComboBox_JM.SelectedIndex = 0
    End Sub

    Private Sub Button_OK_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        ' Without a selected good and warehouse the click does nothing and the dialog stays open.
        If DGV_Towary.SelectedRows.Count = 0 OrElse ComboBox_Magazyn.SelectedIndex < 0 Then Exit Sub
        Dim _Towar As DataGridViewRow = DGV_Towary.SelectedRows(0)
        _TowarID = _Towar.Cells("Twr_TwrId").Value
        ' Appending "" turns a DBNull cell into an empty string.
        _TowarKod = _Towar.Cells("Twr_Kod").Value & ""
        _TowarEan = _Towar.Cells("Twr_EAN").Value & ""
        _TowarNazwa = _Towar.Cells("Twr_Nazwa").Value & ""
        _TowarTyp = _Towar.Cells("Twr_Typ").Value
        _JM = ComboBox_JM.Text
        _Magazyn = ComboBox_Magazyn.Text
        _Ilosc = NumericUpDown_Ilosc.Value
        ' With ShowDialog this closes the form and returns OK to the caller.
        DialogResult = DialogResult.OK
    End Sub

End Class
