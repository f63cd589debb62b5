' Reacts to grid and combo-box events on the production form. Choosing a recipe looks it up for
' the product in the selected DGV_UZ row and loads its components. The row's Tag array holds the
' shared state: component rows in slot 0, recipe text in slot 6, produced quantity in slot 7. The
' multiplier derived from slot 7 is written to NumericUpDown_Wielokrotnosc. Rows added to
' DGV_Dostawy get their value cell filled by a query matched on their code.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.Module_Komunikat
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne




Partial Public Class Form1
    Inherits JK_Bibliotekax_4.Form_Pusta


#Region "Zmienne"


#End Region


#Region "Zmienne - Form Private"


#End Region


#Region "Zmienne - Form Public"



#End Region


#Region "Kontrolki"



#End Region


#Region "Formatki"


Private Sub ComboBox_Receptura_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox_Receptura.SelectedIndexChanged

    ' Skips recomputing while the form loads or while a DGV_UZ selection change is being handled.
    If _load Then Exit Sub
    If DGV_UZ_SelectionChanged_Begin Then Exit Sub


    Dim _dt_surowce As DataTable = Nothing
    Dim TwrId As Integer = CInt(DGV_UZ.SelectedRows(0).Cells("DGV_UZ_TwrID").Value)


    ' Matches the combo text against the same "[Kod] Nazwa" expression it displays, limited to the
    ' selected product; quotes are doubled for the SQL literal.
    Dim _dt = Tabela_Select( _
    "PdR_PdRId, " & _
    "PdR_TwrId, " & _
    "'[' + PdR_Kod +'] '+ PdR_Nazwa as Nazwa, " & _
    "PdR_Domyslna, " & _
    "PdR_Kod", _
    "CDN.ProdReceptury", _
    "'[' + PdR_Kod +'] '+ PdR_Nazwa = '" & ComboBox_Receptura.Text.Replace("'", "''") & "'" & _
    " and PdR_TwrId = " & TwrId, _
    "PdR_TwrId, PdR_Kod")

    For Each _row_Wyroby As DataRow In _dt.Rows

        _dt_surowce = Tabela_Select( _
        Select_Surowce_Wyroby, _
        From_Surowce, _
        "(CDN.ProdSkladniki.PdS_PdRId = " & _row_Wyroby("PdR_PdRId") & ") AND " & _
        "(CDN.TwrCeny.TwC_TwCNumer = 1)")

        Dim _id As Integer = 0
        ' Numbers the components 1, 2, 3… per recipe; AcceptChanges keeps the rows from counting
        ' as modified.
        For Each _row_surowce As DataRow In _dt_surowce.Rows

            _id = _id + 1

            _row_surowce("_ROW_ID_") = _id

            _row_surowce.AcceptChanges()

        Next


    Next



    ' Select() with no filter returns every component row as an array, kept in the grid row's Tag.
    DGV_UZ.SelectedRows(0).Tag(0) = _dt_surowce.Select ' dane o surowcach


    Dim _dr_surowce As DataRow() = DGV_UZ.SelectedRows(0).Tag(0)

    Dim _ml_wytw As Double = DGV_UZ.SelectedRows(0).Tag(7)

    ' The point is turned into a comma before the string is converted to Double, so the conversion
    ' expects a comma as the decimal separator. A recipe with no components takes the produced
    ' quantity instead, so its multiplier is 1.
    Dim _sur_wytl As Double = If(_dr_surowce.Length > 0, _dr_surowce(0)("IloscSurowca"), _ml_wytw).ToString.Replace(".", ",")
    ' Multiplier is produced quantity over the first component's quantity, e.g. 10 / 4 gives 2.5.
    Dim _mlrecmin As Double = Math.Round(_ml_wytw / _sur_wytl, 4)


    ' A ratio below 0.00005 rounds to 0, e.g. 0.00003, so it is raised to the 0.0001 minimum.
    If _mlrecmin = 0 Then
        JK_Komunikat(_Tlo.Ciemne, _Ikona.ostrzeżenie, _
        , "|wielokrotność receptury poniżej 0.0001|" & _
        "|wyliczona wielokrotność to : " & Format(_ml_wytw / _sur_wytl, "#######0.00000000000000000") & _
        "||ustawiam wielokrotność na 0.0001")
        _mlrecmin = 0.0001
    End If
    DGV_UZ.SelectedRows(0).Tag(6) = ComboBox_Receptura.Text

    ' Compared before assignment so the warning can show both old and new values.
    If NumericUpDown_Wielokrotnosc.Value <> _mlrecmin Then
        JK_Komunikat(_Tlo.Ciemne, _Ikona.ostrzeżenie, _
        , "|Uwaga!|" & _
        "|Zmieniono wielokrotność receptury|" & _
        "|z: " & Format(NumericUpDown_Wielokrotnosc.Value, "#######0.0000") & " na: " & Format(_mlrecmin, "#######0.0000"))
    End If

    NumericUpDown_Wielokrotnosc.Value = _mlrecmin
    ' The additional multiplier is reset; when this changes its value, its handler reruns the
    ' multiplier handler.
    NumericUpDown_Wielokrotnosc_DOD.Value = 0

End Sub


    Private Sub DGV_Dostawy_RowsAdded(sender As System.Object, e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DGV_Dostawy.RowsAdded

        Dim SelectedKOD = DGV_Dostawy.Rows(e.RowIndex).Cells("DGV_Dostawy_KOD").Value

        ' _Wartosci_Cech holds "^"-separated entries of the form query#code.
        For Each dane As String In _Wartosci_Cech.Split(CChar("^"))

            ' Codes compare ignoring case and surrounding spaces; the first match wins.
            If dane.Split(CChar("#"))(1).Trim.ToUpper = SelectedKOD.ToString.Trim.ToUpper Then

                ' Runs the entry's query and takes the first column of its first row.
                DGV_Dostawy.Rows(e.RowIndex).Cells("DGV_Dostawy_Wartosc").Value = _
                Tabela_WykonajPolecenie_ExecuteReader(dane.Split(CChar("#"))(0), False).rows(0).item(0)

                Exit Sub

            End If

        Next


    End Sub


    Private Sub NumericUpDown_Wielokrotnosc_DOD_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericUpDown_Wielokrotnosc_DOD.ValueChanged

        NumericUpDown_Wielokrotnosc_ValueChanged(sender, e)

    End Sub


    Private Sub DGV_UZ_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV_UZ.CellContentClick

    End Sub


    Private Sub DGV_Cechy_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV_Cechy.CellContentClick

    End Sub


#End Region


End Class
