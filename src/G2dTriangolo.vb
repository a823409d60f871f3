''' <summary>
''' Triangolo piano
''' </summary>
<Serializable()> _
Public Class G2dTriangolo

#Region "Campi"
    Private m_v(2) As G2dPunto
#End Region

#Region "Costruttori"
    ''' <summary>
    ''' Triangolo di vertici p0, p1, p2
    ''' </summary>
    Public Sub New(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto, ByVal p2 As G2dPunto)
        m_v(0) = p0
        m_v(1) = p1
        m_v(2) = p2
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Vertice i-esimo (0, 1 o 2)
    ''' </summary>
    Public Property Vertice(ByVal i As Integer) As G2dPunto
        Get
            Return m_v(i)
        End Get
        Set(ByVal value As G2dPunto)
            m_v(i) = value
        End Set
    End Property
#End Region

End Class
