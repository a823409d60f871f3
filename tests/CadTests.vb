''' <summary>J13 e il controllo di disegno: grafici statistici in un disegno, CtrMiniCad che
''' dipinge le sue entita', vista, trappola, selezione e sue trasformazioni, immagine di un disegno.</summary>
Public Class CadTests

    Private Shared Function Scuro(c As Color) As Boolean
        Return c.R < 160 AndAlso c.G < 160 AndAlso c.B < 160
    End Function

    ''' <summary>Vero se nel quadrato di lato 2r+1 attorno a p c'e' un pixel scuro.</summary>
    Private Shared Function ScuroVicino(bmp As Bitmap, p As Point, r As Integer) As Boolean
        For x As Integer = Math.Max(0, p.X - r) To Math.Min(bmp.Width - 1, p.X + r)
            For y As Integer = Math.Max(0, p.Y - r) To Math.Min(bmp.Height - 1, p.Y + r)
                If Scuro(bmp.GetPixel(x, y)) Then Return True
            Next
        Next
        Return False
    End Function

    ''' <summary>Controllo 201 x 201 (pixel da 0 a 200) con la vista a 1 pixel per unita' e l'origine al centro.</summary>
    Private Shared Function MiniCad() As CtrMiniCad
        Dim mc As New CtrMiniCad()
        mc.Size = New Size(201, 201)
        mc.CadVistaFinestra(-100, -100, 100, 100)
        Return mc
    End Function

    Private Shared Function Immagine(mc As CtrMiniCad) As Bitmap
        Dim bmp As New Bitmap(mc.Width, mc.Height)
        mc.DrawToBitmap(bmp, New Rectangle(0, 0, mc.Width, mc.Height))
        Return bmp
    End Function

    Private Shared Function ScuroIn(mc As CtrMiniCad, bmp As Bitmap, x As Double, y As Double) As Boolean
        Return ScuroVicino(bmp, mc.CadPuntoFormDaReale(x, y), 1)
    End Function

    ''' <summary>Vero se lungo una linea orizzontale attorno al punto (x, y) del modello c'e' un pixel
    ''' arancio, il colore (tratteggiato) dell'evidenziazione della selezione.</summary>
    Private Shared Function Evidenziato(mc As CtrMiniCad, bmp As Bitmap, x As Double, y As Double) As Boolean
        Dim p As Point = mc.CadPuntoFormDaReale(x, y)
        For i As Integer = Math.Max(0, p.X - 7) To Math.Min(bmp.Width - 1, p.X + 7)
            For j As Integer = Math.Max(0, p.Y - 2) To Math.Min(bmp.Height - 1, p.Y + 2)
                Dim c As Color = bmp.GetPixel(i, j)
                If c.R > 200 AndAlso c.G > 60 AndAlso c.G < 190 AndAlso c.B < 100 Then Return True
            Next
        Next
        Return False
    End Function

    Private Shared Function Quadrato(x0 As Double, y0 As Double, l As Double) As G2dPoligono
        Dim q As New G2dPoligono(4)
        q.Vertice(0) = New G2dPunto(x0, y0)
        q.Vertice(1) = New G2dPunto(x0 + l, y0)
        q.Vertice(2) = New G2dPunto(x0 + l, y0 + l)
        q.Vertice(3) = New G2dPunto(x0, y0 + l)
        Return q
    End Function

    ''' <summary>Disegno che registra le entita' aggiunte (tipo, colore, testo) e le passa a un CadDisegno.</summary>
    Private Class Registro
        Implements ICadDisegno
        Public ReadOnly Disegno As New CadDisegno()
        Public ReadOnly Voci As New List(Of Tuple(Of String, Color, String))
        Public Function Conta(tipo As String) As Integer
            Return Voci.Where(Function(v) v.Item1 = tipo).Count()
        End Function
        Public Function Testi() As List(Of String)
            Return Voci.Where(Function(v) v.Item3 IsNot Nothing).Select(Function(v) v.Item3).ToList()
        End Function
        Private Sub Voce(tipo As String, c As Color, Optional testo As String = Nothing)
            Voci.Add(Tuple.Create(tipo, c, testo))
        End Sub
        Public ReadOnly Property Stili As CadStili Implements ICadDisegno.Stili
            Get
                Return Disegno.Stili
            End Get
        End Property
        Public Sub SvuotaLivelloAttivo() Implements ICadDisegno.SvuotaLivelloAttivo
            Disegno.SvuotaLivelloAttivo()
        End Sub
        Public Sub AggiungiSegmento(p0 As G2dPunto, p1 As G2dPunto, s As String, c As Color) Implements ICadDisegno.AggiungiSegmento
            Voce("Segmento", c) : Disegno.AggiungiSegmento(p0, p1, s, c)
        End Sub
        Public Sub AggiungiCerchio(centro As G2dPunto, d As Double, s As String, c As Color) Implements ICadDisegno.AggiungiCerchio
            Voce("Cerchio", c) : Disegno.AggiungiCerchio(centro, d, s, c)
        End Sub
        Public Sub AggiungiPolilinea(pl As G2dPolilinea, s As String, c As Color) Implements ICadDisegno.AggiungiPolilinea
            Voce("Polilinea", c) : Disegno.AggiungiPolilinea(pl, s, c)
        End Sub
        Public Sub AggiungiPoligono(pg As G2dPoligono, s As String, c As Color) Implements ICadDisegno.AggiungiPoligono
            Voce("Poligono", c) : Disegno.AggiungiPoligono(pg, s, c)
        End Sub
        Public Sub AggiungiPoligono(pg As G2dPoligono, s As String, c As Color, isttr As Integer, istre As Integer) Implements ICadDisegno.AggiungiPoligono
            Voce("Poligono", c) : Disegno.AggiungiPoligono(pg, s, c, isttr, istre)
        End Sub
        Public Sub AggiungiTesto(p As G2dPunto, testo As String, angolo As Double, al As G2d.Allineamento, s As String, c As Color) Implements ICadDisegno.AggiungiTesto
            Voce("Testo", c, testo) : Disegno.AggiungiTesto(p, testo, angolo, al, s, c)
        End Sub
        Public Sub AggiungiTesto(p As G2dPunto, testo As String, angolo As Double, al As G2d.Allineamento, s As String, c As Color, istte As Integer) Implements ICadDisegno.AggiungiTesto
            Voce("Testo", c, testo) : Disegno.AggiungiTesto(p, testo, angolo, al, s, c, istte)
        End Sub
        Public Sub AggiungiVettore(p As G2dPunto, v As G2dVettore, b As Boolean, al As G2d.Allineamento, s As String, c As Color) Implements ICadDisegno.AggiungiVettore
            Voce("Vettore", c) : Disegno.AggiungiVettore(p, v, b, al, s, c)
        End Sub
        Public Sub AggiungiCasellaTesto(p As G2dPunto, larghezza As Double, altezza As Double, testo As String, angolo As Double, al As G2d.Allineamento, ad As Cad.MCAdattamento, mr As G2d.MarginiRett, s As String, c As Color, istte As Integer) Implements ICadDisegno.AggiungiCasellaTesto
            Voce("Casella", c, testo) : Disegno.AggiungiCasellaTesto(p, larghezza, altezza, testo, angolo, al, ad, mr, s, c, istte)
        End Sub
        Public Function LunghezzaRealeDaStile(l As Double, d As Cad.DimensioniStile) As Double Implements ICadDisegno.LunghezzaRealeDaStile
            Return Disegno.LunghezzaRealeDaStile(l, d)
        End Function
    End Class

    Private Shared Function Indici(ParamArray x() As Double) As StatIndici
        Dim si As New StatIndici()
        si.Calcola(Function(i) x(i), 0, x.Length - 1)
        Return si
    End Function

    ''' <summary>J13: le curve della normale del campione e della Student della media, un pallino per
    ''' valore distinto e i tre valori caratteristici, con i titoli.</summary>
    <Fact>
    Public Sub J13_ValoriCaratteristici()
        Dim si As StatIndici = Indici(9, 4, 2, 5, 4, 7, 4, 5)
        Dim opz As New StatDisegnoCad.OpzioniGrafico()
        Dim r As New Registro()
        StatDisegnoCad.DisegnaValoriCaratteristici(si, New StatDistribuzioneStudentT(5, 0.76, 7), New StatDistribuzioneNormale(5, 2), 1.7, 5.0, 8.3, r, opz)

        Assert.Equal({Color.Green, Color.Red}, r.Voci.Where(Function(v) v.Item1 = "Polilinea").Select(Function(v) v.Item2).ToArray())
        ' Valori distinti 2, 4, 5, 7, 9 e i tre marcatori
        Assert.Equal(8, r.Conta("Cerchio"))
        ' Riquadro e una barra per pallino (ne aveva una sola, sotto l'ultimo)
        Assert.Equal(6, r.Conta("Poligono"))
        Dim t As List(Of String) = r.Testi()
        Assert.Contains(opz.TitoloDiagramma, t)
        Assert.Contains(opz.TitoloAsseX, t)
        Assert.Contains(opz.TitoloAsseY, t)
        Assert.Contains(String.Format("Xmed{1}{0:N1}", 5.0, Environment.NewLine), t)
        Assert.Contains(String.Format("Xk,95{1}{0:N1}", 8.3, Environment.NewLine), t)

        ' La scala di X non cambia l'istogramma: 3 pallini (2, 3, 6), picco 2/4 * 3/4 / 10, barre
        ' larghe 10 / (3/4), e gli assi vanno da 20 - 6.67 a 60 + 6.67
        opz.CoefValoriX = 10 : opz.NumeroDecimaliY = 4
        Dim rs As New Registro()
        StatDisegnoCad.DisegnaValoriCaratteristici(Indici(2, 2, 3, 6), Nothing, Nothing, Nothing, Nothing, Nothing, rs, opz)
        Assert.Equal(3, rs.Conta("Cerchio"))
        Assert.Equal(4, rs.Conta("Poligono"))
        For Each s As String In {String.Format("{0:N4}", 0.0375), String.Format("{0:N1}", 13.3), String.Format("{0:N1}", 66.7)}
            Assert.Contains(s, rs.Testi())
        Next

        ' Con i marcatori la cima del grafico e' il pallino piu' alto scalato, 8/9 * 2/4 (era 8/9)
        Dim rd As New Registro()
        opz = New StatDisegnoCad.OpzioniGrafico() : opz.NumeroDecimaliY = 4
        StatDisegnoCad.DisegnaValoriCaratteristici(Indici(1, 1, 1, 1, 1, 1, 1, 1, 5), Nothing, New StatDistribuzioneNormale(13 / 9, 1.257), 0.5, 13 / 9, 3.0, rd, opz)
        Assert.Contains(String.Format("{0:N4}", 4 / 9), rd.Testi())
    End Sub

    ''' <summary>J13: istogramma delle frequenze relative, una barra e un testo per classe; un campione
    ''' costante da' solo il riquadro con il messaggio.</summary>
    <Fact>
    Public Sub J13_FrequenzaRelativaECampioneCostante()
        Dim opz As New StatDisegnoCad.OpzioniGrafico()
        opz.CodiceLingua = "it"
        opz.NumeroClassi = 4
        Dim r As New Registro()
        ' Classi su 1..9 (media 5 - 2 scarti), chiuse a destra: 1, 5, 1, 1 valori su 8
        StatDisegnoCad.DisegnaFrequenzaRelativa(Indici(9, 4, 2, 5, 4, 7, 4, 5), r, opz)
        Assert.Equal(4, r.Conta("Cerchio"))
        Assert.Equal(5, r.Conta("Poligono"))
        Assert.Equal(0, r.Conta("Polilinea"))
        For Each f As Double In {0.125, 0.625}
            Assert.Contains(String.Format("{0:N1}", f), r.Testi())
        Next

        Dim rc As New Registro()
        StatDisegnoCad.DisegnaFrequenzaRelativa(Indici(3, 3, 3), rc, opz)
        Assert.Equal(1, rc.Conta("Poligono"))
        Assert.Equal(1, rc.Conta("Casella"))
        Assert.Equal(0, rc.Conta("Cerchio"))
        Dim msg As String = rc.Voci.Single(Function(v) v.Item1 = "Casella").Item3
        Assert.StartsWith("Analisi non significativa", msg)
        Assert.EndsWith("il valore " & Environment.NewLine & "3", msg)
    End Sub

    ''' <summary>Un CtrMiniCad adattato con CadVistaOttimizza dipinge le sue entita' dove la vista
    ''' le pone; i retini riempiono, tranne quello di base e il retino 1, vuoto.</summary>
    <Fact>
    Public Sub MiniCadDipingeLeEntita()
        Using mc As New CtrMiniCad()
            mc.Size = New Size(300, 200)
            mc.CadColoreSfondo = Color.White
            mc.AggiungiSegmento(New G2dPunto(0, 0), New G2dPunto(100, 0), String.Empty, Color.Black)
            mc.AggiungiCerchio(New G2dPunto(100, 50), 20, String.Empty, Color.Black)
            mc.Stili.AggiungiStileRetino("Pieno", True).UsaRiempimento = True
            mc.AggiungiPoligono(Quadrato(20, 30, 20), String.Empty, Color.Black)
            mc.Stili.AttivaStileRetino(1)
            mc.AggiungiPoligono(Quadrato(50, 30, 20), String.Empty, Color.Black)
            mc.CadVistaOttimizza(10)

            Using bmp As Bitmap = Immagine(mc)
                Assert.True(ScuroIn(mc, bmp, 50, 0))
                ' Il diametro e' 20: il bordo del cerchio passa per (90, 50)
                Assert.True(ScuroIn(mc, bmp, 90, 50))
                Assert.False(ScuroVicino(bmp, mc.CadPuntoFormDaReale(100, 50), 3))
                Assert.True(ScuroIn(mc, bmp, 30, 40))
                Assert.True(ScuroIn(mc, bmp, 50, 40))
                Assert.False(ScuroVicino(bmp, mc.CadPuntoFormDaReale(60, 40), 3))
            End Using
            ' Adattato senza margine, il bordo destro del cerchio cade sull'ultima colonna, non oltre
            mc.CadVistaOttimizza()
            Assert.Equal(mc.Width - 1, mc.CadPuntoFormDaReale(110, 50).X)
            Using bmp As Bitmap = Immagine(mc)
                Assert.True(ScuroIn(mc, bmp, 110, 50))
            End Using
        End Using
    End Sub

    ''' <summary>Conversione modello-pixel dopo finestra, zoom, traslazione e adattamento a un
    ''' rettangolo di pixel dato con i vertici in ordine qualsiasi.</summary>
    <Fact>
    Public Sub VistaFinestraZoomTraslazione()
        Using mc As CtrMiniCad = MiniCad()
            ' La finestra quadrata riempie il controllo: y del modello verso l'alto
            Assert.Equal(New Point(100, 100), mc.CadPuntoFormDaReale(0, 0))
            Assert.Equal(New Point(150, 50), mc.CadPuntoFormDaReale(50, 50))
            mc.CadVistaTrasla(10, -5)
            Assert.Equal(New Point(110, 95), mc.CadPuntoFormDaReale(0, 0))

            mc.AggiungiSegmento(New G2dPunto(0, 0), New G2dPunto(40, 20), String.Empty, Color.Black)
            mc.CadVistaOttimizza(180, 120, 20, 40)
            Assert.Equal(New Point(20, 120), mc.CadPuntoFormDaReale(0, 0))
            Assert.Equal(New Point(180, 40), mc.CadPuntoFormDaReale(40, 20))
            ' Zoom 100 % = adattato al controllo (scala 5), con il centro della vista fermo
            Assert.Equal(New Point(100, 100), mc.CadPuntoFormDaReale(20, 5))
            ' Zoom 200 % (scala 10) con fermo il centro del controllo, (100.5, 100.5): (20, 5), mezzo pixel
            ' in alto a sinistra di esso a scala 4, ne va a 1.25 pixel
            mc.CadVistaScala(2.0)
            Assert.Equal(New Point(99, 99), mc.CadPuntoFormDaReale(20, 5))
            Assert.Equal(New Point(199, 99), mc.CadPuntoFormDaReale(30, 5))
        End Using
    End Sub

    Private Class MiniCadMouse
        Inherits CtrMiniCad
        Public Ultimo As CtrMiniCad.ISCadMouseEventArgs
        Public Mittente As Object
        Public Sub New()
            AddHandler ISCadMouseMove, Sub(s, e)
                                           Mittente = s
                                           Ultimo = e
                                       End Sub
        End Sub
        Public Sub Muovi(x As Integer, y As Integer)
            OnMouseMove(New MouseEventArgs(MouseButtons.None, 0, x, y, 0))
        End Sub
    End Class

    ''' <summary>La trappola aggancia il punto chiave piu' vicino entro 6 pixel, poi le rette
    ''' orizzontale e verticale per CadTrappolaPuntoChiave; altrimenti lascia il punto del mouse.</summary>
    <Fact>
    Public Sub TrappolaPuntiChiave()
        Using mc As New MiniCadMouse()
            mc.Size = New Size(201, 201)
            mc.CadVistaFinestra(-100, -100, 100, 100)
            mc.AggiungiSegmento(New G2dPunto(10, 10), New G2dPunto(60, 10), String.Empty, Color.Black)
            mc.CadTrappolaPuntoChiave = New G2dPunto(-50, -50)

            mc.Muovi(113, 88)
            Assert.Same(mc, mc.Mittente)
            Assert.Equal(New G2dPunto(13, 12), mc.Ultimo.PuntoReale)
            Assert.Equal(New G2dPunto(10, 10), mc.Ultimo.TrappolaPuntoReale)
            Assert.Equal(New Point(110, 90), mc.Ultimo.TrappolaPuntoMouse)
            ' Punto medio del segmento
            mc.Muovi(137, 92)
            Assert.Equal(New G2dPunto(35, 10), mc.Ultimo.TrappolaPuntoReale)
            ' Retta orizzontale per il punto chiave
            mc.Muovi(0, 153)
            Assert.Equal(New G2dPunto(-100, -50), mc.Ultimo.TrappolaPuntoReale)
            mc.Muovi(20, 20)
            Assert.Equal(mc.Ultimo.PuntoReale, mc.Ultimo.TrappolaPuntoReale)
        End Using
    End Sub

    ''' <summary>Finestra: dentro seleziona solo le entita' interne, attraversa anche quelle tagliate
    ''' dal bordo; il segmento toglie dalla selezione cio' che attraversa; l'eliminazione tocca solo
    ''' le selezionate.</summary>
    <Fact>
    Public Sub SelezioneFinestraSegmentoElimina()
        Using mc As CtrMiniCad = MiniCad()
            mc.AggiungiSegmento(New G2dPunto(-40, 20), New G2dPunto(-10, 20), String.Empty, Color.Black)
            mc.AggiungiSegmento(New G2dPunto(-40, -20), New G2dPunto(60, -20), String.Empty, Color.Black)

            mc.CadSelCreaRettangolo(-50, -50, 0, 50, False, Cad.MCSelezione.Sostituisci)
            Using bmp As Bitmap = Immagine(mc)
                Assert.True(Evidenziato(mc, bmp, -25, 20))
                Assert.False(Evidenziato(mc, bmp, -25, -20))
            End Using
            mc.CadSelCreaRettangolo(-50, -50, 0, 50, True, Cad.MCSelezione.Sostituisci)
            Using bmp As Bitmap = Immagine(mc)
                Assert.True(Evidenziato(mc, bmp, -25, 20))
                Assert.True(Evidenziato(mc, bmp, -25, -20))
            End Using
            mc.CadSelCreaSegmento(30, -50, 30, 0, Cad.MCSelezione.Togli)
            mc.CadSelEleElimina()
            Using bmp As Bitmap = Immagine(mc)
                Assert.False(ScuroIn(mc, bmp, -25, 20))
                Assert.True(ScuroIn(mc, bmp, -25, -20))
                Assert.False(Evidenziato(mc, bmp, -25, -20))
            End Using
        End Using
    End Sub

    ''' <summary>Copia e rotazione della selezione: la copia resta dove e' stata posta, la rotazione
    ''' tocca solo gli originali ancora selezionati; gli altri livelli restano fuori.</summary>
    <Fact>
    Public Sub SelezioneCopiaRuotaLivelli()
        Using mc As CtrMiniCad = MiniCad()
            mc.AggiungiSegmento(New G2dPunto(10, 0), New G2dPunto(50, 0), String.Empty, Color.Black)
            mc.AggiungiSegmento(New G2dPunto(-50, -60), New G2dPunto(-10, -60), "Quote", Color.Black)
            Dim il As Integer = mc.CadLivelli.IndiceDi("quote")
            Assert.Equal(1, il)

            mc.CadSelTutti()
            mc.CadSelCreaLivello(il, Cad.MCSelezione.Togli)
            mc.CadSelEleDuplica(New G2dTrasf(0, 30), False)
            mc.CadSelEleTrasforma(New G2dTrasf(Math.PI / 2, 0, 0))
            mc.CadSelNessuno()
            Using bmp As Bitmap = Immagine(mc)
                Assert.True(ScuroIn(mc, bmp, 30, 30))
                Assert.True(ScuroIn(mc, bmp, 0, 30))
                Assert.False(ScuroIn(mc, bmp, 30, 0))
                Assert.True(ScuroIn(mc, bmp, -30, -60))
            End Using
            mc.SvuotaLivelloAttivo()
            Using bmp As Bitmap = Immagine(mc)
                Assert.False(ScuroIn(mc, bmp, 30, 30))
                Assert.True(ScuroIn(mc, bmp, -30, -60))
            End Using
        End Using
    End Sub

    ''' <summary>AggiungiVettore pone la punta in p; l'asta e' lunga ScalaAstaDaModulo volte il modulo,
    ''' entro LunghezzaMinAsta e LunghezzaMaxAsta.</summary>
    <Fact>
    Public Sub VettoreConLaPuntaInP()
        Using mc As CtrMiniCad = MiniCad()
            Dim sv As CadStileVettore = mc.Stili.AggiungiStileVettore("F", 5, "Arial", True)
            sv.ScalaAstaDaModulo = 2
            sv.UsaLunghezzaMaxAsta = True
            sv.LunghezzaMaxAsta = 40
            sv.AdattaTesto = True
            mc.AggiungiVettore(New G2dPunto(0, 50), New G2dVettore(0, -10), False, G2d.Allineamento.SopraCentro, String.Empty, Color.Black)
            mc.AggiungiVettore(New G2dPunto(0, -50), New G2dVettore(100, 0), False, G2d.Allineamento.SopraCentro, String.Empty, Color.Black)
            Using bmp As Bitmap = Immagine(mc)
                Assert.True(ScuroIn(mc, bmp, 0, 60))
                Assert.False(ScuroIn(mc, bmp, 0, 45))
                Assert.True(ScuroIn(mc, bmp, -30, -50))
                Assert.False(ScuroIn(mc, bmp, -45, -50))
            End Using
        End Using
    End Sub

End Class
