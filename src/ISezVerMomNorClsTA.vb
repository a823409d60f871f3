''' <summary>
''' Calcestruzzo per la verifica a momento e sforzo normale con le tensioni ammissibili.
''' </summary>
Public Interface ISezVerMomNorClsTA
    Inherits ISezMateriale
    ''' <summary>
    ''' Restituisce la tensione ammissibile e il modulo di elasticità del calcestruzzo.
    ''' </summary>
    Sub DatiVerMomNorTA(ByRef ta As Double, ByRef modEl As Double)
End Interface
