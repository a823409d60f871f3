''' <summary>
''' Avanzamento di un'elaborazione, con richiesta e conferma di cancellazione.
''' </summary>
Public Interface IMsgAvanzamento

    ''' <summary>
    ''' Segnala l'avanzamento dell'elaborazione.
    ''' </summary>
    Sub Avanza(ByVal np As Integer)

    ''' <summary>
    ''' Impostata dall'elaborazione quando ha accolto la richiesta di cancellazione.
    ''' </summary>
    Property CancellazioneEffettuata() As Boolean

    ''' <summary>
    ''' Vero se è stata richiesta la cancellazione dell'elaborazione.
    ''' </summary>
    ReadOnly Property CancellazioneRichiesta() As Boolean

End Interface
