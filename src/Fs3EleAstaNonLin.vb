Option Explicit On
Option Strict On
Option Infer Off

Imports System.Xml
Imports System.Xml.Schema

''' <summary>
''' Classe degli elementi trave con deformazione assiale legata allo sforzo normale da 
''' una funzione non lineare.
''' </summary>
<Serializable()> _
Public Class Fs3EleAstaNonLin
  Inherits Fs3EleAstaBase

  ''' <summary>
  ''' Curve of the axial behaviour. The code reads X as axial strain and Y as normal force. With
  ''' Nothing here, NonLineare and Caricato are both False.
  ''' </summary>
  Private m_len As MatFunLineaSpezzata
  ''' <summary>
  ''' Current point on m_len. It is reset whenever a curve is assigned, and only
  ''' NonLineareAggiorna moves it.
  ''' </summary>
  Private m_pen As MatFunLineaSpezzata.Posizione
  ''' <summary>
  ''' Imposed axial strain built up by the iteration. It reaches the structure as the end forces
  ''' in CalcolaForzeNodali.
  ''' </summary>
  Private m_del As Double

  ''' <summary>
  ''' Crea una nuova istanza della classe.
  ''' </summary>
  Public Sub New()
    Me.New(Nothing, 0R, 0R, 0R, 0R)
  End Sub

  ''' <summary>
  ''' Crea una nuova istanza della classe.
  ''' </summary>
  ''' <param name="len">funzione della deformazione assiale rispetto allo sforzo normale.</param>
  ''' <param name="model">Modulo di elasticita' longutidinale.</param>
  ''' <param name="modg">Modulo elastico di taglio.</param>
  ''' <param name="area">Area della sezione trasversale.</param>
  ''' <param name="momjp">Momento polare di inerzia rispetto all'asse longitudinale.</param>
  Public Sub New(len As MatFunLineaSpezzata, model As Double, modg As Double, area As Double, momjp As Double)
    Me.New(len, model, modg, area, momjp, String.Empty)
  End Sub

  ''' <summary>
  ''' Crea una nuova istanza della classe.
  ''' </summary>
  ''' <param name="len">funzione della deformazione assiale rispetto allo sforzo normale.</param>
  ''' <param name="model">Modulo di elasticita' longutidinale.</param>
  ''' <param name="modg">Modulo elastico di taglio.</param>
  ''' <param name="area">Area della sezione trasversale.</param>
  ''' <param name="momjp">Momento polare di inerzia rispetto all'asse longitudinale.</param>
  ''' <param name="n">Nome dell'elemento</param>
  Public Sub New(len As MatFunLineaSpezzata, model As Double, modg As Double, area As Double, momjp As Double, n As String)
    Me.New(len, model, modg, area, momjp, n, Nothing, Nothing)
  End Sub

  ''' <summary>
  ''' Crea una nuova istanza della classe.
  ''' </summary>
  ''' <param name="len">funzione della deformazione assiale rispetto allo sforzo normale.</param>
  ''' <param name="model">Modulo di elasticita' longutidinale.</param>
  ''' <param name="modg">Modulo elastico di taglio.</param>
  ''' <param name="area">Area della sezione trasversale.</param>
  ''' <param name="momjp">Momento polare di inerzia rispetto all'asse longitudinale.</param>
  ''' <param name="n">Nome dell'elemento</param>
  ''' <param name="n0">Primo nodo</param>
  ''' <param name="n1">Secondo nodo</param>
  Public Sub New(len As MatFunLineaSpezzata, model As Double, modg As Double, area As Double, momjp As Double, n As String, n0 As Fs3Nodo, n1 As Fs3Nodo)
    MyBase.New(model, modg, area, momjp, n, n0, n1)
    m_len = len

    ' Se l'area o il modulo elastico sono nulli, per l'inizializzazione
    ' iterativa prendiamo la derivata massima come modulo elastico e
    ' un'area unitaria, in modo da avere la rigidezza assiale E*A massima.
    If m_E * m_A <= 0R AndAlso
       Not m_len Is Nothing Then
      ' Only the second output of CalcolaDySuDxMinMax is used. This overwrites the element's own
      ' m_E and m_A, so the base class then sees A = 1 and E = that slope. If the slope is not
      ' positive, E*A stays nonpositive and both the nonlinear update and the end forces are
      ' skipped.
      Dim am As Double, bm As Double
      m_len.CalcolaDySuDxMinMax(bm, am)
      m_A = 1R
      m_E = am
    End If

    ' The iteration starts from zero imposed strain, at the curve point where X = 0.
    m_del = 0R
    RigeneraPosizioneEpsNor()
  End Sub

  ''' <summary>
  ''' Crea una nuova istanza della classe.
  ''' </summary>
  ''' <param name="t">Elemento d'origine.</param>
  Public Sub New(t As Fs3EleAstaNonLin)
    MyBase.New(t)
    m_len = Nothing
    m_pen = Nothing
    ' Curve and position are taken through Clone rather than by reference assignment. Any that
    ' are absent stay Nothing.
    If Not t.m_len Is Nothing Then
      m_len = t.m_len.Clone()
    End If
    If Not t.m_pen Is Nothing Then
      m_pen = t.m_pen.Clone()
    End If
    m_del = t.m_del
  End Sub

  ''' <summary>
  ''' Ritorna o imposta la funzione della deformazione assiale in funzione 
  ''' dello sforzo normale equivalente.
  ''' </summary>
  ''' <returns>
  ''' Funzione della deformazione assiale in funzione dello sforzo normale.
  ''' </returns>
  Public Property LeggeEpsNor() As MatFunLineaSpezzata
    Get
      Return m_len
    End Get
    Set(value As MatFunLineaSpezzata)
      ' Clearing the curve also clears the position, so the element stops being nonlinear and
      ' loaded.
      If value Is Nothing Then
        m_len = Nothing
        m_pen = Nothing
      Else
        ' A new curve moves the position back to X = 0 but leaves m_del unchanged. Unlike the
        ' constructor, it does not replace a nonpositive E*A.
        m_len = value
        RigeneraPosizioneEpsNor()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Ritorna la deformazione assiale di prestressaggio.
  ''' </summary>
  Public ReadOnly Property EpsImpressa() As Double
    Get
      Return m_del
    End Get
  End Property

  ''' <summary>
  ''' Ritorna la posizione attuale della funzione deformazione assiale - sforzo normale
  ''' atteso. L'ascissa e' il sforzo normale, l'ordinata la deformazione assiale.
  ''' </summary>
  ''' <returns>
  ''' Punto della funzione deformazione - sforzo assiale. Zero se non definito.
  ''' </returns>
  Public Function PosizioneEpsNor() As G2dPunto
    If NumeroNodi <> 2 OrElse
       Me(0) Is Nothing OrElse
       Me(1) Is Nothing Then
      Return G2dPunto.Zero
    End If

    Dim du0x As Double, du0y As Double, r0z As Double
    Dim du1x As Double, du1y As Double, r1z As Double
    Dim uxm As Double, uym As Double, rzm As Double
    Dim duxm As Double, duym As Double, drzm As Double
    ' Se non e' definita la posizione attuale
    ' calcola la deformazione totale in base
    ' alla propria area e rigidezza
    Dim fs1 As Double
    Dim l As Double
    ' Without a position, the point comes from the current displacements with the linear
    ' stiffness: X is the force divided by E*A, Y is the force. For example, a force of 50 with
    ' E*A = 10000 gives X = 0.005.
    If m_pen Is Nothing Then
      l = Lunghezza()
      If l <= 0R Then : Return G2dPunto.Zero : End If

      SpostamentiLocali(du0x, du0y, r0z, du1x, du1y, r1z,
                        uxm, uym, rzm, duxm, duym, drzm)
      fs1 = Sdc.SforzoNormaleTrave(l, m_A, m_E, du0x, uxm, 0R, 0R, 0.5 * l)
      If m_A * m_E > 0R Then : Return New G2dPunto(fs1 / (m_A * m_E), fs1) : End If
      Return G2dPunto.Zero
    End If

    ' An existing position is returned only while E*A is positive.
    If m_A * m_E > 0R Then
      Return New G2dPunto(m_pen.X, m_pen.Y)
    End If
    Return G2dPunto.Zero
  End Function

  ''' <summary>
  ''' Aggiorna la posizione attuale della funzione deformazione e sforzo normale atteso.
  ''' Assume che la deformazione impressa sia nulla.
  ''' </summary>
  Private Sub RigeneraPosizioneEpsNor()
    RigeneraPosizioneEpsNor(0R)
  End Sub

  Private Sub RigeneraPosizioneEpsNor(eps As Double)
    ' Cleared first so that a missing curve never leaves a stale position behind.
    m_pen = Nothing
    If Not m_len Is Nothing Then
      m_pen = m_len.PosizioneDaX(eps)
    End If
  End Sub

  ''' <summary>
  ''' Ritorna lo spostamento dell'asta.
  ''' </summary>
  ''' <param name="x">Coordinata adimensionale [0..1] dell'asta.</param>
  ''' <returns>Spostamento (spostamenti, rotazioni) relativo al sistema
  ''' di riferimento locale.</returns>
  Public Overrides Function Spostamento(x As Double) As G3dVettore
    If NumeroNodi <> 2 OrElse
       Me(0) Is Nothing OrElse
       Me(1) Is Nothing Then
      Return G3dVettore.Zero
    End If

    Dim du0x As Double, du0y As Double, r0z As Double
    Dim du1x As Double, du1y As Double, r1z As Double
    Dim uxm As Double, uym As Double, rzm As Double
    Dim duxm As Double, duym As Double, drzm As Double
    Me.SpostamentiLocali(du0x, du0y, r0z, du1x, du1y, r1z,
                         uxm, uym, rzm, duxm, duym, drzm)

    Dim l As Double = Lunghezza()
    ' A zero-length bar returns the displacement of node 0 unchanged.
    If l <= 0R Then
      Return New G3dVettore(du0x, du0y, r0z)
    End If

    Dim ux As Double = Sdc.DeformazioneAssialeTrave(l, m_A, m_E, du0x, uxm, 0R, 0R, m_del, m_del, x)
    ' Transverse displacement and rotation vary linearly from the node 0 values towards the
    ' middle values. With du0y = 0, uym = 2 and x equal to half of l, uy is 1.
    Dim uy As Double = du0y + x * (uym - du0y) / l
    Dim rz As Double = r0z + x * (rzm - r0z) / l
    Return New G3dVettore(ux, uy, rz)
  End Function

  ''' <summary>
  ''' Ritorna la sollecitazione nella posizione dell'asta.
  ''' Le sollecitazioni sono calcolate in base al sistema di riferimento 
  ''' locale dell'asta.
  ''' </summary>
  ''' <param name="x">Coordinata adimensionale [0..1] dell'asta.</param>
  ''' <returns>Sforzo normale relativo al sistema di riferimento locale.</returns>
  Public Overrides Function Sollecitazione(x As Double) As Double
    If NumeroNodi <> 2 OrElse
       Me(0) Is Nothing OrElse
       Me(1) Is Nothing Then
      Return 0R
    End If

    Dim du0x As Double, du0y As Double, r0z As Double
    Dim du1x As Double, du1y As Double, r1z As Double
    Dim uxm As Double, uym As Double, rzm As Double
    Dim duxm As Double, duym As Double, drzm As Double
    Me.SpostamentiLocali(du0x, du0y, r0z, du1x, du1y, r1z,
                         uxm, uym, rzm, duxm, duym, drzm)

    Dim l As Double = Lunghezza()
    If l <= 0R Then : Return 0R : End If

    ' The imposed strain is passed for both ends, so the force includes the correction from the
    ' nonlinear iteration.
    Dim nx As Double = Sdc.SforzoNormaleTrave(l, m_A, m_E, du0x, uxm, 0R, 0R, m_del, m_del, x)
    Return nx
  End Function

  Protected Friend Overrides ReadOnly Property Caricato() As Boolean
    Get
      ' Loaded exactly when a curve exists, because the imposed strain is then turned into end
      ' forces.
      If m_len Is Nothing Then : Return False : End If
      Return True
    End Get
  End Property

  ''' <summary>
  ''' assegna le forze nodali dovute al carico della trave.
  ''' </summary>
  ''' <param name="v">Vettore da riempire.</param>
  Protected Friend Overrides Sub CalcolaForzeNodali(v As MatVettore)
    v(0) = 0R : v(1) = 0R : v(2) = 0R
    v(3) = 0R : v(4) = 0R : v(5) = 0R
    v(6) = 0R : v(7) = 0R : v(8) = 0R : v(9) = 0R : v(10) = 0R : v(11) = 0R
    If Not m_len Is Nothing AndAlso
       m_E * m_A > 0R Then
      ' Equal and opposite forces of magnitude m_del*E*A act along the bar axis. For example,
      ' m_del = 0.001 with E*A = 200000 gives 200 at each end.
      Dim fx0 As Double = -m_del * m_E * m_A
      Dim fx1 As Double = m_del * m_E * m_A
      Dim dx0 As G3dVettore = Me.VersoreAsseX()
      v(0) += dx0.u * fx0
      v(1) += dx0.v * fx0
      v(2) += dx0.w * fx0
      v(6) += dx0.u * fx1
      v(7) += dx0.v * fx1
      v(8) += dx0.w * fx1
    End If
  End Sub

  Protected Friend Overrides ReadOnly Property NonLineare() As Boolean
    Get
      If Not m_len Is Nothing Then : Return True : End If
      Return False
    End Get
  End Property
  Protected Friend Overrides Sub NonLineareAvvia()
    ' Each analysis restarts from zero imposed strain and the curve point at X = 0, discarding
    ' the previous run.
    MyBase.NonLineareAvvia()
    m_del = 0R
    RigeneraPosizioneEpsNor()
  End Sub
  Protected Friend Overrides Sub NonLineareAggiorna()
    MyBase.NonLineareAggiorna()
    If NumeroNodi <> 2 Then : Exit Sub : End If
    If Me(0) Is Nothing Then : Exit Sub : End If
    If Me(1) Is Nothing Then : Exit Sub : End If
    Dim dx As Double = Lunghezza()
    If dx <= 0R Then : Exit Sub : End If
    If Not m_len Is Nothing AndAlso
       m_E * m_A > 0R Then
      Dim du0x As Double, du0y As Double, r0z As Double
      Dim du1x As Double, du1y As Double, r1z As Double
      Dim uxm As Double, uym As Double, rzm As Double
      Dim duxm As Double, duym As Double, drzm As Double
      SpostamentiLocali(du0x, du0y, r0z, du1x, du1y, r1z,
                        uxm, uym, rzm, duxm, duym, drzm)

      ' One fixed-point step. Take the force fs1 from the current displacements with the current
      ' imposed strain. Add its elastic strain to m_del to get the total strain, move the curve
      ' point to that strain and read the curve force fs0 there. The gap (fs1 - fs0)/(E*A) is
      ' then added to m_del. Example: E*A = 1000, m_del = 0 and fs1 = 10 give a total strain of
      ' 0.01; if the curve gives 8 there, m_del becomes 0.002.
      Dim fs1 As Double = Sdc.SforzoNormaleTrave(dx, m_A, m_E, du0x, uxm, 0R, 0R, m_del, m_del, 0.5 * dx)
      Dim eps1 As Double = fs1 / (m_A * m_E)
      Dim eps As Double = m_del + eps1
      ' The move is an increment from the current X. It needs m_pen to be set, which happens
      ' whenever a curve is assigned or the analysis starts.
      m_len.AggiornaPosizioneDaX(m_pen, eps - m_pen.X)
      Dim fs0 As Double = m_pen.Y
      Dim deps As Double = (fs1 - fs0) / (m_A * m_E)
      m_del += deps
    End If
  End Sub
  ''' <summary>
  ''' Returns 0 for incomplete nodes, zero length, no curve or nonpositive E*A, so such elements
  ''' report no error.
  ''' </summary>
  Protected Friend Overrides Function NonLineareErrore() As Double
    If NumeroNodi <> 2 Then : Return 0R : End If
    If Me(0) Is Nothing Then : Return 0R : End If
    If Me(1) Is Nothing Then : Return 0R : End If
    Dim dx As Double = Lunghezza()
    If dx <= 0R Then : Return 0R : End If

    Dim e As Double = 0R
    If Not m_len Is Nothing AndAlso
       m_E * m_A > 0R Then
      Dim du0x As Double, du0y As Double, r0z As Double
      Dim du1x As Double, du1y As Double, r1z As Double
      Dim uxm As Double, uym As Double, rzm As Double
      Dim duxm As Double, duym As Double, drzm As Double
      SpostamentiLocali(du0x, du0y, r0z, du1x, du1y, r1z,
                        uxm, uym, rzm, duxm, duym, drzm)

      Dim fs1 As Double = Sdc.SforzoNormaleTrave(dx, m_A, m_E, du0x, uxm, 0R, 0R, m_del, m_del, 0.5 * dx)
      Dim fs0 As Double = m_pen.Y
      ' Relative force mismatch: fs1 = 10 and fs0 = 9.5 give 0.05. When fs1 = 0, the mismatch is
      ' divided by E*A instead and comes out as a strain.
      If fs1 <> 0R Then
        e = Math.Max(e, Math.Abs((fs0 - fs1) / fs1))
      Else
        e = Math.Max(e, Math.Abs((fs1 - fs0) / (m_E * m_A)))
      End If
    End If
    Return e
  End Function

  ''' <summary>
  ''' Controlla i dati inseriti nell'elemento.
  ''' </summary>
  ''' <param name="aee">Analizzatore errore.</param>
  ''' <returns>Numero di errori riscontrati.</returns>
  Public Overrides Function Controlla(aee As IErrAscoltatoreEsteso) As Integer
    ' The count is taken before the base check, so the result includes node errors found by
    ' MyBase but not errors already held by aee.
    Dim ne As Integer = aee.NumeroErrori
    MyBase.Controlla(aee)

    ' La funzione non lineare deve avere un dominio in x non nullo.
    If Not m_len Is Nothing Then
      ' Only the first and last abscissas are compared, and at least two points are required.
      If m_len.Numero <= 1 OrElse
         m_len.PuntoX(m_len.Numero - 1) - m_len.PuntoX(0) <= 0R Then
        aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""AstaNonLineare"": deformazione assiale - sforzo normale, curva non definita o con dominio nullo.", Me.Id, Me.Nome),
                   Err.LivelloErrore.Errore)
      End If
    End If

    Return aee.NumeroErrori - ne
  End Function

  Public Overrides Function Clone() As Fs3Elemento
    Return New Fs3EleAstaNonLin(Me)
  End Function

  Public Overrides Function Equals(obj As Object) As Boolean
    If Not MyBase.Equals(obj) Then : Return False : End If
    If obj Is Nothing Then : Return False : End If
    If Not TypeOf (obj) Is Fs3EleAstaNonLin Then : Return False : End If
    Dim op As Fs3EleAstaNonLin = DirectCast(obj, Fs3EleAstaNonLin)
    ' Besides the base fields, the curve, the current position and the imposed strain must all
    ' match. The same element at two iteration states is therefore not equal.
    If Not Object.Equals(m_len, op.m_len) Then : Return False : End If
    If Not Object.Equals(m_pen, op.m_pen) Then : Return False : End If
    If m_del <> op.m_del Then : Return False : End If
    Return True
  End Function

  Public Overloads Shared Operator =(a As Fs3EleAstaNonLin, b As Fs3EleAstaNonLin) As Boolean
    ' A Nothing left operand equals only a Nothing right operand.
    If a Is Nothing Then : Return b Is Nothing : End If
    Return a.Equals(b)
  End Operator
  Public Overloads Shared Operator <>(a As Fs3EleAstaNonLin, b As Fs3EleAstaNonLin) As Boolean
    Return Not (a = b)
  End Operator

  Public Overrides Sub ConvertiInXml(wrt As XmlWriter, ns_uri As String)
    wrt.WriteStartElement("Fs3EleAstaNonLin", ns_uri)
    ' ConvertiDaXml reads these attributes by position, so the order must stay versione, tipo,
    ' del, lennull, pennull.
    wrt.WriteAttributeString("versione", ns_uri, "1.0")
    ' The reader only checks that tipo is present; its value is not used.
    wrt.WriteAttributeString("tipo", ns_uri, Me.GetType().FullName)
    wrt.WriteAttributeString("del", ns_uri, XmlConvert.ToString(m_del))
    wrt.WriteAttributeString("lennull", ns_uri, XmlConvert.ToString(m_len Is Nothing))
    wrt.WriteAttributeString("pennull", ns_uri, XmlConvert.ToString(m_pen Is Nothing))
    ' Children follow in a fixed order: base element, then curve, then position. Each of the
    ' last two is written only when its flag is False.
    MyBase.ConvertiInXml(wrt, ns_uri)
    If Not m_len Is Nothing Then
      m_len.ConvertiInXml(wrt, ns_uri)
    End If
    If Not m_pen Is Nothing Then
      m_pen.ConvertiInXml(wrt, ns_uri)
    End If
    wrt.WriteEndElement()
  End Sub

  Public Overrides Sub ConvertiDaXml(rdr As XmlReader, ns_uri As String)
    If rdr.NodeType <> XmlNodeType.Element OrElse
       rdr.LocalName <> "Fs3EleAstaNonLin" Then
      Throw New ErrXmlConvNomeElementoException("Fs3EleAstaNonLin", rdr.LocalName)
    End If

    ' Legge gli attributi
    If Not rdr.MoveToFirstAttribute OrElse
       rdr.LocalName <> "versione" Then
      Throw New ErrXmlConvAttributoMancanteException("Fs3EleAstaNonLin", "versione")
    ElseIf rdr.Value <> "1.0" Then
      Throw New ErrXmlConvVersioneException("Fs3EleAstaNonLin", rdr.Value)
    End If
    If Not rdr.MoveToNextAttribute OrElse
       rdr.LocalName <> "tipo" Then
      Throw New ErrXmlConvAttributoMancanteException("Fs3EleAstaNonLin", "tipo")
    End If
    If Not rdr.MoveToNextAttribute OrElse
       rdr.LocalName <> "del" Then
      Throw New ErrXmlConvAttributoMancanteException("Fs3EleAstaNonLin", "del")
    End If
    m_del = XmlConvert.ToDouble(rdr.Value)
    If Not rdr.MoveToNextAttribute OrElse
       rdr.LocalName <> "lennull" Then
      Throw New ErrXmlConvAttributoMancanteException("Fs3EleAstaNonLin", "lennull")
    End If
    Dim lennull As Boolean = XmlConvert.ToBoolean(rdr.Value)
    If Not rdr.MoveToNextAttribute OrElse
       rdr.LocalName <> "pennull" Then
      Throw New ErrXmlConvAttributoMancanteException("Fs3EleAstaNonLin", "pennull")
    End If
    Dim pennull As Boolean = XmlConvert.ToBoolean(rdr.Value)

    rdr.MoveToElement()
    Dim de As Integer = rdr.Depth
    rdr.Read()
    Do While rdr.Depth > de
      If rdr.NodeType = XmlNodeType.Element Then
        MyBase.ConvertiDaXml(rdr, ns_uri)
        ' A True flag leaves the current object as it is.
        If Not lennull Then
          Do While rdr.NodeType <> XmlNodeType.Element
            rdr.Read()
            ' Reaching the parent's depth means the element ended before the expected child, and
            ' the method returns there.
            If rdr.Depth <= de Then : Exit Sub : End If
          Loop
          m_len = New MatFunLineaSpezzata() : m_len.ConvertiDaXml(rdr, ns_uri)
        End If
        If Not pennull Then
          Do While rdr.NodeType <> XmlNodeType.Element
            rdr.Read()
            If rdr.Depth <= de Then : Exit Sub : End If
          Loop
          m_pen = New MatFunLineaSpezzata.Posizione() : m_pen.ConvertiDaXml(rdr, ns_uri)
        End If
        XmlConv.XmlEsciDaElemento(rdr, de)
        ' Only the first child element starts the read, so the base element must come first.
        Exit Sub
      End If
      rdr.Read()
    Loop
  End Sub

  Public Shared Shadows Function NomeElementoXml(ns_prefix As String) As String
    If String.IsNullOrEmpty(ns_prefix) Then
      Return "Fs3EleAstaNonLin"
    Else
      Return ns_prefix & ":Fs3EleAstaNonLin"
    End If
  End Function

End Class
