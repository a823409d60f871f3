''' <summary>
''' Reads, writes or replaces a catalog in an XML file through the overridable methods of
''' CtlCatalogo, using the application's namespace prefix and URI and "Catalogo" as the root name.
''' CtlElemento holds the number of times an entry was chosen and the time of the last choice. It
''' supplies four comparers for sorting by either value, and turns itself into or out of a versioned
''' XML element. CtlCatalogo is the abstract base that subclasses fill in with names, entries,
''' sorting and cloning. It handles the file side: finding the element, wrapping it in a root, or
''' replacing it inside an existing file.
''' </summary>
Public Module Ctl
    '
    Public Sub Leggi(ByVal nf As String, ByVal o As CtlCatalogo)
        ' Reading needs only the prefix to find the element; the URI is not passed on.
        o.CtlLeggiXml(nf, App.XmlNsPrefixCalrara)
    End Sub
    '
    Public Sub Scrivi(ByVal nf As String, ByVal o As CtlCatalogo)
        o.CtlScriviXml(nf, "Catalogo", App.XmlNsPrefixCalrara, App.XmlNsURICalrara)
    End Sub
    '
    Public Sub Sostituisci(ByVal nf As String, ByVal o As CtlCatalogo)
        ' Unlike Scrivi, an existing file is kept and only this catalog's element in it is
        ' replaced or added.
        o.CtlSostituisciXml(nf, "Catalogo", App.XmlNsPrefixCalrara, App.XmlNsURICalrara)
    End Sub
    '
End Module

''' <summary>
''' Classe che rappresenta il risultato di una scelta
''' in un catalogo di un framework.
''' In particolare rappresenta le informazioni generiche di una
''' scelta in catalogo (numero scelte, data ultima scelta)
''' </summary>
<Serializable()> _
Public MustInherit Class CtlElemento
    Implements ICloneable
    Implements IXmlConvertibile
    '
    Private m_ns As Integer
    ''' <summary>
    ''' Date.MinValue marks an entry never chosen; after reading XML it holds local time.
    ''' </summary>
    Private m_ds As DateTime
    '
    Public MustOverride Function Clone() As CtlElemento
    '
    Protected Friend Shared Function ConfrontaPerNumeroScelteCres(ByVal x As CtlElemento, ByVal y As CtlElemento) As Integer
        ' A Nothing entry sorts before any real entry. Both Nothing gives 0.
        If (x Is Nothing = True AndAlso y Is Nothing = True) Then Return 0
        If (x Is Nothing = True) Then Return -1
        If (y Is Nothing = True) Then Return 1
        '
        If (x.m_ns < y.m_ns) Then Return -1
        If (x.m_ns > y.m_ns) Then Return 1
        '
        Return 0
    End Function
    '
    Protected Friend Shared Function ConfrontaPerNumeroScelteDecr(ByVal x As CtlElemento, ByVal y As CtlElemento) As Integer
        ' The Nothing checks match the ascending comparer, so Nothing still comes first. Only the
        ' count test is inverted: counts 3 and 5 give 1, so 5 sorts before 3.
        If (x Is Nothing = True AndAlso y Is Nothing = True) Then Return 0
        If (x Is Nothing = True) Then Return -1
        If (y Is Nothing = True) Then Return 1
        '
        If (x.m_ns < y.m_ns) Then Return 1
        If (x.m_ns > y.m_ns) Then Return -1
        '
        Return 0
    End Function
    '
    Protected Friend Shared Function ConfrontaPerDataUltimaSceltaCres(ByVal x As CtlElemento, ByVal y As CtlElemento) As Integer
        ' An entry never chosen (Date.MinValue) sorts before every dated entry.
        If (x Is Nothing = True AndAlso y Is Nothing = True) Then Return 0
        If (x Is Nothing = True) Then Return -1
        If (y Is Nothing = True) Then Return 1
        '
        If (x.m_ds < y.m_ds) Then Return -1
        If (x.m_ds > y.m_ds) Then Return 1
        '
        Return 0
    End Function
    '
    Protected Friend Shared Function ConfrontaPerDataUltimaSceltaDecr(ByVal x As CtlElemento, ByVal y As CtlElemento) As Integer
        ' Most recent first. Never-chosen entries go to the end, but Nothing entries still come
        ' first.
        If (x Is Nothing = True AndAlso y Is Nothing = True) Then Return 0
        If (x Is Nothing = True) Then Return -1
        If (y Is Nothing = True) Then Return 1
        '
        If (x.m_ds < y.m_ds) Then Return 1
        If (x.m_ds > y.m_ds) Then Return -1
        '
        Return 0
    End Function
    '
    Public Sub New()
        ' The state of an entry never chosen: zero choices and the Date.MinValue marker.
        m_ns = 0
        m_ds = Date.MinValue
    End Sub
    '
    Public Sub New(ByVal m As CtlElemento)
        ' Copies only the base fields; m must not be Nothing.
        m_ns = m.m_ns
        m_ds = m.m_ds
    End Sub
    '
    Public Property CtlNumeroScelte() As Integer
        Get
            Return m_ns
        End Get
        Set(ByVal Value As Integer)
            m_ns = Value
        End Set
    End Property
    '
    Public Property CtlDataUltimaScelta() As DateTime
        Get
            Return m_ds
        End Get
        Set(ByVal Value As DateTime)
            m_ds = Value
        End Set
    End Property
    '
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        ' Routes the untyped ICloneable call to the typed Clone, so the subclass decides what is
        ' copied.
        Return Clone()
    End Function
    '
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If (obj Is Nothing = True) Then Return False
        ' Only the count and date are compared, so instances of different subclasses with equal
        ' values are equal unless a subclass overrides this.
        If (TypeOf obj Is CtlElemento = False) Then Return False
        Dim m As CtlElemento = DirectCast(obj, CtlElemento)
        If (Me.m_ns <> m.m_ns) Then Return False
        If (Me.m_ds <> m.m_ds) Then Return False
        Return True
    End Function
    '
    Public Overloads Shared Operator =(ByVal a As CtlElemento, ByVal b As CtlElemento) As Boolean
        ' A Nothing left operand equals only a Nothing right operand, so Nothing <> Nothing is
        ' False.
        If (a Is Nothing = True) Then Return (b Is Nothing)
        ' Equals returns False when only b is Nothing.
        Return a.Equals(b)
    End Operator
    '
    Public Overloads Shared Operator <>(ByVal a As CtlElemento, ByVal b As CtlElemento) As Boolean
        ' Defined as the negation of = so the two operators always agree.
        Return (a = b) = False
    End Operator
    '
    Public Overridable Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        ' "versione" must be the first attribute written, because ConvertiDaXml rejects the
        ' element when it is not first.
        wrt.WriteStartElement("CtlElemento", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("ns", ns_uri, Xml.XmlConvert.ToString(Me.m_ns))
        ' The date is stored as UTC, so a file read in another time zone gives back the same
        ' instant.
        wrt.WriteAttributeString("ds", ns_uri, Xml.XmlConvert.ToString(Me.m_ds, Xml.XmlDateTimeSerializationMode.Utc))
        wrt.WriteEndElement()
    End Sub
    '
    Public Overridable Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        ' Precondition: the reader sits on the CtlElemento start element itself.
        If (rdr.NodeType <> Xml.XmlNodeType.Element) OrElse (rdr.LocalName <> "CtlElemento") Then
            Throw New ErrXmlConvNomeElementoException("CtlElemento", rdr.LocalName)
        End If
        ' Position matters: a "versione" attribute that is present but not first still raises the
        ' missing-attribute error.
        If (rdr.MoveToFirstAttribute() = False OrElse rdr.LocalName <> "versione") Then
            Throw New ErrXmlConvAttributoMancanteException("CtlElemento", "versione")
        End If
        If (rdr.Value <> "1.0") Then
            Throw New ErrXmlConvVersioneException("CtlElemento", rdr.Value)
        End If
        ' Unknown attributes are skipped. A missing "ns" or "ds" leaves the current value. Bad
        ' number or date text raises the XmlConvert exception.
        While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "ns"
                    m_ns = Xml.XmlConvert.ToInt32(rdr.Value)
                Case "ds"
                    m_ds = Xml.XmlConvert.ToDateTime(rdr.Value, Xml.XmlDateTimeSerializationMode.Utc)
                    ' The MinValue marker is kept as it is instead of being passed through
                    ' ToLocalTime, so a never-chosen entry stays recognisable.
                    If (m_ds = Date.MinValue) Then
                        m_ds = Date.MinValue
                    Else
                        m_ds = m_ds.ToLocalTime()
                    End If
            End Select
        End While
        ' Moves the reader past this element so the caller can go on with the next node.
        rdr.Skip()
    End Sub
    '
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        ' Gives the qualified name used to look for the element. With no prefix, the bare local
        ' name is used.
        If (String.IsNullOrEmpty(ns_prefix) = True) Then
            Return "CtlElemento"
        Else
            Return ns_prefix & ":CtlElemento"
        End If
    End Function
End Class

''' <summary>
''' Finestra di controllo e gestione dei CTL
''' Non deve ereditare direttamente da CtlElemento in quanto
''' non rappresenta una scelta in sè
''' </summary>
<Serializable()> _
Public MustInherit Class CtlCatalogo
    Implements ICloneable
    Implements IXmlConvertibile
    ''
    ''
    Public MustOverride ReadOnly Property CtlNomeEleXML() As String
    ''
    ''
    Public MustOverride ReadOnly Property CtlCatNumero() As Integer
    ''
    Default Public MustOverride ReadOnly Property CtlCatNome(ByVal i As Integer) As String
    ''
    Public MustOverride Property CtlCatPredefinito(ByVal i As Integer) As Integer
    ''
    ''
    Public MustOverride Sub CtlOrdinaPerNumeroScelteCres()
    Public MustOverride Sub CtlOrdinaPerNumeroScelteDecr()
    Public MustOverride Sub CtlOrdinaPerDataUltimaSceltaCres()
    Public MustOverride Sub CtlOrdinaPerDataUltimaSceltaDecr()
    ''
    Public MustOverride Function Clone() As CtlCatalogo
    ''
    Public Sub New()
    End Sub
    ''
    Public Sub New(ByVal m As CtlCatalogo)
    End Sub
    ''
    ''
    Public Overridable Sub CtlLeggiXml( _
                ByVal nf As String, _
                ByVal ns_pre As String _
            )
        ' Cerchiamo il punto giusto per lavorare
        Dim nomeele As String = Me.CtlNomeEleXML
        ' When the search reaches EOF, the element is taken as absent. The reader is closed on
        ' every path, including when the conversion fails.
        Dim rdr As Xml.XmlTextReader = XmlConv.XmlFileApriCerca(nf, nomeele, ns_pre)
        If (rdr.EOF = True) Then
            rdr.Close()
            Throw New ErrXmlConvElementoMancanteException(nomeele)
        End If
        '
        ' Convertiamo
        Try
            Me.ConvertiDaXml(rdr, ns_pre)
        Catch ex As Exception
            rdr.Close()
            Throw
        End Try
        rdr.Close()
    End Sub
    '
    Public Overridable Sub CtlScriviXml( _
                ByVal nf As String, _
                ByVal nrad As String,
                ByVal ns_pre As String, _
                ByVal ns_uri As String _
            )
        ' Output is a root element with the given prefix, name and URI, plus its own "versione"
        ' attribute. The catalog's content goes inside it.
        Dim wrt As Xml.XmlTextWriter = XmlConv.XmlFileSalvaApri(nf)
        wrt.WriteStartElement(ns_pre, nrad, ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        Me.ConvertiInXml(wrt, ns_uri)
        wrt.WriteEndElement()
        XmlConv.XmlFileSalvaChiudi(wrt)
    End Sub
    '
    Public Overridable Sub CtlSostituisciXml( _
                ByVal nf As String, _
                ByVal nrad As String,
                ByVal ns_pre As String, _
                ByVal ns_uri As String _
            )
        ' When there is no file yet, a full write with root is the same as a replace.
        If (IO.File.Exists(nf) = False) Then
            Me.CtlScriviXml(nf, nrad, ns_pre, ns_uri)
        Else
            Dim nomeele As String = Me.CtlNomeEleXML
            ' Only a result of exactly 1 counts as a replacement; any other result appends the
            ' element under the named root.
            If (XmlConv.XmlEleSostituisci(nf, nomeele, ns_pre, 1, _
                                  Me, ns_uri, 1) <> 1) Then
                XmlConv.XmlEleAggiungi(nf, nrad, ns_pre, 0, _
                               Me, ns_uri, 1)
            End If
        End If
    End Sub

    '
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
    '
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Every CtlCatalogo equals every other, whatever its content, unless a subclass overrides
        ' this.
        If (obj Is Nothing = True) Then Return False
        If (TypeOf obj Is CtlCatalogo = False) Then Return False
        Return True
    End Function
    '
    Public Overloads Shared Operator =(ByVal a As CtlCatalogo, ByVal b As CtlCatalogo) As Boolean
        ' Same null rule as CtlElemento: Nothing equals only Nothing.
        If (a Is Nothing = True) Then Return (b Is Nothing)
        Return a.Equals(b)
    End Operator
    '
    Public Overloads Shared Operator <>(ByVal a As CtlCatalogo, ByVal b As CtlCatalogo) As Boolean
        Return (a = b) = False
    End Operator
    '
    ''
    ''
    Public Overridable Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        ' The base writes only an empty versioned element; subclasses override this to add their
        ' entries.
        wrt.WriteStartElement("CtlCatalogo", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteEndElement()
    End Sub
    '
    Public Overridable Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If (rdr.NodeType <> Xml.XmlNodeType.Element) OrElse (rdr.LocalName <> "CtlCatalogo") Then
            Throw New ErrXmlConvNomeElementoException("CtlCatalogo", rdr.LocalName)
        End If
        ' As in CtlElemento, "versione" must be the first attribute.
        If (rdr.MoveToFirstAttribute() = False OrElse rdr.LocalName <> "versione") Then
            Throw New ErrXmlConvAttributoMancanteException("CtlCatalogo", "versione")
        End If
        If (rdr.Value <> "1.0") Then
            Throw New ErrXmlConvVersioneException("CtlCatalogo", rdr.Value)
        End If
        ' Any child content is passed over unread in the base class.
        rdr.Skip()
    End Sub
    '
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        ' Same naming rule as CtlElemento.NomeElementoXml.
        If (String.IsNullOrEmpty(ns_prefix) = True) Then
            Return "CtlCatalogo"
        Else
            Return ns_prefix & ":CtlCatalogo"
        End If
    End Function

End Class
