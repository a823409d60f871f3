''' <summary>
''' Distribuzione statistica continua.
''' </summary>
Public Interface IStatDistribuzione

    ''' <summary>
    ''' Densità di probabilità in x.
    ''' </summary>
    Function Densita(ByVal x As Double) As Double

    ''' <summary>
    ''' Probabilità cumulata fino a x.
    ''' </summary>
    Function DistribuzioneCumulativa(ByVal x As Double) As Double

    ''' <summary>
    ''' Valore x a cui corrisponde la probabilità cumulata p.
    ''' </summary>
    Function DistribuzioneCumulativaInversa(ByVal p As Double) As Double

End Interface
