''' <summary>
''' Funzioni di geometria piana: distanze, orientamenti, posizioni di punti, intersezioni,
''' archi, angoli e grandezze delle sezioni
''' </summary>
Public Module G2d

#Region "Tipi"
    ''' <summary>
    ''' Punto di ancoraggio di un testo
    ''' </summary>
    Public Enum Allineamento
        Centrato
        SopraCentro
        SopraDestra
        SottoCentro
        SottoDestra
        SottoSinistra
    End Enum

    ''' <summary>
    ''' Posizione di un diagramma rispetto alla sua linea di base
    ''' </summary>
    Public Enum AllinVert
        Positivo
        Centrato
    End Enum

    ''' <summary>
    ''' Margini di un rettangolo di testo
    ''' </summary>
    <Serializable()> _
    Public Structure MarginiRett
        Public Sinistro As Double
        Public Sopra As Double
        Public Destro As Double
        Public Sotto As Double
        ''' <summary>
        ''' Margini nulli
        ''' </summary>
        Public Shared ReadOnly Property Zero As MarginiRett
            Get
                Return New MarginiRett()
            End Get
        End Property
    End Structure
#End Region

#Region "Distanze e aree"
    ''' <summary>
    ''' Distanza fra due punti
    ''' </summary>
    Public Function DistanzaPuntoPunto(ByVal p As G2dPunto, ByVal q As G2dPunto) As Double
        Return Math.Sqrt(DistanzaPuntoPunto2(p, q))
    End Function

    ''' <summary>
    ''' Quadrato della distanza fra due punti
    ''' </summary>
    Public Function DistanzaPuntoPunto2(ByVal p As G2dPunto, ByVal q As G2dPunto) As Double
        Dim dx As Double = q.x - p.x
        Dim dy As Double = q.y - p.y
        Return dx * dx + dy * dy
    End Function

    ''' <summary>
    ''' Quadrato della distanza del punto p dal segmento ab
    ''' </summary>
    Public Function DistanzaPuntoSegmento2(ByVal p As G2dPunto, ByVal a As G2dPunto, ByVal b As G2dPunto) As Double
        Dim ab As G2dVettore = b - a
        Dim l2 As Double = ab.Modulo2
        If l2 = 0.0 Then Return DistanzaPuntoPunto2(p, a)
        Dim t As Double = ((p - a) * ab) / l2
        If t <= 0.0 Then Return DistanzaPuntoPunto2(p, a)
        If t >= 1.0 Then Return DistanzaPuntoPunto2(p, b)
        Return DistanzaPuntoPunto2(p, a + ab * t)
    End Function

    ''' <summary>
    ''' Doppio dell'area con segno del triangolo abc (positiva se antiorario)
    ''' </summary>
    Public Function AreaTriangolo2(ByVal a As G2dPunto, ByVal b As G2dPunto, ByVal c As G2dPunto) As Double
        Return (b.x - a.x) * (c.y - a.y) - (b.y - a.y) * (c.x - a.x)
    End Function

    ''' <summary>
    ''' Punto p + t (q - p)
    ''' </summary>
    Public Function PuntoMedio(ByVal p As G2dPunto, ByVal q As G2dPunto, ByVal t As Double) As G2dPunto
        Return New G2dPunto(p.x + t * (q.x - p.x), p.y + t * (q.y - p.y))
    End Function
#End Region

#Region "Orientamenti e posizioni"
    ''' <summary>
    ''' Orientamento del triangolo abc: +1 antiorario, -1 orario, 0 punti allineati
    ''' </summary>
    Public Function OrientamentoTri(ByVal a As G2dPunto, ByVal b As G2dPunto, ByVal c As G2dPunto) As Integer
        Return Math.Sign(AreaTriangolo2(a, b, c))
    End Function

    ''' <summary>
    ''' Posizione del punto p rispetto alla retta orientata da a a b: +1 a sinistra, -1 a destra, 0 sulla retta
    ''' </summary>
    Public Function PosizionePuntoRetta(ByVal a As G2dPunto, ByVal b As G2dPunto, ByVal p As G2dPunto) As Integer
        Return Math.Sign(AreaTriangolo2(a, b, p))
    End Function

    ''' <summary>
    ''' Orientamento dei primi n vertici di un poligono: +1 antiorario, -1 orario, 0 area nulla
    ''' </summary>
    Public Function OrientamentoPoli(ByVal pol As IList(Of G2dPunto), ByVal n As Integer) As Integer
        Dim a As Double = 0.0
        For i As Integer = 0 To n - 1
            Dim j As Integer = (i + 1) Mod n
            a += pol(i).x * pol(j).y - pol(j).x * pol(i).y
        Next
        Return Math.Sign(a)
    End Function

    ''' <summary>
    ''' Orientamento dei primi n vertici di una polilinea chiusa idealmente sul primo: +1 antiorario, -1 orario, 0 area nulla
    ''' </summary>
    Public Function OrientamentoPoli(ByVal pol As G2dPolilinea, ByVal n As Integer) As Integer
        Dim v(n - 1) As G2dPunto
        For i As Integer = 0 To n - 1
            v(i) = pol.Vertice(i)
        Next
        Return OrientamentoPoli(v, n)
    End Function

    ''' <summary>
    ''' Vero se p e' interno al triangolo abc o sul suo contorno
    ''' </summary>
    Public Function PuntoInTriangolo(ByVal a As G2dPunto, ByVal b As G2dPunto, ByVal c As G2dPunto, ByVal p As G2dPunto) As Boolean
        Dim o As Integer = OrientamentoTri(a, b, c)
        If o = 0 Then Return False
        Return OrientamentoTri(a, b, p) * o >= 0 AndAlso _
               OrientamentoTri(b, c, p) * o >= 0 AndAlso _
               OrientamentoTri(c, a, p) * o >= 0
    End Function

    ''' <summary>
    ''' Vero se il punto p, allineato con a e b, cade fra a e b (estremi compresi)
    ''' </summary>
    Public Function PuntoInSegmentoColl(ByVal p As G2dPunto, ByVal a As G2dPunto, ByVal b As G2dPunto) As Boolean
        Return (p - a) * (p - b) <= 0.0
    End Function

    ''' <summary>
    ''' Proiezione pp del punto p sulla retta ab; vero se pp cade entro il segmento ab
    ''' </summary>
    Public Function ProiettaPuntoSuSegmento(ByVal a As G2dPunto, ByVal b As G2dPunto, ByVal p As G2dPunto, ByRef pp As G2dPunto) As Boolean
        Dim ab As G2dVettore = b - a
        Dim l2 As Double = ab.Modulo2
        If l2 = 0.0 Then
            pp = a
            Return False
        End If
        Dim t As Double = ((p - a) * ab) / l2
        pp = a + ab * t
        Return t >= 0.0 AndAlso t <= 1.0
    End Function
#End Region

#Region "Intersezioni"
    ''' <summary>
    ''' Intersezione del segmento a0-a1 con il segmento b0-b1 (o con il raggio da b0 lungo s se raggio e' vero).
    ''' Le tolleranze prec sono lunghezze.
    ''' </summary>
    Private Function IntersecaSegmentoConLinea(ByVal a0 As G2dPunto, ByVal a1 As G2dPunto, _
                                               ByVal b0 As G2dPunto, ByVal s As G2dVettore, ByVal raggio As Boolean, _
                                               ByRef p1 As G2dPunto, ByRef p2 As G2dPunto, ByVal prec As Double) As Integer
        Dim r As G2dVettore = a1 - a0
        Dim lr As Double = r.Modulo
        Dim ls As Double = s.Modulo
        If lr = 0.0 OrElse ls = 0.0 Then Return 0
        Dim q As G2dVettore = b0 - a0
        Dim d As Double = r.ProdVett(s)
        ' Limiti dei parametri lungo a (0..1) e lungo s (0..1, o 0..infinito per un raggio)
        Dim er As Double = prec / lr
        Dim es As Double = prec / ls
        Dim smax As Double = If(raggio, Double.PositiveInfinity, 1.0)
        If Math.Abs(d) / lr <= prec Then
            ' Parallele: si intersecano solo se allineate
            If Math.Abs(q.ProdVett(r)) / lr > prec Then Return 0
            Dim t0 As Double = (q * r) / (lr * lr)
            Dim t1 As Double
            If raggio Then
                t1 = If(s * r > 0.0, Double.PositiveInfinity, Double.NegativeInfinity)
            Else
                t1 = ((q + s) * r) / (lr * lr)
            End If
            Dim tmin As Double = Math.Max(0.0, Math.Min(t0, t1))
            Dim tmax As Double = Math.Min(1.0, Math.Max(t0, t1))
            If tmax < tmin - er Then Return 0
            p1 = a0 + r * tmin
            If tmax - tmin <= er Then
                Return 1
            End If
            p2 = a0 + r * tmax
            Return 2
        End If
        Dim t As Double = q.ProdVett(s) / d
        Dim u As Double = q.ProdVett(r) / d
        If t < -er OrElse t > 1.0 + er Then Return 0
        If u < -es OrElse u > smax + es Then Return 0
        t = Math.Max(0.0, Math.Min(1.0, t))
        p1 = a0 + r * t
        Return 1
    End Function

    ''' <summary>
    ''' Intersezione dei segmenti a0-a1 e b0-b1: 0 nessuna, 1 un punto (p1), 2 tratto comune di segmenti allineati (da p1 a p2)
    ''' </summary>
    Public Function IntersecaSegmenti(ByVal a0 As G2dPunto, ByVal a1 As G2dPunto, ByVal b0 As G2dPunto, ByVal b1 As G2dPunto, _
                                      ByRef p1 As G2dPunto, ByRef p2 As G2dPunto, Optional ByVal prec As Double = 0.00000001) As Integer
        Return IntersecaSegmentoConLinea(a0, a1, b0, b1 - b0, False, p1, p2, prec)
    End Function

    ''' <summary>
    ''' Intersezione del segmento a0-a1 con il raggio uscente da pr lungo vr: codici come IntersecaSegmenti
    ''' </summary>
    Public Function IntersecaSegmentoRaggio(ByVal a0 As G2dPunto, ByVal a1 As G2dPunto, ByVal pr As G2dPunto, ByVal vr As G2dVettore, _
                                            ByRef p1 As G2dPunto, ByRef p2 As G2dPunto) As Integer
        Return IntersecaSegmentoConLinea(a0, a1, pr, vr, True, p1, p2, 0.00000001)
    End Function

    ''' <summary>
    ''' Intersezione del segmento ab con la retta per pr lungo vr: 2 se a giace sulla retta (pi = a),
    ''' 1 se la retta attraversa il segmento o passa per b (pi), 0 altrimenti
    ''' </summary>
    Public Function IntersecaSegmentoRetta(ByVal a As G2dPunto, ByVal b As G2dPunto, ByVal pr As G2dPunto, ByVal vr As G2dVettore, _
                                           ByRef pi As G2dPunto, ByVal prec As Double) As Integer
        Dim lv As Double = vr.Modulo
        If lv = 0.0 Then Return 0
        ' Distanze con segno di a e b dalla retta
        Dim da As Double = vr.ProdVett(a - pr) / lv
        Dim db As Double = vr.ProdVett(b - pr) / lv
        If Math.Abs(da) <= prec Then
            pi = a
            Return 2
        End If
        If Math.Abs(db) <= prec Then
            pi = b
            Return 1
        End If
        If (da > 0.0) = (db > 0.0) Then Return 0
        pi = PuntoMedio(a, b, da / (da - db))
        Return 1
    End Function

    ''' <summary>
    ''' Intersezione delle rette per p0 lungo v0 e per p1 lungo v1: 0 parallele, 1 un punto (pi), 2 coincidenti
    ''' </summary>
    Public Function IntersecaRette(ByVal p0 As G2dPunto, ByVal v0 As G2dVettore, ByVal p1 As G2dPunto, ByVal v1 As G2dVettore, _
                                   ByRef pi As G2dPunto, ByVal prec As Double) As Integer
        Dim l0 As Double = v0.Modulo
        Dim l1 As Double = v1.Modulo
        If l0 = 0.0 OrElse l1 = 0.0 Then Return 0
        Dim d As Double = v0.ProdVett(v1)
        Dim q As G2dVettore = p1 - p0
        If Math.Abs(d) / (l0 * l1) <= prec Then
            If Math.Abs(q.ProdVett(v0)) / l0 <= prec Then Return 2
            Return 0
        End If
        pi = p0 + v0 * (q.ProdVett(v1) / d)
        Return 1
    End Function
#End Region

#Region "Archi e angoli"
    ''' <summary>
    ''' Riempie p(0..n-1) con n punti dell'arco di centro c che parte da pIni e spazza l'angolo dato (radianti, antiorario)
    ''' </summary>
    Public Sub PuntiSuArco(ByVal c As G2dPunto, ByVal pIni As G2dPunto, ByVal angolo As Double, ByVal p() As G2dPunto, ByVal n As Integer)
        Dim r As G2dVettore = pIni - c
        For i As Integer = 0 To n - 1
            Dim ri As G2dVettore = r
            If n > 1 Then ri.Ruota(angolo * i / (n - 1))
            p(i) = c + ri
        Next
    End Sub

    ''' <summary>
    ''' Punti dell'arco di centro c da pIni a pFin in senso antiorario; prec (0..1) e' la freccia massima
    ''' di ogni corda rispetto al raggio, npmax il numero massimo di punti
    ''' </summary>
    Public Function PuntiSuArco(ByVal c As G2dPunto, ByVal pIni As G2dPunto, ByVal pFin As G2dPunto, ByVal prec As Double, ByVal npmax As Integer) As G2dPunto()
        Dim ang As Double = Angolo(pIni, pFin, c)
        If ang <= 0.0 Then ang += 2.0 * Math.PI
        Dim np As Integer = npmax
        Dim passo As Double = 2.0 * Math.Acos(1.0 - prec)
        If passo > 0.0 Then np = Math.Min(npmax, CInt(Math.Ceiling(ang / passo)) + 1)
        np = Math.Max(np, 2)
        Dim p(np - 1) As G2dPunto
        PuntiSuArco(c, pIni, ang, p, np)
        p(np - 1) = pFin
        Return p
    End Function

    ''' <summary>
    ''' Angolo con segno (radianti, antiorario positivo, in -pi..pi) dal vettore (u0, v0) al vettore (u1, v1)
    ''' </summary>
    Public Function Angolo(ByVal u0 As Double, ByVal v0 As Double, ByVal u1 As Double, ByVal v1 As Double) As Double
        Return Math.Atan2(u0 * v1 - v0 * u1, u0 * u1 + v0 * v1)
    End Function

    ''' <summary>
    ''' Angolo con segno al vertice pc dalla direzione pc-p0 alla direzione pc-p1 (radianti, antiorario positivo)
    ''' </summary>
    Public Function Angolo(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto, ByVal pc As G2dPunto) As Double
        Return Angolo(p0.x - pc.x, p0.y - pc.y, p1.x - pc.x, p1.y - pc.y)
    End Function
#End Region

#Region "Grandezze delle sezioni"
    ''' <summary>
    ''' Area del cerchio di diametro d
    ''' </summary>
    Public Function AreaCerchio(ByVal d As Double) As Double
        Return Math.PI * d * d / 4.0
    End Function

    ''' <summary>
    ''' Area della corona circolare di diametri di (interno) e de (esterno)
    ''' </summary>
    Public Function AreaCorona(ByVal di As Double, ByVal de As Double) As Double
        Return Math.PI * (de * de - di * di) / 4.0
    End Function

    ''' <summary>
    ''' Momento d'inerzia del cerchio di diametro d rispetto a un diametro
    ''' </summary>
    Public Function MomJCerchio(ByVal d As Double) As Double
        Return Math.PI * d ^ 4 / 64.0
    End Function

    ''' <summary>
    ''' Momento d'inerzia polare del cerchio di diametro d
    ''' </summary>
    Public Function MomJpCerchio(ByVal d As Double) As Double
        Return Math.PI * d ^ 4 / 32.0
    End Function

    ''' <summary>
    ''' Momento d'inerzia della corona circolare rispetto a un diametro
    ''' </summary>
    Public Function MomJCorona(ByVal di As Double, ByVal de As Double) As Double
        Return Math.PI * (de ^ 4 - di ^ 4) / 64.0
    End Function

    ''' <summary>
    ''' Momento d'inerzia del rettangolo b x h rispetto all'asse baricentrico parallelo a b
    ''' </summary>
    Public Function MomJRettangolo(ByVal b As Double, ByVal h As Double) As Double
        Return b * h ^ 3 / 12.0
    End Function

    ''' <summary>
    ''' Momento statico rispetto al diametro del segmento circolare y &gt; y0 di un cerchio di raggio r
    ''' </summary>
    Private Function MomSSegmento(ByVal r As Double, ByVal y0 As Double) As Double
        If y0 >= r Then Return 0.0
        If y0 <= -r Then Return 0.0
        Return 2.0 / 3.0 * (r * r - y0 * y0) ^ 1.5
    End Function

    ''' <summary>
    ''' Momento statico rispetto al diametro della parte del cerchio di diametro d che sta oltre il taglio
    ''' posto a distanza s * d dal centro
    ''' </summary>
    Public Function MomSCerchioSez(ByVal d As Double, ByVal s As Double) As Double
        Return MomSSegmento(0.5 * d, s * d)
    End Function

    ''' <summary>
    ''' Corda del cerchio di diametro d tagliato a distanza s * d dal centro
    ''' </summary>
    Public Function CordaCerchioSez(ByVal d As Double, ByVal s As Double) As Double
        Dim r As Double = 0.5 * d
        Dim y0 As Double = s * d
        If Math.Abs(y0) >= r Then Return 0.0
        Return 2.0 * Math.Sqrt(r * r - y0 * y0)
    End Function

    ''' <summary>
    ''' Momento statico rispetto al diametro della parte della corona (di, de) che sta oltre il taglio
    ''' posto a distanza s * de dal centro
    ''' </summary>
    Public Function MomSCoronaSez(ByVal di As Double, ByVal de As Double, ByVal s As Double) As Double
        Return MomSSegmento(0.5 * de, s * de) - MomSSegmento(0.5 * di, s * de)
    End Function

    ''' <summary>
    ''' Risultante qr e sua ascissa xr (dall'estremo di q0) del carico trapezio da q0 a q1 su lunghezza l
    ''' </summary>
    Public Sub CentroideTrapezioX(ByVal l As Double, ByVal q0 As Double, ByVal q1 As Double, ByRef xr As Double, ByRef qr As Double)
        qr = 0.5 * (q0 + q1) * l
        If q0 + q1 = 0.0 Then
            xr = 0.5 * l
        Else
            xr = l * (q0 + 2.0 * q1) / (3.0 * (q0 + q1))
        End If
    End Sub
#End Region

End Module
