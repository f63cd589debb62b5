' Stand-in for one member of Visual Basic's runtime, My.Computer.Audio.Play, compiled into the
' library when not building on Windows. Under Mono on a machine without a sound device,
' SoundPlayer.PlaySync (what Play with WaitToComplete calls) never returns. Here the sound plays
' on a background thread; WaitToComplete waits for it at most as long as the sound lasts, plus a
' second, so the caller goes on whether a device plays it or not.
Namespace My

    Partial Friend Class MyComputer

        Public Shadows ReadOnly Property Audio As New Odtwarzacz_Dzwiekow

    End Class

    Friend Class Odtwarzacz_Dzwiekow

        ''' <summary>
        ''' Plays a WAV sound given as a file path, a byte array or a stream.
        ''' </summary>
        Public Sub Play(ByVal _Dzwiek As Object, ByVal _Tryb As AudioPlayMode)
            Dim _Strumien As IO.Stream = If(TypeOf _Dzwiek Is String, IO.File.OpenRead(_Dzwiek), If(TypeOf _Dzwiek Is Byte(), New IO.MemoryStream(DirectCast(_Dzwiek, Byte())), _Dzwiek))
            Dim _Naglowek(31) As Byte
            _Strumien.Read(_Naglowek, 0, 32)
            _Strumien.Position = 0
            Dim _Czas_ms As Integer = CInt(_Strumien.Length * 1000L \ Math.Max(1, BitConverter.ToInt32(_Naglowek, 28))) + 1000
            Dim _Odtwarzacz As New Media.SoundPlayer(_Strumien)
            Dim _Watek As New Threading.Thread(AddressOf _Odtwarzacz.PlaySync) With {.IsBackground = True}
            _Watek.Start()
            If _Tryb = AudioPlayMode.WaitToComplete Then _Watek.Join(_Czas_ms)
        End Sub

    End Class

End Namespace
