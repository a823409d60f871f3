''' <summary>
''' Metodo di integrazione numerica.
''' </summary>
Public Interface IMatFunzioneInt

    ''' <summary>
    ''' Integrale di fun da a a b.
    ''' </summary>
    Function Integra(ByVal a As Double, ByVal b As Double, ByVal fun As IMatFunzione) As Double

End Interface
