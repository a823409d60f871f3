' Holds the shared base for calculation input data: a nested Campi record keeps a marker
' (Util.Marchio) and a flag for checking every entered value, and derived classes add their own
' fields and checks. The marker ties this data to one calculation run: ModModello.Calcola stamps
' it through Marchia, ModRisultati compares against it through MarchioUgualeA and MarchioValido,
' and SegnalaModifica clears its validity so linked results stop counting as valid. XML
' conversion, cloning and equality of the base fields all go through the single Campi instance,
' which derived classes receive as a parameter when they convert themselves.
Option Strict On
Option Explicit On
Imports System.Xml

<Serializable()> _
Public MustInherit Class ModDati
    Implements ICloneable, IErrAutoDiagnosi, IXmlConvertibile

    '----------------------------------------------------------------------------------------------------
    ' Classe annidata Campi
    '----------------------------------------------------------------------------------------------------

    <Serializable()> _
    Protected Class Campi
        Implements ICloneable, IXmlConvertibile

        ''' <summary>
        ''' Stamp of the last calculation run that used this data; Clone copies it separately so a
        ''' copy gets its own marker.
        ''' </summary>
        Private m_mar As New Util.Marchio
        ''' <summary>
        ''' Defaults to True, so checks on every entered value are on until turned off.
        ''' </summary>
        Private m_cda As Boolean = True

        Public Property Marchio() As Util.Marchio
            Get
                Return m_mar
            End Get
            Set(ByVal v As Util.Marchio)
                m_mar = v
            End Set
        End Property
        Public Property ControllaOgniDatoInserito() As Boolean
            Get
                Return m_cda
            End Get
            Set(ByVal v As Boolean)
                m_cda = v
            End Set
        End Property

        ''' <summary>
        ''' Writes one ModDati_Campi element holding the version, the cda flag and then whatever the
        ''' marker writes, all in ns_uri; ConvertiDaXml expects versione as the first attribute.
        ''' </summary>
        Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
            wrt.WriteStartElement("ModDati_Campi", ns_uri)

            wrt.WriteAttributeString("versione", ns_uri, "1.0")
            wrt.WriteAttributeString("cda", ns_uri, XmlConvert.ToString(m_cda))
            m_mar.ConvertiInXml(wrt, ns_uri)

            wrt.WriteEndElement()
        End Sub

        Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
            Dim letto_ver As Boolean = False

            ' The reader must sit on the ModDati_Campi element itself, and its first attribute
            ' must be versione with value 1.0; attribute order matters, so versione in a later
            ' position fails even with the right value.
            If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "ModDati_Campi" Then Throw New ErrXmlConvNomeElementoException("ModDati_Campi", rdr.LocalName)
            If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("ModDati_Campi", "versione")
            If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("ModDati_Campi", rdr.Value)
            ' The loop starts on the versione attribute already read, which the Select ignores;
            ' unknown attributes are passed over, and a missing cda leaves the current flag.
            Do
                Select Case rdr.LocalName
                    Case "cda" : m_cda = XmlConvert.ToBoolean(rdr.Value)
                End Select
            Loop While rdr.MoveToNextAttribute

            ' Back on the element, its depth is kept so children can be told from following nodes;
            ' if the next node is not deeper, the element has no content and the marker keeps its
            ' current value.
            rdr.MoveToElement()
            Dim d As Integer = rdr.Depth
            rdr.Read()
            If rdr.Depth <= d Then Exit Sub

            ' Only the first child element is read, by the marker; text or whitespace before it is
            ' skipped, and XmlConv.XmlEsciDaElemento is given the saved depth.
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
        ''' MemberwiseClone copies the flag; the marker is cloned so the copy can be restamped or
        ''' invalidated without touching the original.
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
            Dim v As Campi = CType(obj, Campi)

            If Not m_mar.Equals(v.m_mar) Then Return False
            If m_cda <> v.m_cda Then Return False

            Return True
        End Function

    End Class

    '----------------------------------------------------------------------------------------------------
    ' Membri di ModDati
    '----------------------------------------------------------------------------------------------------

    Private m_c As New Campi

    ''' <summary>
    ''' These Friend accessors are read by ModRisultati.Validi and Convalida without exposing Campi.
    ''' </summary>
    Friend ReadOnly Property MarchioValido() As Boolean
        Get
            Return m_c.Marchio.Valido
        End Get
    End Property
    Friend ReadOnly Property MarchioId() As Guid
        Get
            Return m_c.Marchio.Id
        End Get
    End Property
    Friend ReadOnly Property MarchioData() As Date
        Get
            Return m_c.Marchio.Data
        End Get
    End Property

    Public Property ControllaOgniDatoInserito() As Boolean
        Get
            Return m_c.ControllaOgniDatoInserito
        End Get
        Set(ByVal v As Boolean)
            m_c.ControllaOgniDatoInserito = v
        End Set
    End Property

    ''' <summary>
    ''' Called by ModModello.Calcola after a successful run, with the same id and time given to the
    ''' options.
    ''' </summary>
    Friend Sub Marchia(ByVal m As Guid, ByVal d As Date)
        m_c.Marchio.Assegna(m, d)
    End Sub
    Friend Function MarchioUgualeA(ByVal m As Util.Marchio) As Boolean
        Return m_c.Marchio.Equals(m)
    End Function
    Friend Function MarchioUgualeA(ByVal v As Boolean, ByVal id As Guid, ByVal d As Date) As Boolean
        Return m_c.Marchio.Equals(v, id, d)
    End Function

    ''' <summary>
    ''' Derived classes call this after changing an input; with the marker no longer valid,
    ''' ModRisultati.Validi returns False and the next Calcola recomputes.
    ''' </summary>
    Protected Sub SegnalaModifica()
        m_c.Marchio.Valido = False
    End Sub

    Protected MustOverride Sub EseguiControllo(ByVal aee As IErrAscoltatoreEsteso)
    Public Function Controlla() As Integer Implements IErrAutoDiagnosi.Controlla
        Dim aee As New ErrAscoltaEccezione(Nothing, False)
        EseguiControllo(aee)
        Return aee.NumeroErrori
    End Function
    ''' <summary>
    ''' Subtracting the count read before the check limits the result to errors raised during this
    ''' check; ModModello.Calcola stops when it is above zero.
    ''' </summary>
    Public Function Controlla(ByVal aee As IErrAscoltatoreEsteso) As Integer Implements IErrAutoDiagnosi.Controlla
        Dim aee1 As New ErrAscoltaEccezione(aee, True)
        Dim ie As Integer = aee1.NumeroErrori
        EseguiControllo(aee1)
        Return aee1.NumeroErrori - ie
    End Function
    ''' <summary>
    ''' The check runs only when the flag is set, and its count is not used here.
    ''' </summary>
    Protected Sub ControllaDatoInserito()
        If Not m_c.ControllaOgniDatoInserito Then Exit Sub
        Controlla(Nothing)
    End Sub

    Protected MustOverride Sub ConvertiDerivataInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String, ByVal c As Campi)
    Protected MustOverride Sub ConvertiDerivataDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String, ByVal c As Campi)

    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        ConvertiDerivataInXml(wrt, ns_uri, m_c)
    End Sub
    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        ConvertiDerivataDaXml(rdr, ns_uri, m_c)
    End Sub

    Public MustOverride Function Clone() As ModDati
    ''' <summary>
    ''' The derived Clone builds the copy, then its base fields are replaced with a copy of this
    ''' instance's Campi; the public Clone returns the derived result without this step.
    ''' </summary>
    Private Function CloneICloneable() As Object Implements ICloneable.Clone
        Dim nuovo As ModDati = Clone()
        nuovo.m_c = Me.m_c.Clone
        Return nuovo
    End Function
    ''' <summary>
    ''' Only the base fields are compared, so derived instances with equal marker and flag are equal
    ''' here unless a derived class overrides Equals.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Not TypeOf obj Is ModDati Then Return False
        Dim mc As ModDati = CType(obj, ModDati)

        If Not m_c.Equals(mc.m_c) Then Return False

        Return True
    End Function
    ''' <summary>
    ''' Nothing equals only Nothing; otherwise Equals decides, and it returns False for a Nothing
    ''' right side.
    ''' </summary>
    Public Shared Operator =(ByVal a As ModDati, ByVal b As ModDati) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Shared Operator <>(ByVal a As ModDati, ByVal b As ModDati) As Boolean
        Return Not a = b
    End Operator

    Public Sub New()
    End Sub

End Class
