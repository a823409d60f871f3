''' <summary>
''' Segmento piano
''' </summary>
<Serializable()> _
Public Class G2dSegmento

#Region "Campi"
    Private m_p0 As G2dPunto
    Private m_p1 As G2dPunto
#End Region

#Region "Costruttori"
    ''' <summary>
    ''' Segmento da p0 a p1
    ''' </summary>
    Public Sub New(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto)
        m_p0 = p0
        m_p1 = p1
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Punto iniziale
    ''' </summary>
    Public ReadOnly Property p0 As G2dPunto
        Get
            Return m_p0
        End Get
    End Property
    ''' <summary>
    ''' Punto finale
    ''' </summary>
    Public ReadOnly Property p1 As G2dPunto
        Get
            Return m_p1
        End Get
    End Property
#End Region

End Class
