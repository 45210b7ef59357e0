Imports NAudio.Wave

Module sfx
    ' Efectos de sonido por NAudio, que suenan encima de la música de My.Computer.Audio
    Public Sub PlaySFX(sonido As IO.Stream)
        If My.Settings.sfx = False Then
            Exit Sub
        End If

        Dim lector As WaveFileReader = Nothing
        Dim salida As WaveOutEvent = Nothing
        Try
            lector = New WaveFileReader(sonido)
            salida = New WaveOutEvent()
            salida.Init(lector)
            AddHandler salida.PlaybackStopped, Sub(s, e)
                                                   salida.Dispose()
                                                   lector.Dispose()
                                               End Sub
            salida.Play()
        Catch ex As Exception
            'Sin salida de audio (o sin winmm.dll) se omite el efecto
            Debug.WriteLine("SFX omitido: " + ex.Message)
            If salida IsNot Nothing Then
                salida.Dispose()
            End If
            If lector IsNot Nothing Then
                lector.Dispose()
            End If
        End Try
    End Sub
End Module
