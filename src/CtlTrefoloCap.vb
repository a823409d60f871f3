' Holds a CtlElemento entry made of a name, notes, a nominal diameter, a nominal area and a
' colour, with copy, equality, sorting and XML persistence. Saving writes the fields as attributes
' of one element and nests the base data inside it. Loading checks the element name and version,
' assigns the attributes, then gives the first child element to the base reader. The nested
' comparers order collections by name, diameter or stored area, ascending or descending.
Imports System.Windows.Forms
Imports System.Xml

<Serializable()> _
Public NotInheritable Class CtlTrefoloCap
  Inherits CtlElemento

  ''' <summary>
  ''' Forwards to the base comparison, so typed callers get the CtlElemento ordering unchanged.
  ''' </summary>
  Protected Friend Shared Overloads Function ConfrontaPerNumeroScelteCres(ByVal x As CtlTrefoloCap, ByVal y As CtlTrefoloCap) As Integer
    Return CtlElemento.ConfrontaPerNumeroScelteCres(x, y)
  End Function

  Protected Friend Shared Overloads Function ConfrontaPerNumeroScelteDecr(ByVal x As CtlTrefoloCap, ByVal y As CtlTrefoloCap) As Integer
    Return CtlElemento.ConfrontaPerNumeroScelteDecr(x, y)
  End Function

  Protected Friend Shared Overloads Function ConfrontaPerDataUltimaSceltaCres(ByVal x As CtlTrefoloCap, ByVal y As CtlTrefoloCap) As Integer
    Return CtlElemento.ConfrontaPerDataUltimaSceltaCres(x, y)
  End Function

  Protected Friend Shared Overloads Function ConfrontaPerDataUltimaSceltaDecr(ByVal x As CtlTrefoloCap, ByVal y As CtlTrefoloCap) As Integer
    Return CtlElemento.ConfrontaPerDataUltimaSceltaDecr(x, y)
  End Function

  ''' <summary>
  ''' Defaults are empty strings, zero measures and blue. ConvertiDaXml keeps these for any
  ''' attribute the XML lacks.
  ''' </summary>
  Public Sub New()
    MyBase.New()
    m_nome = String.Empty
    m_note = String.Empty
    m_dn = 0
    m_an = 0
    m_cl = Drawing.Color.Blue
  End Sub

  ''' <summary>
  ''' Base data comes from the implicit parameterless base constructor. No argument is validated.
  ''' </summary>
  Public Sub New(ByVal nome As String, ByVal note As String, ByVal dn As Double, ByVal an As Double, ByVal cl As Drawing.Color)
    m_nome = nome
    m_note = note
    m_dn = dn
    m_an = an
    m_cl = cl
  End Sub

  ''' <summary>
  ''' Base fields are copied through MyBase.New(o) before the local fields, so the copy matches o in
  ''' everything Equals checks.
  ''' </summary>
  Public Sub New(ByVal o As CtlTrefoloCap)
    MyBase.New(o)
    m_nome = o.m_nome
    m_note = o.m_note
    m_dn = o.m_dn
    m_an = o.m_an
    m_cl = o.m_cl
  End Sub

  ''' <summary>
  ''' Builds an independent object through the copy constructor, so later changes to either side do
  ''' not affect the other.
  ''' </summary>
  Public Overrides Function Clone() As CtlElemento
    Clone = New CtlTrefoloCap(Me)
  End Function

  ''' <summary>
  ''' Fails fast on base inequality, then compares each field. Exact double comparison means 0.1 +
  ''' 0.2 and 0.3 count as different diameters.
  ''' </summary>
  Public Overrides Function Equals(ByVal obj As Object) As Boolean
    If Not MyBase.Equals(obj) Then Return False
    If obj Is Nothing Then Return False
    If Not TypeOf obj Is CtlTrefoloCap Then Return False
    With DirectCast(obj, CtlTrefoloCap)
      If m_nome <> .m_nome Then Return False
      If m_note <> .m_note Then Return False
      If m_dn <> .m_dn Then Return False
      If m_an <> .m_an Then Return False
      If m_cl.ToArgb <> .m_cl.ToArgb Then Return False
    End With
    Return True
  End Function

  ''' <summary>
  ''' A Nothing left operand equals only a Nothing right operand, so Nothing &lt;&gt; Nothing
  ''' is False.
  ''' </summary>
  Public Shared Operator =(ByVal a As CtlTrefoloCap, ByVal b As CtlTrefoloCap) As Boolean
    ' A Nothing left operand is equal only to Nothing. Otherwise Equals decides, and Equals
    ' returns False for a Nothing right operand.
    If (a Is Nothing) Then Return (b Is Nothing)
    Return a.Equals(b)
  End Operator

  Public Shared Operator <>(ByVal a As CtlTrefoloCap, ByVal b As CtlTrefoloCap) As Boolean
    Return Not a = b
  End Operator

  Public Overrides Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String)
    wrt.WriteStartElement("CtlTrefoloCap", ns_uri)
    ' Written first on purpose, because the reader requires versione as the very first attribute.
    wrt.WriteAttributeString("versione", ns_uri, "1.0")
    wrt.WriteAttributeString("nome", ns_uri, m_nome)
    wrt.WriteAttributeString("note", ns_uri, m_note)
    wrt.WriteAttributeString("dn", ns_uri, XmlConvert.ToString(m_dn))
    wrt.WriteAttributeString("an", ns_uri, XmlConvert.ToString(m_an))
    ' The colour is stored as one signed 32-bit ARGB integer, alpha in the top byte, so an opaque
    ' colour appears as a negative number. Color.FromArgb restores it.
    wrt.WriteAttributeString("cl", ns_uri, XmlConvert.ToString(m_cl.ToArgb))
    ' Must come after the attribute writes, since attributes cannot follow element content in
    ' XmlWriter.
    MyBase.ConvertiInXml(wrt, ns_uri)
    wrt.WriteEndElement()
  End Sub

  Public Overrides Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String)
    ' Throws unless the reader is positioned on a CtlTrefoloCap start element.
    If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "CtlTrefoloCap" Then Throw New ErrXmlConvNomeElementoException("CtlTrefoloCap", rdr.LocalName)
    If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("CtlTrefoloCap", "versione")
    ' Only the exact text "1.0" is accepted, and a mismatch throws before any field changes.
    If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("CtlTrefoloCap", rdr.Value)
    ' Reads each remaining attribute in whatever order it appears. Duplicates are not possible in
    ' well-formed XML, and unknown names are skipped.
    Do While rdr.MoveToNextAttribute
      Select Case rdr.LocalName
        Case "nome"
          m_nome = rdr.Value
        Case "note"
          m_note = rdr.Value
        Case "dn"
          m_dn = XmlConvert.ToDouble(rdr.Value)
        Case "an"
          m_an = XmlConvert.ToDouble(rdr.Value)
        Case "cl"
          m_cl = Drawing.Color.FromArgb(XmlConvert.ToInt32(rdr.Value))
      End Select
    Loop

    ' Leaves the attribute list so depth and reading refer to the element itself. hMe is the level
    ' that marks the end of this element.
    rdr.MoveToElement()
    Dim hMe As Integer = rdr.Depth
    rdr.Read()
    ' Handles both an empty element and one with no content, because the next node is then at or
    ' above hMe.
    If rdr.Depth <= hMe Then Exit Sub

    ' Only the first child element is treated as base data, and text or whitespace before it is
    ' skipped. XmlEsciDaElemento is then given hMe.
    Do
      If rdr.NodeType = XmlNodeType.Element Then
        MyBase.ConvertiDaXml(rdr, ns_uri)
        XmlConv.XmlEsciDaElemento(rdr, hMe)
        Exit Do
      End If
      rdr.Read()
      If rdr.Depth <= hMe Then Exit Do
    Loop
  End Sub

  Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
    ' Returns "CtlTrefoloCap" for Nothing or an empty prefix. For prefix "t" it returns
    ' "t:CtlTrefoloCap".
    If String.IsNullOrEmpty(ns_prefix) Then
      NomeElementoXml = "CtlTrefoloCap"
    Else
      NomeElementoXml = ns_prefix & ":" & "CtlTrefoloCap"
    End If
  End Function

#Region "Proprietà"

  Public Property Nome() As String
    Get
      Return m_nome
    End Get
    Set(ByVal val As String)
      m_nome = val
    End Set
  End Property
  Private m_nome As String

  Public Property Note() As String
    Get
      Return m_note
    End Get
    Set(ByVal val As String)
      m_note = val
    End Set
  End Property
  Private m_note As String

  Public Property DiametroNominale() As Double
    Get
      Return m_dn
    End Get
    Set(ByVal val As Double)
      m_dn = val
    End Set
  End Property
  Private m_dn As Double

  Public Property AreaNominale() As Double
    Get
      Return m_an
    End Get
    Set(ByVal val As Double)
      m_an = val
    End Set
  End Property
  Private m_an As Double

  Public Property Colore() As Drawing.Color
    Get
      Return m_cl
    End Get
    Set(ByVal val As Drawing.Color)
      m_cl = val
    End Set
  End Property
  Private m_cl As Drawing.Color

  ''' <summary>
  ''' Gives the circle area pi·d²/4, so d = 4 gives 12.566…. Any diameter not above Double.Epsilon,
  ''' including negatives, yields 0.
  ''' </summary>
  Public Function AreaDaDiametroNominale() As Double
    If m_dn <= Double.Epsilon Then
      AreaDaDiametroNominale = 0
    Else
      AreaDaDiametroNominale = (m_dn * m_dn * Math.PI) / 4
    End If
  End Function

  ''' <summary>
  ''' Gives d = sqrt(4a/pi), so a = 12.566… gives 4, the inverse of AreaDaDiametroNominale. Zero or
  ''' negative areas yield 0 instead of NaN.
  ''' </summary>
  Public Function DiametroDaAreaNominale() As Double
    If m_an <= Double.Epsilon Then
      DiametroDaAreaNominale = 0
    Else
      DiametroDaAreaNominale = Math.Sqrt((4 * m_an) / Math.PI)
    End If
  End Function

  ''' <summary>
  ''' Declared Shadows so this comparer replaces any inherited member with the same name.
  ''' </summary>
  Public Shadows Class ConfrontaPerNomeCres
    Implements System.Collections.IComparer
    Implements System.Collections.Generic.IComparer(Of CtlTrefoloCap)
    ''' <summary>
    ''' Nothing is ordered before any object, and two Nothing arguments are equal. Non-Nothing
    ''' arguments must be CtlTrefoloCap, or DirectCast throws.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return +1
      Compare = Compare(DirectCast(x, CtlTrefoloCap), DirectCast(y, CtlTrefoloCap))
    End Function

    ''' <summary>
    ''' Reads fields directly, so both arguments must be non-Nothing. The string comparison depends
    ''' on the project's Option Compare setting.
    ''' </summary>
    Public Function Compare(ByVal x As CtlTrefoloCap, ByVal y As CtlTrefoloCap) As Integer Implements IComparer(Of CtlTrefoloCap).Compare
      If x.m_nome < y.m_nome Then Return -1
      If x.m_nome > y.m_nome Then Return +1
      Return 0
    End Function
  End Class

  ''' <summary>
  ''' Inverts only the name ordering, because Nothing is still placed first by the object version.
  ''' </summary>
  Public Shadows Class ConfrontaPerNomeDecr
    Implements System.Collections.IComparer
    Implements System.Collections.Generic.IComparer(Of CtlTrefoloCap)
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return +1
      Compare = Compare(DirectCast(x, CtlTrefoloCap), DirectCast(y, CtlTrefoloCap))
    End Function

    Public Function Compare(ByVal x As CtlTrefoloCap, ByVal y As CtlTrefoloCap) As Integer Implements IComparer(Of CtlTrefoloCap).Compare
      If x.m_nome < y.m_nome Then Return +1
      If x.m_nome > y.m_nome Then Return -1
      Return 0
    End Function
  End Class

  Public Class ConfrontaPerDiametroNominaleCres
    Implements System.Collections.IComparer
    Implements System.Collections.Generic.IComparer(Of CtlTrefoloCap)
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return +1
      Compare = Compare(DirectCast(x, CtlTrefoloCap), DirectCast(y, CtlTrefoloCap))
    End Function

    Public Function Compare(ByVal x As CtlTrefoloCap, ByVal y As CtlTrefoloCap) As Integer Implements IComparer(Of CtlTrefoloCap).Compare
      If x.m_dn < y.m_dn Then Return -1
      If x.m_dn > y.m_dn Then Return +1
      Return 0
    End Function
  End Class

  ''' <summary>
  ''' Signs are swapped relative to the ascending comparer, and NaN diameters compare as equal to
  ''' anything.
  ''' </summary>
  Public Class ConfrontaPerDiametroNominaleDecr
    Implements System.Collections.IComparer
    Implements System.Collections.Generic.IComparer(Of CtlTrefoloCap)
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return +1
      Compare = Compare(DirectCast(x, CtlTrefoloCap), DirectCast(y, CtlTrefoloCap))
    End Function

    Public Function Compare(ByVal x As CtlTrefoloCap, ByVal y As CtlTrefoloCap) As Integer Implements IComparer(Of CtlTrefoloCap).Compare
      If x.m_dn < y.m_dn Then Return +1
      If x.m_dn > y.m_dn Then Return -1
      Return 0
    End Function
  End Class

  ''' <summary>
  ''' Orders by the stored m_an value, which need not match the area derived from the diameter.
  ''' </summary>
  Public Class ConfrontaPerAreaNominaleCres
    Implements System.Collections.IComparer
    Implements System.Collections.Generic.IComparer(Of CtlTrefoloCap)
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return +1
      Compare = Compare(DirectCast(x, CtlTrefoloCap), DirectCast(y, CtlTrefoloCap))
    End Function

    Public Function Compare(ByVal x As CtlTrefoloCap, ByVal y As CtlTrefoloCap) As Integer Implements IComparer(Of CtlTrefoloCap).Compare
      If x.m_an < y.m_an Then Return -1
      If x.m_an > y.m_an Then Return +1
      Return 0
    End Function
  End Class

  Public Class ConfrontaPerAreaNominaleDecr
    Implements System.Collections.IComparer
    Implements System.Collections.Generic.IComparer(Of CtlTrefoloCap)
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
      If x Is Nothing AndAlso y Is Nothing Then Return 0
      If x Is Nothing Then Return -1
      If y Is Nothing Then Return +1
      Compare = Compare(DirectCast(x, CtlTrefoloCap), DirectCast(y, CtlTrefoloCap))
    End Function

    Public Function Compare(ByVal x As CtlTrefoloCap, ByVal y As CtlTrefoloCap) As Integer Implements IComparer(Of CtlTrefoloCap).Compare
      If x.m_an < y.m_an Then Return +1
      If x.m_an > y.m_an Then Return -1
      Return 0
    End Function
  End Class

#End Region
End Class
