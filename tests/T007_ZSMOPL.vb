Imports Xunit
Imports JK_ZSMOPL

''' <summary>
''' 007: the list of sent ZSMOPL messages and their status from the service.
''' </summary>
Public Class T007_ZSMOPL

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test starts on the XL connection with
    ''' dbo.JK_ZSMOPL emptied, when the table exists.
    ''' </summary>
    Public Sub New()
        Baza.Ustaw_Polaczenie(False)
        Baza.SQL("ERPXL_Firma", "IF OBJECT_ID(N'[dbo].[JK_ZSMOPL]') IS NOT NULL DELETE FROM dbo.JK_ZSMOPL")
    End Sub

    Private Function Z_Oknem(ByVal _Kroki As Action(Of Form1)) As List(Of String)
        Return Uruchom(Sub()
                           Dim _Forma As Form1 = JK_ZSMOPL.My.MyProject.Forms.Form1
                           Try
                               _Forma.Show()
                               _Kroki(_Forma)
                           Finally
                               ' Closing the shown default instance disposes it, so the next
                               ' test's access creates a new form.
                               _Forma.Close()
                           End Try
                       End Sub)
    End Function

    <Fact>
    Public Sub Lista_komunikatow_a_sprawdzenie_statusu_konczy_sie_oknem_bledu()
        Dim _Wiersze As String = "", _Po As String = ""
        Dim _Okna = Z_Oknem(Sub(f)
                                ' Rows are inserted after the form is shown, so the grid only
                                ' holds them once TSB_Odczytaj reloads.
                                Baza.SQL("ERPXL_Firma", "INSERT INTO dbo.JK_ZSMOPL (JK_ZSMOPL_IDWysylki, JK_ZSMOPL_Status) VALUES ('1001', N'WYSŁANY'), ('1002', NULL)")
                                f.TSB_Odczytaj.PerformClick()
                                ' A NULL status prints as empty; the expected text lists 1002
                                ' before 1001.
                                _Wiersze = String.Join(",", f.DGV_Komunikaty.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("JK_ZSMOPL_IDWysylki").Value & ":" & r.Cells("JK_ZSMOPL_Status").Value.ToString))
                                f.TSB_Status.PerformClick()
                                _Po = f.DGV_Komunikaty.Rows(0).Cells("JK_ZSMOPL_Status").Value.ToString
                            End Sub)
        Assert.Equal("1002:,1001:WYSŁANY", _Wiersze)
        Assert.Equal("", _Po)
        ' Checking status here ends only in error windows, each containing 'Błąd:', and the first
        ' row's status stays empty.
        Assert.True(_Okna.Count >= 1 AndAlso _Okna.All(Function(t) t.Contains("Błąd:")))
    End Sub

    <Fact>
    Public Sub Odpowiedz_uslugi_zapisuje_status_i_bledy_komunikatu_przed_bledami_transakcji()
        Dim _Serwer As New Net.HttpListener
        ' Random.Next excludes its upper bound, so the port falls in 20000–29999.
        Dim _Port As Integer = New Random().Next(20000, 30000)
        _Serwer.Prefixes.Add("http://127.0.0.1:" & _Port & "/")
        _Serwer.Start()
        Dim _Zapytanie As String = ""
        ' BeginGetContext is called once, so the listener answers a single request and keeps its
        ' body for the check on the sent ID.
        _Serwer.BeginGetContext(Sub(a)
                                    Dim _Kontekst = _Serwer.EndGetContext(a)
                                    _Zapytanie = New IO.StreamReader(_Kontekst.Request.InputStream).ReadToEnd
                                    ' The reply holds one message-level error and one error inside
                                    ' transaction 1, and the notes must list them in that order.
                                    Dim _Odpowiedz = Text.Encoding.UTF8.GetBytes(
                                        "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body><w:statusOdpowiedz xmlns:w=""http://csioz.gov.pl/zsmopl/ws/statuskomunikatudmz/"">" &
                                        "<statusKomunikatu><identyfikatorKomunikatu>2001</identyfikatorKomunikatu><statusKomunikatu>ODRZUCONY</statusKomunikatu>" &
                                        "<blad><kodBledu>K1</kodBledu><opisBledu>zły nagłówek</opisBledu><wartoscBledna>x'y</wartoscBledna></blad>" &
                                        "<transakcja><lp>1</lp><blad><kodBledu>T1</kodBledu><opisBledu>zła ilość</opisBledu><wartoscBledna>-5</wartoscBledna></blad></transakcja>" &
                                        "</statusKomunikatu></w:statusOdpowiedz></s:Body></s:Envelope>")
                                    _Kontekst.Response.ContentType = "text/xml; charset=utf-8"
                                    _Kontekst.Response.OutputStream.Write(_Odpowiedz, 0, _Odpowiedz.Length)
                                    _Kontekst.Response.Close()
                                End Sub, Nothing)
        Dim _Okna = Z_Oknem(Sub(f)
                                Baza.SQL("ERPXL_Firma", "INSERT INTO dbo.JK_ZSMOPL (JK_ZSMOPL_IDWysylki, JK_ZSMOPL_Status) VALUES ('2001', N'WYSŁANY')")
                                ' Replaces the module's client with one pointed at the listener
                                ' before message 2001 is checked.
                                Module_ZSMOPL_Weryfikacja._StatusKomunikatuDMZClient = New ZSMOPLService_StatusKomunikatu.StatusKomunikatuDMZClient(New ServiceModel.BasicHttpBinding, New ServiceModel.EndpointAddress("http://127.0.0.1:" & _Port & "/"))
                                Module_ZSMOPL_Weryfikacja.Weryfikacja_Komunikatu("2001")
                            End Sub)
        ' The listener is stopped before the assertions, after the request has been answered.
        _Serwer.Stop()
        Assert.Empty(_Okna)
        Assert.Contains("<identyfikatorKomunikatu>2001</identyfikatorKomunikatu>", _Zapytanie)
        Dim _Wiersz As DataRow = Baza.SQL("ERPXL_Firma", "SELECT JK_ZSMOPL_Status, JK_ZSMOPL_Uwagi FROM dbo.JK_ZSMOPL WHERE JK_ZSMOPL_IDWysylki = '2001'").Rows(0)
        Assert.Equal("ODRZUCONY", _Wiersz("JK_ZSMOPL_Status"))
        ' Each error becomes "code: description" plus a "Błędna wartość" line, with a blank line
        ' between the message error and the transaction error.
        Assert.Equal("K1: zły nagłówek" & vbCrLf & "Błędna wartość: x'y" & vbCrLf & vbCrLf & "T1: zła ilość" & vbCrLf & "Błędna wartość: -5", _Wiersz("JK_ZSMOPL_Uwagi"))
    End Sub

End Class
