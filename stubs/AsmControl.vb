' Stand-in (stub): AsmControl sostituisce un componente esterno di controllo della licenza che
' non e' disponibile. Risponde sempre "non licenziato" (False) e non crea chiavi, file o
' impostazioni. Chiamato da Fs2Modello.New (Fs2Modello.vb:31), che non usa la risposta.

''' <summary>
''' Stand-in del controllo di licenza esterno: ritorna sempre False.
''' </summary>
Public Module AsmControl

    ''' <summary>
    ''' Controllo di licenza: ritorna sempre False (non licenziato).
    ''' </summary>
    Public Function AsmStatusCheck(ByVal t As Type, ByVal o As Object, ByVal b As Boolean) As Boolean
        Return False
    End Function

End Module
