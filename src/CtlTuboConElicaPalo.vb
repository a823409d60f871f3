Imports System.Xml

''' <summary>
''' Elemento di Palo che rappresenta un Tubo con Elica
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public NotInheritable Class CtlTuboConElicaPalo
  Inherits CtlElemento

  ''' <summary>
  ''' Defaults are an empty name and notes, zero dimensions and blue. ConvertiDaXml keeps these
  ''' for any attribute that is absent.
  ''' </summary>
  Private m_nome As String = String.Empty            ' Memorizza il nome di tubo
  Private m_note As String = String.Empty            ' Memorizza le note di tubo
  Private m_lf As Double = 0          ' Memorizza la lunghezza del fusto
  Private m_dfi As Double = 0          ' Memorizza il diametro interno del fusto
  ''' <summary>
  ''' Shaft thickness is not stored. SpessoreFusto derives it from this field and m_dfi, so it is
  ''' neither serialized nor compared on its own.
  ''' </summary>
  Private m_dfe As Double = 0          ' Memorizza il diametro Esterno del fusto
  ''' <summary>
  ''' AreaLorda uses this only when a helix is present: m_pe, m_sei, m_see and this diameter are
  ''' all positive. 0 means a tube without helix.
  ''' </summary>
  Private m_dee As Double = 0          ' Memorizza il diametro Esterno dell'elica
  Private m_sei As Double = 0          ' Memorizza lo spessore interno dell'elica
  Private m_see As Double = 0          ' Memorizza lo spessore esterno dell'elica
  Private m_pe As Double = 0          ' Memorizza il passo dell'elica
  Private m_cl As Drawing.Color = System.Drawing.Color.Blue       ' memorizza il colore del tubo

#Region " Metodi Shared richiamati in End_Load della Lista "

  ''' <summary>
  ''' These hide the base comparisons with a signature typed on this class and only delegate to
  ''' the base ordering.
  ''' </summary>
  Protected Friend Shared Shadows Function ConfrontaPerNumeroScelteCres(ByVal x As CtlTuboConElicaPalo, ByVal y As CtlTuboConElicaPalo) As Integer
    Return CtlElemento.ConfrontaPerNumeroScelteCres(x, y)
  End Function

  Protected Friend Shared Shadows Function ConfrontaPerNumeroScelteDecr(ByVal x As CtlTuboConElicaPalo, ByVal y As CtlTuboConElicaPalo) As Integer
    Return CtlElemento.ConfrontaPerNumeroScelteDecr(x, y)
  End Function

  Protected Friend Shared Shadows Function ConfrontaPerDataUltimaSceltaCres(ByVal x As CtlTuboConElicaPalo, ByVal y As CtlTuboConElicaPalo) As Integer
    Return CtlElemento.ConfrontaPerDataUltimaSceltaCres(x, y)
  End Function

  Protected Friend Shared Shadows Function ConfrontaPerDataUltimaSceltaDecr(ByVal x As CtlTuboConElicaPalo, ByVal y As CtlTuboConElicaPalo) As Integer
    Return CtlElemento.ConfrontaPerDataUltimaSceltaDecr(x, y)
  End Function

#End Region

  ''' <summary>
  ''' Costruttore senza parametri
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()

    ' nop

  End Sub

  ''' <summary>
  ''' Costruttore con parametri
  ''' </summary>
  ''' <param name="nome"></param>
  ''' <param name="note"></param>
  ''' <param name="lf">lunghezza fusto</param>
  ''' <param name="dfi">diametro fusto interno</param>
  ''' <param name="dfe">diametro fusto esterno</param>
  ''' <param name="dee">diametro elica esterno</param>
  ''' <param name="sei">spessore elica interno</param>
  ''' <param name="see">spessore elica esterno</param>
  ''' <param name="pe">passo elica</param>
  ''' <param name="cl">colore</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal nome As String, _
                 ByVal note As String, _
                 ByVal lf As Double, _
                 ByVal dfi As Double, _
                 ByVal dfe As Double, _
                 ByVal dee As Double, _
                 ByVal sei As Double, _
                 ByVal see As Double, _
                 ByVal pe As Double, _
                 ByVal cl As Drawing.Color)

    ' The base part is built by its parameterless constructor. Values are stored as given, with
    ' no check that dfe exceeds dfi or that dee exceeds dfe.
    m_nome = nome
    m_note = note
    m_lf = lf
    m_dfi = dfi
    m_dfe = dfe
    m_dee = dee
    m_sei = sei
    m_see = see
    m_pe = pe
    m_cl = cl

  End Sub

  ''' <summary>
  ''' Costruttore di copia
  ''' </summary>
  ''' <param name="o"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal o As CtlTuboConElicaPalo)

    ' Base state is copied first, then the fields of this class. o must not be Nothing, since
    ' its fields are read directly.
    MyBase.New(o)

    Me.m_nome = o.m_nome
    Me.m_note = o.m_note
    Me.m_lf = o.m_lf
    Me.m_dfi = o.m_dfi
    Me.m_dfe = o.m_dfe
    Me.m_dee = o.m_dee
    Me.m_sei = o.m_sei
    Me.m_see = o.m_see
    Me.m_pe = o.m_pe
    Me.m_cl = o.m_cl

  End Sub

  ''' <summary>
  ''' accede al nome
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Nome() As String
    Get
      Return Me.m_nome
    End Get
    Set(ByVal value As String)
      Me.m_nome = value
    End Set
  End Property

  ''' <summary>
  ''' accede alle note
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Note() As String
    Get
      Return Me.m_note
    End Get
    Set(ByVal value As String)
      Me.m_note = value
    End Set
  End Property

  ''' <summary>
  ''' accede alla lunghezza del fusto
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property LunghezzaFusto() As Double
    Get
      Return Me.m_lf
    End Get
    Set(ByVal value As Double)
      Me.m_lf = value
    End Set
  End Property

  ''' <summary>
  ''' accede al diametro interno del fusto
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property DiametroInternoFusto() As Double
    Get
      Return Me.m_dfi
    End Get
    Set(ByVal value As Double)
      Me.m_dfi = value
    End Set
  End Property

  ''' <summary>
  ''' accede al diametro esterno del fusto
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property DiametroEsternoFusto() As Double
    Get
      Return Me.m_dfe
    End Get
    Set(ByVal value As Double)
      Me.m_dfe = value
    End Set
  End Property

  ''' <summary>
  ''' accede allo spessore del fusto
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property SpessoreFusto() As Double
    Get
      ' Thickness is half the difference of the diameters: dfe 0.5 and dfi 0.4 give 0.05. An
      ' inner diameter larger than the outer one gives a negative thickness.
      Return 0.5 * (Me.m_dfe - Me.m_dfi)
    End Get
    Set(ByVal value As Double)
      ' The inner diameter stays fixed and the outer one moves: dfi 0.4 and value 0.05 give dfe
      ' 0.5. Setting DiametroInternoFusto afterwards changes the thickness again, so set the
      ' inner diameter first.
      Me.m_dfe = Me.m_dfi + 2 * value
    End Set
  End Property

  ''' <summary>
  ''' accede al diametro esterno dell'elica (&lt;=0 per tubo senza elica)
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property DiametroEsternoElica() As Double
    Get
      Return Me.m_dee
    End Get
    Set(ByVal value As Double)
      Me.m_dee = value
    End Set
  End Property

  ''' <summary>
  ''' accede allo spessore interno dell'elica (&lt;=0 per tubo senza elica)
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property SpessoreInternoElica() As Double
    Get
      Return Me.m_sei
    End Get
    Set(ByVal value As Double)
      Me.m_sei = value
    End Set
  End Property

  ''' <summary>
  ''' accede allo spessore esterno dell'elica
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property SpessoreEsternoElica() As Double
    Get
      Return Me.m_see
    End Get
    Set(ByVal value As Double)
      Me.m_see = value
    End Set
  End Property

  ''' <summary>
  ''' accede al passo dell'elica
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property PassoElica() As Double
    Get
      Return Me.m_pe
    End Get
    Set(ByVal value As Double)
      Me.m_pe = value
    End Set
  End Property

  ''' <summary>
  ''' accede al colore
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Colore() As Drawing.Color
    Get
      Return m_cl
    End Get
    Set(ByVal value As Drawing.Color)
      Me.m_cl = value
    End Set
  End Property

  ''' <summary>
  ''' ritorna l'area in m2
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function AreaFusto() As Double

    ' The inner diameter goes first and the outer second. Both are passed as stored, without
    ' checking their order.
    Return G2d.AreaCorona(m_dfi, m_dfe)

  End Function

  ''' <summary>
  ''' ritorna il momento d'inerzia in m4
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function MomJFusto() As Double

    ' This uses the same argument order as AreaFusto.
    Return G2d.MomJCorona(m_dfi, m_dfe)

  End Function

  ''' <summary>
  ''' ritorna il modulo di resistenza elastico in m3
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ModWelFusto() As Double

    ' Elastic section modulus is W = J / y, with y half the outer diameter. With J 0.001 and dfe
    ' 0.5, y is 0.25 and W is 0.004.
    Dim J As Double = MomJFusto()
    Dim y As Double = 0.5 * m_dfe

    ' A zero or negative outer diameter returns 0 rather than dividing a Double by zero, which
    ' would give Infinity or NaN.
    If y > 0 Then
      Return J / y
    Else
      Return 0
    End If

  End Function

  ''' <summary>
  ''' ritorna l'area lorda in m2
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function AreaLorda() As Double

    ' The helix counts only when the pitch, both helix thicknesses and the helix diameter are
    ' positive. Then the gross area is the circle of the helix diameter; a zero or negative value
    ' in any of the four falls back to the circle of the shaft outer diameter.
    If m_pe > 0 AndAlso m_sei > 0 AndAlso m_see > 0 AndAlso m_dee > 0 Then
      Return G2d.AreaCerchio(m_dee)
    Else
      Return G2d.AreaCerchio(m_dfe)
    End If

  End Function

  ''' <summary>
  ''' Returns a separate instance built through the copy constructor, typed as the base class.
  ''' </summary>
  Public Overrides Function Clone() As CtlElemento

    Return New CtlTuboConElicaPalo(Me)

  End Function

  ''' <summary>
  ''' Override del metodo Equals
  ''' </summary>
  ''' <param name="obj"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides Overloads Function Equals(ByVal obj As Object) As Boolean
    ' If parameter is null return false.
    If (Not MyBase.Equals(obj)) Then Return False
    ' The base comparison runs before this check, so it is also handed Nothing.
    If (obj Is Nothing) Then Return False

    ' If parameter cannot be cast to CtlTuboConElicaPalo return false.
    Dim elem As CtlTuboConElicaPalo = TryCast(obj, CtlTuboConElicaPalo)
    ' An element of another type is never equal, even when the base parts match.
    If (elem Is Nothing) Then Return False

    ' Return true if the fields match:
    If (Me.m_nome <> elem.m_nome) Then Return False
    If (Me.m_note <> elem.m_note) Then Return False
    ' Dimensions are compared exactly, with no tolerance. Equal m_dfi and m_dfe imply an equal
    ' derived thickness.
    If (Me.m_lf <> elem.m_lf) Then Return False
    If (Me.m_dfi <> elem.m_dfi) Then Return False
    If (Me.m_dfe <> elem.m_dfe) Then Return False
    If (Me.m_dee <> elem.m_dee) Then Return False
    If (Me.m_sei <> elem.m_sei) Then Return False
    If (Me.m_see <> elem.m_see) Then Return False
    If (Me.m_pe <> elem.m_pe) Then Return False
    ' Colours are compared by ARGB, the same value that is written to XML.
    If (Me.m_cl.ToArgb <> elem.m_cl.ToArgb) Then Return False

    Return True
  End Function

  ''' <summary>
  ''' Operatore ==
  ''' </summary>
  ''' <param name="a"></param>
  ''' <param name="b"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Operator =(ByVal a As CtlTuboConElicaPalo, ByVal b As CtlTuboConElicaPalo) As Boolean
    ' A Nothing left operand equals only a Nothing right operand.
    If (a Is Nothing) Then Return (b Is Nothing)

    ' Return true if the fields match:
    Return a.Equals(b)
  End Operator

  ''' <summary>
  ''' Operatore !=
  ''' </summary>
  ''' <param name="a"></param>
  ''' <param name="b"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Operator <>(ByVal a As CtlTuboConElicaPalo, ByVal b As CtlTuboConElicaPalo) As Boolean
    ' This is the negation of =, so Nothing <> Nothing is False.
    Return Not (a = b)
  End Operator

  ''' <summary>
  ''' Scrive le variabili in formato Xml
  ''' </summary>
  ''' <param name="wrt"></param>
  ''' <remarks></remarks>
  Public Overrides Sub ConvertiInXml(wrt As System.Xml.XmlWriter, ns_uri As String)
    ' This element name must stay equal to the one checked in ConvertiDaXml and returned by
    ' NomeElementoXml.
    wrt.WriteStartElement("CtlTuboConElicaPalo", ns_uri)
    ' The version must be the first attribute written. ConvertiDaXml throws if the first
    ' attribute is not "versione" or its value is not "1.0".
    wrt.WriteAttributeString("versione", ns_uri, "1.0")
    wrt.WriteAttributeString("nome", ns_uri, Me.m_nome)
    wrt.WriteAttributeString("note", ns_uri, Me.m_note)
    wrt.WriteAttributeString("lf", ns_uri, XmlConvert.ToString(Me.m_lf))
    wrt.WriteAttributeString("dfi", ns_uri, XmlConvert.ToString(Me.m_dfi))
    wrt.WriteAttributeString("dfe", ns_uri, XmlConvert.ToString(Me.m_dfe))
    wrt.WriteAttributeString("dee", ns_uri, XmlConvert.ToString(Me.m_dee))
    wrt.WriteAttributeString("sei", ns_uri, XmlConvert.ToString(Me.m_sei))
    wrt.WriteAttributeString("see", ns_uri, XmlConvert.ToString(Me.m_see))
    wrt.WriteAttributeString("pe", ns_uri, XmlConvert.ToString(Me.m_pe))
    ' The colour is stored as a signed 32-bit ARGB integer and rebuilt with Color.FromArgb, so a
    ' colour name is not kept.
    wrt.WriteAttributeString("cl", ns_uri, XmlConvert.ToString(Me.m_cl.ToArgb))
    ' Base data goes after all attributes of this element. ConvertiDaXml reads it back only from
    ' child elements.
    MyBase.ConvertiInXml(wrt, ns_uri)
    wrt.WriteEndElement()
  End Sub

  ''' <summary>
  ''' Legge le variabili in formato Xml
  ''' </summary>
  ''' <param name="rdr"></param>
  ''' <remarks></remarks>
  Public Overrides Sub ConvertiDaXml(rdr As System.Xml.XmlReader, ns_uri As String)
    ' verifica che sia posizionato su di un tag Xml di tipo Element
    If (rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "CtlTuboConElicaPalo") Then Throw New ErrXmlConvNomeElementoException("CtlTuboConElicaPalo", rdr.LocalName)

    ' legge gli attributi
    If (Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione") Then Throw New ErrXmlConvAttributoMancanteException("CtlTuboConElicaPalo", "versione")

    ' legge la versione 
    If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("CtlTuboConElicaPalo", rdr.Value)
    ' The reader starts on "versione", which no case matches. Unknown attributes are skipped,
    ' and the order of the others is free. A missing attribute leaves the current value.
    Do
      ' aggiorna le variabili in base al contenuto
      Select Case rdr.LocalName
        Case "nome"
          Me.m_nome = rdr.Value
        Case "note"
          Me.m_note = rdr.Value
        Case "lf"
          Me.m_lf = XmlConvert.ToDouble(rdr.Value)
        Case "dfi"
          Me.m_dfi = XmlConvert.ToDouble(rdr.Value)
        Case "dfe"
          ' This is assigned directly, not through SpessoreFusto, so reading dfi and dfe in
          ' either order gives the same result.
          Me.m_dfe = XmlConvert.ToDouble(rdr.Value)
        Case "dee"
          Me.m_dee = XmlConvert.ToDouble(rdr.Value)
        Case "sei"
          Me.m_sei = XmlConvert.ToDouble(rdr.Value)
        Case "see"
          Me.m_see = XmlConvert.ToDouble(rdr.Value)
        Case "pe"
          Me.m_pe = XmlConvert.ToDouble(rdr.Value)
        Case "cl"
          ' XmlConvert.ToInt32 throws on text outside the Int32 range; any Int32 is accepted as
          ' ARGB.
          Me.m_cl = Drawing.Color.FromArgb(XmlConvert.ToInt32(rdr.Value))
      End Select
    Loop While rdr.MoveToNextAttribute()

    ' si riporta nella posizione dell'elemento
    rdr.MoveToElement()

    ' memorizza la profondità corrente
    Dim depth As Integer = rdr.Depth

    ' passa all'elemento successivo
    rdr.Read()

    ' esce subito se llo stato non è più dentro l'elemento iniziale
    If rdr.Depth <= depth Then Exit Sub

    ' ciclo di lettura fino alla fine dell'elemento
    Do While rdr.Depth > depth

      ' esamina i nodi di tipo Element... gli altri vengono ignorati
      If rdr.NodeType = XmlNodeType.Element Then

        ' legge le variabili della classe base
        MyBase.ConvertiDaXml(rdr, ns_uri)

        ' esce il rdr da un tag di livello inferiore
        XmlConv.XmlEsciDaElemento(rdr, depth)
      End If

      ' passa all'Element successivo
      rdr.Read()
    Loop

  End Sub

  ''' <summary>
  ''' Ritorna il nme dell'elemento xml che lo rappresenta
  ''' </summary>
  ''' <param name="ns_prefix">prefisso associato al namespace xml</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overloads Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
    ' A Nothing or empty prefix gives the bare name; prefix "p" gives "p:CtlTuboConElicaPalo".
    If String.IsNullOrEmpty(ns_prefix) Then
      Return "CtlTuboConElicaPalo"
    Else
      Return ns_prefix & ":" & "CtlTuboConElicaPalo"
    End If
  End Function

#Region " Classi innestate usate per l'ordinamento della Lista "

  ''' <summary> Classe per il confronto, per ordine crescente di Nome </summary>
  Public Class ConfrontaPerNomeCres
    Implements IComparer, IComparer(Of CtlTuboConElicaPalo)

    ''' <summary>
    ''' Nothing sorts before any instance. An object of another type makes CType throw
    ''' InvalidCastException.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

      ' null è il più piccolo
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return 1

      ' chiama la funzione sotto
      Return Compare(CType(x, CtlTuboConElicaPalo), CType(y, CtlTuboConElicaPalo))

    End Function

    ''' <summary>
    ''' There is no Nothing check here, so a direct call with a Nothing element throws
    ''' NullReferenceException. Names use the VB string operators, so Option Compare decides case
    ''' sensitivity.
    ''' </summary>
    Public Function Compare(ByVal x As CtlTuboConElicaPalo, ByVal y As CtlTuboConElicaPalo) As Integer Implements IComparer(Of CtlTuboConElicaPalo).Compare

      If x.m_nome < y.m_nome Then Return -1
      If x.m_nome > y.m_nome Then Return 1
      Return 0  ' identici

    End Function

  End Class

  ''' <summary> Classe per il confronto, per ordine decrescente di Nome </summary>
  Public Class ConfrontaPerNomeDecr
    Implements IComparer, IComparer(Of CtlTuboConElicaPalo)

    ''' <summary>
    ''' Nothing still sorts first here; only non-null elements are reversed.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

      ' null è il più piccolo
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return 1

      ' chiama la funzione sotto
      Return Compare(CType(x, CtlTuboConElicaPalo), CType(y, CtlTuboConElicaPalo))

    End Function

    Public Function Compare(ByVal x As CtlTuboConElicaPalo, ByVal y As CtlTuboConElicaPalo) As Integer Implements IComparer(Of CtlTuboConElicaPalo).Compare

      ' The signs are swapped with respect to ConfrontaPerNomeCres.
      If x.m_nome < y.m_nome Then Return 1
      If x.m_nome > y.m_nome Then Return -1
      Return 0  ' identici

    End Function

  End Class

  ''' <summary> Classe per il confronto, per ordine crescente di DiametroEsternoFusto </summary>
  Public Class ConfrontaPerDiametroEsternoFustoCres
    Implements IComparer, IComparer(Of CtlTuboConElicaPalo)

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

      ' null è il più piccolo
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return 1

      ' chiama la funzione sotto
      Return Compare(CType(x, CtlTuboConElicaPalo), CType(y, CtlTuboConElicaPalo))

    End Function

    Public Function Compare(ByVal x As CtlTuboConElicaPalo, ByVal y As CtlTuboConElicaPalo) As Integer Implements IComparer(Of CtlTuboConElicaPalo).Compare

      ' A NaN outer diameter is neither smaller nor greater, so it compares equal to every
      ' value.
      If x.m_dfe < y.m_dfe Then Return -1
      If x.m_dfe > y.m_dfe Then Return 1
      Return 0  ' identici

    End Function

  End Class

  ''' <summary> Classe per il confronto, per ordine decrescente di DiametroEsternoFusto </summary>
  Public Class ConfrontaPerDiametroEsternoFustoDecr
    Implements IComparer, IComparer(Of CtlTuboConElicaPalo)

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

      ' null è il più piccolo
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return 1

      ' chiama la funzione sotto
      Return Compare(CType(x, CtlTuboConElicaPalo), CType(y, CtlTuboConElicaPalo))

    End Function

    Public Function Compare(ByVal x As CtlTuboConElicaPalo, ByVal y As CtlTuboConElicaPalo) As Integer Implements IComparer(Of CtlTuboConElicaPalo).Compare

      ' The signs are swapped with respect to ConfrontaPerDiametroEsternoFustoCres.
      If x.m_dfe < y.m_dfe Then Return 1
      If x.m_dfe > y.m_dfe Then Return -1
      Return 0  ' identici

    End Function

  End Class

  ''' <summary> Classe per il confronto, per ordine crescente di DiametroEsternoElica </summary>
  Public Class ConfrontaPerDiametroEsternoElicaCres
    Implements IComparer, IComparer(Of CtlTuboConElicaPalo)

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

      ' null è il più piccolo
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return 1

      ' chiama la funzione sotto
      Return Compare(CType(x, CtlTuboConElicaPalo), CType(y, CtlTuboConElicaPalo))

    End Function

    Public Function Compare(ByVal x As CtlTuboConElicaPalo, ByVal y As CtlTuboConElicaPalo) As Integer Implements IComparer(Of CtlTuboConElicaPalo).Compare

      ' Elements without a helix are sorted by this diameter too, whatever AreaLorda decides for
      ' them.
      If x.m_dee < y.m_dee Then Return -1
      If x.m_dee > y.m_dee Then Return 1
      Return 0  ' identici

    End Function

  End Class

  ''' <summary> Classe per il confronto, per ordine decrescente di DiametroEsternoElica </summary>
  Public Class ConfrontaPerDiametroEsternoElicaDecr
    Implements IComparer, IComparer(Of CtlTuboConElicaPalo)

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

      ' null è il più piccolo
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return 1

      ' chiama la funzione sotto
      Return Compare(CType(x, CtlTuboConElicaPalo), CType(y, CtlTuboConElicaPalo))

    End Function

    Public Function Compare(ByVal x As CtlTuboConElicaPalo, ByVal y As CtlTuboConElicaPalo) As Integer Implements IComparer(Of CtlTuboConElicaPalo).Compare

      ' The signs are swapped with respect to ConfrontaPerDiametroEsternoElicaCres; a NaN
      ' diameter still compares equal to everything.
      If x.m_dee < y.m_dee Then Return 1
      If x.m_dee > y.m_dee Then Return -1
      Return 0  ' identici

    End Function

  End Class

#End Region

End Class
