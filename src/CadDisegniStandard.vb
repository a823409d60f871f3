Namespace Cad.Std

    ''' <summary>
    ''' Disegni ricorrenti composti con le entita' di un ICadDisegno: grafici cartesiani e simbolo
    ''' della coppia
    ''' </summary>
    Public Module CadDisegniStandard

#Region "Dati dei grafici"
        ''' <summary>
        ''' Riquadro di un grafico: origine e assi (le loro lunghezze sono le dimensioni del
        ''' grafico), decimali dei valori sugli assi, titoli
        ''' </summary>
        Public Class DatiGrafico
            Public Property Origine As G2dPunto = G2dPunto.Zero
            Public Property AsseX As G2dVettore = G2dVettore.VersoreIx
            Public Property AsseY As G2dVettore = G2dVettore.VersoreJy
            Public Property NumeroDecimaliX As Integer = 2
            Public Property NumeroDecimaliY As Integer = 2
            ''' <summary>
            ''' Vero per scrivere i valori anche sulle linee intermedie, non solo agli estremi
            ''' </summary>
            Public Property ValoriIntermediX As Boolean = True
            Public Property ValoriIntermediY As Boolean = True
            Public Property Titolo As String = String.Empty
            Public Property TitoloX As String = String.Empty
            Public Property TitoloY As String = String.Empty
        End Class
        ''' <summary>
        ''' Una curva del grafico: punti (x, y), colore della linea, colore del nome in legenda
        ''' (numeroDecimali non cambia il disegno: i punti delle curve non hanno etichette)
        ''' </summary>
        Public Class DatiSerie
            Private m_x As Double()
            Private m_y As Double()
            Private m_c1 As Color
            Private m_c2 As Color
            Private m_nome As String
            Public Sub New(ByVal x As Double(), ByVal y As Double(), ByVal colore1 As Color, ByVal colore2 As Color, ByVal nome As String, ByVal numeroDecimali As Integer)
                m_x = x
                m_y = y
                m_c1 = colore1
                m_c2 = colore2
                m_nome = nome
            End Sub
            Friend ReadOnly Property X As Double()
                Get
                    Return m_x
                End Get
            End Property
            Friend ReadOnly Property Y As Double()
                Get
                    Return m_y
                End Get
            End Property
            Friend ReadOnly Property Colore1 As Color
                Get
                    Return m_c1
                End Get
            End Property
            Friend ReadOnly Property Colore2 As Color
                Get
                    Return m_c2
                End Get
            End Property
            Friend ReadOnly Property Nome As String
                Get
                    Return m_nome
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Un punto del grafico: pallino, linee facoltative fino agli assi, testo e, con
        ''' LarghezzaAreaSottesaY positiva, una barra di quella larghezza sotto il punto
        ''' </summary>
        Public Class DatiPallino
            Public Property Colore As Color = Color.Black
            Public Property X As Double
            Public Property Y As Double
            Public Property LineaX As Boolean
            Public Property LineaY As Boolean
            Public Property Testo As String = String.Empty
            Public Property LarghezzaAreaSottesaY As Double
        End Class
#End Region

#Region "Grafico"
        ''' <summary>
        ''' Disegna un grafico: riquadro con sfondo, linee intermedie, linee dello zero, valori
        ''' sugli assi, titoli, curve con legenda, pallini con barre, linee e testi. Gli intervalli
        ''' degli assi vanno dai minimi ai massimi dei dati, e comprendono lo zero in y. Gli indici
        ''' sono stili di tratto (isttr), di testo (istte) e di retino (istre). Gli stili attivi
        ''' del disegno restano quelli di prima.
        ''' </summary>
        Public Sub DisegnaGrafico(ByVal dg As DatiGrafico, ByVal serie As DatiSerie(), ByVal pallini As DatiPallino(), ByVal dis As ICadDisegno,
                                  ByVal isttr_serie As Integer, ByVal istte_serie As Integer, ByVal isttr_zero As Integer, ByVal istte_valori As Integer,
                                  ByVal istte_titolo As Integer, ByVal istte_titolox As Integer, ByVal istte_titoloy As Integer,
                                  ByVal isttr_pallini As Integer, ByVal isttr_griglia As Integer, ByVal isttr_sfondo As Integer, ByVal istre_sfondo As Integer)
            Dim st As CadStili = dis.Stili
            Dim atttr As Integer = st.StileTrattoAttivo.Indice
            Dim attre As Integer = st.StileRetinoAttivo.Indice
            ' Intervalli dei dati
            Dim xmin As Double = Double.MaxValue, xmax As Double = Double.MinValue
            Dim ymin As Double = 0.0, ymax As Double = 0.0
            If serie IsNot Nothing Then
                For Each s As DatiSerie In serie
                    For i As Integer = 0 To Math.Min(s.X.Length, s.Y.Length) - 1
                        xmin = Math.Min(xmin, s.X(i)) : xmax = Math.Max(xmax, s.X(i))
                        ymin = Math.Min(ymin, s.Y(i)) : ymax = Math.Max(ymax, s.Y(i))
                    Next
                Next
            End If
            If pallini IsNot Nothing Then
                For Each p As DatiPallino In pallini
                    Dim w As Double = 0.5 * Math.Max(p.LarghezzaAreaSottesaY, 0.0)
                    xmin = Math.Min(xmin, p.X - w) : xmax = Math.Max(xmax, p.X + w)
                    ymin = Math.Min(ymin, p.Y) : ymax = Math.Max(ymax, p.Y)
                Next
            End If
            If xmax < xmin Then
                xmin = 0.0 : xmax = 1.0
            ElseIf xmax = xmin Then
                xmin -= 0.5 : xmax += 0.5
            End If
            If ymax = ymin Then ymax = ymin + 1.0
            Dim o As G2dPunto = dg.Origine
            Dim ax As G2dVettore = dg.AsseX, ay As G2dVettore = dg.AsseY
            Dim pg As Func(Of Double, Double, G2dPunto) = Function(x, y) o + ax * ((x - xmin) / (xmax - xmin)) + ay * ((y - ymin) / (ymax - ymin))
            Dim ux As G2dVettore = ax : ux.Versore()
            Dim uy As G2dVettore = ay : uy.Versore()
            Dim angx As Double = Math.Atan2(ax.v, ax.u)
            Dim angy As Double = Math.Atan2(ay.v, ay.u)
            Dim hval As Double = AltezzaTesto(dis, istte_valori)
            ' Riquadro e sfondo
            Dim rq As New G2dPoligono(4)
            rq.Vertice(0) = o
            rq.Vertice(1) = o + ax
            rq.Vertice(2) = o + ax + ay
            rq.Vertice(3) = o + ay
            dis.AggiungiPoligono(rq, String.Empty, Color.Black, isttr_sfondo, istre_sfondo)
            ' Linee intermedie e valori sugli assi
            Const NDIV As Integer = 10
            st.AttivaStileTratto(isttr_griglia)
            For i As Integer = 0 To NDIV
                Dim t As Double = i / NDIV
                If i > 0 AndAlso i < NDIV Then
                    dis.AggiungiSegmento(o + ax * t, o + ax * t + ay, String.Empty, Color.Gray)
                    dis.AggiungiSegmento(o + ay * t, o + ay * t + ax, String.Empty, Color.Gray)
                End If
                ' I valori all'origine partono dall'angolo verso l'interno, per non sovrapporsi
                If i = 0 OrElse i = NDIV OrElse dg.ValoriIntermediX Then
                    Dim vx As Double = xmin + t * (xmax - xmin)
                    Dim alx As G2d.Allineamento = If(i = 0, G2d.Allineamento.SottoDestra, If(i = NDIV, G2d.Allineamento.SottoSinistra, G2d.Allineamento.SottoCentro))
                    dis.AggiungiTesto(o + ax * t, vx.ToString("N" & Math.Max(0, dg.NumeroDecimaliX)), angx, alx, String.Empty, Color.Black, istte_valori)
                End If
                If i = 0 OrElse i = NDIV OrElse dg.ValoriIntermediY Then
                    Dim vy As Double = ymin + t * (ymax - ymin)
                    Dim aly As G2d.Allineamento = If(i = 0, G2d.Allineamento.SopraDestra, G2d.Allineamento.SopraCentro)
                    dis.AggiungiTesto(o + ay * t, vy.ToString("N" & Math.Max(0, dg.NumeroDecimaliY)), angy, aly, String.Empty, Color.Black, istte_valori)
                End If
            Next
            ' Linee dello zero, se cadono dentro il riquadro
            st.AttivaStileTratto(isttr_zero)
            If xmin < 0 AndAlso xmax > 0 Then dis.AggiungiSegmento(pg(0, ymin), pg(0, ymax), String.Empty, Color.Black)
            If ymin < 0 AndAlso ymax > 0 Then dis.AggiungiSegmento(pg(xmin, 0), pg(xmax, 0), String.Empty, Color.Black)
            ' Titoli: sopra il riquadro (oltre i testi su due righe dei pallini in cima), sotto i
            ' valori di x, a sinistra dei valori di y
            If Not String.IsNullOrEmpty(dg.Titolo) Then
                dis.AggiungiTesto(o + ay + ax * 0.5 + uy * (2.5 * AltezzaTesto(dis, istte_serie)), dg.Titolo, angx, G2d.Allineamento.SopraCentro, String.Empty, Color.Black, istte_titolo)
            End If
            If Not String.IsNullOrEmpty(dg.TitoloX) Then
                dis.AggiungiTesto(o + ax * 0.5 - uy * (2.0 * hval), dg.TitoloX, angx, G2d.Allineamento.SottoCentro, String.Empty, Color.Black, istte_titolox)
            End If
            If Not String.IsNullOrEmpty(dg.TitoloY) Then
                dis.AggiungiTesto(o + ay * 0.5 - ux * (2.0 * hval), dg.TitoloY, angy, G2d.Allineamento.SopraCentro, String.Empty, Color.Black, istte_titoloy)
            End If
            ' Curve e legenda in alto a sinistra
            st.AttivaStileTratto(isttr_serie)
            If serie IsNot Nothing Then
                Dim hs As Double = AltezzaTesto(dis, istte_serie)
                For k As Integer = 0 To serie.Length - 1
                    Dim s As DatiSerie = serie(k)
                    Dim n As Integer = Math.Min(s.X.Length, s.Y.Length)
                    If n >= 2 Then
                        Dim pl As New G2dPolilinea(n)
                        For i As Integer = 0 To n - 1
                            pl.Vertice(i) = pg(s.X(i), s.Y(i))
                        Next
                        dis.AggiungiPolilinea(pl, String.Empty, s.Colore1)
                    End If
                    If Not String.IsNullOrEmpty(s.Nome) Then
                        Dim pt As G2dPunto = o + ay + ax * 0.02 - uy * (hs * (0.5 + 1.5 * k))
                        dis.AggiungiTesto(pt, s.Nome, angx, G2d.Allineamento.SottoDestra, String.Empty, s.Colore2, istte_serie)
                    End If
                Next
            End If
            ' Pallini, con barra, linee fino agli assi e testo
            If pallini IsNot Nothing Then
                Dim dp As Double = 0.012 * (ax.Modulo + ay.Modulo)
                For Each p As DatiPallino In pallini
                    Dim pp As G2dPunto = pg(p.X, p.Y)
                    Dim y0 As Double = Math.Max(ymin, Math.Min(0.0, ymax))
                    If p.LarghezzaAreaSottesaY > 0 Then
                        Dim w As Double = 0.5 * p.LarghezzaAreaSottesaY
                        Dim br As New G2dPoligono(4)
                        br.Vertice(0) = pg(p.X - w, y0)
                        br.Vertice(1) = pg(p.X + w, y0)
                        br.Vertice(2) = pg(p.X + w, p.Y)
                        br.Vertice(3) = pg(p.X - w, p.Y)
                        dis.AggiungiPoligono(br, String.Empty, p.Colore, isttr_serie, 1)
                    End If
                    st.AttivaStileTratto(isttr_pallini)
                    If p.LineaY Then dis.AggiungiSegmento(pg(p.X, y0), pp, String.Empty, p.Colore)
                    If p.LineaX Then dis.AggiungiSegmento(pg(xmin, p.Y), pp, String.Empty, p.Colore)
                    st.AttivaStileTratto(isttr_serie)
                    st.AttivaStileRetino(StileRetinoPieno(dis, p.Colore))
                    dis.AggiungiCerchio(pp, dp, String.Empty, p.Colore)
                    If Not String.IsNullOrEmpty(p.Testo) Then
                        dis.AggiungiTesto(pp, p.Testo, angx, G2d.Allineamento.SopraCentro, String.Empty, p.Colore, istte_serie)
                    End If
                Next
            End If
            st.AttivaStileTratto(atttr)
            st.AttivaStileRetino(attre)
        End Sub
        ''' <summary>
        ''' Altezza nel disegno del testo dello stile istte
        ''' </summary>
        Private Function AltezzaTesto(ByVal dis As ICadDisegno, ByVal istte As Integer) As Double
            Dim s As CadStileTesto = dis.Stili.StileTesto(istte)
            If s Is Nothing Then s = dis.Stili.StileTestoAttivo
            Return dis.LunghezzaRealeDaStile(s.Testo.Altezza, s.DimensioniStile)
        End Function
        ''' <summary>
        ''' Indice del retino pieno del colore c, aggiunto al disegno la prima volta
        ''' </summary>
        Private Function StileRetinoPieno(ByVal dis As ICadDisegno, ByVal c As Color) As Integer
            Dim nome As String = "CadStd_Pieno_" & c.ToArgb().ToString("X8")
            Dim s As CadStileRetino = dis.Stili.StileRetino(nome)
            If s Is Nothing Then
                s = dis.Stili.AggiungiStileRetino(nome, False)
                s.UsaRiempimento = True
                s.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
                s.Riempimento.Colore = c
            End If
            Return s.Indice
        End Function
#End Region

#Region "Coppia"
        ''' <summary>
        ''' Simbolo di una coppia in centro: arco di tre quarti di giro di diametro dimensione con la
        ''' punta nel verso della coppia (antiorario se valore e' positivo) e il valore nell'unita' um
        ''' sopra il simbolo. Tratto isttr, retino della punta istre, testo istte.
        ''' </summary>
        Public Sub DisegnaCoppia(ByVal centro As G2dPunto, ByVal valore As Double, ByVal dimensione As Double, ByVal dis As ICadDisegno,
                                 ByVal isttr As Integer, ByVal istre As Integer, ByVal istte As Integer, ByVal um As UMis.UnitaCoppia)
            Const N As Integer = 24
            Dim r As Double = 0.5 * dimensione
            Dim sv As Double = If(valore < 0, -1.0, 1.0)
            Dim a0 As Double = -0.25 * Math.PI
            Dim da As Double = 1.5 * Math.PI
            If sv < 0 Then
                a0 += da
                da = -da
            End If
            Dim pl As New G2dPolilinea(N + 1)
            For i As Integer = 0 To N
                Dim a As Double = a0 + da * i / N
                pl.Vertice(i) = New G2dPunto(centro.x + r * Math.Cos(a), centro.y + r * Math.Sin(a))
            Next
            Dim atttr As Integer = dis.Stili.StileTrattoAttivo.Indice
            dis.Stili.AttivaStileTratto(isttr)
            dis.AggiungiPolilinea(pl, String.Empty, Color.Black)
            dis.Stili.AttivaStileTratto(atttr)
            ' Punta tangente all'arco nel suo ultimo punto
            Dim af As Double = a0 + da
            Dim e As G2dPunto = pl.Vertice(N)
            Dim t As New G2dVettore(-Math.Sin(af) * sv, Math.Cos(af) * sv)
            Dim nr As New G2dVettore(Math.Cos(af), Math.Sin(af))
            Dim lp As Double = 0.4 * r
            Dim pt As New G2dPoligono(3)
            pt.Vertice(0) = e + t * lp
            pt.Vertice(1) = e + nr * (lp / 3.0)
            pt.Vertice(2) = e - nr * (lp / 3.0)
            dis.AggiungiPoligono(pt, String.Empty, Color.Black, isttr, istre)
            Dim txt As String = String.Format("{0:N2} {1}", Math.Abs(valore), um)
            dis.AggiungiTesto(New G2dPunto(centro.x, centro.y + r), txt, 0.0, G2d.Allineamento.SopraCentro, String.Empty, Color.Black, istte)
        End Sub
#End Region

    End Module

End Namespace
