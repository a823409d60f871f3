''' <summary>
''' Calcestruzzo per la verifica a momento e sforzo normale allo stato limite ultimo.
''' </summary>
Public Interface ISezVerMomNorClsSLU
    Inherits ISezMateriale
    ''' <summary>
    ''' Restituisce i parametri del legame parabola-rettangolo e il modulo di elasticità del calcestruzzo.
    ''' </summary>
    Sub DatiVerMomNorSLU(ByRef eps0 As Double, ByRef eps1 As Double, ByRef sig0 As Double, ByRef espn As Double, ByRef modEl As Double)
End Interface
