''' <summary>
''' Informazioni in sola lettura sullo stato di una coda di comandi, passate ai comandi
''' per decidere se possono sospendere o essere sospesi.
''' </summary>
Public Interface IAppCmdInformazioni

    ''' <summary>Passo del comando in esecuzione.</summary>
    ReadOnly Property Passo() As Integer

    ''' <summary>Nome del comando in esecuzione.</summary>
    ReadOnly Property Nome() As String

    ''' <summary>Numero di esecuzioni del comando in esecuzione.</summary>
    ReadOnly Property NumeroEsecuzioni() As Integer

    ''' <summary>Titolo della richiesta corrente.</summary>
    ReadOnly Property RichiestaTitolo() As String

    ''' <summary>Testo della richiesta corrente.</summary>
    ReadOnly Property RichiestaTesto() As String

    ''' <summary>Vero se il comando di nome indicato è quello in esecuzione.</summary>
    Function CmdInEsecuzione(ByVal nome As String) As Boolean

    ''' <summary>Vero se un comando di nome indicato è nella coda.</summary>
    Function CmdInCoda(ByVal nome As String) As Boolean

End Interface
