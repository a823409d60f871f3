''' <summary>
''' Arco di circonferenza percorso in senso antiorario dal punto iniziale al punto finale
''' </summary>
<Serializable()> _
Public Class G2dArco

#Region "Campi"
    Private m_c As G2dPunto
    Private m_pi As G2dPunto
    Private m_pf As G2dPunto
#End Region

#Region "Costruttori"
    ''' <summary>
    ''' Arco di centro c da pIni a pFin in senso antiorario
    ''' </summary>
    Public Sub New(ByVal c As G2dPunto, ByVal pIni As G2dPunto, ByVal pFin As G2dPunto)
        m_c = c
        m_pi = pIni
        m_pf = pFin
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Centro
    ''' </summary>
    Public ReadOnly Property Centro As G2dPunto
        Get
            Return m_c
        End Get
    End Property
    ''' <summary>
    ''' Punto iniziale
    ''' </summary>
    Public ReadOnly Property PuntoIniziale As G2dPunto
        Get
            Return m_pi
        End Get
    End Property
    ''' <summary>
    ''' Punto finale
    ''' </summary>
    Public ReadOnly Property PuntoFinale As G2dPunto
        Get
            Return m_pf
        End Get
    End Property
#End Region

#Region "Metodi"
    ''' <summary>
    ''' Angolo spazzato dall'arco (in (0, 2 pi] radianti) moltiplicato per il fattore di unita' k (1 = radianti)
    ''' </summary>
    Public Function Angolo(ByVal k As Double) As Double
        Dim a As Double = G2d.Angolo(m_pi, m_pf, m_c)
        If a <= 0.0 Then a += 2.0 * Math.PI
        Return k * a
    End Function
#End Region

End Class
