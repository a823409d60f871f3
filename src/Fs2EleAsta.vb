'''<summary>
''' Elemento asta semplice nel piano.
''' </summary>
<Serializable()> Public NotInheritable Class Fs2EleAsta
   Inherits Fs2EleAstaBase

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
      MyBase.New(model, area, n, n0, n1)
   End Sub
   ''' <summary>
   ''' Esegue una copia di un elemento.
   ''' </summary>
   ''' <param name="t">Elemento da copiare.</param>
   Public Sub New(ByVal t As Fs2EleAsta)
      MyBase.New(t)
   End Sub
#End Region

#Region "Analisi statica"
   ''' <summary>
   ''' Gives the displacement at abscissa x as a vector whose first component comes from
   ''' Sdc.DeformazioneAssialeTrave (with both end strains set to zero) and whose second
   ''' interpolates the nodes' transverse displacements. Both are in the member's local axes. It
   ''' returns zero when the element lacks two nodes.
   ''' </summary>
   Public Overrides Function Spostamento(ByVal x As Double) As G2dVettore
      If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then Return G2dVettore.Zero

      Dim sx0, sy0, rz0, sx1, sy1, rz1 As Double
      SpostamentiLocali(sx0, sy0, rz0, sx1, sy1, rz1)

      Dim L As Double = Me.Lunghezza
      ' A zero-length member cannot be interpolated, so the start node's local displacements are
      ' returned unchanged.
      If L <= 0 Then Return New G2dVettore(sx0, sy0)

      Dim eps0, eps1 As Double
      eps0 = 0
      eps1 = 0
      Dim s As Double = Sdc.DeformazioneAssialeTrave(L, Me.m_A, Me.m_E, sx0, sx1, eps0, eps1, x)

      ' Linear transverse interpolation: with sy0 = 0, sy1 = 2 and L = 4, x = 1 gives t = 0.5.
      Dim t As Double = sy0 + x * (sy1 - sy0) / L

      Return New G2dVettore(s, t)
   End Function
   ''' <summary>
   ''' Normal force from the end axial displacements only, so the result does not depend on x. With
   ''' stiffness term 1000, sx0 = 0 and sx1 = 0.002, N = 1000 * 0.002 = 2, positive when the ends
   ''' move apart.
   ''' </summary>
   Public Overrides Function Sollecitazione(ByVal x As Double) As Double
      If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then Return 0

      Dim sx0, sy0, rz0, sx1, sy1, rz1 As Double
      SpostamentiLocali(sx0, sy0, rz0, sx1, sy1, rz1)
      Dim K1, K2 As Double
      ' K1 receives the length and K2 the axial stiffness term; only K2 is used.
      TerminiRigidezza(K1, K2)

      Dim N0 As Double = K2 * sx0 - K2 * sx1
      Dim N As Double = -N0

      Return N
   End Function
#End Region

#Region "Work & Power"
   Protected Friend Overrides ReadOnly Property Caricato() As Boolean
      Get
         ' The element carries no loads of its own, so it contributes no equivalent nodal forces.
         Return False
      End Get
   End Property
   Protected Friend Overrides Sub CalcolaForzeNodali(ByVal v As MatVettore)
      ' Six entries, three (X, Y, rotation) per node, are cleared.
      v(0) = 0 : v(1) = 0 : v(2) = 0 : v(3) = 0 : v(4) = 0 : v(5) = 0
   End Sub
#End Region

#Region "Utilità"
   Public Overrides Function Clone() As Fs2Elemento
      Return New Fs2EleAsta(Me)
   End Function
   Public Overrides Function Equals(ByVal obj As Object) As Boolean
      ' Controlla oggetto base e tipi
      If (MyBase.Equals(obj) = False) Then Return False
      If obj Is Nothing Then Return False
      ' Base equality has already compared E and A. This check also rejects other subclasses of
      ' the base that have equal sections.
      If (TypeOf (obj) Is Fs2EleAsta) = False Then Return False

      Return True
   End Function

   Public Shared Operator =(ByVal a As Fs2EleAsta, ByVal b As Fs2EleAsta) As Boolean
      ' Two Nothing operands are equal. Nothing is never equal to an instance.
      If a Is Nothing Then Return b Is Nothing
      Return a.Equals(b)
   End Operator
   Public Shared Operator <>(ByVal a As Fs2EleAsta, ByVal b As Fs2EleAsta) As Boolean
      Return (a = b) = False
   End Operator

   Public Overrides Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String)
      ' The base class content is written nested inside this element, and ConvertiDaXml expects
      ' the same layout.
      wrt.WriteStartElement("Fs2EleAsta", ns_uri)
      wrt.WriteAttributeString("versione", ns_uri, "1.0")
      wrt.WriteAttributeString("tipo", ns_uri, Me.GetType.FullName)
      MyBase.ConvertiInXml(wrt, ns_uri)
      wrt.WriteEndElement()
   End Sub
   Public Overrides Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String)
      ' Controlla elemento corrente
      Dim nome_el As String = "Fs2EleAsta"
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
      rdr.MoveToElement()

      ' elemtent
      Dim d As Integer = rdr.Depth
      ' Moves to the first child element, which holds the base data. If the element closes before
      ' one is found, the base fields keep their current values.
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
      ' Reads past the end of this element at depth d.
      XmlConv.XmlEsciDaElemento(rdr, d)
   End Sub
   ''' <summary>
   ''' Qualified element name; an empty or Nothing prefix gives the bare local name.
   ''' </summary>
   Public Overloads Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
      If String.IsNullOrEmpty(ns_prefix) Then
         Return "Fs2EleAsta"
      Else
         Return ns_prefix + ":Fs2EleAsta"
      End If
   End Function
#End Region

End Class
