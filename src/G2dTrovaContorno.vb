Option Explicit On
Option Strict On

Imports System.Xml

''' -----------------------------------------------------------------------------------------------
''' <summary>
'''   Oggetto che specializza l'operazione di determinazione del contorno
'''   attorno ad un punto target, indotto da un insieme di primitive grafiche
'''   2d di tipo segmento, polilinea, poligono, arco.
''' </summary>
''' -----------------------------------------------------------------------------------------------
Public NotInheritable Class G2dTrovaContorno
  Implements ICloneable, IXmlConvertibile

  '#Campi

  Private m_is As New List(Of Segmento)
  Private m_pic As G2dPunto = G2dPunto.Zero  ' Punto iniziale di calcolo del contorno
  ''' <summary>
  ''' The same value sets both the length threshold that drops short segments in every Aggiungi and
  ''' every tolerance test during the walk. Changing it after segments were added does not re-filter
  ''' them.
  ''' </summary>
  Private m_prec As Double = 0.00000001      ' Precisione utilizzata per il calcolo
  ''' <summary>
  ''' This is checked before each vertex is inserted. With 10000, a walk that has not closed after
  ''' 10000 vertices returns 2 and Calcola fails.
  ''' </summary>
  Private m_npmax As Integer = 10000         ' Numero massimo di punti del poligono

  ''' <summary>
  ''' The current edge runs from the last contour vertex (m_c_p0) to the far end of the segment
  ''' being followed (m_c_p1). Each step looks for the hit on this edge.
  ''' </summary>
  Private m_c_p0 As G2dPunto = G2dPunto.Zero  ' Segmento corrente usato nell'algoritmo
  Private m_c_p1 As G2dPunto = G2dPunto.Zero  ' di calcolo del contorno (estremi)
  ''' <summary>
  ''' These are indices into m_is, in the order the segments were visited. After success the last
  ''' entry repeats the first.
  ''' </summary>
  Private m_c_isi As New List(Of Integer)   ' Segmenti di intersezione
  Private m_c_pol As New G2dPoligono        ' Poligono calcolato

  '#Proprieta'
  ''' <summary>
  '''   Punto utilizzato come base per il calcolo del contorno
  ''' </summary>
  Public Property PuntoDiCalcolo() As G2dPunto
    Get
      Return m_pic
    End Get
    Set(ByVal value As G2dPunto)
      ' Setting the point does not recompute. PoligonoCalcolato keeps the previous result until
      ' Calcola runs again.
      m_pic = value
    End Set
  End Property
  ''' <summary>
  '''   Precisione utilizzata per il calcolo della determinazione del contorno.
  '''   Tutte le lunghezze sotto tale soglia sono considerate nulle.
  ''' </summary>
  Public Property PrecisioneDiCalcolo() As Double
    Get
      Return m_prec
    End Get
    Set(ByVal value As Double)
      m_prec = value
    End Set
  End Property
  ''' <summary>
  '''   Numero massimo di punti che un poligono deve avere per essere accettato
  '''   come contorno. Se il numero dei punti raggiunge tale valore senza chiudere
  '''   il poligono, la procedura fallisce.
  ''' </summary>
  Public Property NumeroMaxPunti() As Integer
    Get
      Return m_npmax
    End Get
    Set(ByVal value As Integer)
      m_npmax = value
    End Set
  End Property
  ''' <summary>
  '''   Poligono calcolato
  ''' </summary>
  Public ReadOnly Property PoligonoCalcolato() As G2dPoligono
    Get
      ' This returns the stored instance. Calcola assigns a new polygon, so a reference obtained
      ' earlier keeps the old result, while ConvertiDaXml updates the current one in place.
      Return m_c_pol
    End Get
  End Property
  ''' <summary>
  '''   Numero dei segmenti del poligono
  ''' </summary>
  Public ReadOnly Property NumeroSegmentiPoli() As Integer
    Get
      ' After a successful Calcola this is NumVertici of PoligonoCalcolato plus one, because the
      ' first source segment is listed again at the end. After a failed Calcola it is zero.
      Return m_c_isi.Count
    End Get
  End Property
  ''' <summary>
  '''   Informazione relativa allo i-esimo segmento del poligono
  ''' </summary>
  ''' <remarks>
  '''   Si tratta delle informazioni aggiuntive legate ad ogni primitiva
  '''   inserita per il calcolo del segmento.
  ''' </remarks>
  Default Public ReadOnly Property SegmentoPoliInfo(ByVal i As Integer) As String
    Get
      ' The index i counts along the contour. The text returned is the information given to
      ' Aggiungi for that source segment.
      Return Me.m_is(m_c_isi(i)).InfoStringa
    End Get
  End Property
  ''' <summary>
  '''   Punto iniziale dell'i-esimo segmento del poligono
  ''' </summary>
  ''' <remarks>
  '''   Il punto iniziale del contorno corrisponde al punto di
  '''   calcolo assegnato all'oggetto.
  ''' </remarks>
  Public ReadOnly Property SegmentoPoliP0(ByVal i As Integer) As G2dPunto
    Get
      ' These return the endpoints of the whole source segment in the direction it was added. They
      ' are not the stretch of it used by the contour, nor the walking direction. The indices in
      ' m_c_isi point into m_is, so they only match while m_is is unchanged since Calcola.
      Return m_is(m_c_isi(i)).P0
    End Get
  End Property
  ''' <summary>
  '''   Punto finale dell'i-esimo segmento del poligono
  ''' </summary>
  Public ReadOnly Property SegmentoPoliP1(ByVal i As Integer) As G2dPunto
    Get
      Return m_is(m_c_isi(i)).P1
    End Get
  End Property
  ''' <summary>
  '''   Numero dei segmenti assegnati che verranno utilizzati nella
  '''   determinazione del contorno.
  ''' </summary>
  Public ReadOnly Property NumeroSegmentiDati() As Integer
    Get
      Return m_is.Count
    End Get
  End Property
  ''' <summary>
  '''   Punto iniziale dell'i-esimo segmento nel sistema di segmenti dati
  ''' </summary>
  Public ReadOnly Property SegmentoDatiP0(ByVal i As Integer) As G2dPunto
    Get
      Return m_is(i).P0
    End Get
  End Property
  ''' <summary>
  '''   Punto finale dell'i-esimo segmento nel sistema di segmenti dati
  ''' </summary>
  Public ReadOnly Property SegmentoDatiP1(ByVal i As Integer) As G2dPunto
    Get
      Return m_is(i).P1
    End Get
  End Property

  '#Metodi Pubblici
  ''' <summary>
  '''   Aggiunge un segmento all'insieme dei segmenti utilizzati per il
  '''   calcolo del contorno.
  ''' </summary>
  ''' <param name="p0">Punto iniziale</param>
  ''' <param name="p1">Punto finale</param>
  ''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto)
  Me.Aggiungi(p0, p1, String.Empty)
  Return
End Sub
''' <summary>
'''   Aggiunge un segmento all'insieme dei segmenti utilizzati per il
'''   calcolo del contorno.
''' </summary>
''' <param name="p0">Punto iniziale</param>
''' <param name="p1">Punto finale</param>
''' <param name="sinf">Informazione aggiuntiva</param>
''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto, ByVal sinf As String)
  If G2d.DistanzaPuntoPunto2(p0, p1) <= m_prec * m_prec Then Return
  Dim s As New Segmento(p0, p1, sinf)
  m_is.Add(s)
  ' For example, with the default m_prec of 1e-8 the threshold is 1e-16. A segment from (0,0) to
  ' (1e-9,0) gives 1e-18, so it is dropped silently.
  Return
End Sub
''' <summary>
'''   Aggiunge un segmento all'insieme 
'''   dei segmenti utilizzati per il calcolo del contorno.
''' </summary>
''' <param name="s">Segmento da aggiungere</param>
''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal s As G2dSegmento)
  Me.Aggiungi(s, String.Empty)
  Return
End Sub
''' <summary>
'''   Aggiunge un segmento all'insieme 
'''   dei segmenti utilizzati per il calcolo del contorno.
''' </summary>
''' <param name="s">Segmento da aggiungere</param>
''' <param name="sinf">Informazione aggiuntiva</param>
''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal s As G2dSegmento, ByVal sinf As String)
  If G2d.DistanzaPuntoPunto2(s.p0, s.p1) <= m_prec * m_prec Then Return
  Dim seg As New Segmento(s.p0, s.p1, sinf)
  m_is.Add(seg)
  Return
End Sub
''' <summary>
'''   Aggiunge una serie di segmenti all'insieme 
'''   dei segmenti utilizzati per il calcolo del contorno.
''' </summary>
''' <param name="p">Punti dei segmenti da aggiungere</param>
''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal p As IList(Of G2dPunto))
  Me.Aggiungi(p, String.Empty)
  Return
End Sub
''' <summary>
'''   Aggiunge una serie di segmenti all'insieme 
'''   dei segmenti utilizzati per il calcolo del contorno.
''' </summary>
''' <param name="p">Punti dei segmenti da aggiungere</param>
''' <param name="sinf">Informazione aggiuntiva</param>
''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal p As IList(Of G2dPunto), ByVal sinf As String)
  ' With fewer than two points the loop body never runs.
  For i As Integer = 0 To p.Count - 2
    If G2d.DistanzaPuntoPunto2(p(i), p(i + 1)) <= m_prec * m_prec Then Continue For
    Dim s As New Segmento(p(i), p(i + 1), sinf)
    m_is.Add(s)
  Next
  Return
End Sub
''' <summary>
'''   Aggiunge i segmenti di una polilinea all'insieme 
'''   dei segmenti utilizzati per il calcolo del contorno.
''' </summary>
''' <param name="p">Polilinea da aggiungere</param>
''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal p As G2dPolilinea)
  Me.Aggiungi(p, String.Empty)
  Return
End Sub
''' <summary>
'''   Aggiunge i segmenti di una polilinea all'insieme 
'''   dei segmenti utilizzati per il calcolo del contorno.
''' </summary>
''' <param name="p">Polilinea da aggiungere</param>
''' <param name="sinf">Informazione aggiuntiva</param>
''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal p As G2dPolilinea, ByVal sinf As String)
  For i As Integer = 0 To p.NumVertici - 2
    ' The polyline is open, so consecutive vertices give NumVertici - 1 segments at most. No
    ' closing edge is added, and fewer than two vertices add nothing.
    If G2d.DistanzaPuntoPunto2(p.Vertice(i), p.Vertice(i + 1)) <= m_prec * m_prec Then Continue For
    Dim s As New Segmento(p.Vertice(i), p.Vertice(i + 1), sinf)
    m_is.Add(s)
  Next
  Return
End Sub
''' <summary>
'''   Aggiunge i segmenti del poligono all'insieme 
'''   dei segmenti utilizzati per il calcolo del contorno.
''' </summary>
''' <param name="p">Poligono da aggiungere</param>
''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal p As G2dPoligono)
  Me.Aggiungi(p, String.Empty)
  Return
End Sub
''' <summary>
'''   Aggiunge i segmenti del poligono all'insieme 
'''   dei segmenti utilizzati per il calcolo del contorno.
''' </summary>
''' <param name="p">Poligono da aggiungere</param>
''' <param name="sinf">Informazione aggiuntiva</param>
''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal p As G2dPoligono, ByVal sinf As String)
  ' Caso particolare
  If p.NumVertici < 3 Then Return
  ' Caso generale
  For i As Integer = 0 To p.NumVertici - 1
    If G2d.DistanzaPuntoPunto2(p.Vertice(i), p.Vertice(i + 1)) <= m_prec * m_prec Then Continue For
    Dim s As New Segmento(p.Vertice(i), p.Vertice(i + 1), sinf)
    m_is.Add(s)
  Next
  Return
End Sub
''' <summary>
'''   Aggiunge i segmenti con cui approssimare l'arco all'insieme dei
'''   segmenti utilizzati per il calcolo del contorno.
''' </summary>
''' <param name="a">Arco da approssimare</param>
''' <param name="npt">
'''     Numero di punti di discretizzazione dell'arco.
'''     Per poter approssimare l'arco devono essere presenti
'''     almeno due punti pertanto <paramref name="npt"/> deve essere almeno pari a 2.
''' </param>
''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal a As G2dArco, ByVal npt As Integer)
  Me.Aggiungi(a, npt, String.Empty)
  Return
End Sub
''' <summary>
'''   Aggiunge i segmenti con cui approssimare l'arco all'insieme dei
'''   segmenti utilizzati per il calcolo del contorno.
''' </summary>
''' <param name="a">Arco da approssimare</param>
''' <param name="npt">
'''     Numero di punti di discretizzazione dell'arco.
'''     Per poter approssimare l'arco devono essere presenti
'''     almeno due punti pertanto <paramref name="npt"/> deve essere almeno pari a 2.
''' </param>
''' <param name="sinf">Informazione aggiuntiva</param>
''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal a As G2dArco, ByVal npt As Integer, ByVal sinf As String)
  ' For example, npt = 5 gives five points and at most four segments. Values below 2 add nothing
  ' and raise no error.
  If npt < 2 Then Return
  Dim p(0 To npt - 1) As G2dPunto
  G2d.PuntiSuArco(a.Centro, a.PuntoIniziale, a.Angolo(1.0), _
                  p, npt)
  For i As Integer = 0 To p.Length - 2
    If G2d.DistanzaPuntoPunto2(p(i), p(i + 1)) <= m_prec * m_prec Then Continue For
    Dim s As New Segmento(p(i), p(i + 1), sinf)
    m_is.Add(s)
  Next
  Return
End Sub
''' <summary>
'''   Aggiunge i segmenti con cui approssimare l'arco all'insieme dei
'''   segmenti utilizzati per il calcolo del contorno.
''' </summary>
''' <param name="a">Arco da approssimare</param>
''' <param name="prec">Precisione di approssimazione</param>
''' <param name="npmax">Numero massimo di punti</param>
''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal a As G2dArco, ByVal prec As Double, ByVal npmax As Integer)
  Me.Aggiungi(a, prec, npmax, String.Empty)
  Return
End Sub
''' <summary>
'''   Aggiunge i segmenti con cui approssimare l'arco all'insieme dei
'''   segmenti utilizzati per il calcolo del contorno.
''' </summary>
''' <param name="a">Arco da approssimare</param>
''' <param name="prec">Precisione di approssimazione</param>
''' <param name="npmax">Numero massimo di punti</param>
''' <param name="sinf">Informazione aggiuntiva</param>
''' -----------------------------------------------------------------------------------------------
Public Sub Aggiungi(ByVal a As G2dArco, ByVal prec As Double, ByVal npmax As Integer, ByVal sinf As String)
  ' A prec outside 0..1 or an npmax below 2 is ignored silently, and nothing is added.
  If prec < 0.0 OrElse prec > 1.0 Then Return
  If npmax < 2 Then Return
  Dim p() As G2dPunto
  p = G2d.PuntiSuArco(a.Centro, a.PuntoIniziale, a.PuntoFinale, prec, npmax)
  For i As Integer = 0 To p.Length - 2
    If G2d.DistanzaPuntoPunto2(p(i), p(i + 1)) <= m_prec * m_prec Then Continue For
    Dim s As New Segmento(p(i), p(i + 1), sinf)
    m_is.Add(s)
  Next
  Return
End Sub
''' <summary>
'''   Svuota l'insieme dei segmenti assegnati al calcolo del contorno
''' </summary>
''' -----------------------------------------------------------------------------------------------
Public Sub Svuota()
  ' Only the input segments are cleared. The last result, including its indices into m_is, stays
  ' until the next Calcola.
  m_is.Clear()
  Return
End Sub
''' <summary>
'''   Calcola il contorno.
''' </summary>
''' <remarks>
'''   Eventuali informazioni relative ad un calcolo precedente vengono
'''   perse.
''' </remarks>
''' -----------------------------------------------------------------------------------------------
Public Function Calcola() As Boolean
  ' Pulitura memoria
  Me.m_c_p0 = G2dPunto.Zero
  Me.m_c_p1 = G2dPunto.Zero
  Me.m_c_isi.Clear()
  Me.m_c_pol = New G2dPoligono

  ' Caso particolare: Meno di 3 segmenti
  If Me.m_is.Count < 3 Then Return False
  
  ' Punto di partenza:
  '   Definizione del punto iniziale:
  '     Dato dall'utente (m_pic) 
  '   Definizione del primo segmento:
  '     Si considera una semiretta con origine in m_pic e direzione
  '     orientata lungo l'asse delle X positive.
  '     tale semiretta è intersecata con tutti i segmenti e
  '     si individua il punto di intersezione avente ascissa
  '     minima. 
  '   In base a questi due primi punti si definisce il primo 
  '   segmento legante i due punti (segmento corrente).
  Dim isg As Boolean
  Dim isi As Integer
  Dim pi As G2dPunto

  ' The ray starts at m_pic and points along +X. If no segment lies to the right of m_pic, there
  ' is nothing to start from.
  isg = Interseca(m_pic, _
                  New G2dVettore(1.0, 0.0), _
                  pi, isi)
  ' On failure the polygon and index list are emptied, but m_c_p0 and m_c_p1 keep their last
  ' values. Equals and the XML output include them.
  If isg = False Then
    ' Errore: termina.
    Me.m_c_pol.Svuota()
    Me.m_c_isi.Clear()
    Return False
  End If

  ' Punto iniziale del poligono
  Me.m_c_p0 = m_pic
  ' The first current edge runs from the chosen point to the ray hit. The hit itself becomes
  ' vertex 0 in AggiornaIntersezione.
  Me.m_c_p1 = pi

  ' Aggiorna i dati relativi all'intersezione corrente.
  ' La procedura ha tre risultati:
  '   0: Passare all'intersezione successiva.
  '   1: Termina con successo
  '   2: Termina senza successo.
  Dim ir As Integer
  ir = AggiornaIntersezione(pi, isi)
  ' Each round finds the next hit along the current edge, then records it. The loop stops on 1
  ' (closed) or 2 (failed).
  Do Until ir <> 0
    ' Continua a calcolare
    isg = Interseca(pi, isi)
    If isg = False Then
      ' Errore: termina.
      Me.m_c_pol.Svuota()
      Me.m_c_isi.Clear()
      Return False
    End If
    ir = AggiornaIntersezione(pi, isi)
  Loop

  If ir <> 1 Then
    ' Termina senza successo
    Me.m_c_pol.Svuota()
    Me.m_c_isi.Clear()
    Return False
  Else
    Return True
  End If

End Function
''' <summary>
'''   Esporta in formato DXF
''' </summary>
''' <param name="fn">Nome del file</param>
''' -----------------------------------------------------------------------------------------------
Public Sub EsportaDxf(ByVal fn As String)
  Dim dxf As New DXFDati
  Dim y As Dxf.DXFLayer
  y = New Dxf.DXFLayer
  y.Name = "Segmenti"
  y.LineType = "Continuous"
  ' In DXF, a lineweight of -3 means the default lineweight. Colour 7 is the ACI white/black
  ' colour, 1 is red and 5 is blue.
  y.LineWeight = -3
  y.Color = 7
  dxf.AggiungiLayer(y)
  y = New Dxf.DXFLayer
  y.Name = "Punto"
  y.LineType = "Continuous"
  y.LineWeight = -3
  y.Color = 7
  dxf.AggiungiLayer(y)
  y = New Dxf.DXFLayer
  y.Name = "Poligono"
  y.LineType = "Continuous"
  y.LineWeight = -3
  y.Color = 7
  dxf.AggiungiLayer(y)

  Dim s As Segmento
  Dim ln As Dxf.DXFEntLine
  For Each s In Me.m_is
    ln = New Dxf.DXFEntLine
    ln.Color = 7
    ln.LayerName = "Segmenti"
    ln.Point0.X = s.x0
    ln.Point0.Y = s.y0
    ln.Point1.X = s.x1
    ln.Point1.Y = s.y1
    dxf.Entities.AggiungiEntLine(ln)
  Next
  ln = New Dxf.DXFEntLine
  ln.Color = 1
  ln.LayerName = "Punto"
  ' This draws a cross marking m_pic, with a fixed half-size of 50 drawing units whatever the
  ' scale of the scene. For example, for (10,20) it draws (-40,20)-(60,20) and (10,-30)-(10,70).
  ln.Point0.X = m_pic.x - 50.0
  ln.Point0.Y = m_pic.y
  ln.Point1.X = m_pic.x + 50.0
  ln.Point1.Y = m_pic.y
  dxf.Entities.AggiungiEntLine(ln)
  ln = New Dxf.DXFEntLine
  ln.Color = 1
  ln.LayerName = "Punto"
  ln.Point0.X = m_pic.x
  ln.Point0.Y = m_pic.y - 50.0
  ln.Point1.X = m_pic.x
  ln.Point1.Y = m_pic.y + 50.0
  dxf.Entities.AggiungiEntLine(ln)

  ' The closed flag tells a DXF reader to join the last vertex back to the first, so vertex 0 is
  ' not repeated.
  If m_c_pol.NumVertici > 1 Then
    Dim vx(0 To m_c_pol.NumVertici - 1) As Dxf.DXFEntVertex
    For i As Integer = 0 To m_c_pol.NumVertici - 1
      vx(i) = New Dxf.DXFEntVertex
      vx(i).Point.X = m_c_pol.Vertice(i).x
      vx(i).Point.Y = m_c_pol.Vertice(i).y
    Next
    Dim pl As Dxf.DXFEntPolyline
    pl = New Dxf.DXFEntPolyline
    pl.Color = 5
    pl.LayerName = "Poligono"
    pl.Flag = MideVan.Dxf.DXFPolylineFlags.IsClosed
    pl.Vertex = vx
    dxf.Entities.AggiungiEntPolyline(pl)
  End If

  dxf.ScriviFile(fn)
  Return
End Sub

  '#Metodi Privati

  ''' <summary>
  '''   Calcola il primo punto di intersezione
  ''' </summary>
  ''' <param name="pr">Punto iniziale del raggio</param>
  ''' <param name="vr">Vettore direzione</param>
  ''' <param name="pi">Punto di intersezione</param>
  ''' <param name="isi">Indice del segmento intersecato</param>
  ''' <returns>
  '''   TRUE se e' stato individuato un punto di intersezione.
  ''' </returns>
  ''' -----------------------------------------------------------------------------------------------
  Private Function Interseca(ByVal pr As G2dPunto, ByVal vr As G2dVettore, _
                            ByRef pi As G2dPunto, ByRef isi As Integer) As Boolean
    ' Pulitura variabili
    pi = G2dPunto.Zero
    isi = -1
    ' Scansione presenza intersezioni
    Dim ddmin As Double = 0.0
    Dim imin As Integer = 0
    For i As Integer = 0 To m_is.Count - 1
      Dim ipit As Integer ' Indica se un punto di intersezione e'
      ' stato individuato (1: Primo, 2: Primo e secondo.)
      Dim ptmp1 As G2dPunto
      Dim ptmp2 As G2dPunto
      ipit = G2d.IntersecaSegmentoRaggio(m_is(i).P0, m_is(i).P1, _
                                         pr, vr, _
                                         ptmp1, ptmp2)
      If ipit > 0 Then
        ' Valuta il punto di intersezione individuato
        If isi = -1 Then
          ' Primo punto
          pi = ptmp1
          isi = i
          ddmin = G2d.DistanzaPuntoPunto2(pr, ptmp1)
          imin = ipit
        Else
          ' Punto successivo
          Dim dd As Double
          dd = G2d.DistanzaPuntoPunto2(pr, ptmp1)
          If dd < ddmin Then
            pi = ptmp1
            isi = i
            ddmin = dd
            imin = ipit
          End If
        End If
        ' A value of 2 means the ray runs along the segment. The second end of the overlap is also
        ' a candidate.
        If ipit = 2 Then
          ' Elabora secondo punto
          Dim dd As Double
          dd = G2d.DistanzaPuntoPunto2(pr, ptmp2)
          If dd < ddmin Then
            pi = ptmp2
            isi = i
            ddmin = dd
            imin = ipit
          End If
        End If
      End If
    Next
    If isi < 0 Then Return False
    Return True

  End Function
  ''' <summary>
  '''   Calcola il punto di intersezione successivo
  ''' </summary>
  ''' <param name="pi">Punto di intersezione</param>
  ''' <param name="isi">Indice del segmento intersecato</param>
  ''' <returns>
  '''   TRUE se e' stato individuato un punto di intersezione.
  ''' </returns>
  ''' -----------------------------------------------------------------------------------------------
  Private Function Interseca(ByRef pi As G2dPunto, ByRef isi As Integer) As Boolean
    ' Pulitura variabili
    pi = G2dPunto.Zero
    isi = -1
    ' Esamina tutti i segmenti e ne individua il punto di
    ' intersezione minimo
    Dim ddmin As Double = 0.0
    Dim p As G2dPunto
    Dim ik As Integer
    For i As Integer = 0 To m_is.Count - 1
      ' Caso di intersezione che non deve essere considerata
      ' I vertici di intersezione che soddisfano  questi criteri
      ' non sono considerati.
      If m_c_isi.Count > 0 Then
        ik = m_c_isi.LastIndexOf(i)
        If ik >= 0 Then
          ' A segment may have been visited more than once, so LastIndexOf gives its most recent
          ' position.
          If i = m_c_isi(0) AndAlso m_c_isi.Count < 3 Then Continue For
          If i <> m_c_isi(0) AndAlso ik = m_c_isi.Count - 1 Then Continue For
          If ik = m_c_isi.Count - 2 Then Continue For
        End If
      End If
      ' Caso di intersezione da considerare
      Dim ef As Boolean
      Dim dd As Double
      ef = IntersecaSegmento(i, p, dd)

      If ef = True Then
        ' Valuta il punto di intersezione individuato
        If isi = -1 Then
          ' Primo punto
          pi = p
          isi = i
          ddmin = dd
        Else
          ' Punto successivo
          ' Caso 1: Identificazione del migliore
          Dim mgl As Integer
          ' The first valid hit becomes the provisional best, and every later hit is compared
          ' pairwise against it. When SegmentoMigliore returns -1, mgl cannot equal i, so the
          ' current best is kept; the result can then depend on the order of segments in m_is.
          mgl = SegmentoMigliore(pi, isi, p, i)
          If mgl = i Then
            pi = p
            isi = i
            ddmin = dd
          End If
        End If
      End If
    Next
    If isi < 0 Then Return False
    Return True
  End Function
  ''' <summary>
  '''   Determina se il segmento considerato è intersecato dal segmento corrente.
  ''' </summary>
  ''' <param name="iseg">Indice del segmento</param>
  ''' <param name="pi">Punto di intersezione</param>
  ''' <param name="di2">Distanza dall'origine</param>
  ''' <returns>
  '''   TRUE se il segmento è intersecato dal segmento corrente, FALSE negli altri
  '''   casi.
  ''' </returns>
  ''' <remarks>
  '''   Il punto di intersezione calcolato è unico ed è quello che possiede distanza
  '''   minima dal punto M_C_P0.
  ''' </remarks>
  ''' -----------------------------------------------------------------------------------------------
  Private Function IntersecaSegmento(ByVal iseg As Integer, _
                                     ByRef pi As G2dPunto, _
                                     ByRef di2 As Double) As Boolean
    ' Determina il punto di intersezione
    Dim ic As Integer
    Dim p1 As G2dPunto
    Dim p2 As G2dPunto
    ic = G2d.IntersecaSegmenti(m_is(iseg).P0, m_is(iseg).P1, m_c_p0, m_c_p1, p1, p2, _
                               m_prec)
    Select Case ic
      Case 1
        ' Un punto di intersezione
        pi = p1
        ' di2 is the squared distance from m_c_p0 and always accompanies pi.
        di2 = G2d.DistanzaPuntoPunto2(m_c_p0, p1)
        Return True
      Case 2
        ' Caso di infinite intersezioni
        ' Il secondo punto di intersezione deve necessariamente
        ' appartenere ad uno degli estremi del segmento corrente.
        ' Verifica che almeno uno dei due punti calcolati appartenga
        ' allo stesso segmento
        If G2d.PuntoInSegmentoColl(p1, m_is(iseg).P0, m_is(iseg).P1) AndAlso _
           G2d.PuntoInSegmentoColl(p2, m_is(iseg).P0, m_is(iseg).P1) Then
          ' Caso non valido (intersezione tra due segmenti collineari)
          Return False
        End If
        ' Caso di un punto di intersezione
        ' Poiche' in questo caso deve valere:
        '   1) M_c_P0 != p1
        '   2) M_c_P0 != p2
        '   1) appartiene al segmento corrente
        ' seleziona quello che ha distanza minima dall'origine.
        ' Determina il punto di intersezione avente minima distanza dall'origine
        Dim ds1 As Double
        Dim ds2 As Double
        ds1 = G2d.DistanzaPuntoPunto2(m_c_p0, p1)
        ds2 = G2d.DistanzaPuntoPunto2(m_c_p0, p2)
        If ds1 > ds2 Then
          pi = p2
          di2 = ds2
        Else
          pi = p1
          di2 = ds1
        End If
        Return True
      Case Else
        ' Caso di assenza di punti di intersezione.
        ' In questo caso si valuta se i due segmenti sono abbastanza
        ' vicini, a meno della precisione.
        ' I segmenti risultano vicini se vi e' almeno un loro
        ' estremo a distanza inferiore o uguale alla precisione.
        Dim dmin As Double
        dmin = Double.PositiveInfinity
        Dim d0 As Double
        Dim d1 As Double

        Dim p10 As New G2dPunto
        Dim p00 As New G2dPunto
        d0 = Double.PositiveInfinity
        If G2d.ProiettaPuntoSuSegmento(m_c_p0, m_c_p1, m_is(iseg).P0, p10) Then
          d0 = G2d.DistanzaPuntoPunto2(m_is(iseg).P0, p10)
        End If
        d1 = Double.PositiveInfinity
        If G2d.ProiettaPuntoSuSegmento(m_c_p0, m_c_p1, m_is(iseg).P1, p00) Then
          d1 = G2d.DistanzaPuntoPunto2(m_is(iseg).P1, p00)
        End If
        Dim d2 As Double
        d2 = Double.PositiveInfinity
        Dim p20 As New G2dPunto
        If G2d.ProiettaPuntoSuSegmento(m_is(iseg).P0, m_is(iseg).P1, m_c_p1, p20) Then
          d2 = G2d.DistanzaPuntoPunto2(m_c_p1, p20)
        End If

        ' Three near-miss distances are compared. d0 and d1 are the candidate's endpoints
        ' projected onto the current edge, and d2 is the current edge's end m_c_p1 projected onto
        ' the candidate. A distance stays infinite when its projection does not succeed, so if no
        ' projection succeeds there is no hit. The projected point of the smallest one is taken as
        ' the hit.
        dmin = d0
        Dim pm As G2dPunto
        pm = p10
        If dmin > d1 Then
          dmin = d1
          pm = p00
        End If
        If dmin > d2 Then
          dmin = d2
          pm = p20
        End If

        If dmin <= m_prec Then
          ' Intersezione seguente
          pi = pm
          di2 = G2d.DistanzaPuntoPunto2(m_c_p0, pm)
          Return True
        Else
          ' Nessuna intersezione
          Return False
        End If
    End Select

  End Function
  ''' <summary>
  '''   Inserimento del punto e determinazione del segmento successivo
  ''' </summary>
  ''' <param name="pi">Punto di intersezione</param>
  ''' <param name="isi">Indice del segmento intersecato</param>
  ''' <returns>
  '''   0: prosegue, 1: contorno chiuso, 2: calcolo fallito.
  ''' </returns>
  ''' -----------------------------------------------------------------------------------------------
  Private Function AggiornaIntersezione(ByVal pi As G2dPunto, _
                                        ByVal isi As Integer) As Integer
    ' Controllo del numero massimo di punti
    If m_c_pol.NumVertici >= m_npmax Then Return 2
    ' Inserisce le informazioni relative al segmento
    m_c_isi.Add(isi)
    ' Caso di chiusura del poligono
    If m_c_isi.Count > 1 Then
      ' Closure is detected only by returning to the first segment, not by returning to a point.
      ' The closing hit replaces vertex 0, which was the ray hit, so the finished polygon starts
      ' where the walk re-enters the first segment. The closing index has already been added to
      ' m_c_isi, so after success m_c_isi holds one entry more than the polygon has vertices, and
      ' its last entry equals its first.
      If isi = m_c_isi(0) Then
        m_c_pol.Vertice(0) = pi
        Return 1
      End If
    End If
    ' Chiusura non avvenuta
    ' Inserimento del punto
    m_c_pol.Aggiungi(pi)
    ' Definisce il punto finale del nuovo segmento di contorno
    Dim p1n As G2dPunto

    ' The vertex has already been added. If this fails, Calcola empties the polygon, so the
    ' partial vertex is not visible.
    If SegmentoIntersezione(isi, pi, p1n) = False Then
      Return 2
    End If

    ' Aggiorna le variabili utilizzate nel calcolo della 
    ' determinazione del punto di intersezione
    m_c_p0 = pi
    m_c_p1 = p1n
    Return 0

  End Function
  ''' <summary>
  '''   Determina il punto finale del segmento
  ''' </summary>
  ''' <param name="isi">Indice del segmento intersecato</param>
  ''' <param name="pi">Punto di intersezione</param>
  ''' <param name="p1n">Punto finale del nuovo segmento</param>
  Private Function SegmentoIntersezione(ByVal isi As Integer, _
                                        ByVal pi As G2dPunto, _
                                        ByRef p1n As G2dPunto) As Boolean
    ' Determina il punto finale del segmento
    Dim dp0 As Double
    Dim dp1 As Double
    dp0 = G2d.DistanzaPuntoPunto2(pi, m_is(isi).P0)
    dp1 = G2d.DistanzaPuntoPunto2(pi, m_is(isi).P1)
    ' A hit within tolerance of both ends means the segment is too short to give a direction, so
    ' the step fails.
    If dp0 <= m_prec AndAlso dp1 <= m_prec Then Return False
    If dp0 <= m_prec Then
      ' Il punto iniziale coincide con il punto di
      ' intersezione
      p1n = m_is(isi).P1
    ElseIf dp1 <= m_prec Then
      ' Il punto finale coincide con il punto
      ' di intersezione
      p1n = m_is(isi).P0
    Else
      Dim a0 As Double
      Dim a1 As Double

      ' Neither endpoint coincides with pi, so pi lies inside the segment. The walk continues
      ' toward the endpoint on the positive side of AreaTriangolo2 relative to the previous vertex
      ' m_c_p0, provided the other endpoint is not positive. If both are positive, or both are
      ' within tolerance of zero, no direction is chosen and the step fails.
      a0 = G2d.AreaTriangolo2(pi, m_is(isi).P0, m_c_p0)
      a1 = G2d.AreaTriangolo2(pi, m_is(isi).P1, m_c_p0)
      If a0 > m_prec AndAlso a1 <= 0.0 Then
        ' L'estremo iniziale del segmento appartiene al semipiano
        ' della tangente in pi
        p1n = m_is(isi).P0
      ElseIf a1 > m_prec AndAlso a0 <= 0.0 Then
        ' L'estremo finale del segmento appartiene al semipiano
        ' della tangente in pi
        p1n = m_is(isi).P1
      Else
        ' Caso non valido.
        ' L'estremo iniziale o finale del segmento deve necessariamente
        ' appartenere alla tangente in pi (A causa dell'intersezione).
        Return False
      End If
    End If
    Return True
  End Function
  ''' <summary>
  '''   Determina quale segmento è migliore in quanto determina un contorno
  '''   che circoscrive il punto di partenza dell'algoritmo.
  ''' </summary>
  ''' <param name="pi0">Primo punto di intersezione</param>
  ''' <param name="is0">Indice del primo segmento</param>
  ''' <param name="pi1">Secondo punto di intersezione</param>
  ''' <param name="is1">Indice del secondo segmento</param>
  ''' <returns>
  '''   Il numero del segmento migliore o -1 se esso e' incerto.
  ''' </returns>
  ''' -----------------------------------------------------------------------------------------------
  Private Function SegmentoMigliore(ByVal pi0 As G2dPunto, ByVal is0 As Integer, _
                                    ByVal pi1 As G2dPunto, ByVal is1 As Integer) As Integer
    ' Identifica i vertici tangenti
    Dim p10 As G2dPunto
    Dim p11 As G2dPunto
    ' The Boolean results are not checked. If no direction is found, p10 or p11 keep whatever
    ' value they hold.
    SegmentoIntersezione(is0, pi0, p10)
    SegmentoIntersezione(is1, pi1, p11)
    Dim dt0 As Double
    Dim dt1 As Double
    Dim dpip0 As Double
    Dim dpip1 As Double
    dpip0 = G2d.DistanzaPuntoPunto2(m_c_p0, pi0)
    dpip1 = G2d.DistanzaPuntoPunto2(m_c_p0, pi1)

    ' Caso 1: Uno dei due punti coincide con l'origine a meno della
    '         precisione (Non può accadere per tutti e due i punti
    '         contemporaneamente).
    If dpip0 <= m_prec AndAlso dpip1 > m_prec Then Return is1
    If dpip1 <= m_prec AndAlso dpip0 > m_prec Then Return is0

    ' Caso 2: le tangenti sono collineari, e coincidenti a meno della
    '         precisione. Entrambe passano rispetto all'origine.
    Dim at0 As Double
    Dim at1 As Double
    at0 = G2d.AreaTriangolo2(m_c_p0, pi0, p10)
    at1 = G2d.AreaTriangolo2(m_c_p0, pi1, p11)
    dt0 = G2d.DistanzaPuntoPunto2(pi0, p10)
    dt1 = G2d.DistanzaPuntoPunto2(pi1, p11)

    ' Both candidate directions lie on the line through m_c_p0. When both tangent lengths are
    ' below m_prec, the two candidates are the same vertex and the result is -1.
    If Math.Abs(at0) <= m_prec AndAlso _
       Math.Abs(at1) <= m_prec Then
      If dt0 < m_prec AndAlso _
         dt1 < m_prec Then
        Return -1   ' Sono due vertici coincidenti
      ElseIf dt0 < dt1 Then
        Return is1  ' La prima linea passa internamente
      Else
        Return is0  ' La seconda linea passa internamente
      End If
    End If

    ' Caso 3: Le tangenti non sono collineari e risulta:
    '    1) Una semiretta passa internamente, punto rispetto all'origine
    '       consente di identificare
    '    2) Le due semirette passano esternamente rispetto al punto.
    '       Avviene il seguente:
    '         2.1) vicino segue
    ' Caso 3.1: Prima semiretta passa entro e seconda fuori
    If at0 > m_prec AndAlso at1 <= 0.0 Then
      Return is0
    ElseIf at0 >= -m_prec AndAlso at1 < -m_prec Then
      Return is0
    End If
    ' Caso 3.2: Prima semiretta passa fuori e seconda entro
    If at1 > m_prec AndAlso at0 <= 0.0 Then
      Return is1
    ElseIf at1 >= -m_prec AndAlso at0 < -m_prec Then
      Return is1
    End If

    ' Caso 3.3: Le due rette passano entro il punto.
    ' Si considera quale tangente risulta più vicina a meno della precisione.
    Dim p0i As New G2dVettore(m_c_p0, pi0)
    Dim p1i As New G2dVettore(m_c_p0, pi1)
    Dim t0v As New G2dVettore(pi0, p10)
    Dim t1v As New G2dVettore(pi1, p11)
    Dim prj0 As Double
    Dim prj1 As Double
    t0v.Versore()
    t1v.Versore()
    prj0 = p0i * t0v
    prj1 = p1i * t1v
    ' When both candidate segments turn to the positive side, the nearer hit wins. When both
    ' distances are within m_prec of each other, the smaller projection of m_c_p0→pi onto the unit
    ' tangent wins.
    If at0 > 0.0 AndAlso at1 > 0.0 Then
      If Math.Abs(dpip0 - dpip1) > m_prec Then
        ' Un vertice è più vicino dell'altro: Quello devessere scelto.
        If dpip0 < dpip1 Then
          Return is0
        Else
          Return is1
        End If
      Else
        ' I due vertici sono vicini quanto bisogna valutare quale ha tangente più vicina.
        If prj0 < prj1 Then
          Return is0
        Else
          ' Vicini o con t0 < t1
          Return is1
        End If
      End If
    ElseIf at0 < 0.0 AndAlso at1 < 0.0 Then
      ' Alternata rispetto al primo caso.
      If Math.Abs(dpip0 - dpip1) > m_prec Then
        ' Un vertice è più vicino dell'altro: Quello devessere scelto.
        If dpip0 < dpip1 Then
          Return is1
        Else
          Return is0
        End If
      Else
        ' I due vertici sono vicini quanto bisogna valutare quale ha tangente più vicina.
        If prj0 < prj1 Then
          Return is1
        Else
          ' Vicini o con t0 < t1
          Return is0
        End If
      End If
    End If

    ' Caso non valido.
    Return -1
  End Function

  '#Metodi Interfaccia
  ''' <summary>
  '''   Effettua una copia dell'oggetto
  ''' </summary>
  ''' <returns>
  '''   Copia eseguita
  ''' </returns>
  ''' -----------------------------------------------------------------------------------------------
  Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
    Return Me.Clone
  End Function
  ''' <summary>
  '''   Effettua una copia profonda dell'oggetto
  ''' </summary>
  ''' <returns>
  '''   Copia eseguita
  ''' </returns>
  ''' -----------------------------------------------------------------------------------------------
  Public Shadows Function Clone() As G2dTrovaContorno
    ' Every list and the polygon are rebuilt, so later Aggiungi or Calcola calls on either object
    ' do not affect the other.
    Dim tc As New G2dTrovaContorno
    ' Copia della lista dei segmenti
    tc.m_is = New List(Of Segmento)(m_is.Count)
    For Each s As Segmento In Me.m_is
      tc.m_is.Add(s.Clone())
    Next s
    tc.m_pic = Me.m_pic
    tc.m_prec = Me.m_prec
    tc.m_npmax = Me.m_npmax

    tc.m_c_p0 = Me.m_c_p0
    tc.m_c_p1 = Me.m_c_p1
    tc.m_c_isi = New List(Of Integer)(m_c_isi.Count)
    For Each ix As Integer In Me.m_c_isi
      tc.m_c_isi.Add(ix)
    Next ix
    tc.m_c_pol = Me.m_c_pol.Clone

    Return tc
  End Function
  ''' <summary>
  '''   Verifica l'eguaglianza logica con un altro oggetto
  ''' </summary>
  ''' <param name="obj">Oggetto da esaminare</param>
  ''' <returns>
  '''   Vero se i due oggetti sono uguali, falso negli altri casi
  ''' </returns>
  ''' -----------------------------------------------------------------------------------------------
  Public Overrides Function Equals(ByVal obj As Object) As Boolean
    If obj Is Nothing Then Return False
    If TypeOf (obj) IsNot G2dTrovaContorno Then Return False
    Dim tc As G2dTrovaContorno
    tc = DirectCast(obj, G2dTrovaContorno)
    ' Lista segmenti
    If Me.m_is.Count <> tc.m_is.Count Then Return False
    For i As Integer = 0 To Me.m_is.Count - 1
      ' Segments are compared in order. The same set added in a different order compares unequal.
      If Not Object.Equals(m_is(i), tc.m_is(i)) Then Return False
    Next i
    ' Punto di calcolo
    If m_pic <> tc.m_pic Then Return False
    ' Precisione di calcolo
    If m_prec <> tc.m_prec Then Return False
    ' Numero massimo punti
    If m_npmax <> tc.m_npmax Then Return False
    ' Punto iniziale del segmento corrente
    If m_c_p0 <> tc.m_c_p0 Then Return False
    ' Punto finale del segmento corrente
    If m_c_p1 <> tc.m_c_p1 Then Return False
    ' Segmenti che costituiscono il contorno
    If m_c_isi.Count <> tc.m_c_isi.Count Then Return False
    For i As Integer = 0 To m_c_isi.Count - 1
      If m_c_isi(i) <> tc.m_c_isi(i) Then Return False
    Next i
    ' Poligono calcolato
    If Not Object.Equals(m_c_pol, tc.m_c_pol) Then Return False

    Return True
  End Function
  ''' <summary>
  '''   Controllo di eguaglianza ( per compatibilita' con VB6 )
  ''' </summary>
  ''' <param name="a">Primo oggetto</param>
  ''' <param name="b">Secondo oggetto</param>
  ''' <returns>
  '''   Vero se gli oggetti sono uguali 
  ''' </returns>
  ''' -----------------------------------------------------------------------------------------------
  Public Shared Operator =(ByVal a As G2dTrovaContorno, ByVal b As G2dTrovaContorno) As Boolean
    If CObj(a) Is Nothing Then Return CObj(b) Is Nothing
    Return a.Equals(b)
  End Operator
  ''' <summary>
  '''   Controllo di diversita' ( per compatibilita' con VB6 )
  ''' </summary>
  ''' <param name="a">Primo oggetto</param>
  ''' <param name="b">Secondo oggetto</param>
  ''' <returns>
  '''   Vero se gli oggetti sono diversi 
  ''' </returns>
  ''' -----------------------------------------------------------------------------------------------
  Public Shared Operator <>(ByVal a As G2dTrovaContorno, ByVal b As G2dTrovaContorno) As Boolean
    Return Not (a = b)
  End Operator
  ''' <summary>
  '''   Converte in XML
  ''' </summary>
  Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
    wrt.WriteStartElement("G2dTrovaContorno", ns_uri)

    wrt.WriteAttributeString("versione", ns_uri, "1.0")
    ' ConvertiDaXml expects the children in this same order: segments, m_pic, m_c_p0, m_c_p1,
    ' indices, polygon. The versione attribute must be written first.
    wrt.WriteAttributeString("prec", ns_uri, XmlConvert.ToString(Me.m_prec))
    wrt.WriteAttributeString("npmax", ns_uri, XmlConvert.ToString(Me.m_npmax))
    ' SegmentoVariabile, 1 o piu' elementi
    XmlConv.XmlTCollectionSalva(Of Segmento)(wrt, ns_uri, Me.m_is)

    Me.m_pic.ConvertiInXml(wrt, ns_uri)
    Me.m_c_p0.ConvertiInXml(wrt, ns_uri)
    Me.m_c_p1.ConvertiInXml(wrt, ns_uri)
    XmlConv.XmlArrayIntegerSalva(wrt, ns_uri, m_c_isi.ToArray())

    Me.m_c_pol.ConvertiInXml(wrt, ns_uri)

    wrt.WriteEndElement()

  End Sub
  ''' <summary>
  '''   Conversione da XML
  ''' </summary>
  Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
    ' Riconoscimento dell'oggetto xml e della versione
    If rdr.NodeType <> XmlNodeType.Element OrElse _
       rdr.LocalName <> "G2dTrovaContorno" Then
      Throw New ErrXmlConvNomeElementoException("G2dTrovaContorno", rdr.LocalName)
    End If
    ' The version is accepted only as the first attribute, and any other version is rejected.
    If rdr.MoveToFirstAttribute() = False OrElse _
       rdr.LocalName <> "versione" Then
      Throw New ErrXmlConvAttributoMancanteException("G2dTrovaContorno", "versione")
    End If
    Select Case rdr.Value
      Case "1.0"
      Case Else
        Throw New ErrXmlConvVersioneException("G2dTrovaContorno", rdr.Value)
    End Select
    ' Lettura degli attributi
    While rdr.MoveToNextAttribute()
      Select Case rdr.LocalName
        Case "prec"
          Me.m_prec = XmlConvert.ToDouble(rdr.Value)
        Case "npmax"
          Me.m_npmax = XmlConvert.ToInt32(rdr.Value)
      End Select
    End While
    ' Lettura degli elementi
    rdr.MoveToElement()
    Dim iniz As Integer = rdr.Depth
    rdr.Read()
    ' An element with no children returns here with segments and results untouched.
    If rdr.Depth <= iniz Then Exit Sub
    
    ' SegmentoVariabile, 1 o piu' elementi
    Do While rdr.NodeType <> XmlNodeType.Element : rdr.Read() : If rdr.Depth <= iniz Then Exit Sub
    Loop
    ' The segment list is cleared only once a child element has been found.
    Me.m_is.Clear()
    XmlConv.XmlTCollectionLeggi(Of Segmento)(rdr, ns_uri, Me.m_is)

    Do While rdr.NodeType <> XmlNodeType.Element : rdr.Read() : If rdr.Depth <= iniz Then Exit Sub
    Loop
    Me.m_pic.ConvertiDaXml(rdr, ns_uri)
    Do While rdr.NodeType <> XmlNodeType.Element : rdr.Read() : If rdr.Depth <= iniz Then Exit Sub
    Loop
    Me.m_c_p0.ConvertiDaXml(rdr, ns_uri)
    Do While rdr.NodeType <> XmlNodeType.Element : rdr.Read() : If rdr.Depth <= iniz Then Exit Sub
    Loop
    Me.m_c_p1.ConvertiDaXml(rdr, ns_uri)
    Do While rdr.NodeType <> XmlNodeType.Element : rdr.Read() : If rdr.Depth <= iniz Then Exit Sub
    Loop
    ' The stored indices refer to the segment list read just above.
    Me.m_c_isi.Clear()
    Me.m_c_isi.AddRange(XmlConv.XmlArrayIntegerLeggi(rdr, ns_uri))

    Do While rdr.NodeType <> XmlNodeType.Element : rdr.Read() : If rdr.Depth <= iniz Then Exit Sub
    Loop
    Me.m_c_pol.ConvertiDaXml(rdr, ns_uri)

    ' This leaves the reader past the closing tag of this element.
    XmlConv.XmlEsciDaElemento(rdr, iniz)
  End Sub
  ''' <summary>
  '''   Nome dell'elemento XML
  ''' </summary>
  Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
    ' When a prefix is given, the element name is returned with that prefix attached.
    If String.IsNullOrEmpty(ns_prefix) Then Return "G2dTrovaContorno"
    Return ns_prefix & ":" & "G2dTrovaContorno"
  End Function

  '#Tipi nidificati
  ''' <summary>
  '''   Struttura che definisce un segmento
  ''' </summary>
  Private NotInheritable Class Segmento
    Implements ICloneable, IXmlConvertibile

    Private m_p0 As G2dPunto
    Private m_p1 As G2dPunto
    Private m_si As String

    Public Sub New()
      Me.New(G2dPunto.Zero, G2dPunto.Zero)
      Return
    End Sub
    Friend Sub New(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto)
      Me.New(p0, p1, String.Empty)
      Return
    End Sub
    Friend Sub New(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto, ByVal si As String)
      m_p0 = p0
      m_p1 = p1
      m_si = si
      Return
    End Sub


    Friend Property P0() As G2dPunto
      Get
        Return m_p0
      End Get
      Set(ByVal value As G2dPunto)
        m_p0 = value
      End Set
    End Property
    Friend Property P1() As G2dPunto
      Get
        Return m_p1
      End Get
      Set(ByVal value As G2dPunto)
        m_p1 = value
      End Set
    End Property
    Friend ReadOnly Property x0() As Double
      Get
        Return Me.m_p0.x
      End Get
    End Property
    Friend ReadOnly Property y0() As Double
      Get
        Return Me.m_p0.y
      End Get
    End Property
    Friend ReadOnly Property x1() As Double
      Get
        Return Me.m_p1.x
      End Get
    End Property
    Friend ReadOnly Property y1() As Double
      Get
        Return Me.m_p1.y
      End Get
    End Property
    Friend Property InfoStringa() As String
      Get
        Return Me.m_si
      End Get
      Set(ByVal value As String)
        Me.m_si = value
      End Set
    End Property

    Friend Function Lunghezza2() As Double
      Return G2d.DistanzaPuntoPunto2(m_p0, m_p1)
    End Function

    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
      Return Me.Clone()
    End Function
    ''' <summary>
    '''   Clonazione profonda
    ''' </summary>
    Public Shadows Function Clone() As G2dTrovaContorno.Segmento
      Return DirectCast(Me.MemberwiseClone(), G2dTrovaContorno.Segmento)
    End Function
    ''' <summary>
    '''   Verifica l'eguaglianza logica con un altro oggetto
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      If obj Is Nothing Then Return False
      If TypeOf (obj) IsNot G2dTrovaContorno.Segmento Then Return False

      Dim s As G2dTrovaContorno.Segmento
      s = DirectCast(obj, G2dTrovaContorno.Segmento)
      If Me.m_p0.Equals(s.m_p0) = False Then Return False
      If Me.m_p1.Equals(s.m_p1) = False Then Return False
      If Me.m_si <> s.m_si Then Return False

      Return True
    End Function
    ''' <summary>
    '''   Controllo di eguaglianza ( per compatibilita' con VB6 )
    ''' </summary>
    Public Shared Operator =(ByVal a As G2dTrovaContorno.Segmento, ByVal b As G2dTrovaContorno.Segmento) As Boolean
      If CObj(a) Is Nothing Then Return CObj(b) Is Nothing
      Return a.Equals(b)
    End Operator
    ''' <summary>
    '''   Controllo di diversita' ( per compatibilita' con VB6 )
    ''' </summary>
    Public Shared Operator <>(ByVal a As G2dTrovaContorno.Segmento, ByVal b As G2dTrovaContorno.Segmento) As Boolean
      Return Not (a = b)
    End Operator

    ''' <summary>
    '''   Converte in XML
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
      wrt.WriteStartElement("G2dTrovaContorno.Segmento", ns_uri)

      wrt.WriteAttributeString("versione", ns_uri, "1.0")
      ' The info text is stored as an attribute, while the two endpoints follow as child elements
      ' in P0, P1 order.
      wrt.WriteAttributeString("si", ns_uri, m_si)
      m_p0.ConvertiInXml(wrt, ns_uri)
      m_p1.ConvertiInXml(wrt, ns_uri)
      wrt.WriteEndElement()

    End Sub
    ''' <summary>
    '''   Conversione da XML
    ''' </summary>
    Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
      ' Riconoscimento dell'oggetto xml e della versione
      If rdr.NodeType <> XmlNodeType.Element OrElse _
         rdr.LocalName <> "G2dTrovaContorno.Segmento" Then
        Throw New ErrXmlConvNomeElementoException("G2dTrovaContorno.Segmento", rdr.LocalName)
      End If
      If rdr.MoveToFirstAttribute() = False OrElse _
         rdr.LocalName <> "versione" Then
        Throw New ErrXmlConvAttributoMancanteException("G2dTrovaContorno.Segmento", "versione")
      End If
      Select Case rdr.Value
        Case "1.0"
        Case Else
          Throw New ErrXmlConvVersioneException("G2dTrovaContorno.Segmento", rdr.Value)
      End Select
      ' Lettura degli attributi
      While rdr.MoveToNextAttribute()
        Select Case rdr.LocalName
          ' When si is absent, m_si keeps the value set by the constructor.
          Case "si" : Me.m_si = rdr.Value
        End Select
      End While
      ' Lettura degli elementi
      rdr.MoveToElement()
      Dim iniz As Integer = rdr.Depth
      rdr.Read()
      If rdr.Depth <= iniz Then Exit Sub
      ' The body runs once. It reads exactly two points, and Exit Sub covers a truncated element.
      While True
        ' GeometriaElem, 2 elementi
        Do While rdr.NodeType <> XmlNodeType.Element : rdr.Read() : If rdr.Depth <= iniz Then Exit Sub
        Loop
        m_p0.ConvertiDaXml(rdr, ns_uri)
        Do While rdr.NodeType <> XmlNodeType.Element : rdr.Read() : If rdr.Depth <= iniz Then Exit Sub
        Loop
        m_p1.ConvertiDaXml(rdr, ns_uri)

        Exit While
      End While
      XmlConv.XmlEsciDaElemento(rdr, iniz)
    End Sub
    ''' <summary>
    '''   Nome dell'elemento XML
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
      If String.IsNullOrEmpty(ns_prefix) Then Return "G2dTrovaContorno.Segmento"
      Return ns_prefix & ":" & "G2dTrovaContorno.Segmento"
    End Function

  End Class

End Class
