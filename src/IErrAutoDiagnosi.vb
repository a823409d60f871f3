''' <summary>
''' Oggetto in grado di controllare i propri dati e di segnalarne gli errori.
''' </summary>
Public Interface IErrAutoDiagnosi

    ''' <summary>
    ''' Controlla i dati e restituisce il numero di errori riscontrati.
    ''' </summary>
    Function Controlla() As Integer

    ''' <summary>
    ''' Controlla i dati, segnala gli errori ad aee e ne restituisce il numero.
    ''' </summary>
    Function Controlla(ByVal aee As IErrAscoltatoreEsteso) As Integer

End Interface
