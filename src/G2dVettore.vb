''' <summary>
''' Vettore del piano. E' una Structure: chi copia un vettore e cambia la copia non cambia l'originale.
''' </summary>
<Serializable()> _
Public Structure G2dVettore
    Implements IXmlConvertibile

#Region "Campi"
    ''' <summary>
    ''' Componente lungo x
    ''' </summary>
    Public u As Double
    ''' <summary>
    ''' Componente lungo y
    ''' </summary>
    Public v As Double
#End Region

#Region "Costruttori"
    ''' <summary>
    ''' Vettore di componenti (u, v)
    ''' </summary>
    Public Sub New(ByVal u As Double, ByVal v As Double)
        Me.u = u
        Me.v = v
    End Sub
    ''' <summary>
    ''' Vettore da p0 a p1
    ''' </summary>
    Public Sub New(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto)
        Me.u = p1.x - p0.x
        Me.v = p1.y - p0.y
    End Sub
#End Region

#Region "Valori notevoli"
    ''' <summary>
    ''' Vettore nullo
    ''' </summary>
    Public Shared ReadOnly Property Zero As G2dVettore
        Get
            Return New G2dVettore(0.0, 0.0)
        End Get
    End Property
    ''' <summary>
    ''' Versore dell'asse x
    ''' </summary>
    Public Shared ReadOnly Property VersoreIx As G2dVettore
        Get
            Return New G2dVettore(1.0, 0.0)
        End Get
    End Property
    ''' <summary>
    ''' Versore dell'asse y
    ''' </summary>
    Public Shared ReadOnly Property VersoreJy As G2dVettore
        Get
            Return New G2dVettore(0.0, 1.0)
        End Get
    End Property
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Lunghezza; assegnarla riscala il vettore mantenendo la direzione (un valore negativo ne inverte il verso)
    ''' </summary>
    Public Property Modulo As Double
        Get
            Return Math.Sqrt(u * u + v * v)
        End Get
        Set(ByVal value As Double)
            Dim m As Double = Math.Sqrt(u * u + v * v)
            If m = 0.0 Then Return
            u = u * value / m
            v = v * value / m
        End Set
    End Property
    ''' <summary>
    ''' Quadrato della lunghezza
    ''' </summary>
    Public ReadOnly Property Modulo2 As Double
        Get
            Return u * u + v * v
        End Get
    End Property
#End Region

#Region "Metodi"
    ''' <summary>
    ''' Riduce il vettore a lunghezza unitaria
    ''' </summary>
    Public Sub Versore()
        Modulo = 1.0
    End Sub
    ''' <summary>
    ''' Copia ruotata di 90 gradi in senso antiorario
    ''' </summary>
    Public Function Ruotato90a() As G2dVettore
        Return New G2dVettore(-v, u)
    End Function
    ''' <summary>
    ''' Ruota di 90 gradi in senso antiorario
    ''' </summary>
    Public Sub Ruota90a()
        Dim t As Double = u
        u = -v
        v = t
    End Sub
    ''' <summary>
    ''' Ruota di 270 gradi in senso antiorario (90 in senso orario)
    ''' </summary>
    Public Sub Ruota270a()
        Dim t As Double = u
        u = v
        v = -t
    End Sub
    ''' <summary>
    ''' Ruota dell'angolo dato (radianti, antiorario)
    ''' </summary>
    Public Sub Ruota(ByVal angolo As Double)
        Dim c As Double = Math.Cos(angolo)
        Dim s As Double = Math.Sin(angolo)
        Dim t As Double = u
        u = c * t - s * v
        v = s * t + c * v
    End Sub
    ''' <summary>
    ''' Componente z del prodotto vettoriale Me x b
    ''' </summary>
    Public Function ProdVett(ByVal b As G2dVettore) As Double
        Return u * b.v - v * b.u
    End Function
#End Region

#Region "IXmlConvertibile"
    ''' <summary>
    '''   Converte in XML
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt As Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("G2dVettore", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("u", ns_uri, Xml.XmlConvert.ToString(u))
        wrt.WriteAttributeString("v", ns_uri, Xml.XmlConvert.ToString(v))
        wrt.WriteEndElement()
    End Sub
    ''' <summary>
    '''   Conversione da XML; il reader resta dopo l'elemento
    ''' </summary>
    Public Sub ConvertiDaXml(ByVal rdr As Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "G2dVettore" Then
            Throw New ErrXmlConvNomeElementoException("G2dVettore", rdr.LocalName)
        End If
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("G2dVettore", "versione")
        End If
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("G2dVettore", rdr.Value)
        While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "u"
                    u = Xml.XmlConvert.ToDouble(rdr.Value)
                Case "v"
                    v = Xml.XmlConvert.ToDouble(rdr.Value)
            End Select
        End While
        rdr.MoveToElement()
        XmlConv.XmlEsciDaElemento(rdr, rdr.Depth)
    End Sub
#End Region

#Region "Operatori"
    Public Shared Operator *(ByVal a As G2dVettore, ByVal k As Double) As G2dVettore
        Return New G2dVettore(a.u * k, a.v * k)
    End Operator
    Public Shared Operator *(ByVal k As Double, ByVal a As G2dVettore) As G2dVettore
        Return New G2dVettore(a.u * k, a.v * k)
    End Operator
    ''' <summary>
    ''' Prodotto scalare
    ''' </summary>
    Public Shared Operator *(ByVal a As G2dVettore, ByVal b As G2dVettore) As Double
        Return a.u * b.u + a.v * b.v
    End Operator
    Public Shared Operator +(ByVal a As G2dVettore, ByVal b As G2dVettore) As G2dVettore
        Return New G2dVettore(a.u + b.u, a.v + b.v)
    End Operator
#End Region

End Structure
