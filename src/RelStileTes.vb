''' <summary>
''' Stile di un tratto di testo: il colore.
''' </summary>
<Serializable()> _
Public Class RelStileTes

    Private m_col As Color

    Public Sub New(ByVal colore As Color)
        m_col = colore
    End Sub

    Public ReadOnly Property Colore() As Color
        Get
            Return m_col
        End Get
    End Property

End Class
