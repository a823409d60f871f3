''' <summary>
''' Funzione reale di variabile reale con il suo dominio.
''' </summary>
Public Interface IMatFunzione

    ''' <summary>
    ''' Valore della funzione in x.
    ''' </summary>
    Function Valore(ByVal x As Double) As Double

    ''' <summary>
    ''' Estremo inferiore del dominio.
    ''' </summary>
    ReadOnly Property XMin As Double

    ''' <summary>
    ''' Estremo superiore del dominio.
    ''' </summary>
    ReadOnly Property XMax As Double

End Interface
