''' <summary>
''' Base degli elementi di una relazione (titoli, paragrafi, tabelle).
''' </summary>
<Serializable()> _
Public MustInherit Class RelElemento

    ''' <summary>
    ''' Il nuovo elemento si aggiunge in fondo al contenitore.
    ''' </summary>
    Protected Sub New(ByVal contenitore As IRelInsElementi)
        contenitore.InserisciElemento(Me)
    End Sub

    ''' <summary>
    ''' Scrive l'elemento in HTML.
    ''' </summary>
    Friend MustOverride Sub ScriviHtml(ByVal sb As Text.StringBuilder)

End Class
