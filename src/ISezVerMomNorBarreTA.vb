''' <summary>
''' Barre d'armatura per la verifica a momento e sforzo normale con le tensioni ammissibili.
''' </summary>
Public Interface ISezVerMomNorBarreTA
    Inherits ISezMateriale
    ''' <summary>
    ''' Restituisce la tensione ammissibile, il modulo di elasticità e il coefficiente di omogeneizzazione delle barre.
    ''' </summary>
    Sub DatiVerMomNorTA(ByRef ta As Double, ByRef modEl As Double, ByRef n As Double)
End Interface
