''' <summary>
''' Vista di un disegno: scala (pixel per unita' del modello) e posizione in pixel dell'origine
''' del modello; l'asse y dei pixel e' rivolto verso il basso
''' </summary>
Friend Class CadVista

#Region "Campi"
    Private m_s As Double = 1.0
    Private m_ox As Double = 0.0
    Private m_oy As Double = 0.0
#End Region

#Region "Costruttori"
    Friend Sub New(ByVal s As Double, ByVal ox As Double, ByVal oy As Double)
        m_s = s
        m_ox = ox
        m_oy = oy
    End Sub
    ''' <summary>
    ''' Vista che centra la finestra del modello (x0, y0)-(x1, y1) nel rettangolo r di pixel alla
    ''' scala piu' grande che la contiene; una finestra nulla e' mostrata alla scala 1
    ''' </summary>
    Friend Shared Function Adatta(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal r As Rectangle) As CadVista
        Dim dx As Double = Math.Abs(x1 - x0)
        Dim dy As Double = Math.Abs(y1 - y0)
        Dim w As Double = Math.Max(r.Width - 1, 1)
        Dim h As Double = Math.Max(r.Height - 1, 1)
        Dim s As Double
        If dx <= 0 AndAlso dy <= 0 Then
            s = 1.0
        ElseIf dx <= 0 Then
            s = h / dy
        ElseIf dy <= 0 Then
            s = w / dx
        Else
            s = Math.Min(w / dx, h / dy)
        End If
        Dim xc As Double = 0.5 * (x0 + x1)
        Dim yc As Double = 0.5 * (y0 + y1)
        Return New CadVista(s, r.X + 0.5 * w - s * xc, r.Y + 0.5 * h + s * yc)
    End Function
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Pixel per unita' del modello
    ''' </summary>
    Friend ReadOnly Property Scala As Double
        Get
            Return m_s
        End Get
    End Property
    Friend ReadOnly Property OrigineX As Double
        Get
            Return m_ox
        End Get
    End Property
    Friend ReadOnly Property OrigineY As Double
        Get
            Return m_oy
        End Get
    End Property
#End Region

#Region "Conversioni"
    Friend Function Form(ByVal p As G2dPunto) As PointF
        Return Form(p.x, p.y)
    End Function
    Friend Function Form(ByVal x As Double, ByVal y As Double) As PointF
        Return New PointF(CSng(Limita(m_ox + m_s * x)), CSng(Limita(m_oy - m_s * y)))
    End Function
    Friend Function Reale(ByVal px As Double, ByVal py As Double) As G2dPunto
        Return New G2dPunto((px - m_ox) / m_s, (m_oy - py) / m_s)
    End Function
    ''' <summary>
    ''' Lunghezza in pixel di una lunghezza del modello
    ''' </summary>
    Friend Function Pixel(ByVal l As Double) As Single
        Return CSng(Limita(l * m_s))
    End Function
    ''' <summary>
    ''' GDI+ non disegna coordinate troppo grandi: le tiene entro un milione di pixel
    ''' </summary>
    Private Shared Function Limita(ByVal v As Double) As Double
        If Double.IsNaN(v) Then Return 0
        Return Math.Max(-1000000.0, Math.Min(1000000.0, v))
    End Function
#End Region

End Class
