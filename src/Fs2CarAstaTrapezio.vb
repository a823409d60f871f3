' Two twin value holders store, for a trapezoidal bar, a start value and an end value of an
' unknown. The first class holds the X unknown and the second the Y unknown, both as fractions of
' the bar length. Each can be built empty, from two numbers or as a copy, compared by value,
' cloned, and written to or read from one XML element whose attributes carry a version tag and
' both numbers. ConvertiInXml and ConvertiDaXml mirror each other: the writer emits "versione"
' first and the reader requires it as the first attribute, so a round trip restores the same
' values.
Imports System.Xml

''' <summary>
''' Valori caratteristici dell'asta in X
''' </summary>
<Serializable()> _
Public NotInheritable Class Fs2CarAstaTrapezioXLoc
    Implements ICloneable
    Implements IXmlConvertibile

    ''' <summary>
    ''' m_p0 and m_p1 back ValoreIniziale and ValoreFinale. They start at zero through the
    ''' parameterless constructor, and ConvertiDaXml overwrites them only for the attributes
    ''' actually present.
    ''' </summary>
    Private m_p0 As Double
    Private m_p1 As Double

    Public Sub New()
        MyClass.New(0.0, 0.0)
    End Sub

    Public Sub New(ByVal p0 As Double, ByVal p1 As Double)
        m_p0 = p0
        m_p1 = p1
    End Sub

    ''' <summary>
    ''' Copies the fields directly, so passing Nothing fails with a NullReferenceException when
    ''' f.m_p0 is read.
    ''' </summary>
    Public Sub New(ByVal f As Fs2CarAstaTrapezioXLoc)
        m_p0 = f.m_p0
        m_p1 = f.m_p1
    End Sub

    ''' <summary>
    ''' Valore iniziale dell'incognita X come frazione della lunghezza dell'asta
    ''' </summary>
    Public Property ValoreIniziale() As Double
        Get
            Return m_p0
        End Get
        Set(ByVal value As Double)
            m_p0 = value
        End Set
    End Property

    ''' <summary>
    ''' Valore finale dell'incognita X come frazione della lunghezza dell'asta
    ''' </summary>
    Public Property ValoreFinale() As Double
        Get
            Return m_p1
        End Get
        Set(ByVal value As Double)
            m_p1 = value
        End Set
    End Property

    ''' <summary>
    ''' This private explicit implementation gives ICloneable callers an Object, while code holding
    ''' the concrete type calls the typed Clone below.
    ''' </summary>
    Private Function CloneIf() As Object Implements System.ICloneable.Clone
        Return Me.Clone()
    End Function

    ''' <summary>
    ''' Copia identica
    ''' </summary>
    Public Function Clone() As Fs2CarAstaTrapezioXLoc
        Return New Fs2CarAstaTrapezioXLoc(m_p0, m_p1)
    End Function

    ''' <summary>
    ''' Both values are compared with exact Double equality, so 0.25 against 0.25000001 makes the
    ''' objects unequal. Nothing or an instance of any other type returns False.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        If TypeOf (obj) IsNot Fs2CarAstaTrapezioXLoc Then
            Return False
        End If
        Dim typed_obj As Fs2CarAstaTrapezioXLoc = DirectCast(obj, Fs2CarAstaTrapezioXLoc)
        If m_p0 <> typed_obj.m_p0 OrElse _
           m_p1 <> typed_obj.m_p1 Then _
            Return False
        Return True
    End Function

    Public Shared Operator =(ByVal a As Fs2CarAstaTrapezioXLoc, _
                             ByVal b As Fs2CarAstaTrapezioXLoc) As Boolean
        ' A Nothing left operand equals only a Nothing right operand, so <> returns False for
        ' two Nothing values.
        If (a Is Nothing) Then
            Return (b Is Nothing)
        End If
        ' Here a is not Nothing, and Equals returns False when b is Nothing.
        Return a.Equals(b)
    End Operator

    Public Shared Operator <>(ByVal a As Fs2CarAstaTrapezioXLoc, _
                              ByVal b As Fs2CarAstaTrapezioXLoc) As Boolean
        Return Not (a = b)
    End Operator

    ''' <summary>
    ''' Writes one element such as Fs2CarAstaTrapezioXLoc with versione="1.0" p0="0.25" p1="0.75",
    ''' each attribute in the ns_uri namespace. XmlConvert formats the numbers culture-invariantly,
    ''' so the decimal separator is always a dot.
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("Fs2CarAstaTrapezioXLoc", ns_uri)

        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        ' Proprieta': P0
        wrt.WriteAttributeString("p0", ns_uri, XmlConvert.ToString(m_p0))
        ' Proprieta': P1
        wrt.WriteAttributeString("p1", ns_uri, XmlConvert.ToString(m_p1))


        wrt.WriteEndElement()
    End Sub

    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        ' The reader must already be positioned on the element start, and the name is matched by
        ' LocalName only.
        If rdr.NodeType <> XmlNodeType.Element OrElse _
           rdr.LocalName <> "Fs2CarAstaTrapezioXLoc" Then
            Throw New ErrXmlConvNomeElementoException("Fs2CarAstaTrapezioXLoc", _
                                                      rdr.LocalName)
        End If

        ' versione
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("Fs2CarAstaTrapezioXLoc", _
                                                           "versione")
        End If
        ' The match is textual, so "1.00" throws ErrXmlConvVersioneException although it is
        ' numerically equal.
        If rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("Fs2CarAstaTrapezioXLoc", _
                                                  rdr.Value)
        End If

        Do While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "p0"
                    m_p0 = XmlConvert.ToDouble(rdr.Value)
                Case "p1"
                    m_p1 = XmlConvert.ToDouble(rdr.Value)
            End Select
        Loop

        ' Called while the reader is positioned on an attribute, Skip moves past the whole
        ' element, so the caller continues at the next sibling node.
        rdr.Skip()
    End Sub

    ''' <summary>
    ''' Builds the qualified element name: "ns" gives "ns:Fs2CarAstaTrapezioXLoc", while Nothing or
    ''' an empty prefix gives the bare name.
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "Fs2CarAstaTrapezioXLoc"
        Else
            Return ns_prefix & ":Fs2CarAstaTrapezioXLoc"
        End If
    End Function
End Class

''' <summary>
''' Valori caratteristici dell'asta in Y
''' </summary>
<Serializable()> _
Public NotInheritable Class Fs2CarAstaTrapezioYLoc
    Implements ICloneable
    Implements IXmlConvertibile

    ''' <summary>
    ''' These fields have the same role as in the X class, for the Y unknown: q0 backs
    ''' ValoreIniziale and q1 backs ValoreFinale.
    ''' </summary>
    Private m_q0 As Double
    Private m_q1 As Double

    Public Sub New()
        MyClass.New(0.0, 0.0)
    End Sub

    Public Sub New(ByVal q0 As Double, ByVal q1 As Double)
        m_q0 = q0
        m_q1 = q1
    End Sub

    ''' <summary>
    ''' As in the X copy constructor, a Nothing argument raises a NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal f As Fs2CarAstaTrapezioYLoc)
        m_q0 = f.m_q0
        m_q1 = f.m_q1
    End Sub

    ''' <summary>
    ''' Valore iniziale dell'incognita Y come frazione della lunghezza dell'asta
    ''' </summary>
    Public Property ValoreIniziale() As Double
        Get
            Return m_q0
        End Get
        Set(ByVal value As Double)
            m_q0 = value
        End Set
    End Property

    ''' <summary>
    ''' Valore finale dell'incognita Y come frazione della lunghezza dell'asta
    ''' </summary>
    Public Property ValoreFinale() As Double
        Get
            Return m_q1
        End Get
        Set(ByVal value As Double)
            m_q1 = value
        End Set
    End Property

    Private Function CloneIf() As Object Implements System.ICloneable.Clone
        Return Me.Clone()
    End Function

    ''' <summary>
    ''' Copia identica
    ''' </summary>
    Public Function Clone() As Fs2CarAstaTrapezioYLoc
        Return New Fs2CarAstaTrapezioYLoc(m_q0, m_q1)
    End Function

    ''' <summary>
    ''' The same exact-equality rule as the X class applies to q0 and q1.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        If TypeOf (obj) IsNot Fs2CarAstaTrapezioYLoc Then
            Return False
        End If
        Dim typed_obj As Fs2CarAstaTrapezioYLoc = DirectCast(obj, Fs2CarAstaTrapezioYLoc)
        If m_q0 <> typed_obj.m_q0 OrElse _
           m_q1 <> typed_obj.m_q1 Then _
            Return False
        Return True
    End Function

    Public Shared Operator =(ByVal a As Fs2CarAstaTrapezioYLoc, _
                             ByVal b As Fs2CarAstaTrapezioYLoc) As Boolean
        ' A Nothing left operand equals only a Nothing right operand, so <> returns False for
        ' two Nothing values.
        If (a Is Nothing) Then
            Return (b Is Nothing)
        End If
        Return a.Equals(b)
    End Operator

    Public Shared Operator <>(ByVal a As Fs2CarAstaTrapezioYLoc, _
                              ByVal b As Fs2CarAstaTrapezioYLoc) As Boolean
        Return Not (a = b)
    End Operator

    ''' <summary>
    ''' Mirrors the X writer, using element Fs2CarAstaTrapezioYLoc with attributes q0 and q1.
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("Fs2CarAstaTrapezioYLoc", ns_uri)

        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        ' Proprieta': Q0
        wrt.WriteAttributeString("q0", ns_uri, XmlConvert.ToString(m_q0))
        ' Proprieta': Q1
        wrt.WriteAttributeString("q1", ns_uri, XmlConvert.ToString(m_q1))


        wrt.WriteEndElement()
    End Sub

    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        ' An X element given to this reader fails here, because its local name differs.
        If rdr.NodeType <> XmlNodeType.Element OrElse _
           rdr.LocalName <> "Fs2CarAstaTrapezioYLoc" Then
            Throw New ErrXmlConvNomeElementoException("Fs2CarAstaTrapezioYLoc", _
                                                      rdr.LocalName)
        End If

        ' versione
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("Fs2CarAstaTrapezioYLoc", _
                                                           "versione")
        End If
        If rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("Fs2CarAstaTrapezioYLoc", _
                                                  rdr.Value)
        End If

        ' Attributes named p0 or p1 fall through the Select and are ignored, so only q0 and q1
        ' update the fields.
        Do While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "q0"
                    m_q0 = XmlConvert.ToDouble(rdr.Value)
                Case "q1"
                    m_q1 = XmlConvert.ToDouble(rdr.Value)
            End Select
        Loop

        rdr.Skip()
    End Sub

    ''' <summary>
    ''' Follows the same prefix rule as the X class, e.g. "ns" gives "ns:Fs2CarAstaTrapezioYLoc".
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "Fs2CarAstaTrapezioYLoc"
        Else
            Return ns_prefix & ":Fs2CarAstaTrapezioYLoc"
        End If
    End Function
End Class
