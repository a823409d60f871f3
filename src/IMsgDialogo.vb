''' <summary>
''' Dialogo con l'utente.
''' </summary>
Public Interface IMsgDialogo

    ''' <summary>
    ''' Pone una domanda all'utente e ne restituisce la risposta.
    ''' </summary>
    Function Domanda(ByVal testo As String, ByVal titolo As String, ByVal tipo As Msg.TipoDomanda) As Msg.TipoRisposta

End Interface
