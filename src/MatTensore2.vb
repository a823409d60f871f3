Imports System.Xml

''' <summary>
''' Classe per la gestione dei tensori del secondo ordine.
''' </summary>
Public Class MatTensore2
    Implements ICloneable, IXmlConvertibile, IBinConvertibile

#Region "Costruttore"

    ''' <summary>
    ''' Costruisce un tensore azzerato.
    ''' </summary>
    Public Sub New()
        ' Bounds (2, 2) give a 3x3 array indexed 0 to 2. ReDim already zero-fills, so Azzera only
        ' makes that explicit.
        ReDim m_c(2, 2)
        Azzera()
    End Sub

    ''' <summary>
    ''' Costruisce un tensore con gli elementi
    ''' passati.
    ''' </summary>
    Public Sub New(ByVal c00 As Double, ByVal c01 As Double, ByVal c02 As Double, _
                   ByVal c10 As Double, ByVal c11 As Double, ByVal c12 As Double, _
                   ByVal c20 As Double, ByVal c21 As Double, ByVal c22 As Double)
        ReDim m_c(2, 2)
        m_c(0, 0) = c00 : m_c(0, 1) = c01 : m_c(0, 2) = c02
        m_c(1, 0) = c10 : m_c(1, 1) = c11 : m_c(1, 2) = c12
        m_c(2, 0) = c20 : m_c(2, 1) = c21 : m_c(2, 2) = c22
    End Sub

    ''' <summary>
    ''' Costruttore data una matrice 3x3 di elementi.
    ''' </summary>
    Public Sub New(ByVal c As Double(,))
        ' c is read only at indices 0..2: a smaller array throws IndexOutOfRangeException, and
        ' extra entries are ignored. Values are copied, so later changes to c do not affect the
        ' tensor.
        ReDim m_c(2, 2)
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                m_c(i, j) = c(i, j)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Costruttore dato l'oggetto MatTensore2
    ''' come parametro.
    ''' </summary>
    ''' <param name="t2">Tensore da clonare</param>
    Public Sub New(ByVal t2 As MatTensore2)
        ' Goes through the array constructor, so the new tensor gets its own m_c; t2 must not be
        ' Nothing.
        Me.New(t2.m_c)
    End Sub

#End Region

#Region "Proprietà"

    ''' <summary>
    ''' Ritorna o setta il valore della componente (i,j)
    ''' del tensore dove i e j sono gli indici del tensore
    ''' compresi tra 0 e 2.
    ''' </summary>
    Default Public Property Componente(ByVal i As Integer, ByVal j As Integer) As Double
        Get
            ' Indices outside 0..2 throw IndexOutOfRangeException.
            Return m_c(i, j)
        End Get
        Set(ByVal value As Double)
            m_c(i, j) = value
        End Set
    End Property

#End Region

#Region "Metodi"

    ''' <summary>
    ''' Azzera tutti gli elementi del tensore.
    ''' </summary>
    Public Sub Azzera()
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                m_c(i, j) = 0
            Next
        Next
    End Sub

#End Region

#Region "Gestione Clone, Equals e Operatori"

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' Clona l'oggetto.
    ''' </summary>
    ''' <returns>Un nuovo oggetto MatTensore2 che è un clone di quello corrente.</returns>
    Public Overridable Shadows Function Clone() As MatTensore2
        Return (New MatTensore2(Me))
    End Function


    ''' <summary>
    ''' Eguaglianza fra oggetti MatTensore2. Anche qualsiasi classe derivata
    ''' deve implementare questo metodo.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If (obj Is Nothing) Then Return False
        ' TypeOf accepts derived types, so a derived instance with equal components compares
        ' equal.
        If (Not TypeOf (obj) Is MatTensore2) Then Return False
        Dim t As MatTensore2
        t = DirectCast(obj, MatTensore2)
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                ' Exact Double comparison with no tolerance; a NaN component makes a tensor
                ' unequal even to itself.
                If Not (m_c(i, j) = t.m_c(i, j)) Then Return False
            Next
        Next
        Return True
    End Function

    '''<summary>
    ''' Eguaglianza fra oggetti MatTensore2. I tensori sono uguali se tutti gli elementi sono uguali
    ''' </summary>
    ''' <returns>Vero se i due tensori hanno tutti gli elementi (e le dimensioni) uguali</returns>
    Public Overloads Shared Operator =(ByVal a As MatTensore2, ByVal b As MatTensore2) As Boolean
        ' A Nothing left operand equals only a Nothing right operand, so Nothing <> Nothing is
        ' False.
        If (a Is Nothing) Then Return (b Is Nothing)
        Return a.Equals(b)
    End Operator


    '''<summary>
    ''' Disuguaglianza fra oggetti MatTensore2. I tensori sono disuguali se almeno un elemento non è uguale
    ''' </summary>
    ''' <returns>Vero se i due tensori non hanno tutti gli elementi (e le dimensioni) uguali</returns>
    Public Overloads Shared Operator <>(ByVal a As MatTensore2, ByVal b As MatTensore2) As Boolean
        Return Not (a = b)
    End Operator

#End Region

#Region " IBinConvertibile "

    ''' <summary>
    ''' Converte l'oggetto in binario e scrive sullo stream associato allo scrittore.
    ''' </summary>
    ''' <param name="wrt">Scrittore di binario da utilizzare.</param>
    Public Overridable Sub ConvertiInBin(ByVal wrt As IO.BinaryWriter) Implements IBinConvertibile.ConvertiInBin
        ' Layout: Int16 version 1, then nine Doubles in row-major order, 2 + 9*8 = 74 bytes.
        wrt.Write(1S)                   ' Versione = 1.0:short
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                wrt.Write(m_c(i, j))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Legge e crea l'oggetto binario leggendo dallo stream associato al lettore.
    ''' </summary>
    ''' <param name="rdr">Lettore di binario da utilizzare.</param>
    Public Overridable Sub ConvertiDaBin(ByVal rdr As IO.BinaryReader) Implements IBinConvertibile.ConvertiDaBin
        Dim v As Short
        ' The version is checked before any component is read, so a rejected stream leaves the
        ' tensor unchanged.
        v = rdr.ReadInt16()             ' Versione = 1.0:short
        If (v <> 1S) Then Throw New ErrBinConvVersioneException(v)
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                m_c(i, j) = rdr.ReadDouble()
            Next
        Next
    End Sub
#End Region

#Region " IXMLConvertibile "

    ''' <summary>
    ''' Scrive l'oggetto come un elemento XML.
    ''' </summary>
    ''' <param name="wrt">Lo scrittore XML da utilizzare.</param>
    ''' <param name="ns_uri">L'URI del namespace dell'elemento.</param>
    ''' <remarks>Lo scrittore <paramref name="wrt"/> deve essere posizionato
    ''' in un punto adatto a ricevere nodi di tipo elemento.<br/>
    ''' Al termine della scrittura la posizione non cambia.</remarks>
    Public Overridable Sub ConvertiInXml(ByVal wrt As Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("MatTensore2", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("c00", ns_uri, XmlConvert.ToString(m_c(0, 0)))
        wrt.WriteAttributeString("c01", ns_uri, XmlConvert.ToString(m_c(0, 1)))
        wrt.WriteAttributeString("c02", ns_uri, XmlConvert.ToString(m_c(0, 2)))
        wrt.WriteAttributeString("c10", ns_uri, XmlConvert.ToString(m_c(1, 0)))
        wrt.WriteAttributeString("c11", ns_uri, XmlConvert.ToString(m_c(1, 1)))
        wrt.WriteAttributeString("c12", ns_uri, XmlConvert.ToString(m_c(1, 2)))
        wrt.WriteAttributeString("c20", ns_uri, XmlConvert.ToString(m_c(2, 0)))
        wrt.WriteAttributeString("c21", ns_uri, XmlConvert.ToString(m_c(2, 1)))
        wrt.WriteAttributeString("c22", ns_uri, XmlConvert.ToString(m_c(2, 2)))
        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Legge e crea l'oggetto XML leggendo dal nodo corrente del lettore.
    ''' </summary>
    ''' <param name="rdr">Il lettore XML da utilizzare.</param>
    ''' <exception cref="ErrXmlConvNomeElementoException">Il nome dell'elemento non è quello atteso.</exception>
    ''' <exception cref="ErrXmlConvAttributoMancanteException">Manca un attributo obbligatorio.</exception>
    ''' <exception cref="ErrXmlConvVersioneException">Versione dello schema non riconosciuta.</exception>
    ''' <remarks>Il lettore <paramref name="rdr"/> deve essere posizionato sul nodo che rappresenta
    ''' l'elemento da leggere.<br/>
    ''' Al termine della lettura il lettore è posizionato dopo l'elemento.</remarks>
    Public Overridable Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If (rdr.NodeType <> Xml.XmlNodeType.Element) OrElse (rdr.LocalName <> "MatTensore2") Then
            Throw New ErrXmlConvNomeElementoException("MatTensore2", rdr.LocalName)
        End If

        ' versione must be the first attribute; the components may follow in any order.
        If (Not (rdr.MoveToFirstAttribute()) OrElse (rdr.LocalName <> "versione")) Then
            Throw New ErrXmlConvAttributoMancanteException("MatTensore2", "versione")
        End If
        If (rdr.Value <> "1.0") Then Throw New ErrXmlConvVersioneException("MatTensore2", rdr.Value)

        Do While (rdr.MoveToNextAttribute())
            Select Case rdr.LocalName
                Case "c00" : m_c(0, 0) = XmlConvert.ToDouble(rdr.Value)
                Case "c01" : m_c(0, 1) = XmlConvert.ToDouble(rdr.Value)
                Case "c02" : m_c(0, 2) = XmlConvert.ToDouble(rdr.Value)
                Case "c10" : m_c(1, 0) = XmlConvert.ToDouble(rdr.Value)
                Case "c11" : m_c(1, 1) = XmlConvert.ToDouble(rdr.Value)
                Case "c12" : m_c(1, 2) = XmlConvert.ToDouble(rdr.Value)
                Case "c20" : m_c(2, 0) = XmlConvert.ToDouble(rdr.Value)
                Case "c21" : m_c(2, 1) = XmlConvert.ToDouble(rdr.Value)
                Case "c22" : m_c(2, 2) = XmlConvert.ToDouble(rdr.Value)
            End Select
        Loop
        ' Child content of the element is never read.
        rdr.Skip()
    End Sub

    ''' <summary>
    ''' Restituisce il nome dell'elemento XML che viene utilizzato
    ''' per rappresentare l'oggetto in XML.
    ''' </summary>
    ''' <param name="ns_prefix">Prefisso del namespace da utilizzare.</param>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "MatTensore2"
        Else
            Return ns_prefix & ":" & "MatTensore2"
        End If
    End Function

#End Region

#Region "Variabili private"
    ''' <summary>
    ''' Componenti del tensore 
    ''' </summary>
    Private m_c(,) As Double

#End Region

End Class
