''' <summary>
''' Utilità varie della libreria.
''' </summary>
Public Module Util

#Region " Confronti "

    ''' <summary>
    ''' Confronto fra Double che considera uguali due valori distanti non più di una distanza massima
    ''' (per esempio per fondere valori vicini in un SortedSet).
    ''' </summary>
    <Serializable()>
    Public Class ConfrontaDoubleConDistanzaMax
        Implements IComparer(Of Double)

        Private m_dmax As Double

        ''' <summary>
        ''' Crea il confronto.
        ''' </summary>
        ''' <param name="distanzaMax">Distanza massima entro cui due valori sono uguali</param>
        Public Sub New(ByVal distanzaMax As Double)
            m_dmax = distanzaMax
        End Sub

        ''' <summary>
        ''' 0 se |a - b| &lt;= distanza massima, altrimenti il segno di a - b.
        ''' </summary>
        Public Function Compare(ByVal a As Double, ByVal b As Double) As Integer Implements IComparer(Of Double).Compare
            If Math.Abs(a - b) <= m_dmax Then Return 0
            Return If(a < b, -1, 1)
        End Function

    End Class

#End Region

#Region " Scambio "

    ''' <summary>
    ''' Scambia due valori.
    ''' </summary>
    Public Sub Scambia(Of T)(ByRef a As T, ByRef b As T)
        Dim c As T = a
        a = b
        b = c
    End Sub

#End Region

#Region " Marchio "

    ''' <summary>
    ''' Marchio di un calcolo: validità, identificativo e data. Dati, opzioni e risultati di un
    ''' modello portano lo stesso marchio quando i risultati corrispondono ai dati e alle opzioni.
    ''' </summary>
    <Serializable()>
    Public Class Marchio
        Implements IXmlConvertibile

        Private Const NomeElemento As String = "Marchio"

        Private m_valido As Boolean
        Private m_id As Guid
        Private m_data As Date

        ''' <summary>
        ''' Crea un marchio non valido, con identificativo vuoto e data minima.
        ''' </summary>
        Public Sub New()
            m_valido = False
            m_id = Guid.Empty
            m_data = Date.MinValue
        End Sub

        ''' <summary>
        ''' Vero se il marchio è valido.
        ''' </summary>
        Public Property Valido() As Boolean
            Get
                Return m_valido
            End Get
            Set(ByVal value As Boolean)
                m_valido = value
            End Set
        End Property

        ''' <summary>
        ''' Identificativo del calcolo.
        ''' </summary>
        Public ReadOnly Property Id() As Guid
            Get
                Return m_id
            End Get
        End Property

        ''' <summary>
        ''' Data del calcolo.
        ''' </summary>
        Public ReadOnly Property Data() As Date
            Get
                Return m_data
            End Get
        End Property

        ''' <summary>
        ''' Assegna identificativo e data e rende valido il marchio.
        ''' </summary>
        Public Sub Assegna(ByVal id As Guid, ByVal data As Date)
            m_id = id
            m_data = data
            m_valido = True
        End Sub

        ''' <summary>
        ''' Vero se m ha la stessa validità, lo stesso identificativo e la stessa data.
        ''' </summary>
        Public Overloads Function Equals(ByVal m As Marchio) As Boolean
            If m Is Nothing Then Return False
            Return Equals(m.m_valido, m.m_id, m.m_data)
        End Function

        ''' <summary>
        ''' Vero se validità, identificativo e data coincidono con quelli dati.
        ''' </summary>
        Public Overloads Function Equals(ByVal valido As Boolean, ByVal id As Guid, ByVal data As Date) As Boolean
            Return m_valido = valido AndAlso m_id = id AndAlso m_data = data
        End Function

        ''' <summary>
        ''' Copia del marchio.
        ''' </summary>
        Public Function Clone() As Marchio
            Return CType(Me.MemberwiseClone(), Marchio)
        End Function

        ''' <summary>
        ''' Scrive l'elemento "Marchio" con gli attributi versione, valido, id, data.
        ''' </summary>
        Public Sub ConvertiInXml(ByVal wrt As Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
            wrt.WriteStartElement(NomeElemento, ns_uri)
            wrt.WriteAttributeString("versione", ns_uri, "1.0")
            wrt.WriteAttributeString("valido", ns_uri, Xml.XmlConvert.ToString(m_valido))
            wrt.WriteAttributeString("id", ns_uri, Xml.XmlConvert.ToString(m_id))
            wrt.WriteAttributeString("data", ns_uri, Xml.XmlConvert.ToString(m_data, Xml.XmlDateTimeSerializationMode.RoundtripKind))
            wrt.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Legge l'elemento "Marchio" e lascia il reader dopo di esso. Gli attributi mancanti
        ''' lasciano i valori attuali.
        ''' </summary>
        Public Sub ConvertiDaXml(ByVal rdr As Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
            If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> NomeElemento Then Throw New ErrXmlConvNomeElementoException(NomeElemento, rdr.LocalName)
            If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException(NomeElemento, "versione")
            If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException(NomeElemento, rdr.Value)
            Do
                Select Case rdr.LocalName
                    Case "valido" : m_valido = Xml.XmlConvert.ToBoolean(rdr.Value)
                    Case "id" : m_id = Xml.XmlConvert.ToGuid(rdr.Value)
                    Case "data" : m_data = Xml.XmlConvert.ToDateTime(rdr.Value, Xml.XmlDateTimeSerializationMode.RoundtripKind)
                End Select
            Loop While rdr.MoveToNextAttribute()
            rdr.MoveToElement()
            XmlConv.XmlEsciDaElemento(rdr, rdr.Depth)
        End Sub

    End Class

#End Region

End Module
