''' <summary>
''' Ascoltatore degli errori: riceve e conta gli errori segnalati.
''' </summary>
Public Interface IErrAscoltatore

    ''' <summary>
    ''' Numero di errori ricevuti dall'ultimo azzeramento.
    ''' </summary>
    ReadOnly Property NumeroErrori() As Integer

    ''' <summary>
    ''' Azzera il conteggio degli errori.
    ''' </summary>
    Sub AzzeraErrori()

    ''' <summary>
    ''' Segnala un errore.
    ''' </summary>
    Sub Errore(ByVal testo As String, ByVal liv As Err.LivelloErrore)

    ''' <summary>
    ''' Segnala un errore con titolo.
    ''' </summary>
    Sub Errore(ByVal testo As String, ByVal titolo As String, ByVal liv As Err.LivelloErrore)

End Interface
