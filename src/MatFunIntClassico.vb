''' <summary>
''' Classe che integra una funzione usando un algoritmo di integrazione classico.<para/>
''' Gli algoritmi per l'integrazione di una funzione f(x) in [x1,x2] possono essere evidenziati come segue:<para/>
''' - Formula dei trapezi:<para/>
'''   formula: (x2-x1)*(0.5*f(x1)+0.5*f(x2))<para/>
''' - Formula di Simpson a 3 valori di x:<para/>
'''   formula: h*(1/3*f(x1)+4/3*f(x1+h)+1/3*f(x3))<para/>
'''            h=(x3-x1)/2<para/>
''' - Formula di Simpson a 4 valori di x (Tre Ottavi):<para/>
'''   formula: 3h/8*(1*f(x1)+3*f(x1+h)+3*f(x1+2h)+1*f(x4))<para/>
'''            h=(x4-x1)/3<para/>
''' - Formula di Boole (Bode) a 5 valori di x:<para/>
'''   formula: 4h/90*(7*f(x1)+32*f(x1+h)+12*f(x1+2h)+32*f(x1+3h)+7*f(x1+4h))<para/>
'''            h=(x5-x1)/4<para/>
''' - Estensione formula dei trapezi:<para/>
'''            Si esegue la formula dei trapezi ed estendendo il numero di intervalli<para/>
'''            in cui il segmento di integrazione è suddiviso, il valore dell'integrale<para/>
'''            diventa quello di una Somma Finita:<para/>
'''   formula: [0.5*f(x1+0*h) + 1*f(x1+1*h) + ... + 1*f(x1+(n-3)*h) + 1*f(x1+(n-2)*h) + 0.5*f(xn)]*h<para/>
'''            h=(xn-x1)/(n-1)<para/>
'''            la formula si sviluppa su n punti (che danno luogo a (n-1) intervalli).<para/>
''' - Estensione formula di Simpson:<para/>
'''            Si esegue la formula di Simpson a tre valori (ma il primo valore di x (x1)<para/>
'''            ha peso 1/3, i valori intermedi di peso 4/3 e 2/3 alternativamente e<para/>
'''            l'ultimo valore xn ha 1/3). Si esegue la formula ed estendendo il numero di intervalli<para/>
'''            in cui il segmento di integrazione è suddiviso, il valore dell'integrale<para/>
'''            diventa quello di una Somma Finita:<para/>
'''   formula: [1/3*f(x1+0*h) + 4/3*f(x1+1*h) + 2/3*f(x1+2*h) + ... + 4/3*f(x1+(n-2)*h) + 1/3*f(xn)]*h<para/>
'''            h=(xn-x1)/(n-1)<para/>
'''            la formula si sviluppa su n punti (che danno luogo a (n-1) intervalli).<para/>
''' </summary>
Public NotInheritable Class MatFunIntClassico
    Inherits MatFunzioneInt

    Public Sub New()
        ' Defaults: two-point trapezoid, 10 points for the extended rules, step 1.0, and the point
        ' count is taken from EsteseNumero rather than from the step.
        Me.New(TipoFormula.Trapezoidale2, 10, 1.0, False)
    End Sub

    ''' <summary>
    ''' est_cp selects how the extended rules pick their point count: True derives it from est_h,
    ''' False uses est_n. No property exposes it, so it is fixed after construction.
    ''' </summary>
    Public Sub New(ByVal frm As TipoFormula, ByVal est_n As Integer, ByVal est_h As Double, ByVal est_cp As Boolean)
        MyBase.New()
        m_frm = frm
        m_est_n = est_n
        m_est_h = est_h
        m_est_cp = est_cp
    End Sub

    Public Sub New(ByVal o As MatFunIntClassico)
        MyBase.New(o)
        m_frm = o.m_frm
        m_est_n = o.m_est_n
        m_est_h = o.m_est_h
        m_est_cp = o.m_est_cp
    End Sub

    ''' <summary>
    ''' Tipo della formula di integrazione da utilizzare.
    ''' </summary>
    Public Property Formula() As TipoFormula
        Get
            Return m_frm
        End Get
        Set(ByVal value As TipoFormula)
            m_frm = value
        End Set
    End Property

    ''' <summary>
    ''' Numero di intervalli con cui si estende un integrale in una somma finita.
    ''' </summary>
    Public Property EsteseNumero() As Integer
        Get
            Return m_est_n
        End Get
        Set(ByVal value As Integer)
            m_est_n = value
        End Set
    End Property

    ''' <summary>
    ''' Larghezza degli intervalli con cui si estende un integrale in una somma finita.
    ''' </summary>
    Public Property EstesePasso() As Double
        Get
            Return m_est_h
        End Get
        Set(ByVal value As Double)
            m_est_h = value
        End Set
    End Property

    Private Function IntTrapezoidale2(ByVal x1 As Double, ByVal x2 As Double, ByRef fun As IMatFunzione) As Double
        Dim h As Double
        Dim f1 As Double
        Dim f2 As Double
        h = x2 - x1
        f1 = fun.Valore(x1)
        f2 = fun.Valore(x2)
        Return (0.5 * f1 + 0.5 * f2) * h
    End Function

    Private Function IntSimpson3(ByVal x1 As Double, ByVal x3 As Double, ByRef fun As IMatFunzione) As Double
        Dim h As Double
        Dim x2 As Double
        Dim f1 As Double
        Dim f2 As Double
        Dim f3 As Double
        h = 0.5 * (x3 - x1)
        x2 = x1 + h
        f1 = fun.Valore(x1)
        f2 = fun.Valore(x2)
        f3 = fun.Valore(x3)
        Return (1.0 / 3 * f1 + 4.0 / 3 * f2 + 1.0 / 3 * f3) * h
    End Function

    Private Function IntSimpson4(ByVal x1 As Double, ByVal x4 As Double, ByRef fun As IMatFunzione) As Double
        Dim h As Double
        Dim x2 As Double
        Dim x3 As Double
        Dim f1 As Double
        Dim f2 As Double
        Dim f3 As Double
        Dim f4 As Double
        h = (x4 - x1) / 3
        x2 = x1 + h
        x3 = x4 - h
        f1 = fun.Valore(x1)
        f2 = fun.Valore(x2)
        f3 = fun.Valore(x3)
        f4 = fun.Valore(x4)
        ' 0.375 and 1.125 are 3/8 and 9/8, the 3h/8*(1,3,3,1) weights with h factored out.
        Return (0.375 * f1 + 1.125 * f2 + 1.125 * f3 + 0.375 * f4) * h
    End Function

    Private Function IntBode5(ByVal x1 As Double, ByVal x5 As Double, ByRef fun As IMatFunzione) As Double
        Dim h As Double
        Dim x2 As Double
        Dim x3 As Double
        Dim x4 As Double
        Dim f1 As Double
        Dim f2 As Double
        Dim f3 As Double
        Dim f4 As Double
        Dim f5 As Double
        h = (x5 - x1) / 4
        x2 = x1 + h
        x3 = x1 + 2 * h
        x4 = x1 + 3 * h
        f1 = fun.Valore(x1)
        f2 = fun.Valore(x2)
        f3 = fun.Valore(x3)
        f4 = fun.Valore(x4)
        f5 = fun.Valore(x5)
        ' The 4h/90*(7,32,12,32,7) weights with h factored out: 28/90 = 14/45, 128/90 = 64/45,
        ' 48/90 = 8/15.
        Return (14.0 / 45 * f1 + 64.0 / 45 * f2 + 8.0 / 15 * f3 + 64.0 / 45 * f4 + 14.0 / 45 * f5) * h
    End Function

    ''' <summary>
    ''' Returns the number of sample points n (n-1 intervals), never less than 2. With m_est_cp the
    ''' step m_est_h is an upper bound: span 10 and step 3 give floor(3.33)+2 = 5 points, actual
    ''' step 2.5. A span at or below the step, including a reversed range, gives 2 points.
    ''' </summary>
    Private Function EsteseNumUsa(ByVal x1 As Double, ByVal xn As Double) As Integer
        Dim r As Integer
        r = 0
        If m_est_cp Then
            Dim c1 As Double
            c1 = xn - x1
            If c1 <= m_est_h Then
                r = 2
            Else
                ' A zero or very small step pushes the quotient past Int32 range, and
                ' Convert.ToInt32 then throws OverflowException.
                r = Convert.ToInt32(Math.Floor(c1 / m_est_h)) + 2
            End If
        Else
            ' EsteseNumero is used here as a point count, not an interval count; values below 2
            ' are raised to 2.
            If m_est_n < 2 Then
                r = 2
            Else
                r = m_est_n
            End If
        End If
        Return r
    End Function

    ''' <summary>
    ''' Composite trapezoid over n points: the end points weigh 0.5, interior points 1. With n = 2
    ''' the loop is empty and the result equals IntTrapezoidale2.
    ''' </summary>
    Private Function IntTrapezoidaleN(ByVal x1 As Double, ByVal xn As Double, ByRef fun As IMatFunzione) As Double
        Dim k As Integer
        Dim n As Integer
        Dim xk As Double
        Dim h As Double
        Dim f As Double
        Dim r As Double
        n = EsteseNumUsa(x1, xn)
        h = (xn - x1) / (n - 1)
        f = fun.Valore(x1)
        r = 0.5 * f
        f = fun.Valore(xn)
        r = r + 0.5 * f
        For k = 1 To n - 2
            ' Each point is computed as x1 + h*k rather than by accumulation, so rounding does not
            ' build up along the range.
            xk = x1 + h * k
            f = fun.Valore(xk)
            r = r + f
        Next
        r = r * h
        Return r
    End Function

    ''' <summary>
    ''' Composite Simpson over n points. The weights add up to the span only for odd n: n = 5 gives
    ''' 1/3, 4/3, 2/3, 4/3, 1/3, total 4, and 4*h equals the span. An even n is raised by one.
    ''' </summary>
    Private Function IntSimpsonN(ByVal x1 As Double, ByVal xn As Double, ByRef fun As IMatFunzione) As Double
        Dim k As Integer
        Dim n As Integer
        Dim xk As Double
        Dim h As Double
        Dim f As Double
        Dim r As Double
        Dim k2 As Double
        Dim k3 As Double
        n = EsteseNumUsa(x1, xn)
        If n Mod 2 = 0 Then n = n + 1
        h = (xn - x1) / (n - 1)
        f = fun.Valore(x1)
        r = 1.0 / 3 * f
        f = fun.Valore(xn)
        r = r + 1.0 / 3 * f
        k2 = 1.0 / 3
        For k = 1 To n - 2
            xk = x1 + h * k
            f = fun.Valore(xk)
            ' k2 alternates +1/3 and -1/3, so k3 is 4/3 for odd k and 2/3 for even k.
            k3 = 1 + k2
            r = r + k3 * f
            k2 = -k2
        Next
        r = r * h
        Return r
    End Function

    ''' <summary>
    ''' Integra su un intervallo di una funzione <paramref name="fun"/>.
    ''' </summary>
    ''' <param name="a">Estremo iniziale dell'intervallo.</param>
    ''' <param name="b">Estremo finale dell'intervallo.</param>
    ''' <param name="fun">Funzione da integrare.</param>
    Public Overrides Function Integra(ByVal a As Double, ByVal b As Double, ByVal fun As IMatFunzione) As Double
        Select Case m_frm
            Case TipoFormula.Trapezoidale2
                Return IntTrapezoidale2(a, b, fun)
            Case TipoFormula.Simpson3
                Return IntSimpson3(a, b, fun)
            Case TipoFormula.Simpson4
                Return IntSimpson4(a, b, fun)
            Case TipoFormula.Bode5
                Return IntBode5(a, b, fun)
            Case TipoFormula.TrapezoidaleN
                Return IntTrapezoidaleN(a, b, fun)
            Case TipoFormula.SimpsonN
                Return IntSimpsonN(a, b, fun)
        End Select
        ' Reached only for a value outside TipoFormula; the integral is then 0.
        Return 0
    End Function

    Private m_frm As TipoFormula
    Private m_est_n As Integer
    Private m_est_h As Double
    Private m_est_cp As Boolean

    <Serializable()> _
    Public Enum TipoFormula
        Trapezoidale2
        Simpson3
        Simpson4
        Bode5
        TrapezoidaleN
        SimpsonN
    End Enum

End Class
