''' <summary>
''' Poligono piano chiuso, dato dalla lista ordinata dei vertici (l'ultimo si unisce al primo)
''' </summary>
<Serializable()> _
Public Class G2dPoligono
    Implements IXmlConvertibile

#Region "Campi"
    Private m_v As List(Of G2dPunto)
#End Region

#Region "Costruttori"
    ''' <summary>
    ''' Poligono senza vertici
    ''' </summary>
    Public Sub New()
        m_v = New List(Of G2dPunto)
    End Sub
    ''' <summary>
    ''' Poligono di n vertici nell'origine, da assegnare per indice
    ''' </summary>
    Public Sub New(ByVal n As Integer)
        m_v = New List(Of G2dPunto)(n)
        For i As Integer = 0 To n - 1
            m_v.Add(G2dPunto.Zero)
        Next
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Numero dei vertici
    ''' </summary>
    Public ReadOnly Property NumVertici As Integer
        Get
            Return m_v.Count
        End Get
    End Property
    ''' <summary>
    ''' Vertice i-esimo; l'indice e' preso modulo NumVertici, cosi' Vertice(NumVertici) e' il primo
    ''' </summary>
    Public Property Vertice(ByVal i As Integer) As G2dPunto
        Get
            Return m_v(IndiceCircolare(i))
        End Get
        Set(ByVal value As G2dPunto)
            m_v(IndiceCircolare(i)) = value
        End Set
    End Property
    ''' <summary>
    ''' Vero se i vertici girano in senso antiorario (area con segno positiva)
    ''' </summary>
    Public ReadOnly Property Antiorario As Boolean
        Get
            Return G2d.OrientamentoPoli(m_v, m_v.Count) > 0
        End Get
    End Property
#End Region

#Region "Metodi"
    Private Function IndiceCircolare(ByVal i As Integer) As Integer
        Dim n As Integer = m_v.Count
        If n = 0 Then Return i
        i = i Mod n
        If i < 0 Then i += n
        Return i
    End Function
    ''' <summary>
    ''' Aggiunge un vertice in coda
    ''' </summary>
    Public Sub Aggiungi(ByVal p As G2dPunto)
        m_v.Add(p)
    End Sub
    ''' <summary>
    ''' Elimina tutti i vertici
    ''' </summary>
    Public Sub Svuota()
        m_v.Clear()
    End Sub
    ''' <summary>
    ''' Copia indipendente del poligono
    ''' </summary>
    Public Function Clone() As G2dPoligono
        Dim c As New G2dPoligono()
        c.m_v.AddRange(m_v)
        Return c
    End Function
    ''' <summary>
    ''' Elimina i vertici che distano al piu' prec dal segmento che unisce il precedente al successivo
    ''' (vertici allineati o ripetuti), finche' ne restano almeno tre
    ''' </summary>
    Public Sub EliminaVerticiAllineati(ByVal prec As Double)
        Dim prec2 As Double = prec * prec
        Dim i As Integer = 0
        While m_v.Count > 3 AndAlso i < m_v.Count
            Dim n As Integer = m_v.Count
            Dim pp As G2dPunto = m_v((i + n - 1) Mod n)
            Dim ps As G2dPunto = m_v((i + 1) Mod n)
            If G2d.DistanzaPuntoSegmento2(m_v(i), pp, ps) <= prec2 Then
                m_v.RemoveAt(i)
                If i > 0 Then i -= 1
            Else
                i += 1
            End If
        End While
    End Sub
    ''' <summary>
    ''' Uguale se ha gli stessi vertici nello stesso ordine
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim p As G2dPoligono = TryCast(obj, G2dPoligono)
        If p Is Nothing Then Return False
        If p.m_v.Count <> m_v.Count Then Return False
        For i As Integer = 0 To m_v.Count - 1
            If p.m_v(i) <> m_v(i) Then Return False
        Next
        Return True
    End Function
    Public Overrides Function GetHashCode() As Integer
        Return m_v.Count
    End Function
#End Region

#Region "Diagrammi"
    ''' <summary>
    ''' Diagramma lineare di un carico trapezio da q0 (in p0) a q1 (in p1), riportato sulla normale
    ''' sinistra di p0->p1 (p1-p0 ruotato di +90 gradi), in una fascia di altezza scala: il campo fra
    ''' min(q0, q1, 0) e max(q0, q1, 0) occupa scala (con valori di un solo segno max(|q0|,|q1|) vale scala);
    ''' con AllinVert.Positivo il minimo cade sulla linea p0->p1. Nothing se non c'e' niente da disegnare.
    ''' </summary>
    Public Shared Function DiagrammaLineare(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto, ByVal q0 As Double, ByVal q1 As Double, ByVal scala As Double, ByVal al As G2d.AllinVert) As G2dPoligono
        Dim x() As Double = {0.0, (p1 - p0).Modulo}
        Dim q() As Double = {q0, q1}
        Return DiagrammaLineare(p0, p1, x, q, scala, False, al)
    End Function

    ''' <summary>
    ''' Diagramma lineare a tratti: il punto i sta all'ascissa x(i) (distanza da p0 lungo p0->p1) e
    ''' dista q(i)*scalaPos (q(i) &gt;= 0) o q(i)*scalaNeg (q(i) &lt; 0) dalla linea dello zero, sulla
    ''' normale sinistra di p0->p1. Con AllinVert.Centrato la linea dello zero e' p0->p1; con Positivo
    ''' e' spostata in modo che il punto piu' basso (o lo zero) cada su p0->p1.
    ''' Il poligono va dalla linea dello zero ai valori e ritorna; Nothing se non c'e' niente da disegnare.
    ''' </summary>
    Public Shared Function DiagrammaLineare(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto, ByVal x() As Double, ByVal q() As Double, ByVal scalaPos As Double, ByVal scalaNeg As Double, ByVal al As G2d.AllinVert) As G2dPoligono
        Dim u As G2dVettore = p1 - p0
        If u.Modulo = 0.0 OrElse x Is Nothing OrElse q Is Nothing Then Return Nothing
        Dim n As Integer = Math.Min(x.Length, q.Length)
        If n = 0 Then Return Nothing
        Dim d(n - 1) As Double
        Dim dmin As Double = 0.0
        Dim dmax As Double = 0.0
        For i As Integer = 0 To n - 1
            If q(i) >= 0.0 Then
                d(i) = q(i) * scalaPos
            Else
                d(i) = q(i) * scalaNeg
            End If
            dmin = Math.Min(dmin, d(i))
            dmax = Math.Max(dmax, d(i))
        Next
        If dmin = 0.0 AndAlso dmax = 0.0 Then Return Nothing
        ' linea dello zero: con Positivo il punto piu' basso cade sulla linea di base
        Dim z As Double = 0.0
        If al = G2d.AllinVert.Positivo Then z = -dmin
        u.Versore()
        Dim nr As G2dVettore = u.Ruotato90a()
        Dim pol As New G2dPoligono()
        pol.Aggiungi(p0 + nr * z)
        For i As Integer = 0 To n - 1
            pol.Aggiungi(p0 + u * x(i) + nr * (z + d(i)))
        Next
        pol.Aggiungi(p0 + u * x(n - 1) + nr * z)
        Return pol
    End Function

    ''' <summary>
    ''' Diagramma lineare a tratti adattato a una fascia di altezza scala: il campo fra min(q, 0) e
    ''' max(q, 0) occupa scala; con AllinVert.Positivo min(q, 0) cade sulla linea p0->p1 e la figura
    ''' sta dal lato positivo; inverti cambia il segno dei valori (momenti dal lato teso).
    ''' Nothing se non c'e' niente da disegnare.
    ''' </summary>
    Public Shared Function DiagrammaLineare(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto, ByVal x() As Double, ByVal q() As Double, ByVal scala As Double, ByVal inverti As Boolean, ByVal al As G2d.AllinVert) As G2dPoligono
        If x Is Nothing OrElse q Is Nothing Then Return Nothing
        Dim n As Integer = Math.Min(x.Length, q.Length)
        If n = 0 Then Return Nothing
        Dim v(n - 1) As Double
        Dim vmin As Double = 0.0
        Dim vmax As Double = 0.0
        For i As Integer = 0 To n - 1
            v(i) = q(i)
            If inverti Then v(i) = -v(i)
            vmin = Math.Min(vmin, v(i))
            vmax = Math.Max(vmax, v(i))
        Next
        If vmax = vmin Then Return Nothing
        Dim f As Double = scala / (vmax - vmin)
        Return DiagrammaLineare(p0, p1, x, v, f, f, al)
    End Function
#End Region

#Region "IXmlConvertibile"
    ''' <summary>
    '''   Converte in XML: un elemento con un G2dPunto per vertice
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt As Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("G2dPoligono", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        For Each p As G2dPunto In m_v
            p.ConvertiInXml(wrt, ns_uri)
        Next
        wrt.WriteEndElement()
    End Sub
    ''' <summary>
    '''   Conversione da XML: i vertici letti sostituiscono quelli presenti; il reader resta dopo l'elemento
    ''' </summary>
    Public Sub ConvertiDaXml(ByVal rdr As Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "G2dPoligono" Then
            Throw New ErrXmlConvNomeElementoException("G2dPoligono", rdr.LocalName)
        End If
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("G2dPoligono", "versione")
        End If
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("G2dPoligono", rdr.Value)
        rdr.MoveToElement()
        Dim d As Integer = rdr.Depth
        m_v.Clear()
        If rdr.IsEmptyElement Then
            rdr.Read()
            Return
        End If
        rdr.Read()
        Do While Not rdr.EOF AndAlso rdr.Depth > d
            If rdr.NodeType = Xml.XmlNodeType.Element Then
                Dim p As G2dPunto
                p.ConvertiDaXml(rdr, ns_uri)
                m_v.Add(p)
            Else
                rdr.Read()
            End If
        Loop
        XmlConv.XmlEsciDaElemento(rdr, d)
    End Sub
#End Region

End Class
