' Edits in two grids are written back into data kept in the Tag of the row selected in DGV_UZ:
' slot 3 holds a list of quantities to take, slot 4 a DataTable of delivery values. Quantity edits
' in DGV_Cechy are first normalised and limited by the row's own Ilość and by the selected
' DGV_Surowce row. Delivery edits in DGV_Dostawy are copied into the table, and every delivery
' cell is then recoloured. Both handlers need a row selected in DGV_UZ, and quantity edits also
' need one in DGV_Surowce.
Imports JK_Bibliotekax_4

Partial Public Class Form1
    Inherits JK_Bibliotekax_4.Form_Pusta

    Private Sub DGV_Cechy_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV_Cechy.CellEndEdit
        If DGV_Cechy.Columns(e.ColumnIndex).Name = "DGV_Cechy_IloscDoPobrania" Then
            ' An empty cell becomes 0, and a dot is replaced with a comma before CDbl converts the
            ' text.
            DGV_Cechy.Rows(e.RowIndex).Cells("DGV_Cechy_IloscDoPobrania").Value = CDbl(JK_Nothing(DGV_Cechy.Rows(e.RowIndex).Cells("DGV_Cechy_IloscDoPobrania").Value, 0).ToString().Replace(".", ","))
            If DGV_Cechy.Rows(e.RowIndex).Cells("DGV_Cechy_IloscDoPobrania").Value.ToString.Trim = "" Then DGV_Cechy.Rows(e.RowIndex).Cells("DGV_Cechy_IloscDoPobrania").Value = 0
            If DGV_Cechy.Rows(e.RowIndex).Cells("DGV_Cechy_IloscDoPobrania").Value < 0 Then
                DGV_Cechy.Rows(e.RowIndex).Cells("DGV_Cechy_IloscDoPobrania").Value = 0
                ' The 0 then goes to the list in Tag(3) below, as a typed 0 does.
            End If
            ' The amount is capped at the row's Ilość, so typing 12 where Ilość is 10 stores 10.
            If DGV_Cechy.Rows(e.RowIndex).Cells("DGV_Cechy_IloscDoPobrania").Value > DGV_Cechy.Rows(e.RowIndex).Cells("Ilość").Value Then DGV_Cechy.Rows(e.RowIndex).Cells("DGV_Cechy_IloscDoPobrania").Value = DGV_Cechy.Rows(e.RowIndex).Cells("Ilość").Value
            Dim suma_pobrana As Double = 0
            For Each dgvr As DataGridViewRow In DGV_Cechy.Rows
                suma_pobrana += dgvr.Cells("DGV_Cechy_IloscDoPobrania").Value
            Next
            ' The sum includes the just-capped cell. With 10 here, other rows summing 5,
            ' IloscZreki 8 and Ilosc 12, the limit is 12 and 15 exceeds it, so the edit is reset
            ' to 0.
            If suma_pobrana > JK_MAX(DGV_Surowce.SelectedRows(0).Cells("DGV_Surowce_IloscZreki").Value, DGV_Surowce.SelectedRows(0).Cells("DGV_Surowce_Ilosc").Value) Then DGV_Cechy.Rows(e.RowIndex).Cells("DGV_Cechy_IloscDoPobrania").Value = 0

            ' Each list entry is an array of cell 6's value, the quantity, and the DGV_Surowce id.
            ' Entries are matched on element 0.
            Dim lista_cechy As ArrayList = DGV_UZ.SelectedRows(0).Tag(3)
            If DGV_Cechy.Rows(e.RowIndex).Cells("DGV_Cechy_IloscDoPobrania").Value > 0 Then
                If lista_cechy.Count = 0 Then
                    lista_cechy.Add({DGV_Cechy.Rows(e.RowIndex).Cells(6).Value, CDbl(DGV_Cechy.Rows(e.RowIndex).Cells("DGV_Cechy_IloscDoPobrania").Value.ToString.Replace(".", ",")), DGV_Surowce.SelectedRows(0).Cells("DGV_Surowce_id").Value})
                Else
                    Dim dodano_na_liscie As Boolean = False
                    For Each cecha As Object In lista_cechy
                        If cecha(0) = DGV_Cechy.Rows(e.RowIndex).Cells(6).Value Then
                            cecha(1) = CDbl(DGV_Cechy.Rows(e.RowIndex).Cells("DGV_Cechy_IloscDoPobrania").Value.ToString.Replace(".", ","))
                            dodano_na_liscie = True
                        End If
                    Next
                    If dodano_na_liscie = False Then lista_cechy.Add({DGV_Cechy.Rows(e.RowIndex).Cells(6).Value, CDbl(DGV_Cechy.Rows(e.RowIndex).Cells("DGV_Cechy_IloscDoPobrania").Value.ToString.Replace(".", ",")), DGV_Surowce.SelectedRows(0).Cells("DGV_Surowce_id").Value})
                End If

            Else
                ' Entries are never removed: a zero or reset quantity only sets the matching
                ' entry's quantity to 0.
                For Each cecha As Object In lista_cechy
                    If cecha(0) = DGV_Cechy.Rows(e.RowIndex).Cells(6).Value Then
                        cecha(1) = 0
                    End If
                Next

            End If
            DGV_UZ.SelectedRows(0).Tag(3) = lista_cechy
        End If


    End Sub

    Private Sub DGV_Dostawy_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV_Dostawy.CellEndEdit

        'Porównujemy stan DataTable z komórkami DGV, pobieramy i ustawiamy stan komórek DGV do DataTable
        Dim t_dostawy As DataTable = DGV_UZ.SelectedRows(0).Tag(4)
        For Each r As DataRow In t_dostawy.Rows
            ' Rows are matched by delivery id, and every matching row gets the new value.
            If r("DeA_DeAId") = DGV_Dostawy.Rows(e.RowIndex).Cells("DGV_Dostawy_ID").Value Then
                r("TwA_WartoscTxt") = DGV_Dostawy.Rows(e.RowIndex).Cells("DGV_Dostawy_Wartosc").Value
                ' AcceptChanges keeps the copied value from leaving the row marked as modified.
                r.AcceptChanges()
            End If
        Next
        DGV_UZ.SelectedRows(0).Tag(4) = t_dostawy


        'Kolorowanie komórek DGV, na czerwono jeśli komórka jest pusta
        For Each r As DataGridViewRow In DGV_Dostawy.Rows
            If r.Cells("DGV_Dostawy_Wartosc").Value.ToString.Trim = "" Then
                r.Cells("DGV_Dostawy_Wartosc").Style.BackColor = Color.Red
                r.Cells("DGV_Dostawy_Wartosc").Style.SelectionBackColor = Color.Red
            Else
                r.Cells("DGV_Dostawy_Wartosc").Style.BackColor = Color.White
                r.Cells("DGV_Dostawy_Wartosc").Style.SelectionBackColor = DGV_Dostawy.RowsDefaultCellStyle.SelectionBackColor
            End If
        Next
    End Sub
End Class
