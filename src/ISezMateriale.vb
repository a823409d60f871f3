''' <summary>
''' Materiale di una sezione: nome, modulo elastico e peso per unità di volume.
''' </summary>
Public Interface ISezMateriale
    ''' <summary>
    ''' Nome del materiale (chiave dei risultati della verifica).
    ''' </summary>
    ReadOnly Property Nome() As String
    ''' <summary>
    ''' Modulo di elasticità del materiale.
    ''' </summary>
    ReadOnly Property ModEl() As Double
    ''' <summary>
    ''' Peso per unità di volume del materiale.
    ''' </summary>
    ReadOnly Property PesoVol() As Double
End Interface
