' Reads a CSV or Excel file of invoices and receipts into a DataTable, shows a copy of it in a
' grid, and passes the original table with a date range to JK_Zapisz_PLIK_JPK_VAT3 for export. The
' constructor sets library flags and setting defaults, then ends the program if the connection
' step leaves Tag False. Load reads the CSV delimiter and clears _load, which the date handlers
' check. Button_Wczytaj picks Wczytaj_PLIK or Wczytaj_PLIK_xls from the stored file-type setting,
' and Button_Zapisz is enabled only after a file is read without error.
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.Form_Komunikat_Module
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne
Imports JK_Bibliotekax_4.JK_Rejestry
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.JK_Module1
Imports JK_Bibliotekax_4.JK_Excel

Public Class Form1
    Dim JK_Progres As New JK_Bibliotekax_4.JK_Progres
    Public GenerujDokumenty_BLAD As Boolean = False
    Public _load As Boolean = True


    Dim _Dokumenty As New DataTable
    Public _DataTable As New DataTable
    ''' <summary>
    ''' File name without its folder, taken from the dialog in either read method and passed to the
    ''' export call.
    ''' </summary>
    Dim pierwotna_nazwa_Pliku As String


    Public pom_TYP_PLIKU As String = ""
    Public CSV_rozdzielane_znakiem As String = ""

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe = New ArrayList
        ' Pairs of setting name and value. The same names are later read through Rejestr_Odczytaj
        ' to choose the file type and the CSV delimiter.
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"Obsługa plików <CSV/XLS>", "CSV"})
        JK_Bibliotekax_4.JK_Module1.DGV_Par_Dodatkowe.Add(New String() {"CSV rozdzielane znakiem", ","})

        JK_Dodaj_Handler_MouseEnter_Leave(Me)

        JK_Bibliotekax_4.Module_JK_Tabele._Wspolpraca_Z_Optima = False
        JK_Bibliotekax_4.Module_JK_Tabele._Wspolpraca_Z_Subiekt = False
        JK_Bibliotekax_4.Module_JK_Tabele._Czy_Jest_SQL = False
        JK_Bibliotekax_4.Module_JK_Tabele._Sprawdzac_Wersje = False

        JK_Bibliotekax_4.JK_Module1._Bledy_Do_Komunikatu = False
        JK_Bibliotekax_4.JK_Module1._Bledy_Do_Logu = True
        JK_Bibliotekax_4.JK_Module1._Bledy_Do_Statusu = True
        JK_Bibliotekax_4.Module_JK_Tabele.Ustal_Connection(Me, True)

        ' The End statement stops the whole application here, before the form is ever shown,
        ' whenever Tag compares equal to False.
        If Me.Tag = False Then End

    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        JK_Status_Bar.Visible = True
        JK_Rejestry.Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True, ""), True, ""), False)

        Me.Text = "FreeNow 2 JPK VAT [" & _Licencja_Wersja & " ver." & My.Application.Info.Version.ToString & "]"


        If _Czy_Wersja_Demo Then JK_Komunikat(0, 0, "", "||Wersja DEMO eksportuje dokumenty od pierwszego dnia miesiąca do dziesiątego (01 do 10)!", "", 0, "", 5, True, -1, DialogResult.OK)

        ' Read only here in Load, so Wczytaj_PLIK builds its connection string with the value
        ' stored when the form opened.
        CSV_rozdzielane_znakiem = Rejestr_Odczytaj("CSV rozdzielane znakiem", False).Trim


        ' Until this point _load is True, so the DateTimePicker handlers ignore value changes made
        ' while the form initialises.
        _load = False
        TSL_Status.Visible = True
        TSL_Status.Text = ""

    End Sub

    Public Sub Konfiguracja_Call()
        Dim jk As New Form2
        jk.JK_Status_Bar.Visible = False
        jk.ShowDialog(Me)
    End Sub

    Private Sub Button_Wczytaj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Wczytaj.Click

        ' The comparison ignores case and surrounding spaces. Any other value, including an empty
        ' one, falls to the Excel path.
        If Rejestr_Odczytaj("Obsługa plików <CSV/XLS>", False).Trim.ToUpper = "CSV" Then
            pom_TYP_PLIKU = "CSV"
            Wczytaj_PLIK()

        Else
            pom_TYP_PLIKU = "XLS"
            Wczytaj_PLIK_xls()

        End If

        ' The grid gets a copy, so sorting or edits in the grid never reach _DataTable, which is
        ' what the export uses. After a cancelled dialog both tables are empty.
        Dim _pom_DataTable As DataTable = _DataTable.Copy

        DGV_Dok.Visible = False
        DGV_Dok.AutoGenerateColumns = False


        JK_Bibliotekax_4.Module_JK_Progres.JK_Progres_Pokaz_Center_Form(Me, JK_Progres)

        DGV_Dok.Visible = False
        ' Clearing the source first makes the grid drop its old binding before the new table is
        ' attached.
        DGV_Dok.DataSource = Nothing


        System.Windows.Forms.Application.DoEvents()

        DGV_Dok.DataSource = _pom_DataTable
        System.Windows.Forms.Application.DoEvents()
        ' AutoGenerateColumns is off, so this lookup needs the designer-defined column of that
        ' name. A missing column throws here.
        DGV_Dok.Columns("DGV_Dok_Kontrahent").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        System.Windows.Forms.Application.DoEvents()

        DGV_Dok.Visible = True
        DGV_Dok.Refresh()
        JK_Bibliotekax_4.Module_JK_Progres.JK_Progres_Ukryj(JK_Progres)

    End Sub

    Private Sub Wczytaj_PLIK_xls()


        Button_Zapisz.Text = "Rozpocznij import"
        ' The table is reset and the export button disabled before the dialog opens. Cancelling
        ' therefore leaves an empty table and a disabled button.
        _DataTable = New DataTable
        Button_Zapisz.Enabled = False
        OpenFileDialog1.Filter = "Excel 2007|*.xlsx|Excel 97-2003|*.xls"
        OpenFileDialog1.FileName = "*.xlsx"
        OpenFileDialog1.ShowDialog()


        Me.Refresh()


        ' A cancelled dialog keeps the preset "*.xlsx" name, so this test skips the read.
        If OpenFileDialog1.FileName <> "*.xls" And OpenFileDialog1.FileName <> "*.xlsx" Then

            JK_Bibliotekax_4.Module_JK_Progres.JK_Progres_Pokaz_Center_Form(Me, JK_Progres)


            Try

                Dim strSQL As String
                Dim ConnStr As String
                Dim Nazwa_Pliku As String
                Nazwa_Pliku = OpenFileDialog1.FileName
                pierwotna_nazwa_Pliku = OpenFileDialog1.SafeFileName

                ' With HDR=YES the first worksheet row becomes the column names, which must match
                ' the headings the export call passes in.
                ConnStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName & ";Extended Properties='Excel 12.0;HDR=YES';"
                ' Only a sheet named Sheet1 is read. Any other sheet name makes the query throw,
                ' and the catch below shows the message.
                strSQL = "SELECT * FROM [Sheet1$]"


                Using Conn As New System.Data.OleDb.OleDbConnection(ConnStr)
                    Conn.Open()
                    Dim Cmd As New System.Data.OleDb.OleDbCommand(strSQL, Conn)
                    Dim Dap As New System.Data.OleDb.OleDbDataAdapter(Cmd)

                    'Wypełnienie DataTabeli danymi
                    Dap.Fill(_DataTable)

                    Dap.Dispose()
                    Cmd.Dispose()
                    Conn.Close()
                    Conn.Dispose()
                End Using
                ' The button is re-enabled only on this success path. After an error it stays
                ' disabled from the start of the method.
                Button_Zapisz.Text = "Rozpocznij import, liczba faktur + paragonów: " & _DataTable.Rows.Count
                Button_Zapisz.Refresh()
                Button_Zapisz.Enabled = True
                My.Application.DoEvents()

            Catch ex As Exception
                JK_Bibliotekax_4.Module_JK_Progres.JK_Progres_Ukryj(JK_Progres)
                JK_Komunikat(_Tlo.Normalne, _Ikona.Blad, "Błąd", ex.Message, "", _Button_Ikona.OK, "", _Button_Ikona.Brak, True, -1, DialogResult.OK)
                Button_Zapisz.Text = "Rozpocznij import"
            End Try


            JK_Bibliotekax_4.Module_JK_Progres.JK_Progres_Ukryj(JK_Progres)

        End If

    End Sub

    Private Sub Wczytaj_PLIK()
        Button_Zapisz.Text = "Rozpocznij import"
        _DataTable = New DataTable
        Button_Zapisz.Enabled = False
        OpenFileDialog1.Filter = "Plik CSV|*.csv"
        OpenFileDialog1.FileName = "*.csv"

        OpenFileDialog1.ShowDialog()


        Me.Refresh()
        ' As in the Excel path, cancelling leaves the preset "*.csv" name and nothing is read.
        If OpenFileDialog1.FileName <> "*.csv" Then


            JK_Bibliotekax_4.Module_JK_Progres.JK_Progres_Pokaz_Center_Form(Me, JK_Progres)

            Try

                Dim strSQL As String
                Dim ConnStr As String
                Dim Nazwa_Pliku As String
                Nazwa_Pliku = OpenFileDialog1.FileName
                pierwotna_nazwa_Pliku = OpenFileDialog1.SafeFileName
                ' The text driver takes the folder as Data Source and the file name as the table,
                ' so the file name is cut from the path. The fields are split on the "CSV
                ' rozdzielane znakiem" setting. 65001 is the UTF-8 code page.
                ConnStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _
                                         Nazwa_Pliku.Replace(OpenFileDialog1.SafeFileName(), "") & ";Extended Properties=""Text;HDR=Yes;IMEX=1;FMT=Delimited(" & CSV_rozdzielane_znakiem & ");CharacterSet=65001"""
                ' Doubling "]" keeps a file name that contains that character valid inside the
                ' bracketed table name.
                strSQL = "SELECT  * FROM [" & OpenFileDialog1.SafeFileName().Replace("]", "]]") & "] "


                Using Conn As New OleDb.OleDbConnection(ConnStr)
                    Conn.Open()
                    Dim Cmd As New OleDb.OleDbCommand(strSQL, Conn)
                    Dim Dap As New OleDb.OleDbDataAdapter(Cmd)

                    'Wypełnienie DataTabeli danymi
                    Dap.Fill(_DataTable)

                    Dap.Dispose()
                    Cmd.Dispose()
                    Conn.Close()
                    Conn.Dispose()
                End Using
                Button_Zapisz.Text = "Rozpocznij import, liczba faktur + paragonów: " & _DataTable.Rows.Count
                Button_Zapisz.Refresh()
                Button_Zapisz.Enabled = True
                My.Application.DoEvents()

            Catch ex As Exception
                JK_Bibliotekax_4.Module_JK_Progres.JK_Progres_Ukryj(JK_Progres)
                JK_Komunikat(_Tlo.Normalne, _Ikona.Blad, "Błąd", ex.Message, "", _Button_Ikona.OK, "", _Button_Ikona.Brak, True, -1, DialogResult.OK)
                Button_Zapisz.Text = "Rozpocznij import"
            End Try
            JK_Bibliotekax_4.Module_JK_Progres.JK_Progres_Ukryj(JK_Progres)
        End If

    End Sub

    Private Sub Button_Zapisz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Zapisz.Click


        ' Both dates are sent as yyyy-MM-dd text. The string arguments are source column headings,
        ' for example "Invoice Number" and "Net Amount", with empty strings in the positions this
        ' file format does not supply.
        JK_Zapisz_PLIK_JPK_VAT3(Me, Format(DateTimePicker1.Value, "yyyy-MM-dd"), Format(DateTimePicker2.Value, "yyyy-MM-dd"), pierwotna_nazwa_Pliku, _DataTable, _Licencja_Text, "Invoice Number", "Issue Date", "Net Amount",
            "Tax Amount", "", "", "First Name", "Last Name", "", "Passenger Address", "", "")

    End Sub

    Private Sub DateTimePicker1_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        If _load Then Exit Sub
        If _Czy_Wersja_Demo Then
            ' In demo mode the range is forced into one month. For example, picking the 17th moves
            ' the start to the 1st and the end to the 10th of the start date's month.
            DateTimePicker1.Value = Format(DateTimePicker1.Value, "yyyy-MM-01")
            DateTimePicker2.Value = Format(DateTimePicker1.Value, "yyyy-MM-10")
        End If
        ' Keeps the end date from falling before the start. Setting Value here raises ValueChanged
        ' again, but the repeat pass assigns the same dates and stops.
        If DateTimePicker1.Value > DateTimePicker2.Value Then DateTimePicker2.Value = DateTimePicker1.Value
    End Sub

    Private Sub DateTimePicker2_ValueChanged(sender As Object, e As EventArgs) Handles DateTimePicker2.ValueChanged
        If _load Then Exit Sub
        ' Same clamp as the start-date handler, so changing the end date in demo mode also snaps
        ' both dates to the 1st and 10th of the start date's month.
        If _Czy_Wersja_Demo Then
            DateTimePicker1.Value = Format(DateTimePicker1.Value, "yyyy-MM-01")
            DateTimePicker2.Value = Format(DateTimePicker1.Value, "yyyy-MM-10")
        End If
        If DateTimePicker1.Value > DateTimePicker2.Value Then DateTimePicker2.Value = DateTimePicker1.Value
    End Sub
End Class
