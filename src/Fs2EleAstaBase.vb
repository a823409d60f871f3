' Abstract two-node bar element carrying an elastic modulus and a section area. It supplies the
' geometry (length, angle from global X, points along the axis), the axial-only global stiffness
' matrix, and the rotation of nodal displacements into local axes. Subclasses provide Spostamento
' and Sollecitazione, and the two-argument PuntoSuAsta combines Spostamento with the geometry to
' place deformed points. Validation, equality and XML reading and writing cover E and A before
' deferring to the base element.
Option Strict On

'''<summary>
''' Elemento asta base.
''' </summary>
<Serializable()> Public MustInherit Class Fs2EleAstaBase
   Inherits Fs2Elemento

#Region "Dati privati"
   ''' <summary>
   ''' Elastic modulus and section area; Controlla requires both to be finite and greater than zero.
   ''' </summary>
   Protected m_E, m_A As Double
#End Region

#Region "Inizializzazione"
   Public Sub New()
      Me.New(0, 0)
   End Sub
   Public Sub New(ByVal model As Double, ByVal area As Double)
      Me.New(model, area, String.Empty)
   End Sub
   Public Sub New(ByVal model As Double, ByVal area As Double, ByVal n As String)
      Me.New(model, area, n, Nothing, Nothing)
   End Sub
   Public Sub New(ByVal model As Double, ByVal area As Double, ByVal n As String, ByVal n0 As Fs2Nodo, ByVal n1 As Fs2Nodo)
      ' The base element is created with room for exactly two nodes, which every geometric method
      ' checks for.
      MyBase.New(2, n)
      m_E = model
      m_A = area
      Me(0) = n0
      Me(1) = n1
   End Sub
   ''' <summary>
   ''' Esegue una copia di un elemento.
   ''' </summary>
   ''' <param name="t">Elemento da copiare.</param>
   Public Sub New(ByVal t As Fs2EleAstaBase)
      MyBase.New(t)
      m_E = t.m_E
      m_A = t.m_A
   End Sub
#End Region

#Region "Dati public"
#Region "Sezione - solo proprietà"
   ''' <summary>
   ''' Modulo elastico.
   ''' </summary>
   Public Property ModEl() As Double
      Get
         Return m_E
      End Get
      Set(ByVal Value As Double)
         m_E = Value
      End Set
   End Property
   ''' <summary>
   ''' Area della sezione.
   ''' </summary>
   Public Property Area() As Double
      Get
         Return m_A
      End Get
      Set(ByVal Value As Double)
         m_A = Value
      End Set
   End Property
#End Region
   ''' <summary>
   ''' La lunghezza dell'elemento asta.
   ''' </summary>
   Public Function Lunghezza() As Double
      ' Returns 0 when a node is missing, and callers treat L <= 0 as a degenerate member.
      If NumeroNodi = 2 AndAlso Me(0) IsNot Nothing AndAlso Me(1) IsNot Nothing Then
         Return G2d.DistanzaPuntoPunto(Me(0).Coordinate, Me(1).Coordinate)
      Else
         Return 0
      End If
   End Function

   ''' <summary>
   ''' Angolo formato dall'asse globale X e l'asse locale u.
   ''' </summary>
   Public Function AngoloXGlobale() As Double
      If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then Return 0

      Dim vr As G2dVettore = New G2dVettore(Me(0).Coordinate, Me(1).Coordinate)
      ' Angle, computed by G2d.Angolo, between the global X direction (1, 0) and the vector from
      ' node 0 to node 1.
      Return G2d.Angolo(1, 0, vr.u, vr.v)
   End Function
   ''' <summary>
   ''' Point at distance x from node 0, with x clamped to [0, L]. For nodes (0,0) and (3,4), L = 5
   ''' and x = 2.5 give (1.5, 2).
   ''' </summary>
   Public Function PuntoSuAsta(ByVal x As Double) As G2dPunto
      If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then Return G2dPunto.Zero

      Dim L As Double = Lunghezza()
      If L <= 0 Then Return Me(0).Coordinate
      ' Fra 0 e lunghezza
      If x <= 0 Then Return Me(0).Coordinate
      If x >= L Then Return Me(1).Coordinate

      ' Punto locale
      Dim d As G2dVettore = Me(1).Coordinate - Me(0).Coordinate
      Dim p As G2dPunto = Me(0).Coordinate
      p += d * (x / L)
      Return p
   End Function
   ''' <summary>
   ''' Deformed position. Spostamento(x) is scaled by coed, rotated by the member angle from local
   ''' to global axes, and added to the undeformed point.
   ''' </summary>
   Public Function PuntoSuAsta(ByVal x As Double, ByVal coed As Double) As G2dPunto
      If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then Return G2dPunto.Zero

      ' Punto base
      Dim p As G2dPunto = PuntoSuAsta(x)

      ' Angolo con x
      Dim an As Double = AngoloXGlobale()

      ' Spostamento ruotato
      Dim sp As G2dVettore = Spostamento(x) * coed
      sp.Ruota(an)

      ' Add
      p += sp
      Return p
   End Function
#End Region

#Region "Analisi statica"
   ''' <summary>
   ''' Ritorna lo spostamento in coordinate globali del punto x dall'origine del sistema di coordinate locale (centro asta) di un elemento asta.
   ''' </summary>
   ''' <param name="x">Coordinata lungo l'asta locale.</param>
   ''' <returns>Lo spostamento relativo in coordinate globali.</returns>
   Public MustOverride Function Spostamento(ByVal x As Double) As G2dVettore
   ''' <summary>
   ''' Ritorna il valore dello sforzo normale sulla sezione ad una distanza x dall'origine del sistema di coordinate locale (inizio asta) dell'elemento trave.
   ''' </summary>
   ''' <param name="x">Coordinata lungo l'asta locale.</param>
   ''' <returns>Lo sforzo normale.</returns>
   Public MustOverride Function Sollecitazione(ByVal x As Double) As Double

   ''' <summary>
   ''' The first output gets the length and the second the axial stiffness term from
   ''' Fs2.TerminiRigidezzaTraveLon, both derived from the current node positions, A and E.
   ''' </summary>
   Protected Sub TerminiRigidezza(ByRef lun As Double, ByRef k_ea_l As Double)
      lun = Lunghezza()
      Fs2.TerminiRigidezzaTraveLon(lun, m_A, m_E, k_ea_l)
   End Sub
   Private Function MatriceLocale() As MatMatrice
      ' Incognite
      Dim K1, K2 As Double
      ' The arguments are swapped here on purpose: K1 receives the stiffness term and K2 the
      ' length.
      TerminiRigidezza(K2, K1)

      ' Only the axial degrees of freedom 0 and 3 are coupled. The lower triangle is copied from
      ' entries already written above, so the row order must be kept.
      Dim M As New MatMatrice(6, 6)
      ' Fx0
      M(0, 0) = K1 : M(0, 1) = 0 : M(0, 2) = 0 : M(0, 3) = -K1 : M(0, 4) = 0 : M(0, 5) = 0
      ' Fy0
      M(1, 0) = M(0, 1) : M(1, 1) = 0 : M(1, 2) = 0 : M(1, 3) = 0 : M(1, 4) = 0 : M(1, 5) = 0
      ' Mz0
      M(2, 0) = M(0, 2) : M(2, 1) = M(1, 2) : M(2, 2) = 0 : M(2, 3) = 0 : M(2, 4) = 0 : M(2, 5) = 0
      ' Fx1
      M(3, 0) = M(0, 3) : M(3, 1) = M(1, 3) : M(3, 2) = M(2, 3) : M(3, 3) = K1 : M(3, 4) = 0 : M(3, 5) = 0
      ' Fy1
      M(4, 0) = M(0, 4) : M(4, 1) = M(1, 4) : M(4, 2) = M(2, 4) : M(4, 3) = M(3, 4) : M(4, 4) = 0 : M(4, 5) = 0
      ' Mz1
      M(5, 0) = M(0, 5) : M(5, 1) = M(1, 5) : M(5, 2) = M(2, 5) : M(5, 3) = M(3, 5) : M(5, 4) = M(4, 5) : M(5, 5) = 0

      Return M
   End Function
   Private Function MatriceTrasformazione(ByVal dalag As Boolean) As MatMatrice
      ' Angolo asse trave
      Dim bta As Double = AngoloXGlobale()

      Return Fs2.MatriceTrasformazioneAsta(bta, dalag)
   End Function
   ''' <summary>
   ''' Rotates each node's global displacements into the member axes: u = X·c + Y·s and v = −X·s +
   ''' Y·c. For a vertical member (90°), X = 0 and Y = 1 give sx = 1 and sy = 0. Both nodes must be
   ''' present, since there is no check here.
   ''' </summary>
   Protected Sub SpostamentiLocali(ByRef sx0 As Double, ByRef sy0 As Double, ByRef rz0 As Double, ByRef sx1 As Double, ByRef sy1 As Double, ByRef rz1 As Double)
      Dim bta, c, s As Double
      bta = AngoloXGlobale()
      c = Math.Cos(bta) : s = Math.Sin(bta)
      sx0 = Me(0).SpostamentoX * c + Me(0).SpostamentoY * s
      sy0 = -Me(0).SpostamentoX * s + Me(0).SpostamentoY * c
      ' Rotations about Z are the same in both frames.
      rz0 = Me(0).RotazioneZ
      sx1 = Me(1).SpostamentoX * c + Me(1).SpostamentoY * s
      sy1 = -Me(1).SpostamentoX * s + Me(1).SpostamentoY * c
      rz1 = Me(1).RotazioneZ
   End Sub
#End Region

#Region "Work & Power"
   ''' <summary>
   ''' Global stiffness of an axial-only member. Each node block is ea_l·[cc, cs; cs, ss], with the
   ''' sign flipped for the coupling blocks. Rows and columns 2 and 5 (rotations) stay zero. For
   ''' alfa = 0 only m(0,0) = m(3,3) = ea_l and m(0,3) = m(3,0) = −ea_l are nonzero.
   ''' </summary>
   Protected Friend Overrides Sub CalcolaRigidezza(ByVal m As MatMatrice)
      ' Incognite
      Dim s, c, cc, ss, cs, lun, ea_l As Double
      TerminiRigidezza(lun, ea_l)

      ' Angolo
      Dim alfa As Double = AngoloXGlobale()

      c = Math.Cos(alfa) : s = Math.Sin(alfa)
      cc = c * c
      ss = s * s
      cs = c * s

      ' Fx0
      m(0, 0) = ea_l * cc : m(0, 1) = ea_l * cs : m(0, 2) = 0 : m(0, 3) = -ea_l * cc : m(0, 4) = -ea_l * cs : m(0, 5) = 0
      ' Fy0
      m(1, 0) = m(0, 1) : m(1, 1) = ea_l * ss : m(1, 2) = 0 : m(1, 3) = -ea_l * cs : m(1, 4) = -ea_l * ss : m(1, 5) = 0
      ' Mz0
      m(2, 0) = m(0, 2) : m(2, 1) = m(1, 2) : m(2, 2) = 0 : m(2, 3) = 0 : m(2, 4) = 0 : m(2, 5) = 0
      ' Fx1
      m(3, 0) = m(0, 3) : m(3, 1) = m(1, 3) : m(3, 2) = m(2, 3) : m(3, 3) = ea_l * cc : m(3, 4) = ea_l * cs : m(3, 5) = 0
      ' Fy1
      m(4, 0) = m(0, 4) : m(4, 1) = m(1, 4) : m(4, 2) = m(2, 4) : m(4, 3) = m(3, 4) : m(4, 4) = ea_l * ss : m(4, 5) = 0
      ' Mz1
      m(5, 0) = m(0, 5) : m(5, 1) = m(1, 5) : m(5, 2) = m(2, 5) : m(5, 3) = m(3, 5) : m(5, 4) = m(4, 5) : m(5, 5) = 0
   End Sub
#End Region

#Region "Utilità"
   ''' <summary>
   ''' Returns how many errors this call added, both from the base checks and from E and A, by
   ''' comparing NumeroErrori before and after.
   ''' </summary>
   Public Overrides Function Controlla(ByVal aee As IErrAscoltatoreEsteso) As Integer
      Dim n As Integer = CType(aee, IErrAscoltatore).NumeroErrori

      MyBase.Controlla(aee)

      ' NaN, infinity, zero and negative values all fail; E = 0 adds one error.
      If Double.IsNaN(m_E) = False AndAlso Double.IsInfinity(m_E) = False AndAlso m_E > 0 Then
         ' ok
      Else
         CType(aee, IErrAscoltatore).Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Asta"": modulo elastico negativo o nullo.", Id, Nome), Err.LivelloErrore.Errore)
      End If

      If Double.IsNaN(m_A) = False AndAlso Double.IsInfinity(m_A) = False AndAlso m_A > 0 Then
         ' ok
      Else
         CType(aee, IErrAscoltatore).Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Asta"": area negativa o nulla.", Id, Nome), Err.LivelloErrore.Errore)
      End If

      Return CType(aee, IErrAscoltatore).NumeroErrori - n
   End Function

   ''' <summary>
   ''' Sections must match exactly, with no floating-point tolerance.
   ''' </summary>
   Public Overrides Function Equals(ByVal obj As Object) As Boolean
      ' Controlla oggetto base e tipi
      If (MyBase.Equals(obj) = False) Then Return False
      If obj Is Nothing Then Return False
      Dim t As Fs2EleAstaBase
      If (TypeOf (obj) Is Fs2EleAstaBase) = False Then Return False
      t = CType(obj, Fs2EleAstaBase)

      ' "Sezione"
      If m_E <> t.m_E Then Return False
      If m_A <> t.m_A Then Return False

      Return True
   End Function
   Public Shared Operator =(ByVal a As Fs2EleAstaBase, ByVal b As Fs2EleAstaBase) As Boolean
      If a Is Nothing Then Return b Is Nothing
      Return a.Equals(b)
   End Operator
   Public Shared Operator <>(ByVal a As Fs2EleAstaBase, ByVal b As Fs2EleAstaBase) As Boolean
      Return (a = b) = False
   End Operator

   Public Overrides Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String)
      wrt.WriteStartElement("Fs2EleAstaBase", ns_uri)
      wrt.WriteAttributeString("versione", ns_uri, "1.0")
      wrt.WriteAttributeString("tipo", ns_uri, Me.GetType.FullName)
      ' Dati
      wrt.WriteAttributeString("E", ns_uri, Xml.XmlConvert.ToString(m_E))
      wrt.WriteAttributeString("A", ns_uri, Xml.XmlConvert.ToString(m_A))

      MyBase.ConvertiInXml(wrt, ns_uri)
      wrt.WriteEndElement()
   End Sub
   Public Overrides Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String)
      ' Controlla elemento corrente
      Dim nome_el As String = "Fs2EleAstaBase"
      If rdr.NodeType = Xml.XmlNodeType.Element AndAlso rdr.LocalName = nome_el Then
         ' ok
      Else
         Throw New ErrXmlConvNomeElementoException(nome_el, rdr.LocalName)
      End If

      ' attributi
      If rdr.MoveToFirstAttribute() AndAlso rdr.LocalName = "versione" Then
         If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException(nome_el, rdr.Value)
      Else
         Throw New ErrXmlConvAttributoMancanteException(nome_el, "versione")
      End If
      If rdr.MoveToNextAttribute() AndAlso rdr.LocalName = "tipo" Then
         ' tipo non serve
      Else
         Throw New ErrXmlConvAttributoMancanteException(nome_el, "tipo")
      End If
      ' Altri attributi
      Do While rdr.MoveToNextAttribute()
         Select Case rdr.LocalName
            Case "E"
               m_E = Xml.XmlConvert.ToDouble(rdr.Value)
            Case "A"
               m_A = Xml.XmlConvert.ToDouble(rdr.Value)
         End Select
      Loop
      rdr.MoveToElement()

      ' elemtent
      Dim d As Integer = rdr.Depth
      ' The first child element holds the base data. If none appears before the element closes,
      ' the method returns without reading it.
      rdr.Read()
      If rdr.Depth <= d Then Exit Sub
      Do
         If rdr.NodeType = Xml.XmlNodeType.Element Then
            MyBase.ConvertiDaXml(rdr, ns_uri)
            Exit Do
         End If
         rdr.Read()
         If rdr.Depth <= d Then Exit Sub
      Loop
      XmlConv.XmlEsciDaElemento(rdr, d)
   End Sub
   ''' <summary>
   ''' The bare name is returned when the prefix is empty or Nothing.
   ''' </summary>
   Public Overloads Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
      If String.IsNullOrEmpty(ns_prefix) Then
         Return "Fs2EleAstaBase"
      Else
         Return ns_prefix + ":Fs2EleAstaBase"
      End If
   End Function
#End Region
End Class
