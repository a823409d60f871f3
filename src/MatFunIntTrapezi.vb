''' <summary>
''' Classe che integra una funzione usando il metodo dei trapezi.
''' </summary>
Public NotInheritable Class MatFunIntTrapezi
    Inherits MatFunzioneInt

    Public Sub New()
        ' Defaults: relative tolerance 1e-6, at most 20 stages, closed integration, limit 0.
        Me.New(0.000001, 20, False, 0)
    End Sub

    Public Sub New(ByVal eps As Double, ByVal jmax As Integer, ByVal iap As Boolean, ByVal lim As Double)
        MyBase.New()
        m_eps = eps
        m_jmax = jmax
        m_iap = iap
        m_lim = lim
    End Sub

    Public Sub New(ByVal o As MatFunIntTrapezi)
        MyBase.New(o)
        m_eps = o.m_eps
        m_jmax = o.m_jmax
        m_iap = o.m_iap
        m_lim = o.m_lim
    End Sub

    ''' <summary>
    ''' Valore limite del rapporto tra gli integrali su due iterazioni successive (l'integrazione si arresta
    ''' quando tale rapporto è inferiore all'epsilon).
    ''' </summary>
    Public Property PrecRapporto() As Double
        Get
            Return m_eps
        End Get
        Set(ByVal value As Double)
            m_eps = value
        End Set
    End Property

    ''' <summary>
    ''' Valore limite dell'integrale per il quale l'integrazione si arresta (anche) se inferiore a esso.
    ''' </summary>
    Public Property PrecLimite() As Double
        Get
            Return m_lim
        End Get
        Set(ByVal value As Double)
            m_lim = value
        End Set
    End Property

    ''' <summary>
    ''' Numero massimo di iterazioni.
    ''' </summary>
    Public Property MaxIter() As Integer
        Get
            Return m_jmax
        End Get
        Set(ByVal value As Integer)
            m_jmax = value
        End Set
    End Property

    ''' <summary>
    ''' Specifica se l'integrazione deve essere aperta.
    ''' </summary>
    Public Property IntAperto() As Boolean
        Get
            Return m_iap
        End Get
        Set(ByVal value As Boolean)
            m_iap = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first stage, from the sixth onward, whose change from the previous stage passes
    ''' the test. Returns 0 if none does within m_jmax, and always when m_jmax is 5 or less.
    ''' </summary>
    Private Function IntegraChiuso(ByVal a As Double, ByVal b As Double, ByVal fun As IMatFunzione) As Double
        Dim j As Integer
        Dim s As Double
        Dim os As Double
        os = 0
        For j = 1 To m_jmax
            s = MatFunz.IntegraTrapezoidale(fun, a, b, j)
            If j > 5 Then
                ' When os is 0 the relative test can never pass; the m_lim test covers integrals
                ' at or near zero.
                If (Math.Abs(s - os) < m_eps * Math.Abs(os)) Or _
                   ((Math.Abs(s) <= m_lim) And (Math.Abs(os) <= m_lim)) Then
                    Return s
                End If
            End If
            os = s
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Same stopping rule and same 0 result on failure as IntegraChiuso, using IntegraPuntoMedio
    ''' stages.
    ''' </summary>
    Private Function IntegraAperto(ByVal a As Double, ByVal b As Double, ByVal fun As IMatFunzione) As Double
        Dim j As Integer
        Dim s As Double
        Dim os As Double
        os = 0
        For j = 1 To m_jmax
            s = MatFunz.IntegraPuntoMedio(fun, a, b, j)
            If j > 5 Then
                If (Math.Abs(s - os) < m_eps * Math.Abs(os)) Or _
                    ((Math.Abs(s) <= m_lim) And (Math.Abs(os) <= m_lim)) Then
                    Return s
                End If
            End If
            os = s
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Integra su un intervallo di una funzione <paramref name="fun"/>.
    ''' </summary>
    ''' <param name="a">Estremo iniziale dell'intervallo.</param>
    ''' <param name="b">Estremo finale dell'intervallo.</param>
    ''' <param name="fun">Funzione da integrare.</param>
    Public Overrides Function Integra(ByVal a As Double, ByVal b As Double, ByVal fun As IMatFunzione) As Double
        If m_iap Then
            Return IntegraAperto(a, b, fun)
        End If
        Return IntegraChiuso(a, b, fun)
    End Function

    Private m_eps As Double
    Private m_jmax As Integer
    Private m_iap As Boolean
    Private m_lim As Double

End Class
