''' <summary>
''' Stile proprio di una cella di tabella: il colore di sfondo (Color.Empty = nessuno).
''' </summary>
<Serializable()> _
Public Class RelStileCella

    Private m_sfo As Color = Color.Empty

    Public Property SfoColore() As Color
        Get
            Return m_sfo
        End Get
        Set(ByVal v As Color)
            m_sfo = v
        End Set
    End Property

End Class
