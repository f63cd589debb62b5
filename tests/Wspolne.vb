Imports System.Collections.Concurrent
Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs each test body on one UI thread, as the programs run (their default form instances live
''' on the thread that uses them), and answers the modal windows the code opens on the way.
''' </summary>
Public Module Watek

    Private ReadOnly Kolejka As New BlockingCollection(Of Action)
    Private ReadOnly Petla As Thread = Start()

    Private Function Start() As Thread
        Dim _Watek As New Thread(Sub()
                                     For Each _Akcja As Action In Kolejka.GetConsumingEnumerable()
                                         _Akcja()
                                     Next
                                 End Sub) With {.IsBackground = True}
        _Watek.SetApartmentState(ApartmentState.STA)
        _Watek.Start()
        Return _Watek
    End Function

    ''' <summary>
    ''' Runs the body on the UI thread; each modal window met on the way goes to Odpowiedz (the
    ''' message windows are closed with OK when it is not given) and its text is kept in Okna.
    ''' </summary>
    Public Function Uruchom(ByVal _Akcja As Action, Optional ByVal _Odpowiedz As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        Dim _Okna As New List(Of String)
        Dim _Blad As Exception = Nothing
        Using _Gotowe As New ManualResetEventSlim
            Kolejka.Add(Sub()
                            Dim _Zegar As New Windows.Forms.Timer With {.Interval = 50}
                            AddHandler _Zegar.Tick, Sub() Odpowiedz_Oknom(_Okna, _Odpowiedz)
                            _Zegar.Start()
                            Try
                                _Akcja()
                            Catch ex As Exception
                                _Blad = ex
                            Finally
                                _Zegar.Dispose()
                                _Gotowe.Set()
                            End Try
                        End Sub)
            _Gotowe.Wait()
        End Using
        If _Blad IsNot Nothing Then Throw New Exception(_Blad.ToString, _Blad)
        Return _Okna
    End Function

    Private Sub Odpowiedz_Oknom(ByVal _Okna As List(Of String), ByVal _Odpowiedz As Func(Of Form, DialogResult))
        For Each _Okno As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not _Okno.Modal OrElse _Okno.Tag Is "odpowiedziano" Then Continue For
            Dim _Wynik As DialogResult = If(_Odpowiedz Is Nothing, DialogResult.None, _Odpowiedz(_Okno))
            If _Wynik = DialogResult.None AndAlso TypeOf _Okno Is JK_Bibliotekax_4.Form_Komunikat Then _Wynik = DialogResult.OK
            If _Wynik = DialogResult.None Then Continue For
            _Okna.Add(_Okno.Text & "|" & String.Join("|", _Okno.Controls.Cast(Of Control).Select(Function(c) c.Text)))
            _Okno.Tag = "odpowiedziano"
            _Okno.DialogResult = _Wynik
        Next
    End Sub

End Module

''' <summary>
''' What a user does in the windows the programs open: picks a file or the Desktop folder in Mono's
''' file dialogs, sets a value in the settings dialog.
''' </summary>
Public Module Uzytkownik

    ''' <summary>
    ''' The first answer of the list that is not None.
    ''' </summary>
    Public Function Kolejno(ByVal ParamArray _Odpowiedzi As Func(Of Form, DialogResult)()) As Func(Of Form, DialogResult)
        Return Function(_Okno) _Odpowiedzi.Select(Function(o) o(_Okno)).FirstOrDefault(Function(w) w <> DialogResult.None)
    End Function

    ''' <summary>
    ''' Types the path into the Open dialog and presses Open; Nothing presses Cancel.
    ''' </summary>
    Public Function Wybierz_Plik(ByVal _Sciezka As String) As Func(Of Form, DialogResult)
        Return Function(_Okno)
                   If _Okno.Text <> "Open" Then Return DialogResult.None
                   If _Sciezka Is Nothing Then Return DialogResult.Cancel
                   _Okno.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = _Sciezka
                   _Okno.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                   Return DialogResult.None
               End Function
    End Function

    ''' <summary>
    ''' Picks the Desktop folder in the folder dialog and presses OK.
    ''' </summary>
    Public Function Wybierz_Pulpit() As Func(Of Form, DialogResult)
        Return Function(_Okno)
                   Dim _Drzewo As TreeView = _Okno.Controls.OfType(Of TreeView).FirstOrDefault
                   If _Okno.Text <> "Browse For Folder" OrElse _Drzewo Is Nothing Then Return DialogResult.None
                   _Drzewo.SelectedNode = _Drzewo.Nodes(0)
                   _Okno.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                   Return DialogResult.None
               End Function
    End Function

    ''' <summary>
    ''' Writes a one-sheet .xlsx workbook; the first row is usually the header. Numbers stay numbers.
    ''' </summary>
    Public Sub Zapisz_Xlsx(ByVal _Plik As String, ByVal _Arkusz As String, ByVal ParamArray _Wiersze As Object()())
        Dim _Dane As New Text.StringBuilder
        For Each _Wiersz As Object() In _Wiersze
            _Dane.Append("<row>")
            For Each _Wartosc As Object In _Wiersz
                If TypeOf _Wartosc Is String Then
                    _Dane.Append("<c t=""inlineStr""><is><t>" & Security.SecurityElement.Escape(_Wartosc) & "</t></is></c>")
                Else
                    _Dane.Append("<c><v>" & Convert.ToString(_Wartosc, Globalization.CultureInfo.InvariantCulture) & "</v></c>")
                End If
            Next
            _Dane.Append("</row>")
        Next
        Dim _Czesci As New Dictionary(Of String, String) From {
            {"[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/></Types>"},
            {"_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>"},
            {"xl/workbook.xml", "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets><sheet name=""" & Security.SecurityElement.Escape(_Arkusz) & """ sheetId=""1"" r:id=""rId1""/></sheets></workbook>"},
            {"xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet1.xml""/></Relationships>"},
            {"xl/worksheets/sheet1.xml", "<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>" & _Dane.ToString & "</sheetData></worksheet>"}}
        IO.File.Delete(_Plik)
        Using _Zip As IO.Compression.ZipArchive = IO.Compression.ZipFile.Open(_Plik, IO.Compression.ZipArchiveMode.Create)
            For Each _Czesc In _Czesci
                Using _Zapis As New IO.StreamWriter(_Zip.CreateEntry(_Czesc.Key).Open())
                    _Zapis.Write(_Czesc.Value)
                End Using
            Next
        End Using
    End Sub

End Module

''' <summary>
''' The connection settings a user enters in the connection dialog, pointing at the SQL Server
''' stand-in on this machine (started by .ci/run), and plain SQL for the tests' own data.
''' </summary>
Public Module Baza

    Public Const Serwer As String = "127.0.0.1,1433"

    ''' <summary>
    ''' Writes the connection to the registry as the connection dialog does: the Optima company
    ''' database (Optima) or the XL company database, SQL login, and the ERP operator.
    ''' </summary>
    Public Sub Ustaw_Polaczenie(ByVal _Optima As Boolean, Optional ByVal _Operator As String = "ADMIN", Optional ByVal _Haslo_Operatora As String = "")
        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Serwer", Serwer, False)
        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Serwer_Baza_Akronim", "CDN_Firma", False)
        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Serwer_Baza", "ERPXL_Firma", False)
        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Serwer_Baza_Konfiguracja", "CDN_KNF_Konfiguracja", False)
        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Serwer_User", "sa", False)
        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Serwer_Haslo", JK_Bibliotekax_4.Module_JK_Funkcje.JK_Kr("sa", True), False)
        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Serwer_Integrated_Security", "0", False)
        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Nakladka_Operator", _Operator, False)
        JK_Bibliotekax_4.JK_Rejestry.Rejestr_Zapisz("Nakladka_Haslo", JK_Bibliotekax_4.Module_JK_Funkcje.JK_Kr(_Haslo_Operatora, True), False)
        JK_Bibliotekax_4.Module_JK_Tabele._Wspolpraca_Z_Optima = _Optima
        JK_Bibliotekax_4.Module_JK_Tabele._Czy_Jest_SQL = True
    End Sub

    ''' <summary>
    ''' Runs SQL on a stand-in database directly (the tests' own data) and returns the first result set.
    ''' </summary>
    Public Function SQL(ByVal _Baza As String, ByVal _Tekst As String, ByVal ParamArray _Parametry As Object()) As DataTable
        Dim _Wynik As New DataTable
        Using _Polaczenie As New SqlClient.SqlConnection("Data Source=" & Serwer & ";Initial Catalog=" & _Baza & ";User ID=sa;Password=sa"),
              _Polecenie As New SqlClient.SqlCommand(_Tekst, _Polaczenie)
            For _I As Integer = 0 To _Parametry.Length - 1
                _Polecenie.Parameters.AddWithValue("@p" & _I, If(_Parametry(_I), DBNull.Value))
            Next
            Using _Adapter As New SqlClient.SqlDataAdapter(_Polecenie)
                _Adapter.Fill(_Wynik)
            End Using
        End Using
        Return _Wynik
    End Function

End Module
