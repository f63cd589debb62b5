''' <summary>
''' Konfiguracja programu: parametry z MyApp_Par_Dodatkowe i ich wartości w rejestrze.
''' </summary>
Public Class Form2
    Inherits JK_Bibliotekax_4.Form_Opcje
End Class
