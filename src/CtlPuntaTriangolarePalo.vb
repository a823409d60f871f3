Imports System.Xml

''' <summary>
''' Elemento di Palo che rappresenta una PuntaTriangolarePalo
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public NotInheritable Class CtlPuntaTriangolarePalo
  Inherits CtlElemento

  ''' <summary>
  ''' Defaults for an instance built with no arguments are an empty name and notes, zero
  ''' dimensions and blue. ConvertiDaXml keeps these for any attribute that is absent.
  ''' </summary>
  Private m_nome As String = String.Empty            ' Memorizza il nome di PuntaTriangolarePalo
  Private m_note As String = String.Empty            ' Memorizza le note di PuntaTriangolarePalo
  Private m_al As Double = 0          ' Memorizza l'altezza di PuntaTriangolarePalo
  Private m_la As Double = 0          ' Memorizza la larghezza di PuntaTriangolarePalo
  Private m_sp As Double = 0          ' Memorizza lo spessore di PuntaTriangolarePalo
  ''' <summary>
  ''' The colour is written to XML and compared in Equals only through its ARGB value. A named
  ''' colour and an unnamed one with the same ARGB therefore count as equal.
  ''' </summary>
  Private m_cl As Drawing.Color = System.Drawing.Color.Blue       ' memorizza il colore di PuntaTriangolarePalo

#Region " Metodi Shared richiamati in End_Load della Lista "

  ''' <summary>
  ''' These hide the base comparisons with a signature typed on this class and only delegate to
  ''' the base. Ordering by number of choices and by last-choice date is therefore the base one.
  ''' </summary>
  Protected Friend Shared Shadows Function ConfrontaPerNumeroScelteCres(ByVal x As CtlPuntaTriangolarePalo, ByVal y As CtlPuntaTriangolarePalo) As Integer
    Return CtlElemento.ConfrontaPerNumeroScelteCres(x, y)
  End Function

  Protected Friend Shared Shadows Function ConfrontaPerNumeroScelteDecr(ByVal x As CtlPuntaTriangolarePalo, ByVal y As CtlPuntaTriangolarePalo) As Integer
    Return CtlElemento.ConfrontaPerNumeroScelteDecr(x, y)
  End Function

  Protected Friend Shared Shadows Function ConfrontaPerDataUltimaSceltaCres(ByVal x As CtlPuntaTriangolarePalo, ByVal y As CtlPuntaTriangolarePalo) As Integer
    Return CtlElemento.ConfrontaPerDataUltimaSceltaCres(x, y)
  End Function

  Protected Friend Shared Shadows Function ConfrontaPerDataUltimaSceltaDecr(ByVal x As CtlPuntaTriangolarePalo, ByVal y As CtlPuntaTriangolarePalo) As Integer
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
  ''' <param name="al">massima altezza</param>
  ''' <param name="la"></param>
  ''' <param name="sp"></param>
  ''' <param name="cl">colore</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal nome As String, _
                 ByVal note As String, _
                 ByVal al As Double, _
                 ByVal la As Double, _
                 ByVal sp As Double, _
                 ByVal cl As Drawing.Color)

    ' The base part is built by its parameterless constructor here; only the copy constructor
    ' copies base state. Values are stored as given, with no check on sign or Nothing.
    m_nome = nome
    m_note = note
    m_al = al
    m_la = la
    m_sp = sp
    m_cl = cl

  End Sub

  ''' <summary>
  ''' Costruttore di copia
  ''' </summary>
  ''' <param name="o"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal o As CtlPuntaTriangolarePalo)

    ' Base state is copied first, then the fields of this class. o must not be Nothing, since
    ' its fields are read directly.
    MyBase.New(o)

    Me.m_nome = o.m_nome
    Me.m_note = o.m_note
    Me.m_al = o.m_al
    Me.m_la = o.m_la
    Me.m_sp = o.m_sp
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
  ''' accede all'altezza
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Altezza() As Double
    Get
      Return Me.m_al
    End Get
    Set(ByVal value As Double)
      Me.m_al = value
    End Set
  End Property

  ''' <summary>
  ''' accede alla larghezza
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Larghezza() As Double
    Get
      Return Me.m_la
    End Get
    Set(ByVal value As Double)
      Me.m_la = value
    End Set
  End Property

  ''' <summary>
  ''' accede allo spessore
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Property Spessore() As Double
    Get
      Return Me.m_sp
    End Get
    Set(ByVal value As Double)
      Me.m_sp = value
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
  ''' ritorna il volume in m3
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function Volume() As Double

    ' This is the volume of a triangular prism: half base times height, times thickness. With al
    ' 2, la 0.6 and sp 0.3 the result is 0.5 × 2 × 0.6 × 0.3 = 0.18. The result is in m3 only if
    ' all three dimensions are in metres, and a negative dimension gives a negative volume.
    Return 0.5 * m_al * m_la * m_sp

  End Function

  ''' <summary>
  ''' Returns a separate instance built through the copy constructor, typed as the base class.
  ''' </summary>
  Public Overrides Function Clone() As CtlElemento

    Return New CtlPuntaTriangolarePalo(Me)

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

    ' If parameter cannot be cast to CtlPuntaTriangolarePalo return false.
    Dim elem As CtlPuntaTriangolarePalo = TryCast(obj, CtlPuntaTriangolarePalo)
    ' An element of another type is never equal, even when the base parts match.
    If (elem Is Nothing) Then Return False

    ' Return true if the fields match:
    If (Me.m_nome <> elem.m_nome) Then Return False
    If (Me.m_note <> elem.m_note) Then Return False
    ' Dimensions are compared exactly, with no tolerance.
    If (Me.m_al <> elem.m_al) Then Return False
    If (Me.m_la <> elem.m_la) Then Return False
    If (Me.m_sp <> elem.m_sp) Then Return False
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
  Public Shared Operator =(ByVal a As CtlPuntaTriangolarePalo, ByVal b As CtlPuntaTriangolarePalo) As Boolean
    ' A Nothing left operand equals only a Nothing right operand, so Nothing = Nothing is True
    ' and Nothing <> Nothing is False.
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
  Public Shared Operator <>(ByVal a As CtlPuntaTriangolarePalo, ByVal b As CtlPuntaTriangolarePalo) As Boolean
    ' This is defined as the negation of =, so it follows the same Nothing rule.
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
    wrt.WriteStartElement("CtlPuntaTriangolarePalo", ns_uri)
    ' The version must be the first attribute written. ConvertiDaXml throws if the first
    ' attribute is not "versione" or its value is not "1.0".
    wrt.WriteAttributeString("versione", ns_uri, "1.0")
    wrt.WriteAttributeString("nome", ns_uri, Me.m_nome)
    wrt.WriteAttributeString("note", ns_uri, Me.m_note)
    wrt.WriteAttributeString("al", ns_uri, XmlConvert.ToString(Me.m_al))
    wrt.WriteAttributeString("la", ns_uri, XmlConvert.ToString(Me.m_la))
    wrt.WriteAttributeString("sp", ns_uri, XmlConvert.ToString(Me.m_sp))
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
    If (rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "CtlPuntaTriangolarePalo") Then Throw New ErrXmlConvNomeElementoException("CtlPuntaTriangolarePalo", rdr.LocalName)

    ' legge gli attributi
    If (Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione") Then Throw New ErrXmlConvAttributoMancanteException("CtlPuntaTriangolarePalo", "versione")

    ' legge la versione 
    If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("CtlPuntaTriangolarePalo", rdr.Value)
    ' The reader starts on "versione", which no case matches. Unknown attributes are skipped and
    ' missing ones leave the current value, so reading into an existing instance keeps old
    ' values for absent attributes.
    Do
      ' aggiorna le variabili in base al contenuto
      Select Case rdr.LocalName
        Case "nome"
          Me.m_nome = rdr.Value
        Case "note"
          Me.m_note = rdr.Value
        Case "al"
          Me.m_al = XmlConvert.ToDouble(rdr.Value)
        Case "la"
          Me.m_la = XmlConvert.ToDouble(rdr.Value)
        Case "sp"
          Me.m_sp = XmlConvert.ToDouble(rdr.Value)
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
    ' A Nothing or empty prefix gives the bare name; prefix "p" gives
    ' "p:CtlPuntaTriangolarePalo".
    If String.IsNullOrEmpty(ns_prefix) Then
      Return "CtlPuntaTriangolarePalo"
    Else
      Return ns_prefix & ":" & "CtlPuntaTriangolarePalo"
    End If
  End Function

#Region " Classi innestate usate per l'ordinamento della Lista "

  ''' <summary> Classe per il confronto, per ordine crescente di Nome </summary>
  Public Class ConfrontaPerNomeCres
    Implements IComparer, IComparer(Of CtlPuntaTriangolarePalo)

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
      Return Compare(CType(x, CtlPuntaTriangolarePalo), CType(y, CtlPuntaTriangolarePalo))

    End Function

    ''' <summary>
    ''' There is no Nothing check here, so a direct call with a Nothing element throws
    ''' NullReferenceException. Names use the VB string operators: the Option Compare setting
    ''' decides case sensitivity, and a Nothing name counts as an empty string.
    ''' </summary>
    Public Function Compare(ByVal x As CtlPuntaTriangolarePalo, ByVal y As CtlPuntaTriangolarePalo) As Integer Implements IComparer(Of CtlPuntaTriangolarePalo).Compare

      If x.m_nome < y.m_nome Then Return -1
      If x.m_nome > y.m_nome Then Return 1
      Return 0  ' identici

    End Function

  End Class

  ''' <summary> Classe per il confronto, per ordine decrescente di Nome </summary>
  Public Class ConfrontaPerNomeDecr
    Implements IComparer, IComparer(Of CtlPuntaTriangolarePalo)

    ''' <summary>
    ''' Nothing still sorts first here; only non-null elements are reversed.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

      ' null è il più piccolo
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return 1

      ' chiama la funzione sotto
      Return Compare(CType(x, CtlPuntaTriangolarePalo), CType(y, CtlPuntaTriangolarePalo))

    End Function

    Public Function Compare(ByVal x As CtlPuntaTriangolarePalo, ByVal y As CtlPuntaTriangolarePalo) As Integer Implements IComparer(Of CtlPuntaTriangolarePalo).Compare

      ' The signs are swapped with respect to ConfrontaPerNomeCres.
      If x.m_nome < y.m_nome Then Return 1
      If x.m_nome > y.m_nome Then Return -1
      Return 0  ' identici

    End Function

  End Class

  ''' <summary> Classe per il confronto, per ordine crescente di Altezza </summary>
  Public Class ConfrontaPerAltezzaCres
    Implements IComparer, IComparer(Of CtlPuntaTriangolarePalo)

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

      ' null è il più piccolo
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return 1

      ' chiama la funzione sotto
      Return Compare(CType(x, CtlPuntaTriangolarePalo), CType(y, CtlPuntaTriangolarePalo))

    End Function

    Public Function Compare(ByVal x As CtlPuntaTriangolarePalo, ByVal y As CtlPuntaTriangolarePalo) As Integer Implements IComparer(Of CtlPuntaTriangolarePalo).Compare

      ' A NaN height is neither smaller nor greater, so it compares equal to every value.
      If x.m_al < y.m_al Then Return -1
      If x.m_al > y.m_al Then Return 1
      Return 0  ' identici

    End Function

  End Class

  ''' <summary> Classe per il confronto, per ordine decrescente di Altezza </summary>
  Public Class ConfrontaPerAltezzaDecr
    Implements IComparer, IComparer(Of CtlPuntaTriangolarePalo)

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

      ' null è il più piccolo
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return 1

      ' chiama la funzione sotto
      Return Compare(CType(x, CtlPuntaTriangolarePalo), CType(y, CtlPuntaTriangolarePalo))

    End Function

    Public Function Compare(ByVal x As CtlPuntaTriangolarePalo, ByVal y As CtlPuntaTriangolarePalo) As Integer Implements IComparer(Of CtlPuntaTriangolarePalo).Compare

      ' The signs are swapped with respect to ConfrontaPerAltezzaCres; a NaN height still
      ' compares equal to everything.
      If x.m_al < y.m_al Then Return 1
      If x.m_al > y.m_al Then Return -1
      Return 0  ' identici

    End Function

  End Class

  ''' <summary> Classe per il confronto, per ordine crescente di Larghezza </summary>
  Public Class ConfrontaPerLarghezzaCres
    Implements IComparer, IComparer(Of CtlPuntaTriangolarePalo)

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

      ' null è il più piccolo
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return 1

      ' chiama la funzione sotto
      Return Compare(CType(x, CtlPuntaTriangolarePalo), CType(y, CtlPuntaTriangolarePalo))

    End Function

    Public Function Compare(ByVal x As CtlPuntaTriangolarePalo, ByVal y As CtlPuntaTriangolarePalo) As Integer Implements IComparer(Of CtlPuntaTriangolarePalo).Compare

      ' The same NaN rule as for height applies to the width.
      If x.m_la < y.m_la Then Return -1
      If x.m_la > y.m_la Then Return 1
      Return 0  ' identici

    End Function

  End Class

  ''' <summary> Classe per il confronto, per ordine decrescente di Larghezza </summary>
  Public Class ConfrontaPerLarghezzaDecr
    Implements IComparer, IComparer(Of CtlPuntaTriangolarePalo)

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

      ' null è il più piccolo
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return 1

      ' chiama la funzione sotto
      Return Compare(CType(x, CtlPuntaTriangolarePalo), CType(y, CtlPuntaTriangolarePalo))

    End Function

    Public Function Compare(ByVal x As CtlPuntaTriangolarePalo, ByVal y As CtlPuntaTriangolarePalo) As Integer Implements IComparer(Of CtlPuntaTriangolarePalo).Compare

      If x.m_la < y.m_la Then Return 1
      If x.m_la > y.m_la Then Return -1
      Return 0  ' identici

    End Function

  End Class

#End Region

End Class
