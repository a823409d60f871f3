Option Explicit On
Option Strict On

Imports System.Xml

''' <summary>
''' Raccolta di <see cref="SdcAreaFerro">SdcAreaFerro</see>
''' </summary>
''' <remarks></remarks>
<Serializable()> Public NotInheritable Class SdcInsAreeFerri
	Inherits SDaInsVettore(Of SdcAreaFerro)
	Implements ICloneable
	Implements IXmlConvertibile

	''' <summary>
	''' Crea un nuovo contenitore vuoto
	''' </summary>
	'''
	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Aggiunge elementi vuoti al contenitore corrente
	''' </summary>
	''' <param name="n">Indica quanti elementi aggiungere, se questo valore è minore o uguale a zero non aggiunge nulla</param>
	''' <param name="x">coordinata X del centrode dell'area di ferro aggiunta</param>
	''' <param name="y">coordinata Y del centrode dell'area di ferro aggiunta</param>
	''' <param name="d">diametro area di ferro aggiunta</param>
	''' <remarks>Crea un nuovo contenitore e gli aggiunge <paramref name="n">n</paramref> elementi vuoti</remarks>
	Public Sub New(ByVal n As Integer, ByVal x As Double, ByVal y As Double, ByVal d As Double)
		' Each slot gets its own SdcAreaFerro, so changing one bar leaves the others as they are.
		' When n <= 0 the loop does not run.
		MyBase.New(CType(Nothing, SdcAreaFerro), n)
		Dim i As Integer
		For i = 0 To n - 1
			Buffer(i) = New SdcAreaFerro(x, y, d)
		Next
	End Sub

	Default Public Property AreaFerro(ByVal i As Integer) As SdcAreaFerro
		Get
			Return Valore(i)
		End Get
		Set(ByVal value As SdcAreaFerro)
			Valore(i) = value
		End Set
	End Property
	''' <summary>
	''' Aggiunge una area di ferro
	''' </summary>
	''' <param name="x">Coordinata x baricentro area</param>
	''' <param name="y">Coordinata y baricentro area</param>
	''' <param name="d">Diametro area di ferro</param>
	''' <remarks></remarks>
	Public Overloads Sub Aggiungi(ByVal x As Double, ByVal y As Double, ByVal d As Double)
		MyBase.Aggiungi(New SdcAreaFerro(x, y, d))
	End Sub

	''' <summary>
	''' Verifica se questo contenitore contiene <paramref name="p">p</paramref>
	''' </summary>
	''' <param name="p"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overloads Function Contiene(ByVal p As SdcAreaFerro) As Boolean
		Return Buffer.Contiene(p)
	End Function

	''' <summary>
	''' Elimina gli elementi doppi
	''' </summary>
	''' <remarks></remarks>
	Public Sub EliminaSovrapposti()
		Dim i, j As Integer

		If Numero <= 0 Then Exit Sub

		' The For limit is fixed at entry. After removals, the extra passes find j >= Numero and
		' touch nothing.
		For i = 0 To Numero - 2
			' The earlier bar of each overlapping pair is kept; only later ones are removed.
			j = i + 1
			While j < Numero
				If AreaFerro(j).Sovrapposto(AreaFerro(i)) Then
					' j is advanced only when nothing was removed. Numero is read again on each
					' test, because removals shrink it.
					Me.Elimina(j)
				Else
					j += 1
				End If
			End While

		Next i

	End Sub

	''' <summary>
	''' trasla la geometria dell'area
	''' </summary>
	''' <param name="dx">Componente in direzione X della traslazione</param>
	''' <param name="dy">Componente in direzione Y della traslazione</param>
	''' <remarks></remarks>
	Public Sub Trasla(ByVal dx As Double, ByVal dy As Double)
		Dim i As Integer

		For i = 0 To Numero - 1
			Buffer(i).Trasla(dx, dy)
		Next

	End Sub

	''' <summary>
	''' Trasla la geometria
	''' </summary>
	''' <param name="v"></param>
	''' <remarks></remarks>
	Public Sub Trasla(ByVal v As G2dVettore)
		Dim i As Integer

		For i = 0 To Numero - 1
			Buffer(i).Trasla(v)
		Next

	End Sub

	''' <summary>
	''' Ruota senza deformare nel piano XY del sistema GLOBALE intorno al punto
	''' </summary>
	''' <param name="teta">Angolo dello spostamento</param>
	''' <param name="x0">Coordinata X del centro dello spostamento</param>
	''' <param name="y0">Coordinata Y del centro dello spostamento</param>
	''' <remarks></remarks>
	Public Sub Ruota(ByVal teta As Double, ByVal x0 As Double, ByVal y0 As Double)
		Dim tr As New G2dTrasf(teta, x0, y0)
		' Passing False keeps diameters and areas unchanged; only positions rotate.
		Me.Trasforma(tr, False)
	End Sub
	''' <summary>
	''' Trasforma secondo la trasformazione <paramref name="tr">tr</paramref>
	''' </summary>
	''' <param name="tr">Trasformazione</param>
	''' <param name="anchediam">Indica se oltre che trasformare si devono trasformare
	''' anche i diametri e quindi le aree, se vale <b>True</b> anche il diametro ed
	''' il raggio sono modificati</param>
	''' <remarks></remarks>
	Public Sub Trasforma(ByVal tr As G2dTrasf, Optional ByVal anchediam As Boolean = False)
		Dim i As Integer
		For i = 0 To Numero - 1
			Buffer(i).Trasforma(tr, anchediam)
		Next

	End Sub
	''' <summary>
	'''Calcola i momenti principali dell'area di ferro dispersi
	''' in questo contenitore di aree
	''' </summary>
	''' <param name="Af">Area equivalente energetica</param>
	''' <param name="Sxf">Momento statico secondo X energetico
	''' valutato rispetto al punto <paramref name="pc">pc</paramref></param>
	''' <param name="Jxf">Momento di Inerzia secondo X energetico
	''' valutato rispetto al punto <paramref name="pc">pc</paramref></param>
	''' <param name="pc">Punto baricentrico rispetto a cui calcolare i momenti</param>
	''' <param name="nomog">Coefficente di omogeneizzazione di questo
	''' contenitore di aree di ferro</param>
	''' <remarks></remarks>
	Public Sub MomentiX(ByVal pc As G2dPunto, ByRef Af As Double, ByRef Sxf As Double, ByRef Jxf As Double, Optional ByVal nomog As Double = 1.0)
		Dim i As Integer
		Dim r As Double
		Dim yy As Double

		' Outputs are overwritten rather than accumulated, so an empty set returns zeros. Example:
		' two bars of area 2, one 3 above pc and one 3 below, with nomog = 15, give Af = 60, Sxf =
		' 0 and Jxf = 540.
		Af = 0.0
		Sxf = 0.0
		Jxf = 0.0
		For i = 0 To Numero - 1
			r = Buffer(i).Area
			' Only the Y offset from pc is used, so Sxf and Jxf are taken about the horizontal
			' line through pc.
			yy = Buffer(i).Y - pc.y
			Af += r * nomog
			Sxf += r * nomog * yy
			Jxf += r * nomog * yy * yy
		Next

	End Sub

	''' <summary>
	'''Calcola i momenti principali dell'area di ferro dispersi
	''' in questo contenitore di aree
	''' </summary>
	''' <param name="Af">Area equivalente energetica</param>
	''' <param name="Syf">Momento statico secondo Y energetico
	''' valutato rispetto al punto <paramref name="pc">pc</paramref></param>
	''' <param name="Jyf">Momento di Inerzia secondo Y energetico
	''' valutato rispetto al punto <paramref name="pc">pc</paramref></param>
	''' <param name="pc">Punto baricentrico rispetto a cui calcolare i momenti</param>
	''' <param name="nomog">Coefficente di omogeneizzazione di questo
	''' contenitore di aree di ferro</param>
	''' <remarks></remarks>
	Public Sub MomentiY(ByVal pc As G2dPunto, ByRef Af As Double, ByRef Syf As Double, ByRef Jyf As Double, Optional ByVal nomog As Double = 1.0)
		Dim i As Integer
		Dim r As Double
		Dim xx As Double

		Af = 0.0
		Syf = 0.0
		Jyf = 0.0
		For i = 0 To Numero - 1
			r = Buffer(i).Area
			' Mirror of MomentiX using X offsets, so Syf and Jyf are taken about the vertical line
			' through pc.
			xx = Buffer(i).X - pc.x
			Af += r * nomog
			Syf += r * nomog * xx
			Jyf += r * nomog * xx * xx
		Next

	End Sub

	''' <summary>
	'''Calcola i momenti principali dell'area di ferro dispersi
	''' in questo contenitore di aree
	''' </summary>
	''' <param name="Af">Area equivalente energetica</param>
	''' <param name="Sxf">Momento statico secondo X energetico
	''' valutato rispetto al punto <paramref name="pc">pc</paramref></param>
	''' <param name="Syf">Momento statico secondo Y energetico
	''' valutato rispetto al punto <paramref name="pc">pc</paramref></param>
	''' <param name="Jxf">Momento di Inerzia secondo X energetico
	''' valutato rispetto al punto <paramref name="pc">pc</paramref></param>
	''' <param name="Jyf">Momento di Inerzia secondo Y energetico
	''' valutato rispetto al punto <paramref name="pc">pc</paramref></param>
	''' <param name="Jxyf">Momento centrifugo secondo XY energetico
	''' valutato rispetto al punto <paramref name="pc">pc</paramref></param>
	''' <param name="pc">Punto baricentrico rispetto a cui calcolare i momenti</param>
	''' <param name="nomog">Coefficente di omogeneizzazione di questo
	''' contenitore di aree di ferro</param>
	''' <remarks></remarks>
	Public Sub MomentiTot(ByVal pc As G2dPunto, ByRef Af As Double, ByRef Sxf As Double, ByRef Syf As Double, ByRef Jxf As Double, ByRef Jyf As Double, ByRef Jxyf As Double, Optional ByVal nomog As Double = 1.0)
		Dim i As Integer
		Dim r As Double
		Dim yy, xx As Double

		Af = 0.0
		Sxf = 0.0
		Syf = 0.0
		Jxf = 0.0
		Jyf = 0.0
		Jxyf = 0.0
		For i = 0 To Numero - 1
			r = Buffer(i).Area
			yy = Buffer(i).Y - pc.y
			xx = Buffer(i).X - pc.x
			Af += r * nomog
			Sxf += r * nomog * yy
			Syf += r * nomog * xx
			Jxf += r * nomog * yy * yy
			Jyf += r * nomog * xx * xx
			' The product keeps the sign of both offsets, so bars in opposite quadrants cancel. It
			' is 0 for bars lying at the same X as pc.
			Jxyf += r * nomog * xx * yy
		Next

	End Sub

	Private Function CloneObj() As Object Implements ICloneable.Clone
		Return Clone()
	End Function

	''' <summary>
	''' Restituisce una copia completa di questo contenitore
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shadows Function Clone() As SdcInsAreeFerri
		' Every element is cloned, so the copy shares no SdcAreaFerro with this set.
		Dim x As New SdcInsAreeFerri

		x.Buffer.Numero = Numero

		Dim i As Integer
		For i = 0 To Numero - 1
			x.Buffer(i) = Buffer(i).Clone
		Next
		Clone = x

	End Function

	''' <summary>
	''' Esegue il confronto tra due istanze di questa classe
	''' </summary>
	''' <param name="obj"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function Equals(ByVal obj As Object) As Boolean
		'se il tipo non è questo ==> errore
		If obj Is Nothing Then Return False
		If Not TypeOf (obj) Is SdcInsAreeFerri Then Return False

		Dim o As SdcInsAreeFerri = DirectCast(obj, SdcInsAreeFerri)

		' Order matters: the same bars in a different order compare unequal.
		If Numero <> o.Numero Then Return False

		'esamina tutti gli elementi
		Dim i As Integer
		For i = 0 To Numero - 1
			' The shared two-argument Equals treats two Nothing slots as equal and otherwise calls
			' the element's own Equals.
			If Not Equals(Me(i), o(i)) Then Return False
		Next

		'sono identici
		Return True

	End Function

	''' <summary>
	''' Confronta due istanze
	''' </summary>
	''' <param name="a"></param>
	''' <param name="b"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Operator =(ByVal a As SdcInsAreeFerri, ByVal b As SdcInsAreeFerri) As Boolean
		' A Nothing left operand gives True only when b is Nothing too.
		If a Is Nothing Then Return b Is Nothing

		Return a.Equals(b)
	End Operator
	''' <summary>
	''' Confronta due istanze
	''' </summary>
	''' <param name="a"></param>
	''' <param name="b"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Operator <>(ByVal a As SdcInsAreeFerri, ByVal b As SdcInsAreeFerri) As Boolean
		Return Not (a = b)
	End Operator
	''' <summary>
	''' Converte in XML
	''' </summary>
	''' <param name="wrt"></param>
	''' <param name="ns_uri"></param>
	''' <remarks></remarks>
	Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml

		wrt.WriteStartElement("SdcInsAreeFerri", ns_uri)
		wrt.WriteAttributeString("versione", ns_uri, "1.0")
		' The count goes right after versione, because ConvertiDaXml reads the attributes in
		' exactly this order.
		wrt.WriteAttributeString("n", ns_uri, XmlConvert.ToString(Numero))

		For i As Integer = 0 To Numero - 1
			Valore(i).ConvertiInXml(wrt, ns_uri)
		Next

		wrt.WriteEndElement()


	End Sub

	''' <summary>
	''' Legge da XML
	''' </summary>
	''' <param name="rdr"></param>
	''' <param name="ns_uri"></param>
	''' <remarks></remarks>
	Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml

		If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "SdcInsAreeFerri" Then Throw New ErrXmlConvNomeElementoException("SdcInsAreeFerri", rdr.LocalName)
		If rdr.MoveToFirstAttribute = False OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("SdcInsAreeFerri", "versione")
		If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("SdcInsAreeFerri", rdr.Value)

		' n must be the second attribute; any attributes after it are not read.
		If rdr.MoveToNextAttribute = False OrElse rdr.LocalName <> "n" Then Throw New ErrXmlConvAttributoMancanteException("SdcInsAreeFerri", "n")
		Dim n As Integer = XmlConvert.ToInt32(rdr.Value)

		rdr.MoveToElement()
		Dim depth As Integer = rdr.Depth
		rdr.Read()

		' Cleared first, so an element with no content leaves the set empty.
		Buffer.Numero = 0

		' An element with no content returns here after the clear.
		If rdr.Depth <= depth Then Return

		Dim i As Integer
		For i = 0 To n - 1
			' Whitespace, comments and other non-element nodes are skipped. If the element closes
			' before n children are found, the method returns with the bars read so far.
			Do While rdr.NodeType <> Xml.XmlNodeType.Element
				rdr.Read()
				If rdr.Depth <= depth Then Return
			Loop

			' Only the first n child elements are read by this loop.
			Dim oneAreaFerro As New SdcAreaFerro
			oneAreaFerro.ConvertiDaXml(rdr, ns_uri)
			MyBase.Aggiungi(oneAreaFerro)


		Next

		XmlConv.XmlEsciDaElemento(rdr, depth)

	End Sub

	''' <summary>
	''' Restituisce il nome dell'elemento XML che rappresenta questa istanza
	''' </summary>
	''' <param name="ns_prefix"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overloads Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
		If String.IsNullOrEmpty(ns_prefix) Then Return "SdcInsAreeFerri"

		Return ns_prefix & ":" & "SdcInsAreeFerri"
	End Function

End Class
