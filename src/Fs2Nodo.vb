''' <summary>
''' Nodo strutturale.
''' </summary>
<Serializable()> Public NotInheritable Class Fs2Nodo
	Implements ICloneable
	Implements IXmlConvertibile

#Region "Costructors"
	''' <summary>
	''' Costruttore. Inizializza un nodo a coordinate <c>(0,0)</c> senza forze applicate,
	''' liberamente vincolato e senza modalità di carico.
	''' </summary>
	Public Sub New()
		Me.New(G2dPunto.Zero, _
			   New Fs2.DatiGdl(Fs2.TipoGdl.TraslazioneX), _
			   New Fs2.DatiGdl(Fs2.TipoGdl.TraslazioneY), _
			   New Fs2.DatiGdl(Fs2.TipoGdl.RotazioneZ), _
			   String.Empty)
	End Sub

	Friend Sub New(ByVal p As G2dPunto)
		Me.New(p, _
			   New Fs2.DatiGdl(Fs2.TipoGdl.TraslazioneX), _
			   New Fs2.DatiGdl(Fs2.TipoGdl.TraslazioneY), _
			   New Fs2.DatiGdl(Fs2.TipoGdl.RotazioneZ), _
			   String.Empty)
	End Sub

	Friend Sub New(ByVal p As G2dPunto, ByVal [n] As String)
		Me.New(p, _
			   New Fs2.DatiGdl(Fs2.TipoGdl.TraslazioneX), _
			   New Fs2.DatiGdl(Fs2.TipoGdl.TraslazioneY), _
			   New Fs2.DatiGdl(Fs2.TipoGdl.RotazioneZ), _
			   [n])
	End Sub

	''' <summary>Costruttore.</summary>
	''' <param name="p">Punto.</param>
	''' <param name="dgtx">Dati del grado di liabertà relativo alla traslazione secondo x.</param>
	''' <param name="dgty">Dati del grado di liabertà relativo alla traslazione secondo y.</param>
	''' <param name="dgrz">Dati del grado di liabertà relativo alla rotazione attorno a z.</param>
	''' <param name="n">Nome.</param>
	Friend Sub New(ByVal p As G2dPunto, _
					 ByVal dgtx As Fs2.DatiGdl, _
					 ByVal dgty As Fs2.DatiGdl, _
					 ByVal dgrz As Fs2.DatiGdl, _
					 ByVal [n] As String)
		m_p = p
		m_dg(0) = dgtx
		m_dg(1) = dgty
		m_dg(2) = dgrz
		m_n = [n]
		m_id = 0
		m_fn = New List(Of ForzeNodali)
	End Sub

	''' <summary>
	''' Copy constructor.
	''' </summary>
	''' <param name="n">Oggetto da copiare.</param>
	Friend Sub New(ByVal n As Fs2Nodo)
		' The degree-of-freedom data and each load are cloned, so restraints, settlements and
		' loads set on the copy do not change the source node.
		Me.New(n.m_p, _
			   n.m_dg(0).Clone, _
			   n.m_dg(1).Clone, _
			   n.m_dg(2).Clone, _
			   n.m_n)
		' Set after the chained call, because the main constructor always resets the id to 0.
		m_id = n.m_id
		m_fn = New List(Of ForzeNodali)(n.m_fn.Count)
		For i As Int32 = 0 To n.m_fn.Count - 1
			m_fn.Add(n.m_fn.Item(i).Clone)
		Next
	End Sub
#End Region

#Region "Properties"
	''' <summary>
	''' Coordinate piane.
	''' </summary>
	Public Property Coordinate() As G2dPunto
		Get
			Return m_p
		End Get
		Set(ByVal value As G2dPunto)
			m_p = value
		End Set
	End Property


	Public Property VincolatoTx() As Boolean
		Get
			Return m_dg(0).Vincolato
		End Get
		Set(ByVal value As Boolean)
			m_dg(0).Vincolato = value
		End Set
	End Property

	Public Property VincolatoTy() As Boolean
		Get
			Return m_dg(1).Vincolato
		End Get
		Set(ByVal value As Boolean)
			m_dg(1).Vincolato = value
		End Set
	End Property

	Public Property VincolatoRz() As Boolean
		Get
			Return m_dg(2).Vincolato
		End Get
		Set(ByVal value As Boolean)
			m_dg(2).Vincolato = value
		End Set
	End Property

	''' <summary>
	''' Numero di gradi di libertà vincolati.
	''' </summary>
	Public ReadOnly Property NumeroVincoli() As Integer
		Get
			' The result is between 0 and 3.
			Dim r As Int32 = 0
			For i As Int32 = 0 To 2
				If m_dg(i).Vincolato Then
					r += 1
				End If
			Next
			Return r
		End Get
	End Property

	Public Property CedimentoImpostoTx() As Double
		Get
			Return m_dg(0).Cedimento
		End Get
		Set(ByVal value As Double)
			m_dg(0).Cedimento = value
		End Set
	End Property

	Public Property CedimentoImpostoTy() As Double
		Get
			Return m_dg(1).Cedimento
		End Get
		Set(ByVal value As Double)
			m_dg(1).Cedimento = value
		End Set
	End Property

	Public Property RotazioneImpostaRz() As Double
		Get
			Return m_dg(2).Cedimento
		End Get
		Set(ByVal value As Double)
			m_dg(2).Cedimento = value
		End Set
	End Property

	''' <summary>
	''' Forza applicata all'indice specificato.
	''' </summary>
	Default Public Property Forze(ByVal ind As Int32) As ForzeNodali
		Get
			' ind must be between 0 and NumeroForze - 1. The setter stores the instance itself.
			Return m_fn(ind)
		End Get
		Set(ByVal value As ForzeNodali)
			m_fn(ind) = value
		End Set
	End Property

	''' <summary>
	''' Numero delle forze applicate al nodo.
	''' </summary>
	Public ReadOnly Property NumeroForze() As Int32
		Get
			Return m_fn.Count
		End Get
	End Property

	''' <summary>
	''' Computed results. Their setters are Friend, so only code in this assembly can write them.
	''' </summary>
	Public Property SpostamentoX() As Double
		Get
			Return m_dg(0).Spostamento
		End Get
		Friend Set(ByVal value As Double)
			m_dg(0).Spostamento = value
		End Set
	End Property

	Public Property SpostamentoY() As Double
		Get
			Return m_dg(1).Spostamento
		End Get
		Friend Set(ByVal value As Double)
			m_dg(1).Spostamento = value
		End Set
	End Property

	Public Property RotazioneZ() As Double
		Get
			Return m_dg(2).Spostamento
		End Get
		Friend Set(ByVal value As Double)
			m_dg(2).Spostamento = value
		End Set
	End Property

	Public Property ReazioneFx() As Double
		Get
			Return m_dg(0).Reazione
		End Get
		Friend Set(ByVal value As Double)
			m_dg(0).Reazione = value
		End Set
	End Property

	Public Property ReazioneFy() As Double
		Get
			Return m_dg(1).Reazione
		End Get
		Friend Set(ByVal value As Double)
			m_dg(1).Reazione = value
		End Set
	End Property

	Public Property ReazioneCz() As Double
		Get
			Return m_dg(2).Reazione
		End Get
		Friend Set(ByVal value As Double)
			m_dg(2).Reazione = value
		End Set
	End Property

	''' <summary>
	''' ind must be 0, 1 or 2, in the order x, y, rotation about z. Replacing an entry changes the
	''' restraint, the imposed value and the results of that degree of freedom together.
	''' </summary>
	Friend Property DatiGdl(ByVal ind As Int32) As Fs2.DatiGdl
		Get
			Return m_dg(ind)
		End Get
		Set(ByVal value As Fs2.DatiGdl)
			m_dg(ind) = value
		End Set
	End Property

	''' <summary>
	''' Nome univoco.
	''' </summary>
	Public Property Nome() As String
		Get
			Return m_n
		End Get
		Set(ByVal Value As String)
			m_n = Value
		End Set
	End Property

	''' <summary>
	''' Identificatore univoco del nodo.
	''' </summary>
	Public Property Id() As Integer
		Get
			Return m_id
		End Get
		Friend Set(ByVal value As Integer)
			m_id = value
		End Set
	End Property
#End Region

#Region "Methods"
	''' <summary>
	''' Aggiunge le forze specificate alla collezione.
	''' </summary>
	Public Sub AggiungiForze(ByVal fx As Double, ByVal fy As Double, ByVal cz As Double)
		Me.AggiungiForze(New ForzeNodali(fx, fy, cz))
	End Sub

	''' <summary>
	''' Aggiunge le forze specificate alla collezione.
	''' </summary>
	''' <param name="fn">Forza nodale.</param>
	Public Sub AggiungiForze(ByVal fn As ForzeNodali)
		' The instance is stored as given, not copied. Later changes to fn show up in this node's
		' loads.
		m_fn.Add(fn)
	End Sub

	''' <summary>
	''' Inserire le coppie delle forze nella posizione indicata.
	''' </summary>
	''' <param name="fx">Forza secondo x.</param>
	''' <param name="fy">Forza secondo y.</param>
	''' <param name="cz">Coppia attorno a z.</param>
	''' <param name="ind">Indice dove inserire le forze.</param>
	Public Sub InserisciForze(ByVal fx As Double, ByVal fy As Double, ByVal cz As Double, ByVal ind As Int32)
		Me.InserisciForze(New ForzeNodali(fx, fy, cz), ind)
	End Sub

	''' <summary>
	''' Inserire le coppie delle forze nella posizione indicata.
	''' </summary>
	''' <param name="fn">Coppia forze.</param>
	''' <param name="ind">Indice dove inserire le forze.</param>
	Public Sub InserisciForze(ByVal fn As ForzeNodali, ByVal ind As Int32)
		m_fn.Insert(ind, fn)
	End Sub

	''' <summary>
	''' Rimuove le forze.
	''' </summary>
	Public Sub RimuoviForze()
		' Removes only the last load. On an empty list, RemoveAt(-1) throws
		' ArgumentOutOfRangeException.
		m_fn.RemoveAt(m_fn.Count - 1)
	End Sub

	''' <summary>
	''' Rimuove le forze.
	''' </summary>
	''' <param name="ind">Indice della coppia da rimuovere.</param>
	Public Sub EliminaForze(ByVal ind As Int32)
		m_fn.RemoveAt(ind)
	End Sub

	''' <summary>
	''' Rimuove tutte le forze applicate.
	''' </summary>
	Public Sub SvuotaForze()
		m_fn.Clear()
	End Sub

	''' <summary>
	''' Calcola la forza secondo x risultante.
	''' </summary>
	Public Function RisultanteForzeX() As Double
		Dim r As Double = 0
		For i As Int32 = 0 To m_fn.Count - 1
			r += m_fn.Item(i).ForzaX
		Next
		Return r
	End Function

	''' <summary>
	''' Calcola la forza secondo y risultante.
	''' </summary>
	Public Function RisultanteForzeY() As Double
		Dim r As Double = 0
		For i As Int32 = 0 To m_fn.Count - 1
			r += m_fn.Item(i).ForzaY
		Next
		Return r
	End Function

	''' <summary>
	''' Calcola la coppia attorno a z risultante.
	''' </summary>
	Public Function RisultanteCoppieZ() As Double
		Dim r As Double = 0
		For i As Int32 = 0 To m_fn.Count - 1
			r += m_fn.Item(i).CoppiaZ
		Next
		Return r
	End Function

	''' <summary>
	''' Calcola la forza/coppia risultante.
	''' </summary>
	''' <param name="ind">Indice della comp. della forza risultante da calcolare.</param>
	Friend Function RisultanteForze(ByVal ind As Int32) As Double
		' Indices 0, 1 and 2 follow the order of m_dg: x, y, then rotation about z. Any other
		' index returns 0 instead of throwing. For example, loads (3, 0, 1) and (-1, 2, 0) give 2
		' for index 0, 2 for index 1 and 1 for index 2.
		Select Case ind
			Case 0
				Return Me.RisultanteForzeX
			Case 1
				Return Me.RisultanteForzeY
			Case 2
				Return Me.RisultanteCoppieZ
			Case Else
				Return 0
		End Select
	End Function
#End Region

#Region "ICloneable"
	Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
		Return Me.Clone
	End Function

	''' <summary>
	''' A deep copy built by the copy constructor. It is Friend, so outside the assembly it is
	''' reachable only through ICloneable.
	''' </summary>
	Friend Shadows Function Clone() As Fs2Nodo
		Return New Fs2Nodo(Me)
	End Function
#End Region

#Region "Shared methods"
	Public Overrides Function Equals(ByVal obj As Object) As Boolean
		If obj Is Nothing Then Return False
		If Not TypeOf (obj) Is Fs2Nodo Then Return False

		Dim a As Fs2Nodo = CType(obj, Fs2Nodo)
		' Every field takes part: coordinates, all three degree-of-freedom data, name, id, and the
		' loads compared one by one in list order. The same loads in a different order make the
		' nodes unequal.
		If Not m_p.Equals(a.m_p) Then Return False
		For i As Int32 = 0 To 2
			If Not Object.Equals(m_dg(i), a.m_dg(i)) Then Return False
		Next
		If m_n <> a.m_n Then Return False
		If m_id <> a.m_id Then Return False
		If m_fn.Count <> a.m_fn.Count Then Return False
		For i As Int32 = 0 To m_fn.Count - 1
			If Not Object.Equals(m_fn.Item(i), a.m_fn.Item(i)) Then Return False
		Next
		Return True
	End Function

	Public Shared Operator =(ByVal a As Fs2Nodo, ByVal b As Fs2Nodo) As Boolean
		If a Is Nothing Then Return b Is Nothing
		Return a.Equals(b)
	End Operator

	Public Shared Operator <>(ByVal a As Fs2Nodo, ByVal b As Fs2Nodo) As Boolean
		Return Not (a = b)
	End Operator
#End Region

#Region "IXmlConvertibile"
	Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
		wrt.WriteStartElement("Fs2Nodo", ns_uri)

		' All attributes are written in ns_uri, and the version must stay the first one written,
		' as ConvertiDaXml requires.
		wrt.WriteAttributeString("versione", ns_uri, "1.0")
		wrt.WriteAttributeString("n", ns_uri, m_n)			'nome
		wrt.WriteAttributeString("id", ns_uri, Xml.XmlConvert.ToString(m_id))			'identificatore

		m_p.ConvertiInXml(wrt, ns_uri)
		m_dg(0).ConvertiInXml(wrt, ns_uri)
		m_dg(1).ConvertiInXml(wrt, ns_uri)
		m_dg(2).ConvertiInXml(wrt, ns_uri)
		XmlConv.XmlTCollectionSalva(wrt, ns_uri, m_fn)

		wrt.WriteEndElement()
	End Sub

	Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
		' The reader must already be positioned on the Fs2Nodo start element.
		If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "Fs2Nodo" Then Throw New ErrXmlConvNomeElementoException("Fs2Nodo", rdr.LocalName)

		' The version attribute must be the first attribute. ConvertiInXml writes it first for
		' this reason.
		If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("Fs2Nodo", "versione")
		If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("Fs2Nodo", rdr.Value)
		' Unknown attributes are ignored. A missing n or id leaves the current value.
		Do
			Select Case rdr.LocalName
				Case "n"				'nome
					m_n = rdr.Value
				Case "id"				'identificatore
					m_id = Xml.XmlConvert.ToInt32(rdr.Value)
			End Select
		Loop While rdr.MoveToNextAttribute()
		' Returns the reader from the attributes to the element, so that Depth and Read below
		' refer to the element itself.
		rdr.MoveToElement()

		' Children are read by position, not by name: the point first, then the data of the x, y
		' and rz degrees of freedom, then the load collection. The writer emits them in the same
		' order, so the two methods must change together.
		Dim d As Int32 = rdr.Depth
		rdr.Read()
		' An element with no children leaves the point, the degree-of-freedom data and the loads
		' as they were. Only the name and id come from the attributes.
		If rdr.Depth <= d Then Exit Sub
		Do
			If rdr.NodeType = Xml.XmlNodeType.Element Then
				m_p.ConvertiDaXml(rdr, ns_uri)
				' Passes over non-element nodes to reach the next child. If the node's end tag
				' comes first, the method returns, and the parts not yet read keep their current
				' values.
				Do While rdr.NodeType <> Xml.XmlNodeType.Element : rdr.Read() : If rdr.Depth <= d Then Exit Sub
				Loop
				m_dg(0).ConvertiDaXml(rdr, ns_uri)
				Do While rdr.NodeType <> Xml.XmlNodeType.Element : rdr.Read() : If rdr.Depth <= d Then Exit Sub
				Loop
				m_dg(1).ConvertiDaXml(rdr, ns_uri)
				Do While rdr.NodeType <> Xml.XmlNodeType.Element : rdr.Read() : If rdr.Depth <= d Then Exit Sub
				Loop
				m_dg(2).ConvertiDaXml(rdr, ns_uri)
				Do While rdr.NodeType <> Xml.XmlNodeType.Element : rdr.Read() : If rdr.Depth <= d Then Exit Sub
				Loop
				' The list is cleared before reading, so loading into an existing node replaces
				' its loads instead of appending to them.
				m_fn.Clear()
				XmlConv.XmlTCollectionLeggi(rdr, ns_uri, m_fn)
				XmlConv.XmlEsciDaElemento(rdr, d) : Exit Sub
			End If
			rdr.Read()
		Loop While rdr.Depth > d
	End Sub

	Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
		' For example, prefix "s" gives "s:Fs2Nodo". A null or empty prefix gives the bare name,
		' which must match the one written by ConvertiInXml.
		If String.IsNullOrEmpty(ns_prefix) Then Return "Fs2Nodo"
		Return String.Concat(ns_prefix, ":Fs2Nodo")
	End Function
#End Region

#Region "Variables"
	Private m_p As G2dPunto
	''' <summary>
	''' Three entries, indices 0 to 2, one for each degree of freedom of the plane node.
	''' </summary>
	Private m_dg(2) As Fs2.DatiGdl
	Private m_n As String
	Private m_id As Int32
	Private m_fn As List(Of ForzeNodali)
#End Region

#Region "Nested types"
	''' <summary>
	''' Forze applicate ad un nodo.
	''' </summary>
	<Serializable()> Public NotInheritable Class ForzeNodali
		Implements ICloneable
		Implements IXmlConvertibile

		''' <summary>
		''' Costruttore.
		''' </summary>
		''' <remarks>Inizializza le forze a zero.</remarks>
		Public Sub New()
			Me.New(0.0#, 0.0#, 0.0#)
		End Sub

		''' <summary>
		''' Costruttore.
		''' </summary>
		''' <param name="fx">Forza secondo x.</param>
		''' <param name="fy">Forza secondo y.</param>
		''' <param name="cz">Coppia attorno a z.</param>
		Public Sub New(ByVal fx As Double, ByVal fy As Double, ByVal cz As Double)
			m_fx = fx
			m_fy = fy
			m_cz = cz
		End Sub

		''' <summary>
		''' Copy constructor.
		''' </summary>
		''' <param name="f">Oggetto da copiare.</param>
		Public Sub New(ByVal f As ForzeNodali)
			m_fx = f.m_fx
			m_fy = f.m_fy
			m_cz = f.m_cz
		End Sub

		''' <summary>
		''' Forza secondo x.
		''' </summary>
		Public Property ForzaX() As Double
			Get
				Return m_fx
			End Get
			Set(ByVal value As Double)
				m_fx = value
			End Set
		End Property

		''' <summary>
		''' Forza secondo y.
		''' </summary>
		Public Property ForzaY() As Double
			Get
				Return m_fy
			End Get
			Set(ByVal value As Double)
				m_fy = value
			End Set
		End Property

		''' <summary>
		''' Coppia attorno a z.
		''' </summary>
		Public Property CoppiaZ() As Double
			Get
				Return m_cz
			End Get
			Set(ByVal value As Double)
				m_cz = value
			End Set
		End Property

#Region "Clone"
		Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
			Return Me.Clone
		End Function

		Public Shadows Function Clone() As ForzeNodali
			' All three fields are Double values, so the new instance shares nothing with this
			' one.
			Return New ForzeNodali(m_fx, m_fy, m_cz)
		End Function
#End Region

#Region "Shared methods"
		Public Overrides Function Equals(ByVal obj As Object) As Boolean
			If obj Is Nothing Then Return False
			If Not TypeOf (obj) Is ForzeNodali Then Return False

			Dim f As ForzeNodali = CType(obj, ForzeNodali)
			' Exact comparison of the three values, with no tolerance.
			If m_fx <> f.m_fx OrElse m_fy <> f.m_fy OrElse m_cz <> f.m_cz Then Return False
			Return True
		End Function

		Public Shared Operator =(ByVal a As ForzeNodali, ByVal b As ForzeNodali) As Boolean
			If a Is Nothing Then Return b Is Nothing
			Return a.Equals(b)
		End Operator

		Public Shared Operator <>(ByVal a As ForzeNodali, ByVal b As ForzeNodali) As Boolean
			Return Not (a = b)
		End Operator
#End Region

#Region "IXmlConvertibile"
		Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
			wrt.WriteStartElement("Fs2Nodo_ForzeNodali", ns_uri)

			wrt.WriteAttributeString("versione", ns_uri, "1.0")
			' XmlConvert writes the values independently of culture, so ConvertiDaXml reads them
			' back the same way on any machine.
			wrt.WriteAttributeString("fx", ns_uri, Xml.XmlConvert.ToString(m_fx))			'forza secondo x
			wrt.WriteAttributeString("fy", ns_uri, Xml.XmlConvert.ToString(m_fy))			'forza secondo y
			wrt.WriteAttributeString("cz", ns_uri, Xml.XmlConvert.ToString(m_cz))			'coppia attorno a z

			wrt.WriteEndElement()
		End Sub

		Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
			If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "Fs2Nodo_ForzeNodali" Then Throw New ErrXmlConvNomeElementoException("Fs2Nodo_ForzeNodali", rdr.LocalName)

			If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("Fs2Nodo_ForzeNodali", "versione")
			If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("Fs2Nodo_ForzeNodali", rdr.Value)
			' Only fx, fy and cz are read. A missing one keeps its current value, which is zero
			' for a new instance.
			Do
				Select Case rdr.LocalName
					Case "fx"			'forza secondo x
						m_fx = Xml.XmlConvert.ToDouble(rdr.Value)
					Case "fy"			'forza secondo y
						m_fy = Xml.XmlConvert.ToDouble(rdr.Value)
					Case "cz"			'coppia attorno a z
						m_cz = Xml.XmlConvert.ToDouble(rdr.Value)
				End Select
			Loop While rdr.MoveToNextAttribute()

			' Moves the reader past this element, which has no children, so the caller continues
			' from the following node.
			rdr.Skip()
		End Sub

		Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
			If String.IsNullOrEmpty(ns_prefix) Then Return "Fs2Nodo_ForzeNodali"
			Return String.Concat(ns_prefix, ":Fs2Nodo_ForzeNodali")
		End Function
#End Region

#Region "Variables"
		Private m_fx, m_fy, m_cz As Double
#End Region

	End Class ' ForzeNodali
#End Region

End Class ' Fs2Nodo
