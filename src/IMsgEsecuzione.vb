''' <summary>
''' Insieme degli ascoltatori consegnati a un'elaborazione.
''' </summary>
Public Interface IMsgEsecuzione

    ''' <summary>
    ''' ErrAscoltatoreEsteso inherits IErrAscoltatore, so one object can back both properties,
    ''' though the interface does not require it.
    ''' </summary>
    ReadOnly Property ErrAscoltatore() As IErrAscoltatore
    ReadOnly Property ErrAscoltatoreEsteso() As IErrAscoltatoreEsteso
    ReadOnly Property MsgAscoltatore() As IMsgAscoltatore
    ReadOnly Property MsgAvanzamento() As IMsgAvanzamento
    ReadOnly Property MsgDialogo() As IMsgDialogo
    ReadOnly Property MsgUltimazione() As IMsgUltimazione

End Interface
