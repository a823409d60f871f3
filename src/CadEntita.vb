''' <summary>
''' Entita' di un disegno (segmento, cerchio, polilinea o poligono, testo, vettore, casella di
''' testo): livello, colore, indici degli stili, disegno in GDI+, contorno per selezione ed
''' estensione, punti chiave per la trappola, trasformazioni rigide.
''' </summary>
<Serializable()> _
Friend MustInherit Class CadEntita

#Region "Campi"
    ''' <summary>
    ''' Level number, compared against CadLivelli.Attivo by CadDisegno.SvuotaLivelloAttivo.
    ''' </summary>
    Friend Livello As Integer
    ''' <summary>
    ''' Used for pens and brushes whenever the style in use does not supply its own fill.
    ''' </summary>
    Friend Colore As Color
    Friend Selezionata As Boolean
#End Region

#Region "Costruttori"
    Protected Sub New(ByVal livello As Integer, ByVal colore As Color)
        Me.Livello = livello
        Me.Colore = colore
    End Sub
#End Region

#Region "Metodi da definire"
    ''' <summary>
    ''' Disegna l'entita' con gli stili del disegno d nella vista v
    ''' </summary>
    Friend MustOverride Sub Disegna(ByVal g As Graphics, ByVal v As CadVista, ByVal d As CadDisegno)
    ''' <summary>
    ''' Linee (in unita' del modello) che descrivono l'ingombro dell'entita'
    ''' </summary>
    Friend MustOverride Function Contorno(ByVal d As CadDisegno) As List(Of G2dPunto())
    ''' <summary>
    ''' Punti su cui si aggancia la trappola
    ''' </summary>
    Friend MustOverride Function PuntiChiave() As G2dPunto()
    ''' <summary>
    ''' Applica la trasformazione all'entita'
    ''' </summary>
    Friend MustOverride Sub Trasforma(ByVal t As G2dTrasf)
    ''' <summary>
    ''' Copia indipendente dell'entita'
    ''' </summary>
    Friend Overridable Function Clone() As CadEntita
        ' MemberwiseClone is shallow, so reference fields such as arrays stay shared. For this
        ' reason Poli overrides Clone to copy its vertex array.
        Return DirectCast(MemberwiseClone(), CadEntita)
    End Function
    ''' <summary>
    ''' Porta in p il punto chiave i; di base trasla l'intera entita'
    ''' </summary>
    Friend Overridable Sub SpostaPuntoChiave(ByVal i As Integer, ByVal p As G2dPunto)
        ' The default moves the whole entity by the offset from key point i to p. For example, key
        ' point (1, 1) dragged to (4, 3) translates by (3, 2). An index outside PuntiChiave throws
        ' from the array access.
        Dim k As G2dPunto = PuntiChiave()(i)
        Trasforma(New G2dTrasf(p.x - k.x, p.y - k.y))
    End Sub
#End Region

#Region "Ausiliari comuni"
    ''' <summary>
    ''' Penna di un tratto: spessore e tratteggio convertiti in pixel (almeno 1 pixel), tinta
    ''' dello stile se usata, altrimenti il colore c
    ''' </summary>
    Protected Shared Function CreaPenna(ByVal tr As CadDatiTratto, ByVal ds As Cad.DimensioniStile, ByVal usa As Boolean, ByVal tinta As CadDatiTinta, ByVal c As Color, ByVal r As RectangleF, ByVal v As CadVista, ByVal d As CadDisegno) As Pen
        ' Pixel width of the style thickness, clamped so it never falls below 1.
        Dim w As Single = Math.Max(1.0!, v.Pixel(d.LunghezzaRealeDaStile(tr.Spessore, ds)))
        Dim p As Pen
        If usa Then
            Using b As Brush = tinta.CreaPennello(r)
                p = New Pen(b, w)
            End Using
        Else
            ' When the style does not use its fill, a solid pen in the entity colour c is used.
            p = New Pen(c, w)
        End If
        Dim tt As Single() = tr.Tratteggio
        ' Fewer than two entries leave the pen solid.
        If tt IsNot Nothing AndAlso tt.Length >= 2 Then
            ' GDI+ misura il tratteggio in spessori della penna
            Dim dp(tt.Length - 1) As Single
            For i As Integer = 0 To tt.Length - 1
                ' Each length is converted to pixels and divided by the pen width. For example,
                ' with w = 2 a 6-pixel dash becomes 3 and a 0 gap becomes 0.1, because every entry
                ' is clamped to at least 0.1.
                dp(i) = Math.Max(0.1!, v.Pixel(d.LunghezzaRealeDaStile(tt(i), ds)) / w)
            Next
            p.DashPattern = dp
        End If
        Return p
    End Function
    ''' <summary>
    ''' Pennello della tinta se usata, altrimenti del colore c
    ''' </summary>
    Protected Shared Function CreaPennello(ByVal usa As Boolean, ByVal tinta As CadDatiTinta, ByVal c As Color, ByVal r As RectangleF) As Brush
        ' The caller owns the returned brush and must dispose it.
        If usa Then Return tinta.CreaPennello(r)
        Return New SolidBrush(c)
    End Function
    ''' <summary>
    ''' Rettangolo che contiene i punti in pixel
    ''' </summary>
    Protected Shared Function Ingombro(ByVal pf As PointF()) As RectangleF
        ' Starts inverted so the first point sets the bounds; an empty array is caught below.
        Dim x0 As Single = Single.MaxValue, y0 As Single = Single.MaxValue
        Dim x1 As Single = Single.MinValue, y1 As Single = Single.MinValue
        For Each q As PointF In pf
            x0 = Math.Min(x0, q.X) : y0 = Math.Min(y0, q.Y)
            x1 = Math.Max(x1, q.X) : y1 = Math.Max(y1, q.Y)
        Next
        If pf.Length = 0 Then Return RectangleF.Empty
        ' Width and height are at least 1, so points (10, 5) and (30, 5) give a rectangle (10, 5,
        ' 20, 1) rather than a degenerate one.
        Return New RectangleF(x0, y0, Math.Max(x1 - x0, 1.0!), Math.Max(y1 - y0, 1.0!))
    End Function
    Protected Shared Function InPixel(ByVal p As G2dPunto(), ByVal v As CadVista) As PointF()
        Dim pf(p.Length - 1) As PointF
        For i As Integer = 0 To p.Length - 1
            ' Each model point is mapped to the form through the view; an empty input gives an
            ' empty array.
            pf(i) = v.Form(p(i))
        Next
        Return pf
    End Function
    ''' <summary>
    ''' Angolo (radianti) di una direzione di angolo a applicata in p, dopo la trasformazione t
    ''' </summary>
    Protected Shared Function AngoloTrasformato(ByVal t As G2dTrasf, ByVal p As G2dPunto, ByVal a As Double) As Double
        ' The method transforms p and a point one unit along direction a, then takes the angle of
        ' the resulting difference, so rotations and mirrorings of t change the angle. A pure
        ' translation shifts both points equally and returns a, normalised by Atan2 to (-π, π].
        Dim q0 As G2dPunto = t.Trasforma(p)
        Dim q1 As G2dPunto = t.Trasforma(New G2dPunto(p.x + Math.Cos(a), p.y + Math.Sin(a)))
        Return Math.Atan2(q1.y - q0.y, q1.x - q0.x)
    End Function
    ''' <summary>
    ''' Punti di un cerchio approssimato da un poligono chiuso di n lati
    ''' </summary>
    Protected Shared Function PuntiCerchio(ByVal c As G2dPunto, ByVal r As Double, ByVal n As Integer) As G2dPunto()
        ' The array has n + 1 points and the last one (angle 2π) repeats the first, so the outline
        ' is closed. With n = 36 this gives 37 points spaced 10° apart.
        Dim p(n) As G2dPunto
        For i As Integer = 0 To n
            Dim a As Double = 2.0 * Math.PI * i / n
            p(i) = New G2dPunto(c.x + r * Math.Cos(a), c.y + r * Math.Sin(a))
        Next
        Return p
    End Function
#End Region

#Region "Blocco di testo"
    ''' <summary>
    ''' Righe di testo misurate e poste attorno a un punto di ancoraggio, in un sistema locale
    ''' ruotato di Angolo (x lungo il testo, y verso l'alto), in unita' del modello
    ''' </summary>
    Protected Class Blocco
        ''' <summary>
        ''' Shared, lazily created Graphics on a 1×1 bitmap, used only for measuring text in the
        ''' constructor.
        ''' </summary>
        Private Shared s_gmis As Graphics
        Friend P As G2dPunto
        Friend Angolo As Double
        Friend Righe As String()
        Friend Larghezze As Double()
        ''' <summary>
        ''' Row height and widths are in model units, already scaled from the 100-pixel measurement.
        ''' </summary>
        Friend AltezzaRiga As Double
        Friend Larghezza As Double
        Friend Altezza As Double
        Friend NomeFont As String
        Friend AltezzaTesto As Double
        ''' <summary>Bordo sinistro e superiore del blocco nel sistema locale</summary>
        Friend Xl As Double
        ''' <summary>
        ''' Yt is the top edge: rows go downward by AltezzaRiga in local y, and Disegna negates y
        ''' because the screen y axis points down.
        ''' </summary>
        Friend Yt As Double
        ''' <summary>Allineamento delle righe: -1 a sinistra, 0 al centro, 1 a destra</summary>
        Friend AllRiga As Integer
        ''' <summary>Margine dello sfondo attorno al blocco</summary>
        Friend Margine As Double

        Friend Sub New(ByVal p As G2dPunto, ByVal angolo As Double, ByVal testo As String, ByVal nomefont As String, ByVal altezza As Double)
            Me.P = p
            Me.Angolo = angolo
            Me.NomeFont = nomefont
            Me.AltezzaTesto = altezza
            ' Default gap of 15% of the text height. Vettore.Parti overwrites it with the style's
            ' text-to-line distance.
            Me.Margine = 0.15 * altezza
            ' Line endings are unified to LF and trailing line feeds are removed, so "a\r\nb\r\n"
            ' yields rows "a" and "b". Nothing yields a single empty row.
            Dim t As String = If(testo, String.Empty).Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).TrimEnd(ControlChars.Lf)
            Righe = t.Split(ControlChars.Lf)
            ReDim Larghezze(Righe.Length - 1)
            If s_gmis Is Nothing Then s_gmis = Graphics.FromImage(New Bitmap(1, 1))
            ' Misura a 100 pixel per unita' di altezza e riporta alle unita' del modello
            Using f As Font = CreaFont(nomefont, 100.0!)
                Dim k As Double = altezza / 100.0
                AltezzaRiga = f.GetHeight(s_gmis) * k
                Larghezza = 0
                For i As Integer = 0 To Righe.Length - 1
                    Larghezze(i) = s_gmis.MeasureString(Righe(i), f, PointF.Empty, StringFormat.GenericTypographic).Width * k
                    Larghezza = Math.Max(Larghezza, Larghezze(i))
                Next
            End Using
            ' Block height is the row count times the row height; the margin is not included.
            Me.Altezza = AltezzaRiga * Righe.Length
        End Sub
        ''' <summary>
        ''' If creating the named font raises ArgumentException, the generic sans-serif family is
        ''' used at the same pixel size.
        ''' </summary>
        Friend Shared Function CreaFont(ByVal nome As String, ByVal em As Single) As Font
            Try
                Return New Font(nome, em, FontStyle.Regular, GraphicsUnit.Pixel)
            Catch ex As ArgumentException
                Return New Font(FontFamily.GenericSansSerif, em, FontStyle.Regular, GraphicsUnit.Pixel)
            End Try
        End Function
        ''' <summary>
        ''' Pone il blocco rispetto al punto di ancoraggio: al dice da che parte del punto sta il testo
        ''' </summary>
        Friend Sub Posiziona(ByVal al As G2d.Allineamento)
            ' Right variants start the block Margine to the right of the anchor with left-aligned
            ' rows. SottoSinistra ends it Margine to the left with right-aligned rows. Every other
            ' value centres it.
            Select Case al
                Case G2d.Allineamento.SopraDestra, G2d.Allineamento.SottoDestra
                    Xl = Margine
                    AllRiga = -1
                Case G2d.Allineamento.SottoSinistra
                    Xl = -Larghezza - Margine
                    AllRiga = 1
                Case Else
                    Xl = -0.5 * Larghezza
                    AllRiga = 0
            End Select
            ' Sopra variants put the block bottom Margine above the anchor, Sotto variants put the
            ' top Margine below it, and the rest centre it vertically. For example, with Larghezza
            ' 4, Altezza 1 and Margine 0.15, SopraDestra spans x 0.15 to 4.15 and y 0.15 to 1.15.
            Select Case al
                Case G2d.Allineamento.SopraCentro, G2d.Allineamento.SopraDestra
                    Yt = Altezza + Margine
                Case G2d.Allineamento.SottoCentro, G2d.Allineamento.SottoDestra, G2d.Allineamento.SottoSinistra
                    Yt = -Margine
                Case Else
                    Yt = 0.5 * Altezza
            End Select
        End Sub
        ''' <summary>
        ''' Pone il blocco dentro la casella locale (x0, y0)-(x1, y1): al dice in che parte della casella
        ''' </summary>
        Friend Sub PosizionaInCasella(ByVal al As G2d.Allineamento, ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double)
            ' Unlike Posiziona, the Destra variants align the block to the box's right edge with
            ' right-aligned rows, and SottoSinistra aligns it to the left edge with left-aligned
            ' rows.
            Select Case al
                Case G2d.Allineamento.SopraDestra, G2d.Allineamento.SottoDestra
                    Xl = x1 - Larghezza
                    AllRiga = 1
                Case G2d.Allineamento.SottoSinistra
                    Xl = x0
                    AllRiga = -1
                Case Else
                    Xl = 0.5 * (x0 + x1 - Larghezza)
                    AllRiga = 0
            End Select
            ' For example, with box 0..10 × 0..4, Larghezza 6 and Altezza 2, a centred block gets
            ' Xl = 2 and Yt = 3, leaving one unit above and below.
            Select Case al
                Case G2d.Allineamento.SopraCentro, G2d.Allineamento.SopraDestra
                    Yt = y1
                Case G2d.Allineamento.SottoCentro, G2d.Allineamento.SottoDestra, G2d.Allineamento.SottoSinistra
                    Yt = y0 + Altezza
                Case Else
                    Yt = 0.5 * (y0 + y1 + Altezza)
            End Select
        End Sub
        ''' <summary>
        ''' Punto del modello dalle coordinate locali
        ''' </summary>
        Friend Function Globale(ByVal xl As Double, ByVal yl As Double) As G2dPunto
            ' Rotates (xl, yl) by Angolo and adds P. With Angolo π/2, local (1, 0) becomes P + (0,
            ' 1).
            Dim c As Double = Math.Cos(Angolo), s As Double = Math.Sin(Angolo)
            Return New G2dPunto(P.x + c * xl - s * yl, P.y + s * xl + c * yl)
        End Function
        ''' <summary>
        ''' Rettangolo dello sfondo (chiuso: il primo punto e' ripetuto)
        ''' </summary>
        Friend Function Rettangolo() As G2dPunto()
            Dim m As Double = Margine
            ' Five points, corners expanded by Margine, starting and ending at the lower-left
            ' local corner. It feeds Contorno and the pixel bounds used for brushes.
            Return New G2dPunto() {Globale(Xl - m, Yt - Altezza - m), Globale(Xl + Larghezza + m, Yt - Altezza - m), _
                                   Globale(Xl + Larghezza + m, Yt + m), Globale(Xl - m, Yt + m), Globale(Xl - m, Yt - Altezza - m)}
        End Function
        ''' <summary>
        ''' Disegna sfondo, bordo e righe; sfondo e bordo possono mancare
        ''' </summary>
        Friend Sub Disegna(ByVal g As Graphics, ByVal v As CadVista, ByVal testo As Brush, ByVal sfondo As Brush, ByVal bordo As Pen)
            Dim em As Single = v.Pixel(AltezzaTesto)
            ' Text below half a pixel or absurdly large is skipped entirely, background and border
            ' included.
            If em < 0.5! OrElse em > 100000.0! Then Exit Sub
            ' The transform is saved and restored in Finally so the translation and rotation never
            ' leak into later entities.
            Dim st As Drawing2D.GraphicsState = g.Save()
            Try
                Dim o As PointF = v.Form(P)
                g.TranslateTransform(o.X, o.Y)
                ' The negative angle in degrees follows from the screen y axis pointing down,
                ' while local y points up.
                g.RotateTransform(CSng(-Angolo * 180.0 / Math.PI))
                Dim s As Double = v.Scala
                Dim m As Double = Margine
                ' Local model lengths are multiplied by v.Scala around the translated origin P,
                ' and y is negated.
                Dim rf As New RectangleF(CSng((Xl - m) * s), CSng(-(Yt + m) * s), CSng((Larghezza + 2 * m) * s), CSng((Altezza + 2 * m) * s))
                If sfondo IsNot Nothing Then g.FillRectangle(sfondo, rf)
                If bordo IsNot Nothing Then g.DrawRectangle(bordo, rf.X, rf.Y, rf.Width, rf.Height)
                Using f As Font = CreaFont(NomeFont, em)
                    ' The background is filled first, the border drawn over it, and the rows drawn
                    ' last on top.
                    For i As Integer = 0 To Righe.Length - 1
                        Dim x As Double = Xl
                        ' The offset aligns the row inside the widest row. For example, with
                        ' Larghezza 5 and a row of width 3, centring adds 1 and right alignment
                        ' adds 2.
                        If AllRiga = 0 Then x += 0.5 * (Larghezza - Larghezze(i))
                        If AllRiga = 1 Then x += Larghezza - Larghezze(i)
                        g.DrawString(Righe(i), f, testo, CSng(x * s), CSng(-(Yt - i * AltezzaRiga) * s), StringFormat.GenericTypographic)
                    Next
                End Using
            Finally
                g.Restore(st)
            End Try
        End Sub
    End Class
#End Region

#Region "Segmento"
    <Serializable()> _
    Friend Class Segmento
        Inherits CadEntita
        Friend P0, P1 As G2dPunto
        Friend IstTr As Integer
        Friend Sub New(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto, ByVal isttr As Integer, ByVal livello As Integer, ByVal c As Color)
            MyBase.New(livello, c)
            Me.P0 = p0 : Me.P1 = p1 : Me.IstTr = isttr
        End Sub
        Friend Overrides Sub Disegna(ByVal g As Graphics, ByVal v As CadVista, ByVal d As CadDisegno)
            Dim st As CadStileTratto = d.Stili.Tratto(IstTr)
            Dim a As PointF = v.Form(P0), b As PointF = v.Form(P1)
            ' The pixel box of the two endpoints is the region handed to a style brush.
            Using pn As Pen = CreaPenna(st.Tratto, st.DimensioniStile, st.UsaRiempimento, st.Riempimento, Colore, Ingombro(New PointF() {a, b}), v, d)
                g.DrawLine(pn, a, b)
            End Using
        End Sub
        Friend Overrides Function Contorno(ByVal d As CadDisegno) As List(Of G2dPunto())
            Return New List(Of G2dPunto()) From {New G2dPunto() {P0, P1}}
        End Function
        Friend Overrides Function PuntiChiave() As G2dPunto()
            ' Key point 2 is the midpoint.
            Return New G2dPunto() {P0, P1, G2d.PuntoMedio(P0, P1, 0.5)}
        End Function
        Friend Overrides Sub Trasforma(ByVal t As G2dTrasf)
            P0 = t.Trasforma(P0) : P1 = t.Trasforma(P1)
        End Sub
        Friend Overrides Sub SpostaPuntoChiave(ByVal i As Integer, ByVal p As G2dPunto)
            If i = 0 Then
                P0 = p
            ElseIf i = 1 Then
                P1 = p
            Else
                ' Only index 2 (the midpoint) reaches the base, so dragging it translates both
                ' ends. For example, moving the midpoint from (1, 0) to (1, 2) raises the whole
                ' segment by 2.
                MyBase.SpostaPuntoChiave(i, p)
            End If
        End Sub
    End Class
#End Region

#Region "Cerchio"
    <Serializable()> _
    Friend Class Cerchio
        Inherits CadEntita
        Friend C As G2dPunto
        ''' <summary>Diametro</summary>
        Friend D As Double
        Friend IstTr, IstRe As Integer
        Friend Sub New(ByVal centro As G2dPunto, ByVal d As Double, ByVal isttr As Integer, ByVal istre As Integer, ByVal livello As Integer, ByVal col As Color)
            MyBase.New(livello, col)
            Me.C = centro : Me.D = d : Me.IstTr = isttr : Me.IstRe = istre
        End Sub
        Friend Overrides Sub Disegna(ByVal g As Graphics, ByVal v As CadVista, ByVal dis As CadDisegno)
            Dim o As PointF = v.Form(C)
            ' D is a diameter, so the pixel radius comes from half of it.
            Dim r As Single = v.Pixel(0.5 * D)
            Dim rf As New RectangleF(o.X - r, o.Y - r, 2 * r, 2 * r)
            Dim sr As CadStileRetino = dis.Stili.Retino(IstRe)
            ' Fill comes before the outline so the outline stays on top. A zero radius skips the
            ' fill.
            If sr.UsaRiempimento AndAlso r > 0 Then
                Using b As Brush = sr.Riempimento.CreaPennello(rf)
                    g.FillEllipse(b, rf)
                End Using
            End If
            Dim st As CadStileTratto = dis.Stili.Tratto(IstTr)
            ' The outline pen takes its fill from the trace style itself, independent of the hatch
            ' style.
            Using pn As Pen = CreaPenna(st.Tratto, st.DimensioniStile, st.UsaRiempimento, st.Riempimento, Colore, rf, v, dis)
                g.DrawEllipse(pn, rf)
            End Using
        End Sub
        Friend Overrides Function Contorno(ByVal dis As CadDisegno) As List(Of G2dPunto())
            ' 36-sided approximation (37 points) used for extent and selection.
            Return New List(Of G2dPunto()) From {PuntiCerchio(C, 0.5 * D, 36)}
        End Function
        Friend Overrides Function PuntiChiave() As G2dPunto()
            ' The centre is the only key point, so the inherited SpostaPuntoChiave moves the whole
            ' circle.
            Return New G2dPunto() {C}
        End Function
        Friend Overrides Sub Trasforma(ByVal t As G2dTrasf)
            C = t.Trasforma(C) : D = t.Trasforma(D)
        End Sub
    End Class
#End Region

#Region "Polilinea e poligono"
    <Serializable()> _
    Friend Class Poli
        Inherits CadEntita
        Friend Punti As G2dPunto()
        Friend Chiusa As Boolean
        Friend IstTr, IstRe As Integer
        Friend Sub New(ByVal punti As G2dPunto(), ByVal chiusa As Boolean, ByVal isttr As Integer, ByVal istre As Integer, ByVal livello As Integer, ByVal c As Color)
            MyBase.New(livello, c)
            Me.Punti = punti : Me.Chiusa = chiusa : Me.IstTr = isttr : Me.IstRe = istre
        End Sub
        Friend Overrides Sub Disegna(ByVal g As Graphics, ByVal v As CadVista, ByVal d As CadDisegno)
            ' With no points nothing is drawn, and InPixel and Ingombro are never reached.
            If Punti.Length = 0 Then Exit Sub
            Dim pf As PointF() = InPixel(Punti, v)
            ' Bounds are taken before the single-point case duplicates the point.
            Dim rf As RectangleF = Ingombro(pf)
            If Punti.Length = 1 Then
                ' A lone point is doubled so DrawLines gets two points.
                ReDim Preserve pf(1)
                pf(1) = pf(0)
            End If
            If Chiusa Then
                Dim sr As CadStileRetino = d.Stili.Retino(IstRe)
                ' Only closed shapes with at least three points are filled; smaller closed shapes
                ' fall through to DrawLines below.
                If sr.UsaRiempimento AndAlso pf.Length >= 3 Then
                    Using b As Brush = sr.Riempimento.CreaPennello(rf)
                        g.FillPolygon(b, pf)
                    End Using
                End If
            End If
            Dim st As CadStileTratto = d.Stili.Tratto(IstTr)
            Using pn As Pen = CreaPenna(st.Tratto, st.DimensioniStile, st.UsaRiempimento, st.Riempimento, Colore, rf, v, d)
                pn.LineJoin = Drawing2D.LineJoin.Round
                If Chiusa AndAlso pf.Length >= 3 Then
                    g.DrawPolygon(pn, pf)
                Else
                    g.DrawLines(pn, pf)
                End If
            End Using
        End Sub
        Friend Overrides Function Contorno(ByVal d As CadDisegno) As List(Of G2dPunto())
            Dim p As G2dPunto() = Punti
            ' For closed shapes a new array repeats the first vertex, so a triangle yields 4
            ' points. Open shapes return the entity's own array.
            If Chiusa AndAlso Punti.Length > 0 Then
                ReDim p(Punti.Length)
                Punti.CopyTo(p, 0)
                p(Punti.Length) = Punti(0)
            End If
            Return New List(Of G2dPunto()) From {p}
        End Function
        Friend Overrides Function PuntiChiave() As G2dPunto()
            ' Returns the entity's own vertex array, not a copy.
            Return Punti
        End Function
        Friend Overrides Sub Trasforma(ByVal t As G2dTrasf)
            For i As Integer = 0 To Punti.Length - 1
                Punti(i) = t.Trasforma(Punti(i))
            Next
        End Sub
        Friend Overrides Sub SpostaPuntoChiave(ByVal i As Integer, ByVal p As G2dPunto)
            ' Each vertex moves on its own, with no translation fallback; an out-of-range index
            ' throws.
            Punti(i) = p
        End Sub
        Friend Overrides Function Clone() As CadEntita
            Dim e As Poli = DirectCast(MyBase.Clone(), Poli)
            ' Copies the vertex array so the clone's Trasforma and SpostaPuntoChiave do not change
            ' the original.
            e.Punti = DirectCast(Punti.Clone(), G2dPunto())
            Return e
        End Function
    End Class
#End Region

#Region "Testo"
    <Serializable()> _
    Friend Class Testo
        Inherits CadEntita
        Friend P As G2dPunto
        Friend Txt As String
        Friend Angolo As Double
        Friend Al As G2d.Allineamento
        Friend IstTe As Integer
        Friend Sub New(ByVal p As G2dPunto, ByVal testo As String, ByVal angolo As Double, ByVal al As G2d.Allineamento, ByVal istte As Integer, ByVal livello As Integer, ByVal c As Color)
            MyBase.New(livello, c)
            Me.P = p : Me.Txt = testo : Me.Angolo = angolo : Me.Al = al : Me.IstTe = istte
        End Sub
        ''' <summary>
        ''' The block is rebuilt from the current style on every Disegna and Contorno call, so style
        ''' edits reach existing texts. CasellaTesto overrides this to place the block in a box.
        ''' </summary>
        Protected Overridable Function CreaBlocco(ByVal d As CadDisegno) As Blocco
            Dim st As CadStileTesto = d.Stili.Testo(IstTe)
            Dim b As New Blocco(P, Angolo, Txt, st.Testo.NomeFont, d.LunghezzaRealeDaStile(st.Testo.Altezza, st.DimensioniStile))
            b.Posiziona(Al)
            Return b
        End Function
        Friend Overrides Sub Disegna(ByVal g As Graphics, ByVal v As CadVista, ByVal d As CadDisegno)
            Dim st As CadStileTesto = d.Stili.Testo(IstTe)
            Dim b As Blocco = CreaBlocco(d)
            ' Pixel bounds of the background rectangle serve as the region for every brush of this
            ' text.
            Dim rf As RectangleF = Ingombro(InPixel(b.Rettangolo(), v))
            Using bt As Brush = CreaPennello(st.UsaRiempimentoTesto, st.RiempimentoTesto, Colore, rf)
                Dim bs As Brush = Nothing
                Dim pb As Pen = Nothing
                Try
                    If st.UsaSfondo Then bs = st.RiempimentoSfondo.CreaPennello(rf)
                    ' The border pen is always built from RiempimentoBordo (usa = True), never
                    ' from Colore.
                    If st.UsaBordo Then pb = CreaPenna(st.TrattoBordo, st.DimensioniStile, True, st.RiempimentoBordo, Colore, rf, v, d)
                    b.Disegna(g, v, bt, bs, pb)
                Finally
                    If bs IsNot Nothing Then bs.Dispose()
                    If pb IsNot Nothing Then pb.Dispose()
                End Try
            End Using
        End Sub
        Friend Overrides Function Contorno(ByVal d As CadDisegno) As List(Of G2dPunto())
            Return New List(Of G2dPunto()) From {CreaBlocco(d).Rettangolo()}
        End Function
        Friend Overrides Function PuntiChiave() As G2dPunto()
            Return New G2dPunto() {P}
        End Function
        Friend Overrides Sub Trasforma(ByVal t As G2dTrasf)
            ' The angle is computed before P moves, because AngoloTrasformato needs the
            ' untransformed anchor.
            Angolo = AngoloTrasformato(t, P, Angolo)
            P = t.Trasforma(P)
        End Sub
    End Class
#End Region

#Region "Casella di testo"
    <Serializable()> _
    Friend Class CasellaTesto
        Inherits Testo
        ''' <summary>
        ''' Box extents from P along the local axes; negative values place the box on the other side
        ''' of P. Trasforma is inherited, so only P and Angolo change, never L and H.
        ''' </summary>
        Friend L, H As Double
        Friend Mr As G2d.MarginiRett
        Friend Sub New(ByVal p As G2dPunto, ByVal l As Double, ByVal h As Double, ByVal testo As String, ByVal angolo As Double, ByVal al As G2d.Allineamento, ByVal mr As G2d.MarginiRett, ByVal istte As Integer, ByVal livello As Integer, ByVal c As Color)
            MyBase.New(p, testo, angolo, al, istte, livello, c)
            Me.L = l : Me.H = h : Me.Mr = mr
        End Sub
        Protected Overrides Function CreaBlocco(ByVal d As CadDisegno) As Blocco
            Dim st As CadStileTesto = d.Stili.Testo(IstTe)
            Dim b As New Blocco(P, Angolo, Txt, st.Testo.NomeFont, d.LunghezzaRealeDaStile(st.Testo.Altezza, st.DimensioniStile))
            ' Larghezza o altezza negative pongono la casella dall'altra parte di p
            Dim x0 As Double = Math.Min(0, L), x1 As Double = Math.Max(0, L)
            Dim y0 As Double = Math.Min(0, H), y1 As Double = Math.Max(0, H)
            ' Margins shrink the box. For example, with L = -4, H = 3 and all margins 0.5, the
            ' block is placed in x -3.5..-0.5 and y 0.5..2.5.
            b.PosizionaInCasella(Al, x0 + Mr.Sinistro, y0 + Mr.Sotto, x1 - Mr.Destro, y1 - Mr.Sopra)
            Return b
        End Function
    End Class
#End Region

#Region "Vettore"
    <Serializable()> _
    Friend Class Vettore
        Inherits CadEntita
        ''' <summary>Punta della freccia</summary>
        Friend P As G2dPunto
        Friend V As G2dVettore
        Friend Al As G2d.Allineamento
        Friend IstVe As Integer
        Friend Sub New(ByVal p As G2dPunto, ByVal v As G2dVettore, ByVal al As G2d.Allineamento, ByVal istve As Integer, ByVal livello As Integer, ByVal c As Color)
            MyBase.New(livello, c)
            Me.P = p : Me.V = v : Me.Al = al : Me.IstVe = istve
        End Sub
        ''' <summary>
        ''' Coda dell'asta, direzione, lunghezza della punta e testo del modulo. L'asta e' lunga
        ''' ScalaAstaDaModulo volte il modulo, entro i limiti dello stile se usati.
        ''' </summary>
        Private Sub Parti(ByVal d As CadDisegno, ByRef coda As G2dPunto, ByRef dir As G2dVettore, ByRef lp As Double, ByRef b As Blocco)
            Dim st As CadStileVettore = d.Stili.Vettore(IstVe)
            Dim ds As Cad.DimensioniStile = st.DimensioniStile
            Dim m As Double = V.Modulo
            ' For example, with ScalaAstaDaModulo 2 and modulus 3, l = 6. A minimum of 8 raises it
            ' to 8, and a maximum of 5 then lowers it to 5, since the maximum is applied last.
            Dim l As Double = m * d.LunghezzaRealeDaStile(st.ScalaAstaDaModulo, ds)
            If st.UsaLunghezzaMinAsta Then l = Math.Max(l, d.LunghezzaRealeDaStile(st.LunghezzaMinAsta, ds))
            If st.UsaLunghezzaMaxAsta Then l = Math.Min(l, d.LunghezzaRealeDaStile(st.LunghezzaMaxAsta, ds))
            ' A zero vector falls back to the x unit vector, so there is still a direction and the
            ' tail coincides with the tip.
            dir = If(m > 0, V * (1.0 / m), G2dVettore.VersoreIx)
            coda = P - dir * l
            ' The head is never longer than the shaft.
            lp = Math.Min(d.LunghezzaRealeDaStile(st.DimensioniPuntaFreccia, ds), l)
            ' The label is the modulus formatted with NumeroDecimali decimals, where a negative
            ' count becomes 0.
            Dim txt As String = m.ToString("N" & Math.Max(0, st.NumeroDecimali).ToString())
            Dim alt As Double = d.LunghezzaRealeDaStile(st.Testo.Altezza, ds)
            Dim dtl As Double = d.LunghezzaRealeDaStile(st.DistanzaTestoLinea, ds)
            If st.AdattaTesto Then
                ' Parallelo all'asta, accanto al suo punto medio, girato in modo da leggersi da sinistra
                Dim a As Double = Math.Atan2(dir.v, dir.u)
                ' Folds the angle so the text is not upside down. Leftward (π) becomes 0, and both
                ' vertical directions end at π/2: up stays π/2, and down, -π/2, gets +π.
                If a > 0.5 * Math.PI + 0.000001 Then a -= Math.PI
                If a <= -0.5 * Math.PI + 0.000001 Then a += Math.PI
                b = New Blocco(G2d.PuntoMedio(coda, P, 0.5), a, txt, st.Testo.NomeFont, alt)
            Else
                ' Without adaptation the label is horizontal and anchored at the tail.
                b = New Blocco(coda, 0.0, txt, st.Testo.NomeFont, alt)
            End If
            b.Margine = dtl
            ' Posiziona runs after Margine is replaced, so the style's text distance is the gap
            ' from the anchor.
            b.Posiziona(Al)
        End Sub
        Friend Overrides Sub Disegna(ByVal g As Graphics, ByVal v As CadVista, ByVal d As CadDisegno)
            Dim st As CadStileVettore = d.Stili.Vettore(IstVe)
            Dim coda As G2dPunto, dir As G2dVettore, lp As Double, b As Blocco = Nothing
            Parti(d, coda, dir, lp, b)
            Dim pt As G2dPunto() = Punta(dir, lp)
            Dim pf As PointF() = InPixel(pt, v)
            ' e is the base of the head, so the shaft stops where the triangle starts.
            Dim a As PointF = v.Form(coda), e As PointF = v.Form(P - dir * lp)
            Dim rf As RectangleF = Ingombro(New PointF() {a, pf(0), pf(1), pf(2)})
            Using pn As Pen = CreaPenna(st.Asta, st.DimensioniStile, st.UsaRiempimentoAsta, st.RiempimentoAsta, Colore, rf, v, d)
                ' The shaft is drawn only when the tail-to-tip distance exceeds the head length.
                ' When the head takes the full length, only the triangle appears.
                If G2d.DistanzaPuntoPunto(coda, P) > lp Then g.DrawLine(pn, a, e)
                Using br As Brush = CreaPennello(st.UsaRiempimentoAsta, st.RiempimentoAsta, Colore, rf)
                    ' The head is filled with the same fill or colour as the shaft.
                    g.FillPolygon(br, pf)
                End Using
            End Using
            ' The label is drawn after the arrow, on top of it, with its own text brush,
            ' background and border options.
            Dim rt As RectangleF = Ingombro(InPixel(b.Rettangolo(), v))
            Using bt As Brush = CreaPennello(st.UsaRiempimentoTesto, st.RiempimentoTesto, Colore, rt)
                Dim bs As Brush = Nothing
                Dim pb As Pen = Nothing
                Try
                    If st.UsaSfondoTesto Then bs = st.RiempimentoSfondoTesto.CreaPennello(rt)
                    If st.UsaBordoTesto Then pb = CreaPenna(st.TrattoBordoTesto, st.DimensioniStile, True, st.RiempimentoBordoTesto, Colore, rt, v, d)
                    b.Disegna(g, v, bt, bs, pb)
                Finally
                    If bs IsNot Nothing Then bs.Dispose()
                    If pb IsNot Nothing Then pb.Dispose()
                End Try
            End Using
        End Sub
        ''' <summary>
        ''' Triangolo della punta: lungo lp, largo 2/3 di lp
        ''' </summary>
        Private Function Punta(ByVal dir As G2dVettore, ByVal lp As Double) As G2dPunto()
            ' n is perpendicular to dir. The base points sit lp/3 on each side, so lp = 3 gives a
            ' base 2 wide.
            Dim n As G2dVettore = dir.Ruotato90a()
            Dim bp As G2dPunto = P - dir * lp
            Return New G2dPunto() {P, bp + n * (lp / 3.0), bp - n * (lp / 3.0)}
        End Function
        Friend Overrides Function Contorno(ByVal d As CadDisegno) As List(Of G2dPunto())
            Dim coda As G2dPunto, dir As G2dVettore, lp As Double, b As Blocco = Nothing
            Parti(d, coda, dir, lp, b)
            Dim pt As G2dPunto() = Punta(dir, lp)
            ' Three outlines: the full shaft from tail to tip, the closed head triangle, and the
            ' label rectangle.
            Return New List(Of G2dPunto()) From {New G2dPunto() {coda, P}, New G2dPunto() {pt(0), pt(1), pt(2), pt(0)}, b.Rettangolo()}
        End Function
        Friend Overrides Function PuntiChiave() As G2dPunto()
            Return New G2dPunto() {P}
        End Function
        Friend Overrides Sub Trasforma(ByVal t As G2dTrasf)
            ' The tip and the tip plus V are transformed and V is taken as their difference, so
            ' rotation and mirroring turn V while translation cancels. A shift by (5, 0) leaves V
            ' unchanged.
            Dim q0 As G2dPunto = t.Trasforma(P)
            Dim q1 As G2dPunto = t.Trasforma(P + V)
            V = q1 - q0
            P = q0
        End Sub
    End Class
#End Region

End Class
