' Loads return documents into the DGV_UZ grid and keeps per-row working data for their raw
' materials. Wczytaj_Dane builds a SQL condition from the mode radio buttons, the registry filter,
' the search box and an optional document id parameter. For each returned item it loads the
' default recipe's components and delivery attributes into the row's Tag. DGV_Surowce_CellEndEdit
' later checks edited manual quantity and price cells, recomputes the value and writes the numbers
' back into the DataRows kept in Tag(0) of the selected DGV_UZ row. So a load must run, and a
' DGV_UZ row must be selected, before a DGV_Surowce cell is edited.
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.Module_Komunikat
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne


Partial Public Class Form1
  Inherits JK_Bibliotekax_4.Form_Pusta

#Region "Wypełnianie gridków danymi"
  ''' <summary>
  ''' Rebuilds DGV_UZ completely and does nothing while _load is True; every failure inside is
  ''' caught and shown as a message.
  ''' </summary>
  Private Sub Wczytaj_Dane()
    If _load = True Then Exit Sub
    Try
      ' Cleared only at the successful end, so after an exception Wczytywanie_Danych stays True
      ' and the progress bar stays visible.
      Wczytywanie_Danych = True
      TextBox_Surowce_Filtruj.Text = ""
      Lista_Zaznaczonych = New ArrayList


      Dim Status As String = TSL_Status.Text
      Refresh()
      TS_ProgressBar.Visible = True


      Dim Warunek_UZ As String
      ' Base condition: product items with Twr_Produkt = 1 on documents of type 308 whose
      ' TrN_Bufor is 0.
      Warunek_UZ = " (CDN.Towary.Twr_Produkt = 1) AND (CDN.TraNag.TrN_TypDokumentu = 308) AND (CDN.TraNag.TrN_Bufor = 0)"
      ' For non-null TrN_ZwroconoCalaIlosc the two modes are exact complements, so each element
      ' appears in one mode: normal needs at most 2 and no JK_OPT_Produkcja_RO row for its
      ' document/element pair; the other needs more than 2 or such a row.
      If RadioButton_normalne.Checked = True Then
        Warunek_UZ += " and (TrN_ZwroconoCalaIlosc <= 2) and not exists(select * from JK_OPT_Produkcja_RO where JK_OPT_Produkcja_RO_TrnID = Trn_trnID and JK_OPT_Produkcja_RO_TreID = Tre_treID ) "
      Else
        Warunek_UZ += " and ( (TrN_ZwroconoCalaIlosc > 2) or  exists(select * from JK_OPT_Produkcja_RO where JK_OPT_Produkcja_RO_TrnID = Trn_trnID and JK_OPT_Produkcja_RO_TreID = Tre_treID ) ) "
      End If


      ' The registry text is appended as SQL in parentheses; a blank value adds nothing.
      If JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Dodatkowy filtr SQL dokumentów RO", False).Trim <> "" Then
        Warunek_UZ += " and (" + JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Dodatkowy filtr SQL dokumentów RO", False).Trim + ") "
      End If

      ' Matches the search text as a substring of number, code, EAN or name; doubling quotes keeps
      ' them inside the literal, e.g. O'Neil becomes O''Neil.
      If TextBox_UZ_Filtruj.Text.Trim <> "" Then
        Warunek_UZ += " and (Trn_NumerPelny like '%" + TextBox_UZ_Filtruj.Text.Trim.Replace("'", "''") + "%' or Twr_Kod like '%" + TextBox_UZ_Filtruj.Text.Trim.Replace("'", "''") + "%' or Twr_EAN like '%" + TextBox_UZ_Filtruj.Text.Trim.Replace("'", "''") + "%' or  Twr_Nazwa like '%" + TextBox_UZ_Filtruj.Text.Trim.Replace("'", "''") + "%' ) "
      End If
      If _czy_sa_param Then
        ' Parameters must hold an integer after trimming; other text throws and ends the load
        ' through the Catch.
        Dim Parametr_TrnID As Long = Long.Parse(Parameters.Trim, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture)
        Warunek_UZ = "(" & Warunek_UZ & ") and (Trn_trnID = " & Parametr_TrnID.ToString(Globalization.CultureInfo.InvariantCulture) & ")"
      End If


      ' HAVING COUNT = 1 keeps only groups with exactly one element row; code and EAN come back
      ' bracketed with a trailing space, ready for display, and rows are sorted by document
      ' number.
      Dim Dane_UZ As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select("Tre_TreID, Trn_TrnID, CDN.TraElem.TrE_IloscJM, CDN.TraNag.TrN_NumerPelny, Twr_TwrId, '[' + Twr_Kod + '] ' as kod, '[' + Twr_EAN + '] ' as EAN, Twr_Nazwa as Nazwa", "CDN.TraElem INNER JOIN CDN.TraNag ON CDN.TraElem.TrE_TrNId = CDN.TraNag.TrN_TrNID INNER JOIN CDN.Towary ON CDN.TraElem.TrE_TwrId = CDN.Towary.Twr_TwrId", Warunek_UZ + " GROUP BY Tre_TreID, Trn_TrnID, TrN_NumerPelny, Twr_TwrId, Twr_Kod, Twr_EAN, Twr_Nazwa,TrE_IloscJM HAVING (COUNT(CDN.TraElem.TrE_TrEID) = 1)", "CDN.TraNag.TrN_NumerPelny", False, 0)
      ' A flag is True only when the registry value, trimmed and uppercased, equals TAK.
      Dim Pokaz_KOD As Boolean = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Pokaż KOD <Tak/Nie>", False).Trim.ToUpper = "TAK"
      Dim Pokaz_EAN As Boolean = JK_Bibliotekax_4.JK_Rejestry.Rejestr_Odczytaj("Pokaż EAN <Tak/Nie>", False).Trim.ToUpper = "TAK"


      If RadioButton_UZ_BrakProduktuNaDzien.Checked = True Then
        ' Shortages are read per component's warehouse and item at the DTP_StanNa date; the other
        ' branch adds a constant 0.00 so a Braki column always exists. Starting again from
        ' Select_Surowce_Wyroby0 stops columns piling up over repeated loads.
        Select_Surowce_Wyroby = Select_Surowce_Wyroby0 + ", (SELECT TwI_Braki FROM dbo.JK_Dostepne_MAG_TWR('" + Format(DTP_StanNa.Value, "yyyy-MM-dd") + "', CDN.ProdSkladniki.PdS_MagId, CDN.ProdSkladniki.PdS_TwrId) AS JK_Dostepne_MAG_TWR_1) AS Braki"
      Else
        Select_Surowce_Wyroby = Select_Surowce_Wyroby0 + ", 0.00 AS Braki"
      End If

      ' cena = unit price × PrzelicznikL / PrzelicznikM and Wartosc = that × quantity; e.g.
      ' quantity 3, price 10, L 1, M 2 gives cena 5 and Wartosc 15.
      Select_Surowce_Wyroby += " , (CDN.ProdSkladniki.PdS_IloscJM * CDN.TwrCeny.TwC_Wartosc * CDN.ProdSkladniki.PdS_JMPrzelicznikL / CDN.ProdSkladniki.PdS_JMPrzelicznikM) as Wartosc, CDN.TwrCeny.TwC_Wartosc * CDN.ProdSkladniki.PdS_JMPrzelicznikL / CDN.ProdSkladniki.PdS_JMPrzelicznikM as cena "

      DGV_UZ.Rows.Clear()

      Dim Row_Index As Integer

      For Each row As DataRow In Dane_UZ.Rows
        ' Adds one row and returns its index, used for every cell below.
        Row_Index = DGV_UZ.Rows.Add(1)

        DGV_UZ.Rows(Row_Index).Cells("DGV_UZ_TwrID").Value = row("Twr_TwrId")
        DGV_UZ.Rows(Row_Index).Cells("DGV_UZ_TrnID").Value = row("Trn_TrnId")
        DGV_UZ.Rows(Row_Index).Cells("DGV_UZ_TreID").Value = row("Tre_TreId")
        DGV_UZ.Rows(Row_Index).Cells("DGV_UZ_NumerPelny").Value = row("Trn_NumerPelny")
        ' Shows optional code and EAN on the first line and the name on the second, e.g. "[A1]
        ' [590] " then the name; a blank name is replaced by the code when codes are shown.
        DGV_UZ.Rows(Row_Index).Cells("DGV_UZ_Nazwa").Value = IIf(Pokaz_KOD, row("Kod"), "") & IIf(Pokaz_EAN, row("EAN"), "") & vbCrLf & IIf(row("Nazwa").ToString.Trim = "" And Pokaz_KOD, row("KOD"), row("Nazwa"))

        'wypełnienie dodatkowymi warunkami
        'w nagłówku zakładamy, że występuje tylko 1 pozycja na zwrot


        Dim Dane_Receptura_all As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select("PdR_PdRId, PdR_TwrId, '[' + PdR_Kod +'] '+ PdR_Nazwa as Nazwa, PdR_Domyslna, PdR_Kod", "CDN.ProdReceptury", "PdR_TwrId = " & row("Twr_TwrId"), "PdR_TwrId, PdR_Kod", False, 0)
        ' Names of all the product's recipes, kept in Tag(5) for later choice.
        Dim lista_receptur As New ArrayList

        For Each row_Rec As DataRow In Dane_Receptura_all.Rows
          lista_receptur.Add(row_Rec("Nazwa"))
        Next
        ' Only recipes flagged PdR_Domyslna = 1 get their components loaded.
        Dim Dane_Receptura_Select As DataRow() = Dane_Receptura_all.Select("PdR_Domyslna = 1")
        Dim Wybrana_Receptura As Boolean = True
        Dim _dane_surowce As DataTable = Nothing
        ' With no default recipe Dane stays an empty table, so the product gets no components.
        Dim Dane As DataTable = New DataTable
        ' Each pass replaces Dane, so with several default recipes it holds the last one's
        ' components.
        For Each row_Rec As DataRow In Dane_Receptura_Select

          ' Prices come only from price number 1 (TwC_TwCNumer = 1).
          Dane = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select(Select_Surowce_Wyroby, From_Surowce, "(CDN.ProdSkladniki.PdS_PdRId = " & row_Rec("PdR_PdRId") & ") AND (CDN.TwrCeny.TwC_TwCNumer = 1)", "", False, 0)
          ' Numbers components 1..n in query order; CellEndEdit finds the edited component by this
          ' _ROW_ID_. AcceptChanges leaves the row unchanged in state.
          Dim _ROW_ID_ As Integer = 0
          For Each row_surowiec As DataRow In Dane.Rows
            _ROW_ID_ += 1
            row_surowiec("_ROW_ID_") = _ROW_ID_
            row_surowiec.AcceptChanges()
          Next

        Next

        Dim row_gr As DataGridViewRow = DGV_UZ.Rows(Row_Index)

        ' Distinct attributes the product marks as mandatory for delivery, sorted by attribute
        ' code.
        Dim Dodatkowe_Atrybuty As DataTable = JK_Bibliotekax_4.Module_JK_Tabele.Tabela_Select("DISTINCT DeA_DeAId, DeA_Kod, TwA_WartoscTxt", "CDN.Towary INNER JOIN CDN.TwrAtrybuty ON CDN.Towary.Twr_TwrId = CDN.TwrAtrybuty.TwA_TwrId INNER JOIN CDN.DefAtrybuty ON CDN.TwrAtrybuty.TwA_DeAId = CDN.DefAtrybuty.DeA_DeAId", "(TwA_CzyObowiazkowyDostawy = 1) AND (Twr_TwrId = " & row("Twr_TwrId") & ")", "DeA_Kod", False, 0)
        Dim Dane_DGV_Surowce As New ArrayList
        ' Tag layout by index: 0 component rows of the default recipe, 1 always Nothing here, 2
        ' product quantity divided by the first component's IloscSurowca (rounded to 4 places;
        ' e.g. 50 / 20 = 2.5), 3 an empty list for the materials grid, 4 mandatory delivery
        ' attributes, 5 recipe names, 6 default recipe name, 7 product quantity, 8 zero. A recipe
        ' with no components, or no default recipe, gives multiplier 1, and no default recipe an
        ' empty recipe name.
        row_gr.Tag = {Dane.Select(), Nothing, If(Dane.Rows.Count > 0, Math.Round(row("TrE_IloscJM") / Dane.Rows(0)("IloscSurowca"), 4), 1), Dane_DGV_Surowce, Dodatkowe_Atrybuty, lista_receptur, If(Dane_Receptura_Select.Length > 0, Dane_Receptura_Select(0)("Nazwa"), ""), row("TrE_IloscJM"), 0}

        '                               0                           1                         2                                       3                           4                               5                                               6                           7              8
      Next
      If RadioButton_UZ_BrakSurowca.Checked Then
        JK_Bibliotekax_4.Module_JK_Funkcje.oo()
      End If
      ' Clears recipe choices, selection and the add button so nothing refers to a row from the
      ' previous load.
      ComboBox_Receptura.Items.Clear()
      DGV_UZ.ClearSelection()
      Button_Dodaj_Surowiec.Enabled = False
      TS_ProgressBar.Visible = False
      Wczytywanie_Danych = False

    Catch ex As Exception
      ' Shows the exception text in a message box with an OK button.
      JK_Komunikat(_Tlo.Zielone, _Ikona.Bledzik, "", "Błąd: " + ex.Message, "", _Button_Ikona.OK, "", _Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", _Button_Ikona.Brak)
    End Try

  End Sub
#End Region


  ''' <summary>
  ''' Hides all content while the user drags the form edge, so it is not laid out and painted at
  ''' every step.
  ''' </summary>
  Private Sub Form1_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin

    Panel_ALL.Visible = False

  End Sub

  ''' <summary>
  ''' Shows the content again once, at the final size.
  ''' </summary>
  Private Sub Form1_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd

    Panel_ALL.Visible = True

  End Sub


  ''' <summary>
  ''' Checks an edited manual quantity or price and recomputes the value; SelectedRows(0) lies
  ''' outside the Try blocks, so a missing DGV_UZ selection throws.
  ''' </summary>
  Private Sub DGV_Surowce_CellEndEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV_Surowce.CellEndEdit

    Dim row_gr As DataGridViewRow = DGV_Surowce.Rows(e.RowIndex)
    Dim Select_Dane() As DataRow = DGV_UZ.SelectedRows(0).Tag(0)

    Try
      ' Dots become commas and spaces are removed before implicit numeric conversion, e.g. "1
      ' 234.5" becomes "1234,5"; negatives become red 0, zero white 0, positives a Double.
      ' Unparsable text lands in the Catch below.
      If e.ColumnIndex = row_gr.Cells("DGV_Surowce_IloscZreki").ColumnIndex Then
        If row_gr.Cells("DGV_Surowce_IloscZreki").Value.ToString.Replace(".", ",").Replace(" ", "") < 0 Then
          row_gr.Cells("DGV_Surowce_IloscZreki").Value = 0
          row_gr.Cells("DGV_Surowce_IloscZreki").Style.BackColor = Color.Red
          row_gr.Cells("DGV_Surowce_IloscZreki").Style.SelectionBackColor = Color.Red
        Else
          If row_gr.Cells("DGV_Surowce_IloscZreki").Value.ToString.Replace(".", ",").Replace(" ", "") = 0 Then
            row_gr.Cells("DGV_Surowce_IloscZreki").Value = 0
            row_gr.Cells("DGV_Surowce_IloscZreki").Style.BackColor = Color.White
            row_gr.Cells("DGV_Surowce_IloscZreki").Style.SelectionBackColor = Color.White
          Else
            row_gr.Cells("DGV_Surowce_IloscZreki").Value = CDbl(row_gr.Cells("DGV_Surowce_IloscZreki").Value.ToString.Replace(".", ",").Replace(" ", ""))
            row_gr.Cells("DGV_Surowce_IloscZreki").Style.BackColor = Color.White
            row_gr.Cells("DGV_Surowce_IloscZreki").Style.SelectionBackColor = Color.White
          End If
        End If
      End If
    Catch ex As Exception
      ' After a failed check the cell becomes a red 0 and the value is recomputed from catalog
      ' price and quantity.
      row_gr.Cells("DGV_Surowce_IloscZreki").Value = 0
      row_gr.Cells("DGV_Surowce_IloscZreki").Style.BackColor = Color.Red
      row_gr.Cells("DGV_Surowce_IloscZreki").Style.SelectionBackColor = Color.Red
      row_gr.Cells("DGV_Surowce_Wartosc").Value = Math.Round(row_gr.Cells("DGV_Surowce_Cena").Value * row_gr.Cells("DGV_Surowce_Ilosc").Value, 2, MidpointRounding.AwayFromZero)
    End Try
    Try
      ' Same checks and colours as for the manual quantity, applied to the manual price.
      If e.ColumnIndex = row_gr.Cells("DGV_Surowce_CenaZreki").ColumnIndex Then
        If row_gr.Cells("DGV_Surowce_CenaZreki").Value.ToString.Replace(".", ",").Replace(" ", "") < 0 Then
          row_gr.Cells("DGV_Surowce_CenaZreki").Value = 0
          row_gr.Cells("DGV_Surowce_CenaZreki").Style.BackColor = Color.Red
          row_gr.Cells("DGV_Surowce_CenaZreki").Style.SelectionBackColor = Color.Red
        Else
          If row_gr.Cells("DGV_Surowce_CenaZreki").Value.ToString.Replace(".", ",").Replace(" ", "") = 0 Then
            row_gr.Cells("DGV_Surowce_CenaZreki").Value = 0
            row_gr.Cells("DGV_Surowce_CenaZreki").Style.BackColor = Color.White
            row_gr.Cells("DGV_Surowce_CenaZreki").Style.SelectionBackColor = Color.White
          Else
            row_gr.Cells("DGV_Surowce_CenaZreki").Value = CDbl(row_gr.Cells("DGV_Surowce_CenaZreki").Value.ToString.Replace(".", ",").Replace(" ", ""))
            row_gr.Cells("DGV_Surowce_CenaZreki").Style.BackColor = Color.White
            row_gr.Cells("DGV_Surowce_CenaZreki").Style.SelectionBackColor = Color.White
          End If
        End If
      End If
    Catch ex As Exception
      row_gr.Cells("DGV_Surowce_CenaZreki").Value = 0
      row_gr.Cells("DGV_Surowce_CenaZreki").Style.BackColor = Color.Red
      row_gr.Cells("DGV_Surowce_CenaZreki").Style.SelectionBackColor = Color.Red
      row_gr.Cells("DGV_Surowce_Wartosc").Value = Math.Round(row_gr.Cells("DGV_Surowce_Cena").Value * row_gr.Cells("DGV_Surowce_Ilosc").Value, 2, MidpointRounding.AwayFromZero)
    End Try


    ' A positive manual price or quantity overrides the catalog one; e.g. CenaZreki 0, Cena 2.5,
    ' IloscZreki 0, Ilosc 3 gives 7.50, rounded to 2 places away from zero.
    row_gr.Cells("DGV_Surowce_Wartosc").Value = Math.Round(IIf(row_gr.Cells("DGV_Surowce_CenaZreki").Value > 0, row_gr.Cells("DGV_Surowce_CenaZreki").Value, row_gr.Cells("DGV_Surowce_Cena").Value) * IIf(row_gr.Cells("DGV_Surowce_IloscZreki").Value > 0, row_gr.Cells("DGV_Surowce_IloscZreki").Value, row_gr.Cells("DGV_Surowce_Ilosc").Value), 2, MidpointRounding.AwayFromZero)

    For Each row As DataRow In Select_Dane
      ' Only the edited row, found by its _ROW_ID_, is updated, so a raw material listed twice
      ' keeps each row's own values.
      If row("_ROW_ID_") = row_gr.Cells("DGV_Surowce_ROWid").Value Then
        ' Both manual cells are converted again the same way and stored in the Tag's DataRow,
        ' which is then accepted.
        row("IloscZreki") = CDbl(row_gr.Cells("DGV_Surowce_IloscZreki").Value.ToString.Replace(".", ",").Replace(" ", ""))
        row("CenaZreki") = CDbl(row_gr.Cells("DGV_Surowce_CenaZreki").Value.ToString.Replace(".", ",").Replace(" ", ""))
        row.AcceptChanges()
        Exit For
      End If
    Next

  End Sub

End Class
