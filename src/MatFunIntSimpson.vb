''' <summary>
''' Classe che integra una funzione usando il metodo di Simpson.
''' </summary>
Public NotInheritable Class MatFunIntSimpson
    Inherits MatFunzioneInt

    Public Sub New()
        ' Defaults: relative tolerance 1e-6, at most 20 stages, closed integration, and limit 0,
        ' so only exact zeros satisfy the absolute test.
        Me.New(0.000001, 20, False, 0)
    End Sub

    Public Sub New(ByVal eps As Double, ByVal jmax As Integer, ByVal iap As Boolean, ByVal lim As Double)
        MyBase.New()
        m_eps = eps
        m_jmax = jmax
        m_iap = iap
        m_lim = lim
    End Sub

    Public Sub New(ByVal o As MatFunIntSimpson)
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
    ''' Builds Simpson estimates from successive trapezoid stages. Returns 0 if no stage passes the
    ''' test within m_jmax, and always when m_jmax is 5 or less; a caller cannot tell this from a
    ''' true zero integral.
    ''' </summary>
    Private Function IntegraChiuso(ByVal a As Double, ByVal b As Double, ByVal fun As IMatFunzione) As Double
        Dim j As Integer
        Dim s As Double
        Dim os As Double
        Dim st As Double
        Dim ost As Double
        os = 0
        ost = 0
        For j = 1 To m_jmax
            st = MatFunz.IntegraTrapezoidale(fun, a, b, j)
            ' 4/3*st - 1/3*ost cancels the leading h² error term when the step halves between
            ' stages. At j = 1 ost is 0, so s is not yet an estimate; the j > 5 gate keeps it out
            ' of the test.
            s = (4 * st - ost) / 3
            If j > 5 Then
                ' Stops on a small relative change, or when both estimates are within m_lim of
                ' zero, where a relative test could never pass.
                If (Math.Abs(s - os) < m_eps * Math.Abs(os)) Or _
                   ((Math.Abs(s) <= m_lim) And (Math.Abs(os) <= m_lim)) Then
                    Return s
                End If
            End If
            os = s
            ost = st
        Next
        Return 0
    End Function

    Private Function IntegraAperto(ByVal a As Double, ByVal b As Double, ByVal fun As IMatFunzione) As Double
        Dim j As Integer
        Dim s As Double
        Dim os As Double
        Dim st As Double
        Dim ost As Double
        os = 0
        ost = 0
        For j = 1 To m_jmax
            st = MatFunz.IntegraPuntoMedio(fun, a, b, j)
            ' 9/8*st - 1/8*ost cancels the leading h² error term when the step is divided by 3
            ' between stages.
            s = (9 * st - ost) / 8
            If j > 5 Then
                If (Math.Abs(s - os) < m_eps * Math.Abs(os)) Or _
                    ((Math.Abs(s) <= m_lim) And (Math.Abs(os) <= m_lim)) Then
                    Return s
                End If
            End If
            os = s
            ost = st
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
