' Defines three sealed holders for descriptive statistics, covering shape, position and
' variability indices, whose only fields are Doubles. Each class offers a copy constructor and
' Clone, an exact field-by-field Equals with matching = and <> operators, and two serialized
' forms. The XML form is one element whose first attribute is versione "1.0", followed by one
' attribute per field. The binary form is an Int16 version 1 followed by the fields as Doubles in
' declaration order. Anyone may read the values, but the Friend setters let only code in the same
' assembly fill them, while the readers below write the fields directly.
Option Explicit On
Option Strict On
Imports System.Xml
Imports System.IO

''' <summary>
''' Stores three shape indices as its callers set them; nothing in this class computes them.
''' </summary>
Public NotInheritable Class StatIndiciForma
    Implements ICloneable
    Implements IXmlConvertibile
    Implements IBinConvertibile

    'Calcolato in modo normalizzato
    Private m_a As Double

    'Asimmetria in senso stretto: alfa di Fisher
    Private m_g1 As Double

    'Curtosi di Pearson
    Private m_beta As Double

    ''' <summary>
    ''' Only code in the same assembly can set these values; ConvertiDaXml and ConvertiDaBin bypass
    ''' the setters and write the fields.
    ''' </summary>
    Public Property IndiceAsimmetriaNormalizzato As Double
        Get
            Return m_a
        End Get
        Friend Set(ByVal value As Double)
            m_a = value
        End Set
    End Property

    Public Property IndiceAsimmetriaFisher As Double
        Get
            Return m_g1
        End Get
        Friend Set(ByVal value As Double)
            m_g1 = value
        End Set
    End Property

    Public Property IndiceCurtosiPearson As Double
        Get
            Return m_beta
        End Get
        Friend Set(ByVal value As Double)
            m_beta = value
        End Set
    End Property

    Public Sub New()
        m_a = 0.0
        m_g1 = 0.0
        m_beta = 0.0
    End Sub

    ''' <summary>
    ''' Copies all three fields; passing Nothing raises NullReferenceException on the first field
    ''' access.
    ''' </summary>
    Public Sub New(ByVal o As StatIndiciForma)
        m_a = o.m_a
        m_g1 = o.m_g1
        m_beta = o.m_beta
    End Sub

    ''' <summary>
    ''' The ICloneable entry point returns the same copy as Clone, typed as Object.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements _
        System.ICloneable.Clone
        Return Me.Clone()
    End Function

    ''' <summary>
    ''' MemberwiseClone gives a fully independent copy because every field is a Double value.
    ''' </summary>
    Public Function Clone() As StatIndiciForma
        Return CType(Me.MemberwiseClone(), StatIndiciForma)
    End Function

    ''' <summary>
    ''' Fields are compared with &lt;&gt; on Double, so a field holding NaN makes the instance
    ''' unequal even to itself, while 0.0 and -0.0 compare equal. Nothing or an object of another
    ''' type gives False.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        If TypeOf obj Is StatIndiciForma = False Then
            Return False
        End If
        Dim o As StatIndiciForma
        o = DirectCast(obj, StatIndiciForma)

        If Me.m_a <> o.m_a Then
            Return False
        End If
        If Me.m_g1 <> o.m_g1 Then
            Return False
        End If
        If Me.m_beta <> o.m_beta Then
            Return False
        End If

        Return True
    End Function

    Public Overloads Shared Operator =( _
        ByVal a As StatIndiciForma, ByVal b As StatIndiciForma _
        ) As Boolean
        ' A Nothing on the left equals only a Nothing on the right. So Nothing = Nothing is True
        ' and Nothing <> Nothing is False. A Nothing on the right reaches Equals, which returns False.
        If CObj(a) Is Nothing Then
            Return CObj(b) Is Nothing
        Else
            Return a.Equals(b)
        End If
    End Operator

    ''' <summary>
    ''' Because this negates =, Nothing &lt;&gt; x is True for every x that is not Nothing.
    ''' </summary>
    Public Overloads Shared Operator <>( _
        ByVal a As StatIndiciForma, ByVal b As StatIndiciForma _
        ) As Boolean
        Return Not (a = b)
    End Operator

    ''' <summary>
    ''' The element gets four attributes with versione first. ConvertiDaXml demands versione as the
    ''' very first attribute, so reordering these writes would break reading.
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) _
        Implements IXmlConvertibile.ConvertiInXml

        wrt.WriteStartElement("StatIndiciForma", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")

        wrt.WriteAttributeString("a", ns_uri, _
            XmlConvert.ToString(m_a))

        wrt.WriteAttributeString("g1", ns_uri, _
            XmlConvert.ToString(m_g1))

        wrt.WriteAttributeString("beta", ns_uri, _
            XmlConvert.ToString(m_beta))

        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' The reader must be positioned on the element itself, matched by local name. Any other node
    ''' type or name raises ErrXmlConvNomeElementoException before any field changes.
    ''' </summary>
    Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) _
        Implements IXmlConvertibile.ConvertiDaXml

        Dim s As String

        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "StatIndiciForma" Then
            Throw New ErrXmlConvNomeElementoException("StatIndiciForma", rdr.LocalName)
        End If

        ' A missing or misplaced versione attribute and a wrong version value raise different
        ' exceptions.
        If rdr.MoveToFirstAttribute() = False OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("StatIndiciForma", "versione")
        End If
        If rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("StatIndiciForma", rdr.Value)
        End If

        Do While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "a"
                    s = rdr.Value
                    m_a = XmlConvert.ToDouble(s)
                Case "g1"
                    s = rdr.Value
                    m_g1 = XmlConvert.ToDouble(s)
                Case "beta"
                    s = rdr.Value
                    m_beta = XmlConvert.ToDouble(s)
                Case Else
            End Select
        Loop

        ' Although the reader now sits on an attribute, Skip moves it past the whole element, so
        ' the caller continues at the following node.
        rdr.Skip()
    End Sub

    ''' <summary>
    ''' Builds a qualified element name: the prefix "st" gives "st:StatIndiciForma", and Nothing or
    ''' an empty prefix gives the bare name.
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "StatIndiciForma"
        Else
            Return ns_prefix & ":StatIndiciForma"
        End If
    End Function

    ''' <summary>
    ''' Writes 26 bytes: the Int16 version followed by three Doubles. ConvertiDaBin reads them in
    ''' the same order, so the two methods must change together.
    ''' </summary>
    Public Sub ConvertiInBin(ByVal wrt As BinaryWriter) _
        Implements IBinConvertibile.ConvertiInBin

        wrt.Write(CShort(1))

        wrt.Write(m_a)
        wrt.Write(m_g1)
        wrt.Write(m_beta)
    End Sub

    Public Sub ConvertiDaBin(ByVal rdr As BinaryReader) _
        Implements IBinConvertibile.ConvertiDaBin

        Dim i As Short
        ' A version other than 1 throws before any field changes. A stream too short for the
        ' Doubles raises EndOfStreamException after the earlier fields have already been
        ' overwritten.
        i = rdr.ReadInt16()
        If i <> 1 Then
            Throw New ErrBinConvVersioneException(i)
        End If

        m_a = rdr.ReadDouble()
        m_g1 = rdr.ReadDouble()
        m_beta = rdr.ReadDouble()
    End Sub
End Class

''' <summary>
''' Holds position indices under the same rules as StatIndiciForma. The setters are Friend, Equals
''' compares exactly, and a Nothing on the left of = equals only a Nothing on the right.
''' </summary>
Public NotInheritable Class StatIndiciPosizione
    Implements ICloneable
    Implements IXmlConvertibile
    Implements IBinConvertibile
    'Parametri di posizione centrale

    Private m_min As Double
    ''' <summary>
    ''' The six fields map in order to Minimo, Massimo, MediaAritmetica, MediaGeometrica, Moda and
    ''' Mediana, and to the XML attributes min, max, mea, meg, mod and mdn.
    ''' </summary>
    Private m_max As Double
    Private m_mea As Double
    Private m_meg As Double
    Private m_mod As Double
    Private m_mdn As Double

    Public Property Minimo As Double
        Get
            Return m_min
        End Get
        Friend Set(ByVal value As Double)
            m_min = value
        End Set
    End Property

    Public Property Massimo As Double
        Get
            Return m_max
        End Get
        Friend Set(ByVal value As Double)
            m_max = value
        End Set
    End Property

    Public Property MediaAritmetica As Double
        Get
            Return m_mea
        End Get
        Friend Set(ByVal value As Double)
            m_mea = value
        End Set
    End Property

    Public Property MediaGeometrica As Double
        Get
            Return m_meg
        End Get
        Friend Set(ByVal value As Double)
            m_meg = value
        End Set
    End Property

    Public Property Moda As Double
        Get
            Return m_mod
        End Get
        Friend Set(ByVal value As Double)
            m_mod = value
        End Set
    End Property

    Public Property Mediana As Double
        Get
            Return m_mdn
        End Get
        Friend Set(ByVal value As Double)
            m_mdn = value
        End Set
    End Property

    Public Sub New()
        m_min = 0.0R
        m_max = 0.0R
        m_mea = 0.0R
        m_meg = 0.0R
        m_mod = 0.0R
        m_mdn = 0.0R
    End Sub

    ''' <summary>
    ''' Copies all six fields one by one, so the new instance compares equal to o.
    ''' </summary>
    Public Sub New(ByVal o As StatIndiciPosizione)
        m_min = o.m_min
        m_max = o.m_max
        m_mea = o.m_mea
        m_meg = o.m_meg
        m_mod = o.m_mod
        m_mdn = o.m_mdn
    End Sub

    Private Function ICloneable_Clone() As Object Implements _
        System.ICloneable.Clone
        Return Me.Clone()
    End Function

    ''' <summary>
    ''' A shallow copy is enough because all six fields are Doubles.
    ''' </summary>
    Public Function Clone() As StatIndiciPosizione
        Return CType(Me.MemberwiseClone(), StatIndiciPosizione)
    End Function

    ''' <summary>
    ''' Fields are checked in declaration order and the first difference ends the check. The same
    ''' NaN and signed-zero behaviour of Double &lt;&gt; as in StatIndiciForma applies.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        If TypeOf obj Is StatIndiciPosizione = False Then
            Return False
        End If
        Dim o As StatIndiciPosizione
        o = DirectCast(obj, StatIndiciPosizione)

        If Me.m_min <> o.m_min Then
            Return False
        End If
        If Me.m_max <> o.m_max Then
            Return False
        End If
        If Me.m_mea <> o.m_mea Then
            Return False
        End If
        If Me.m_meg <> o.m_meg Then
            Return False
        End If
        If Me.m_mod <> o.m_mod Then
            Return False
        End If
        If Me.m_mdn <> o.m_mdn Then
            Return False
        End If

        Return True
    End Function

    Public Overloads Shared Operator =( _
        ByVal a As StatIndiciPosizione, ByVal b As StatIndiciPosizione _
        ) As Boolean
        If CObj(a) Is Nothing Then
            Return CObj(b) Is Nothing
        Else
            Return a.Equals(b)
        End If
    End Operator

    Public Overloads Shared Operator <>( _
        ByVal a As StatIndiciPosizione, ByVal b As StatIndiciPosizione _
        ) As Boolean
        ' Nothing <> Nothing is False, and Nothing <> x is True for every x that is not Nothing.
        Return Not (a = b)
    End Operator

    ''' <summary>
    ''' Writes versione and then the six values as attributes, in the order the binary form also
    ''' uses; versione has to stay first for ConvertiDaXml.
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) _
        Implements IXmlConvertibile.ConvertiInXml

        wrt.WriteStartElement("StatIndiciPosizione", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")

        wrt.WriteAttributeString("min", ns_uri, _
            XmlConvert.ToString(m_min))

        wrt.WriteAttributeString("max", ns_uri, _
            XmlConvert.ToString(m_max))

        wrt.WriteAttributeString("mea", ns_uri, _
            XmlConvert.ToString(m_mea))

        wrt.WriteAttributeString("meg", ns_uri, _
            XmlConvert.ToString(m_meg))

        wrt.WriteAttributeString("mod", ns_uri, _
            XmlConvert.ToString(m_mod))

        wrt.WriteAttributeString("mdn", ns_uri, _
            XmlConvert.ToString(m_mdn))

        wrt.WriteEndElement()
    End Sub

    Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) _
        Implements IXmlConvertibile.ConvertiDaXml

        Dim s As String

        ' The element is matched by local name only; a different node or name throws before
        ' anything changes.
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "StatIndiciPosizione" Then
            Throw New ErrXmlConvNomeElementoException("StatIndiciPosizione", rdr.LocalName)
        End If

        If rdr.MoveToFirstAttribute() = False OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("StatIndiciPosizione", "versione")
        End If
        If rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("StatIndiciPosizione", rdr.Value)
        End If

        ' An element carrying only versione and min="2" changes Minimo alone and keeps the other
        ' five values.
        Do While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "min"
                    s = rdr.Value
                    m_min = XmlConvert.ToDouble(s)
                Case "max"
                    s = rdr.Value
                    m_max = XmlConvert.ToDouble(s)
                Case "mea"
                    s = rdr.Value
                    m_mea = XmlConvert.ToDouble(s)
                Case "meg"
                    s = rdr.Value
                    m_meg = XmlConvert.ToDouble(s)
                Case "mod"
                    s = rdr.Value
                    m_mod = XmlConvert.ToDouble(s)
                Case "mdn"
                    s = rdr.Value
                    m_mdn = XmlConvert.ToDouble(s)
                Case Else
            End Select
        Loop

        rdr.Skip()
    End Sub

    ''' <summary>
    ''' The prefix "p" gives "p:StatIndiciPosizione", and Nothing or "" gives the bare name.
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "StatIndiciPosizione"
        Else
            Return ns_prefix & ":StatIndiciPosizione"
        End If
    End Function

    ''' <summary>
    ''' Writes 50 bytes: a 2-byte version and six 8-byte Doubles.
    ''' </summary>
    Public Sub ConvertiInBin(ByVal wrt As BinaryWriter) _
        Implements IBinConvertibile.ConvertiInBin

        wrt.Write(CShort(1))

        wrt.Write(m_min)
        wrt.Write(m_max)
        wrt.Write(m_mea)
        wrt.Write(m_meg)
        wrt.Write(m_mod)
        wrt.Write(m_mdn)
    End Sub

    Public Sub ConvertiDaBin(ByVal rdr As BinaryReader) _
        Implements IBinConvertibile.ConvertiDaBin

        Dim i As Short
        ' A version other than 1 throws with the value read, leaving every field untouched.
        i = rdr.ReadInt16()
        If i <> 1 Then
            Throw New ErrBinConvVersioneException(i)
        End If

        m_min = rdr.ReadDouble()
        m_max = rdr.ReadDouble()
        m_mea = rdr.ReadDouble()
        m_meg = rdr.ReadDouble()
        m_mod = rdr.ReadDouble()
        m_mdn = rdr.ReadDouble()
    End Sub
End Class

''' <summary>
''' Holds eight variability indices. The setters are Friend, Equals compares each Double exactly,
''' and a Nothing on the left of = equals only a Nothing on the right.
''' </summary>
Public NotInheritable Class StatIndiciVariabilita
    Implements ICloneable
    Implements IXmlConvertibile
    Implements IBinConvertibile

    ''' <summary>
    ''' The eight fields map in order to Devianza, VarianzaN, VarianzaN1, ScartoQuadraticoMedioN,
    ''' ScartoQuadraticoMedioN1, ScostamentoSempliceDallaMedia, ScostamentoSempliceDallaMediana and
    ''' CoefficienteDiVariazione. The XML attribute names are the field names without the m_ prefix.
    ''' </summary>
    Private m_dev As Double
    Private m_var As Double
    Private m_va1 As Double
    Private m_sqm As Double
    Private m_sq1 As Double
    Private m_sme As Double
    Private m_smd As Double
    Private m_cv As Double

    Public Property Devianza As Double
        Get
            Return m_dev
        End Get
        Friend Set(ByVal value As Double)
            m_dev = value
        End Set
    End Property

    ''' <summary>
    ''' Each index is stored on its own. Nothing here keeps VarianzaN, VarianzaN1 and the matching
    ''' ScartoQuadraticoMedio values consistent with one another.
    ''' </summary>
    Public Property VarianzaN As Double
        Get
            Return m_var
        End Get
        Friend Set(ByVal value As Double)
            m_var = value
        End Set
    End Property

    Public Property VarianzaN1 As Double
        Get
            Return m_va1
        End Get
        Friend Set(ByVal value As Double)
            m_va1 = value
        End Set
    End Property

    Public Property ScartoQuadraticoMedioN As Double
        Get
            Return m_sqm
        End Get
        Friend Set(ByVal value As Double)
            m_sqm = value
        End Set
    End Property

    Public Property ScartoQuadraticoMedioN1 As Double
        Get
            Return m_sq1
        End Get
        Friend Set(ByVal value As Double)
            m_sq1 = value
        End Set
    End Property

    Public Property ScostamentoSempliceDallaMedia As Double
        Get
            Return m_sme
        End Get
        Friend Set(ByVal value As Double)
            m_sme = value
        End Set
    End Property

    Public Property ScostamentoSempliceDallaMediana As Double
        Get
            Return m_smd
        End Get
        Friend Set(ByVal value As Double)
            m_smd = value
        End Set
    End Property

    Public Property CoefficienteDiVariazione As Double
        Get
            Return m_cv
        End Get
        Friend Set(ByVal value As Double)
            m_cv = value
        End Set
    End Property

    Public Sub New()
        m_dev = 0.0
        m_var = 0.0
        m_va1 = 0.0
        m_sqm = 0.0
        m_sq1 = 0.0
        m_sme = 0.0
        m_smd = 0.0
        m_cv = 0.0
    End Sub

    ''' <summary>
    ''' Copies all eight fields; passing Nothing raises NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal o As StatIndiciVariabilita)
        m_dev = o.m_dev
        m_var = o.m_var
        m_va1 = o.m_va1
        m_sqm = o.m_sqm
        m_sq1 = o.m_sq1
        m_sme = o.m_sme
        m_smd = o.m_smd
        m_cv = o.m_cv
    End Sub

    Private Function ICloneable_Clone() As Object Implements _
        System.ICloneable.Clone
        Return Me.Clone()
    End Function

    ''' <summary>
    ''' All eight fields are Doubles, so MemberwiseClone yields an independent copy.
    ''' </summary>
    Public Function Clone() As StatIndiciVariabilita
        Return CType(Me.MemberwiseClone(), StatIndiciVariabilita)
    End Function

    ''' <summary>
    ''' Compares the eight fields in declaration order and returns False at the first that differs
    ''' under Double &lt;&gt;.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        If TypeOf obj Is StatIndiciVariabilita = False Then
            Return False
        End If
        Dim o As StatIndiciVariabilita
        o = DirectCast(obj, StatIndiciVariabilita)

        If Me.m_dev <> o.m_dev Then
            Return False
        End If
        If Me.m_var <> o.m_var Then
            Return False
        End If
        If Me.m_va1 <> o.m_va1 Then
            Return False
        End If
        If Me.m_sqm <> o.m_sqm Then
            Return False
        End If
        If Me.m_sq1 <> o.m_sq1 Then
            Return False
        End If
        If Me.m_sme <> o.m_sme Then
            Return False
        End If
        If Me.m_smd <> o.m_smd Then
            Return False
        End If
        If Me.m_cv <> o.m_cv Then
            Return False
        End If

        Return True
    End Function

    Public Overloads Shared Operator =( _
        ByVal a As StatIndiciVariabilita, ByVal b As StatIndiciVariabilita _
        ) As Boolean
        If CObj(a) Is Nothing Then
            Return CObj(b) Is Nothing
        Else
            Return a.Equals(b)
        End If
    End Operator

    Public Overloads Shared Operator <>( _
        ByVal a As StatIndiciVariabilita, ByVal b As StatIndiciVariabilita _
        ) As Boolean
        Return Not (a = b)
    End Operator

    Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) _
        Implements IXmlConvertibile.ConvertiInXml

        ' Writes the element with versione first and then eight attributes in field order;
        ' versione has to stay first for ConvertiDaXml.
        wrt.WriteStartElement("StatIndiciVariabilita", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")

        wrt.WriteAttributeString("dev", ns_uri, _
            XmlConvert.ToString(m_dev))

        wrt.WriteAttributeString("var", ns_uri, _
            XmlConvert.ToString(m_var))

        wrt.WriteAttributeString("va1", ns_uri, _
            XmlConvert.ToString(m_va1))

        wrt.WriteAttributeString("sqm", ns_uri, _
            XmlConvert.ToString(m_sqm))

        wrt.WriteAttributeString("sq1", ns_uri, _
            XmlConvert.ToString(m_sq1))

        wrt.WriteAttributeString("sme", ns_uri, _
            XmlConvert.ToString(m_sme))

        wrt.WriteAttributeString("smd", ns_uri, _
            XmlConvert.ToString(m_smd))

        wrt.WriteAttributeString("cv", ns_uri, _
            XmlConvert.ToString(m_cv))

        wrt.WriteEndElement()
    End Sub

    Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) _
        Implements IXmlConvertibile.ConvertiDaXml

        Dim s As String

        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "StatIndiciVariabilita" Then
            Throw New ErrXmlConvNomeElementoException("StatIndiciVariabilita", rdr.LocalName)
        End If

        ' Only the first attribute is checked for versione, so a versione placed later is treated
        ' as missing.
        If rdr.MoveToFirstAttribute() = False OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("StatIndiciVariabilita", "versione")
        End If
        If rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("StatIndiciVariabilita", rdr.Value)
        End If

        ' Attributes after versione may come in any order. Missing ones keep the current field
        ' values, and unknown names are ignored.
        Do While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "dev"
                    s = rdr.Value
                    m_dev = XmlConvert.ToDouble(s)
                Case "var"
                    s = rdr.Value
                    m_var = XmlConvert.ToDouble(s)
                Case "va1"
                    s = rdr.Value
                    m_va1 = XmlConvert.ToDouble(s)
                Case "sqm"
                    s = rdr.Value
                    m_sqm = XmlConvert.ToDouble(s)
                Case "sq1"
                    s = rdr.Value
                    m_sq1 = XmlConvert.ToDouble(s)
                Case "sme"
                    s = rdr.Value
                    m_sme = XmlConvert.ToDouble(s)
                Case "smd"
                    s = rdr.Value
                    m_smd = XmlConvert.ToDouble(s)
                Case "cv"
                    s = rdr.Value
                    m_cv = XmlConvert.ToDouble(s)
                Case Else
            End Select
        Loop

        ' Moves the reader past the whole element so the caller resumes at the following node.
        rdr.Skip()
    End Sub

    ''' <summary>
    ''' The prefix "v" gives "v:StatIndiciVariabilita", and Nothing or "" gives the bare name.
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "StatIndiciVariabilita"
        Else
            Return ns_prefix & ":StatIndiciVariabilita"
        End If
    End Function

    ''' <summary>
    ''' Writes 66 bytes: a 2-byte version followed by eight Doubles, in the order ConvertiDaBin
    ''' reads them.
    ''' </summary>
    Public Sub ConvertiInBin(ByVal wrt As BinaryWriter) _
        Implements IBinConvertibile.ConvertiInBin

        wrt.Write(CShort(1))

        wrt.Write(m_dev)
        wrt.Write(m_var)
        wrt.Write(m_va1)
        wrt.Write(m_sqm)
        wrt.Write(m_sq1)
        wrt.Write(m_sme)
        wrt.Write(m_smd)
        wrt.Write(m_cv)
    End Sub

    Public Sub ConvertiDaBin(ByVal rdr As BinaryReader) _
        Implements IBinConvertibile.ConvertiDaBin

        Dim i As Short
        ' A wrong version throws before any field changes. A truncated stream raises
        ' EndOfStreamException partway through, leaving the fields already read overwritten.
        i = rdr.ReadInt16()
        If i <> 1 Then
            Throw New ErrBinConvVersioneException(i)
        End If

        m_dev = rdr.ReadDouble()
        m_var = rdr.ReadDouble()
        m_va1 = rdr.ReadDouble()
        m_sqm = rdr.ReadDouble()
        m_sq1 = rdr.ReadDouble()
        m_sme = rdr.ReadDouble()
        m_smd = rdr.ReadDouble()
        m_cv = rdr.ReadDouble()
    End Sub
End Class
