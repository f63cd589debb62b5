' Stand-in for the ADO library (ADODB interop) as Optima's callers use it, for this project's runs
' and tests: a recordset opened with a query on a session's connection; the stand-in's own objects
' (SerwisHaMag, DokumentHaMag.DodajRelacje) read the document IDs from it; Close lets its rows go.
Namespace ADODB

    Public Enum CursorTypeEnum
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockOptimistic = 3
    End Enum

    Public Enum CommandTypeEnum
        adCmdText = 1
    End Enum

    Public Class Connection
        Friend Polaczenie As String
    End Class

    Public Class Recordset

        Friend Tabela As New DataTable

        Public Sub Open(ByVal _Zrodlo As Object, ByVal _Polaczenie As Object, Optional ByVal _Kursor As CursorTypeEnum = CursorTypeEnum.adOpenStatic,
                        Optional ByVal _Blokada As LockTypeEnum = LockTypeEnum.adLockOptimistic, Optional ByVal _Opcje As CommandTypeEnum = CommandTypeEnum.adCmdText)
            Using _P As New CDNBase.Polecenia(CType(_Polaczenie, Connection).Polaczenie, False)
                Tabela = _P.Tabela(_Zrodlo.ToString)
            End Using
        End Sub

        ''' <summary>
        ''' Closes the recordset: its rows are let go.
        ''' </summary>
        Public Sub Close()
            Tabela = New DataTable
        End Sub

        ''' <summary>
        ''' The column ID of each row (the first column when there is none).
        ''' </summary>
        Friend Function Identyfikatory() As List(Of Integer)
            Dim _Kolumna As Integer = If(Tabela.Columns.Contains("ID"), Tabela.Columns("ID").Ordinal, 0)
            Return Tabela.Rows.Cast(Of DataRow).Select(Function(w) CInt(w(_Kolumna))).ToList
        End Function

    End Class

End Namespace
