''' <summary>
''' Waits the given number of seconds while keeping the interface responsive, polling Timer and
''' calling Application.DoEvents.
''' </summary>
Module M_Pause
    Sub Pause(ByVal Pausenlänge As Single)
        Dim ErsterAufruf As Boolean
        Dim Differenz, PauseStart, PauseStopp As Single
        ErsterAufruf = True
        PauseStart = Timer
        PauseStopp = PauseStart + Pausenlänge
        Do While Timer < PauseStopp
            Differenz = PauseStart - Timer
            ' Timer below the start means midnight passed, so the stop time is pulled back once.
            If Differenz > 0! And ErsterAufruf Then
                ErsterAufruf = False
                PauseStopp = PauseStopp - Differenz
            End If
            Application.DoEvents()
        Loop
    End Sub
End Module
