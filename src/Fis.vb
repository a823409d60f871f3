''' <summary>
''' Libreria per la gestione della fisica
''' </summary>
Public Module Fis

#Region "Costanti"
    ''' <summary>
    ''' Standard gravity, exact by definition.
    ''' </summary>
    Private Const m_gn As Double = 9.80665
    Private Const m_G As Double = 6.67428E-11
    ''' <summary>
    ''' Speed of light in vacuum, exact by definition of the metre.
    ''' </summary>
    Private Const m_c As Double = 299792458

    ''' <summary>
    ''' accelerazione standard di gravità [m/s^2]
    ''' </summary>
    Public ReadOnly Property gn As Double
        Get
            Return m_gn
        End Get
    End Property

    ''' <summary>
    ''' costante di gravitazione universale [m^3/kg/s^2]
    ''' </summary>
    Public ReadOnly Property G As Double
        Get
            Return m_G
        End Get
    End Property

    ''' <summary>
    ''' velocità della luce  [m/s]
    ''' </summary>
    Public ReadOnly Property c As Double
        Get
            Return m_c
        End Get
    End Property
#End Region

#Region "Moto monodimensionale"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Moto monodimensionale
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    ''' <summary>
    ''' Calcola posizione e velocità per un moto uniformemente accelerato
    ''' </summary>
    Public Sub MotoUniAccelerato(s0 As Double, v0 As Double, a As Double, t As Double, ByRef s As Double, ByRef v As Double)
        ' Valid for any t, negative values included, which run the motion backward. Example:
        ' s0 = 0, v0 = 2, a = 4 and t = 3 give s = 24 and v = 14.
        s = s0 + v0 * t + 0.5 * a * t * t
        v = v0 + a * t
    End Sub

    ''' <summary>
    ''' Calcola posizione e velocità per un moto uniformemente accelerato con attrito viscoso lineare
    ''' </summary>
    ''' <param name="s0">posizione inizile</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="m">massa</param>
    ''' <param name="mu">coefficente d'attrito viscoso</param>
    ''' <param name="t">tempo</param>
    ''' <param name="s">posizione al tempo t</param>
    ''' <param name="v">velocità al tempo t</param>
    Public Sub MotoUniAcceleratoVisLin(s0 As Double, v0 As Double, a As Double, m As Double, mu As Double, t As Double, ByRef s As Double, ByRef v As Double)
        ' Zero or negative mu means no drag. The plain law is also the limit of the drag
        ' formulas as tau grows, and this branch keeps m / mu from dividing by zero.
        If (mu <= 0) Then
            MotoUniAccelerato(s0, v0, a, t, s, v)

        Else
            ' tau is the drag time constant. The formulas below expect m > 0, so that tau is
            ' positive and expf stays between 0 and 1 for t >= 0.
            Dim tau As Double = m / mu
            Dim tau2 As Double = tau ^ 2
            Dim expf As Double = Math.Exp(-t / tau)

            ' Closed form of s'' = a - s'/tau with s(0) = s0 and s'(0) = v0. The drag is mu
            ' times velocity, divided by m. Example: m = 4 and mu = 2 give tau = 2. With a =
            ' 1, v0 = 0, s0 = 0 and t = 2, expf = e^-1 ≈ 0.368, so s ≈ (-0.632)*4 + 2*2 ≈
            ' 1.472.
            s = ((expf - 1) * tau2 + tau * t) * a + tau * (1 - expf) * v0 + s0
            ' Speed tends to the limit a*tau as t grows, while the share due to v0 decays by
            ' expf. In the example above v ≈ 2*0.632 ≈ 1.264, still below the limit of 2.
            v = tau * (1 - expf) * a + expf * v0
        End If

    End Sub

    ''' <summary>
    ''' Calcola l'istante t quando la posizione del moto uniformemente accelerato è pari a quella data
    ''' </summary>
    ''' <param name="s0">posizione inizile</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="s">posizione</param>
    ''' <param name="t0">istante 0 ha senso se ci sono soluzioni</param>
    ''' <param name="t1">istante 1  ha senso se ci sono soluzioni</param>
    ''' <returns>0 non soluzione
    ''' 1 una sola soluzione
    ''' 2 due soluzioni</returns>
    Public Function MotoUniAcceleratoPosizione(s0 As Double, v0 As Double, a As Double, s As Double, ByRef t0 As Double, ByRef t1 As Double) As Integer
        ' Exact test. Any non-zero a, however small, takes the quadratic path, where dividing
        ' by a tiny a can give very large roots.
        If (a = 0) Then
            ' moto uniforme
            t0 = 0
            t1 = 0
            ' A body with no speed and no acceleration never moves, so 0 is returned even when
            ' s equals s0.
            If (v0 = 0) Then
                Return 0
            End If
            ' This can be negative when the target lies behind the direction of motion. t1 is
            ' set equal to t0, so callers reading either one get the same value.
            t0 = (s - s0) / v0
            t1 = t0
            Return 1
        End If

        ' Discriminant of (a/2)*t^2 + v0*t + (s0 - s) = 0, with 4*(a/2) written as 2*a.
        ' Example: s0 = 0, v0 = 0, a = 2 and s = 4 give d = 16 and roots -2 and 2; indeed t^2
        ' = 4.
        Dim d As Double = v0 * v0 - 2 * a * (s0 - s)

        If (d < 0) Then
            ' non ci sono soluzioni
            t0 = 0
            t1 = 0
            Return 0
        End If

        ' Exact comparison with zero. A discriminant that rounding leaves slightly positive
        ' gives two nearly equal roots, and a slightly negative one gives none.
        If (d = 0) Then
            ' una soluzione possibile
            t0 = -v0 / a
            t1 = t0
            Return 1
        End If

        ' due soluzioni
        d = Math.Sqrt(d)
        ' t0 < t1 only when a > 0. With a < 0 the order is reversed, so callers must not
        ' assume that t0 is the earlier instant.
        t0 = (-v0 - d) / a
        t1 = (-v0 + d) / a
        Return 2
    End Function

    ''' <summary>
    ''' Calcola l'istante t quando la posizione del moto uniformemente accelerato è pari a quella data.<br/>
    ''' In caso che esistano due soluzioni viene restituit la severa minore di infinito
    ''' </summary>
    ''' <param name="s0">posizione inizile</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="s">posizione</param>
    ''' <returns>l'istante come significato precedente se non esiste ritorna +Infinity</returns>
    Public Function MotoUniAcceleratoPosizione(s0 As Double, v0 As Double, a As Double, s As Double) As Double
        Dim n As Integer
        Dim t0, t1 As Double
        ' Picks one root: the earliest non-negative one or, when both are negative, the one
        ' closest to zero. A negative result therefore means the position was reached only
        ' before time 0, and callers test for that.
        n = MotoUniAcceleratoPosizione(s0, v0, a, s, t0, t1)
        If (n = 0) Then
            ' +Infinity marks no solution, including a = 0 together with v0 = 0.
            Return Double.PositiveInfinity
        End If

        If (n = 1) Then
            ' A single root is returned as it is, even when negative.
            Return t0
        End If

        If (t0 < 0 AndAlso t1 < 0) Then
            Return Math.Max(t0, t1)
        End If

        If (t0 < 0) Then
            Return t1
        End If

        If (t1 < 0) Then
            Return t0
        End If

        ' Examples: roots -2 and 2 give 2, roots 1 and 3 give 1, and roots -3 and -1 give -1.
        ' Zero counts as non-negative.
        Return Math.Min(t0, t1)
    End Function

    ''' <summary>
    ''' istante in cui un moto velocità viene raggiunta una certa velcoità
    ''' </summary>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="v">velocità data </param>
    ''' <returns>l'istante cercato </returns>
    Public Function MotoUniAcceleratoVelocita(v0 As Double, a As Double, v As Double) As Double
        ' Time for the speed to go from v0 to v. Example: v0 = 6, a = -2 and v = 0 give 3.
        ' With a = 0 and v different from v0 the division yields an infinity, which callers
        ' test with Double.IsInfinity. A negative result means the speed was v before time 0.
        Return (v - v0) / a
    End Function

#End Region

#Region "Moto planare"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Moto 2d
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    ''' <summary>
    ''' Calcola posizione  per un moto uniformemente accelerato
    ''' </summary>
    ''' <param name="p0">posizione inizile</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="t">tempo</param>
    ''' <returns></returns>
    Public Function MotoUniAccelerato(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, t As Double) As G2dPunto
        Dim p As G2dPunto
        ' Each axis uses the scalar law independently.
        p = New G2dPunto(p0.x + v0.u * t + 0.5 * a.u * t * t, p0.y + v0.v * t + 0.5 * a.v * t * t)
        Return p
    End Function

    ''' <summary>
    ''' Calcola posizione  per un moto uniformemente accelerato  con attrito viscoso lineare
    ''' </summary>
    ''' <param name="p0">posizione inizile</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="m">massa</param>
    ''' <param name="mu">vettore coefficenti d'attrito viscoso</param>    
    ''' <param name="t">tempo</param>
    ''' <returns></returns>
    Public Function MotoUniAcceleratoVisLin(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, m As Double, mu As G2dVettore, t As Double) As G2dPunto
        Dim x, y As Double
        Dim vu, vv As Double ' velocità su la componente u , v
        ' Each axis has its own drag coefficient but all share m. The velocities are computed
        ' only because the scalar routine returns them.
        MotoUniAcceleratoVisLin(p0.x, v0.u, a.u, m, mu.u, t, x, vu)
        MotoUniAcceleratoVisLin(p0.y, v0.v, a.v, m, mu.v, t, y, vv)
        Dim p As G2dPunto = New G2dPunto(x, y)
        Return p
    End Function


    ''' <summary>
    ''' Calcola posizione  per un moto uniformemente accelerato
    ''' </summary>
    ''' <param name="p0">posizione inizile</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="t">tempo</param>
    ''' <returns></returns>
    Public Function MotoUniAccelerato(p0 As G3dPunto, v0 As G3dVettore, a As G3dVettore, t As Double) As G3dPunto
        Dim p As G3dPunto
        p = New G3dPunto(p0.x + v0.u * t + 0.5 * a.u * t * t, p0.y + v0.v * t + 0.5 * a.v * t * t, p0.z + v0.w * t + 0.5 * a.w * t * t)
        Return p

    End Function


    ''' <summary>
    ''' Calcola posizione  per un moto uniformemente accelerato con attrito viscoso lineare
    ''' </summary>
    ''' <param name="p0">posizione inizile</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="m">massa</param>
    ''' <param name="mu">vettore coefficenti d'attrito viscoso</param>    
    ''' <param name="t">tempo</param>
    ''' <returns></returns>
    Public Function MotoUniAcceleratoVisLin(p0 As G3dPunto, v0 As G3dVettore, a As G3dVettore, m As Double, mu As G3dVettore, t As Double) As G3dPunto
        Dim x, y, z As Double

        Dim vu, vv, vw As Double ' velocità su la componente u , v, w
        MotoUniAcceleratoVisLin(p0.x, v0.u, a.u, m, mu.u, t, x, vu)
        MotoUniAcceleratoVisLin(p0.y, v0.v, a.v, m, mu.v, t, y, vv)
        MotoUniAcceleratoVisLin(p0.z, v0.w, a.w, m, mu.w, t, z, vw)
        Dim p As G3dPunto = New G3dPunto(x, y, z)
        Return p

    End Function

    ''' <summary>
    ''' Calcola posizione e velocità per un moto uniformemente accelerato
    ''' </summary>
    ''' <param name="p0">posizione inizile</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="t">tempo</param>
    ''' <returns></returns>
    Public Sub MotoUniAccelerato(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, t As Double, ByRef pt As G2dPunto, ByRef vt As G2dVettore)
        pt = New G2dPunto(p0.x + v0.u * t + 0.5 * a.u * t * t, p0.y + v0.v * t + 0.5 * a.v * t * t)
        vt = New G2dVettore(v0.u + a.u * t, v0.v + a.v * t)
    End Sub

    ''' <summary>
    ''' Calcola posizione e velocità per un moto uniformemente accelerato con attrito viscoso lineare
    ''' </summary>
    ''' <param name="p0">posizione inizile</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="m">massa</param>
    ''' <param name="mu">vettore coefficenti d'attrito viscoso</param>
    ''' <param name="t">tempo</param>
    ''' <param name="pt">posizione raggiunta</param>
    ''' <param name="vt">velocità raggiunta</param>
    Public Sub MotoUniAcceleratoVisLin(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, m As Double, mu As G2dVettore, t As Double, ByRef pt As G2dPunto, ByRef vt As G2dVettore)
        Dim x, y, vu As Double
        Dim vv As Double
        MotoUniAcceleratoVisLin(p0.x, v0.u, a.u, m, mu.u, t, x, vu)
        MotoUniAcceleratoVisLin(p0.y, v0.v, a.v, m, mu.v, t, y, vv)
        ' Writes into the fields of pt and vt, where the drag-free overload assigns new
        ' instances.
        pt.x = x
        pt.y = y
        vt.u = vu
        vt.v = vv
    End Sub

    ''' <summary>
    ''' Calcola posizione e velocità per un moto uniformemente accelerato
    ''' </summary>
    ''' <param name="p0">posizione inizile</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="t">tempo</param>
    ''' <returns></returns>
    Public Sub MotoUniAccelerato(p0 As G3dPunto, v0 As G3dVettore, a As G3dVettore, t As Double, ByRef pt As G3dPunto, ByRef vt As G3dVettore)
        pt = New G3dPunto(p0.x + v0.u * t + 0.5 * a.u * t * t, p0.y + v0.v * t + 0.5 * a.v * t * t, p0.z + v0.w * t + 0.5 * a.w * t * t)
        vt = New G3dVettore(v0.u + a.u * t, v0.v + a.v * t, v0.w + a.w * t)
    End Sub

    ''' <summary>
    ''' Calcola posizione e velocità per un moto uniformemente accelerato con attrito viscoso lineare
    ''' </summary>
    ''' <param name="p0">posizione inizile</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="m">massa</param>
    ''' <param name="mu">vettore coefficenti d'attrito viscoso</param>
    ''' <param name="t">tempo</param>
    ''' <param name="pt">posizione raggiunta</param>
    ''' <param name="vt">velocità raggiunta</param>
    Public Sub MotoUniAcceleratoVisLin(p0 As G3dPunto, v0 As G3dVettore, a As G3dVettore, m As Double, mu As G3dVettore, t As Double, ByRef pt As G3dPunto, ByRef vt As G3dVettore)
        Dim x, y, z, vu As Double
        Dim vv As Double
        Dim vw As Double
        MotoUniAcceleratoVisLin(p0.x, v0.u, a.u, m, mu.u, t, x, vu)
        MotoUniAcceleratoVisLin(p0.y, v0.v, a.v, m, mu.v, t, y, vv)
        MotoUniAcceleratoVisLin(p0.z, v0.w, a.w, m, mu.w, t, z, vw)
        pt.x = x
        pt.y = y
        pt.z = z
        vt.u = vu
        vt.v = vv
        vt.w = vw
    End Sub

    ''' <summary>
    ''' Determina l'istante t in cui un corpo ha una traiettoria uniformemente accelerata(posizione parametro t, velocità 0)
    ''' interseca una retta
    ''' </summary>
    ''' <param name="p0">posizione all'istante t=0</param>
    ''' <param name="v0">velocità all'istante t=0</param>
    ''' <param name="a">accelerazione all'istante t=0</param>
    ''' <param name="pr">primo punto della retta</param>
    ''' <param name="vr">secondo punto della retta</param>
    ''' <param name="t0">primo istante soluzione</param>
    ''' <param name="t1">secondo istante soluzione</param>
    ''' <returns>numero di soluzioni 0 no soluzioni t0 e t1 non valgono,1una sola soluzione t0=t1, 2 due soluzioni t0 &lt; t1,
    ''' gli istanti trovati sono solo quelli con velcoità diversa da zero. se un instante trovato corrisponde ad un istante a velocità nulla non buon punto viene scartato</returns>
    Public Function MotoUniAcceleratoIntersecaRetta(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, pr As G2dPunto, vr As G2dVettore, ByRef t0 As Double, ByRef t1 As Double) As Integer
        ' The default prec is 1e-8.
        Return MotoUniAcceleratoIntersecaRetta(p0, v0, a, pr, vr, t0, t1, 0.00000001)
    End Function
    Public Function MotoUniAcceleratoIntersecaRetta(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, pr As G2dPunto, vr As G2dVettore, ByRef t0 As Double, ByRef t1 As Double, prec As Double) As Integer
        t0 = 0 : t1 = 0
        Dim d As Double
        ' The line condition is the 2D cross product (p(t) - pr) x vr = 0. aa, bb and cc are
        ' its t^2, t and constant terms, all multiplied by 2 to clear the 1/2 of the motion
        ' law. vr is used as the direction of the line.
        Dim aa As Double = a.u * vr.v - a.v * vr.u
        Dim bb As Double = -2 * v0.v * vr.u + 2 * v0.u * vr.v
        ' Example: p0 = (0,0), v0 = (0,2), a = (0,-2), pr = (0,1) and vr = (1,0) give aa = 2,
        ' bb = -4 and cc = 2. The discriminant is 0 and the single root is t = 1, when y = 2t
        ' - t^2 touches y = 1.
        Dim cc As Double = -2 * vr.u * p0.y + 2 * p0.x * vr.v - 2 * pr.x * vr.v + 2 * vr.u * pr.y

        ' prec is compared with unnormalised products, so its effect scales with the lengths
        ' of vr, v0 and a. aa near zero means the acceleration is parallel to the line or
        ' zero, and the equation becomes linear.
        If (Math.Abs(aa) <= prec) Then
            ' With neither acceleration nor velocity across the line, the body keeps a fixed
            ' distance from it. 0 is returned even when that distance is zero.
            If (Math.Abs(bb) <= prec) Then
                Return 0
            End If
            ' Single root of bb*t + cc = 0; it may be negative.
            t0 = -cc / bb
            t1 = t0
            Return 1
        End If

        d = bb * bb - 4 * aa * cc
        ' A discriminant just below zero returns 0 here, before the tolerance test below. That
        ' test only catches values between 0 and prec.
        If (d < 0) Then
            Return 0
        End If

        If (Math.Abs(d) <= prec) Then
            t0 = -bb / (2 * aa)
            t1 = t0
            Return 1
        End If

        d = Math.Sqrt(d)
        ' As in the 1D case, t0 < t1 only when aa > 0.
        t0 = (-bb - d) / (2 * aa)
        t1 = (-bb + d) / (2 * aa)
        Return 2
    End Function

    ''' <summary>
    ''' Determina l'istante t in cui un corpo ha una traiettoria uniformemente accelerata(posizione parametro t, velocità 0)
    ''' soggetto a forze di attrito viscoso lineare interseca una retta
    ''' </summary>
    ''' <param name="p0">posizione all'istante t=0</param>
    ''' <param name="v0">velocità all'istante t=0</param>
    ''' <param name="a">accelerazione all'istante t=0</param>
    ''' <param name="m">massa</param>
    ''' <param name="mu">vettore coefficenti d'attrito viscoso</param>
    ''' <param name="pr">primo punto della retta</param>
    ''' <param name="vr">secondo punto della retta</param>
    ''' <param name="t0">primo istante soluzione</param>
    ''' <param name="t1">secondo istante soluzione</param>
    ''' <returns>numero di soluzioni 0 no soluzioni t0 e t1 non valgono,1una sola soluzione t0=t1, 2 due soluzioni t0 &lt; t1,
    ''' gli istanti trovati sono solo quelli con velcoità diversa da zero. se un instante trovato corrisponde ad un istante a velocità nulla non buon punto viene scartato</returns>
    Public Function MotoUniAcceleratoVisLinIntersecaRetta(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, m As Double, mu As G2dVettore, pr As G2dPunto, vr As G2dVettore, ByRef t0 As Double, ByRef t1 As Double) As Integer
        ' The defaults are tmin = 1e-6 and prec = 1e-8. Instants before tmin are not searched.
        Return MotoUniAcceleratoVisLinIntersecaRetta(p0, v0, a, m, mu, pr, vr, t0, t1, 0.000001, 0.00000001)
    End Function
    ''' <summary>
    ''' Determina l'istante t in cui un corpo ha una traiettoria uniformemente accelerata(posizione parametro t, velocità 0)
    ''' soggetto a forze di attrito viscoso lineare interseca una retta
    ''' </summary>
    ''' <param name="p0">posizione all'istante t=0</param>
    ''' <param name="v0">velocità all'istante t=0</param>
    ''' <param name="a">accelerazione all'istante t=0</param>
    ''' <param name="m">massa</param>
    ''' <param name="mu">vettore coefficenti d'attrito viscoso</param>
    ''' <param name="pr">primo punto della retta</param>
    ''' <param name="vr">secondo punto della retta</param>
    ''' <param name="t0">primo istante soluzione</param>
    ''' <param name="t1">secondo istante soluzione</param>
    ''' <param name="tmin">istante minimo tra quelli accettabili</param>
    ''' <param name="prec">precisione utilizzzata</param>
    ''' <returns>numero di soluzioni 0 no soluzioni t0 e t1 non valgono,1una sola soluzione t0=t1, 2 due soluzioni t0 &lt; t1,
    ''' gli istanti trovati sono solo quelli con velcoità diversa da zero.  se un instante trovato corrisponde ad un istante a velocità nulla non buon punto viene scartato</returns>
    Public Function MotoUniAcceleratoVisLinIntersecaRetta(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, m As Double, mu As G2dVettore, pr As G2dPunto, vr As G2dVettore, ByRef t0 As Double, ByRef t1 As Double, tmin As Double, prec As Double) As Integer
        ' Works in two stages. The drag-free solution gives a first estimate. Then the signed
        ' distance of the drag trajectory from the line is searched for a zero, by bracketing
        ' and then Brent's method.
        Dim h As Integer
        Dim sl, y0, y1 As Double
        Dim ts As Double
        Dim ra, rb, rc As Double ' equazione della retta

        ' The drag-free roots are used below only to size the search interval. When drag is
        ' present and h = 0, the search still runs.
        h = MotoUniAcceleratoIntersecaRetta(p0, v0, a, pr, vr, t0, t1, prec)
        ' When no component of mu exceeds prec, the drag-free roots are the answer: both of
        ' them, negative ones included, in the order of the quadratic. Negative components
        ' count as no drag, as in the scalar routine.
        If ((mu.u <= prec) AndAlso (mu.v <= prec)) Then
            Return h
        End If
        ' occore due soluzioni
        If (h = 1) Then ' una unica soluzione amette prendere anche una velocità minore
            ' From here on only t0 and h matter. t0 becomes the earliest drag-free root not
            ' before tmin, and h tells whether such a root exists. t1 is not updated.
            If (t0 < tmin) Then
                h = 0
            End If
        Else
            If (h = 2) Then ' due soluzioni
                ' If both roots fall before tmin, h stays 2, and the search interval below
                ' keeps its default upper end of 1.
                If (t0 >= tmin AndAlso t1 >= tmin) Then
                    t0 = Math.Min(t0, t1)
                    h = 1

                ElseIf (t0 >= tmin) Then
                    h = 1
                ElseIf (t1 >= tmin) Then
                    h = 1
                    t0 = t1
                End If
            End If
        End If

        ' equazione della retta ax+by+c=0
        ra = -vr.v
        ' The normal (ra, rb) = (-vr.v, vr.u) is vr rotated 90 degrees counterclockwise, so
        ' distances are positive on the left of vr.
        rb = vr.u
        ' dal Prodotto vettoriale
        rc = pr.x * (pr.y + vr.v) - (pr.x + vr.u) * pr.y

        ' normalizzo
        sl = ra * ra + rb * rb
        ' rc above is the cross product of pr and pr + vr. It reduces to pr.x*vr.v -
        ' pr.y*vr.u, so pr satisfies the equation. sl is the squared length of vr; a zero
        ' direction defines no line.
        If (sl <= prec) Then
            Return 0
        End If

        ' normalizzo
        sl = Math.Sqrt(sl)
        ' After dividing by the length of vr, f below returns the signed distance in length
        ' units, so prec in the root search is a distance tolerance. Example: pr = (0,1) and
        ' vr = (1,0) give ra = 0, rb = 1 and rc = -1, that is y - 1 = 0.
        ra = ra / sl
        rb = rb / sl
        rc = rc / sl

        ' distanza tra la posizione del moto all'istante tt e la retta
        Dim f As Func(Of Double, Double) = Function(tt As Double) As Double
                                               ' Each evaluation recomputes the whole drag
                                               ' trajectory from t = 0.
                                               Dim p1 As G2dPunto = MotoUniAcceleratoVisLin(p0, v0, a, m, mu, tt)
                                               Return p1.x * ra + p1.y * rb + rc
                                           End Function
        ts = tmin
        ' The search starts at tmin rather than at 0, so instants before tmin are never
        ' searched. Example: a drag-free root at 3 gives the starting interval [tmin, 6];
        ' without a usable root it is [tmin, 1].
        y0 = ts
        y1 = 1
        If (h = 1 AndAlso t0 > y0) Then
            y1 = t0 * 2
        End If
        ' Outputs are cleared before the search, so every failure path below returns 0 with t0
        ' = t1 = 0.
        t0 = 0
        t1 = 0
        ' No crossing is reported when MatFunz.RicercaZeroEspandi fails on this interval.
        If (Not MatFunz.RicercaZeroEspandi(f, y0, y1, True, False)) Then
            Return 0
        End If
        t0 = MatFunz.RicercaZeroBrent(f, y0, y1, prec, 50)
        ' A NaN from the root search is also treated as no crossing.
        If (Double.IsNaN(t0)) Then
            t0 = 0
            Return 0
        End If
        ' With drag, at most one instant is reported, in t0; t1 stays 0.
        Return 1
    End Function

#End Region

#Region "Moto tridimensionale"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Moto 3d
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    ''' <summary>
    ''' Determina l'istante t in cui un corpo ha una traiettoria uniformemente accelerata(posizione parametro t, velocità 0)
    ''' interseca un piano
    ''' </summary>
    ''' <param name="p0">posizione all'istante t=0</param>
    ''' <param name="v0">velocità all'istante t=0</param>
    ''' <param name="a">accelerazione all'istante t=0</param>
    ''' <param name="pp">punto giacente sul piano</param>
    ''' <param name="np">vettore normale al piano</param>
    ''' <param name="t0">primo istante soluzione</param>
    ''' <param name="t1">secondo istante soluzione</param>
    ''' <returns>numero di soluzioni 0 no soluzioni t0 e t1 non valgono,1una sola soluzione t0=t1, 2 due soluzioni t0 &lt; t1,
    ''' gli istanti trovati sono solo quelli con velcoità diversa da zero. se un instante trovato corrisponde ad un istante a velocità nulla non buon punto viene scartato</returns>
    Public Function MotoUniAcceleratoIntersecaPiano(p0 As G3dPunto, v0 As G3dVettore, a As G3dVettore, pp As G3dPunto, np As G3dVettore, ByRef t0 As Double, ByRef t1 As Double) As Integer
        Return MotoUniAcceleratoIntersecaPiano(p0, v0, a, pp, np, t0, t1, 0.00000001)
    End Function
    ''' <summary>
    ''' The plane condition is np . (p(t) - pp) = 0, with aa = (a . np)/2, bb = v0 . np and cc =
    ''' (p0 - pp) . np. np need not be a unit vector, but prec is compared with these
    ''' unnormalised values, so its effect scales with the length of np.
    ''' </summary>
    Public Function MotoUniAcceleratoIntersecaPiano(p0 As G3dPunto, v0 As G3dVettore, a As G3dVettore, pp As G3dPunto, np As G3dVettore, ByRef t0 As Double, ByRef t1 As Double, prec As Double) As Integer
        t0 = 0 : t1 = 0
        Dim d As Double
        Dim aa As Double = 0.5 * (a.u * np.u + a.v * np.v + a.w * np.w)
        Dim bb As Double = (v0.u * np.u + v0.v * np.v + v0.w * np.w)
        ' Example: the plane z = 0 with pp at the origin and np = (0,0,1), p0 = (0,0,10), v0 =
        ' 0 and a = (0,0,-9.8) give aa = -4.9, bb = 0 and cc = 10. The discriminant is 196 and
        ' the roots are t0 ≈ 1.43 and t1 ≈ -1.43. Since aa < 0, the larger root is t0.
        Dim cc As Double = (p0.x - pp.x) * np.u + (p0.y - pp.y) * np.v + (p0.z - pp.z) * np.w

        If (Math.Abs(aa) <= prec) Then
            If (Math.Abs(bb) <= prec) Then
                ' Velocity and acceleration are both parallel to the plane, so the distance
                ' never changes. 0 is returned even when the body starts on the plane.
                Return 0
            End If
            t0 = -cc / bb
            t1 = t0
            Return 1
        End If

        d = bb * bb - 4 * aa * cc
        If (d < 0) Then
            Return 0
        End If

        ' Near-tangent case. Only values in [0, prec] reach this test, since negative ones
        ' have already returned 0.
        If (Math.Abs(d) <= prec) Then
            t0 = -bb / (2 * aa)
            t1 = t0
            Return 1
        End If

        d = Math.Sqrt(d)
        t0 = (-bb - d) / (2 * aa)
        t1 = (-bb + d) / (2 * aa)
        Return 2

    End Function

    ''' <summary>
    ''' Determina l'istante t in cui un corpo ha una traiettoria uniformemente accelerata(posizione parametro t, velocità 0)
    ''' soggetto a forze di attrito viscoso lineare interseca un piano
    ''' </summary>
    ''' <param name="p0">posizione all'istante t=0</param>
    ''' <param name="v0">velocità all'istante t=0</param>
    ''' <param name="a">accelerazione all'istante t=0</param>
    ''' <param name="m">massa</param>
    ''' <param name="mu">vettore coefficenti d'attrito viscoso</param>
    ''' <param name="pp">punto giacente sul piano</param>
    ''' <param name="np">vettore normale al piano</param>
    ''' <param name="t0">primo istante soluzione</param>
    ''' <param name="t1">secondo istante soluzione</param>
    ''' <returns>numero di soluzioni 0 no soluzioni t0 e t1 non valgono,1una sola soluzione t0=t1, 2 due soluzioni t0 &lt; t1,
    ''' gli istanti trovati sono solo quelli con velcoità diversa da zero. se un instante trovato corrisponde ad un istante a velocità nulla non buon punto viene scartato</returns>
    Public Function MotoUniAcceleratoVisLinIntersecaPiano(p0 As G3dPunto, v0 As G3dVettore, a As G3dVettore, m As Double, mu As G3dVettore, pp As G3dPunto, np As G3dVettore, ByRef t0 As Double, ByRef t1 As Double) As Integer
        Return MotoUniAcceleratoVisLinIntersecaPiano(p0, v0, a, m, mu, pp, np, t0, t1, 0.000001, 0.00000001)
    End Function
    ''' <summary>
    ''' Determina l'istante t in cui un corpo ha una traiettoria uniformemente accelerata(posizione parametro t, velocità 0)
    ''' soggetto a forze di attrito viscoso lineare interseca un piano
    ''' </summary>
    ''' <param name="p0">posizione all'istante t=0</param>
    ''' <param name="v0">velocità all'istante t=0</param>
    ''' <param name="a">accelerazione all'istante t=0</param>
    ''' <param name="m">massa</param>
    ''' <param name="mu">vettore coefficenti d'attrito viscoso</param>
    ''' <param name="pp">punto giacente sul piano</param>
    ''' <param name="np">vettore normale al piano</param>
    ''' <param name="t0">primo istante soluzione</param>
    ''' <param name="t1">secondo istante soluzione</param>
    ''' <param name="tmin">istante minimo tra quelli accettabili</param>
    ''' <param name="prec">precisione utilizzzata</param>
    ''' <returns>numero di soluzioni 0 no soluzioni t0 e t1 non valgono,1una sola soluzione t0=t1, 2 due soluzioni t0 &lt; t1,
    ''' gli istanti trovati sono solo quelli con velcoità diversa da zero. se un instante trovato corrisponde ad un istante a velocità nulla non buon punto viene scartato</returns>
    Public Function MotoUniAcceleratoVisLinIntersecaPiano(p0 As G3dPunto, v0 As G3dVettore, a As G3dVettore, m As Double, mu As G3dVettore, pp As G3dPunto, np As G3dVettore, ByRef t0 As Double, ByRef t1 As Double, tmin As Double, prec As Double) As Integer
        Dim h As Integer
        Dim sl, y0, y1 As Double
        Dim ts As Double
        Dim pa, pb, pc, pd As Double ' equazione del piano

        h = MotoUniAcceleratoIntersecaPiano(p0, v0, a, pp, np, t0, t1, prec)
        ' As for the line: when no component of mu exceeds prec, the drag-free roots are
        ' returned unchanged, negative ones included.
        If ((mu.u <= prec) AndAlso (mu.v <= prec) AndAlso (mu.w <= prec)) Then
            Return h
        End If
        ' occore due soluzioni
        If (h = 1) Then ' una unica soluzione amette prendere anche una velocità minore
            ' Same reduction as for the line. t0 becomes the earliest drag-free root not
            ' before tmin, and t1 is left as it is. The result only sizes the search interval.
            If (t0 < tmin) Then
                h = 0
            End If
        Else
            If (h = 2) Then ' due soluzioni
                If (t0 >= tmin AndAlso t1 >= tmin) Then
                    t0 = Math.Min(t0, t1)
                    h = 1

                ElseIf (t0 >= tmin) Then
                    h = 1
                ElseIf (t1 >= tmin) Then
                    h = 1
                    t0 = t1
                End If
            End If
        End If

        ' equazione del piano ax+by+cz+d=0
        pa = np.u
        pb = np.v
        pc = np.w
        ' pd makes pp satisfy the equation; (pa, pb, pc) is np itself.
        pd = -np.u * pp.x - np.v * pp.y - np.w * pp.z

        ' normalizzo
        sl = pa * pa + pb * pb + pc * pc
        ' sl is the squared length of np; a zero normal defines no plane.
        If (sl <= prec) Then
            Return 0
        End If

        ' normalizzo
        sl = Math.Sqrt(sl)
        ' After normalising, f returns the signed distance in length units, positive on the
        ' side np points to.
        pa = pa / sl
        pb = pb / sl
        pc = pc / sl
        pd = pd / sl

        ' distanza tra la posizione del moto all'istante tt e il piano
        Dim f As Func(Of Double, Double) = Function(tt As Double) As Double
                                               Dim p1 As G3dPunto = MotoUniAcceleratoVisLin(p0, v0, a, m, mu, tt)
                                               Return p1.x * pa + p1.y * pb + p1.z * pc + pd
                                           End Function
        ' As for the line: the search starts at tmin, with upper end 2*t0 when a drag-free
        ' root lies beyond tmin, and 1 otherwise.
        ts = tmin
        y0 = ts
        y1 = 1
        If (h = 1 AndAlso t0 > y0) Then
            y1 = t0 * 2
        End If
        t0 = 0
        t1 = 0
        If (Not MatFunz.RicercaZeroEspandi(f, y0, y1, True, False)) Then
            Return 0
        End If
        t0 = MatFunz.RicercaZeroBrent(f, y0, y1, prec, 50)
        If (Double.IsNaN(t0)) Then
            t0 = 0
            Return 0
        End If
        ' With drag, at most one instant is reported, in t0; t1 stays 0.
        Return 1

    End Function

#End Region

#Region "Scorrimento"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Scorrimento 
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    ''' <summary> Dato un segmento inclinato in cui un corpo scorre in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo.
    ''' Se c'è il movimento la forza di attrito ha modulo maggiore nullo altrimenti le forze di attrito e movimento sono nulle.
    ''' </summary>
    ''' <param name="v0">vettore della velocità iniziale in modulo maggiore nullo</param>
    ''' <param name="a">vettore accelerazione</param>
    ''' <param name="p0s">primo punto del segmento</param>
    ''' <param name="p1s">secondo punto del segmento</param>
    ''' <param name="fi">angolo formato dal piano del segmento e piano orizzontale[gradi]</param>
    ''' <param name="mvt">modulo della forza del moto</param>
    ''' <param name="mat">modulo della forza dell'attrito</param>
    ''' <param name="maf">modulo della forza peso</param>
    ''' <returns>True se esiste un moto</returns>
    Public Function MotoScorrimento(v0 As G2dVettore, a As G2dVettore, p0s As G2dPunto, p1s As G2dPunto, fi As Double, ByRef mvt As Double, ByRef mat As Double, ByRef maf As Double, prec As Double) As Boolean
        ' Projects the motion on the segment. mvt is the velocity component, mat the
        ' acceleration component and maf a friction term against the motion, all in the units
        ' of v0 and a. tan(fi) acts as the friction coefficient: fi = 30 degrees gives about
        ' 0.577, so a normal component of 9.8 gives |maf| ≈ 5.66.
        Dim s As Double
        Dim vnf As G2dVettore
        Dim vseg As G2dVettore

        ' Outputs are zeroed first, so the False return for a zero-length segment leaves all
        ' three at 0.
        mvt = 0 : mat = 0 : maf = 0
        ' fi is ByVal, so converting degrees to radians here does not change the caller's
        ' value.
        fi *= Math.PI / 180

        ' direzione del moto
        vseg = New G2dVettore(p0s, p1s)
        ' prec is compared with the squared length.
        If (vseg.Modulo2 <= prec) Then
            Return False
        End If
        vseg.Versore()
        ' versore della normale verso l'alto
        vnf = vseg.Ruotato90a()
        ' modulo della componente della velocità nella direzione dle segmento
        mvt = v0 * vseg
        ' modulo della componente dell'accelerazione nella direzione dle segmento
        mat = a * vseg
        ' modulo della componente dell'accelerazione nella direzione normale
        s = a * vnf
        ' Only |s| is used, so which side the normal points to does not matter.
        maf = 0
        ' Speeds within ±prec count as rest, and the friction sign is then chosen from the
        ' acceleration instead.
        If (mvt < -prec) Then
            ' verso contrario                
            maf = Math.Abs(s) * Math.Tan(fi)
        Else
            If (mvt > prec) Then
                ' verso concorde                   
                maf = -Math.Abs(s) * Math.Tan(fi)
            Else
                ' velocità nulla

                mvt = 0 ' per evitare -0

                ' At rest, a friction at least as large as the driving term keeps the body
                ' still, as in MotoScorrimentoDati.
                If (mat < -prec) Then
                    ' verso contrario
                    maf = Math.Abs(s) * Math.Tan(fi)
                Else
                    If (mat > prec) Then
                        ' verso concorde
                        maf = -Math.Abs(s) * Math.Tan(fi)
                    Else
                        ' accelerazione nulla
                        mat = 0  ' per evitare -0
                        maf = 0
                    End If
                End If
                If (Math.Abs(maf) >= Math.Abs(mat)) Then
                    mat = 0 : maf = 0
                    Return False
                End If
            End If
        End If
        Return True

    End Function
    ''' <summary> Dato un segmento in cui un corpo scorre in spazio tridimensionale in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo. per tanto bisogna conoscere il versore normale al piazno di scorrimento, il versore della normale deve avere la stessa direzione della componente in quest'ultima della forza peso. il verso può
    ''' essere concorde o scorde.
    ''' Se c'è il movimento la forza di attrito ha modulo maggiore nullo altrimenti le forze di attrito e movimento sono nulle.
    ''' </summary>
    ''' <param name="v0">vettore della velocità iniziale in modulo maggiore nullo</param>
    ''' <param name="a">vettore accelerazione</param>
    ''' <param name="vnp">versore della normale [verso concorde a quello della componente della forza peso] scorrimento indicante il piano e verso in cui è presente lo scorrimento</param>
    ''' <param name="fi">angolo formato dal piano del segmento e piano orizzontale[gradi]</param>
    ''' <param name="mvt">vettore modulo della componente della forza del moto indica la direzione dello scorrimento e verso se opposto rispetto ad accelerazione. </param>
    ''' <param name="mat">vettore modulo della forza dell'attrito si avrà nella direzione e verso contrario al movimento</param>
    ''' <param name="maf">vettore modulo della componente della forza peso di scorrimento, la direzione e verso sarà uguale a quella della normale</param>
    ''' <returns>True se esiste un moto</returns>
    Public Function MotoScorrimento(v0 As G3dVettore, a As G3dVettore, vnp As G3dVettore, fi As Double, ByRef mvt As G3dVettore, ByRef mat As G3dVettore, ByRef maf As G3dVettore, prec As Double) As Boolean
        ' vnp must be a unit vector, because v0*vnp*vnp is the normal part of v0 only then.
        ' Only a zero vnp is rejected.
        Dim s As G3dVettore
        Dim t As G3dVettore

        mvt = G3dVettore.Zero : mat = G3dVettore.Zero : maf = G3dVettore.Zero
        fi *= Math.PI / 180

        ' direzione del moto

        If (vnp.Modulo2 <= prec) Then
            Return False
        End If

        ' Example: v0 = (3,0,4) and vnp = (0,0,1) give s = (0,0,4) and an in-plane velocity
        ' mvt = (3,0,0).
        s = v0 * vnp * vnp
        ' parte reale della velocità esterna al piano
        mvt = v0 - s
        ' modulo della componente dell'accelerazione nella direzione normale
        t = a * vnp * vnp
        ' t above is the normal part of a; mat is the part in the plane.
        mat = a - t
        maf = G3dVettore.Zero
        ' The squared length is compared with prec, so prec = 1e-8 treats speeds below 1e-4 as
        ' rest. The 2D version compares the speed itself instead.
        If (mvt.Modulo2 >= prec) Then
            ' verso contrario                
            maf = mvt
            ' maf takes its direction from mvt. Its size comes from the normal acceleration
            ' times tan(fi).
            maf.Modulo = -t.Modulo * Math.Tan(fi)
        Else
            ' velocità nulla
            mvt = G3dVettore.Zero ' per evitare -0
            ' At rest the direction comes from mat instead, and a friction at least as large
            ' as mat keeps the body still, as in 2D.
            If (mat.Modulo2 >= prec) Then
                ' verso contrario
                maf = mat
                maf.Modulo = -t.Modulo * Math.Tan(fi)
            Else
                ' accelerazione nulla
                mat = G3dVettore.Zero ' per evitare -0
                maf = G3dVettore.Zero
            End If
            If (maf.Modulo2 >= mat.Modulo2) Then
                mat = G3dVettore.Zero : maf = G3dVettore.Zero
                Return False
            End If
        End If
        Return True

    End Function
    ''' <summary> Dato un segmento inclinato in cui un corpo scorre in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo
    ''' </summary>
    ''' <param name="p0">punto iniziale della traiettoria</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="w0">velocità angolare iniziale nella direzione di rotazione</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="p0s">primo punto del segmento di scorrimento</param>
    ''' <param name="p1s">secondo punto del segmento di scorrimento</param>
    ''' <param name="fi">angolo formato dal piano del segmento e piano orizzontale[gradi]</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="t">tempo</param>
    ''' <param name="pt">punto della traiettoria al tempo t</param>
    ''' <param name="vt">velocità della traiettoria al tempo t</param>
    ''' <param name="wt">velocità angolare al tempo t</param>
    ''' <param name="prec">precisione usata nulla</param>
    Public Sub MotoScorrimento(p0 As G2dPunto, v0 As G2dVettore, w0 As Double, a As G2dVettore, p0s As G2dPunto, p1s As G2dPunto, fi As Double, Rb As Double, Mb As Double, Jb As Double, t As Double, ByRef pt As G2dPunto, ByRef vt As G2dVettore, ByRef wt As Double, prec As Double)
        ' Advances the body along the line of the segment for time t. The friction direction
        ' is fixed from the state at t = 0, so the result holds only until the speed along the
        ' segment would change sign.
        Dim mvt, mat, maf As Double
        Dim s0t, v0t As Double
        Dim vs As G2dVettore
        Dim u0, u As Double

        ' moto lungo il segmento
        mvt = 0 : mat = 0 : maf = 0
        ' The Boolean result is not used. A zero-length segment leaves mvt, mat and maf at 0.
        MotoScorrimento(v0, a, p0s, p1s, fi, mvt, mat, maf, prec)
        vs = New G2dVettore(p0s, p1s)
        vs.Versore()
        ' determino la passizione iniziale e la velocità inizile sul segmnento
        s0t = (p0 - p0s) * vs
        v0t = 0
        ' s0t above is the coordinate of p0 along the segment, measured from p0s; the part of
        ' p0 off the line is dropped. Example: p0s = (0,0), p1s = (4,0) and p0 = (1,2) give
        ' s0t = 1, so the body starts at (1,0). The net acceleration mat + maf is held
        ' constant over t.
        MotoUniAccelerato(s0t, mvt, mat + maf, t, u0, u)
        ' pt lies on the line of the segment and is measured from p0s.
        pt = p0s + vs * u0
        vt = vs * u

        wt = w0
        ' Rotation is updated only when Rb, Mb, Jb and fi are all at least prec; otherwise wt
        ' keeps w0.
        If (Rb >= prec AndAlso Mb >= prec AndAlso Jb >= prec AndAlso fi >= prec) Then
            ' rotazione
            Dim a_tan As Double ' modulo dell'accelerazione tangente
            Dim frat As Double ' rapporto delle forze d'attrito
            Dim t_atan As Double ' modulo dell'accelerazione tangente
            Dim vn As G2dVettore ' versore della normale esterno
            Dim an As Double ' modulo dell'accelerazione normale

            vn = vs.Ruotato90a
            ' An infinite ratio means the normal acceleration is within prec of zero. The slip
            ' branch is then taken, where that near-zero term makes the increment of wt
            ' vanish.
            frat = Double.PositiveInfinity
            t_atan = a * vn
            If (Math.Abs(t_atan) > prec) Then
                a_tan = a * vs
                ' frat is the friction coefficient needed to roll without slipping:
                ' Jb/(Mb*Rb^2 + Jb) times the ratio of the tangential to the normal
                ' acceleration. Example: a solid cylinder, Jb = Mb*Rb^2/2, gives a factor of
                ' 1/3. On a 30 degree slope the ratio is tan 30 ≈ 0.577, so frat ≈ 0.192.
                frat = Jb / (Mb * Rb * Rb + Jb) * Math.Abs(a_tan / t_atan)
            End If
            ' fi is converted here from this Sub's own degrees, because the call above
            ' converted only its own ByVal copy. tan(fi) is the friction coefficient
            ' available.
            an = Math.Tan(fi * Math.PI / 180)
            If (an < frat) Then
                ' Slipping. The friction torque, tan(fi)*Mb*normal acceleration*Rb divided by
                ' Jb, gives a constant angular acceleration. t_atan is signed, so wt can also
                ' decrease. Example: fi = 10 degrees gives tan ≈ 0.176 < 0.192, so the
                ' cylinder above slips.
                wt = wt + an * Mb * Rb / Jb * t_atan * t
            Else
                ' Rolling: wt follows the speed along the segment, and its sign is lost.
                ' Example: fi = 15 degrees gives tan ≈ 0.268 >= 0.192, so the cylinder above
                ' rolls.
                wt = Math.Abs(u / Rb)
            End If
        End If

    End Sub
    ''' <summary> Dato un segmento inclinato in cui un corpo scorre in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo
    ''' </summary>
    ''' <param name="p0">punto iniziale della traiettoria</param>
    ''' <param name="v0">vettore della velocità iniziale in modulo maggiore nullo</param>
    ''' <param name="w0">velocità angolare iniziale nella direzione di rotazione</param>
    ''' <param name="a">vettore accelerazione</param>
    ''' <param name="vnp">versore della normale [verso concorde a quello della componente della forza peso] scorrimento indicante il piano e verso in cui è presente lo scorrimento</param>
    ''' <param name="fi">angolo formato dal piano del segmento e piano orizzontale[gradi]</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="t">tempo</param>
    ''' <param name="pt">punto della traiettoria al tempo t</param>
    ''' <param name="vt">velocità della traiettoria al tempo t</param>
    ''' <param name="wt">velocità angolare al tempo t</param>
    ''' <param name="prec">precisione usata nulla</param>
    Public Sub MotoScorrimento(p0 As G3dPunto, v0 As G3dVettore, w0 As Double, a As G3dVettore, vnp As G3dVettore, fi As Double, Rb As Double, Mb As Double, Jb As Double, t As Double, ByRef pt As G3dPunto, ByRef vt As G3dVettore, ByRef wt As Double, prec As Double)
        Dim mat, maf, mvt As G3dVettore
        Dim vsc, vs As G3dVettore
        Dim u0, u As Double

        ' moto lungo il segmento
        mvt = G3dVettore.Zero : mat = G3dVettore.Zero : maf = G3dVettore.Zero
        MotoScorrimento(v0, a, vnp, fi, mvt, mat, maf, prec)
        ' Net in-plane acceleration, friction included.
        vsc = mat + maf ' direzione del moto di scorrimento
        vs = G3dVettore.Zero
        ' The line of motion follows the sliding velocity while moving, and the net
        ' acceleration otherwise. Only components along vs are used below, so any part of the
        ' acceleration across vs is dropped and the path stays straight.
        If (mvt.Modulo2 >= prec) Then
            vs = mvt
        Else
            vs = vsc
        End If
        vs.Versore()

        ' determino la passizione iniziale e la velocità iniziale sul segmnento
        Dim mv0t, v0t As Double
        mv0t = mvt * vs ' modulo della velocità iniziale nella direzione dello sceorrimento
        ' v0t holds the acceleration along vs and is passed as a.
        v0t = vsc * vs ' modulo della velocità iniziale nella direzione d'inclinazione
        u0 = 0 : u = 0 ' posizione e velocita al tempo t lungo la linea di scorrimento
        ' The motion starts from 0, so pt is measured from p0 itself and not from a point of
        ' the surface.
        MotoUniAccelerato(0, mv0t, v0t, t, u0, u)
        pt = p0 + vs * u0
        vt = vs * u

        wt = w0
        If (Rb >= prec AndAlso Mb >= prec AndAlso Jb >= prec AndAlso fi >= prec) Then
            ' rotazione
            Dim a_tan As Double ' modulo dell'accelerazione tangente
            Dim frat As Double ' rapporto delle forze d'attrito
            Dim t_atan As Double ' modulo dell'accelerazione tangente
            Dim an As Double ' modulo dell'accelerazione normale

            frat = Double.PositiveInfinity
            ' G3d.VetCompOrto(a, vs) takes the place that a . vn has in the 2D overload.
            t_atan = G3d.VetCompOrto(a, vs)
            If (Math.Abs(t_atan) > prec) Then
                a_tan = a * vs
                frat = Jb / (Mb * Rb * Rb + Jb) * Math.Abs(a_tan / t_atan)
            End If
            ' As in 2D, fi is converted here from the caller's degrees.
            an = Math.Tan(fi * Math.PI / 180)
            If (an < frat) Then
                wt = wt + an * Mb * Rb / Jb * t_atan * t
            Else
                wt = Math.Abs(u / Rb)
            End If
        End If
    End Sub

    ''' <summary> Dato un segmento inclinato in cui un corpo scorre in moto uniformemente accelerato, calcola direzione, verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo
    ''' </summary>
    ''' <param name="v0">vettore della velocità iniziale in modulo maggiore nullo</param>
    ''' <param name="a">vettore accelerazione</param>
    ''' <param name="vseg">versore del segmento scorrevole</param>
    ''' <param name="fi">angolo formato dal piano del segmento e piano orizzontale[gradi]</param>
    ''' <param name="dir">se vale 0 o 1 se coincidente con il sistema di riferimento allora esiste il moto, se vale -1 no moto</param>
    ''' <param name="mvt">modulo della forza del moto</param>
    ''' <param name="mat">modulo della forza dell'attrito</param>
    ''' <param name="maf">modulo della forza peso</param>
    ''' <param name="prec">precisione utilizzata</param>
    Private Sub MotoScorrimentoDati(v0 As G2dVettore, a As G2dVettore, vseg As G2dVettore, fi As Double, ByRef dir As Integer, ByRef mvt As Double, ByRef mat As Double, ByRef maf As Double, prec As Double)
        ' Like MotoScorrimento for a segment, but vseg must already be a unit vector. dir
        ' reports the outcome: 1 for motion along vseg, 0 against it, -1 for no motion.
        Dim s As Double
        Dim vnf As G2dVettore

        ' Converts only this ByVal copy of fi.
        fi *= Math.PI / 180
        ' versore della normale verso l'esterno
        vnf = vseg.Ruotato90a()
        ' modulo della componente della velocità nella direzione del segmento
        mvt = v0 * vseg
        ' modulo della componente dell'accelerazione nella direzione del segmento
        mat = a * vseg
        ' modulo della componente dell'accelerazione nella direzione normale
        s = a * vnf
        maf = 0
        dir = -1
        ' A moving body always gets dir 0 or 1; the static test below applies only at rest.
        If (mvt < -prec) Then
            ' verso contrario
            maf = Math.Abs(s) * Math.Tan(fi)
            dir = 0
        Else
            If (mvt > prec) Then
                ' verso concorde
                maf = -Math.Abs(s) * Math.Tan(fi)
                dir = 1
            Else
                ' velocità nulla
                If (mat < -prec) Then
                    ' verso contrario
                    maf = Math.Abs(s) * Math.Tan(fi)
                    dir = 0
                    ' At rest, the body starts only if the driving term exceeds the friction.
                    ' Equal values count as rest.
                    If (Math.Abs(maf) >= Math.Abs(mat)) Then
                        dir = -1
                    End If
                Else
                    If (mat > prec) Then
                        ' verso concorde
                        maf = -Math.Abs(s) * Math.Tan(fi)
                        dir = 1
                        ' Example: mat = 2 with |s| = 9.8. fi = 10 degrees gives |maf| ≈ 1.73,
                        ' so dir = 1. fi = 15 degrees gives ≈ 2.63, so dir = -1.
                        If (Math.Abs(maf) >= Math.Abs(mat)) Then
                            dir = -1
                        End If
                    Else
                        ' accelerazione nulla
                        mat = 0  ' per evitare -0
                        maf = 0
                        dir = -1
                    End If
                End If
                ' Any speed within ±prec is returned as exactly 0.
                mvt = 0 ' per evitare -0
            End If
        End If
    End Sub

    ''' <summary> Dato un piano in cui un corpo scorre in spazio tridimensionale in moto uniformemente accelerato, calcola direzione, verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo
    ''' </summary>
    ''' <param name="v0">vettore della velocità iniziale in modulo maggiore nullo</param>
    ''' <param name="a">vettore accelerazione</param>
    ''' <param name="vnp">versore della normale [verso concorde a quello della componente della forza peso] scorrimento indicante il piano e verso in cui è presente lo scorrimento</param>
    ''' <param name="fi">angolo formato dal piano del segmento e piano orizzontale[gradi]</param>
    ''' <param name="mvt">vettore modulo della componente della forza del moto</param>
    ''' <param name="mat">vettore modulo della forza dell'attrito</param>
    ''' <param name="maf">vettore modulo della componente della forza peso di scorrimento</param>
    ''' <param name="prec">precisione utilizzata</param>
    ''' <returns> se vale 0 no moto, se vale 1 il moto segue l'accelerazione, se vale 2 il moto segue la velocità</returns>
    Private Function MotoScorrimentoDati(v0 As G3dVettore, a As G3dVettore, vnp As G3dVettore, fi As Double, ByRef mvt As G3dVettore, ByRef mat As G3dVettore, ByRef maf As G3dVettore, prec As Double) As Integer
        ' Returns 0 for no motion, 1 for motion from rest along the net acceleration, and 2
        ' for motion along the current in-plane velocity. mvt returns that in-plane velocity,
        ' which callers use as the sliding velocity.
        Dim s, k As G3dVettore

        ' Converts only this ByVal copy of fi.
        fi *= Math.PI / 180
        s = v0 * vnp * vnp
        ' parte reale della velocità esterna al piano
        mvt = v0 - s

        ' modulo della componente dell'accelerazione nella direzione normale
        k = a * vnp * vnp
        mat = a - k
        maf = G3dVettore.Zero
        MotoScorrimentoDati = 0
        ' The squared length is compared with prec, as in MotoScorrimento.
        If (mvt.Modulo2 >= prec) Then
            ' verso contrario
            maf = mvt
            maf.Modulo = -k.Modulo * Math.Tan(fi)
            MotoScorrimentoDati = 2
        Else
            ' velocità nulla
            If (mat.Modulo2 >= prec) Then
                ' verso contrario
                maf = mat
                maf.Modulo = -k.Modulo * Math.Tan(fi)
                MotoScorrimentoDati = 1
                ' Comparing squared lengths is the same as comparing lengths. A friction at
                ' least as large as the in-plane acceleration keeps the body at rest.
                If (maf.Modulo2 >= mat.Modulo2) Then
                    MotoScorrimentoDati = 0
                End If
            Else
                ' accelerazione nulla
                mat = G3dVettore.Zero ' per evitare -0
                maf = G3dVettore.Zero
                MotoScorrimentoDati = 0
            End If
            ' A speed below the threshold is returned as zero.
            mvt = G3dVettore.Zero ' per evitare -0
        End If
    End Function

#End Region


#Region "Moto con scorrimento"
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '' Moto Scorrimento con geometria
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    ''' <summary> Dato un segmento o una curva inclinata in cui un corpo scorre in moto uniformemente accelerato o uniformemente accelerato con forze d'attrito viscoso,
    ''' calcola posizione velocità dei punti in cui esiste lo scorrimento con accelerazione del corpo costante o variabile.
    ''' </summary>
    ''' <param name="p0">punto iniziale della traiettoria</param>
    ''' <param name="v0">velocità iniziale del corpo</param>
    ''' <param name="w0">velocità angolare iniziale nella direzione di rotazione</param>
    ''' <param name="a">accelerazione iniziale al tempo t=0 del corpo: nei tratti di scorrimento la accelerazione può voriare direzione e modulo, in tal caso bisogna fornire quella iniziale</param>
    ''' <param name="p0s">primo punto del segmento di scorrimento</param>
    ''' <param name="p1s">secondo punto del segmento di scorrimento</param>
    ''' <param name="fi">angolo formato dal piano del segmento e piano orizzontale[gradi]</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="pu">punto finale della traiettoria al tempo finale</param>
    ''' <param name="vu">velocità finale al tempo finale</param>
    ''' <param name="wu">velocità angolare al tempo finale</param>
    ''' <param name="tu">Tempo a cui calolare la posizione accelerazione velocità [sec]</param>
    ''' <param name="prec">precisione usata nulla</param>
    ''' <returns>0 non esiste la posizione 1 posizione e velocità nulla, 2 posizione iniziale e velocita nulla diversa dall'iniziale, 3 moto normale</returns>
    Public Function MotoScorrimento(p0 As G2dPunto, v0 As G2dVettore, w0 As Double, a As G2dVettore, p0s As G2dPunto, p1s As G2dPunto, fi As Double, Rb As Double, Mb As Double, Jb As Double, ByRef pu As G2dPunto, ByRef vu As G2dVettore, ByRef wu As Double, ByRef tu As Double, prec As Double) As Integer
        ' Moves the body along the segment to the end it heads for, or to where it stops
        ' first. Result: 0 for no position, 1 for rest from the start, 2 for a stop before the
        ' end, 3 when the end is reached.
        Dim mvt, maf, mat As Double
        Dim vs As G2dVettore
        Dim ds, dv As Double
        Dim vnp As G2dVettore ' versore della normale esterno
        Dim maxd As Integer

        ' punti iniziali
        pu = p0
        ' Outputs start as the initial state, so returns of 0 and 1 leave pu = p0 and tu = 0.
        vu = v0
        wu = w0
        tu = 0

        ' moto lungo il segmento
        vs = New G2dVettore(p0s, p1s) ' vettore del segmento
        ' prec is compared with the squared length.
        If (vs.Modulo2 <= prec) Then
            Return 0
        End If
        vs.Versore() ' modulo dell'accelerazione sul segmento

        ' This value is overwritten by MotoScorrimentoDati.
        maxd = -1
        ' determino la direzione versoe del moto
        MotoScorrimentoDati(v0, a, vs, fi, maxd, mvt, mat, maf, prec)
        ' At rest, pu stays p0 and tu stays 0.
        If (maxd < 0) Then
            ' Il corpo è fermo poiche non esiste il moto
            vu = G2dVettore.Zero
            wu = 0
            Return 1
        End If

        Dim d, du As Double
        ' dir 1 means motion toward p1s.
        If (maxd > 0) Then
            ' moto o dell'origine o concorde al sistema di riferimento
            ' posizione estrema trovata

            ' verifico che p1s sia raggiungibile
            d = G2d.DistanzaPuntoPunto(p0, p1s)
            ' d above is the straight distance from p0 to p1s, which equals the path length
            ' only when p0 lies on the segment. The single-value overload gives the earliest
            ' non-negative time, or +Infinity or a negative value when the end is not reached.
            du = MotoUniAcceleratoPosizione(0, mvt, mat + maf, d)
            If (Double.IsInfinity(du) OrElse du < 0) Then
                ' posizione non raggiungibile,
                du = MotoUniAcceleratoVelocita(mvt, mat + maf, 0)
                ' Stop instant: the time at which the speed along the segment reaches 0.
                ' Example: mvt = 2, mat + maf = -1 and d = 5 give a discriminant of 4 - 10 <
                ' 0, so the end is not reached, and the body stops at t = 2 after 2 units. An
                ' infinite or negative stop time returns 0.
                If (Double.IsInfinity(du) OrElse du < 0) Then
                    Return 0
                End If
                ' istante raggiungibile
                MotoUniAccelerato(0, mvt, mat + maf, du, ds, dv)
                pu = p0 + ds * vs
                vu = G2dVettore.Zero
                wu = 0
                tu = du
                Return 2
            End If

            ' intersezione trovate
            MotoUniAccelerato(0, mvt, mat + maf, du, ds, dv)
            pu = p1s
            ' dv is signed along vs.
            vu = dv * vs
            tu = du
            wu = w0
            ' Same rotation rules as the time-step overload, with du as the elapsed time.
            If (Rb >= prec AndAlso Mb >= prec AndAlso Jb >= prec AndAlso fi >= prec) Then
                ' rotolamento
                vnp = vs.Ruotato90a
                Dim a_tan As Double ' modulo dell'accelerazione tangente
                Dim frat As Double ' rapporto delle forze d'attrito
                Dim t_atan As Double ' modulo dell'accelerazione tangente
                Dim an As Double ' modulo dell'accelerazione normale
                frat = Double.PositiveInfinity
                t_atan = a * vnp
                If (Math.Abs(t_atan) > prec) Then
                    a_tan = a * vs
                    frat = Jb / (Mb * Rb * Rb + Jb) * Math.Abs(a_tan / t_atan)
                End If
                an = Math.Tan(fi * Math.PI / 180)
                If (an < frat) Then
                    wu = wu + an * Mb * Rb / Jb * t_atan * du
                Else
                    wu = Math.Abs(dv / Rb)
                End If
            End If

            Return 3
        End If

        ' Primo punto estremo del segmento di scorrimento
        ' moto o dell'origine o contrario al sistema di riferimento
        ' posizione estrema trovata

        ' verifico che p0s sia raggiungibile
        d = -G2d.DistanzaPuntoPunto(p0, p0s)
        ' Backward motion: the coordinate along vs decreases toward p0s, so the distance above
        ' is negated. Example: p0 three units from p0s gives d = -3, reached when the signed
        ' position equals -3.
        du = MotoUniAcceleratoPosizione(0, mvt, mat + maf, d)
        If (Double.IsInfinity(du) OrElse du < 0) Then
            ' posizione non raggiungibile,
            du = MotoUniAcceleratoVelocita(mvt, mat + maf, 0)
            If (Double.IsInfinity(du) OrElse du < 0) Then
                Return 0
            End If
            ' istante raggiungibile
            MotoUniAccelerato(0, mvt, mat + maf, du, ds, dv)
            pu = p0 + ds * vs
            vu = G2dVettore.Zero
            wu = 0
            tu = du
            Return 2
        End If

        ' intersezione trovate
        MotoUniAccelerato(0, mvt, mat + maf, du, ds, dv)
        ' pu is p0s itself.
        pu = p0s
        vu = dv * vs
        tu = du
        wu = w0
        If (Rb >= prec AndAlso Mb >= prec AndAlso Jb >= prec AndAlso fi >= prec) Then
            ' rotolamento
            vnp = vs.Ruotato90a
            Dim a_tan As Double ' modulo dell'accelerazione tangente
            Dim frat As Double ' rapporto delle forze d'attrito
            Dim t_atan As Double ' modulo dell'accelerazione tangente
            Dim an As Double ' modulo dell'accelerazione normale
            frat = Double.PositiveInfinity
            t_atan = a * vnp
            If (Math.Abs(t_atan) > prec) Then
                a_tan = a * vs
                frat = Jb / (Mb * Rb * Rb + Jb) * Math.Abs(a_tan / t_atan)
            End If
            an = Math.Tan(fi * Math.PI / 180)
            If (an < frat) Then
                wu = wu + an * Mb * Rb / Jb * t_atan * du
            Else
                wu = Math.Abs(dv / Rb)
            End If
        End If

        Return 3

    End Function
    ''' <summary> Dato un piano inclinato in cui un corpo scorre in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo
    ''' </summary>
    ''' <param name="p0">punto iniziale della traiettoria</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="w0">velocità angolare iniziale nella direzione di rotazione</param>
    ''' <param name="a">accelerazione al tempo t=0</param>
    ''' <param name="p0t">primo punto del triangolo</param>
    ''' <param name="p1t">secondo punto del triangolo</param>
    ''' <param name="p2t">terzo punto del triangolo</param>
    ''' <param name="fi">angolo formato dal piano del segmento e piano orizzontale[gradi]</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="pu">punto finale della traiettoria</param>
    ''' <param name="vu">velocità finale</param>
    ''' <param name="wu">velocità angolare finale al tempo tu nella direzione di rotazione</param>
    ''' <param name="tu">Tempo a cui calolare la posizione accelerazione velocità [sec]</param>
    ''' <param name="prec">precisione usata nulla</param>
    ''' <returns>0 non esiste la posizione 1 posizione e velocità nulla, nella direzione di r2 coincidente con la velocnità inizile  2 posizione 
    ''' inizile e velocita nulla diversa dall'iniziale nella direzione di r2 coincidente con la velocnità inizile  3 moto normale r2 coincidente con la velocnità inizile, 4 posizione e velocità nulla nella direzione di r1 non coincidente con la velocnità inizile, 5 posizione inizile e velocita nulla diversa dall'iniziale nella direzione di r1 non coincidente con la velocnità inizile, 6 moto normale r1 non coincidente con la velocnità inizile</returns>
    Public Function MotoScorrimento(p0 As G3dPunto, v0 As G3dVettore, w0 As Double, a As G3dVettore, p0t As G3dPunto, p1t As G3dPunto, p2t As G3dPunto, fi As Double, Rb As Double, Mb As Double, Jb As Double, ByRef pu As G3dPunto, ByRef vu As G3dVettore, ByRef wu As Double, ByRef tu As Double, prec As Double) As Integer
        Dim mat, maf As G3dVettore
        Dim vsi As G3dVettore

        ' punti iniziali
        pu = p0
        vu = v0 ' modulo dell'accelerazione sul segmento
        wu = w0
        tu = 0

        ' versore della normale concorde con il verso della forza peso nella componente esterna al piano
        Dim v01, v02 As G3dVettore
        Dim vnp As G3dVettore

        v01 = New G3dVettore(p0t, p1t)
        v02 = New G3dVettore(p0t, p2t)
        ' Normal from the cross product of two edges. The vertex order flips its sign, but
        ' MotoScorrimentoDati uses vnp twice in each projection, so the sign does not matter
        ' there.
        vnp = v01.ProdVett(v02)
        vnp.Versore()
        ' vnp is the unit normal of the triangle; a near-zero length here rejects the
        ' triangle.
        If (vnp.Modulo2 <= prec) Then ' segmenti allineati
            Return 0
        End If

        ' piano inclinato avente la normale come indicato
        ' moto lungo la normale
        Dim dir As Integer
        ' vsi receives the in-plane velocity.
        dir = MotoScorrimentoDati(v0, a, vnp, fi, vsi, mat, maf, prec)

        Dim vci As G3dVettore
        ' Only code 0 stops here; codes 1 and 2 continue.
        Select Case dir
            Case 0
                ' Il corpo è fermo poiche non esiste il moto
                vu = G3dVettore.Zero
                wu = 0
                Return 1
            Case Else

        End Select
        vci = mat + maf
        ' Code 2 follows the sliding velocity, code 1 the net acceleration from rest.
        If (dir = 2) Then
            vci = vsi
        End If
        vci.Versore()

        ' ricerca dell'intersezione minima
        ' scelgo il vettore di maggior valore tra vseg e vscv se quello del moto non è nullo
        Dim p As G3dPunto
        Dim ok As Integer
        Dim u, d As Double
        ' Non-negative values of ok are added to 3 in the result.
        ok = G3d.PosizioneRaggioTriangolo(p0, vci, p0t, p1t, p2t, vnp, p, prec)
        If (ok < 0) Then
            ' non interseca il triangolo
            Return 0
        End If

        ' The path is straight along vci, so this distance is the path length to p.
        d = G3d.DistanzaPuntoPunto(p0, p)

        Dim mvi As Double
        Dim mai As Double

        ' controllo delle posizioni a seconda dell'oriente
        mvi = vsi * vci
        ' mvi and mai are the speed and the net acceleration along vci. The rest follows the
        ' segment version.
        mai = (mat + maf) * vci

        Dim dd As Double
        Dim vdd As Double
        dd = MotoUniAcceleratoPosizione(0, mvi, mai, d)
        If (Double.IsInfinity(dd) OrElse dd < 0) Then
            dd = MotoUniAcceleratoVelocita(mvi, mai, 0)
            If (Double.IsInfinity(dd) OrElse dd < 0) Then
                Return 0
            End If
            ' istante raggiungibile
            MotoUniAccelerato(0, mvi, mai, dd, u, vdd)
            pu = p0 + u * vci
            vu = G3dVettore.Zero
            wu = 0
            tu = dd
            Return 2
        End If

        ' intersezione trovate
        MotoUniAccelerato(0, mvi, mai, dd, u, vdd)
        pu = p
        vu = vdd * vci
        tu = dd
        wu = w0
        ' Rotation as in the time-step overload, with dd as the elapsed time.
        If (Rb >= prec AndAlso Mb >= prec AndAlso Jb >= prec AndAlso fi >= prec) Then
            ' rotolamento
            Dim a_tan As Double ' modulo dell'accelerazione tangente
            Dim frat As Double ' rapporto delle forze d'attrito
            Dim t_atan As Double ' modulo dell'accelerazione tangente
            Dim an As Double ' modulo dell'accelerazione normale

            ' verifico la wu rotolamento a2
            frat = Double.PositiveInfinity
            t_atan = G3d.VetCompOrto(a, vci)
            If (Math.Abs(t_atan) > prec) Then
                a_tan = a * vci
                frat = Jb / (Mb * Rb * Rb + Jb) * Math.Abs(a_tan / t_atan)
            End If
            an = Math.Tan(fi * Math.PI / 180)
            If (an < frat) Then
                wu = wu + an * Mb * Rb / Jb * t_atan * dd
            Else
                wu = Math.Abs(vdd / Rb)
            End If
        End If
        ' Only a full run to p returns 3 + ok. Stops return 1 or 2 whatever ok is.
        Return 3 + ok

    End Function

    ''' <summary> Dato un segmento o curva inclinata in cui un corpo scorre in moto uniformemente accelerato o uniformemente accelerato con forze d'attrito viscoso,
    ''' calcola posizione velocità dei punti in cui esiste lo scorrimento con accelerazione del corpo costante o variabile.
    ''' </summary>
    ''' <param name="p0">punto iniziale della traiettoria</param>
    ''' <param name="v0">velocità iniziale del corpo</param>
    ''' <param name="a">accelerazione iniziale al tempo t=0 del corpo: nei tratti di scorrimento la accelerazione può voriare direzione e modulo, in tal caso bisogna fornire quella iniziale</param>
    ''' <param name="p0s">primo punto del segmento di scorrimento</param>
    ''' <param name="p1s">secondo punto del segmento di scorrimento</param>
    ''' <param name="pr">un punto della retta di intersezione</param>
    ''' <param name="vr">vettore della retta di intersezione</param>
    ''' <param name="fi">angolo formato dal piano del segmento e piano orizzontale[gradi]</param>
    ''' <param name="t0">primo istante</param>
    ''' <param name="t1">secondo istante</param>
    ''' <returns>numero di soluzioni 0 no soluzioni t0 e t1 non valgono,1una sola soluzione t0=t1, 2 due soluzioni t0 &lt; t1,
    ''' gli istanti trovati sono solo quelli con velcoità diversa da zero, se t0 o t1 &lt;0 il corpo non raggiunge la retta poichè lo scorrimento avviene solo in punti esterni alla retta stessa</returns>
    Public Function MotoScorrimentoIntersecaRetta(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, p0s As G2dPunto, p1s As G2dPunto, pr As G2dPunto, vr As G2dVettore, fi As Double, ByRef t0 As Double, ByRef t1 As Double) As Integer
        ' The default prec is 1e-8.
        Return MotoScorrimentoIntersecaRetta(p0, v0, a, p0s, p1s, pr, vr, fi, t0, t1, 0.00000001)
    End Function
    Public Function MotoScorrimentoIntersecaRetta(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, p0s As G2dPunto, p1s As G2dPunto, pr As G2dPunto, vr As G2dVettore, fi As Double, ByRef t0 As Double, ByRef t1 As Double, prec As Double) As Integer
        t0 = 0 : t1 = 0
        Dim mat, maf, mvt As Double
        Dim vf As G2dVettore
        Dim pi As G2dPunto
        Dim ok As Integer
        Dim maxd As Integer

        ' direzione versoe del moto
        vf = New G2dVettore(p0s, p1s)
        If (vf.Modulo2 <= prec) Then
            Return 0
        End If
        vf.Versore()
        maxd = -1
        ' maxd becomes 1 for motion along vf, 0 against it, and -1 at rest.
        MotoScorrimentoDati(v0, a, vf, fi, maxd, mvt, mat, maf, prec)

        If (maxd < 0) Then
            ' Il corpo è fermo poiche non esiste il moto
            Return 0
        End If

        ' calcolo del punto di intersezione 
        ' simulo una velocità iniziale unitaria nella direzione del moto
        ' lunigo le rette
        pi = p0
        ' Meeting point of the line through p0s along vf with the line (pr, vr). A result of 2
        ' is handled by taking pr as the point.
        ok = G2d.IntersecaRette(p0s, vf, pr, vr, pi, prec)
        If (ok = 0) Then
            Return 0
        End If

        If (ok = 2) Then
            pi = pr
            ok = 1
        End If

        ' caso puntuale riportato sullo staso piano della retta illimitata
        ' possibili punti estremi
        ' rpporto la soluzione al moto uniformemente accelerato
        Dim du As Double
        ' du is the signed distance of pi from p0 along vf, as in the 3D siblings. Whether pi
        ' lies between p0s and p1s is not checked.
        du = (pi - p0) * vf
        ' Both roots are returned as computed: negative ones included and, with a negative
        ' net acceleration, t0 later than t1.
        Return MotoUniAcceleratoPosizione(0, mvt, mat + maf, du, t0, t1)

    End Function
    ''' <summary> Dato un piano inclinato in cui un corpo in moto uniformemente accelerato, calcola il verso e il modulo delle forze totali
    ''' movimento, attrito e peso
    ''' </summary>
    ''' <param name="p0">punto iniziale della traiettoria</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione al tempo t=0</param>
    ''' <param name="p0t">primo punto del triangolo</param>
    ''' <param name="p1t">secondo punto del triangolo</param>
    ''' <param name="p2t">terzo punto del triangolo</param>
    ''' <param name="pp">punto della piano intersecante</param>
    ''' <param name="np">normale del piano intersecante</param>
    ''' <param name="fi">angolo formato dal piano del segmento e piano orizzontale[gradi]</param>
    ''' <param name="t0">primo istante </param>
    ''' <param name="t1">secondo istante</param>
    ''' <returns>numero di soluzioni 0 no soluzioni t0 e t1 non valgono,1una sola soluzione t0=t1, 2 due soluzioni t0 &lt; t1,
    ''' gli istanti trovati sono solo quelli con velcoità diversa da zero, se t0 o t1 &lt;0 il corpo non raggiunge la retta poichè lo scorrimento avviene solo in punti esterni alla retta stessa</returns>
    Public Function MotoScorrimentoIntersecaPiano(p0 As G3dPunto, v0 As G3dVettore, a As G3dVettore, p0t As G3dPunto, p1t As G3dPunto, p2t As G3dPunto, pp As G3dPunto, np As G3dVettore, fi As Double, ByRef t0 As Double, ByRef t1 As Double, prec As Double) As Integer
        t0 = 0 : t1 = 0
        Dim mat, maf As G3dVettore
        Dim vis, vf As G3dVettore
        Dim pi As G3dPunto
        Dim ok As Integer

        ' versore della normale concorde con il verso della forza peso nella componente esterna al piano
        Dim v01, v02 As G3dVettore
        Dim vnp As G3dVettore

        v01 = New G3dVettore(p0t, p1t)
        v02 = New G3dVettore(p0t, p2t)
        vnp = v01.ProdVett(v02)
        vnp.Versore()
        If (vnp.Modulo2 <= prec) Then ' segmenti allineati
            Return 0
        End If

        ' direzione versoe del moto
        Dim dir As Integer
        ' vis receives the in-plane velocity.
        dir = MotoScorrimentoDati(v0, a, vnp, fi, vis, mat, maf, prec)
        Select Case dir
            Case 0
                ' Il corpo è fermo poiche non esiste il moto
                Return 0
            Case Else

        End Select

        vf = mat + maf
        If (dir = 2) Then
            vf = vis
        End If
        vf.Versore()

        ' calcolo del punto di intersezione 
        ' simulo una velocità iniziale unitaria nella direzione del moto

        pi = p0
        ok = G3d.IntersecaRettaPiano(p0, vf, pp, np, pi, prec)
        If (ok = 0) Then
            Return 0
        End If

        ' A result of 2 takes p0 itself as the point, so du below is 0. The line version takes
        ' pr instead.
        If (ok = 2) Then
            pi = p0
            ok = 1
        End If
        ' caso puntuale riportato sullo staso piano della retta illimitata
        ' possibili punti estremi
        ' rpporto la soluzione al moto uniformemente accelerato
        Dim mvf, maf2, du As Double
        mvf = vis * vf
        maf2 = (mat + maf) * vf
        ' Here the sign of du comes from the geometry: it is the projection of pi - p0 on the
        ' direction of motion, negative when the plane lies behind.
        du = (pi - p0) * vf
        ' Both roots are returned as computed, negative ones included.
        Return MotoUniAcceleratoPosizione(0, mvf, maf2, du, t0, t1)

    End Function


    ''' <summary> Dato un segmento inclinato in cui un corpo scorre in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo
    ''' </summary>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="p0s">primo punto del segmento</param>
    ''' <param name="p1s">secondo punto del segmento</param>
    ''' <param name="mu">coefficnete d'attrito radente</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="mvt">modulo della forza del moto[N]</param>
    ''' <param name="mwt">momento d'attrito volvente della  forza del moto[Nm]</param>
    ''' <param name="mat">modulo della forza dell'attrito radente[N]</param>
    ''' <param name="maf">modulo della forza totale [N]</param>
    ''' <param name="prec">precisione utilizzata</param>
    ''' <returns>True se esiste un moto</returns>
    Public Function MotoRotolamento(v0 As G2dVettore, a As G2dVettore, p0s As G2dPunto, p1s As G2dPunto, mu As Double, Rb As Double, Mb As Double, Jb As Double, ByRef mvt As Double, ByRef mwt As Double, ByRef mat As Double, ByRef maf As Double, prec As Double) As Boolean
        ' Like MotoScorrimento, but mu is used directly as the friction coefficient, and
        ' rolling scales the driving term.
        Dim s, k As Double
        Dim vnf As G2dVettore
        Dim vseg As G2dVettore

        mvt = 0 : mwt = 0 : mat = 0 : maf = 0

        ' direzione del moto
        vseg = New G2dVettore(p0s, p1s)
        If (vseg.Modulo2 <= prec) Then
            Return False
        End If
        vseg.Versore()
        ' versore della normale verso l'alto
        vnf = vseg.Ruotato90a()
        ' modulo della componente della velocità nella direzione dle segmento
        mvt = v0 * vseg
        ' modulo della componente dell'accelerazione nella direzione dle segmento
        mat = a * vseg
        ' modulo della componente dell'accelerazione nella direzione normale
        s = a * vnf
        maf = 0
        If (mvt < -prec) Then
            ' verso contrario                
            maf = Math.Abs(s) * mu
        Else
            If (mvt > prec) Then
                ' verso concorde                   
                maf = -Math.Abs(s) * mu
            Else
                ' velocità nulla

                mvt = 0 ' per evitare -0

                If (mat < -prec) Then
                    ' verso contrario
                    maf = Math.Abs(s) * mu
                Else
                    If (mat > prec) Then
                        ' verso concorde
                        maf = -Math.Abs(s) * mu
                    Else
                        ' accelerazione nulla
                        mat = 0  ' per evitare -0
                        maf = 0
                    End If
                End If
                ' At rest, a friction at least as large as the driving term keeps the body
                ' still, as in MotoRotolamentoDati.
                If (Math.Abs(maf) >= Math.Abs(mat)) Then
                    mat = 0 : maf = 0
                    Return False
                End If
            End If
        End If
        ' Angular velocity for rolling without slipping, from the speed along the segment. Rb
        ' must not be zero.
        mwt = Math.Abs(mvt) / Rb
        ' k = Mb*Rb^2/(Mb*Rb^2 + Jb) is the share of the driving acceleration left after part
        ' of it goes into rotation. Example: a solid sphere, Jb = 0.4*Mb*Rb^2, gives k = 1/1.4
        ' ≈ 0.714; a thin ring, Jb = Mb*Rb^2, gives 0.5.
        k = Mb * Rb * Rb / (Mb * Rb * Rb + Jb)
        ' Only the driving term is scaled; maf keeps the full |s|*mu.
        mat = mat * k
        s = s * k

        Return True

    End Function
    ''' <summary> Dato un segmento in cui un corpo rotola in spazio tridimensionale in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo. per tanto bisogna conoscere il versore normale al piazno di scorrimento, il versore della normale deve avere la stessa direzione della componente in quest'ultima della forza peso. il verso può
    ''' essere concorde o scorde.
    ''' Se c'è il movimento la forza di attrito ha modulo maggiore nullo altrimenti le forze di attrito e movimento sono nulle.
    ''' </summary>
    ''' <param name="v0">vettore della velocità iniziale in modulo maggiore nullo</param>
    ''' <param name="a">vettore accelerazione</param>
    ''' <param name="vnp">versore della normale [verso concorde a quello della componente della forza peso] scorrimento indicante il piano e verso in cui è presente lo scorrimento</param>
    ''' <param name="mu">coefficente d'attrito radente</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="mvt">vettore modulo della componente della forza del moto indica la direzione dello scorrimento e verso se opposto rispetto ad accelerazione. </param>
    ''' <param name="mwt">momento d'attrito volvente della  forza del moto[Nm]</param>
    ''' <param name="mat">vettore modulo della forza dell'attrito si avrà nella direzione e verso contrario al movimento</param>
    ''' <param name="maf">vettore modulo della componente della forza peso di scorrimento, la direzione e verso sarà uguale a quella della normale</param>
    ''' <param name="prec">precisione utilizzata</param>
    ''' <returns>True se esiste un moto</returns>
    Public Function MotoRotolamento(v0 As G3dVettore, a As G3dVettore, vnp As G3dVettore, mu As Double, Rb As Double, Mb As Double, Jb As Double, ByRef mvt As G3dVettore, ByRef mwt As Double, ByRef mat As G3dVettore, ByRef maf As G3dVettore, prec As Double) As Boolean
        Dim s, k As G3dVettore

        mvt = G3dVettore.Zero : mwt = 0 : mat = G3dVettore.Zero : maf = G3dVettore.Zero

        ' direzione del moto

        If (vnp.Modulo2 <= prec) Then
            Return False
        End If

        s = v0 * vnp * vnp
        ' parte reale della velocità esterna al piano
        mvt = v0 - s
        ' modulo della componente dell'accelerazione nella direzione normale
        k = a * vnp * vnp
        mat = a - k
        maf = G3dVettore.Zero
        If (mvt.Modulo2 >= prec) Then
            ' verso contrario                
            maf = mvt
            ' The size is the normal acceleration times mu, and the direction comes from mvt.
            maf.Modulo = -k.Modulo * mu
        Else
            ' velocità nulla
            mvt = G3dVettore.Zero ' per evitare -0
            If (mat.Modulo2 >= prec) Then
                ' verso contrario
                maf = mat
                maf.Modulo = -k.Modulo * mu
            Else
                ' accelerazione nulla
                mat = G3dVettore.Zero ' per evitare -0
                maf = G3dVettore.Zero
            End If
            If (maf.Modulo2 >= mat.Modulo2) Then
                mat = G3dVettore.Zero : maf = G3dVettore.Zero
                Return False
            End If
        End If
        ' Angular velocity from the in-plane speed; Rb must not be zero.
        mwt = mvt.Modulo / Rb
        Dim kn As Double = Mb * Rb * Rb / (Mb * Rb * Rb + Jb)
        ' Only mat is scaled; maf keeps its full value.
        mat = mat * kn
        k = k * kn
        Return True

    End Function
    ''' <summary> Dato un segmento inclinato in cui un corpo scorre in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo
    ''' </summary>
    ''' <param name="p0">punto iniziale della traiettoria</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="p0s">primo punto del segmento di scorrimento</param>
    ''' <param name="p1s">secondo punto del segmento di scorrimento</param>
    ''' <param name="mu">coefficnete d'attrito radente</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="t">tempo</param>
    ''' <param name="pt">punto della traiettoria al tempo t</param>
    ''' <param name="vt">velocità della traiettoria al tempo t</param>
    ''' <param name="wt">velocità angolare al tempo t</param>
    ''' <param name="prec">precisione usata</param>
    Public Sub MotoRotolamento(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, p0s As G2dPunto, p1s As G2dPunto, mu As Double, Rb As Double, Mb As Double, Jb As Double, t As Double, ByRef pt As G2dPunto, ByRef vt As G2dVettore, ByRef wt As Double, prec As Double)
        Dim mvt, maf, mat As Double
        Dim mwt As Double
        Dim s0t, v0t As Double
        Dim vs As G2dVettore
        Dim u0, u As Double

        ' moto lungo il segmento
        mvt = 0 : mat = 0 : maf = 0
        mwt = 0
        ' The Boolean result is not used. A zero-length segment leaves all the terms at 0.
        MotoRotolamento(v0, a, p0s, p1s, mu, Rb, Mb, Jb, mvt, mwt, mat, maf, prec)
        vs = New G2dVettore(p0s, p1s)
        vs.Versore()
        ' determino la passizione iniziale e la velocità inizile sul segmnento
        s0t = (p0 - p0s) * vs
        v0t = 0
        ' The net acceleration is mat + maf, with mat already scaled for rolling. The friction
        ' direction is fixed from the state at t = 0.
        MotoUniAccelerato(s0t, mvt, mat + maf, t, u0, u)
        pt = p0s + vs * u0
        vt = vs * u

        ' Pure rolling is assumed here, with no slip test, unlike MotoScorrimento.
        wt = Math.Abs(u) / Rb

    End Sub
    ''' <summary> Dato un segmento inclinato in cui un corpo scorre in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo
    ''' </summary>
    ''' <param name="p0">punto iniziale della traiettoria</param>
    ''' <param name="v0">vettore della velocità iniziale in modulo maggiore nullo</param>
    ''' <param name="a">vettore accelerazione</param>
    ''' <param name="vnp">versore della normale [verso concorde a quello della componente della forza peso] scorrimento indicante il piano e verso in cui è presente lo scorrimento</param>
    ''' <param name="mu">coefficente d'attrito radente</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="t">tempo</param>
    ''' <param name="pt">punto della traiettoria al tempo t</param>
    ''' <param name="vt">velocità della traiettoria al tempo t</param>
    ''' <param name="wt">velocità angolare al tempo t nella direzione di rotazione</param>
    ''' <param name="prec">precisione usata</param>
    Public Sub MotoRotolamento(p0 As G3dPunto, v0 As G3dVettore, a As G3dVettore, vnp As G3dVettore, mu As Double, Rb As Double, Mb As Double, Jb As Double, t As Double, ByRef pt As G3dPunto, ByRef vt As G3dVettore, ByRef wt As Double, prec As Double)
        Dim mat, maf, mvt As G3dVettore
        Dim vsc, vs As G3dVettore
        Dim u0, u As Double
        Dim mwt As Double

        ' moto lungo il segmento
        mvt = G3dVettore.Zero : mat = G3dVettore.Zero : maf = G3dVettore.Zero
        mwt = 0
        MotoRotolamento(v0, a, vnp, mu, Rb, Mb, Jb, mvt, mwt, mat, maf, prec)
        vsc = mat + maf

        vs = G3dVettore.Zero
        ' The direction is chosen as in the sliding version: velocity while moving, net
        ' acceleration otherwise.
        If (mvt.Modulo2 >= prec) Then
            vs = mvt
        Else
            vs = vsc
        End If
        vs.Versore()

        ' determino la passizione iniziale e la velocità iniziale sul segmnento
        Dim mv0t, v0t As Double
        mv0t = mvt * vs ' modulo della velocità iniziale nella direzione dello sceorrimento
        v0t = vsc * vs ' modulo della velocità iniziale nella direzione d'inclinazione
        u0 = 0 : u = 0 ' posizione e velocita al tempo t lungo la linea di scorrimento
        MotoUniAccelerato(0, mv0t, v0t, t, u0, u)

        pt = p0 + vs * u0
        vt = vs * u
        ' Pure rolling is assumed, as in the 2D overload.
        wt = Math.Abs(u) / Rb
    End Sub

    ''' <summary> Dato un segmento inclinato in cui un corpo scorre in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo
    ''' </summary>
    ''' <param name="vseg">vettore del segmento scorrevole</param>
    ''' <param name="v0">vettore della velocità iniziale in modulo maggiore nullo</param>
    ''' <param name="a">vettore accelerazione</param>
    ''' <param name="mu">coefficente d'attrito radente</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="dir">se vale 0 o 1 se coincidente con il sistema di riferimento allora esiste il moto, se vale -1 no moto</param>
    ''' <param name="mvt">modulo della forza del moto[N]</param>
    ''' <param name="mwt">momento d'attrito volvente della  forza del moto[Nm]</param>
    ''' <param name="mat">modulo della forza dell'attrito[N]</param>
    ''' <param name="maf">modulo della forza ortogonale[N]</param>
    ''' <param name="prec">precisione utilizzata</param>
    Private Sub MotoRotolamentoDati(v0 As G2dVettore, a As G2dVettore, vseg As G2dVettore, mu As Double, Rb As Double, Mb As Double, Jb As Double, ByRef dir As Integer, ByRef mvt As Double, ByRef mwt As Double, ByRef mat As Double, ByRef maf As Double, prec As Double)
        ' vseg must already be a unit vector. dir is 1 along vseg, 0 against it, -1 for no
        ' motion.
        Dim vnf As G2dVettore
        Dim s, k As Double


        ' versore della normale verso l'estrno
        vnf = vseg.Ruotato90a()
        ' modulo della componente della velocità nella direzione dle segmento
        mvt = v0 * vseg
        ' modulo della componente dell'accelerazione nella direzione dle segmento
        mat = a * vseg
        ' modulo della componente dell'accelerazione nella direzione normale
        s = a * vnf
        maf = 0
        dir = -1
        If (mvt < -prec) Then
            ' verso contrario
            maf = Math.Abs(s) * mu
            dir = 0
        Else
            If (mvt > prec) Then
                ' verso concorde                   
                maf = -Math.Abs(s) * mu
                dir = 1
            Else
                ' velocità nulla
                If (mat < -prec) Then
                    ' verso contrario                        
                    maf = Math.Abs(s) * mu
                    dir = 0
                    ' The start-from-rest test uses mat before the rolling scale applied
                    ' below, so friction is compared with the full driving term. Example: mat
                    ' = 2 and |s| = 9.8: mu = 0.15 gives |maf| = 1.47 and motion, while mu =
                    ' 0.25 gives 2.45 and rest.
                    If (Math.Abs(maf) >= Math.Abs(mat)) Then
                        dir = -1
                    End If
                Else
                    If (mat > prec) Then
                        ' verso concorde                            
                        maf = -Math.Abs(s) * mu
                        dir = 1
                        If (Math.Abs(maf) >= Math.Abs(mat)) Then
                            dir = -1
                        End If
                    Else
                        ' accelerazione nulla
                        mat = 0  ' per evitare -0
                        maf = 0
                        dir = -1
                    End If
                End If
                mvt = 0 ' per evitare -0
            End If
        End If
        mwt = Math.Abs(mvt) / Rb
        k = Mb * Rb * Rb / (Mb * Rb * Rb + Jb)
        ' The scaling comes after the dir tests, so it cannot change dir.
        mat = mat * k
        s = s * k
    End Sub
    ''' <summary> Dato un segmento inclinato in cui un corpo scorre in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo
    ''' </summary>
    ''' <param name="vnp">versore della normale al piano di scorrimento</param>
    ''' <param name="v0">vettore della velocità iniziale in modulo maggiore nullo</param>
    ''' <param name="a">vettore accelerazione</param>
    ''' <param name="mu">coefficente d'attrito radente</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="mvt">vettore modulo della componente della forza del moto indica la direzione dello scorrimento e verso se opposto rispetto ad accelerazione. </param>
    ''' <param name="mwt">momento d'attrito volvente della  forza del moto[Nm]</param>
    ''' <param name="mat">vettore modulo della forza dell'attrito si avrà nella direzione e verso contrario al movimento</param>
    ''' <param name="maf">vettore modulo della componente della forza peso di scorrimento, la direzione e verso sarà uguale a quella della normale</param>
    ''' <param name="prec">precisione utilizzata</param>
    ''' <returns> se vale 0 no moto, se vale 1 il moto segue l'accelerazione, se vale 2 il moto segue la velocità</returns>
    Private Function MotoRotolamentoDati(v0 As G3dVettore, a As G3dVettore, vnp As G3dVettore, mu As Double, Rb As Double, Mb As Double, Jb As Double, ByRef mvt As G3dVettore, ByRef mwt As Double, ByRef mat As G3dVettore, ByRef maf As G3dVettore, prec As Double) As Integer
        Dim s, k As G3dVettore

        s = v0 * vnp * vnp
        ' parte reale della velocità esterna al piano
        mvt = v0 - s

        ' modulo della componente dell'accelerazione nella direzione normale
        k = a * vnp * vnp
        mat = a - k
        maf = G3dVettore.Zero
        MotoRotolamentoDati = 0
        If (mvt.Modulo2 >= prec) Then
            ' verso contrario                
            maf = mvt
            maf.Modulo = -k.Modulo * mu
            MotoRotolamentoDati = 2
        Else
            ' velocità nulla
            If (mat.Modulo2 >= prec) Then
                ' verso contrario
                maf = mat
                maf.Modulo = -k.Modulo * mu
                MotoRotolamentoDati = 1
                ' This test also runs before the scaling at the end, so it uses the full
                ' in-plane acceleration.
                If (maf.Modulo2 >= mat.Modulo2) Then
                    MotoRotolamentoDati = 0
                End If
            Else
                ' accelerazione nulla
                mat = G3dVettore.Zero ' per evitare -0
                maf = G3dVettore.Zero
                MotoRotolamentoDati = 0
            End If
            mvt = G3dVettore.Zero ' per evitare -0
        End If

        mwt = mvt.Modulo / Rb
        Dim kn As Double = Mb * Rb * Rb / (Mb * Rb * Rb + Jb)
        ' Only mat is scaled.
        mat = mat * kn
        k = k * kn
    End Function
    ''' <summary> Dato un segmento inclinato in cui un corpo scorre in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo
    ''' </summary>
    ''' <param name="p0">punto iniziale della traiettoria</param>
    ''' <param name="v0">vettore della velocità iniziale in modulo maggiore nullo</param>
    ''' <param name="a">vettore accelerazione</param>
    ''' <param name="p0s">primo punto del segmento scorrevole</param>
    ''' <param name="p1s">secondo punto del segmento scorrevole</param>
    ''' <param name="mu">coefficnete d'attrito radente</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="pu">punto finale della traiettoria</param>
    ''' <param name="vu">velocità finale</param>
    ''' <param name="wu">velocità angolare finale al tempo tu nella direzione di rotazione</param>
    ''' <param name="tu">Tempo a cui calolare la posizione accelerazione velocità [sec]</param>
    ''' <param name="prec">precisione usata nulla</param>
    ''' <returns>0 non esiste la posizione 1 posizione e velocità nulla, 2 posizione iniziale e velocita nulla diversa dall'iniziale, 3 moto normale</returns>
    Public Function MotoRotolamento(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, p0s As G2dPunto, p1s As G2dPunto, mu As Double, Rb As Double, Mb As Double, Jb As Double, ByRef pu As G2dPunto, ByRef vu As G2dVettore, ByRef wu As Double, ByRef tu As Double, prec As Double) As Integer
        Dim mvt, maf, mat, mwt As Double
        Dim vs As G2dVettore
        Dim ds, dv As Double
        Dim maxd As Integer

        ' punti iniziali
        pu = p0
        vu = v0
        ' The initial angular velocity assumes rolling from the start. It uses the whole speed
        ' of v0, not its component along the segment.
        wu = v0.Modulo / Rb
        tu = 0

        ' moto lungo il segmento
        vs = New G2dVettore(p0s, p1s) ' vettore del segmento
        If (vs.Modulo2 <= prec) Then
            Return 0
        End If
        vs.Versore() ' modulo dell'accelerazione sul segmento

        maxd = -1
        ' determino la direzione versoe del moto
        MotoRotolamentoDati(v0, a, vs, mu, Rb, Mb, Jb, maxd, mvt, mwt, mat, maf, prec)
        If (maxd < 0) Then
            ' Il corpo è fermo poiche non esiste il moto
            vu = G2dVettore.Zero
            wu = 0
            Return 1
        End If

        ' siccome il moto è esterno al sistema di riferimento la posdizione dup trovata
        Dim d, du As Double
        If (maxd > 0) Then
            ' moto o dell'origine o concorde al sistema di riferimento
            ' posizione estrema trovata

            ' verifico che p1s sia raggiungibile
            d = G2d.DistanzaPuntoPunto(p0, p1s)
            du = MotoUniAcceleratoPosizione(0, mvt, mat + maf, d)
            If (Double.IsInfinity(du) OrElse du < 0) Then
                ' posizione non raggiungibile,
                du = MotoUniAcceleratoVelocita(mvt, mat + maf, 0)
                If (Double.IsInfinity(du) OrElse du < 0) Then
                    Return 0
                End If
                ' istante raggiungibile
                MotoUniAccelerato(0, mvt, mat + maf, du, ds, dv)
                pu = p0 + ds * vs
                vu = G2dVettore.Zero
                wu = 0
                tu = du
                Return 2
            End If

            ' intersezione trovate
            MotoUniAccelerato(0, mvt, mat + maf, du, ds, dv)
            pu = p1s
            vu = dv * vs
            tu = du
            ' Rolling at the end: taken from the final speed along the segment.
            wu = Math.Abs(dv) / Rb
            Return 3
        End If

        ' moto o dell'origine o contrario al sistema di riferimento
        ' posizione estrema trovata

        ' verifico che p0s sia raggiungibile
        d = -G2d.DistanzaPuntoPunto(p0, p0s)
        du = MotoUniAcceleratoPosizione(0, mvt, mat + maf, d)
        If (Double.IsInfinity(du) OrElse du < 0) Then
            ' posizione non raggiungibile,
            du = MotoUniAcceleratoVelocita(mvt, mat + maf, 0)
            If (Double.IsInfinity(du) OrElse du < 0) Then
                Return 0
            End If
            ' istante raggiungibile
            MotoUniAccelerato(0, mvt, mat + maf, du, ds, dv)
            pu = p0 + ds * vs
            vu = G2dVettore.Zero
            wu = 0
            tu = du
            Return 2
        End If

        ' intersezione trovate
        MotoUniAccelerato(0, mvt, mat + maf, du, ds, dv)
        pu = p0s
        vu = dv * vs
        tu = du
        wu = Math.Abs(dv) / Rb
        Return 3


    End Function
    ''' <summary> Dato un segmento inclinato in cui un corpo scorre in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo
    ''' </summary>
    ''' <param name="p0">punto iniziale della traiettoria</param>
    ''' <param name="v0">vettore della velocità iniziale in modulo maggiore nullo</param>
    ''' <param name="a">vettore accelerazione</param>
    ''' <param name="p0t">primo punto del triangolo</param>
    ''' <param name="p1t">secondo punto del triangolo</param>
    ''' <param name="p2t">terzo punto del triangolo</param>
    ''' <param name="mu">coefficnete d'attrito radente</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="pu">punto finale della traiettoria</param>
    ''' <param name="vu">velocità finale</param>
    ''' <param name="wu">velocità angolare finale nella direzione di rotazione</param>
    ''' <param name="tu">tempo al contatto</param>
    ''' <param name="prec">precisione usata nulla</param>
    ''' <returns>0 non esiste la posizione 1 posizione e velocità nulla nella direzione v0, 2 posizione iniziale e velocita nulla diversa dall'iniziale nella direzione v0, 3 moto normale nella direzione v0, 4 posizione e velocità nulla nella direzione contraria a v0, 5 posizione iniziale e velocita nulla diversa dall'iniziale nella direzione contraria a v0, 6 moto normale nella direzione contraria a v0</returns>
    Public Function MotoRotolamento(p0 As G3dPunto, v0 As G3dVettore, a As G3dVettore, p0t As G3dPunto, p1t As G3dPunto, p2t As G3dPunto, mu As Double, Rb As Double, Mb As Double, Jb As Double, ByRef pu As G3dPunto, ByRef vu As G3dVettore, ByRef wu As Double, ByRef tu As Double, prec As Double) As Integer
        Dim mat, maf As G3dVettore
        Dim vsi As G3dVettore
        Dim mwt As Double

        ' punti iniziali
        pu = p0
        vu = v0
        ' As in 2D: the whole speed of v0 divided by Rb.
        wu = v0.Modulo / Rb
        tu = 0

        ' sul triangolo
        ' versore della normale concorde con il verso della forza peso nella componente esterna al piano
        Dim v01, v02 As G3dVettore
        Dim vnp As G3dVettore

        v01 = New G3dVettore(p0t, p1t)
        v02 = New G3dVettore(p0t, p2t)
        vnp = v01.ProdVett(v02)
        vnp.Versore()
        If (vnp.Modulo2 <= prec) Then ' segmenti allineati
            Return 0
        End If

        ' moto lungo la normale
        Dim dir As Integer
        dir = MotoRotolamentoDati(v0, a, vnp, mu, Rb, Mb, Jb, vsi, mwt, mat, maf, prec)
        Select Case dir
            Case 0
                ' Il corpo è fermo poiche non esiste il moto
                vu = G3dVettore.Zero
                wu = 0
                Return 1
            Case Else

        End Select

        ' ricerca dell'intersezione minima
        ' scelgo il vettore di maggior valore tra vseg e vscv se quello del moto non è nullo
        Dim vdr As G3dVettore
        Dim p As G3dPunto
        Dim ok As Integer
        Dim du, d As Double
        ' Code 2 follows the velocity, code 1 the net acceleration from rest.
        vdr = mat + maf
        If (dir = 2) Then
            vdr = vsi
        End If
        vdr.Versore()

        ok = G3d.PosizioneRaggioTriangolo(p0, vdr, p0t, p1t, p2t, vnp, p, prec)
        If (ok < 0) Then
            ' non interseca il triangolo
            Return 0
        End If

        d = G3d.DistanzaPuntoPunto(p0, p)

        Dim mvt2 As Double
        Dim mat2 As Double

        ' controllo delle posizioni a seconda dell'osrrimento

        mvt2 = vsi * vdr
        mat2 = (mat + maf) * vdr

        Dim dd As Double
        Dim vd As Double
        dd = MotoUniAcceleratoPosizione(0, mvt2, mat2, d)
        If (Double.IsInfinity(dd) OrElse dd < 0) Then
            dd = MotoUniAcceleratoVelocita(mvt2, mat2, 0)
            If (Double.IsInfinity(dd) OrElse dd < 0) Then
                Return 0
            End If
            ' istante raggiungibile
            MotoUniAccelerato(0, mvt2, mat2, dd, du, vd)
            pu = p0 + du * vdr
            vu = G3dVettore.Zero
            wu = 0
            tu = dd
            Return 2
        End If

        ' intersezione trovate
        MotoUniAccelerato(0, mvt2, mat2, dd, du, vd)
        pu = p
        vu = vd * vdr
        ' Rolling at p, from the final speed along vdr.
        wu = Math.Abs(vd) / Rb
        tu = dd
        ' Only a full run to p returns 3 + ok.
        Return 3 + ok
    End Function

    ''' <summary> Dato un segmento o una curva inclinata in cui un corpo rotola in moto uniformemente accelerato,
    ''' calcola posizione velocità dei punti in cui esiste lo scorrimento con accelerazione del corpo costante o variabile.
    ''' </summary>
    ''' <param name="p0">punto iniziale della traiettoria</param>
    ''' <param name="v0">velocità iniziale del corpo</param>
    ''' <param name="a">accelerazione iniziale al tempo t=0 del corpo: nei tratti di scorrimento la accelerazione può voriare direzione e modulo, in tal caso bisogna fornire quella iniziale</param>
    ''' <param name="p0s">primo punto del segmento di scorrimento</param>
    ''' <param name="p1s">secondo punto del segmento di scorrimento</param>
    ''' <param name="pr">un punto della retta di intersezione</param>
    ''' <param name="vr">vettore della retta di intersezione</param>
    ''' <param name="mu">coefficente d'attrito</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="t0">primo istante</param>
    ''' <param name="t1">secondo istante</param>
    ''' <returns>numero di soluzioni 0 no soluzioni t0 e t1 non valgono,1una sola soluzione t0=t1, 2 due soluzioni t0 &lt; t1,
    ''' gli istanti trovati sono solo quelli con velcoità diversa da zero, se t0 o t1 &lt;0 il corpo non raggiunge la retta poichè lo scorrimento avviene solo in punti esterni alla retta stessa</returns>
    Public Function MotoRotolamentoIntersecaRetta(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, p0s As G2dPunto, p1s As G2dPunto, pr As G2dPunto, vr As G2dVettore, mu As Double, Rb As Double, Mb As Double, Jb As Double, ByRef t0 As Double, ByRef t1 As Double) As Integer
        ' The default prec is 1e-8.
        Return MotoRotolamentoIntersecaRetta(p0, v0, a, p0s, p1s, pr, vr, mu, Rb, Mb, Jb, t0, t1, 0.00000001)
    End Function
    ''' <summary> Dato un segmento o una curva inclinata in cui un corpo rotola in moto uniformemente accelerato,
    ''' calcola posizione velocità dei punti in cui esiste lo scorrimento con accelerazione del corpo costante o variabile.
    ''' </summary>
    ''' <param name="p0">punto iniziale della traiettoria</param>
    ''' <param name="v0">velocità iniziale del corpo</param>
    ''' <param name="a">accelerazione iniziale al tempo t=0 del corpo: nei tratti di scorrimento la accelerazione può voriare direzione e modulo, in tal caso bisogna fornire quella iniziale</param>
    ''' <param name="p0s">primo punto del segmento di scorrimento</param>
    ''' <param name="p1s">secondo punto del segmento di scorrimento</param>
    ''' <param name="pr">un punto della retta di intersezione</param>
    ''' <param name="vr">vettore della retta di intersezione</param>
    ''' <param name="mu">coefficente d'attrito</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="t0">primo istante</param>
    ''' <param name="t1">secondo istante</param>
    ''' <param name="prec">precisione usata</param>
    ''' <returns>numero di soluzioni 0 no soluzioni t0 e t1 non valgono,1una sola soluzione t0=t1, 2 due soluzioni t0 &lt; t1,
    ''' gli istanti trovati sono solo quelli con velcoità diversa da zero, se t0 o t1 &lt;0 il corpo non raggiunge la retta poichè lo scorrimento avviene solo in punti esterni alla retta stessa</returns>
    Public Function MotoRotolamentoIntersecaRetta(p0 As G2dPunto, v0 As G2dVettore, a As G2dVettore, p0s As G2dPunto, p1s As G2dPunto, pr As G2dPunto, vr As G2dVettore, mu As Double, Rb As Double, Mb As Double, Jb As Double, ByRef t0 As Double, ByRef t1 As Double, prec As Double) As Integer
        t0 = 0 : t1 = 0
        Dim mat, maf, mvt, mwt As Double
        Dim vf As G2dVettore
        Dim pi As G2dPunto
        Dim ok As Integer
        Dim maxd As Integer

        ' direzione versoe del moto
        vf = New G2dVettore(p0s, p1s)
        If (vf.Modulo2 <= prec) Then
            Return 0
        End If
        vf.Versore()
        maxd = -1
        MotoRotolamentoDati(v0, a, vf, mu, Rb, Mb, Jb, maxd, mvt, mwt, mat, maf, prec)

        If (maxd < 0) Then
            ' Il corpo è fermo poiche non esiste il moto
            Return 0
        End If

        ' calcolo del punto di intersezione 
        ' simulo una velocità iniziale unitaria nella direzione del moto
        ' lunigo le rette
        pi = p0
        ' As in the sliding version, a result of 2 takes pr as the meeting point.
        ok = G2d.IntersecaRette(p0s, vf, pr, vr, pi, prec)
        If (ok = 0) Then
            Return 0
        End If

        If (ok = 2) Then
            pi = pr
            ok = 1
        End If

        ' caso puntuale riportato sullo staso piano della retta illimitata
        ' possibili punti estremi
        ' rpporto la soluzione al moto uniformemente accelerato
        Dim du As Double
        ' du is the signed distance of pi from p0 along vf. pi is not checked against the
        ' segment ends.
        du = (pi - p0) * vf
        Return MotoUniAcceleratoPosizione(0, mvt, mat + maf, du, t0, t1)

    End Function

    ''' <summary> Dato un piano inclinato in cui un corpo scorre in moto uniformemente accelerato, calcola direziuone e verso e modulo delle forze totali
    ''' movimento, attrito e peso sul corpo
    ''' </summary>
    ''' <param name="p0">punto iniziale della traiettoria</param>
    ''' <param name="v0">velocità iniziale</param>
    ''' <param name="a">accelerazione</param>
    ''' <param name="p0t">primo punto del segmento</param>
    ''' <param name="p1t">secondo punto del segmento</param>
    ''' <param name="p2t">secondo punto del segmento</param>
    ''' <param name="pp">punto della piano intersecante</param>
    ''' <param name="np">normale del piano intersecante</param>
    ''' <param name="mu">coefficnete d'attrito radente</param>
    ''' <param name="Rb">raggio al contatto[m]</param>
    ''' <param name="Mb">massa del corpo[kg]</param>
    ''' <param name="Jb">momento d'india rispetto al proprio asse, nella direzione di rotazione[kg m2]</param>
    ''' <param name="t0">primo istante</param>
    ''' <param name="t1">secondo istante</param>
    ''' <param name="prec">precisione usata nulla</param>
    ''' <returns>0 non esiste la posizione 1 posizione e velocità nulla, nella direzione di r2 coincidente con la velocnità inizile  2 posizione 
    ''' inizile e velocita nulla diversa dall'iniziale nella direzione di r2 coincidente con la velocnità inizile  3 moto normale r2 coincidente con la velocnità inizile, 4 posizione e velocità nulla nella direzione di r1 non coincidente con la velocnità inizile,
    '''  5 posizione inizile e velocita nulla diversa dall'iniziale nella direzione di r1 non coincidente con la velocnità inizile, 6 moto normale r1
    ''' non coincidente con la velocnità inizile</returns>
    Public Function MotoRotolamentoIntersecaPiano(p0 As G3dPunto, v0 As G3dVettore, a As G3dVettore, p0t As G3dPunto, p1t As G3dPunto, p2t As G3dPunto, pp As G3dPunto, np As G3dVettore, mu As Double, Rb As Double, Mb As Double, Jb As Double, ByRef t0 As Double, ByRef t1 As Double, prec As Double) As Integer
        t0 = 0 : t1 = 0
        Dim mat, maf As G3dVettore
        Dim mwt As Double
        Dim vis, vf As G3dVettore

        Dim pi As G3dPunto
        Dim ok As Integer

        ' versore della normale concorde con il verso della forza peso nella componente esterna al piano
        Dim v01, v02 As G3dVettore
        Dim vnp As G3dVettore

        v01 = New G3dVettore(p0t, p1t)
        v02 = New G3dVettore(p0t, p2t)
        vnp = v01.ProdVett(v02)
        vnp.Versore()
        If (vnp.Modulo2 <= prec) Then ' segmenti allineati
            Return 0
        End If

        ' direzione del verso del moto
        Dim dir As Integer
        dir = MotoRotolamentoDati(v0, a, vnp, mu, Rb, Mb, Jb, vis, mwt, mat, maf, prec)
        Select Case dir
            Case 0
                ' Il corpo è fermo poiche non esiste il moto
                Return 0
            Case Else

        End Select

        vf = mat + maf
        If (dir = 2) Then
            vf = vis
        End If
        vf.Versore()

        ' calcolo del punto di intersezione 
        ' simulo una velocità iniziale unitaria nella direzione del moto

        pi = p0
        ok = G3d.IntersecaRettaPiano(p0, vf, pp, np, pi, prec)
        If (ok = 0) Then
            Return 0
        End If

        ' A result of 2 takes p0 itself, so du is 0.
        If (ok = 2) Then
            pi = p0
            ok = 1
        End If
        ' caso puntuale riportato sullo staso piano della retta illimitata
        ' possibili punti estremi
        ' rpporto la soluzione al moto uniformemente accelerato
        Dim mf, maf2, du As Double
        mf = vis * vf
        maf2 = (mat + maf) * vf
        ' The sign of du comes from the projection on the direction of motion.
        du = (pi - p0) * vf
        Return MotoUniAcceleratoPosizione(0, mf, maf2, du, t0, t1)

    End Function

#End Region

End Module
