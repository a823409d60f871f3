''' <summary>
''' Destinatario delle notifiche di ultimazione di un'elaborazione.
''' </summary>
Public Interface IMsgUltimazione
End Interface
