''' <summary>
''' Punto del piano. E' una Structure: chi copia un punto e cambia la copia non cambia l'originale.
''' </summary>
<Serializable()> _
Public Structure G2dPunto
    Implements IXmlConvertibile

#Region "Campi"
    ''' <summary>
    ''' Ascissa
    ''' </summary>
    Public x As Double
    ''' <summary>
    ''' Ordinata
    ''' </summary>
    Public y As Double
#End Region

#Region "Costruttori"
    ''' <summary>
    ''' Punto di coordinate (x, y)
    ''' </summary>
    Public Sub New(ByVal x As Double, ByVal y As Double)
        Me.x = x
        Me.y = y
    End Sub
#End Region

#Region "Valori notevoli"
    ''' <summary>
    ''' Origine (0, 0)
    ''' </summary>
    Public Shared ReadOnly Property Zero As G2dPunto
        Get
            Return New G2dPunto(0.0, 0.0)
        End Get
    End Property
#End Region

#Region "Metodi"
    ''' <summary>
    ''' Trasla il punto di (dx, dy)
    ''' </summary>
    Public Sub Somma(ByVal dx As Double, ByVal dy As Double)
        x += dx
        y += dy
    End Sub
    ''' <summary>
    ''' Trasla il punto del vettore v
    ''' </summary>
    Public Sub Somma(ByVal v As G2dVettore)
        x += v.u
        y += v.v
    End Sub
    ''' <summary>
    ''' Copia del punto traslata di (dx, dy)
    ''' </summary>
    Public Function Traslato(ByVal dx As Double, ByVal dy As Double) As G2dPunto
        Return New G2dPunto(x + dx, y + dy)
    End Function
#End Region

#Region "IXmlConvertibile"
    ''' <summary>
    '''   Converte in XML
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt As Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("G2dPunto", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("x", ns_uri, Xml.XmlConvert.ToString(x))
        wrt.WriteAttributeString("y", ns_uri, Xml.XmlConvert.ToString(y))
        wrt.WriteEndElement()
    End Sub
    ''' <summary>
    '''   Conversione da XML; il reader resta dopo l'elemento
    ''' </summary>
    Public Sub ConvertiDaXml(ByVal rdr As Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "G2dPunto" Then
            Throw New ErrXmlConvNomeElementoException("G2dPunto", rdr.LocalName)
        End If
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("G2dPunto", "versione")
        End If
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("G2dPunto", rdr.Value)
        While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "x"
                    x = Xml.XmlConvert.ToDouble(rdr.Value)
                Case "y"
                    y = Xml.XmlConvert.ToDouble(rdr.Value)
            End Select
        End While
        rdr.MoveToElement()
        XmlConv.XmlEsciDaElemento(rdr, rdr.Depth)
    End Sub
#End Region

#Region "Operatori e confronto"
    ''' <summary>
    ''' Vettore da b ad a
    ''' </summary>
    Public Shared Operator -(ByVal a As G2dPunto, ByVal b As G2dPunto) As G2dVettore
        Return New G2dVettore(a.x - b.x, a.y - b.y)
    End Operator
    ''' <summary>
    ''' Punto traslato del vettore v
    ''' </summary>
    Public Shared Operator +(ByVal p As G2dPunto, ByVal v As G2dVettore) As G2dPunto
        Return New G2dPunto(p.x + v.u, p.y + v.v)
    End Operator
    ''' <summary>
    ''' Punto traslato del vettore -v
    ''' </summary>
    Public Shared Operator -(ByVal p As G2dPunto, ByVal v As G2dVettore) As G2dPunto
        Return New G2dPunto(p.x - v.u, p.y - v.v)
    End Operator
    ''' <summary>
    ''' Uguaglianza esatta delle coordinate
    ''' </summary>
    Public Shared Operator =(ByVal a As G2dPunto, ByVal b As G2dPunto) As Boolean
        Return a.x = b.x AndAlso a.y = b.y
    End Operator
    Public Shared Operator <>(ByVal a As G2dPunto, ByVal b As G2dPunto) As Boolean
        Return Not (a = b)
    End Operator
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not TypeOf obj Is G2dPunto Then Return False
        Return Me = DirectCast(obj, G2dPunto)
    End Function
    Public Overrides Function GetHashCode() As Integer
        Return x.GetHashCode() Xor (y.GetHashCode() * 31)
    End Function
#End Region

End Structure
