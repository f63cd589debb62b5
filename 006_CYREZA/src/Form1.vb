' Runs document generation against the database on a repeating timer from a tray-capable form, and
' keeps its settings in the registry through Rejestr_Odczytaj and Rejestr_Zapisz. The constructor
' declares the configurable parameters, connects, and ensures the SQL function dbo.CYREZA exists.
' Load then restores the interval and auto-run flag. Timer_Wykonaj does one generation pass per
' tick, while Timer_Czas_Do drives the countdown label from the shared __czas field. The _load
' flag must stay True until Load has pushed the saved values into the controls.
Imports JK_Bibliotekax_4.JK_Rejestry
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.JK_Module1
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Public Class Form1
    ''' <summary>
    ''' Seconds left until the next automatic run. Reset to Interval/1000 whenever the interval or
    ''' auto-run state changes, and after each run.
    ''' </summary>
    Public __czas As Long
    ''' <summary>
    ''' Starts True so that NumericUpDown1_ValueChanged ignores the value assigned during
    ''' construction and in Load, and does not write it back to the registry.
    ''' </summary>
    Public _load As Boolean = True
    Public demo As Boolean

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        JK_Status_Bar.Visible = True
        TSL_Status.Visible = True
        demo = JK_Bibliotekax_4.Module_JK_Licencja._Czy_Wersja_Demo
        ' Only "Tak" counts as true, in any case and ignoring surrounding spaces. For example "
        ' tak " gives True, while "Yes" or an empty string gives False.
        GenerujDokumenty._Pokazuj_Status = If(Rejestr_Odczytaj("Pokazuj okno statusu zawsze, nie tylko przy błędach <Tak/Nie>", False).Trim.ToUpper = "TAK", True, False)
        Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True, ""), True, ""), False)
        Me.Text = "Generuj RO do WZ [ver." & My.Application.Info.Version.ToString & "]" & IIf(demo, "  wersja demo", "")
        If Not Rejestr_Czy_jest("Interwal", False) Then
            Rejestr_Zapisz("Interwal", "60", False)
        End If

        ' The registry holds a string such as "60". VB converts it implicitly, so a non-numeric
        ' value would fail here.
        NumericUpDown1.Value = Rejestr_Odczytaj("Interwal", False)
        ' With 60 seconds stored, the interval becomes 60000 ms and __czas becomes 60.
        Timer_Wykonaj.Interval = CInt(NumericUpDown1.Value * 1000)
        __czas = Timer_Wykonaj.Interval / 1000
        If Not Rejestr_Czy_jest("Automatyczne generowanie", False) Then
            Rejestr_Zapisz("Automatyczne generowanie", "0", False)
        End If
        GenerujDokumenty._Podmien_Operatora = If(Rejestr_Odczytaj("Podmien operatora na ostatnio modyfikującego - Tak, pozostaw operatora ustawionego w nakładce - Nie", False).Trim.ToUpper = "TAK", True, False)
        CheckBox_SprawdzajAutomatycznie.Checked = IIf(Rejestr_Odczytaj("Automatyczne generowanie", False) = 1, True, False)
        ' Cleared before the timers start, so interval edits made by the user from now on are
        ' saved.
        _load = False
        Timer_Wykonaj.Enabled = IIf(Rejestr_Odczytaj("Automatyczne generowanie", False) = 1, True, False)
        Timer_Czas_Do.Enabled = IIf(Rejestr_Odczytaj("Automatyczne generowanie", False) = 1, True, False)
        Label_kolejne.Text = ""
    End Sub

    Public Sub New()
        ' To jest wywoływane przez projektanta.
        _load = True
        InitializeComponent()

        ' Dodaj kod inicjowania po wywołaniu InitializeComponent().
        DGV_Par_Dodatkowe = New ArrayList
        ' Each entry pairs a setting name with its default value. The names in the last two
        ' entries match the registry keys read in Form1_Load.
        DGV_Par_Dodatkowe.Add(New String() {"Dokumenty od dnia (yyyy-mm-dd)", "2019-01-01"})
        DGV_Par_Dodatkowe.Add(New String() {"Dodatkowy filtr SQL dokumentów", "TrN_NumerPelny like 'RO/%'"})
        ' Comma-separated lists like this match the form that dbo.CYREZA splits on ','.
        DGV_Par_Dodatkowe.Add(New String() {"Atrybut dokumentu (ID, ID2, ID3, ...)", "92,999"})
        DGV_Par_Dodatkowe.Add(New String() {"Wartość atrybutu dokumentu (Gotówka,PayU,...)", "Gotówka,PayU"})
        DGV_Par_Dodatkowe.Add(New String() {"Wartość nazwa płatności dokumentu (Gotówka,PayU,...)", "Gotówka,PayU"})
        ' This value is passed as @Bufor to dbo.CYREZA.
        DGV_Par_Dodatkowe.Add(New String() {"Przekształcaj dokumenty (Bufor): -1 Tak oraz NIE; 1 Tak; 0 NIE <-1/1/0>", "-1"})
        DGV_Par_Dodatkowe.Add(New String() {"Podmien operatora na ostatnio modyfikującego - Tak, pozostaw operatora ustawionego w nakładce - Nie", "Nie"})
        DGV_Par_Dodatkowe.Add(New String() {"Pokazuj okno statusu zawsze, nie tylko przy błędach <Tak/Nie>", "Nie"})
        DGV_Par_Dodatkowe.Add(New String() {"Wymagane moduły Optimy <KB;KB+;HA;HA+;KP;KH;KH+>", "KB;HA"})
        _Wspolpraca_Z_Optima = True
        _Sprawdzac_Wersje = False
        TSMI_AutoStart.Visible = True
        _Bledy_Do_Komunikatu = False
        _Bledy_Do_Logu = True
        _Bledy_Do_Statusu = True
        Ustal_Connection(Me, True)
        ' When the form's Tag is False after Ustal_Connection, End stops the whole process before
        ' Sprawdz_Funkcje touches the database.
        If Me.Tag = False Then
            End
        End If
        Sprawdz_Funkcje()
    End Sub
    ''' <summary>
    ''' Checks sys.objects for dbo.CYREZA and, if it is absent, runs a CREATE FUNCTION that walks
    ''' the matching documents with a cursor and returns one (TrnID, MagID) row per qualifying
    ''' warehouse.
    ''' </summary>
    Private Sub Sprawdz_Funkcje()
        ' The function is created only when missing. An existing dbo.CYREZA is never replaced,
        ' so edits to this SQL take effect only after it is dropped.
        Dim sTabela = Tabela_Select("*", "sys.objects", "object_id = OBJECT_ID(N'[dbo].[CYREZA]') ", "", False, 0)
        If sTabela.Rows.Count = 0 Then
            Dim sql As String = ""
            sql += " create function dbo.CYREZA(@DataDok nvarchar(10), @AtrID nvarchar(100), @AtrFplName nvarchar(max), @TrnFplName nvarchar(max), @Bufor int) " & vbNewLine
            sql += " returns @Tab TABLE (TrnID int, MagID int) with encryption " & vbNewLine
            sql += " begin " & vbNewLine
            sql += " declare @trn_trnid int " & vbNewLine
            sql += " declare Cursor_Dokumenty cursor for " & vbNewLine
            sql += " " & vbTab & "Select  trn_trnid   " & vbNewLine
            sql += " " & vbTab & "FROM CDN.TraNag LEFT OUTER JOIN CDN.FormyPlatnosci ON CDN.TraNag.TrN_FPlId = CDN.FormyPlatnosci.FPl_FPlId LEFT OUTER JOIN CDN.DokAtrybuty ON CDN.TraNag.TrN_TrNID = CDN.DokAtrybuty.DAt_TrNId " & vbNewLine
            ' AND binds tighter than OR, so a document matches when both its attribute text and
            ' attribute id are in their lists, or when its payment-form name is in the payment
            ' list.
            sql += " " & vbTab & "where  ( (CDN.DokAtrybuty.DAt_WartoscTxt IN (select val from cdn.split( @AtrFplName,','))) AND (CDN.DokAtrybuty.DAt_DeAId in (select val from cdn.split( @AtrID,',')))  OR (CDN.FormyPlatnosci.FPl_Nazwa IN (select val from cdn.split( @TrnFplName,','))) ) AND " & vbNewLine
            sql += " " & vbTab & vbTab & "(CDN.TraNag.TrN_DataDok >= CONVERT(DATETIME, @DataDok , 102)) and  " & vbNewLine
            ' With @Bufor -1 the CASE returns trn_bufor itself, so any buffer value of 0 or more
            ' passes. With 1 only trn_bufor = 1 passes, and with 0 or any other value only
            ' trn_bufor = 0 passes.
            sql += " " & vbTab & vbTab & "TrN_TypDokumentu = 308 and  ( case @Bufor when -1 then trn_bufor when 1 then 1 else 0 end  = trn_bufor  ) and trn_bufor > -1 and TrN_ZwroconoCalaIlosc <= 2 " & vbNewLine
            sql += " " & vbTab & "order by trn_trnid  " & vbNewLine
            sql += " OPEN Cursor_Dokumenty " & vbNewLine
            sql += " " & vbTab & "FETCH NEXT FROM Cursor_Dokumenty INTO @trn_trnid " & vbNewLine
            sql += " " & vbTab & vbTab & "WHILE @@FETCH_STATUS = 0 " & vbNewLine
            sql += " " & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine
            sql += " " & vbTab & vbTab & vbTab & vbTab & "Insert into @Tab (TrnID, MagID)  " & vbNewLine
            sql += " " & vbTab & vbTab & vbTab & vbTab & "SELECT @trn_trnid, MagId " & vbNewLine
            sql += " " & vbTab & vbTab & vbTab & vbTab & "FROM (SELECT TOP (100) PERCENT IleJest,  " & vbNewLine
            ' CzyMozna is -1 when a lower-numbered type-308 document under the same buffer and
            ' return filters has an element with the same warehouse and item. This gives earlier
            ' documents priority for that stock.
            sql += " " & vbTab & vbTab & vbTab & vbTab & "CASE WHEN EXISTS (SELECT CDN.TraNag.TrN_TrNID FROM CDN.TraNag INNER JOIN CDN.TraElem AS TraElem_1 ON CDN.TraNag.TrN_TrNID = TraElem_1.TrE_TrNId WHERE (CDN.TraNag.TrN_TypDokumentu = 308)  " & vbNewLine
            sql += " " & vbTab & vbTab & vbTab & vbTab & "and TrN_ZwroconoCalaIlosc <= 2 " & vbNewLine
            sql += " " & vbTab & vbTab & vbTab & vbTab & "and ( case @Bufor when -1 then trn_bufor when 1 then 1 else 0 end  = trn_bufor  )  " & vbNewLine
            sql += " " & vbTab & vbTab & vbTab & vbTab & "and (CDN.TraNag.TrN_Bufor > - 1)  " & vbNewLine
            sql += " " & vbTab & vbTab & vbTab & vbTab & "AND (CDN.TraNag.TrN_TrNID < TrNId) AND (TraElem_1.TrE_MagId = MagId) AND (TraElem_1.TrE_TwrId = TwrID))  " & vbNewLine
            sql += "                 THEN - 1 ELSE 1 END AS CzyMozna, MagId, TwrID, TrNId " & vbNewLine
            sql += " " & vbTab & vbTab & vbTab & vbTab & "FROM ( " & vbNewLine
            ' IleJest is the Ilosc from dbo.JK_Dostepne_MAG_TWR for this warehouse and item at the
            ' current date, minus this element's quantity. For example, 10 available and 4 on the
            ' element gives 6.
            sql += " " & vbTab & vbTab & vbTab & vbTab & "SELECT   TrE_TrNId AS TrNId, TrE_MagId AS MagId, TrE_TwrId AS TwrID, (SELECT Ilosc - CDN.TraElem.TrE_Ilosc AS Expr1 FROM dbo.JK_Dostepne_MAG_TWR(GETDATE(), CDN.TraElem.TrE_MagId, CDN.TraElem.TrE_TwrId) AS JK_Dostepne_MAG_TWR_2) AS IleJest  " & vbNewLine
            sql += " " & vbTab & vbTab & vbTab & vbTab & "FROM CDN.TraElem  " & vbNewLine
            ' Keeps only elements whose quantity differs from the absolute sum of their linked
            ' TraSElem quantities with a non-zero TrS_TrEIdWydania. An element with quantity 5 and
            ' links summing to 5 drops out.
            sql += " " & vbTab & vbTab & vbTab & vbTab & "WHERE (TrE_TrNId = @trn_trnid) and ( isnull(( SELECT  ABS(ISNULL(sum(TrS_Ilosc),0)) FROM  CDN.TraSElem WHERE  TRS_TrEIdWydania <> 0  and TrS_TrEID = TrE_TrEID GROUP BY TrS_TrEID ),0) - TrE_Ilosc)<> 0 " & vbNewLine
            sql += " " & vbTab & vbTab & vbTab & vbTab & ") AS xx  " & vbNewLine
            ' A warehouse is returned only if every remaining element in it leaves positive stock
            ' and none is claimed by an earlier document. With 3 available and 4 on the element,
            ' IleJest is -1 and the warehouse is skipped. A NULL IleJest from an empty
            ' availability result also fails the MIN test.
            sql += " " & vbTab & vbTab & vbTab & vbTab & "GROUP BY IleJest, MagId, TwrID, TrNId ) AS x2 GROUP BY MagId HAVING (MIN(IleJest) > 0) AND (MIN(CzyMozna) > 0) " & vbNewLine
            sql += " " & vbTab & vbTab & vbTab & vbTab & "FETCH NEXT FROM Cursor_Dokumenty INTO @trn_trnid" & vbTab & vbTab & " " & vbNewLine
            sql += " " & vbTab & vbTab & vbTab & "END  " & vbNewLine
            sql += " CLOSE Cursor_Dokumenty; " & vbNewLine
            sql += " DEALLOCATE Cursor_Dokumenty " & vbNewLine
            sql += "  return  " & vbNewLine
            sql += " end " & vbNewLine
            Tabela_WykonajPolecenie(sql, False, 0)
        End If
    End Sub

    Private Sub Timer_Wykonaj_Tick(sender As Object, e As EventArgs) Handles Timer_Wykonaj.Tick
        ' Cleared before each pass, so the flag only reflects errors from this run.
        GenerujDokumenty.GenerujDokumenty_BLAD = False
        Dim Stary_Status As String = TSL_Status.Text
        Refresh()
        TSP1.Visible = True
        TS_Lewy.Refresh()
        ' Stops the timer while generating. Re-enabling it at the end starts a fresh full
        ' interval, measured from when the run finishes.
        Timer_Wykonaj.Enabled = False
        Label_kolejne.Visible = False
        If demo Then
            Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True, ""), True, ""), False)
            demo = JK_Czy_Demo()
            If demo Then
                TSP1.Visible = False
                TSL_Status.Text = Stary_Status
            End If
            JK_Kr(JK_Kr(Rejestr_Odczytaj("Parametry2", False), False, ""), False, "")
        End If
        TS_Lewy.Refresh()

        If Not demo Then
            GenerujDokumenty.Generuj_Dokumenty("LLL")
        End If

        ' Called on every tick, whether or not generation ran.
        JK_UploadFile_UzyciaAplikacji_Timer()

        ' A manual run through Button_Generuj_Teraz also leaves the timer off unless
        ' auto-generation is checked.
        Timer_Wykonaj.Enabled = CheckBox_SprawdzajAutomatycznie.Checked
        If CheckBox_SprawdzajAutomatycznie.Checked Then
            Label_kolejne.Visible = True
            __czas = Timer_Wykonaj.Interval / 1000
        End If
        TSP1.Visible = False
        TSL_Status.Text = Stary_Status
    End Sub


    Private Sub NumericUpDown1_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown1.ValueChanged
        If _load Then Exit Sub
        ' Interval changes take effect on the next timer start and are persisted immediately under
        ' "Interwal".
        Timer_Wykonaj.Interval = CInt(NumericUpDown1.Value * 1000)
        __czas = Timer_Wykonaj.Interval / 1000
        Rejestr_Zapisz("Interwal", NumericUpDown1.Value.ToString, False)
    End Sub

    Private Sub Timer_Czas_Do_Tick(sender As Object, e As EventArgs) Handles Timer_Czas_Do.Tick
        ' The label shows the current value first and only then decrements it. Nothing here stops
        ' it at zero; it is reset only by a run or a settings change.
        Label_kolejne.Text = "Kojejne generowanie za " & __czas & " sekund."
        __czas -= 1
        Label_kolejne.Refresh()
    End Sub

    Private Sub CheckBox_SprawdzajAutomatycznie_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_SprawdzajAutomatycznie.CheckedChanged
        Timer_Wykonaj.Enabled = CheckBox_SprawdzajAutomatycznie.Checked
        Timer_Czas_Do.Enabled = CheckBox_SprawdzajAutomatycznie.Checked
        Label_kolejne.Visible = CheckBox_SprawdzajAutomatycznie.Checked
        __czas = Timer_Wykonaj.Interval / 1000
        Label_kolejne.Text = "Kojejne generowanie za " & __czas & " sekund."
        TSL_Status.Text = "Status " & IIf(CheckBox_SprawdzajAutomatycznie.Checked, " - czuwanie ", " - czuwanie wstrzymane")
        ' Stored as "1"/"0", which Form1_Load compares with 1 to restore both timers on the next
        ' start.
        Rejestr_Zapisz("Automatyczne generowanie", IIf(CheckBox_SprawdzajAutomatycznie.Checked, "1", "0"), False)
    End Sub

    Private Sub Button_Generuj_Teraz_Click(sender As Object, e As EventArgs) Handles Button_Generuj_Teraz.Click
        ' Reuses the tick handler, so a manual run follows the same demo check, status handling
        ' and timer re-arming as an automatic one.
        Timer_Wykonaj_Tick(sender, e)
    End Sub

    ''' <summary>
    ''' Brings the form back from the tray after Form1_SizeChanged has hidden it on minimize.
    ''' </summary>
    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Me.Show()
        Me.WindowState = FormWindowState.Normal
    End Sub

    Private Sub Form1_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
        If Me.WindowState = FormWindowState.Minimized Then
            Me.Hide()
        End If
    End Sub
End Class
