''' <summary>
''' Classe che integra una funzione usando la formula della somma.
''' </summary>
Public NotInheritable Class MatFunIntSomma
    Inherits MatFunzioneInt

    Public Sub New()
        Me.New(100, 10.0, 1.0)
    End Sub

    ''' <summary>
    ''' The settings are not cross-checked against each other: if imin exceeds imax, only the first
    ''' matching branch of Integra applies.
    ''' </summary>
    Public Sub New(ByVal inum As Integer, ByVal imax As Double, ByVal imin As Double)
        MyBase.New()
        m_inum = inum
        m_imax = imax
        m_imin = imin
    End Sub

    Public Sub New(ByVal o As MatFunIntSomma)
        MyBase.New(o)
        m_inum = o.m_inum
        m_imax = o.m_imax
        m_imin = o.m_imin
    End Sub

    ''' <summary>
    ''' Specifica il numero totale di intervalli che deve avere il percorso di integrazione.
    ''' </summary>
    Public Property NumIntervalli() As Integer
        Get
            Return m_inum
        End Get
        Set(ByVal value As Integer)
            m_inum = value
        End Set
    End Property

    ''' <summary>
    ''' Specifica la massima ampiezza che singolo intervallo può avere all'interno dell'intervallo di integrazione.
    ''' </summary>
    Public Property MaxIntervallo() As Double
        Get
            Return m_imax
        End Get
        Set(ByVal value As Double)
            m_imax = value
        End Set
    End Property

    ''' <summary>
    ''' Specifica la minima ampiezza che singolo intervallo può avere all'interno dell'intervallo di integrazione.
    ''' </summary>
    ''' <value>Minima ampiezza di singolo intervallo.</value>
    Public Property MinIntervallo() As Double
        Get
            Return m_imin
        End Get
        Set(ByVal value As Double)
            m_imin = value
        End Set
    End Property

    ''' <summary>
    ''' Integra su un intervallo di una funzione <paramref name="fun"/>.
    ''' </summary>
    ''' <param name="a">Estremo iniziale dell'intervallo.</param>
    ''' <param name="b">Estremo finale dell'intervallo.</param>
    ''' <param name="fun">Funzione da integrare.</param>
    Public Overrides Function Integra(ByVal a As Double, ByVal b As Double, ByVal fun As IMatFunzione) As Double
        ' Midpoint rule: inum intervals of width ival, each sampled at its centre. For b < a, ival
        ' is negative and so is the result; a = b gives 0 for finite f.
        Dim inum As Integer
        Dim ival As Double
        Dim i As Integer
        Dim x As Double
        Dim r As Double
        Dim yi As Double

        inum = m_inum
        ival = (b - a) / inum
        ' The count is recomputed from the width limit, rounded up for the maximum and down (at
        ' least 1) for the minimum, so the final width stays within the limit: span 25 with max
        ' 10 gives 2.5, rounded to 3, width 8.33.
        If Math.Abs(ival) > m_imax Then
            inum = Convert.ToInt32(Math.Ceiling(Math.Abs((b - a) / m_imax)))
            ival = (b - a) / inum
        ElseIf Math.Abs(ival) < m_imin Then
            inum = Math.Max(1, Convert.ToInt32(Math.Floor(Math.Abs((b - a) / m_imin))))
            ival = (b - a) / inum
        End If

        r = 0
        x = a + 0.5 * ival
        For i = 0 To inum - 1
            yi = fun.Valore(x)
            r = r + yi * ival
            x = x + ival
        Next
        Return r
    End Function

    Private m_inum As Integer
    Private m_imax As Double
    Private m_imin As Double

End Class
