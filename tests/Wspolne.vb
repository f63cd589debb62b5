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
