''' <summary>
''' Polilinea piana aperta, data dalla lista ordinata dei vertici
''' </summary>
<Serializable()> _
Public Class G2dPolilinea

#Region "Campi"
    Private m_v() As G2dPunto
#End Region

#Region "Costruttori"
    ''' <summary>
    ''' Polilinea di n vertici nell'origine, da assegnare per indice
    ''' </summary>
    Public Sub New(ByVal n As Integer)
        ReDim m_v(n - 1)
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Numero dei vertici
    ''' </summary>
    Public ReadOnly Property NumVertici As Integer
        Get
            Return m_v.Length
        End Get
    End Property
    ''' <summary>
    ''' Vertice i-esimo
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
