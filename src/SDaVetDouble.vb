''' <summary>
''' Vettore di Double, base di MatVettore.
''' </summary>
<Serializable()>
Public Class SDaVetDouble
    Implements ICloneable, IBinConvertibile, IXmlConvertibile

#Region " Campi "

    ''' <summary>
    ''' Elementi del vettore.
    ''' </summary>
    Private m_v() As Double

#End Region

#Region " Costruttori "

    ''' <summary>
    ''' Crea un vettore vuoto.
    ''' </summary>
    Public Sub New()
        Me.New(0)
    End Sub

    ''' <summary>
    ''' Crea un vettore di n zeri.
    ''' </summary>
    Public Sub New(ByVal n As Integer)
        ReDim m_v(n - 1)
    End Sub

    ''' <summary>
    ''' Crea un vettore copiando n elementi di v a partire dall'indice i.
    ''' </summary>
    Public Sub New(ByVal v As Double(), ByVal i As Integer, ByVal n As Integer)
        Me.New(n)
        Array.Copy(v, i, m_v, 0, n)
    End Sub

    ''' <summary>
    ''' Crea un vettore copiando n elementi di v a partire dall'indice i (la copia è indipendente
    ''' dall'originale: la usano anche il costruttore copia e Clone di MatVettore).
    ''' </summary>
    Public Sub New(ByVal v As SDaVetDouble, ByVal i As Integer, ByVal n As Integer)
        Me.New(v.m_v, i, n)
    End Sub

#End Region

#Region " Proprietà "

    ''' <summary>
    ''' Numero di elementi; assegnarlo ridimensiona il vettore conservando gli elementi comuni.
    ''' </summary>
    Public Property Numero() As Integer
        Get
            Return m_v.Length
        End Get
        Set(ByVal value As Integer)
            ReDim Preserve m_v(value - 1)
        End Set
    End Property

    ''' <summary>
    ''' Elemento di indice i.
    ''' </summary>
    Public Property Elemento(ByVal i As Integer) As Double
        Get
            Return m_v(i)
        End Get
        Set(ByVal value As Double)
            m_v(i) = value
        End Set
    End Property

#End Region

#Region " Metodi "

    ''' <summary>
    ''' Vero se obj è un vettore della stessa dimensione con gli stessi elementi.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim o As SDaVetDouble = TryCast(obj, SDaVetDouble)
        If o Is Nothing Then Return False
        If o.Numero <> Numero Then Return False
        For i As Integer = 0 To Numero - 1
            If m_v(i) <> o.m_v(i) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Codice hash coerente con Equals.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return Numero
    End Function

#End Region

#Region " ICloneable "

    ''' <summary>
    ''' Clona l'oggetto attraverso la classe derivata.
    ''' </summary>
    Protected Overridable Function CloneMe() As Object
        Return New SDaVetDouble(Me, 0, Numero)
    End Function

    ''' <summary>
    ''' Clona l'oggetto.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return CloneMe()
    End Function

#End Region

#Region " IBinConvertibile "

    Public Overridable Sub ConvertiInBin(ByVal wrt As System.IO.BinaryWriter) Implements IBinConvertibile.ConvertiInBin
        wrt.Write(1S)                   ' Versione = 1:short
        wrt.Write(Numero)
        For i As Integer = 0 To Numero - 1
            wrt.Write(m_v(i))
        Next
    End Sub

    Public Overridable Sub ConvertiDaBin(ByVal rdr As System.IO.BinaryReader) Implements IBinConvertibile.ConvertiDaBin
        Dim v As Short = rdr.ReadInt16()
        If v <> 1S Then Throw New ErrBinConvVersioneException(v)
        Dim n As Integer = rdr.ReadInt32()
        ReDim m_v(n - 1)
        For i As Integer = 0 To n - 1
            m_v(i) = rdr.ReadDouble()
        Next
    End Sub

#End Region

#Region " IXmlConvertibile "

    Public Overridable Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("SDaVetDouble", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        XmlConv.XmlArrayDoubleSalva(wrt, ns_uri, m_v)
        wrt.WriteEndElement()
    End Sub

    Public Overridable Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "SDaVetDouble" Then
            Throw New ErrXmlConvNomeElementoException("SDaVetDouble", rdr.LocalName)
        End If
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("SDaVetDouble", "versione")
        End If
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("SDaVetDouble", rdr.Value)
        rdr.MoveToElement()
        Dim d As Integer = rdr.Depth
        rdr.Read()
        If rdr.Depth <= d Then Return
        Do While rdr.NodeType <> Xml.XmlNodeType.Element
            rdr.Read()
            If rdr.Depth <= d Then Return
        Loop
        m_v = XmlConv.XmlArrayDoubleLeggi(rdr, ns_uri)
        XmlConv.XmlEsciDaElemento(rdr, d)
    End Sub

    ''' <summary>
    ''' Nome dell'elemento XML, con il prefisso se dato.
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then Return "SDaVetDouble"
        Return ns_prefix & ":SDaVetDouble"
    End Function

#End Region

End Class
