''' <summary>
''' Richieste di dati che un comando rivolge all'utente attraverso la coda.
''' </summary>
Public Interface IAppCmdRichieste

    ''' <summary>Sostituisce la richiesta corrente.</summary>
    Sub RichiediDato(ByVal titolo As String, ByVal testo As String)

    ''' <summary>Cancella la richiesta corrente.</summary>
    Sub CancellaRichieste()

End Interface
