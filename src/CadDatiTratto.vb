''' <summary>
''' Dati di un tratto: spessore e tratteggio, nelle unita' dello stile
''' </summary>
<Serializable()> _
Public Class CadDatiTratto

#Region "Campi"
    Private m_sp As Single = 0.0!
    Private m_tr As Single() = Nothing
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Spessore del tratto; zero o meno disegna la linea piu' sottile (1 pixel)
    ''' </summary>
    Public Property Spessore As Single
        Get
            Return m_sp
        End Get
        Set(ByVal value As Single)
            m_sp = value
        End Set
    End Property
    ''' <summary>
    ''' Lunghezze alterne di tratto pieno e vuoto; Nothing o vuoto per linea continua
    ''' </summary>
    Public Property Tratteggio As Single()
        Get
            Return m_tr
        End Get
        Set(ByVal value As Single())
            m_tr = value
        End Set
    End Property
#End Region

End Class
