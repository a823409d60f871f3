''' <summary>
''' Trasformazione rigida del piano: rotazione attorno a un punto seguita da traslazione
''' </summary>
<Serializable()> _
Public Class G2dTrasf

#Region "Campi"
    Private m_cos As Double = 1.0
    Private m_sin As Double = 0.0
    Private m_x0 As Double = 0.0
    Private m_y0 As Double = 0.0
    Private m_dx As Double = 0.0
    Private m_dy As Double = 0.0
#End Region

#Region "Costruttori"
    ''' <summary>
    ''' Traslazione di (dx, dy)
    ''' </summary>
    Public Sub New(ByVal dx As Double, ByVal dy As Double)
        m_dx = dx
        m_dy = dy
    End Sub
    ''' <summary>
    ''' Rotazione dell'angolo teta (radianti, antiorario) attorno al punto (x0, y0)
    ''' </summary>
    Public Sub New(ByVal teta As Double, ByVal x0 As Double, ByVal y0 As Double)
        m_cos = Math.Cos(teta)
        m_sin = Math.Sin(teta)
        m_x0 = x0
        m_y0 = y0
    End Sub
#End Region

#Region "Metodi"
    ''' <summary>
    ''' Punto trasformato
    ''' </summary>
    Public Function Trasforma(ByVal p As G2dPunto) As G2dPunto
        Dim x As Double = p.x - m_x0
        Dim y As Double = p.y - m_y0
        Return New G2dPunto(m_x0 + m_cos * x - m_sin * y + m_dx, m_y0 + m_sin * x + m_cos * y + m_dy)
    End Function
    ''' <summary>
    ''' Lunghezza trasformata: una trasformazione rigida la lascia invariata
    ''' </summary>
    Public Function Trasforma(ByVal l As Double) As Double
        Return l
    End Function
#End Region

End Class
