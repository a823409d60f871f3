''' <summary>
''' Contenitore ordinato di elementi di una relazione: ogni elemento si aggiunge da sé al
''' contenitore che riceve nel costruttore.
''' </summary>
Public Interface IRelInsElementi

    ''' <summary>
    ''' Aggiunge l'elemento in fondo al contenuto.
    ''' </summary>
    Sub InserisciElemento(ByVal e As RelElemento)

    ''' <summary>
    ''' Elementi contenuti, nell'ordine in cui sono stati aggiunti.
    ''' </summary>
    ReadOnly Property Elementi() As IList(Of RelElemento)

End Interface
