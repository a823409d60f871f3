''' <summary>
''' Punto dello spazio. E' una Structure: chi copia un punto e cambia la copia non cambia l'originale.
''' </summary>
<Serializable()> _
Public Structure G3dPunto
    Implements IXmlConvertibile

#Region "Campi"
    ''' <summary>
    ''' The coordinates are public, writable fields. Because the type is a Structure, assigning x on
    ''' a point returned by a property or a collection indexer changes only that copy.
    ''' </summary>
    Public x As Double
    Public y As Double
    Public z As Double
#End Region

#Region "Costruttori"
    ''' <summary>
    ''' Punto di coordinate (x, y, z)
    ''' </summary>
    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Me.x = x
        Me.y = y
        Me.z = z
    End Sub
#End Region

#Region "Valori notevoli"
    ''' <summary>
    ''' Origine (0, 0, 0)
    ''' </summary>
    Public Shared ReadOnly Property Zero As G3dPunto
        Get
            ' Each call builds a new point (0, 0, 0), which also equals the default value of an
            ' uninitialised G3dPunto.
            Return New G3dPunto(0.0, 0.0, 0.0)
        End Get
    End Property
#End Region

#Region "IXmlConvertibile"
    ''' <summary>
    '''   Converte in XML
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt As Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        ' The element name and the first attribute "versione" = "1.0" are exactly what
        ' ConvertiDaXml checks. Renaming either here breaks reading back files written earlier.
        wrt.WriteStartElement("G3dPunto", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        ' XmlConvert formats without regard to the current culture, so the text reads back the
        ' same on any machine.
        wrt.WriteAttributeString("x", ns_uri, Xml.XmlConvert.ToString(x))
        wrt.WriteAttributeString("y", ns_uri, Xml.XmlConvert.ToString(y))
        wrt.WriteAttributeString("z", ns_uri, Xml.XmlConvert.ToString(z))
        wrt.WriteEndElement()
    End Sub
    ''' <summary>
    '''   Conversione da XML; il reader resta dopo l'elemento
    ''' </summary>
    Public Sub ConvertiDaXml(ByVal rdr As Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        ' The reader must already be on the G3dPunto element itself. Any other node or name
        ' throws, reporting the name that was found.
        If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "G3dPunto" Then
            Throw New ErrXmlConvNomeElementoException("G3dPunto", rdr.LocalName)
        End If
        ' versione must be the first attribute, as ConvertiInXml writes it. A file with versione
        ' in another position is rejected even though the attribute is present.
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("G3dPunto", "versione")
        End If
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("G3dPunto", rdr.Value)
        ' x, y and z may follow in any order and unknown attributes are skipped. A missing
        ' coordinate keeps the value this structure already had, so reading into Zero leaves it at
        ' 0.
        While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "x"
                    x = Xml.XmlConvert.ToDouble(rdr.Value)
                Case "y"
                    y = Xml.XmlConvert.ToDouble(rdr.Value)
                Case "z"
                    z = Xml.XmlConvert.ToDouble(rdr.Value)
            End Select
        End While
        ' Depth on an attribute is one more than on its element, so the reader must return to the
        ' element before rdr.Depth is read for XmlEsciDaElemento.
        rdr.MoveToElement()
        XmlConv.XmlEsciDaElemento(rdr, rdr.Depth)
    End Sub
#End Region

#Region "Operatori e confronto"
    ''' <summary>
    ''' Vettore da b ad a
    ''' </summary>
    Public Shared Operator -(ByVal a As G3dPunto, ByVal b As G3dPunto) As G3dVettore
        ' The result points from b to a: (3, 4, 0) - (1, 1, 0) gives (2, 3, 0).
        Return New G3dVettore(a.x - b.x, a.y - b.y, a.z - b.z)
    End Operator
    ''' <summary>
    ''' Punto traslato del vettore v
    ''' </summary>
    Public Shared Operator +(ByVal p As G3dPunto, ByVal v As G3dVettore) As G3dPunto
        Return New G3dPunto(p.x + v.u, p.y + v.v, p.z + v.w)
    End Operator
    ''' <summary>
    ''' Uguaglianza esatta delle coordinate
    ''' </summary>
    Public Shared Operator =(ByVal a As G3dPunto, ByVal b As G3dPunto) As Boolean
        ' The comparison is exact with no tolerance, so points differing only by rounding are
        ' unequal. A coordinate that is NaN makes a point unequal even to itself.
        Return a.x = b.x AndAlso a.y = b.y AndAlso a.z = b.z
    End Operator
    Public Shared Operator <>(ByVal a As G3dPunto, ByVal b As G3dPunto) As Boolean
        Return Not (a = b)
    End Operator
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not TypeOf obj Is G3dPunto Then Return False
        Return Me = DirectCast(obj, G3dPunto)
    End Function
    Public Overrides Function GetHashCode() As Integer
        ' Weights 1, 31 and 961 (31 squared) make swapped coordinates such as (1, 2, 3) and (3, 2,
        ' 1) tend to hash differently.
        Return x.GetHashCode() Xor (y.GetHashCode() * 31) Xor (z.GetHashCode() * 961)
    End Function
#End Region

End Structure
