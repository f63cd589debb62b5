Imports Xunit
Imports JK_Bibliotekax_4

Public Class T001_FreeNow

    <Fact>
    Public Sub Start_pokazuje_okno_i_informacje_o_wersji_demo()
        Dim _Tytul As String = ""
        Dim _Okna = Uruchom(Sub()
                                Using _Forma As New JK_FreeNow2JPK_VAT.Form1
                                    _Forma.Show()
                                    _Tytul = _Forma.Text
                                End Using
                            End Sub)
        Assert.StartsWith("FreeNow 2 JPK VAT [DEMO ver.", _Tytul)
        Assert.Contains(_Okna, Function(t) t.Contains("Wersja DEMO eksportuje dokumenty od pierwszego dnia miesiąca do dziesiątego"))
    End Sub

End Class
