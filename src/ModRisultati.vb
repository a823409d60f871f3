' Forms the base for calculation results that know whether they still match the data and options
' they were computed from. The nested Campi holds a marker: Convalida copies the data's stamp into
' it once data and options carry matching stamps, and Validi compares all three markers, so
' ModModello.Calcola can skip recomputation while nothing has changed. Derived classes link the
' data and options and call SegnalaModifica when the results themselves change; XML conversion,
' cloning and equality of the base field go through the single Campi instance.
Option Strict On
Option Explicit On
Imports System.Xml

<Serializable()> _
Public MustInherit Class ModRisultati
    Implements ICloneable, IXmlConvertibile

    '----------------------------------------------------------------------------------------------------
    ' Classe annidata Campi
    '----------------------------------------------------------------------------------------------------

    <Serializable()> _
    Protected Class Campi
        Implements ICloneable, IXmlConvertibile

        ''' <summary>
        ''' Copy of the stamp of the data and options these results were computed from.
        ''' </summary>
        Private m_mar As New Util.Marchio

        Public Property Marchio() As Util.Marchio
            Get
                Return m_mar
            End Get
            Set(ByVal v As Util.Marchio)
                m_mar = v
            End Set
        End Property

        Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
            wrt.WriteStartElement("ModRisultati_Campi", ns_uri)

            wrt.WriteAttributeString("versione", ns_uri, "1.0")
            m_mar.ConvertiInXml(wrt, ns_uri)

            wrt.WriteEndElement()
        End Sub

        Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
            Dim letto_ver As Boolean = False

            ' The reader must be on ModRisultati_Campi with versione as its first attribute and
            ' value 1.0.
            If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "ModRisultati_Campi" Then Throw New ErrXmlConvNomeElementoException("ModRisultati_Campi", rdr.LocalName)
            If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("ModRisultati_Campi", "versione")
            If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("ModRisultati_Campi", rdr.Value)

            ' Content is optional; when present, only the first child element is read, by the
            ' marker.
            rdr.MoveToElement()
            Dim d As Integer = rdr.Depth
            rdr.Read()
            If rdr.Depth <= d Then Exit Sub

            Do
                If rdr.NodeType = XmlNodeType.Element Then
                    m_mar.ConvertiDaXml(rdr, ns_uri)
                    XmlConv.XmlEsciDaElemento(rdr, d)
                    Exit Sub
                End If
                rdr.Read()
            Loop While rdr.Depth > d
        End Sub

        ''' <summary>
        ''' The marker is cloned so invalidating a copy leaves the original valid.
        ''' </summary>
        Public Function Clone() As Campi
            Dim nuovo As Campi = CType(Me.MemberwiseClone, Campi)
            nuovo.m_mar = Me.m_mar.Clone
            Return nuovo
        End Function
        Private Function CloneICloneable() As Object Implements ICloneable.Clone
            Return Clone()
        End Function
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If obj Is Nothing Then Return False
            If Not TypeOf obj Is Campi Then Return False
            Dim mc As Campi = CType(obj, Campi)

            If Not m_mar.Equals(mc.m_mar) Then Return False

            Return True
        End Function

    End Class

    '----------------------------------------------------------------------------------------------------
    ' Membri di ModRisultati
    '----------------------------------------------------------------------------------------------------

    Private m_c As New Campi

    ''' <summary>
    ''' Derived classes return the linked parts; Nothing for either makes Validi and Convalida
    ''' return False.
    ''' </summary>
    Protected MustOverride ReadOnly Property DatiCollegati() As ModDati
    Protected MustOverride ReadOnly Property OpzioniCollegate() As ModOpzioni

    Protected Friend ReadOnly Property Validi() As Boolean
        Get
            Dim da As ModDati = DatiCollegati
            Dim oc As ModOpzioni = OpzioniCollegate
            If da Is Nothing Or oc Is Nothing Then Return False
            ' Valid only when all three markers are valid and the results' marker equals both the
            ' data's and the options'. After a run stamping G and T, a SegnalaModifica on the data
            ' clears its validity and this becomes False even though the ids still match.
            If da.MarchioValido And oc.MarchioValido And m_c.Marchio.Valido AndAlso (da.MarchioUgualeA(m_c.Marchio) And oc.MarchioUgualeA(m_c.Marchio)) Then Return True
            Return False
        End Get
    End Property
    Friend Function Convalida() As Boolean
        Dim da As ModDati = DatiCollegati
        Dim oc As ModOpzioni = OpzioniCollegate
        If da Is Nothing Or oc Is Nothing Then Return False
        ' Data and options must carry the same validity, id and time, as they do right after
        ' Calcola stamps them; otherwise nothing changes and False is returned.
        If Not da.MarchioUgualeA(oc.MarchioValido, oc.MarchioId, oc.MarchioData) Then Return False
        ' Only the data's id and time are copied; the data and options markers stay as they are.
        m_c.Marchio.Assegna(da.MarchioId, da.MarchioData)
        Return True
    End Function
    Friend Sub Invalida()
        m_c.Marchio.Valido = False
    End Sub

    ''' <summary>
    ''' For derived classes to call when result values change directly, so Validi turns False and
    ''' the next Calcola recomputes.
    ''' </summary>
    Protected Sub SegnalaModifica()
        Invalida()
    End Sub

    Protected MustOverride Sub ConvertiDerivataInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String, ByVal c As Campi)
    Protected MustOverride Sub ConvertiDerivataDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String, ByVal c As Campi)

    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        ConvertiDerivataInXml(wrt, ns_uri, m_c)
    End Sub
    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        ConvertiDerivataDaXml(rdr, ns_uri, m_c)
    End Sub

    Public MustOverride Function Clone() As ModRisultati
    ''' <summary>
    ''' The derived Clone builds the copy, then the marker record is replaced with a copy of this
    ''' instance's Campi.
    ''' </summary>
    Private Function CloneICloneable() As Object Implements ICloneable.Clone
        Dim nuovo As ModRisultati = Clone()
        nuovo.m_c = Me.m_c.Clone
        Return nuovo
    End Function
    ''' <summary>
    ''' Only the markers are compared, not result values.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Not TypeOf obj Is ModRisultati Then Return False
        Dim mc As ModRisultati = CType(obj, ModRisultati)

        If Not m_c.Equals(mc.m_c) Then Return False

        Return True
    End Function
    Public Shared Operator =(ByVal a As ModRisultati, ByVal b As ModRisultati) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Shared Operator <>(ByVal a As ModRisultati, ByVal b As ModRisultati) As Boolean
        Return Not a = b
    End Operator

    Public Sub New()
    End Sub

End Class
