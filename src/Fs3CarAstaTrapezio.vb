Imports System.Xml

''' <summary>
''' Trapezoidal member load, varying linearly from intensity q0 at the start to q1 at the end.
''' </summary>
<Serializable()> _
Public NotInheritable Class Fs3CarAstaTrapezio
#If 1 Then
    Implements ICloneable, IXmlConvertibile
#End If

    ''' <summary>
    ''' Start intensity; together with m_q1 it is the whole state that Equals compares, Clone copies
    ''' and the XML methods write and read.
    ''' </summary>
    Private m_q0 As Double
    Private m_q1 As Double

    ''' <summary>
    ''' The default load has zero intensity at both ends.
    ''' </summary>
    Public Sub New()
        Me.New(0, 0)
    End Sub
    Public Sub New(ByVal q0 As Double, ByVal q1 As Double)
        m_q0 = q0
        m_q1 = q1
    End Sub
    ''' <summary>
    ''' Copies both intensities from another instance; passing Nothing fails on the first field
    ''' read.
    ''' </summary>
    Public Sub New(ByVal f As Fs3CarAstaTrapezio)
        m_q0 = f.m_q0
        m_q1 = f.m_q1
    End Sub

    Public Property ValoreIniziale() As Double
        Get
            Return m_q0
        End Get
        Set(ByVal v As Double)
            m_q0 = v
        End Set
    End Property
    Public Property ValoreFinale() As Double
        Get
            Return m_q1
        End Get
        Set(ByVal v As Double)
            m_q1 = v
        End Set
    End Property

    Private Function IClnblClone() As Object Implements ICloneable.Clone
        Return Me.Clone
    End Function
    ''' <summary>
    ''' The public Clone returns the typed copy, and the ICloneable implementation above simply
    ''' forwards to it.
    ''' </summary>
    Public Function Clone() As Fs3CarAstaTrapezio
        Return New Fs3CarAstaTrapezio(m_q0, m_q1)
    End Function
    '-------------------------------------------------
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing OrElse _
            Not (TypeOf (obj) Is Fs3CarAstaTrapezio) Then Return False

        Dim tmp As Fs3CarAstaTrapezio = DirectCast(obj, Fs3CarAstaTrapezio)

        ' Both intensities are compared exactly, with no tolerance, so values that differ in the
        ' last bit count as different loads.
        If m_q0 <> tmp.m_q0 OrElse _
            m_q1 <> tmp.m_q1 Then Return False

        Return True
    End Function
    Public Shared Operator =(ByVal a As Fs3CarAstaTrapezio, ByVal b As Fs3CarAstaTrapezio) As Boolean
        ' A Nothing left operand is equal only to a Nothing right operand.
        If a Is Nothing Then
            Return b Is Nothing
        Else
            ' Equals returns False for a Nothing right operand, so a non-Nothing load never equals
            ' Nothing.
            Return a.Equals(b)
        End If
    End Operator
    Public Shared Operator <>(ByVal a As Fs3CarAstaTrapezio, ByVal b As Fs3CarAstaTrapezio) As Boolean
        Return Not (a = b)
    End Operator
    '-------------------------------------------------
#If 1 Then
    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("Fs3CarAstaTrapezio", ns_uri)

        wrt.WriteAttributeString("versione", ns_uri, "1.0")

        ' attributi obbligatori
        wrt.WriteAttributeString("q0", ns_uri, System.Xml.XmlConvert.ToString(m_q0))
        wrt.WriteAttributeString("q1", ns_uri, System.Xml.XmlConvert.ToString(m_q1))

        wrt.WriteEndElement()
    End Sub
    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml

        ' The reader must be positioned on this element's start tag when the method is called.
        If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "Fs3CarAstaTrapezio" Then
            Throw New ErrXmlConvNomeElementoException("Fs3CarAstaTrapezio", rdr.LocalName)
        End If

        ' attributo "versione" [obbligatorio]
        If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("Fs3CarAstaTrapezio", "versione")
        ElseIf rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("Fs3CarAstaTrapezio", rdr.Value)
        End If

        ' attributi obbligatori
        Do While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName

                Case "q0" : m_q0 = XmlConvert.ToDouble(rdr.Value)
                Case "q1" : m_q1 = XmlConvert.ToDouble(rdr.Value)

            End Select
        Loop

        ' Skip moves the reader past the whole element, so the caller continues at the next
        ' sibling.
        rdr.Skip()
    End Sub
    ''' <summary>
    ''' Builds the element name as it appears with a prefix, for example "x" gives
    ''' "x:Fs3CarAstaTrapezio"; Nothing or an empty prefix gives the bare name.
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "Fs3CarAstaTrapezio"
        Else
            Return ns_prefix & ":" & "Fs3CarAstaTrapezio"
        End If
    End Function
#End If
End Class
