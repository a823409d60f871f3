' Holds the outcome of an SLU check on a section: the extreme stresses and strains found, the two
' strain limits, and a flag for each limit saying whether it applies. DefoLimInfRispettata and
' DefoLimSupRispettata compare the stored extremes with the limits. Equals and the = and <>
' operators compare every field, and Clone gives an independent copy. ConvertiInXml writes one
' element whose attributes carry every field, with versione first, and ConvertiDaXml reads that
' same layout back, so the two must change together.
Imports System.Xml

'+++++++++++++++++++
'Risultati della verifica delle MN secondo SLU
Public Class SezRisVerMNSLU
    Implements ICloneable
    Implements IXmlConvertibile

    Private m_nome As String        'Nome della sezione

    Private m_ten_max As Double     'Tensione massima
    Private m_ten_min As Double     'Tensione minima
    Private m_def_max As Double     'Deformazione massima
    Private m_def_min As Double     'Deformazione minima
    Private m_def_lpos As Double    'Deformazione lim. positiva
    Private m_def_lneg As Double    'Deformazione lim. negativa
    'Il parametro seguente verifica che ci siano limiti settati
    Private m_def_lpu As Boolean    'Sup Lim positivo presente = True
    Private m_def_lnu As Boolean    'Inf Lim negativo presente = True

    'new
    Public Sub New(ByVal nome As String)
        m_nome = nome
        m_ten_max = 0.0
        m_ten_min = 0.0
        m_def_max = 0.0
        m_def_min = 0.0
        m_def_lpos = 0.0
        m_def_lneg = 0.0
        ' Both flags start True while both limits start at 0.0. A fresh result therefore fails the
        ' upper check as soon as DefoMassima is set above 0, and the lower check as soon as
        ' DefoMinima is set below 0, unless the limits are set or the flags cleared.
        m_def_lpu = True
        m_def_lnu = True
    End Sub

    'Tensione massima
    Public Property TensioneMassima() As Double
        Get
            Return m_ten_max
        End Get
        Set(ByVal value As Double)
            m_ten_max = value
        End Set
    End Property
    'Tensione minima
    Public Property TensioneMinima() As Double
        Get
            Return m_ten_min
        End Get
        Set(ByVal value As Double)
            m_ten_min = value
        End Set
    End Property

    'Deformazione massima
    Public Property DefoMassima() As Double
        Get
            Return m_def_max
        End Get
        Set(ByVal value As Double)
            m_def_max = value
        End Set
    End Property
    'Deformazione minima
    Public Property DefoMinima() As Double
        Get
            Return m_def_min
        End Get
        Set(ByVal value As Double)
            m_def_min = value
        End Set
    End Property
    'Limite deformazione positivo
    Public Property DefoLimPositiva() As Double
        Get
            Return m_def_lpos
        End Get
        Set(ByVal value As Double)
            m_def_lpos = value
        End Set
    End Property
    'Limite deformazione negativo
    Public Property DefoLimNegativa() As Double
        Get
            Return m_def_lneg
        End Get
        Set(ByVal value As Double)
            m_def_lneg = value
        End Set
    End Property

    Public Property HaDefoLimPositiva() As Boolean
        Get
            Return m_def_lpu
        End Get
        Set(ByVal value As Boolean)
            m_def_lpu = value
        End Set
    End Property
    Public Property HaDefoLimNegativa() As Boolean
        Get
            Return m_def_lnu
        End Get
        Set(ByVal value As Boolean)
            m_def_lnu = value
        End Set
    End Property


    'The verification of the limitations is passed if this true.
    Public Function DefoLimInfRispettata() As Boolean
        ' With the flag off, the lower limit is ignored and the result is True. Otherwise the
        ' compare is strict, so a minimum equal to the limit passes: with limit -0.0035, a minimum
        ' of -0.0035 gives True and -0.004 gives False.
        If Not m_def_lnu Then Return True
        If m_def_min < m_def_lneg Then
            Return False
        End If
        Return True
    End Function
    Public Function DefoLimSupRispettata() As Boolean
        ' Mirrors the lower check. With the flag off the result is True; otherwise, with limit
        ' 0.01, a maximum of 0.01 passes and 0.012 fails.
        If Not m_def_lpu Then Return True
        If m_def_max > m_def_lpos Then
            Return False
        End If
        Return True
    End Function

    '+++++++++

    'Metodo per la copia profonda
    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
    Public Function Clone() As SezRisVerMNSLU
        ' Every field is a Double, a Boolean or an immutable String, so the memberwise copy shares
        ' no state that can change under the original.
        Return CType(Me.MemberwiseClone(), SezRisVerMNSLU)
    End Function

    '-------------------------
    'Equals
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        'If obj is nothing or of a different type returns false
        If obj Is Nothing Then Return False
        If Not TypeOf obj Is SezRisVerMNSLU Then Return False

        'Dynamic casting of obj
        Dim sez_b As SezRisVerMNSLU = CType(obj, SezRisVerMNSLU)

        'Check properties
        If Me.m_nome <> sez_b.m_nome Then Return False

        ' Doubles are compared exactly, so results that differ only by rounding are unequal. A NaN
        ' field makes the object unequal even to its own clone, because NaN <> NaN is True.
        If Me.m_ten_max <> sez_b.m_ten_max Then Return False
        If Me.m_ten_min <> sez_b.m_ten_min Then Return False
        If Me.m_def_max <> sez_b.m_def_max Then Return False
        If Me.m_def_min <> sez_b.m_def_min Then Return False
        If Me.m_def_lpos <> sez_b.m_def_lpos Then Return False
        If Me.m_def_lneg <> sez_b.m_def_lneg Then Return False
        If Me.m_def_lpu <> sez_b.m_def_lpu Then Return False
        If Me.m_def_lnu <> sez_b.m_def_lnu Then Return False

        'Everything is ok
        Return True
    End Function

    'Operatore uguaglianza e disuguaglianza
    Public Shared Operator =(ByVal a As SezRisVerMNSLU, ByVal b As SezRisVerMNSLU) As Boolean
        'If a is a nothing returns true only when b is nothing too
        If a Is Nothing Then Return b Is Nothing
        ' When b is Nothing, Equals returns False through its first check, so a non-null a never
        ' equals Nothing.
        Return a.Equals(b)
    End Operator
    Public Shared Operator <>(ByVal a As SezRisVerMNSLU, ByVal b As SezRisVerMNSLU) As Boolean
        ' Defined as the negation of =, so it returns True when exactly one of a and b is Nothing.
        Return Not (a = b)
    End Operator

    '*********************
    'XmlConvertible

    Public Sub ConvertiInXml(ByVal wrt As Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        'SezRisVerMNSLU
        wrt.WriteStartElement(NomeElementoXml(""), ns_uri)

        'Versione
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        'Nome
        wrt.WriteAttributeString("nome", ns_uri, Me.m_nome)
        'Limiti
        wrt.WriteAttributeString("ten_max", ns_uri, XmlConvert.ToString(Me.m_ten_max))
        wrt.WriteAttributeString("ten_min", ns_uri, XmlConvert.ToString(Me.m_ten_min))
        wrt.WriteAttributeString("def_max", ns_uri, XmlConvert.ToString(Me.m_def_max))
        wrt.WriteAttributeString("def_min", ns_uri, XmlConvert.ToString(Me.m_def_min))
        wrt.WriteAttributeString("def_lpos", ns_uri, XmlConvert.ToString(Me.m_def_lpos))
        wrt.WriteAttributeString("def_lneg", ns_uri, XmlConvert.ToString(Me.m_def_lneg))
        wrt.WriteAttributeString("def_lpu", ns_uri, XmlConvert.ToString(Me.m_def_lpu))
        wrt.WriteAttributeString("def_lnu", ns_uri, XmlConvert.ToString(Me.m_def_lnu))

        wrt.WriteEndElement()

    End Sub
    ''' <summary>
    ''' Expects the reader on a SezRisVerMNSLU start element whose first attribute is versione with
    ''' value 1.0, and throws otherwise. Fields whose attribute is absent keep their current values.
    ''' </summary>
    Public Sub ConvertiDaXml(ByVal rdr As Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        'SezRisVerMNSLU
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> NomeElementoXml("") Then
            Throw New ErrXmlConvNomeElementoException(NomeElementoXml(""), rdr.LocalName)
        End If

        'Versione
        If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException(NomeElementoXml(""), "versione")
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException(NomeElementoXml(""), rdr.Value)

        ' The loop starts on versione, which matches no case. Unknown attributes are ignored, and
        ' names are matched by LocalName alone, so the namespace is not checked. Malformed numeric
        ' or Boolean text makes XmlConvert throw a FormatException.
        Do
            Select Case rdr.LocalName
                'Nome
                Case "nome"
                    Me.m_nome = rdr.Value
                    'Limiti
                Case "ten_max"
                    Me.m_ten_max = XmlConvert.ToDouble(rdr.Value)
                Case "ten_min"
                    Me.m_ten_min = XmlConvert.ToDouble(rdr.Value)
                Case "def_max"
                    Me.m_def_max = XmlConvert.ToDouble(rdr.Value)
                Case "def_min"
                    Me.m_def_min = XmlConvert.ToDouble(rdr.Value)
                Case "def_lpos"
                    Me.m_def_lpos = XmlConvert.ToDouble(rdr.Value)
                Case "def_lneg"
                    Me.m_def_lneg = XmlConvert.ToDouble(rdr.Value)
                Case "def_lpu"
                    Me.m_def_lpu = XmlConvert.ToBoolean(rdr.Value)
                Case "def_lnu"
                    Me.m_def_lnu = XmlConvert.ToBoolean(rdr.Value)

            End Select
        Loop While rdr.MoveToNextAttribute

        ' After the loop the reader sits on the last attribute. Skip from there moves past the
        ' whole element and leaves the reader on the node after it.
        rdr.Skip()

    End Sub
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String

        ' With no prefix (Nothing or empty), the bare name is returned; prefix sez gives
        ' sez:SezRisVerMNSLU. All calls shown pass no prefix, so the written and expected element
        ' names are unprefixed.
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "SezRisVerMNSLU"
        Else
            Return ns_prefix & ":" & "SezRisVerMNSLU"
        End If

    End Function

End Class
