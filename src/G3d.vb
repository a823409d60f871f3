''' <summary>
''' Funzioni di geometria dello spazio
''' </summary>
Public Module G3d

    ''' <summary>
    ''' Distanza fra due punti
    ''' </summary>
    Public Function DistanzaPuntoPunto(ByVal p As G3dPunto, ByVal q As G3dPunto) As Double
        Return (q - p).Modulo
    End Function

    ''' <summary>
    ''' Intersezione della retta per p0 lungo v con il piano per pp di normale np:
    ''' 0 parallela al piano, 1 un punto (pi), 2 retta contenuta nel piano
    ''' </summary>
    Public Function IntersecaRettaPiano(ByVal p0 As G3dPunto, ByVal v As G3dVettore, ByVal pp As G3dPunto, ByVal np As G3dVettore, _
                                        ByRef pi As G3dPunto, ByVal prec As Double) As Integer
        Dim lv As Double = v.Modulo
        Dim ln As Double = np.Modulo
        If lv = 0.0 OrElse ln = 0.0 Then Return 0
        Dim den As Double = v * np
        Dim dis As Double = (pp - p0) * np
        If Math.Abs(den) / (lv * ln) <= prec Then
            If Math.Abs(dis) / ln <= prec Then Return 2
            Return 0
        End If
        pi = p0 + v * (dis / den)
        Return 1
    End Function

    ''' <summary>
    ''' Punto p in cui il raggio uscente da p0 lungo dir, giacente nel piano del triangolo pa, pb, pc di normale n,
    ''' lascia il triangolo. Restituisce -1 se il raggio non incontra il contorno, altrimenti il lato attraversato:
    ''' 0 (pa-pb), 1 (pb-pc), 2 (pc-pa)
    ''' </summary>
    Public Function PosizioneRaggioTriangolo(ByVal p0 As G3dPunto, ByVal dir As G3dVettore, _
                                             ByVal pa As G3dPunto, ByVal pb As G3dPunto, ByVal pc As G3dPunto, _
                                             ByVal n As G3dVettore, ByRef p As G3dPunto, ByVal prec As Double) As Integer
        Dim v() As G3dPunto = {pa, pb, pc}
        Dim ris As Integer = -1
        Dim tmax As Double = 0.0
        For i As Integer = 0 To 2
            Dim e0 As G3dPunto = v(i)
            Dim e As G3dVettore = v((i + 1) Mod 3) - e0
            Dim den As Double = dir.ProdVett(e) * n
            If Math.Abs(den) <= prec * dir.Modulo * e.Modulo * n.Modulo Then Continue For
            Dim q As G3dVettore = e0 - p0
            Dim t As Double = q.ProdVett(e) * n / den
            Dim s As Double = q.ProdVett(dir) * n / den
            If t < -prec OrElse s < -prec OrElse s > 1.0 + prec Then Continue For
            If ris < 0 OrElse t > tmax Then
                ris = i
                tmax = t
            End If
        Next
        If ris >= 0 Then p = p0 + dir * Math.Max(tmax, 0.0)
        Return ris
    End Function

    ''' <summary>
    ''' Modulo della componente di a ortogonale alla direzione v
    ''' </summary>
    Public Function VetCompOrto(ByVal a As G3dVettore, ByVal v As G3dVettore) As Double
        Dim l2 As Double = v.Modulo2
        If l2 = 0.0 Then Return a.Modulo
        Return (a - v * ((a * v) / l2)).Modulo
    End Function

End Module
