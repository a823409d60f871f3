''' <summary>
''' Indicazioni passate ai modelli di calcolo per disegni e relazioni.
''' </summary>
Public Module Model

    ''' <summary>
    ''' Indicazioni di disegno, passate invariate ai modelli derivati.
    ''' </summary>
    <Serializable()> _
    Public Class IndicazioniDisegno
    End Class

    ''' <summary>
    ''' Altezza del testo (punti), font e allineamento degli stili standard di paragrafi,
    ''' tabelle e immagini di una relazione.
    ''' </summary>
    <Serializable()> _
    Public Class IndicazioniRelazione
        Public Property StiParAltezzaTesto As Double = 10
        Public Property StiParNomeFont As String = "Arial"
        Public Property StiParAllineamento As G2d.Allineamento = G2d.Allineamento.SottoSinistra
        Public Property StiTabAltezzaTesto As Double = 9
        Public Property StiTabNomeFont As String = "Arial"
        Public Property StiTabAllineamento As G2d.Allineamento = G2d.Allineamento.SottoSinistra
        Public Property StiImgAltezzaTesto As Double = 9
        Public Property StiImgNomeFont As String = "Arial"
        Public Property StiImgAllineamento As G2d.Allineamento = G2d.Allineamento.Centrato
    End Class

End Module
