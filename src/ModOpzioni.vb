' Forms the base for calculation options, mirroring the input data base: a nested Campi keeps the
' marker that ModModello.Calcola stamps after a successful run and that ModRisultati checks
' against. Derived classes add option fields, their own checks and the reading and writing of
' values through PrmParametri; each public entry point wraps the caller's listener and returns
' only the errors raised during that call. Clearing the marker through
' SegnalaModificaOpzioniCalcolo makes linked results invalid, and XML conversion, cloning and
' equality of the base fields go through the single Campi instance.
Option Strict On
Option Explicit On
Imports System.Xml

<Serializable()> _
Public MustInherit Class ModOpzioni
    Implements ICloneable, IErrAutoDiagnosi, IXmlConvertibile

    '----------------------------------------------------------------------------------------------------
    ' Classe annidata Campi
    '----------------------------------------------------------------------------------------------------

    <Serializable()> _
    Protected Class Campi
        Implements ICloneable, IXmlConvertibile

        ''' <summary>
        ''' Stamp of the last calculation run that used these options.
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

        ''' <summary>
        ''' Writes ModOpzioni_Campi with only the version attribute and the marker's own output
        ''' inside it.
        ''' </summary>
        Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
            wrt.WriteStartElement("ModOpzioni_Campi", ns_uri)

            wrt.WriteAttributeString("versione", ns_uri, "1.0")
            m_mar.ConvertiInXml(wrt, ns_uri)

            wrt.WriteEndElement()
        End Sub

        Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
            Dim letto_ver As Boolean = False

            ' The reader must be on ModOpzioni_Campi with versione as its first attribute and
            ' value 1.0; other attributes are not read.
            If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "ModOpzioni_Campi" Then Throw New ErrXmlConvNomeElementoException("ModOpzioni_Campi", rdr.LocalName)
            If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("ModOpzioni_Campi", "versione")
            If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("ModOpzioni_Campi", rdr.Value)

            ' The saved depth separates children from what follows; an element with no content
            ' leaves the marker unchanged.
            rdr.MoveToElement()
            Dim d As Integer = rdr.Depth
            rdr.Read()
            If rdr.Depth <= d Then Exit Sub

            ' Only the first child element is handed to the marker, then XmlConv.XmlEsciDaElemento
            ' is given the saved depth.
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
        ''' The marker is cloned so a copy is stamped and invalidated independently.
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
    ' Membri di ModOpzioni
    '----------------------------------------------------------------------------------------------------

    Private m_c As New Campi

    ''' <summary>
    ''' These Friend accessors are read by ModRisultati.Convalida, which compares the options' stamp
    ''' with the data's.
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

    ''' <summary>
    ''' Given the same id and time as the data after a successful run.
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
    ''' Call after any option change; linked results then report Validi False and the next Calcola
    ''' recomputes.
    ''' </summary>
    Protected Sub SegnalaModificaOpzioniCalcolo()
        m_c.Marchio.Valido = False
    End Sub

    Protected MustOverride Sub EseguiControllo(ByVal aee As IErrAscoltatoreEsteso)
    Public Function Controlla() As Integer Implements IErrAutoDiagnosi.Controlla
        Dim aee As New ErrAscoltaEccezione(Nothing, False)
        EseguiControllo(aee)
        Return aee.NumeroErrori
    End Function
    ''' <summary>
    ''' Subtracting the starting count keeps the result to errors from this check;
    ''' ModModello.Calcola stops when it is above zero.
    ''' </summary>
    Public Function Controlla(ByVal aee As IErrAscoltatoreEsteso) As Integer Implements IErrAutoDiagnosi.Controlla
        Dim aee1 As New ErrAscoltaEccezione(aee, True)
        Dim ie As Integer = aee1.NumeroErrori
        EseguiControllo(aee1)
        Return aee1.NumeroErrori - ie
    End Function

    Public MustOverride Sub ReimpostaValori()

    Protected MustOverride Sub EseguiScritturaValori(ByVal prm As PrmParametri, ByVal aee As IErrAscoltatoreEsteso)
    ''' <summary>
    ''' Same counting as Controlla, with the wrapper built from the listener alone; the result is
    ''' the number of errors raised while writing values to prm.
    ''' </summary>
    Public Function ScriviValori(ByVal prm As PrmParametri, ByVal aee As IErrAscoltatoreEsteso) As Integer
        Dim aee1 As New ErrAscoltaEccezione(aee)
        Dim ie As Integer = aee1.NumeroErrori
        EseguiScritturaValori(prm, aee1)
        Return aee1.NumeroErrori - ie
    End Function

    Protected MustOverride Sub EseguiLetturaValori(ByVal prm As PrmParametri, ByVal aee As IErrAscoltatoreEsteso)
    ''' <summary>
    ''' Mirror of ScriviValori for reading values from prm; the marker is not cleared here, so
    ''' invalidation after reading is left to the derived class.
    ''' </summary>
    Public Function LeggiValori(ByVal prm As PrmParametri, ByVal aee As IErrAscoltatoreEsteso) As Integer
        Dim aee1 As New ErrAscoltaEccezione(aee)
        Dim ie As Integer = aee1.NumeroErrori
        EseguiLetturaValori(prm, aee1)
        Return aee1.NumeroErrori - ie
    End Function

    Protected MustOverride Sub ConvertiDerivataInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String, ByVal c As Campi)
    Protected MustOverride Sub ConvertiDerivataDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String, ByVal c As Campi)

    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        ConvertiDerivataInXml(wrt, ns_uri, m_c)
    End Sub
    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        ConvertiDerivataDaXml(rdr, ns_uri, m_c)
    End Sub

    Public MustOverride Function Clone() As ModOpzioni
    ''' <summary>
    ''' The derived Clone builds the copy, then the marker record is replaced with a copy of this
    ''' instance's Campi.
    ''' </summary>
    Private Function CloneICloneable() As Object Implements ICloneable.Clone
        Dim nuovo As ModOpzioni = Clone()
        nuovo.m_c = Me.m_c.Clone
        Return nuovo
    End Function
    ''' <summary>
    ''' Only the markers are compared.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Not TypeOf obj Is ModOpzioni Then Return False
        Dim mc As ModOpzioni = CType(obj, ModOpzioni)

        If Not m_c.Equals(mc.m_c) Then Return False

        Return True
    End Function
    Public Shared Operator =(ByVal a As ModOpzioni, ByVal b As ModOpzioni) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Shared Operator <>(ByVal a As ModOpzioni, ByVal b As ModOpzioni) As Boolean
        Return Not a = b
    End Operator

    Public Sub New()
    End Sub

End Class
