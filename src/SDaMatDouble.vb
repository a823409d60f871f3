''' <summary>
''' Matrice di Double (righe per colonne), base di MatMatrice.
''' </summary>
<Serializable()>
Public Class SDaMatDouble
    Implements ICloneable, IBinConvertibile, IXmlConvertibile

#Region " Campi "

    ''' <summary>
    ''' Elementi della matrice.
    ''' </summary>
    Private m_m(,) As Double

#End Region

#Region " Costruttori "

    ''' <summary>
    ''' Crea una matrice vuota (0 x 0).
    ''' </summary>
    Public Sub New()
        Me.New(0, 0)
    End Sub

    ''' <summary>
    ''' Crea una matrice nrig x ncol di zeri.
    ''' </summary>
    Public Sub New(ByVal nrig As Integer, ByVal ncol As Integer)
        ReDim m_m(nrig - 1, ncol - 1)
    End Sub

    ''' <summary>
    ''' Crea una matrice nrig x ncol copiando il blocco di m che inizia alla riga irig e colonna icol.
    ''' </summary>
    Public Sub New(ByVal m As Double(,), ByVal irig As Integer, ByVal icol As Integer, ByVal nrig As Integer, ByVal ncol As Integer)
        Me.New(nrig, ncol)
        For i As Integer = 0 To nrig - 1
            For j As Integer = 0 To ncol - 1
                m_m(i, j) = m(irig + i, icol + j)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Crea una matrice nrig x ncol copiando il blocco di m che inizia alla riga irig e colonna icol.
    ''' </summary>
    Public Sub New(ByVal m As SDaMatDouble, ByVal irig As Integer, ByVal icol As Integer, ByVal nrig As Integer, ByVal ncol As Integer)
        Me.New(m.m_m, irig, icol, nrig, ncol)
    End Sub

#End Region

#Region " Proprietà "

    ''' <summary>
    ''' Numero di righe.
    ''' </summary>
    Public ReadOnly Property NumRig() As Integer
        Get
            Return m_m.GetLength(0)
        End Get
    End Property

    ''' <summary>
    ''' Numero di colonne.
    ''' </summary>
    Public ReadOnly Property NumCol() As Integer
        Get
            Return m_m.GetLength(1)
        End Get
    End Property

    ''' <summary>
    ''' Elemento di riga i e colonna j.
    ''' </summary>
    Public Property Elemento(ByVal i As Integer, ByVal j As Integer) As Double
        Get
            Return m_m(i, j)
        End Get
        Set(ByVal value As Double)
            m_m(i, j) = value
        End Set
    End Property

    ''' <summary>
    ''' Vero se la matrice non ha righe o non ha colonne.
    ''' </summary>
    Public ReadOnly Property Vuota() As Boolean
        Get
            Return NumRig = 0 OrElse NumCol = 0
        End Get
    End Property

#End Region

#Region " Metodi "

    ''' <summary>
    ''' Valore minimo e massimo (con segno) della riga i.
    ''' </summary>
    ''' <param name="i">Indice della riga</param>
    ''' <param name="min">Valore minimo</param>
    ''' <param name="max">Valore massimo</param>
    Public Sub MinMaxRig(ByVal i As Integer, ByRef min As Double, ByRef max As Double)
        min = Double.PositiveInfinity
        max = Double.NegativeInfinity
        For j As Integer = 0 To NumCol - 1
            If m_m(i, j) < min Then min = m_m(i, j)
            If m_m(i, j) > max Then max = m_m(i, j)
        Next
    End Sub

    ''' <summary>
    ''' Vero se obj è una matrice della stessa dimensione con gli stessi elementi.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim o As SDaMatDouble = TryCast(obj, SDaMatDouble)
        If o Is Nothing Then Return False
        If o.NumRig <> NumRig OrElse o.NumCol <> NumCol Then Return False
        For i As Integer = 0 To NumRig - 1
            For j As Integer = 0 To NumCol - 1
                If m_m(i, j) <> o.m_m(i, j) Then Return False
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Codice hash coerente con Equals.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return NumRig Xor (NumCol << 16)
    End Function

#End Region

#Region " ICloneable "

    ''' <summary>
    ''' Clona l'oggetto attraverso la classe derivata.
    ''' </summary>
    Protected Overridable Function CloneMe() As Object
        Return New SDaMatDouble(Me, 0, 0, NumRig, NumCol)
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
        wrt.Write(NumRig)
        wrt.Write(NumCol)
        For i As Integer = 0 To NumRig - 1
            For j As Integer = 0 To NumCol - 1
                wrt.Write(m_m(i, j))
            Next
        Next
    End Sub

    Public Overridable Sub ConvertiDaBin(ByVal rdr As System.IO.BinaryReader) Implements IBinConvertibile.ConvertiDaBin
        Dim v As Short = rdr.ReadInt16()
        If v <> 1S Then Throw New ErrBinConvVersioneException(v)
        Dim nrig As Integer = rdr.ReadInt32()
        Dim ncol As Integer = rdr.ReadInt32()
        ReDim m_m(nrig - 1, ncol - 1)
        For i As Integer = 0 To nrig - 1
            For j As Integer = 0 To ncol - 1
                m_m(i, j) = rdr.ReadDouble()
            Next
        Next
    End Sub

#End Region

#Region " IXmlConvertibile "

    Public Overridable Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("SDaMatDouble", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("nrig", ns_uri, XmlConvert.ToString(NumRig))
        wrt.WriteAttributeString("ncol", ns_uri, XmlConvert.ToString(NumCol))
        ' Elementi per righe.
        Dim v(NumRig * NumCol - 1) As Double
        For i As Integer = 0 To NumRig - 1
            For j As Integer = 0 To NumCol - 1
                v(i * NumCol + j) = m_m(i, j)
            Next
        Next
        XmlConv.XmlArrayDoubleSalva(wrt, ns_uri, v)
        wrt.WriteEndElement()
    End Sub

    Public Overridable Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "SDaMatDouble" Then
            Throw New ErrXmlConvNomeElementoException("SDaMatDouble", rdr.LocalName)
        End If
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("SDaMatDouble", "versione")
        End If
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("SDaMatDouble", rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "nrig" Then
            Throw New ErrXmlConvAttributoMancanteException("SDaMatDouble", "nrig")
        End If
        Dim nrig As Integer = XmlConvert.ToInt32(rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "ncol" Then
            Throw New ErrXmlConvAttributoMancanteException("SDaMatDouble", "ncol")
        End If
        Dim ncol As Integer = XmlConvert.ToInt32(rdr.Value)
        rdr.MoveToElement()
        Dim d As Integer = rdr.Depth
        ReDim m_m(nrig - 1, ncol - 1)
        rdr.Read()
        If rdr.Depth <= d Then Return
        Do While rdr.NodeType <> Xml.XmlNodeType.Element
            rdr.Read()
            If rdr.Depth <= d Then Return
        Loop
        Dim v() As Double = XmlConv.XmlArrayDoubleLeggi(rdr, ns_uri)
        For i As Integer = 0 To nrig - 1
            For j As Integer = 0 To ncol - 1
                m_m(i, j) = v(i * ncol + j)
            Next
        Next
        XmlConv.XmlEsciDaElemento(rdr, d)
    End Sub

    ''' <summary>
    ''' Nome dell'elemento XML, con il prefisso se dato.
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then Return "SDaMatDouble"
        Return ns_prefix & ":SDaMatDouble"
    End Function

#End Region

End Class
