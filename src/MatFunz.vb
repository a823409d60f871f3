Imports System.Math
Imports System.Xml.Serialization


''' <summary>
''' Collezione di metodi utili per il calcolo scientifico.
''' </summary>
Friend Module MatFunz

    ''' <summary>
    ''' This must equal the length of cof_erf, because ErfcCheb starts its loop at ncof_erf - 1.
    ''' </summary>
    Private Const ncof_erf As Integer = 28
    Private cof_erf() As Double = New Double(27) _
        {-1.3026537197817094,
         0.6419697923564902,
         0.019476473204185836,
         -0.00956151478680863,
         -0.000946595344482036,
         0.000366839497852761,
         4.2523324806907E-05,
         -2.0278578112534E-05,
         -1.624290004647E-06,
         1.30365583558E-06,
         1.5626441722E-08,
         -8.5238095915E-08,
         6.529054439E-09,
         5.059343495E-09,
         -9.91364156E-10,
         -2.27365122E-10,
         9.6467911E-11,
         2.394038E-12,
         -6.886027E-12,
         8.94487E-13,
         3.13092E-13,
         -1.12708E-13,
         3.81E-16,
         7.106E-15,
         -1.523E-15,
         -9.4E-17,
         1.21E-16,
         -2.8E-17}

    ''' <summary>
    ''' GammLn loops 0 To 13 with a literal bound; keep that bound equal to ncof_gam - 1 and to
    ''' the length of cof_gam minus 1.
    ''' </summary>
    Private Const ncof_gam As Integer = 14
    Private cof_gam() As Double = New Double(13) _
        {57.15623566586292,
         -59.59796035547549,
         14.136097974741746,
         -0.4919138160976202,
         3.399464998481189E-05,
         4.652362892704858E-05,
         -9.837447530487956E-05,
         0.0001580887032249125,
         -0.00021026444172410488,
         0.00021743961811521265,
         -0.0001643181065367639,
         8.441822398385275E-05,
         -2.6190838401581408E-05,
         3.6899182659531625E-06}

    ''' <summary>
    ''' y_gau and w_gau are paired by index and both need n_gau entries. BetaIApprox maps each
    ''' y_gau from [0, 1] onto the interval between x and xu.
    ''' </summary>
    Private Const n_gau As Integer = 18
    Private y_gau() As Double = New Double(17) _
        {0.0021695375159141994, 0.011413521097787704, 0.027972308950302116, 0.05172701560049242, 0.08250222548434094, 0.12007019910960293, 0.1641528330075247, 0.21442376986779355, 0.27051082840644336, 0.33199876341447887, 0.39843234186401943, 0.46931971407375483, 0.5441360555665797, 0.6223274528803108, 0.7033150046559717, 0.7864991076831345, 0.8712638961906152, 0.9569818015262914}
    Private w_gau() As Double = New Double(17) _
        {0.005565719664244557, 0.01291594728406542, 0.020181515297735382, 0.027298621498568734, 0.03421381077029954, 0.04087575092364326, 0.04723508349026558, 0.05324471397775969, 0.0588601442453248, 0.06403979735501548, 0.06874532383573641, 0.07294188500565309, 0.07659841064587064, 0.07968782891207167, 0.0821872667043397, 0.08407821897966195, 0.08534668573933872, 0.08598327567039482}

#Region "Integrazione numerica"

    ''' <summary>
    ''' Integra numericamente una funzione tra a e b con il metodo dei trapezi.
    ''' La routine va richiamata con valori successivi di n (1, 2, 3, ...): con n = 1
    ''' sono valutati gli estremi e viene ritornato il valore medio moltiplicato per
    ''' l'ampiezza dell'intervallo; a ogni chiamata successiva sono aggiunti 2^(n-2) punti
    ''' interni e la stima precedente, memorizzata dalla routine, viene raffinata.
    ''' </summary>
    ''' <param name="f">funzione</param>
    ''' <param name="a">limite inferiore di integrazione</param>
    ''' <param name="b">limite superiore di integrazione</param>
    ''' <param name="n">passo di raffinamento; la prima chiamata deve avere n = 1.</param>
    ''' <returns>ritorna la stima raffinata dell'integrale da a a b della funzione.</returns>
    Public Function IntegraTrapezoidale(ByVal f As IMatFunzione,
                                        ByVal a As Double, ByVal b As Double,
                                        ByVal n As Integer) As Double

        ' Static keeps the estimate between calls, and every caller shares it. The calls for
        ' one integral must therefore run n = 1, 2, 3, ... with the same f, a and b, and must
        ' not interleave with another integration.
        Static eImpreciso As Double = 0.0

        If (n = 1) Then
            eImpreciso = 0.5 * (b - a) * (f.Valore(a) + f.Valore(b))
            Return eImpreciso
        Else
            ' it is 2^(n-2) new points. For example, n = 4 gives it = 4, spaced del = (b-a)/4
            ' and offset by del/2, so they fall exactly between the 5 points already used.
            Dim it As Integer = 1
            For j As Integer = 1 To n - 2
                it = it << 1
            Next
            Dim tn As Double = it
            Dim del As Double = (b - a) / tn
            Dim x As Double = a + 0.5 * del
            Dim sum As Double = 0.0
            For j As Integer = 1 To it
                sum += f.Valore(x)
                x += del
            Next
            ' Averaging with the previous estimate reuses its points. After call n the
            ' estimate rests on 2^(n-1)+1 points, and none is evaluated twice.
            eImpreciso = 0.5 * (eImpreciso + (b - a) * sum / tn)
            Return eImpreciso
        End If

    End Function

    ''' <summary>
    ''' Integra numericamente una funzione tra a e b con il metodo del punto medio
    ''' (formula aperta: gli estremi dell'intervallo non sono valutati).
    ''' La prima chiamata, con n = 1, valuta la funzione nel punto medio dell'intervallo.
    ''' Ogni chiamata successiva con n = 2, 3, ... triplica il numero di punti e raffina
    ''' la stima precedente, memorizzata dalla routine.
    ''' </summary>
    ''' <param name="f">funzione</param>
    ''' <param name="a">limite inferiore di integrazione</param>
    ''' <param name="b">limite superiore di integrazione</param>
    ''' <param name="n">passo di raffinamento; la prima chiamata deve avere n = 1.</param>
    ''' <returns>ritorna la stima raffinata dell'integrale da a a b della funzione.</returns>
    Public Function IntegraPuntoMedio(ByVal f As IMatFunzione,
                                      ByVal a As Double, ByVal b As Double,
                                      ByVal n As Integer) As Double

        ' The same sharing rule as IntegraTrapezoidale applies here: one sequence n = 1, 2, 3,
        ' ... per integral, with no interleaving.
        Static eImpreciso As Double = 0.0
        Dim tn As Double, sum As Double, del As Double, ddel As Double

        If (n = 1) Then
            eImpreciso = (b - a) * f.Valore(0.5 * (a + b))
            Return eImpreciso
        Else
            Dim it As Integer = 1
            For j As Integer = 1 To n - 2
                it *= 3
            Next
            tn = it
            ' Tripling keeps the old points as midpoints. For n = 2, del = (b-a)/3 and the new
            ' points are a+(b-a)/6 and a+5(b-a)/6; the step of 2*del skips the old point
            ' a+(b-a)/2.
            del = (b - a) / (3.0 * tn)
            ddel = del + del
            Dim x As Double = a + 0.5 * del
            sum = 0.0
            For j As Integer = 1 To it
                sum += f.Valore(x)
                x += ddel
                sum += f.Valore(x)
                x += del
            Next
            ' Each call adds 2*it points. Dividing by 3 spreads the old estimate and the new
            ' points over 3*it subintervals.
            eImpreciso = (eImpreciso + (b - a) * sum / tn) / 3.0
            Return eImpreciso
        End If

    End Function

#End Region

#Region "Polinomio"

    ''' <summary>
    ''' Dato un polinomio, i cui coefficienti sono passati tramite il parametro 'coefficients',
    ''' è calcolato il suo valore per il valore 'z'.
    ''' Input: 'coefficients' array contenente i coefficienti del polinomio do grado 'N',
    ''' dove 'N' è la sua lunghezza; 'z' valore tramite cui è calcolato il polinomio.
    ''' Output: il valore del polinomio nel valore 'z'.
    ''' </summary>
    ''' <param name="coefficients">array che contiene i coefficienti del polinomio;
    ''' il coefficiente con grado 'N-1' è memorizzato in posizione 'N-1', con 'N' pari
    ''' al grado dell'array.</param>
    ''' <param name="z">valore in cui calcolare il polinomio.</param>
    ''' <returns>ritorna il valore del polinomio.</returns>
    Public Function ValutaPolinomiale(ByVal coefficients As Double(), ByVal z As Double) As Double
        ' coefficients(0) is the constant term, and an empty array makes the index rrr - 1 out
        ' of range. Example: {1, 2, 3} at z = 2 gives 3, then 3*2+2 = 8, then 8*2+1 = 17.
        Dim rrr As Integer = coefficients.Length
        Dim value As Double = coefficients(rrr - 1)
        For k As Integer = rrr - 2 To 0 Step -1
            value = value * z + coefficients(k)
        Next
        Return value
    End Function

#End Region

#Region "Equazioni"

    ''' <summary>
    ''' Unlike the If operator, both values are evaluated before the call; here they are plain
    ''' numbers.
    ''' </summary>
    Private Function Se(ByVal test As Boolean, ByVal vero As Double, ByVal falso As Double) As Double
        If test Then Return vero Else Return falso
    End Function

    ''' <summary>
    ''' Trasferisce il segno di 'b' sul valore 'a'.
    ''' </summary>
    ''' <param name="a">valore che accoglierà il segno.</param>
    ''' <param name="b">valore da cui prelevare il segno.</param>
    Private Function Segno(ByVal a As Double, ByVal b As Double) As Double
        ' A b of 0 counts as positive: Segno(3, 0) = 3 and Segno(3, -1) = -3.
        If b >= 0.0 Then Return If(a >= 0.0, a, -a)
        Return If(a >= 0.0, -a, a)
    End Function

    ''' <summary>
    ''' Verifica se l'intervallo [x1, x2] contiene uno zero della funzione 'func', cioè se
    ''' la funzione assume agli estremi valori di segno opposto. In caso contrario, espande
    ''' l'intervallo spostando gli estremi non fissi, per al più 50 tentativi.
    ''' </summary>
    ''' <param name="func">la funzione di cui determinare lo zero.</param>
    ''' <param name="x1">primo estremo dell'intervallo.</param>
    ''' <param name="x2">secondo estremo dell'intervallo.</param>
    ''' <param name="x1fisso">se 'true' il primo estremo non cambia; se 'false', il
    ''' primo estremo potrebbe variare.</param>
    ''' <param name="x2fisso">se 'true' il secondo estremo non cambia; se 'false', il
    ''' secondo estremo potrebbe variare.</param>
    ''' <returns>ritorna 'true' se l'intervallo, eventualmente espanso, contiene uno zero;
    ''' ritorna 'false' se i due estremi coincidono o se lo zero non è stato individuato.</returns>
    Public Function RicercaZeroEspandi(ByVal func As Func(Of Double, Double),
                                       ByRef x1 As Double, ByRef x2 As Double,
                                       ByVal x1fisso As Boolean, ByVal x2fisso As Boolean) As Boolean
        ' x1 and x2 are ByRef, so the caller sees the moved endpoints even when False is
        ' returned.
        Const numIterazioni As Integer = 50
        Dim f1, f2 As Double
        ' With equal endpoints the expansion step 1.6*(x2-x1) is zero, and the interval could
        ' never grow.
        If x1 = x2 Then Return False
        f1 = func(x1)
        f2 = func(x2)

        If x1fisso Then
            If x2fisso Then
                ' With both ends fixed this is a plain sign test and nothing moves. A product
                ' of exactly zero is not a bracket, so a root lying on an endpoint gives False
                ' here and keeps the loops below expanding.
                Return f1 * f2 < 0.0
            Else
                For j As Integer = 0 To numIterazioni - 1
                    If f1 * f2 < 0.0 Then Return True
                    ' The moving end steps away from the fixed one, so the width grows by a
                    ' factor of 2.6 each try: x1 = 0, x2 = 1 gives x2 = 2.6, then 6.76.
                    x2 += 1.6 * (x2 - x1)
                    f2 = func(x2)
                Next
                Return False
            End If
        Else
            If x2fisso Then
                For j As Integer = 0 To numIterazioni - 1
                    If f1 * f2 < 0.0 Then Return True
                    x1 += 1.6 * (x1 - x2)
                    f1 = func(x1)
                Next
                Return False
            End If
        End If

        ' With both ends free, the end whose |f| is smaller is the one moved.
        For j As Integer = 0 To numIterazioni - 1
            If f1 * f2 < 0.0 Then Return True

            If Math.Abs(f1) < Math.Abs(f2) Then
                x1 += 1.6 * (x1 - x2)
                f1 = func(x1)
            Else
                x2 += 1.6 * (x2 - x1)
                f2 = func(x2)
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Metodo della Bisezione.
    ''' Dato un intervallo [x1, x2], 'func(x1)' e 'func(x2)' devono avere segni opposti.
    ''' Utilizzando il metodo della bisezione, questa routine restituisce la radice
    ''' con precisione 'xacc'.
    ''' Input: 'func' funzione di cui determinare lo zero; 'x1' e 'x2' estremi in cui
    ''' la funzione ha segni opposti; 'xacc' la precisione;
    ''' 'imax' il numero massimo di iterazioni consentite.
    ''' Output: lo zero della funzione, oppure 'Double.NaN' se non è stato determinato.
    ''' </summary>
    ''' <remarks>
    ''' Metodo della Bisezione:<br></br> Questo algoritmo divide l'intervallo 
    ''' in due parti, quindi determina in quale metà si trova la radice. 
    ''' Dà una soluzione corretta, ma converge piuttosto lentamente.
    ''' </remarks>
    Public Function RicercaZeroBisezione(ByVal func As Func(Of Double, Double),
                                         ByVal x1 As Double, ByVal x2 As Double,
                                         ByVal xacc As Double, ByVal imax As Integer) As Double

        Dim dx, xMid, radice As Double
        Dim f1 As Double = func(x1)
        Dim fMid As Double = func(x2)
        ' A zero at either endpoint also returns NaN, since the product is then not negative.
        If f1 * fMid >= 0.0 Then Return Double.NaN
        ' This orients the search so that func(radice) < 0 and radice + dx lies on the side
        ' where func > 0; the loop keeps that invariant.
        If f1 < 0.0 Then
            radice = x1
            dx = x2 - x1
        Else
            radice = x2
            dx = x1 - x2
        End If
        ' Each pass halves dx. A width of 1 with xacc = 1e-6 needs 20 passes (2^-20 is about
        ' 9.5e-7); an imax below that gives NaN.
        For j As Integer = 0 To imax - 1
            dx *= 0.5
            xMid = radice + dx
            fMid = func(xMid)
            ' radice moves only when fMid <= 0, which keeps func(radice) <= 0. The value
            ' returned is this end, not necessarily xMid.
            If fMid <= 0.0 Then radice = xMid
            If Math.Abs(dx) < xacc OrElse fMid = 0.0 Then Return radice
        Next
        Return Double.NaN
    End Function

    ''' <summary>
    ''' Metodo di Brent.
    ''' Dato un intervallo [x1, x2], 'func(x1)' e 'func(x2)' devono avere segni opposti.
    ''' Utilizzando il metodo di Brent, questa routine restituisce la radice
    ''' con precisione 'tol'.
    ''' Input: 'func' funzione di cui determinare lo zero; 'x1' e 'x2' estremi in cui
    ''' la funzione ha segni opposti; 'tol' la precisione;
    ''' 'imax' il numero massimo di iterazioni consentite.
    ''' Output: lo zero della funzione, oppure 'Double.NaN' se non è stato determinato.
    ''' </summary>
    ''' <remarks>
    ''' Algoritmo di Brent:<br></br> Combina il metodo della bisezione, il metodo della
    ''' secante e l'interpolazione quadratica inversa.
    ''' </remarks>
    Public Function RicercaZeroBrent(ByVal func As Func(Of Double, Double),
                                     ByVal x1 As Double, ByVal x2 As Double,
                                     ByVal tol As Double, ByVal imax As Integer) As Double

        Dim a, b, c As Double,
            d As Double = 0, e As Double = 0, min1, min2, fc, p, q, r, s, tol1, xm As Double
        a = x1
        b = x2
        ' c starts equal to b with fc = fb, so the first pass always takes c = a (unless fb =
        ' 0), which forms the bracket between b and c.
        c = x2
        Dim fa As Double = func(a)
        Dim fb As Double = func(b)
        ' Unlike bisection, a zero at x1 or x2 is accepted, because these sign tests are
        ' strict.
        If (fa > 0.0 AndAlso fb > 0.0) OrElse (fa < 0.0 AndAlso fb < 0.0) Then Return Double.NaN
        fc = fb
        For iter As Integer = 0 To imax - 1
            ' Invariant: the root lies between b and c, and a is the previous b. After the
            ' swap below, |fb| <= |fc|, so b is the best estimate.
            If (fb > 0.0 AndAlso fc > 0.0) OrElse (fb < 0.0 AndAlso fc < 0.0) Then
                c = a
                fc = fa
                d = b - a
                e = d
            End If
            If Math.Abs(fc) < Math.Abs(fb) Then
                a = b
                b = c
                c = a
                fa = fb
                fb = fc
                fc = fa
            End If
            ' tol1 is never below 0.5*tol, because the first term is not negative.
            tol1 = 2.0 * 2.2204460492503131E-16 * Math.Abs(b) + 0.5 * tol
            xm = 0.5 * (c - b)
            ' xm is half the signed distance from b to c. The search stops when the bracket is
            ' within tol1 or when b hits an exact zero.
            If Math.Abs(xm) <= tol1 OrElse fb = 0.0 Then Return b
            If Math.Abs(e) >= tol1 AndAlso Math.Abs(fa) > Math.Abs(fb) Then
                s = fb / fa
                ' With a = c only two distinct points are known, so a secant step is used;
                ' otherwise inverse quadratic interpolation runs through a, b and c.
                If a = c Then
                    p = 2.0 * xm * s
                    q = 1.0 - s
                Else
                    q = fa / fc
                    r = fb / fc
                    p = s * (2.0 * xm * q * (q - r) - (b - a) * (r - 1.0))
                    q = (q - 1.0) * (r - 1.0) * (s - 1.0)
                End If
                If p > 0.0 Then q = -q
                p = Math.Abs(p)
                min1 = 3.0 * xm * q - Math.Abs(tol1 * q)
                min2 = Math.Abs(e * q)
                ' The interpolated step is kept only if it stays inside the bracket and is
                ' smaller than half the step before last (e); otherwise the method bisects. e
                ' and d hold the last two step sizes.
                If 2.0 * p < Se(min1 < min2, min1, min2) Then
                    e = d
                    d = p / q
                Else
                    d = xm
                    e = d
                End If
            Else
                d = xm
                e = d
            End If
            a = b
            fa = fb
            If Math.Abs(d) > tol1 Then
                b += d
            Else
                ' A step smaller than tol1 is replaced by a step of tol1 toward c, so b always
                ' moves.
                b += Segno(tol1, xm)
            End If
            fb = func(b)
        Next
        Return Double.NaN
    End Function

#End Region

#Region "Funzione Errore"

    ''' <summary>
    ''' Funzione Errore.
    ''' Deriva dall'auto-convoluzione di una funzione gaussiana: <br></br>
    ''' erf(x) = 1 - erfc(x).
    ''' La poca differenza che esiste tra le due, è che erfc(x) viene calcolato meglio del 
    ''' metodo:<br></br> erfc(x) = 1 - erf(x), poiché la Funzione Errore Complementare tende a 
    ''' diminuire rapidamente.
    ''' Input: 'x' valore per cui calcolare erf(x).
    ''' Output: 'erf(x)'.
    ''' </summary>
    Friend Function Erf(ByVal x As Double) As Double
        If x >= 0.0 Then
            ' Negative x uses erf(-x) = -erf(x), so ErfcCheb, which throws on negative input,
            ' always gets |x|.
            Erf = 1.0 - ErfcCheb(x)
        Else
            Erf = ErfcCheb(-x) - 1.0
        End If
    End Function

    ''' <summary>
    ''' Funzione Errore Complementare.
    ''' Deriva dall'auto-convoluzione di una funzione gaussiana:<br></br>
    ''' erfc(x) = 1 - erf(x).
    ''' Input: 'x' valore per cui calcolare erfc(x).
    ''' Output: 'erfc(x)'.
    ''' </summary>
    Friend Function Erfc(ByVal x As Double) As Double
        If x >= 0.0 Then
            Erfc = ErfcCheb(x)
        Else
            ' This uses erfc(-x) = 2 - erfc(x).
            Erfc = 2.0 - ErfcCheb(-x)
        End If
    End Function

    ''' <summary>
    ''' Funzione Errore Complementare.
    ''' Dato un valore 'z', ritorna il valore approssimato di 'erfc(z)', calcolato
    ''' tramite lo sviluppo di Chebyshev.
    ''' Input: 'z' valore per cui valutare 'erfc(z)', e deve essere obbligatoriamente positivo.
    ''' Output: 'erfc(z)'.
    ''' </summary>
    Private Function ErfcCheb(ByVal z As Double) As Double
        If z < 0.0 Then Throw New Exception("erfccheb requires nonnegative argument")
        Dim d, dd As Double
        ' This maps z in [0, inf) to t in (0, 1] and ty in (-2, 2]; z = 0 gives t = 1 and ty =
        ' 2.
        Dim t As Double = 2.0 / (2.0 + z)
        Dim tmp As Double
        Dim ty As Double = 4.0 * t - 2.0
        ' This is a backward recurrence from cof_erf(27) down to cof_erf(1); d and dd start at
        ' 0 as VB defaults. cof_erf(0) enters halved in the final line.
        For j As Integer = ncof_erf - 1 To 1 Step -1
            tmp = d
            d = ty * d - dd + cof_erf(j)
            dd = tmp
        Next
        ErfcCheb = t * Exp(-z * z + 0.5 * (cof_erf(0) + ty * d) - dd)
    End Function

    ''' <summary>
    ''' Dato un valore 'p' che individua la funzione errore, ne ritorna il suo
    ''' valore approssimato.
    ''' Input: 'p' valore della funzione errore.
    ''' Output: 'x' range, valore al quale ci si riferisce.
    ''' </summary>
    Friend Function InvErf(ByVal p As Double) As Double
        ' For p >= 1 the result is +Infinity and for p <= -1 it is -Infinity, through the
        ' limits of InvErfc.
        Return InvErfc(1.0 - p)
    End Function

    ''' <summary>
    ''' Dato un valore 'p' che individua la funzione errore complementare, 
    ''' ne ritorna il suo valore approssimato.
    ''' Input: 'p' valore della funzione errore complementare.
    ''' Output: 'x' range, valore al quale ci si riferisce.
    ''' </summary>
    Friend Function InvErfc(ByVal p As Double) As Double
        ' Valid input is (0, 2); the ends return the infinite limits instead of reaching
        ' Log(0).
        If p >= 2.0 Then Return Double.NegativeInfinity
        If p <= 0.0 Then Return Double.PositiveInfinity
        Dim err As Double
        ' For p >= 1 the root for 2 - p is found and negated, using erfc(-x) = 2 - erfc(x); pp
        ' stays in (0, 1].
        Dim pp As Double = If(p < 1.0, p, 2.0 - p)
        Dim t As Double = Sqrt(-2.0 * Log(pp / 2.0))
        Dim x As Double = -0.70711 * ((2.30753 + t * 0.27061) / (1.0 + t * (0.99229 + t * 0.04481)) - t)
        ' Two correction steps refine the rational first guess toward Erfc(x) = pp.
        For j As Integer = 0 To 1
            err = Erfc(x) - pp
            x += err / (1.1283791670955126 * Exp(-(x * x)) - x * err)
        Next
        Return If(p < 1.0, x, -x)
    End Function

#End Region

#Region "Funzioni Gamma e Beta"

    ''' <summary>
    ''' Logaritmo naturale della Funzione Gamma.
    ''' Dato un valore 'xx>0', ritorna il valore approssimato del logaritmo naturale
    ''' della Funzione Gamma.
    ''' Input: 'xx' coordinata per cui valutare il logaritmo naturale della 
    ''' funzione Gamma.
    ''' Output: logaritmo della funzione gamma.
    ''' </summary>
    Friend Function GammLn(ByVal xx As Double) As Double
        ' Non-positive input throws, so Beta, BetaI and InvBetaI need a and b strictly
        ' positive.
        If xx <= 0.0 Then Throw New Exception("bad arg in gammln")
        Dim x As Double = xx
        Dim y As Double = xx
        Dim ser, temp As Double
        temp = x + 5.2421875
        temp = (x + 0.5) * Log(temp) - temp
        ser = 0.9999999999999971
        ' y runs from xx+1 to xx+14, giving one term cof_gam(j)/(xx+j+1) per coefficient.
        For j As Integer = 0 To 13
            y += 1
            ser += cof_gam(j) / y
        Next
        Return temp + Log(2.5066282746310007 * ser / x)
    End Function

    ''' <summary>
    ''' Funzione Beta.
    ''' </summary>
    Friend Function Beta(ByVal z As Double, ByVal w As Double) As Double
        ' Working in logarithms avoids overflow of the Gamma values for large arguments.
        Return Exp(GammLn(z) + GammLn(w) - GammLn(z + w))
    End Function

    ''' <summary>
    ''' Funzione incompleta Beta.
    ''' Dati i valori 'a' e 'b' entrambi maggiori di 0, e 'x' dell'intervallo [0, 1],
    ''' ne calcola il valore della funzione incompleta Beta.
    ''' Input: 'a' e 'b' valori sui quali è definita la Funzione Incompleta Beta con l'argomento 
    ''' 'x' appartenente all'intervallo [0, 1].
    ''' Output: Funzione Incompleta Beta.
    ''' </summary>
    Friend Function BetaI(ByVal a As Double, ByVal b As Double, ByVal x As Double) As Double
        If a <= 0.0 OrElse b <= 0.0 Then Throw New Exception("bad a or b in routine betai")
        If (x < 0.0 OrElse x > 1.0) Then Throw New Exception("bad x in routine betai")
        ' The endpoints return exactly 0 or 1 and skip the Log(0) below.
        If (x = 0.0 OrElse x = 1.0) Then Return x
        ' When both parameters exceed 3000, the quadrature approximation replaces the
        ' continued fraction.
        If (a > 3000 AndAlso b > 3000) Then Return BetaIApprox(a, b, x)
        ' bt = x^a (1-x)^b / B(a, b), built from logarithms so that large a and b do not
        ' overflow.
        Dim bt As Double = Exp(GammLn(a + b) - GammLn(a) - GammLn(b) + a * Log(x) + b * Log(1.0 - x))
        ' Below this point the continued fraction for (a, b, x) converges quickly; above it
        ' the symmetry I_x(a, b) = 1 - I_(1-x)(b, a) is used. For a = b = 2 the switch is at x
        ' = 0.5.
        If (x < (a + 1.0) / (a + b + 2.0)) Then
            Return bt * BetaCf(a, b, x) / a
        Else
            Return 1.0 - bt * BetaCf(b, a, 1.0 - x) / b
        End If
    End Function

    ''' <summary>
    ''' Inversa della Funzione incompleta Beta.
    ''' Dati i valori 'a' e 'b', ritorna 'x' tale che la Funzione Incompleta Beta
    ''' I_x(a, b) sia pari a 'p'.
    ''' Utilizza un'iterazione del metodo di Halley.
    ''' Input: 'p' valore per cui ricavare 'x', 'a' e 'b' valori sui quali
    ''' è definita la Funzione Incompleta Beta.
    ''' Output: 'x' appartenente all'intervallo [0, 1].
    ''' </summary>
    Friend Function InvBetaI(ByVal p As Double, ByVal a As Double, ByVal b As Double) As Double
        Dim a1 As Double = a - 1.0,
            b1 As Double = b - 1.0,
            lna1 As Double, lnb1 As Double
        Dim pp As Double, x As Double, t As Double, u As Double, w As Double, err As Double

        ' A p outside (0, 1) is clamped to the end of the range, with no error.
        If (p <= 0.0) Then Return 0.0
        If (p >= 1.0) Then Return 1.0
        ' For a, b >= 1 the start comes from a normal-deviate guess for p. Otherwise it comes
        ' from the power-law behaviour near x = 0 and x = 1, split at p = t/w.
        If (a >= 1.0 AndAlso b >= 1.0) Then             'Valore iniziale.
            pp = If(p < 0.5, p, 1.0 - p)
            t = Sqrt(-2.0 * Log(pp))
            x = (2.30753 + t * 0.27061) / (1.0 + t * (0.99229 + t * 0.04481)) - t
            If (p < 0.5) Then x = -x
            ' In this branch lna1 and lnb1 hold intermediate terms, not logarithms.
            lna1 = (x * x - 3.0) / 6.0
            lnb1 = 2.0 / (1.0 / (2.0 * a - 1.0) + 1.0 / (2.0 * b - 1.0))
            t = x * Sqrt(lna1 + lnb1) / lnb1 - _
                (1.0 / (2.0 * b - 1.0) - 1.0 / (2.0 * a - 1.0)) * (lna1 + 5.0 / 6.0 - 2.0 / (3.0 * lnb1))
            x = a / (a + b * Exp(2.0 * t))
        Else                        'Valore iniziale, continua...
            lna1 = Log(a / (a + b))
            lnb1 = Log(b / (a + b))
            t = Exp(a * lna1) / a
            u = Exp(b * lnb1) / b
            w = t + u
            If (p < t / w) Then
                x = (a * w * p) ^ (1.0 / a)
            Else
                x = 1.0 - (b * w * (1.0 - p)) ^ (1.0 / b)
            End If
        End If
        Const aEsp As Double = 1.0E-8
        ' This is -Log(B(a, b)), computed once; each step uses it to get the density t at x.
        Dim lnbeta As Double = -GammLn(a) - GammLn(b) + GammLn(a + b)
        For j As Integer = 0 To 9
            ' An x of exactly 0 or 1 would put Log(0) into the density, so it is returned as
            ' it is.
            If (x = 0.0 OrElse x = 1.0) Then Return x
            err = BetaI(a, b, x) - p
            t = Exp(a1 * Log(x) + b1 * Log(1.0 - x) + lnbeta)
            u = err / t
            ' u is the Newton step err/density. The Halley correction is capped by Min, so the
            ' denominator stays at least 0.5.
            t = u / (1.0 - 0.5 * Min(1.0, u * (a1 / x - b1 / (1.0 - x))))
            x -= t
            ' A step that leaves (0, 1) is replaced by half the way to the crossed end. Since
            ' x + t is the previous x, x drops to half of that value, or rises halfway to 1.
            If (x <= 0.0) Then x = 0.5 * (x + t)
            If (x >= 1.0) Then x = 0.5 * (x + t + 1.0)
            ' j > 0 forces at least two steps. At most 10 steps are taken, and the last x is
            ' returned either way.
            If (Abs(t) < aEsp * x AndAlso j > 0) Then Return x
        Next
        Return x

    End Function

    ''' <summary>
    ''' Frazione continua della Funzione incompleta Beta, valutata con il metodo di Lentz.
    ''' Input: 'a' e 'b' valori sui quali è definita la Funzione Incompleta Beta con l'argomento 
    ''' 'x' appartenente all'intervallo [0, 1].
    ''' Output: valore della frazione continua.
    ''' </summary>
    Private Function BetaCf(ByVal a As Double, ByVal b As Double, ByVal x As Double) As Double
        Dim aa As Double, c As Double, d As Double, del As Double
        Dim eps As Double = Double.Epsilon
        Dim fpmin As Double = Double.MinValue / eps
        Dim h As Double
        Dim m2 As Integer
        Dim qab As Double = a + b
        Dim qam As Double
        Dim qap As Double = a + 1.0
        qam = a - 1.0
        c = 1.0
        d = 1.0 - qab * x / qap
        If (Abs(d) < fpmin) Then d = fpmin
        d = 1.0 / d
        h = d
        ' Each pass applies the even and the odd term of the continued fraction; h is the
        ' running product.
        For m As Integer = 1 To 9999
            m2 = 2 * m
            aa = m * (b - m) * x / ((qam + m2) * (a + m2))
            d = 1.0 + aa * d     'Un passo delle successioni di ricursione
            If (Abs(d) < fpmin) Then d = fpmin
            c = 1.0 + aa / c
            If (Abs(c) < fpmin) Then c = fpmin
            d = 1.0 / d
            h *= d * c
            aa = -(a + m) * (qab + m) * x / ((a + m2) * (qap + m2))
            d = 1.0 + aa * d        'Secondo passo delle successioni di ricursione
            If (Abs(d) < fpmin) Then d = fpmin
            c = 1.0 + aa / c
            If (Abs(c) < fpmin) Then c = fpmin
            d = 1.0 / d
            del = d * c
            h *= del
            ' If the loop ends after 9999 passes without meeting this test, h is returned as
            ' it stands, with no error.
            If (Abs(del - 1.0) <= eps) Then Exit For  'Uscita dal ciclo
        Next
        Return h
    End Function

    ''' <summary>
    ''' Funzione incompleta Beta.
    ''' L'utilizzo di questo metodo è consigliato per elevati 'a' e 'b', e 'x'
    ''' appartenente all'intervallo [0, 1].
    ''' L'approssimazione è espressa come una Integrale Gaussiana della lunghezza 'n_gau'.
    ''' Input: 'a' e 'b' valori sui quali è definita la Funzione Incompleta Beta con l'argomento 
    ''' 'x' appartenente all'intervallo [0, 1].
    ''' Output: Funzione Incompleta Beta.
    ''' </summary>
    Private Function BetaIApprox(ByVal a As Double, ByVal b As Double, ByVal x As Double) As Double
        Dim a1 As Double = a - 1.0,
            b1 As Double = b - 1.0,
            mu As Double = a / (a + b),
            lmu As Double = Log(mu),
            lml As Double = Log(1.0 - mu)
        ' mu and t are the mean and standard deviation of the Beta(a, b) distribution; t is
        ' reused below as the abscissa.
        Dim t As Double = Sqrt(a * b / ((a + b) * (a + b) * (a + b + 1.0)))
        Dim xu As Double
        If x > a / (a + b) Then
            If x >= 1.0 Then Return 1.0
            ' The integral runs from x to xu, reaching at least 10 standard deviations past
            ' the mean or 5 past x, clipped to [0, 1].
            xu = Min(1.0, Max(mu + 10.0 * t, x + 5.0 * t))
        Else
            If x <= 0.0 Then Return 0.0
            xu = Max(0.0, Min(mu - 10.0 * t, x - 5.0 * t))
        End If
        Dim sum As Double = 0.0
        For j As Integer = 0 To (n_gau - 1)
            t = x + (xu - x) * y_gau(j)
            ' The integrand is scaled by its value at mu (lmu, lml) to keep Exp in range; ans
            ' restores the scale.
            sum += +w_gau(j) * Exp(a1 * (Log(t) - lmu) + _
                                   b1 * (Log(1.0 - t) - lml))
        Next
        Dim ans As Double = sum * (xu - x) * _
            Exp(a1 * lmu - GammLn(a) + b1 * lml - _
            GammLn(b) + GammLn(a + b))
        ' Above the mean, xu > x, so ans is the upper tail and 1 - ans is returned. Below it,
        ' xu < x makes ans negative, and -ans is the lower tail.
        Return If(ans > 0.0, 1.0 - ans, -ans)
    End Function

#End Region

End Module
