' Edits the recipe of a production order on Form1, keeping each order's state in the Tag array of
' its DGV_UZ row: component rows in Tag(0) and Tag(1), the multiplier in Tag(2), saved batch
' allocations in Tag(3), the delivery source in Tag(4), the recipe name in Tag(6) and an added
' amount in Tag(8). Selecting an order pushes these into the numeric controls and grids, and
' changing the multiplier rewrites component quantities before DGV_Surowce is reloaded through
' Wczytaj_Dane_Surowce. Selecting a component queries its available delivery batches into
' DGV_Cechy and restores earlier allocations. Components can be added by hand through Form2 or
' removed, and each time the Tag(0) array is rebuilt. The flags _load,
' DGV_UZ_SelectionChanged_Begin and Czy_Wczytywanie_Surowcow stop handlers from doing work while a
' reload is in progress.
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.Module_Komunikat

Partial Public Class Form1
    Inherits JK_Bibliotekax_4.Form_Pusta

#Region "zmiany informacji"

#Region "Zmiana ceny"


    Private Sub RadioButton_CenaCennik_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_CenaCennik.CheckedChanged
    End Sub

    Private Sub RadioButton_CenaWazona_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_CenaWazona.CheckedChanged
    End Sub


    ''' <summary>
    ''' Handling DataError, even with an empty body, stops DataGridView from showing its default
    ''' error dialog for cell values it cannot format or parse.
    ''' </summary>
    Private Sub DGV_Surowce_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DGV_Surowce.DataError
    End Sub


    ''' <summary>
    ''' Sorting can reorder rows, so the value column is recomputed for every row after each sort.
    ''' </summary>
    Private Sub DGV_Surowce_Sorted(sender As Object, e As EventArgs) Handles DGV_Surowce.Sorted
        For Each Wiersz As DataGridViewRow In DGV_Surowce.Rows
            ' A hand-entered price or quantity wins over the recipe figure only when it is above
            ' zero. For example, Cena 1.25 and Ilosc 3 with both hand values at 0 give 3.75, but
            ' CenaZreki 2 gives 6.00; rounding is to two places, away from zero.
            Wiersz.Cells("DGV_Surowce_Wartosc").Value = Math.Round(IIf(Wiersz.Cells("DGV_Surowce_CenaZreki").Value > 0, Wiersz.Cells("DGV_Surowce_CenaZreki").Value, Wiersz.Cells("DGV_Surowce_Cena").Value) * IIf(Wiersz.Cells("DGV_Surowce_IloscZreki").Value > 0, Wiersz.Cells("DGV_Surowce_IloscZreki").Value, Wiersz.Cells("DGV_Surowce_Ilosc").Value), 2, MidpointRounding.AwayFromZero)
        Next
    End Sub


#End Region

    Private Sub DGV_UZ_SelectionChanged(sender As Object, e As EventArgs) Handles DGV_UZ.SelectionChanged
        If Wczytywanie_Danych Then Exit Sub

        ' Set for the whole handler so Wczytaj_Dane_Surowce_Partie returns at once instead of
        ' querying batches while the component grid is refilled.
        DGV_UZ_SelectionChanged_Begin = True
        If DGV_UZ.SelectedRows.Count > 0 Then
            ' _load makes NumericUpDown_Wielokrotnosc_ValueChanged return, so setting both
            ' controls does not trigger two recalculations; the handler is then called once
            ' explicitly with both values in place.
            _load = True
            ' The stored value has its dot turned into a comma before CDbl, so parsing relies on a
            ' culture that uses a comma as the decimal separator.
            NumericUpDown_Wielokrotnosc.Value = JK_Nothing(CDbl(DGV_UZ.SelectedRows(0).Tag(2).ToString.Replace(".", ",")), 1.0)
            NumericUpDown_Wielokrotnosc_DOD.Value = JK_Nothing(CDbl(DGV_UZ.SelectedRows(0).Tag(8).ToString.Replace(".", ",")), 0.0)
            _load = False
            NumericUpDown_Wielokrotnosc_ValueChanged(sender, e)
            DGV_Dostawy.DataSource = DGV_UZ.SelectedRows(0).Tag(4)
            Wczytaj_Dane_Surowce()

            ComboBox_Receptura.Text = DGV_UZ.SelectedRows(0).Tag(6)


        End If

        Button_Dodaj_Surowiec.Enabled = DGV_UZ.SelectedRows.Count > 0
        DGV_UZ_SelectionChanged_Begin = False
    End Sub


    Private Sub DGV_Surowce_SelectionChanged(sender As Object, e As EventArgs) Handles DGV_Surowce.SelectionChanged
        ' Removal needs exactly one selected row and at least two rows in the grid, so the last
        ' component of a recipe can never be removed.
        Button_Usun_Surowiec.Enabled = DGV_Surowce.SelectedRows.Count = 1 And DGV_Surowce.Rows.Count > 1

        ' While components are being loaded, the batch grid is cleared rather than queried for a
        ' row that may not be final.
        If Not Czy_Wczytywanie_Surowcow Then
            Wczytaj_Dane_Surowce_Partie()
        Else
            DGV_Cechy.DataSource = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Lists the delivery batches available for the selected component and its warehouse, relabels
    ''' batch-feature columns, and puts back quantities the user assigned earlier, which are kept in
    ''' Tag(3) of the selected order.
    ''' </summary>
    Private Sub Wczytaj_Dane_Surowce_Partie()

        If DGV_Surowce.SelectedRows.Count > 0 Then

            If DGV_UZ_SelectionChanged_Begin Then Exit Sub

            DGV_Cechy.Visible = False
            Label3.Text = "Wczytywanie dostępnych partii dostaw, proszę czekać ..."
            Panel5.Refresh()

            Dim Kolumny_Partii As String = "  cast(round(Tsd_Wartosc ,4) as numeric(18,4))  as Cena, tsd_numerpelny as [Numer dok.], " &
                          " tsd_numerobcy as [Numer obcy], " &
                          " tsd_dataope as [z dnia], tsd_iloscdostepna as [Ilość], " &
                          " *"
            ' The component id and warehouse id are spliced straight into the call to the
            ' table-valued function, with 0 as its third argument.
            Dim napis = "dbo.JK_Dostepne_Dostawy2(" & DGV_Surowce.SelectedRows(0).Cells("DGV_Surowce_id").Value & "," & DGV_Surowce.SelectedRows(0).Cells("DGV_Surowce_magazynid").Value & ", 0 )"
            DGV_Cechy.DataSource = Module_JK_Tabele.Tabela_Select(Kolumny_Partii, napis)
            ' The loop starts at 1, so column 0 keeps its settings and is not hidden or made
            ' read-only here.
            For i = 1 To DGV_Cechy.ColumnCount - 1
                Dim Naglowek As String = DGV_Cechy.Columns(i).DataPropertyName.Trim.ToUpper
                For a = 0 To DGV_Cechy.Rows.Count - 1
                    If (DGV_Cechy.Rows(a).Cells(i).Value & "").ToString.Trim <> "" Then
                        ' For a feature value column, the header takes the matching feature code
                        ' from the first row with a non-empty value; if every row is empty, the
                        ' header stays unchanged.
                        If InStr(Naglowek, "Tsd_Cecha".ToUpper) > 0 And InStr(Naglowek, "_Wartosc".ToUpper) > 0 Then
                            Naglowek = Naglowek.Replace("_Wartosc".ToUpper, "_Kod".ToUpper)
                            DGV_Cechy.Columns(i).HeaderText = DGV_Cechy.Rows(a).Cells(Naglowek).Value & ""
                            Exit For
                        End If
                    End If
                Next
                ' Columns whose header still holds a raw TSD_ name, and the ID column, are hidden;
                ' the aliased columns, renamed feature columns and Cena stay visible.
                DGV_Cechy.Columns(i).Visible = DGV_Cechy.Columns(i).Name = "Cena" Or ((InStr(DGV_Cechy.Columns(i).HeaderText.ToUpper, "TSD_") = 0) And DGV_Cechy.Columns(i).HeaderText.ToUpper <> "ID")
                If DGV_Cechy.Columns(i).Visible Then
                    If DGV_Cechy.Columns(i).HeaderText = "Ilość" Then
                        DGV_Cechy.Columns(i).HeaderCell.Style.Font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
                        DGV_Cechy.Columns(i).DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
                    End If
                    DGV_Cechy.Columns(i).ReadOnly = True
                    DGV_Cechy.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    DGV_Cechy.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                End If
            Next

            'Ustawienia wartosci ze wczesniejszymi
            Dim Tabela_Dostaw As ArrayList = DGV_UZ.SelectedRows(0).Tag(3)
            ' Each Tag(3) entry pairs a delivery id in Poz(0) with an assigned quantity in Poz(1);
            ' the first batch row with the same id gets that quantity.
            For Each Poz In Tabela_Dostaw
                For Each Row_Dostawa As DataGridViewRow In DGV_Cechy.Rows
                    Try
                        If Poz(0) = Row_Dostawa.Cells("Tsd_TrsIdDost").Value Then
                            Row_Dostawa.Cells("DGV_Cechy_IloscDoPobrania").Value = CDbl(Poz(1))
                            Exit For
                        End If
                    Catch ex As Exception
                        ' If the lookup by column name throws, the delivery id is read from column
                        ' index 6 instead.
                        If Poz(0) = Row_Dostawa.Cells(6).Value Then
                            Row_Dostawa.Cells("DGV_Cechy_IloscDoPobrania").Value = CDbl(Poz(1))
                            Exit For
                        End If
                    End Try
                Next
            Next

            If DGV_Cechy.Rows.Count > 0 Then
                DGV_Cechy.Visible = True
            End If
            ' This FIFO notice is set whether or not rows were found; the batch grid is made
            ' visible only when there is at least one row.
            Label3.Text = "Brak dostępnych partii, zostanie użyte FiFo."
            Panel5.Refresh()
        Else
            DGV_Cechy.DataSource = Nothing
        End If
        ' Clearing the selection leaves no batch row highlighted after the reload.
        DGV_Cechy.ClearSelection()
    End Sub
    Private Sub Button_Dodaj_Surowiec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Dodaj_Surowiec.Click
        'Dodajemy towar jeżeli tytuł jest z pozycji z ręki
        Dim A As New Form2()
        If A.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' CopyToDataTable throws on an empty DataRow array, so a recipe with no components
            ' starts from the empty column layout. This works on a copy, and the result is stored
            ' back into Tag(0) only at the end.
            Dim Nowa_Tabela As DataTable = If(CType(DGV_UZ.SelectedRows(0).Tag(0), DataRow()).Length > 0, CType(DGV_UZ.SelectedRows(0).Tag(0), DataRow()).CopyToDataTable(), Tabela_Select(" top(0) " & Select_Surowce_Wyroby, From_Surowce))
            Dim Tabela_Towary_Cena As DataTable
            ' The price row is found by product id and by the chosen unit, either as an extra unit
            ' from TwrJMZ or as the base unit; quotes in the unit are doubled before being
            ' inserted into the SQL.
            Tabela_Towary_Cena = Module_JK_Tabele.Tabela_Select("Twr_JM, TwC_Wartosc, TwC_Waluta, isnull(TwJZ_JMPrzelicznikL,1) as TwJZ_JMPrzelicznikL, isnull(TwJZ_JMPrzelicznikM,1) as TwJZ_JMPrzelicznikM", "CDN.Towary INNER JOIN CDN.TwrCeny ON CDN.Towary.Twr_TwrId = CDN.TwrCeny.TwC_TwrID AND CDN.Towary.Twr_TwCNumer = CDN.TwrCeny.TwC_TwCNumer LEFT OUTER JOIN CDN.TwrJMZ ON CDN.Towary.Twr_TwrId = CDN.TwrJMZ.TwJZ_TwrID", "(CDN.Towary.Twr_TwrId = " & A._TowarID & ") AND (CDN.TwrJMZ.TwJZ_JM = N'" & Replace(A._JM & "", "'", "''") & "' or CDN.Towary.Twr_JM = N'" & Replace(A._JM & "", "'", "''") & "')")
            ' If either lookup returns no row, the Rows(0) reads below throw.
            Dim Tabela_Towary_Magazyn As DataTable = Module_JK_Tabele.Tabela_Select("Mag_Magid", "cdn.Magazyny", "Mag_Symbol = '" & Replace(A._Magazyn & "", "'", "''") & "'")
            ' Rows.Add(1) puts 1 in the first column; the fields the recipe needs are set one by
            ' one below.
            Dim Nowy_rekord As DataRow = Nowa_Tabela.Rows.Add(1)

            Nowy_rekord("PdR_Kod") = A._TowarKod
            Nowy_rekord("PdR_JM") = A._JM
            Nowy_rekord("PdR_TwrId") = A._TowarID
            Nowy_rekord("IloscSurowca") = 0
            ' A hand-added component has no recipe quantity: IloscSurowca and the PdS quantities
            ' start at 0, and the amount from the dialog goes into IloscZreki.
            Nowy_rekord("Receptura") = "z ręki"
            Nowy_rekord("IloscZreki") = A._Ilosc
            Nowy_rekord("CenaZreki") = 0.0

            Nowy_rekord("PdS_TwrId") = A._TowarID
            Nowy_rekord("PdS_MagId") = Tabela_Towary_Magazyn.Rows(0).Item("Mag_Magid")
            Nowy_rekord("PdS_Ilosc") = 0
            Nowy_rekord("PdS_IloscJM0") = 0
            Nowy_rekord("PdS_Jm") = A._JM
            Nowy_rekord("PdS_IloscJM") = 0

            Nowy_rekord("Twr_Kod") = A._TowarKod
            Nowy_rekord("Twr_EAN") = A._TowarEan
            Nowy_rekord("Twr_Nazwa") = A._TowarNazwa
            Nowy_rekord("Twr_Typ") = A._TowarTyp
            Nowy_rekord("Mag_Symbol") = A._Magazyn
            Nowy_rekord("Twr_JM") = Tabela_Towary_Cena.Rows(0).Item("Twr_JM")
            Nowy_rekord("TwC_Wartosc") = 0.0
            Nowy_rekord("TwC_Waluta") = Tabela_Towary_Cena.Rows(0).Item("TwC_Waluta")
            Nowy_rekord("CenaSurowca") = Tabela_Towary_Cena.Rows(0).Item("TwC_Wartosc")
            Nowy_rekord("Braki") = 0.0
            Nowy_rekord("Wartosc") = 0.0
            ' When the chosen unit differs from the base unit, the price is scaled by
            ' TwJZ_JMPrzelicznikL divided by TwJZ_JMPrzelicznikM, which both default to 1 when
            ' missing. For example, price 10 with 5 and 2 gives 25; in the base unit, the price
            ' stays 10.
            Nowy_rekord("cena") = (Tabela_Towary_Cena.Rows(0).Item("TwC_Wartosc")) * (IIf(Tabela_Towary_Cena.Rows(0).Item("Twr_JM") <> A._JM, (Tabela_Towary_Cena.Rows(0).Item("TwJZ_JMPrzelicznikL")) / (Tabela_Towary_Cena.Rows(0).Item("TwJZ_JMPrzelicznikM")), 1))

            Nowa_Tabela.AcceptChanges()
            Dim Numer As Integer = 0
            ' Every row is renumbered 1 to n so _ROW_ID_ is unique, which the delete handler
            ' relies on when it filters by it.
            For Each Wiersz As DataRow In Nowa_Tabela.Rows
                Numer = Numer + 1
                Wiersz("_ROW_ID_") = Numer
                Wiersz.AcceptChanges()
            Next

            ' Select() with no filter returns all rows as the new DataRow array for the order.
            DGV_UZ.SelectedRows(0).Tag(0) = Nowa_Tabela.Select
            Wczytaj_Dane_Surowce()

        Else
            Module_JK_Funkcje.oo()
        End If


    End Sub

    Private Sub Button_Usun_Surowiec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Usun_Surowiec.Click

        If JK_Komunikat(_Tlo.MEDIUM, _Ikona.PYTANIE, "", "|" & "Czy potwierdzasz usunięcie pozycji z receptury?" & "||" & DGV_Surowce.SelectedRows(0).Cells("DGV_Surowce_Kod").Value & "|" & DGV_Surowce.SelectedRows(0).Cells("DGV_Surowce_Nazwa").Value, "Skasuj", _Button_Ikona.OK, "Nie kasuj", _Button_Ikona.OK, True, -1, Windows.Forms.DialogResult.OK, -1, "", _Button_Ikona.OK) = Windows.Forms.DialogResult.OK Then
            Dim Row As DataGridViewRow = DGV_Surowce.SelectedRows(0)
            ' CopyToDataTable throws on an empty array; Tag(0) is not empty here because the
            ' button needs at least two component rows to be enabled.
            Dim Nowa_Tabela As DataTable = CType(DGV_UZ.SelectedRows(0).Tag(0), DataRow()).CopyToDataTable()
            ' The component is removed by keeping every row whose _ROW_ID_ differs from the
            ' selected one.
            DGV_UZ.SelectedRows(0).Tag(0) = Nowa_Tabela.Select("_ROW_ID_ <> " & Row.Cells("DGV_Surowce_ROWid").Value)
            Wczytaj_Dane_Surowce()
        End If

    End Sub
    ''' <summary>
    ''' Only NumericUpDown_Wielokrotnosc is wired here; the added amount is read from its own
    ''' control each time, and the handler needs a selected order row.
    ''' </summary>
    Private Sub NumericUpDown_Wielokrotnosc_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_Wielokrotnosc.ValueChanged
        If _load Then Exit Sub
        DGV_UZ.SelectedRows(0).Tag(2) = NumericUpDown_Wielokrotnosc.Value
        DGV_UZ.SelectedRows(0).Tag(8) = NumericUpDown_Wielokrotnosc_DOD.Value
        For Each pp As System.Data.DataRow In CType(DGV_UZ.SelectedRows(0).Tag(0), DataRow())
            ' The quantity is the base quantity times the multiplier plus the added amount. For
            ' example, PDS_IloscJM0 2.5, multiplier 4 and added amount 1 give 11.
            pp.Item("PDS_IloscJM") = (pp.Item("PDS_IloscJM0") * NumericUpDown_Wielokrotnosc.Value) + NumericUpDown_Wielokrotnosc_DOD.Value
            pp.AcceptChanges()
        Next
        ' The grid is reloaded after the Tag(0) rows change; Tag(1) rows, when present, get the
        ' same formula afterwards.
        Wczytaj_Dane_Surowce()
        If Not IsNothing(DGV_UZ.SelectedRows(0).Tag(1)) Then
            For Each pp As System.Data.DataRow In CType(DGV_UZ.SelectedRows(0).Tag(1), DataRow())
                pp.Item("PDS_IloscJM") = (pp.Item("PDS_IloscJM0") * NumericUpDown_Wielokrotnosc.Value) + NumericUpDown_Wielokrotnosc_DOD.Value
                pp.AcceptChanges()
            Next
        End If
    End Sub



#End Region

End Class
