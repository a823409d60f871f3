''' <summary>
''' Ascoltatore dei messaggi per l'utente.
''' </summary>
Public Interface IMsgAscoltatore

    ''' <summary>
    ''' Invia un messaggio.
    ''' </summary>
    Sub Messaggio(ByVal testo As String, ByVal tipo As Msg.TipoMessaggio)

    ''' <summary>
    ''' Invia un messaggio con titolo.
    ''' </summary>
    Sub Messaggio(ByVal testo As String, ByVal titolo As String, ByVal tipo As Msg.TipoMessaggio)

End Interface
