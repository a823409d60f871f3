''' <summary>
''' Dati del carattere di un testo: altezza (nelle unita' dello stile) e nome del font
''' </summary>
<Serializable()> _
Public Class CadDatiTesto

#Region "Campi"
    Private m_alt As Single = 1.0!
    Private m_font As String = "Arial"
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Altezza del carattere
    ''' </summary>
    Public Property Altezza As Single
        Get
            Return m_alt
        End Get
        Set(ByVal value As Single)
            m_alt = value
        End Set
    End Property
    ''' <summary>
    ''' Nome del font
    ''' </summary>
    Public Property NomeFont As String
        Get
            Return m_font
        End Get
        Set(ByVal value As String)
            m_font = value
        End Set
    End Property
#End Region

End Class
