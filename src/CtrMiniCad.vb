''' <summary>
''' Controllo di disegno: contiene un disegno (ICadDisegno) e lo mostra in una vista che si puo'
''' adattare, centrare, ingrandire e traslare. Il disegno e' reso in un'immagine di appoggio;
''' CadFormLinea e CadFormRettangolo disegnano sopra la superficie del controllo segni
''' provvisori, che CadFormRidisegna cancella. Gli eventi ISCad... portano il punto del mouse in
''' unita' del modello e quello agganciato dalla trappola.
''' </summary>
Public Class CtrMiniCad
    Inherits UserControl
    Implements ICadDisegno

#Region "Tipi"
    ''' <summary>
    ''' Dati di un evento del mouse sul disegno
    ''' </summary>
    Public Class ISCadMouseEventArgs
        Inherits EventArgs
        Private m_pr As G2dPunto
        Private m_tpr As G2dPunto
        Private m_tpm As Point
        Public Sub New(ByVal pr As G2dPunto, ByVal tpr As G2dPunto, ByVal tpm As Point)
            m_pr = pr
            m_tpr = tpr
            m_tpm = tpm
        End Sub
        ''' <summary>
        ''' Punto del mouse in unita' del modello
        ''' </summary>
        Public ReadOnly Property PuntoReale As G2dPunto
            Get
                Return m_pr
            End Get
        End Property
        ''' <summary>
        ''' Punto agganciato dalla trappola in unita' del modello (il punto del mouse se nulla lo aggancia)
        ''' </summary>
        Public ReadOnly Property TrappolaPuntoReale As G2dPunto
            Get
                Return m_tpr
            End Get
        End Property
        ''' <summary>
        ''' Punto agganciato dalla trappola in pixel del controllo
        ''' </summary>
        Public ReadOnly Property TrappolaPuntoMouse As Point
            Get
                Return m_tpm
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Punto chiave di un'entita' bloccato per essere spostato
    ''' </summary>
    Private Structure NodoBloccato
        Public Entita As CadEntita
        Public Indice As Integer
    End Structure
#End Region

#Region "Eventi"
    ''' <summary>
    ''' Clic del tasto sinistro sul disegno
    ''' </summary>
    Public Event ISCadMouseClick(ByVal sender As Object, ByVal e As ISCadMouseEventArgs)
    ''' <summary>
    ''' Movimento del mouse sul disegno
    ''' </summary>
    Public Event ISCadMouseMove(ByVal sender As Object, ByVal e As ISCadMouseEventArgs)
    ''' <summary>
    ''' Doppio clic del tasto sinistro sul disegno
    ''' </summary>
    Public Event ISCadDoubleClick(ByVal sender As Object, ByVal e As ISCadMouseEventArgs)
#End Region

#Region "Campi"
    ''' <summary>
    ''' Distanza in pixel entro cui la trappola aggancia un punto
    ''' </summary>
    Private Const TOLLERANZA_TRAPPOLA As Integer = 6
    Private m_dis As New CadDisegno
    Private m_vista As CadVista
    Private m_buffer As Bitmap
    Private m_bufok As Boolean = False
    Private m_sosp As Boolean = False
    Private m_sfondo As Color = Color.White
    Private m_chiave As G2dPunto = G2dPunto.Zero
    Private m_bloccati As New List(Of NodoBloccato)
#End Region

#Region "Costruttori"
    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        BackColor = m_sfondo
        ' Vista iniziale: un pixel per unita', origine nell'angolo in basso a sinistra
        m_vista = New CadVista(1.0, 0.0, ClientSize.Height)
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso m_buffer IsNot Nothing Then
            m_buffer.Dispose()
            m_buffer = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Tabella dei livelli del disegno
    ''' </summary>
    Public ReadOnly Property CadLivelli As CadLivelli
        Get
            Return m_dis.Livelli
        End Get
    End Property
    ''' <summary>
    ''' Con vero le modifiche non sono ridisegnate finche' non si torna a falso
    ''' </summary>
    Public Property CadSospendiDisegno As Boolean
        Get
            Return m_sosp
        End Get
        Set(ByVal value As Boolean)
            m_sosp = value
            If Not m_sosp Then Aggiorna()
        End Set
    End Property
    ''' <summary>
    ''' Colore di sfondo del disegno
    ''' </summary>
    Public Property CadColoreSfondo As Color
        Get
            Return m_sfondo
        End Get
        Set(ByVal value As Color)
            m_sfondo = value
            BackColor = value
            Aggiorna()
        End Set
    End Property
    ''' <summary>
    ''' Punto di riferimento della trappola: si aggancia al punto stesso e alle rette orizzontale
    ''' e verticale che lo attraversano
    ''' </summary>
    Public Property CadTrappolaPuntoChiave As G2dPunto
        Get
            Return m_chiave
        End Get
        Set(ByVal value As G2dPunto)
            m_chiave = value
        End Set
    End Property
#End Region

#Region "Disegno a video"
    ''' <summary>
    ''' Segna il disegno da rendere di nuovo e, se non sospeso, chiede di ridipingere
    ''' </summary>
    Private Sub Aggiorna()
        m_bufok = False
        If Not m_sosp Then Invalidate()
    End Sub
    ''' <summary>
    ''' Rende il disegno, con le entita' selezionate evidenziate, nell'immagine di appoggio
    ''' </summary>
    Private Sub Rendi()
        Dim w As Integer = Math.Max(1, ClientSize.Width)
        Dim h As Integer = Math.Max(1, ClientSize.Height)
        If m_buffer Is Nothing OrElse m_buffer.Width <> w OrElse m_buffer.Height <> h Then
            If m_buffer IsNot Nothing Then m_buffer.Dispose()
            m_buffer = New Bitmap(w, h)
        End If
        Using g As Graphics = Graphics.FromImage(m_buffer)
            g.Clear(m_sfondo)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            m_dis.Disegna(g, m_vista)
            Using pn As New Pen(Color.FromArgb(220, 255, 128, 0), 2.0!)
                pn.DashStyle = Drawing2D.DashStyle.Dash
                For Each e As CadEntita In m_dis.Entita
                    If e.Selezionata Then DisegnaContorno(g, e, pn)
                Next
            End Using
        End Using
        m_bufok = True
    End Sub
    Private Sub DisegnaContorno(ByVal g As Graphics, ByVal e As CadEntita, ByVal pn As Pen)
        For Each l As G2dPunto() In e.Contorno(m_dis)
            If l.Length < 2 Then Continue For
            Dim pf(l.Length - 1) As PointF
            For i As Integer = 0 To l.Length - 1
                pf(i) = m_vista.Form(l(i))
            Next
            g.DrawLines(pn, pf)
        Next
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If Not m_bufok AndAlso Not m_sosp Then Rendi()
        If m_buffer IsNot Nothing Then
            e.Graphics.DrawImageUnscaled(m_buffer, 0, 0)
        Else
            e.Graphics.Clear(m_sfondo)
        End If
        MyBase.OnPaint(e)
    End Sub
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        m_bufok = False
        MyBase.OnResize(e)
    End Sub
    ''' <summary>
    ''' Ridisegna il controllo dal disegno, cancellando i segni provvisori
    ''' </summary>
    Public Sub CadFormRidisegna()
        If Not IsHandleCreated Then Exit Sub
        If Not m_bufok Then Rendi()
        Using g As Graphics = CreateGraphics()
            g.DrawImageUnscaled(m_buffer, 0, 0)
        End Using
    End Sub
    ''' <summary>
    ''' Come CadFormRidisegna(); le opzioni non cambiano il risultato
    ''' </summary>
    Public Sub CadFormRidisegna(ByVal a As Boolean, ByVal b As Boolean)
        CadFormRidisegna()
    End Sub
    ''' <summary>
    ''' Linea provvisoria sulla superficie del controllo (pixel)
    ''' </summary>
    Public Sub CadFormLinea(ByVal p0 As Point, ByVal p1 As Point, ByVal pen As Pen)
        If Not IsHandleCreated Then Exit Sub
        Using g As Graphics = CreateGraphics()
            g.DrawLine(pen, p0, p1)
        End Using
    End Sub
    ''' <summary>
    ''' Rettangolo provvisorio con vertici opposti p0 e p1 (pixel)
    ''' </summary>
    Public Sub CadFormRettangolo(ByVal p0 As Point, ByVal p1 As Point, ByVal pen As Pen)
        CadFormRettangolo(p0, p1, pen, Nothing)
    End Sub
    ''' <summary>
    ''' Rettangolo provvisorio riempito con brush (se non Nothing)
    ''' </summary>
    Public Sub CadFormRettangolo(ByVal p0 As Point, ByVal p1 As Point, ByVal pen As Pen, ByVal brush As Brush)
        If Not IsHandleCreated Then Exit Sub
        Dim r As New Rectangle(Math.Min(p0.X, p1.X), Math.Min(p0.Y, p1.Y), Math.Abs(p1.X - p0.X), Math.Abs(p1.Y - p0.Y))
        Using g As Graphics = CreateGraphics()
            If brush IsNot Nothing Then g.FillRectangle(brush, r)
            g.DrawRectangle(pen, r)
        End Using
    End Sub
    ''' <summary>
    ''' Disegna sulla superficie del controllo copie provvisorie delle entita', trasformate
    ''' </summary>
    Private Sub DisegnaProvvisorie(ByVal copie As List(Of CadEntita))
        If Not IsHandleCreated OrElse copie.Count = 0 Then Exit Sub
        Using g As Graphics = CreateGraphics()
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using pn As New Pen(Color.FromArgb(220, 255, 128, 0), 1.0!)
                pn.DashStyle = Drawing2D.DashStyle.Dash
                For Each e As CadEntita In copie
                    e.Disegna(g, m_vista, m_dis)
                    DisegnaContorno(g, e, pn)
                Next
            End Using
        End Using
    End Sub
#End Region

#Region "Vista"
    ''' <summary>
    ''' Punto in pixel del punto (x, y) del modello
    ''' </summary>
    Public Function CadPuntoFormDaReale(ByVal x As Double, ByVal y As Double) As Point
        Return Point.Round(m_vista.Form(x, y))
    End Function
    ''' <summary>
    ''' Adatta la vista all'intero disegno
    ''' </summary>
    Public Sub CadVistaOttimizza()
        CadVistaOttimizza(0)
    End Sub
    ''' <summary>
    ''' Adatta la vista all'intero disegno lasciando un margine in pixel
    ''' </summary>
    Public Sub CadVistaOttimizza(ByVal margine As Integer)
        Dim r As Rectangle = ClientRectangle
        r.Inflate(-margine, -margine)
        AdattaEstensione(r)
    End Sub
    ''' <summary>
    ''' Adatta l'intero disegno al rettangolo di pixel con vertici opposti (x0, y0) e (x1, y1)
    ''' </summary>
    Public Sub CadVistaOttimizza(ByVal x0 As Integer, ByVal y0 As Integer, ByVal x1 As Integer, ByVal y1 As Integer)
        AdattaEstensione(New Rectangle(Math.Min(x0, x1), Math.Min(y0, y1), Math.Abs(x1 - x0) + 1, Math.Abs(y1 - y0) + 1))
    End Sub
    Private Sub AdattaEstensione(ByVal r As Rectangle)
        Dim x0, y0, x1, y1 As Double
        If m_dis.Estensione(x0, y0, x1, y1) Then
            m_vista = CadVista.Adatta(x0, y0, x1, y1, r)
            Aggiorna()
        End If
    End Sub
    ''' <summary>
    ''' Porta il centro del disegno al centro del controllo, moltiplicando la scala per f
    ''' </summary>
    Public Sub CadVistaCentra(ByVal f As Double)
        Dim x0, y0, x1, y1 As Double
        If Not m_dis.Estensione(x0, y0, x1, y1) Then Exit Sub
        Dim s As Double = m_vista.Scala * If(f > 0, f, 1.0)
        m_vista = VistaCentrata(s, New G2dPunto(0.5 * (x0 + x1), 0.5 * (y0 + y1)))
        Aggiorna()
    End Sub
    ''' <summary>
    ''' Imposta lo zoom: f = 1 e' la scala che adatta l'intero disegno al controllo. Il centro
    ''' della vista non si sposta.
    ''' </summary>
    Public Sub CadVistaScala(ByVal f As Double)
        If f <= 0 Then Exit Sub
        Dim x0, y0, x1, y1 As Double
        Dim s As Double = 1.0
        If m_dis.Estensione(x0, y0, x1, y1) Then s = CadVista.Adatta(x0, y0, x1, y1, ClientRectangle).Scala
        Dim c As G2dPunto = m_vista.Reale(0.5 * ClientSize.Width, 0.5 * ClientSize.Height)
        m_vista = VistaCentrata(s * f, c)
        Aggiorna()
    End Sub
    Private Function VistaCentrata(ByVal s As Double, ByVal c As G2dPunto) As CadVista
        Return New CadVista(s, 0.5 * ClientSize.Width - s * c.x, 0.5 * ClientSize.Height + s * c.y)
    End Function
    ''' <summary>
    ''' Adatta la vista alla finestra del modello (x0, y0)-(x1, y1)
    ''' </summary>
    Public Sub CadVistaFinestra(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double)
        m_vista = CadVista.Adatta(x0, y0, x1, y1, ClientRectangle)
        Aggiorna()
    End Sub
    ''' <summary>
    ''' Trasla la vista di (dx, dy) pixel
    ''' </summary>
    Public Sub CadVistaTrasla(ByVal dx As Integer, ByVal dy As Integer)
        m_vista = New CadVista(m_vista.Scala, m_vista.OrigineX + dx, m_vista.OrigineY + dy)
        Aggiorna()
    End Sub
#End Region

#Region "Trappola ed eventi del mouse"
    ''' <summary>
    ''' Dati dell'evento per il pixel (px, py): il punto piu' vicino fra i punti chiave delle
    ''' entita' e il punto chiave della trappola entro la tolleranza, altrimenti la proiezione
    ''' sulla retta orizzontale o verticale per il punto chiave se e' vicina, altrimenti il punto
    ''' del mouse
    ''' </summary>
    Private Function DatiMouse(ByVal px As Integer, ByVal py As Integer) As ISCadMouseEventArgs
        Dim pr As G2dPunto = m_vista.Reale(px, py)
        Dim tol2 As Double = TOLLERANZA_TRAPPOLA * TOLLERANZA_TRAPPOLA
        Dim dmin As Double = Double.MaxValue
        Dim pt As G2dPunto = pr
        Dim candidati As New List(Of G2dPunto)
        candidati.Add(m_chiave)
        For Each e As CadEntita In m_dis.Entita
            candidati.AddRange(e.PuntiChiave())
        Next
        For Each k As G2dPunto In candidati
            Dim kf As PointF = m_vista.Form(k)
            Dim d2 As Double = (kf.X - px) ^ 2 + (kf.Y - py) ^ 2
            If d2 <= tol2 AndAlso d2 < dmin Then
                dmin = d2
                pt = k
            End If
        Next
        If dmin = Double.MaxValue Then
            Dim cf As PointF = m_vista.Form(m_chiave)
            Dim dy As Double = Math.Abs(cf.Y - py)
            Dim dx As Double = Math.Abs(cf.X - px)
            If dy <= TOLLERANZA_TRAPPOLA AndAlso dy <= dx Then
                pt = New G2dPunto(pr.x, m_chiave.y)
            ElseIf dx <= TOLLERANZA_TRAPPOLA Then
                pt = New G2dPunto(m_chiave.x, pr.y)
            End If
        End If
        Return New ISCadMouseEventArgs(pr, pt, Point.Round(m_vista.Form(pt)))
    End Function
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        RaiseEvent ISCadMouseMove(Me, DatiMouse(e.X, e.Y))
    End Sub
    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        If e.Button = MouseButtons.Left Then RaiseEvent ISCadMouseClick(Me, DatiMouse(e.X, e.Y))
    End Sub
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        If e.Button = MouseButtons.Left Then RaiseEvent ISCadDoubleClick(Me, DatiMouse(e.X, e.Y))
    End Sub
#End Region

#Region "Nodi bloccati"
    ''' <summary>
    ''' Porta in p i punti chiave bloccati
    ''' </summary>
    Public Sub CadNodiBloccatiSposta(ByVal p As G2dPunto)
        If m_bloccati.Count = 0 Then Exit Sub
        For Each n As NodoBloccato In m_bloccati
            n.Entita.SpostaPuntoChiave(n.Indice, p)
        Next
        Aggiorna()
    End Sub
    ''' <summary>
    ''' Mostra in modo provvisorio le entita' dei punti bloccati come sarebbero con i punti in p
    ''' </summary>
    Public Sub CadNodiBloccatiDisegna(ByVal p As G2dPunto)
        Dim copie As New Dictionary(Of CadEntita, CadEntita)
        For Each n As NodoBloccato In m_bloccati
            If Not copie.ContainsKey(n.Entita) Then copie.Add(n.Entita, n.Entita.Clone())
            copie(n.Entita).SpostaPuntoChiave(n.Indice, p)
        Next
        DisegnaProvvisorie(New List(Of CadEntita)(copie.Values))
    End Sub
    ''' <summary>
    ''' Libera i punti bloccati
    ''' </summary>
    Public Sub CadNodiSblocca()
        m_bloccati.Clear()
    End Sub
#End Region

#Region "Selezione"
    Private Sub Seleziona(ByVal trovata As Func(Of CadEntita, Boolean), ByVal ms As Cad.MCSelezione)
        For Each e As CadEntita In m_dis.Entita
            Dim t As Boolean = trovata(e)
            Select Case ms
                Case Cad.MCSelezione.Aggiungi
                    If t Then e.Selezionata = True
                Case Cad.MCSelezione.Togli
                    If t Then e.Selezionata = False
                Case Else
                    e.Selezionata = t
            End Select
        Next
        Aggiorna()
    End Sub
    ''' <summary>
    ''' Seleziona le entita' interamente dentro la finestra del modello (x0, y0)-(x1, y1) o, con
    ''' attraversa vero, anche quelle che ne attraversano il bordo
    ''' </summary>
    Public Sub CadSelCreaRettangolo(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal attraversa As Boolean, ByVal ms As Cad.MCSelezione)
        Dim xa As Double = Math.Min(x0, x1), xb As Double = Math.Max(x0, x1)
        Dim ya As Double = Math.Min(y0, y1), yb As Double = Math.Max(y0, y1)
        Dim dentro As Func(Of G2dPunto, Boolean) = Function(p) p.x >= xa AndAlso p.x <= xb AndAlso p.y >= ya AndAlso p.y <= yb
        Dim lati As G2dPunto() = {New G2dPunto(xa, ya), New G2dPunto(xb, ya), New G2dPunto(xb, yb), New G2dPunto(xa, yb), New G2dPunto(xa, ya)}
        Seleziona(Function(e)
                      Dim cont As List(Of G2dPunto()) = e.Contorno(m_dis)
                      Dim tutti As Boolean = True
                      For Each l As G2dPunto() In cont
                          For Each p As G2dPunto In l
                              If dentro(p) Then
                                  If attraversa Then Return True
                              Else
                                  tutti = False
                              End If
                          Next
                      Next
                      If Not attraversa Then Return tutti
                      For i As Integer = 0 To 3
                          If ToccaSegmento(cont, lati(i), lati(i + 1)) Then Return True
                      Next
                      Return False
                  End Function, ms)
    End Sub
    ''' <summary>
    ''' Seleziona le entita' attraversate dal segmento del modello (x0, y0)-(x1, y1)
    ''' </summary>
    Public Sub CadSelCreaSegmento(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal ms As Cad.MCSelezione)
        Dim a As New G2dPunto(x0, y0), b As New G2dPunto(x1, y1)
        Seleziona(Function(e) ToccaSegmento(e.Contorno(m_dis), a, b), ms)
    End Sub
    ''' <summary>
    ''' Vero se una linea del contorno tocca il segmento a-b
    ''' </summary>
    Private Shared Function ToccaSegmento(ByVal cont As List(Of G2dPunto()), ByVal a As G2dPunto, ByVal b As G2dPunto) As Boolean
        Dim q1, q2 As G2dPunto
        For Each l As G2dPunto() In cont
            For i As Integer = 0 To l.Length - 2
                If G2d.IntersecaSegmenti(l(i), l(i + 1), a, b, q1, q2) <> 0 Then Return True
            Next
        Next
        Return False
    End Function
    ''' <summary>
    ''' Seleziona le entita' del livello il
    ''' </summary>
    Public Sub CadSelCreaLivello(ByVal il As Integer, ByVal ms As Cad.MCSelezione)
        Seleziona(Function(e) e.Livello = il, ms)
    End Sub
    Public Sub CadSelTutti()
        Seleziona(Function(e) True, Cad.MCSelezione.Sostituisci)
    End Sub
    Public Sub CadSelNessuno()
        Seleziona(Function(e) False, Cad.MCSelezione.Sostituisci)
    End Sub
    Public Sub CadSelInverti()
        Seleziona(Function(e) Not e.Selezionata, Cad.MCSelezione.Sostituisci)
    End Sub
    Private Function Selezionate() As List(Of CadEntita)
        Return m_dis.Entita.FindAll(Function(e) e.Selezionata)
    End Function
    ''' <summary>
    ''' Applica la trasformazione alle entita' selezionate
    ''' </summary>
    Public Sub CadSelEleTrasforma(ByVal t As G2dTrasf)
        For Each e As CadEntita In Selezionate()
            e.Trasforma(t)
        Next
        Aggiorna()
    End Sub
    ''' <summary>
    ''' Mostra in modo provvisorio le entita' selezionate trasformate, senza cambiarle
    ''' </summary>
    Public Sub CadSelEleDisegna(ByVal t As G2dTrasf)
        Dim copie As New List(Of CadEntita)
        For Each e As CadEntita In Selezionate()
            Dim c As CadEntita = e.Clone()
            c.Trasforma(t)
            copie.Add(c)
        Next
        DisegnaProvvisorie(copie)
    End Sub
    ''' <summary>
    ''' Aggiunge al disegno copie trasformate delle entita' selezionate; con selcopie vero la
    ''' selezione passa alle copie, altrimenti resta sugli originali
    ''' </summary>
    Public Sub CadSelEleDuplica(ByVal t As G2dTrasf, ByVal selcopie As Boolean)
        For Each e As CadEntita In Selezionate()
            Dim c As CadEntita = e.Clone()
            c.Trasforma(t)
            c.Selezionata = selcopie
            If selcopie Then e.Selezionata = False
            m_dis.Entita.Add(c)
        Next
        Aggiorna()
    End Sub
    ''' <summary>
    ''' Elimina le entita' selezionate
    ''' </summary>
    Public Sub CadSelEleElimina()
        m_dis.Entita.RemoveAll(Function(e) e.Selezionata)
        Aggiorna()
    End Sub
#End Region

#Region "Disegno (ICadDisegno)"
    ''' <summary>
    ''' Elimina entita' e livelli; con stili vero riporta anche gli stili a quelli di base
    ''' </summary>
    Public Sub CadSvuotaTutto(ByVal stili As Boolean)
        m_bloccati.Clear()
        m_dis.SvuotaTutto(stili)
        Aggiorna()
    End Sub
    Public ReadOnly Property Stili As CadStili Implements ICadDisegno.Stili
        Get
            Return m_dis.Stili
        End Get
    End Property
    Public Sub SvuotaLivelloAttivo() Implements ICadDisegno.SvuotaLivelloAttivo
        m_dis.SvuotaLivelloAttivo()
        Aggiorna()
    End Sub
    Public Sub AggiungiSegmento(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto, ByVal s As String, ByVal c As Color) Implements ICadDisegno.AggiungiSegmento
        m_dis.AggiungiSegmento(p0, p1, s, c)
        Aggiorna()
    End Sub
    Public Sub AggiungiCerchio(ByVal centro As G2dPunto, ByVal d As Double, ByVal s As String, ByVal c As Color) Implements ICadDisegno.AggiungiCerchio
        m_dis.AggiungiCerchio(centro, d, s, c)
        Aggiorna()
    End Sub
    Public Sub AggiungiPolilinea(ByVal pl As G2dPolilinea, ByVal s As String, ByVal c As Color) Implements ICadDisegno.AggiungiPolilinea
        m_dis.AggiungiPolilinea(pl, s, c)
        Aggiorna()
    End Sub
    Public Sub AggiungiPoligono(ByVal pg As G2dPoligono, ByVal s As String, ByVal c As Color) Implements ICadDisegno.AggiungiPoligono
        m_dis.AggiungiPoligono(pg, s, c)
        Aggiorna()
    End Sub
    Public Sub AggiungiPoligono(ByVal pg As G2dPoligono, ByVal s As String, ByVal c As Color, ByVal isttr As Integer, ByVal istre As Integer) Implements ICadDisegno.AggiungiPoligono
        m_dis.AggiungiPoligono(pg, s, c, isttr, istre)
        Aggiorna()
    End Sub
    Public Sub AggiungiTesto(ByVal p As G2dPunto, ByVal testo As String, ByVal angolo As Double, ByVal al As G2d.Allineamento, ByVal s As String, ByVal c As Color) Implements ICadDisegno.AggiungiTesto
        m_dis.AggiungiTesto(p, testo, angolo, al, s, c)
        Aggiorna()
    End Sub
    Public Sub AggiungiTesto(ByVal p As G2dPunto, ByVal testo As String, ByVal angolo As Double, ByVal al As G2d.Allineamento, ByVal s As String, ByVal c As Color, ByVal istte As Integer) Implements ICadDisegno.AggiungiTesto
        m_dis.AggiungiTesto(p, testo, angolo, al, s, c, istte)
        Aggiorna()
    End Sub
    Public Sub AggiungiVettore(ByVal p As G2dPunto, ByVal v As G2dVettore, ByVal b As Boolean, ByVal al As G2d.Allineamento, ByVal s As String, ByVal c As Color) Implements ICadDisegno.AggiungiVettore
        m_dis.AggiungiVettore(p, v, b, al, s, c)
        Aggiorna()
    End Sub
    Public Sub AggiungiCasellaTesto(ByVal p As G2dPunto, ByVal larghezza As Double, ByVal altezza As Double, ByVal testo As String, ByVal angolo As Double, ByVal al As G2d.Allineamento, ByVal ad As Cad.MCAdattamento, ByVal mr As G2d.MarginiRett, ByVal s As String, ByVal c As Color, ByVal istte As Integer) Implements ICadDisegno.AggiungiCasellaTesto
        m_dis.AggiungiCasellaTesto(p, larghezza, altezza, testo, angolo, al, ad, mr, s, c, istte)
        Aggiorna()
    End Sub
    Public Function LunghezzaRealeDaStile(ByVal l As Double, ByVal d As Cad.DimensioniStile) As Double Implements ICadDisegno.LunghezzaRealeDaStile
        Return m_dis.LunghezzaRealeDaStile(l, d)
    End Function
#End Region

End Class
