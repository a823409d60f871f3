''' <summary>
''' Disegno in memoria: livelli, entita' e stili. Si disegna in un'immagine con Cad.ImmagineBitmap,
''' o a video con CtrMiniCad.
''' </summary>
<Serializable()> _
Public Class CadDisegno
    Implements ICadDisegno

#Region "Campi"
    ''' <summary>
    ''' Entities refer to styles only by index into this table, so resetting it with
    ''' SvuotaTutto(True) changes how existing index numbers are resolved when drawing.
    ''' </summary>
    Private m_stili As New CadStili
    Private m_livelli As New CadLivelli
    ''' <summary>
    ''' List order is drawing order: Disegna walks it from first to last, so each new entity is
    ''' painted over the earlier ones.
    ''' </summary>
    Private m_ent As New List(Of CadEntita)
#End Region

#Region "Costruttori"
    ''' <summary>
    ''' Disegno vuoto con il solo livello "0" e gli stili di base
    ''' </summary>
    Public Sub New()
    End Sub
#End Region

#Region "Proprieta'"
    Public ReadOnly Property Stili As CadStili Implements ICadDisegno.Stili
        Get
            Return m_stili
        End Get
    End Property
    Friend ReadOnly Property Livelli As CadLivelli
        Get
            Return m_livelli
        End Get
    End Property
    ''' <summary>
    ''' Entita' nell'ordine in cui sono disegnate
    ''' </summary>
    Friend ReadOnly Property Entita As List(Of CadEntita)
        Get
            Return m_ent
        End Get
    End Property
#End Region

#Region "Svuotamento"
    Public Sub SvuotaLivelloAttivo() Implements ICadDisegno.SvuotaLivelloAttivo
        ' Only entities whose Livello equals the active level number are removed. The level table
        ' itself is left as it is.
        Dim la As Integer = m_livelli.Attivo
        m_ent.RemoveAll(Function(e) e.Livello = la)
    End Sub
    ''' <summary>
    ''' Elimina entita' e livelli; con stili vero riporta anche la tabella degli stili a quella di base
    ''' </summary>
    Public Sub SvuotaTutto(ByVal stili As Boolean)
        m_ent.Clear()
        m_livelli.Svuota()
        If stili Then m_stili.Inizializza()
    End Sub
#End Region

#Region "Aggiunta di entita'"
    Public Sub AggiungiSegmento(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto, ByVal s As String, ByVal c As Color) Implements ICadDisegno.AggiungiSegmento
        ' The entity stores the index of the trace style that is active at this moment, so later
        ' changes of the active style do not affect it. The level is stored as the number that
        ' m_livelli.Livello returns for the name s.
        m_ent.Add(New CadEntita.Segmento(p0, p1, m_stili.StileTrattoAttivo.Indice, m_livelli.Livello(s), c))
    End Sub
    Public Sub AggiungiCerchio(ByVal centro As G2dPunto, ByVal d As Double, ByVal s As String, ByVal c As Color) Implements ICadDisegno.AggiungiCerchio
        m_ent.Add(New CadEntita.Cerchio(centro, d, m_stili.StileTrattoAttivo.Indice, m_stili.StileRetinoAttivo.Indice, m_livelli.Livello(s), c))
    End Sub
    Public Sub AggiungiPolilinea(ByVal pl As G2dPolilinea, ByVal s As String, ByVal c As Color) Implements ICadDisegno.AggiungiPolilinea
        ' The vertices are copied into a new array that the entity owns and that Trasforma and
        ' SpostaPuntoChiave edit in place. With zero vertices the array is empty and Poli.Disegna
        ' draws nothing.
        Dim p(pl.NumVertici - 1) As G2dPunto
        For i As Integer = 0 To pl.NumVertici - 1
            p(i) = pl.Vertice(i)
        Next
        ' Chiusa is False, so the hatch index is stored but Poli.Disegna never fills an open
        ' polyline.
        m_ent.Add(New CadEntita.Poli(p, False, m_stili.StileTrattoAttivo.Indice, m_stili.StileRetinoAttivo.Indice, m_livelli.Livello(s), c))
    End Sub
    Public Sub AggiungiPoligono(ByVal pg As G2dPoligono, ByVal s As String, ByVal c As Color) Implements ICadDisegno.AggiungiPoligono
        ' Delegates to the overload below, passing the currently active trace and hatch styles.
        AggiungiPoligono(pg, s, c, m_stili.StileTrattoAttivo.Indice, m_stili.StileRetinoAttivo.Indice)
    End Sub
    Public Sub AggiungiPoligono(ByVal pg As G2dPoligono, ByVal s As String, ByVal c As Color, ByVal isttr As Integer, ByVal istre As Integer) Implements ICadDisegno.AggiungiPoligono
        Dim p(pg.NumVertici - 1) As G2dPunto
        For i As Integer = 0 To pg.NumVertici - 1
            p(i) = pg.Vertice(i)
        Next
        ' Chiusa is True: Poli.Disegna fills the polygon when the hatch style uses a fill and
        ' there are at least three points, and it closes the outline.
        m_ent.Add(New CadEntita.Poli(p, True, isttr, istre, m_livelli.Livello(s), c))
    End Sub
    Public Sub AggiungiTesto(ByVal p As G2dPunto, ByVal testo As String, ByVal angolo As Double, ByVal al As G2d.Allineamento, ByVal s As String, ByVal c As Color) Implements ICadDisegno.AggiungiTesto
        ' Delegates to the overload below, passing the active text style.
        AggiungiTesto(p, testo, angolo, al, s, c, m_stili.StileTestoAttivo.Indice)
    End Sub
    Public Sub AggiungiTesto(ByVal p As G2dPunto, ByVal testo As String, ByVal angolo As Double, ByVal al As G2d.Allineamento, ByVal s As String, ByVal c As Color, ByVal istte As Integer) Implements ICadDisegno.AggiungiTesto
        m_ent.Add(New CadEntita.Testo(p, testo, angolo, al, istte, m_livelli.Livello(s), c))
    End Sub
    ''' <summary>
    ''' Freccia con la punta in p; b non cambia il disegno
    ''' </summary>
    Public Sub AggiungiVettore(ByVal p As G2dPunto, ByVal v As G2dVettore, ByVal b As Boolean, ByVal al As G2d.Allineamento, ByVal s As String, ByVal c As Color) Implements ICadDisegno.AggiungiVettore
        ' p is stored as the arrow tip and v as the vector whose modulus sets the shaft length and
        ' the label in CadEntita.Vettore.Parti.
        m_ent.Add(New CadEntita.Vettore(p, v, al, m_stili.StileVettoreAttivo.Indice, m_livelli.Livello(s), c))
    End Sub
    Public Sub AggiungiCasellaTesto(ByVal p As G2dPunto, ByVal larghezza As Double, ByVal altezza As Double, ByVal testo As String, ByVal angolo As Double, ByVal al As G2d.Allineamento, ByVal ad As Cad.MCAdattamento, ByVal mr As G2d.MarginiRett, ByVal s As String, ByVal c As Color, ByVal istte As Integer) Implements ICadDisegno.AggiungiCasellaTesto
        m_ent.Add(New CadEntita.CasellaTesto(p, larghezza, altezza, testo, angolo, al, mr, istte, m_livelli.Livello(s), c))
    End Sub
    ''' <summary>
    ''' Un'unita' di testo vale un'unita' del modello: la lunghezza non cambia
    ''' </summary>
    Public Function LunghezzaRealeDaStile(ByVal l As Double, ByVal d As Cad.DimensioniStile) As Double Implements ICadDisegno.LunghezzaRealeDaStile
        ' Every style size in CadEntita (thicknesses, dash lengths, text heights, arrow sizes)
        ' goes through here, so all of them are read directly as model units. For example, a
        ' thickness of 0.5 stays 0.5 before CadVista.Pixel turns it into pixels.
        Return l
    End Function
#End Region

#Region "Disegno ed estensione"
    ''' <summary>
    ''' Disegna tutte le entita' nella vista v
    ''' </summary>
    Friend Sub Disegna(ByVal g As Graphics, ByVal v As CadVista)
        For Each e As CadEntita In m_ent
            ' Me is passed so each entity can resolve its style indices and, for texts and
            ' vectors, measure its text block.
            e.Disegna(g, v, Me)
        Next
    End Sub
    ''' <summary>
    ''' Rettangolo che contiene tutte le entita'; Falso se il disegno e' vuoto
    ''' </summary>
    Friend Function Estensione(ByRef x0 As Double, ByRef y0 As Double, ByRef x1 As Double, ByRef y1 As Double) As Boolean
        ' The bounds start inverted so the first point overwrites all four. If no point is seen,
        ' x1 stays below x0.
        x0 = Double.MaxValue : y0 = Double.MaxValue
        x1 = Double.MinValue : y1 = Double.MinValue
        For Each e As CadEntita In m_ent
            ' Contorno depends on Me, because text and vector outlines come from text measured
            ' with the current styles, so the extent follows style changes.
            For Each l As G2dPunto() In e.Contorno(Me)
                For Each p As G2dPunto In l
                    x0 = Math.Min(x0, p.x) : y0 = Math.Min(y0, p.y)
                    x1 = Math.Max(x1, p.x) : y1 = Math.Max(y1, p.y)
                Next
            Next
        Next
        ' An empty drawing returns False. A single point (2, 3) gives x0 = x1 = 2 and returns True
        ' with a zero-size rectangle.
        Return x1 >= x0
    End Function
#End Region

End Class
