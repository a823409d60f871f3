''' <summary>
''' Campi della classe parziale CtlCaviCap: le collezioni di trefoli e di trecce e gli indici
''' dei predefiniti (-1 = nessun predefinito).
''' </summary>
Partial Public NotInheritable Class CtlCaviCap

    Private m_trefoli As Generic.List(Of CtlTrefoloCap)
    Private m_trecce As Generic.List(Of CtlTrecciaCap)
    Private m_trefolo_pred As Integer
    Private m_treccia_pred As Integer

End Class
