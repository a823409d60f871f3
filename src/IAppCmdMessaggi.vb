''' <summary>
''' Messaggi e domande che un comando invia all'utente attraverso la coda.
''' </summary>
Public Interface IAppCmdMessaggi

    ''' <summary>Invia un messaggio.</summary>
    Sub InviaMessaggio(ByVal testo As String, ByVal titolo As String, ByVal tipo As Msg.TipoMessaggio)

    ''' <summary>Invia una domanda e restituisce la risposta.</summary>
    Function InviaDomanda(ByVal testo As String, ByVal titolo As String, ByVal tipo As Msg.TipoDomanda) As Msg.TipoRisposta

End Interface
