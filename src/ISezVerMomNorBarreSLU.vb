''' <summary>
''' Barre d'armatura per la verifica a momento e sforzo normale allo stato limite ultimo.
''' </summary>
Public Interface ISezVerMomNorBarreSLU
    Inherits ISezMateriale
    ''' <summary>
    ''' Restituisce i due punti del legame bilineare delle barre e il modulo di elasticità.
    ''' </summary>
    Sub DatiVerMomNorSLU(ByRef eps0 As Double, ByRef sig0 As Double, ByRef eps1 As Double, ByRef sig1 As Double, ByRef modEl As Double)
End Interface
