' Cuts a closed polygon with an infinite line, given by a point and a direction, and keeps the
' resulting pieces in m_lp. One of the ImpostaPoligono overloads first loads the vertices into
' m_lv, dropping points that coincide with their successor, and records the orientation in m_aor.
' Taglia(rtp, rtv) then runs three steps in a fixed order. CercaIntersezioni marks each crossed
' edge and builds m_li, sorted along the line, without unpaired or merely touching hits.
' ProcessaVertice walks the outline from each unprocessed vertex and jumps across the line at each
' crossing to close one piece per walk. RegolarizzaPoligoni drops degenerate pieces and splits
' pieces that touch themselves. The working state and the results can be cloned, compared and
' written to or read from XML.
Imports System.Xml

''' <summary>
''' Results stay valid until the next Taglia call, which clears m_li and m_lp before doing anything
''' else.
''' </summary>
Public NotInheritable Class G2dTagliaPoligono
    Implements ICloneable
    Implements IXmlConvertibile

    ''' <summary>
    ''' Working record for one vertex of the loaded polygon. Intersecato and Intersezione describe
    ''' the edge that starts at this vertex and ends at the next one, not the vertex itself.
    ''' </summary>
    Private Class DatiVertice
        Implements ICloneable
        Implements IXmlConvertibile

        Private m_pt As G2dPunto
        ''' <summary>
        ''' Set once the vertex has been added to an output piece, so that ProcessaVertice does not
        ''' start another piece from it.
        ''' </summary>
        Private m_vp As Boolean
        ''' <summary>
        ''' True when the edge from this vertex to the next is crossed by the cutting line.
        ''' </summary>
        Private m_li As Boolean
        ''' <summary>
        ''' Crossing point on the outgoing edge. It is Zero whenever Intersecato is False.
        ''' </summary>
        Private m_pi As G2dPunto

        Public Sub New()
            Me.New(G2dPunto.Zero, False)
        End Sub

        Friend Sub New(ByVal pt As G2dPunto, ByVal vp As Boolean)
            m_pt = pt
            m_vp = vp
            m_li = False
            m_pi = G2dPunto.Zero
        End Sub

        Friend Sub New(ByVal d As DatiVertice)
            m_pt = d.m_pt
            m_vp = d.m_vp
            m_li = d.m_li
            m_pi = d.m_pi
        End Sub

        Friend Property Vertice As G2dPunto
            Get
                Return m_pt
            End Get
            Set(value As G2dPunto)
                m_pt = value
            End Set
        End Property

        Friend Property Processato As Boolean
            Get
                Return m_vp
            End Get
            Set(value As Boolean)
                m_vp = value
            End Set
        End Property

        Friend Property Intersecato As Boolean
            Get
                Return m_li
            End Get
            Set(value As Boolean)
                m_li = value
            End Set
        End Property

        Friend Property Intersezione As G2dPunto
            Get
                Return m_pi
            End Get
            Set(value As G2dPunto)
                m_pi = value
            End Set
        End Property

        Private Function Clone1() As Object Implements ICloneable.Clone
            Return Clone()
        End Function

        Public Function Clone() As DatiVertice
            Return New DatiVertice(Me)
        End Function

        ''' <summary>
        ''' Compares all four fields, and the first difference returns False.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If obj Is Nothing Then
                Equals = False
                Exit Function
            End If
            If Not TypeOf obj Is DatiVertice Then
                Equals = False
                Exit Function
            End If
            Dim e As DatiVertice = CType(obj, DatiVertice)
            If Not m_pt.Equals(e.m_pt) Then
                Equals = False
                Exit Function
            End If
            If m_vp <> e.m_vp Then
                Equals = False
                Exit Function
            End If
            If m_li <> e.m_li Then
                Equals = False
                Exit Function
            End If
            If Not m_pi.Equals(e.m_pi) Then
                Equals = False
                Exit Function
            End If
            Equals = True
        End Function

        ''' <summary>
        ''' Two Nothing operands are equal. A Nothing on only one side gives False, either here or
        ''' through Equals.
        ''' </summary>
        Public Overloads Shared Operator =(ByVal a As DatiVertice, ByVal b As DatiVertice) As Boolean
            If a Is Nothing Then
                'se anche b è nullo sono ?uguali?, altrimenti
                'sono diversi
                Return b Is Nothing
            Else
                Return a.Equals(b)
            End If
        End Operator

        Public Overloads Shared Operator <>(ByVal a As DatiVertice, ByVal b As DatiVertice) As Boolean
            Return Not (a = b)
        End Operator

        ''' <summary>
        ''' The vertex is written as the first child element and the crossing point as the second.
        ''' ConvertiDaXml relies on this order, because it assigns children by position.
        ''' </summary>
        Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
            wrt.WriteStartElement("G2dTagliaPoligono_DatiVertice", ns_uri)
            wrt.WriteAttributeString("versione", ns_uri, "1.0")
            wrt.WriteAttributeString("vp", ns_uri, XmlConvert.ToString(m_vp))
            wrt.WriteAttributeString("li", ns_uri, XmlConvert.ToString(m_li))
            m_pt.ConvertiInXml(wrt, ns_uri)
            m_pi.ConvertiInXml(wrt, ns_uri)
            wrt.WriteEndElement()
        End Sub

        ''' <summary>
        ''' The reader must be on the element itself, and "versione" must be its first attribute
        ''' with value "1.0". Other attributes are ignored, and a missing vp or li leaves the
        ''' current value unchanged.
        ''' </summary>
        Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
            If rdr.NodeType <> System.Xml.XmlNodeType.Element OrElse rdr.LocalName <> "G2dTagliaPoligono_DatiVertice" Then
                Throw New ErrXmlConvNomeElementoException("G2dTagliaPoligono_DatiVertice", rdr.LocalName)
            End If
            If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then
                Throw New ErrXmlConvAttributoMancanteException("G2dTagliaPoligono_DatiVertice", "versione")
            End If
            If rdr.Value <> "1.0" Then
                Throw New ErrXmlConvVersioneException("G2dTagliaPoligono_DatiVertice", rdr.Value)
            End If
            While rdr.MoveToNextAttribute
                Select Case rdr.LocalName
                    Case "vp"
                        m_vp = XmlConvert.ToBoolean(rdr.Value)
                    Case "li"
                        m_li = XmlConvert.ToBoolean(rdr.Value)
                End Select
            End While
            rdr.MoveToElement()
            Dim depth As Integer = rdr.Depth
            ' An element with no children ends the read here, and both points keep their current
            ' values.
            rdr.Read()
            If rdr.Depth <= depth Then Exit Sub
            While True
                If rdr.NodeType = System.Xml.XmlNodeType.Element Then
                    m_pt.ConvertiDaXml(rdr, ns_uri)
                    ' Skips whitespace and other non-element nodes between the two children. If
                    ' the parent element ends first, m_pi keeps its current value.
                    Do While rdr.NodeType <> System.Xml.XmlNodeType.Element
                        rdr.Read()
                        If rdr.Depth <= depth Then Exit Sub
                    Loop
                    m_pi.ConvertiDaXml(rdr, ns_uri)
                    Exit While
                End If
                rdr.Read()
                If rdr.Depth <= depth Then Exit Sub
            End While
            XmlEsciDaElemento(rdr, depth)
        End Sub

        ''' <summary>
        ''' With prefix "g" this returns "g:G2dTagliaPoligono_DatiVertice". With a null or empty
        ''' prefix it returns the bare name.
        ''' </summary>
        Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
            If String.IsNullOrEmpty(ns_prefix) Then
                Return "G2dTagliaPoligono_DatiVertice"
            End If
            Return ns_prefix & ":G2dTagliaPoligono_DatiVertice"
        End Function

    End Class

    ''' <summary>
    ''' Entry of m_li: links a crossing point to the index in m_lv of the vertex whose outgoing edge
    ''' it lies on.
    ''' </summary>
    Private Class DatiIntersezione
        Implements ICloneable
        Implements IXmlConvertibile

        ''' <summary>
        ''' Index into m_lv, not a position in m_li. Both CercaIntersezioneSuccessiva and
        ''' ProcessaVertice depend on this distinction.
        ''' </summary>
        Private m_in As Integer
        Private m_pi As G2dPunto

        Public Sub New()
            Me.New(0, G2dPunto.Zero)
        End Sub

        Friend Sub New(ByVal ind As Integer, ByVal pi As G2dPunto)
            m_in = ind
            m_pi = pi
        End Sub

        Friend Sub New(ByVal d As DatiIntersezione)
            m_in = d.m_in
            m_pi = d.m_pi
        End Sub

        Friend Property Indice As Integer
            Get
                Return m_in
            End Get
            Set(value As Integer)
                m_in = value
            End Set
        End Property

        Friend Property Intersezione As G2dPunto
            Get
                Return m_pi
            End Get
            Set(value As G2dPunto)
                m_pi = value
            End Set
        End Property

        Private Function Clone1() As Object Implements ICloneable.Clone
            Return Clone()
        End Function

        Public Function Clone() As DatiIntersezione
            Return New DatiIntersezione(Me)
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If obj Is Nothing Then
                Equals = False
                Exit Function
            End If
            If Not TypeOf obj Is DatiIntersezione Then
                Equals = False
                Exit Function
            End If
            Dim e As DatiIntersezione = CType(obj, DatiIntersezione)
            ' Both the point and the index must match for two entries to be equal.
            If Not m_pi.Equals(e.m_pi) Then
                Equals = False
                Exit Function
            End If
            If m_in <> e.m_in Then
                Equals = False
                Exit Function
            End If
            Equals = True
        End Function

        ''' <summary>
        ''' Same null rule as for DatiVertice: two Nothing operands are equal, and one Nothing gives
        ''' False.
        ''' </summary>
        Public Overloads Shared Operator =(ByVal a As DatiIntersezione, ByVal b As DatiIntersezione) As Boolean
            If a Is Nothing Then
                'se anche b è nullo sono ?uguali?, altrimenti
                'sono diversi
                Return b Is Nothing
            Else
                Return a.Equals(b)
            End If
        End Operator

        Public Overloads Shared Operator <>(ByVal a As DatiIntersezione, ByVal b As DatiIntersezione) As Boolean
            Return Not (a = b)
        End Operator

        Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
            wrt.WriteStartElement("G2dTagliaPoligono_DatiIntersezione", ns_uri)
            wrt.WriteAttributeString("versione", ns_uri, "1.0")
            wrt.WriteAttributeString("in", ns_uri, XmlConvert.ToString(m_in))
            m_pi.ConvertiInXml(wrt, ns_uri)
            wrt.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Same reading pattern as DatiVertice, with the single "in" attribute read as an Int32 and
        ''' one child element for the point.
        ''' </summary>
        Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
            If rdr.NodeType <> System.Xml.XmlNodeType.Element OrElse rdr.LocalName <> "G2dTagliaPoligono_DatiIntersezione" Then
                Throw New ErrXmlConvNomeElementoException("G2dTagliaPoligono_DatiIntersezione", rdr.LocalName)
            End If
            If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then
                Throw New ErrXmlConvAttributoMancanteException("G2dTagliaPoligono_DatiIntersezione", "versione")
            End If
            If rdr.Value <> "1.0" Then
                Throw New ErrXmlConvVersioneException("G2dTagliaPoligono_DatiIntersezione", rdr.Value)
            End If
            While rdr.MoveToNextAttribute
                Select Case rdr.LocalName
                    Case "in"
                        m_in = XmlConvert.ToInt32(rdr.Value)
                End Select
            End While
            rdr.MoveToElement()
            Dim depth As Integer = rdr.Depth
            rdr.Read()
            If rdr.Depth <= depth Then Exit Sub
            While True
                If rdr.NodeType = System.Xml.XmlNodeType.Element Then
                    m_pi.ConvertiDaXml(rdr, ns_uri)
                    Exit While
                End If
                rdr.Read()
                If rdr.Depth <= depth Then Exit Sub
            End While
            XmlEsciDaElemento(rdr, depth)
        End Sub

        ''' <summary>
        ''' With prefix "g" this returns "g:G2dTagliaPoligono_DatiIntersezione". Otherwise it
        ''' returns the bare name.
        ''' </summary>
        Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
            If String.IsNullOrEmpty(ns_prefix) Then
                Return "G2dTagliaPoligono_DatiIntersezione"
            End If
            Return ns_prefix & ":G2dTagliaPoligono_DatiIntersezione"
        End Function

    End Class

    Private Class ConfrontaIntersezionePerDirezione
        'Comparer che confronta il punto di intersezione
        'fra tagliante e segmento confrontando la sua proiezione
        'lungo la direzione del tagliante (da minimo a massimo)
        'Implementazione interfaccia IComparer

        Implements System.Collections.Generic.IComparer(Of DatiIntersezione)
        Implements System.Collections.IComparer

        ''' <summary>
        ''' Direction of the cutting line. Only its orientation matters for the ordering: scaling it
        ''' by a positive factor gives the same order, and reversing it reverses the order.
        ''' </summary>
        Private m_vd As G2dVettore

        Friend Sub New(ByVal vd As G2dVettore)
            MyBase.New()
            m_vd = vd
        End Sub

        ''' <summary>
        ''' Non-generic entry point. Nothing sorts before any entry, and non-null arguments are
        ''' forwarded to the typed overload.
        ''' </summary>
        Friend Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements System.Collections.IComparer.Compare
            'se sono uguali 0
            'se solo a ? nullo -1
            'se solo b ? nullo 1
            If a Is Nothing AndAlso b Is Nothing Then
                'sono uguali
                Return 0
            ElseIf a Is Nothing Then
                'a nullo è minore
                Return -1
            ElseIf b Is Nothing Then
                'b nullo è minore
                Return 1
            End If
            Dim x As DatiIntersezione = CType(a, DatiIntersezione)
            Dim y As DatiIntersezione = CType(b, DatiIntersezione)
            Return Compare(x, y)
        End Function

        Friend Function Compare(ByVal a As DatiIntersezione, ByVal b As DatiIntersezione) As Integer Implements System.Collections.Generic.IComparer(Of DatiIntersezione).Compare
            'calcolo le due componenti lungo t
            'il terzo parametro w sarà 0 perchè devo intersecare
            'con un segmento che ha entrambi gli estremi su z = 0
            Dim ta As Double = a.Intersezione.x * m_vd.u + a.Intersezione.y * m_vd.v
            Dim tb As Double = b.Intersezione.x * m_vd.u + b.Intersezione.y * m_vd.v
            If ta < tb Then
                Return -1
            ElseIf ta > tb Then
                Return 1
            Else
                Return 0
            End If
        End Function

    End Class

    ''' <summary>
    ''' Orientation flag of the loaded polygon, True when the orientation value is positive. Several
    ''' sign tests in the crossing logic flip their meaning on it.
    ''' </summary>
    Private m_aor As Boolean = True
    ''' <summary>
    ''' Vertices of the polygon being cut, kept between calls so that Taglia(rtp, rtv) can cut the
    ''' same polygon again with another line.
    ''' </summary>
    Private m_lv As New List(Of DatiVertice)
    Private m_rtp As G2dPunto = G2dPunto.Zero
    Private m_rtv As G2dVettore = G2dVettore.Zero
    ''' <summary>
    ''' Tolerance used as a distance. Tests on squared distances compare against m_prec * m_prec,
    ''' which is 1e-16 by default.
    ''' </summary>
    Private m_prec As Double = 0.00000001
    ''' <summary>
    ''' Crossings kept after validation, ordered by their projection on the cutting direction.
    ''' </summary>
    Private m_li As New List(Of DatiIntersezione)
    Private m_lp As New List(Of G2dPoligono)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies each list element by element through Clone, so cutting with the copy does not change
    ''' the lists of the original.
    ''' </summary>
    Private Sub New(tp As G2dTagliaPoligono)
        m_aor = tp.m_aor
        m_lv = New List(Of DatiVertice)(tp.m_lv.Count)
        For i = 0 To tp.m_lv.Count - 1
            m_lv.Add(tp.m_lv(i).Clone)
        Next
        m_rtp = tp.m_rtp
        m_rtv = tp.m_rtv
        m_prec = tp.m_prec
        m_li = New List(Of DatiIntersezione)(tp.m_li.Count)
        For i = 0 To tp.m_li.Count - 1
            m_li.Add(tp.m_li(i).Clone)
        Next
        m_lp = New List(Of G2dPoligono)(tp.m_lp.Count)
        For i = 0 To tp.m_lp.Count - 1
            m_lp.Add(tp.m_lp(i).Clone)
        Next
    End Sub

    ''' <summary>
    ''' Must be set before a polygon is loaded if it should affect duplicate-vertex removal. A later
    ''' change only affects the steps that follow.
    ''' </summary>
    Public Property PrecisioneDiCalcolo As Double
        Get
            Return m_prec
        End Get
        Set(value As Double)
            m_prec = value
        End Set
    End Property

    ''' <summary>
    ''' Zero when the polygon has fewer than three vertices, when fewer than two crossings survive,
    ''' or when their count is odd.
    ''' </summary>
    Public ReadOnly Property NumeroPoligoni As Integer
        Get
            Return m_lp.Count
        End Get
    End Property

    ''' <summary>
    ''' Valid indices run from 0 to NumeroPoligoni - 1.
    ''' </summary>
    Default Public ReadOnly Property Poligono(ByVal ind As Integer) As G2dPoligono
        Get
            Return m_lp(ind)
        End Get
    End Property

    Public Sub Taglia(ByVal pol As G2dPoligono, ByVal rtp As G2dPunto, ByVal rtv As G2dVettore)
        ImpostaPoligono(pol)
        Taglia(rtp, rtv)
    End Sub

    Public Sub Taglia(ByVal pol As G2dPolilinea, ByVal rtp As G2dPunto, ByVal rtv As G2dVettore)
        ImpostaPoligono(pol)
        Taglia(rtp, rtv)
    End Sub

    Public Sub Taglia(ByVal pol As IList(Of G2dPunto), ByVal rtp As G2dPunto, ByVal rtv As G2dVettore)
        ImpostaPoligono(pol)
        Taglia(rtp, rtv)
    End Sub

    ''' <summary>
    ''' Cuts the polygon loaded last. The results are cleared first, so every early exit leaves zero
    ''' pieces rather than the original polygon.
    ''' </summary>
    Public Sub Taglia(ByVal rtp As G2dPunto, ByVal rtv As G2dVettore)
        m_li.Clear()
        m_lp.Clear()
        If m_lv.Count < 3 Then Exit Sub
        m_rtp = rtp
        m_rtv = rtv
        'resetto i flag dei vertici
        For i = 0 To m_lv.Count - 1
            m_lv(i).Processato = False
            m_lv(i).Intersecato = False
        Next
        'calcolo intersezioni
        Dim numin As Integer = CercaIntersezioni()
        ' A line that misses the polygon or only touches it yields no pieces. An odd crossing
        ' count also arrives here as 0.
        If numin <= 1 Then Exit Sub
        'processo i vertici
        For v = 0 To m_lv.Count - 1
            ProcessaVertice(v)
        Next
        'regolarizzo i poligoni
        'per eliminare quelli degeneri
        RegolarizzaPoligoni()
    End Sub

    ''' <summary>
    ''' Wraps around: with 5 vertices, index 4 is followed by 0.
    ''' </summary>
    Private Function VerticeSuccessivo(ByVal ind As Integer) As Integer
        Return (ind + 1) Mod m_lv.Count
    End Function

    ''' <summary>
    ''' Variant for pieces in m_lp, whose vertex count nver differs from m_lv.Count.
    ''' </summary>
    Private Shared Function VerticeSuccessivo(ByVal ind As Integer, ByVal nver As Integer) As Integer
        Return (ind + 1) Mod nver
    End Function

    ''' <summary>
    ''' Index 0 is preceded by the last vertex, Count - 1.
    ''' </summary>
    Private Function VerticePrecedente(ByVal ind As Integer) As Integer
        If ind = 0 Then
            Return m_lv.Count - 1
        Else
            Return ind - 1
        End If
    End Function

    Private Shared Function VerticePrecedente(ByVal ind As Integer, ByVal nver As Integer) As Integer
        If ind = 0 Then
            Return nver - 1
        Else
            Return ind - 1
        End If
    End Function

    ''' <summary>
    ''' True when edge ind is crossed within m_prec of its own start vertex, meaning the line passes
    ''' through that vertex.
    ''' </summary>
    Private Function IntersezioneVertice0(ByVal ind As Integer) As Boolean
        'cerca se il vertice coincide con il punto di intersezione
        If Not m_lv(ind).Intersecato Then
            Return False
        End If
        Dim d As Double = G2d.DistanzaPuntoPunto2(m_lv(ind).Intersezione, m_lv(ind).Vertice)
        Dim prec2 As Double = m_prec * m_prec
        If d <= prec2 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' True when edge ind is crossed at its end vertex and the next edge is crossed too. In that
    ''' case one passage through a vertex has been counted on both edges.
    ''' </summary>
    Private Function IntersezioneVertice1(ByVal ind As Integer) As Boolean
        'cerca se il vertice successivo a ind coincide con il punto di intersezione
        If Not m_lv(ind).Intersecato Then
            Return False
        End If
        Dim inds As Integer = VerticeSuccessivo(ind)
        If Not m_lv(inds).Intersecato Then
            Return False
        End If
        Dim d As Double = G2d.DistanzaPuntoPunto2(m_lv(ind).Intersezione, m_lv(inds).Vertice)
        Dim prec2 As Double = m_prec * m_prec
        If d <= prec2 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Each vertex is compared with the next, the last one with vertex 0. A vertex within m_prec of
    ''' its successor is dropped, so of a run of coinciding points only the last is kept. For
    ''' example A, A', B with A' close to A keeps A' and B. A closing point equal to the first is
    ''' dropped as well, and a single vertex compares with itself and is dropped.
    ''' </summary>
    Private Sub ImpostaPoligono(ByVal pol As G2dPoligono)
        'imposto l'orientamento
        m_aor = pol.Antiorario
        'imposto la lista dei vertici e rimuovo
        'a priori i vertici raddoppiati
        Dim d As Double
        Dim prec2 As Double
        Dim indv As Integer
        m_lv = New List(Of DatiVertice)(pol.NumVertici)
        For i = 0 To pol.NumVertici - 1
            indv = 0
            If i < pol.NumVertici - 1 Then
                indv = i + 1
            End If
            d = G2d.DistanzaPuntoPunto2(pol.Vertice(i), pol.Vertice(indv))
            prec2 = m_prec * m_prec
            If d > prec2 Then
                Dim dat As New DatiVertice(pol.Vertice(i), False)
                m_lv.Add(dat)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same duplicate removal as the polygon overload. The orientation is computed from the
    ''' vertices because this input carries none.
    ''' </summary>
    Private Sub ImpostaPoligono(ByVal pol As G2dPolilinea)
        'imposto l'orientamento
        m_aor = (G2d.OrientamentoPoli(pol, pol.NumVertici) > 0)
        'imposto la lista dei vertici e rimuovo
        'a priori i vertici raddoppiati
        Dim d As Double
        Dim prec2 As Double
        Dim indv As Integer
        m_lv = New List(Of DatiVertice)(pol.NumVertici)
        For i = 0 To pol.NumVertici - 1
            indv = 0
            If i < pol.NumVertici - 1 Then
                indv = i + 1
            End If
            d = G2d.DistanzaPuntoPunto2(pol.Vertice(i), pol.Vertice(indv))
            prec2 = m_prec * m_prec
            If d > prec2 Then
                Dim dat As New DatiVertice(pol.Vertice(i), False)
                m_lv.Add(dat)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as the polyline overload, for a plain list of points.
    ''' </summary>
    Private Sub ImpostaPoligono(ByVal pol As IList(Of G2dPunto))
        'imposto l'orientamento
        m_aor = (G2d.OrientamentoPoli(pol, pol.Count) > 0)
        'imposto la lista dei vertici e rimuovo
        'a priori i vertici raddoppiati
        Dim d As Double
        Dim prec2 As Double
        Dim indv As Integer
        m_lv = New List(Of DatiVertice)(pol.Count)
        For i = 0 To pol.Count - 1
            indv = 0
            If i < pol.Count - 1 Then
                indv = i + 1
            End If
            d = G2d.DistanzaPuntoPunto2(pol(i), pol(indv))
            prec2 = m_prec * m_prec
            If d > prec2 Then
                Dim dat As New DatiVertice(pol(i), False)
                m_lv.Add(dat)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the number of surviving crossings, or 0 when none survive or their count is odd. As
    ''' side effects it sets the Intersecato/Intersezione flags of m_lv and fills m_li, sorted along
    ''' the line.
    ''' </summary>
    Private Function CercaIntersezioni() As Integer
        'imposto il contatore del numero
        'di intersezioni
        Dim numin As Integer = 0
        'cerco le intersezioni fra il tagliente
        'e i lati del poligono
        Dim indip As Integer
        Dim tipin As Integer
        Dim pa, pb As G2dPunto, pi As G2dPunto
        For i = 0 To m_lv.Count - 1
            pa = m_lv(i).Vertice
            indip = VerticeSuccessivo(i)
            pb = m_lv(indip).Vertice
            tipin = G2d.IntersecaSegmentoRetta(pa, pb, m_rtp, m_rtv, pi, m_prec)
            ' Case 1 stores the computed point. Case 2 stores the edge's start vertex itself, so
            ' IntersezioneVertice0 later recognises it exactly.
            Select Case tipin
                Case 1
                    'c'è intersezione nel punto pi
                    m_lv(i).Intersecato = True
                    m_lv(i).Intersezione = pi
                    numin += 1
                Case 2
                    'il lato parte dal tagliente
                    m_lv(i).Intersecato = True
                    m_lv(i).Intersezione = m_lv(i).Vertice
                    numin += 1
                Case Else
                    'non c'è intersezione
                    m_lv(i).Intersecato = False
                    m_lv(i).Intersezione = G2dPunto.Zero
            End Select
        Next
        If numin <= 0 Then
            Return 0
        End If
        'cerco se ci sono intersezioni con i vertici
        For i = 0 To m_lv.Count - 1
            If IntersezioneVertice1(i) Then
                'resetto i flag de vertice e diminuisco
                'il contatore del numero di intersezioni
                m_lv(i).Intersecato = False
                m_lv(i).Intersezione = G2dPunto.Zero
                numin -= 1
            End If
        Next
        'riempio la lista delle intersezioni
        'solo con quelle reali
        For i = 0 To m_lv.Count - 1
            If IntersezioneVertice0(i) Then
                ' A vertex whose previous and next vertices lie strictly on the same side of the
                ' line is only touched, so it is no crossing.
                Dim dp As Double = m_rtv.ProdVett(m_lv(VerticePrecedente(i)).Vertice - m_rtp) / m_rtv.Modulo
                Dim ds As Double = m_rtv.ProdVett(m_lv(VerticeSuccessivo(i)).Vertice - m_rtp) / m_rtv.Modulo
                If Math.Sign(dp) = Math.Sign(ds) AndAlso Math.Min(Math.Abs(dp), Math.Abs(ds)) > m_prec Then
                    m_lv(i).Intersecato = False
                    m_lv(i).Intersezione = G2dPunto.Zero
                    numin -= 1
                End If
            End If
            ' m_li is built in vertex order here and reordered by the sort below.
            If m_lv(i).Intersecato Then
                Dim dat As New DatiIntersezione(i, m_lv(i).Intersezione)
                m_li.Add(dat)
            End If
        Next
        'sorto le intersezioni rispetto alla
        'loro posizione sul tagliente.
        Dim ctd As New ConfrontaIntersezionePerDirezione(m_rtv)
        ' After sorting, neighbours in m_li are neighbours along the cut.
        ' CercaIntersezioneSuccessiva pairs each crossing only with its neighbours.
        m_li.Sort(ctd)
        'verifico che ogni intersezione sia effettiva
        'cioè ?attraversi? il poligono
        Dim k As Integer = 0
        ' k advances only when the entry is kept, because RemoveAt shifts later entries down. Each
        ' removal also changes the neighbours seen by the next VerificaIntersezione call.
        While k < m_li.Count
            If Not VerificaIntersezione(k) Then
                'l'k-esima intersezione è da eliminare
                m_lv(m_li(k).Indice).Intersecato = False
                m_lv(m_li(k).Indice).Intersezione = G2dPunto.Zero
                m_li.RemoveAt(k)
                numin -= 1
            Else
                'è una reale intersezione
                k += 1
            End If
        End While
        'controllo che sia pari
        If numin Mod 2 > 0 Then
            Return 0
        End If
        'restituisco il numero delle intersezioni
        Return numin
    End Function

    ''' <summary>
    ''' Takes a vertex index and returns the vertex index of the partner crossing. The first and
    ''' last entries of m_li can only pair with their single neighbour. A middle entry picks the
    ''' neighbour whose triangle orientation differs from the other and matches the polygon's
    ''' orientation: positive when m_aor is True, negative when it is False. The function returns -1
    ''' when the index is not in m_li, when there is only one entry, or when neither neighbour
    ''' qualifies.
    ''' </summary>
    Private Function CercaIntersezioneSuccessiva(ByVal ind As Integer) As Integer
        'Cerca l'intersezione successiva all'intersezione i-sima
        'Se la trova ne fornisce l'indice altrimenti -1
        'Confronta l'orientamento del triangolo definito da
        '   -punto i-simo
        '   -punto i-1/i+1
        '   -primo vertice successivo al punto i-1/i+1
        'con l'orientamento del poligono e restituisce il verso
        'in cui la rotazione avviene nella stessa direzione.
        Dim indi As Integer = -1
        For i = 0 To m_li.Count - 1
            If m_li(i).Indice = ind Then
                indi = i
                Exit For
            End If
        Next
        If indi < 0 Then
            Return -1
        End If
        If indi = 0 Then
            If m_li.Count < 2 Then
                Return -1
            Else
                Return m_li(1).Indice
            End If
        ElseIf indi = m_li.Count - 1 Then
            If m_li.Count < 2 Then
                Return -1
            Else
                Return m_li(m_li.Count - 2).Indice
            End If
        End If
        ' indi - 1 and indi + 1 are positions in m_li, as OrientamentoIntersezione expects, not
        ' vertex indices.
        Dim orp As Integer = OrientamentoIntersezione(indi, indi - 1)
        Dim ors As Integer = OrientamentoIntersezione(indi, indi + 1)
        If orp <> ors Then
            If (Not m_aor AndAlso orp < 0) OrElse (m_aor AndAlso orp > 0) Then
                Return m_li(indi - 1).Indice
            ElseIf (Not m_aor AndAlso ors < 0) OrElse (m_aor AndAlso ors > 0) Then
                Return m_li(indi + 1).Indice
            End If
        End If
        Return -1
    End Function

    ''' <summary>
    ''' A hit is kept only if it has a partner on another side. If it lies on a vertex, the line
    ''' must also really pass through the polygon there rather than just touch it. A vertex that
    ''' is only touched is already dropped by CercaIntersezioni.
    ''' </summary>
    Private Function VerificaIntersezione(ByVal ind As Integer) As Boolean
        'verifica la ind-sima intersezione
        'cerca l'intersezione successiva
        Dim indis As Integer = CercaIntersezioneSuccessiva(m_li(ind).Indice)
        ' A crossing without a partner, or paired with itself, cannot bound a segment inside the
        ' polygon.
        If indis < 0 OrElse indis = m_li(ind).Indice Then
            Return False
        End If
        ' Extra checks apply only when the crossing lies on the start vertex of its edge.
        If IntersezioneVertice0(m_li(ind).Indice) Then
            'se l'intersezione intercetta un vertice
            Dim indvp As Integer = VerticePrecedente(m_li(ind).Indice)
            ' The partner may not be the edge that ends at this same vertex.
            If indis = indvp Then
                Return False
            End If
            Dim ori As Integer
            Dim pi As G2dPunto = m_li(ind).Intersezione
            Dim pip As G2dPunto = m_lv(indis).Intersezione
            Dim pvs As G2dPunto = m_lv(VerticeSuccessivo(indis)).Vertice
            ' The triangle formed by this hit, the partner's hit and the vertex after the
            ' partner's edge must not turn against the polygon's orientation. A zero, collinear
            ' result is accepted.
            ori = G2d.OrientamentoTri(pi, pip, pvs)
            If Not m_aor AndAlso ori > 0 Then
                Return False
            ElseIf m_aor AndAlso ori < 0 Then
                Return False
            End If
        End If
        Return True
    End Function

    Private Function OrientamentoIntersezione(ByVal ind0 As Integer, ByVal ind1 As Integer) As Integer
        'Cerca se il poligono che si estende dal vertice ind0
        'all'intersezione ind0 + dall'intersezione ind1 al
        'vertice ind1+1 e visibile alla sinistra o alla destra del
        'segmento ind0 ind1 passante per le intersezioni
        'I valori di ritorno sono: STV_INT_ORI_LEFT, STV_INT_ORI_RIGHT
        'oppure se non è evidente l'orientamento, dovuto a un allineamento
        'si ha il valore 0
        Dim p0 As G2dPunto = m_li(ind0).Intersezione
        Dim p1 As G2dPunto = m_li(ind1).Intersezione
        Dim pos As G2dPunto = m_lv(VerticeSuccessivo(m_li(ind1).Indice)).Vertice
        Return G2d.OrientamentoTri(p0, p1, pos)
    End Function

    ''' <summary>
    ''' Skips a point within m_prec of the last one added. This prevents a doubled point where a
    ''' vertex lying on the line is followed by its own crossing point. Only the last point is
    ''' checked, not the first.
    ''' </summary>
    Private Sub AggiungiVerticePoligono(ByVal pol As G2dPoligono, ByVal v As G2dPunto)
        If pol.NumVertici <= 0 Then
            pol.Aggiungi(v)
            Exit Sub
        End If
        Dim d As Double = G2d.DistanzaPuntoPunto2(pol.Vertice(pol.NumVertici - 1), v)
        Dim prec2 As Double = m_prec * m_prec
        If d > prec2 Then
            pol.Aggiungi(v)
        End If
    End Sub

    ''' <summary>
    ''' Traces one piece. For example, take the square (0,0),(2,0),(2,2),(0,2) cut by the line x =
    ''' 1. Edge 0 is hit at (1,0) and edge 2 at (1,2). Starting at vertex 0 the walk adds (0,0) and
    ''' (1,0), jumps to edge 2, adds (1,2), then adds (0,2) and closes. Vertex 1 is still
    ''' unprocessed and later gives (2,0), (2,2), (1,2), (1,0).
    ''' </summary>
    Private Sub ProcessaVertice(ByVal ind As Integer)
        'verifico se l'ind-simo vertice è stato processato
        If m_lv(ind).Processato Then
            'esco
            Exit Sub
        End If
        'inizializzo l'indice di scansione dei vertici
        Dim indsc As Integer = ind
        'creo il nuovo poligono
        Dim pol As New G2dPoligono
        Do
            'aggiungo
            AggiungiVerticePoligono(pol, m_lv(indsc).Vertice)
            'flaggo come procesato
            m_lv(indsc).Processato = True
            ' On a crossed edge the walk adds this edge's hit, moves to the partner edge and adds
            ' the partner's hit. It then continues with the vertex after the partner edge's start,
            ' which is on the same side of the line.
            If m_lv(indsc).Intersecato Then
                AggiungiVerticePoligono(pol, m_lv(indsc).Intersezione)
                indsc = CercaIntersezioneSuccessiva(indsc)
                ' A partner hit on its own start vertex already stands for that vertex, so the
                ' vertex is marked to keep it from starting another piece.
                If IntersezioneVertice0(indsc) Then
                    m_lv(indsc).Processato = True
                End If
                AggiungiVerticePoligono(pol, m_lv(indsc).Intersezione)
            End If
            indsc = VerticeSuccessivo(indsc)
        Loop While (indsc <> ind)
        pol.EliminaVerticiAllineati(m_prec)
        m_lp.Add(pol)
    End Sub

    ''' <summary>
    ''' Repeats until every piece has at least three vertices and no vertex lies within m_prec of a
    ''' non-adjacent edge. A piece that is split is replaced by its two parts at the end of the
    ''' list, so they are checked again later.
    ''' </summary>
    Private Sub RegolarizzaPoligoni()
        'elimina i poligoni degeneri, le aresole presenti
        's?intera i poligoni
        Dim indp As Integer = 0
        While indp < m_lp.Count
            If m_lp(indp).NumVertici < 3 Then
                'è degenere, lo elimino
                m_lp.RemoveAt(indp)
            Else
                'indpi è il vertice precedente a i e indsi è il successivo
                'devo verificare la presenza di vertici sovrapposti
                'controllando che i non cada entro l?arco. Per fare questo
                'controllo se i cade sul segmento costituito da indsi e dal suo successivo
                Dim rm As Boolean = False
                For i = 0 To m_lp(indp).NumVertici - 1
                    Dim indpi, indsi As Integer
                    indpi = VerticePrecedente(i, m_lp(indp).NumVertici)
                    indsi = VerticeSuccessivo(i, m_lp(indp).NumVertici)
                    ' With n vertices, indsi runs from i + 1 and stops before the vertex preceding
                    ' i. The two edges that meet at i are therefore never tested against it. For n
                    ' = 6 and i = 0 the edges tested are 1-2, 2-3, 3-4 and 4-5.
                    While indsi <> indpi
                        Dim d As Double = G2d.DistanzaPuntoSegmento2(m_lp(indp).Vertice(i), m_lp(indp).Vertice(indsi), _
                                                                     m_lp(indp).Vertice(VerticeSuccessivo(indsi, m_lp(indp).NumVertici)))
                        Dim prec2 As Double = m_prec * m_prec
                        If d <= prec2 Then
                            'devo regolarizzare il poligono creando due nuovi poligoni
                            'il primo va a partire dal punto successivo a indsi
                            Dim pol0 As New G2dPoligono
                            Dim tmpind As Integer = VerticeSuccessivo(indsi, m_lp(indp).NumVertici)
                            While tmpind <> VerticeSuccessivo(i, m_lp(indp).NumVertici)
                                pol0.Aggiungi(m_lp(indp).Vertice(tmpind))
                                tmpind = VerticeSuccessivo(tmpind, m_lp(indp).NumVertici)
                            End While
                            'il secondo va a partire dal punto i
                            Dim pol1 As New G2dPoligono
                            tmpind = i
                            While tmpind <> VerticeSuccessivo(indsi, m_lp(indp).NumVertici)
                                pol1.Aggiungi(m_lp(indp).Vertice(tmpind))
                                tmpind = VerticeSuccessivo(tmpind, m_lp(indp).NumVertici)
                            End While
                            'sostituisco il poligono indp con uno a scelta dei due
                            'tanto in seguito verranno rifatti i controlli
                            m_lp.RemoveAt(indp)
                            If pol0.NumVertici > 2 Then
                                m_lp.Add(pol0)
                            End If
                            If pol1.NumVertici > 2 Then
                                m_lp.Add(pol1)
                            End If
                            rm = True
                        End If
                        If rm Then
                            Exit For
                        End If
                        indsi = VerticeSuccessivo(indsi, m_lp(indp).NumVertici)
                    End While
                    If rm Then
                        Exit For
                    End If
                Next
                ' indp is not advanced after a split, because RemoveAt has moved the next piece
                ' into position indp.
                If Not rm Then
                    indp += 1
                End If
            End If
        End While
    End Sub

    Private Function Clone1() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' Returns an independent copy of the working state and the results, built by the private copy
    ''' constructor.
    ''' </summary>
    Public Function Clone() As G2dTagliaPoligono
        Return New G2dTagliaPoligono(Me)
    End Function

    ''' <summary>
    ''' Compares the loaded vertices, the line, the tolerance, the crossings and the pieces, in that
    ''' order. Two cutters that loaded the same polygon and cut with the same line compare equal.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Equals = False
            Exit Function
        End If
        If Not TypeOf obj Is G2dTagliaPoligono Then
            Equals = False
            Exit Function
        End If
        Dim e As G2dTagliaPoligono = CType(obj, G2dTagliaPoligono)
        If m_aor <> e.m_aor Then
            Equals = False
            Exit Function
        End If
        If m_lv.Count <> e.m_lv.Count Then
            Equals = False
            Exit Function
        End If
        For i = 0 To m_lv.Count - 1
            If Not Object.Equals(m_lv(i), e.m_lv(i)) Then
                Equals = False
                Exit Function
            End If
        Next
        If Not m_rtp.Equals(e.m_rtp) Then
            Equals = False
            Exit Function
        End If
        If Not m_rtv.Equals(e.m_rtv) Then
            Equals = False
            Exit Function
        End If
        If m_prec <> e.m_prec Then
            Equals = False
            Exit Function
        End If
        If m_li.Count <> e.m_li.Count Then
            Equals = False
            Exit Function
        End If
        For i = 0 To m_li.Count - 1
            If Not Object.Equals(m_li(i), e.m_li(i)) Then
                Equals = False
                Exit Function
            End If
        Next
        If m_lp.Count <> e.m_lp.Count Then
            Equals = False
            Exit Function
        End If
        For i = 0 To m_lp.Count - 1
            If Not Object.Equals(m_lp(i), e.m_lp(i)) Then
                Equals = False
                Exit Function
            End If
        Next
        Equals = True
    End Function

    ''' <summary>
    ''' Two Nothing operands are equal, and one Nothing gives False.
    ''' </summary>
    Public Overloads Shared Operator =(ByVal a As G2dTagliaPoligono, ByVal b As G2dTagliaPoligono) As Boolean
        If a Is Nothing Then
            'se anche b è nullo sono ?uguali?, altrimenti
            'sono diversi
            Return b Is Nothing
        Else
            Return a.Equals(b)
        End If
    End Operator

    Public Overloads Shared Operator <>(ByVal a As G2dTagliaPoligono, ByVal b As G2dTagliaPoligono) As Boolean
        Return Not (a = b)
    End Operator

    ''' <summary>
    ''' Writes the working state as well as the results, so a reloaded instance can be cut again
    ''' with Taglia(rtp, rtv). The child order is vertices, line point, line direction, crossings,
    ''' pieces, and ConvertiDaXml reads children in exactly this order.
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("G2dTagliaPoligono", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("aor", ns_uri, XmlConvert.ToString(m_aor))
        wrt.WriteAttributeString("prec", ns_uri, XmlConvert.ToString(m_prec))
        XmlTCollectionSalva(wrt, ns_uri, m_lv)
        m_rtp.ConvertiInXml(wrt, ns_uri)
        m_rtv.ConvertiInXml(wrt, ns_uri)
        XmlTCollectionSalva(wrt, ns_uri, m_li)
        XmlTCollectionSalva(wrt, ns_uri, m_lp)
        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads "aor" and "prec" from the attributes and then the five children by position. If the
    ''' element ends early, the lists and points not yet reached keep their previous contents.
    ''' </summary>
    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> System.Xml.XmlNodeType.Element OrElse rdr.LocalName <> "G2dTagliaPoligono" Then
            Throw New ErrXmlConvNomeElementoException("G2dTagliaPoligono", rdr.LocalName)
        End If
        If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("G2dTagliaPoligono", "versione")
        End If
        If rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("G2dTagliaPoligono", rdr.Value)
        End If
        While rdr.MoveToNextAttribute
            Select Case rdr.LocalName
                Case "aor"
                    m_aor = XmlConvert.ToBoolean(rdr.Value)
                Case "prec"
                    m_prec = XmlConvert.ToDouble(rdr.Value)
            End Select
        End While
        rdr.MoveToElement()
        Dim depth As Integer = rdr.Depth
        rdr.Read()
        If rdr.Depth <= depth Then Exit Sub
        While True
            ' The first child element starts the fixed sequence. Each list is cleared just before
            ' it is read, and non-element nodes between children are skipped.
            If rdr.NodeType = System.Xml.XmlNodeType.Element Then
                m_lv.Clear()
                XmlTCollectionLeggi(rdr, ns_uri, m_lv)
                Do While rdr.NodeType <> System.Xml.XmlNodeType.Element
                    rdr.Read()
                    If rdr.Depth <= depth Then Exit Sub
                Loop
                m_rtp.ConvertiDaXml(rdr, ns_uri)
                Do While rdr.NodeType <> System.Xml.XmlNodeType.Element
                    rdr.Read()
                    If rdr.Depth <= depth Then Exit Sub
                Loop
                m_rtv.ConvertiDaXml(rdr, ns_uri)
                Do While rdr.NodeType <> System.Xml.XmlNodeType.Element
                    rdr.Read()
                    If rdr.Depth <= depth Then Exit Sub
                Loop
                m_li.Clear()
                XmlTCollectionLeggi(rdr, ns_uri, m_li)
                Do While rdr.NodeType <> System.Xml.XmlNodeType.Element
                    rdr.Read()
                    If rdr.Depth <= depth Then Exit Sub
                Loop
                m_lp.Clear()
                XmlTCollectionLeggi(rdr, ns_uri, m_lp)
                Exit While
            End If
            rdr.Read()
            If rdr.Depth <= depth Then Exit Sub
        End While
        XmlEsciDaElemento(rdr, depth)
    End Sub

    ''' <summary>
    ''' With prefix "g" this returns "g:G2dTagliaPoligono". With a null or empty prefix it returns
    ''' the bare name written by ConvertiInXml.
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "G2dTagliaPoligono"
        End If
        Return ns_prefix & ":G2dTagliaPoligono"
    End Function

End Class
