' Holds the outcome of a TA check on a section: the extreme stresses and strains and the allowable
' stress. TensAmmRispettata compares both stress extremes, in absolute value, with the allowable
' stress. The strains are stored, compared and serialized but play no part in that check. Equals,
' the operators and Clone work field by field. ConvertiInXml and ConvertiDaXml share one attribute
' layout with versione first, so they must change together.
Imports System.Xml

'+++++++++++++++++++
'Risultati della verifica delle MN secondo TA
Public Class SezRisVerMNTA
    Implements ICloneable
    Implements IXmlConvertibile

    Private m_nome As String        'Nome della sezione

    Private m_ten_max As Double     'Tensione massima
    Private m_ten_min As Double     'Tensione minima
    Private m_ten_amm As Double     'Tensione ammissibile
    Private m_def_max As Double     'Deformazione massima
    Private m_def_min As Double     'Deformazione minima

    'new
    Public Sub New(ByVal nome As String)
        m_nome = nome
        m_ten_max = 0.0
        m_ten_min = 0.0
        ' All values start at 0.0, so a fresh result passes TensAmmRispettata because 0 > 0 is
        ' False. The allowable stress has to be set before the check distinguishes anything.
        m_ten_amm = 0.0
        m_def_max = 0.0
        m_def_min = 0.0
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


    'Tensione ammissibile
    Public Property TensioneAmmissibile() As Double
        Get
            Return m_ten_amm
        End Get
        Set(ByVal value As Double)
            m_ten_amm = value
        End Set
    End Property

    'The verification of the limitations is passed if this true.
    Public Function TensAmmRispettata() As Boolean
        ' Both stresses are taken in absolute value, so negative and positive stresses face the
        ' same limit, and the compare is strict. With an allowable stress of 2550, a minimum of
        ' -2550 passes and -2600 fails.
        If Math.Abs(m_ten_min) > m_ten_amm Or Math.Abs(m_ten_max) > m_ten_amm Then
            Return False
        End If
        Return True
    End Function

    '+++++++++

    'Metodo per la copia profonda
    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
    Public Function Clone() As SezRisVerMNTA
        ' All fields are Double or immutable String, so the memberwise copy shares nothing that
        ' can change.
        Return CType(Me.MemberwiseClone(), SezRisVerMNTA)
    End Function

    '-------------------------
    'Equals
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        'If obj is nothing or of a different type returns false
        If obj Is Nothing Then Return False
        If Not TypeOf obj Is SezRisVerMNTA Then Return False

        'Dynamic casting of obj
        Dim sez_b As SezRisVerMNTA = CType(obj, SezRisVerMNTA)

        'Check properties
        If Me.m_nome <> sez_b.m_nome Then Return False

        ' Doubles are compared exactly, so values differing only by rounding are unequal. NaN in
        ' any field makes an object unequal to its own clone.
        If Me.m_ten_max <> sez_b.m_ten_max Then Return False
        If Me.m_ten_min <> sez_b.m_ten_min Then Return False
        If Me.m_ten_amm <> sez_b.m_ten_amm Then Return False
        If Me.m_def_max <> sez_b.m_def_max Then Return False
        If Me.m_def_min <> sez_b.m_def_min Then Return False

        'Everything is ok
        Return True
    End Function

    'Operatore uguaglianza e disuguaglianza
    Public Shared Operator =(ByVal a As SezRisVerMNTA, ByVal b As SezRisVerMNTA) As Boolean
        'If a is a nothing returns true only when b is nothing too
        If a Is Nothing Then Return b Is Nothing
        ' A non-null a compared with Nothing gives False through Equals' first check.
        Return a.Equals(b)
    End Operator
    Public Shared Operator <>(ByVal a As SezRisVerMNTA, ByVal b As SezRisVerMNTA) As Boolean
        ' Defined as the negation of =, so it returns True when exactly one of a and b is Nothing.
        Return Not (a = b)
    End Operator


    '*********************
    'XmlConvertible

    Public Sub ConvertiInXml(ByVal wrt As Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        'SezRisVerMNTA
        wrt.WriteStartElement(NomeElementoXml(""), ns_uri)

        'Versione
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        'Nome
        wrt.WriteAttributeString("nome", ns_uri, Me.m_nome)
        'Limiti
        wrt.WriteAttributeString("ten_max", ns_uri, XmlConvert.ToString(Me.m_ten_max))
        wrt.WriteAttributeString("ten_min", ns_uri, XmlConvert.ToString(Me.m_ten_min))
        wrt.WriteAttributeString("ten_amm", ns_uri, XmlConvert.ToString(Me.m_ten_amm))
        wrt.WriteAttributeString("def_max", ns_uri, XmlConvert.ToString(Me.m_def_max))
        wrt.WriteAttributeString("def_min", ns_uri, XmlConvert.ToString(Me.m_def_min))

        wrt.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Requires the reader on a SezRisVerMNTA start element whose first attribute is versione with
    ''' value 1.0, and throws otherwise. Missing attributes leave their fields unchanged.
    ''' </summary>
    Public Sub ConvertiDaXml(ByVal rdr As Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        'SezRisVerMNTA
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> NomeElementoXml("") Then
            Throw New ErrXmlConvNomeElementoException(NomeElementoXml(""), rdr.LocalName)
        End If

        'Versione
        If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException(NomeElementoXml(""), "versione")
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException(NomeElementoXml(""), rdr.Value)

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
                Case "ten_amm"
                    Me.m_ten_amm = XmlConvert.ToDouble(rdr.Value)
                Case "def_max"
                    Me.m_def_max = XmlConvert.ToDouble(rdr.Value)
                Case "def_min"
                    Me.m_def_min = XmlConvert.ToDouble(rdr.Value)

            End Select
        Loop While rdr.MoveToNextAttribute

        ' Skip from the last attribute moves past the whole element, leaving the reader on the
        ' following node.
        rdr.Skip()

    End Sub
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String

        ' With no prefix (Nothing or empty), the bare name comes back; prefix sez gives
        ' sez:SezRisVerMNTA.
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "SezRisVerMNTA"
        Else
            Return ns_prefix & ":" & "SezRisVerMNTA"
        End If

    End Function

End Class
