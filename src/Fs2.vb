''' <summary>
''' Collects plane-frame helpers: a serializable record for one degree of freedom, an array of node
''' positions per element, resultants of trapezoidal distributed loads, beam stiffness terms (plain
''' and on a Winkler elastic foundation), fixed-end load terms and a 6x6 rotation matrix. The two
''' data classes copy by value, compare field by field and round-trip through XML with a "versione"
''' attribute that must come first. The X and Y load-resultant routines first sum the start and end
''' values of several loads, then interpolate them on a clipped interval and pass the result to
''' RisultanteCaricoLineareTrapezio. The stiffness and known-term routines hold no state and return
''' their results through ByRef arguments. Their indices follow the 6x6 layout of
''' MatriceTrasformazioneAsta, with slots 0 and 3 used by the axial routines and slots 1, 2, 4 and 5
''' by the bending routines.
''' </summary>
Public Module Fs2

#Region "Funzioni base e di servizio"

#Region "Enumerativi"

    ''' <summary>
    ''' ConvertiInXml writes the numeric value of this enum as attribute "t" and ConvertiDaXml casts
    ''' it back, so renumbering members would change the meaning of saved data.
    ''' </summary>
    <Serializable>
    Public Enum TipoGdl
        Nessuno = 0
        TraslazioneX = 1
        TraslazioneY = 2
        RotazioneZ = 3
    End Enum

#End Region

#Region "Classi dati"

    ''' <summary>
    ''' Dati di un grado di libertà
    ''' </summary>
    <Serializable>
    Friend Class DatiGdl
        Implements ICloneable, IXmlConvertibile
        ''' <summary>
        ''' Kind of the degree of freedom. The other four fields are exposed as Vincolato,
        ''' Cedimento, Spostamento and Reazione, and each of them takes part in Equals, the copy
        ''' constructor and the XML attributes.
        ''' </summary>
        Private m_t As TipoGdl
        Private m_v As Boolean
        Private m_c As Double
        Private m_rs As Double
        Private m_rr As Double

        ''' <summary>
        ''' Starts with the degree of freedom free and with settlement, displacement and reaction
        ''' all set to zero.
        ''' </summary>
        Friend Sub New(ByVal t As TipoGdl)
            Me.New(t, False, 0, 0, 0)
        End Sub

        Friend Sub New(ByVal t As TipoGdl, ByVal v As Boolean, ByVal c As Double, ByVal rs As Double, ByVal rr As Double)
            m_t = t
            m_v = v
            m_c = c
            m_rs = rs
            m_rr = rr
        End Sub

        ''' <summary>
        ''' Reads the private fields of d directly, so d must not be Nothing. Clone relies on this
        ''' constructor to return an independent copy.
        ''' </summary>
        Friend Sub New(ByVal d As DatiGdl)
            Me.New(d.m_t, d.m_v, d.m_c, d.m_rs, d.m_rr)
        End Sub

        Friend Property Tipo As TipoGdl
            Get
                Return m_t
            End Get
            Set(ByVal value As TipoGdl)
                m_t = value
            End Set
        End Property

        Friend Property Vincolato As Boolean
            Get
                Return m_v
            End Get
            Set(ByVal value As Boolean)
                m_v = value
            End Set
        End Property

        Friend Property Cedimento As Double
            Get
                Return m_c
            End Get
            Set(ByVal value As Double)
                m_c = value
            End Set
        End Property

        Friend Property Spostamento As Double
            Get
                Return m_rs
            End Get
            Set(ByVal value As Double)
                m_rs = value
            End Set
        End Property

        Friend Property Reazione As Double
            Get
                Return m_rr
            End Get
            Set(ByVal value As Double)
                m_rr = value
            End Set
        End Property

        Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
            Return Clone()
        End Function
        ''' <summary>
        ''' Typed clone. ICloneable.Clone returns the same object as Object.
        ''' </summary>
        Public Function Clone() As DatiGdl
            Return New DatiGdl(Me)
        End Function

        ''' <summary>
        ''' Exact field-by-field comparison with no tolerance on the Doubles, so 0.1+0.2 and 0.3
        ''' differ, and a NaN in any field makes two records unequal even to themselves.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If obj Is Nothing Then Return False
            If Not TypeOf obj Is DatiGdl Then Return False
            Dim o As DatiGdl = CType(obj, DatiGdl)
            If m_t <> o.m_t Then Return False
            If m_v <> o.m_v Then Return False
            If m_c <> o.m_c Then Return False
            If m_rs <> o.m_rs Then Return False
            If m_rr <> o.m_rr Then Return False
            Return True
        End Function
        ''' <summary>
        ''' A Nothing left operand equals only a Nothing right operand, so Nothing = Nothing is
        ''' True and &lt;&gt; is False.
        ''' </summary>
        Public Overloads Shared Operator =(ByVal a As DatiGdl, ByVal b As DatiGdl) As Boolean
            ' Uses a reference test through CObj and Is rather than =, so the check does not call
            ' this overloaded operator again.
            If CObj(a) Is Nothing Then Return CObj(b) Is Nothing
            Return a.Equals(b)
        End Operator
        Public Overloads Shared Operator <>(ByVal a As DatiGdl, ByVal b As DatiGdl) As Boolean
            ' Defined as the negation of =, which keeps the two operators consistent.
            Return Not (a = b)
        End Operator

#Region "IXmlConvertibile"

        ''' <summary>
        ''' Writes one empty element whose first attribute is "versione", followed by t, v, c, rs
        ''' and rr in XmlConvert's culture-independent format. ConvertiDaXml rejects the element
        ''' unless "versione" is the first attribute.
        ''' </summary>
        Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
            wrt.WriteStartElement("Fs2_DatiGdl", ns_uri)
            wrt.WriteAttributeString("versione", ns_uri, "1.0")
            wrt.WriteAttributeString("t", ns_uri, Xml.XmlConvert.ToString(CInt(m_t)))
            wrt.WriteAttributeString("v", ns_uri, Xml.XmlConvert.ToString(m_v))
            wrt.WriteAttributeString("c", ns_uri, Xml.XmlConvert.ToString(m_c))
            wrt.WriteAttributeString("rs", ns_uri, Xml.XmlConvert.ToString(m_rs))
            wrt.WriteAttributeString("rr", ns_uri, Xml.XmlConvert.ToString(m_rr))
            wrt.WriteEndElement()
        End Sub
        ''' <summary>
        ''' The reader must sit on the Fs2_DatiGdl element itself. The first attribute must be
        ''' "versione" with value "1.0", or the method throws. The other attributes may come in any
        ''' order; unknown ones are ignored, and a missing one leaves that field at its current
        ''' value.
        ''' </summary>
        Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
            If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "Fs2_DatiGdl" Then Throw New ErrXmlConvNomeElementoException("Fs2_DatiGdl", rdr.LocalName)
            If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("Fs2_DatiGdl", "versione")
            If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("Fs2_DatiGdl", rdr.Value)
            While rdr.MoveToNextAttribute
                Select Case rdr.LocalName
                    Case "t" : m_t = CType(Xml.XmlConvert.ToInt32(rdr.Value), TipoGdl)
                    Case "v" : m_v = Xml.XmlConvert.ToBoolean(rdr.Value)
                    Case "c" : m_c = Xml.XmlConvert.ToDouble(rdr.Value)
                    Case "rs" : m_rs = Xml.XmlConvert.ToDouble(rdr.Value)
                    Case "rr" : m_rr = Xml.XmlConvert.ToDouble(rdr.Value)
                End Select
            End While
            ' Skip from an attribute moves past the whole element, so the caller resumes at the
            ' next node after it.
            rdr.Skip()
        End Sub
        ''' <summary>
        ''' Returns the bare element name for a Nothing or empty prefix, otherwise "prefix:name",
        ''' e.g. "a" gives "a:Fs2_DatiGdl".
        ''' </summary>
        Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
            If String.IsNullOrEmpty(ns_prefix) Then Return "Fs2_DatiGdl" Else Return ns_prefix & ":" & "Fs2_DatiGdl"
        End Function

#End Region

    End Class

    ''' <summary>
    ''' For each node slot of an element, holds the position of that node in a node list, or -1.
    ''' </summary>
    <Serializable>
    Friend NotInheritable Class IndiciNodiElemento
        Implements ICloneable, IXmlConvertibile

        ''' <summary>
        ''' Starts as an empty array rather than Nothing, so NumeroIndici, Equals and the copy
        ''' constructor work before any indices are read.
        ''' </summary>
        Private m_in As Integer() = New Integer() {}
        ''' <summary>
        ''' Leaves the array empty until LeggiNodi or ConvertiDaXml fills it.
        ''' </summary>
        Public Sub New()
        End Sub
        Friend Sub New(ByVal ele As Fs2Elemento, ByVal nodi As System.Collections.Generic.IList(Of Fs2Nodo))
            LeggiNodi(ele, nodi)
        End Sub
        ''' <summary>
        ''' Allocates a new array and copies into it, so the clone never shares storage with i. A
        ''' zero-length source gives the empty range 0 To -1.
        ''' </summary>
        Friend Sub New(ByVal i As IndiciNodiElemento)
            ReDim m_in(0 To i.m_in.Length - 1)
            Array.Copy(i.m_in, m_in, i.m_in.Length)
        End Sub

        Friend ReadOnly Property NumeroIndici As Integer
            Get
                Return m_in.Length
            End Get
        End Property
        ''' <summary>
        ''' Default property, so an instance can be indexed directly. An index outside 0 to
        ''' NumeroIndici-1 throws IndexOutOfRangeException.
        ''' </summary>
        Default Friend ReadOnly Property Indice(ByVal i As Integer) As Integer
            Get
                Return m_in(i)
            End Get
        End Property

        ''' <summary>
        ''' Reallocates the array only when the element's node count has changed; otherwise it
        ''' overwrites the array in place. An empty slot yields -1, and so does a node that IndexOf
        ''' cannot find, so the two cases cannot be told apart. A node listed twice maps to its
        ''' first position. Example: element nodes (A, Nothing) with list [X, A] give {1, -1}.
        ''' </summary>
        Friend Sub LeggiNodi(ByVal ele As Fs2Elemento, ByVal nodi As System.Collections.Generic.IList(Of Fs2Nodo))
            If m_in.Length <> ele.NumeroNodi Then ReDim m_in(0 To ele.NumeroNodi - 1)
            For i As Int32 = 0 To m_in.Length - 1
                If ele(i) Is Nothing Then
                    m_in(i) = -1
                Else
                    m_in(i) = nodi.IndexOf(ele(i))
                End If
            Next
        End Sub

        Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
            Return Clone()
        End Function
        Public Function Clone() As IndiciNodiElemento
            Return New IndiciNodiElemento(Me)
        End Function

        ''' <summary>
        ''' Equal only when both arrays have the same length and the same index at every position,
        ''' so order matters: {1, 2} differs from {2, 1}.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If obj Is Nothing Then Return False
            If Not TypeOf obj Is IndiciNodiElemento Then Return False
            Dim o As IndiciNodiElemento = CType(obj, IndiciNodiElemento)
            If m_in.Length <> o.m_in.Length Then Return False
            For i As Int32 = 0 To m_in.Length - 1
                If m_in(i) <> o.m_in(i) Then Return False
            Next
            Return True
        End Function
        Public Overloads Shared Operator =(ByVal a As IndiciNodiElemento, ByVal b As IndiciNodiElemento) As Boolean
            If CObj(a) Is Nothing Then Return CObj(b) Is Nothing
            Return a.Equals(b)
        End Operator
        Public Overloads Shared Operator <>(ByVal a As IndiciNodiElemento, ByVal b As IndiciNodiElemento) As Boolean
            Return Not (a = b)
        End Operator

#Region "IXmlConvertibile"

        ''' <summary>
        ''' Writes the "versione" attribute and then hands the index array to
        ''' XmlConv.XmlArrayIntegerSalva. ConvertiDaXml reads the array back from the first child
        ''' element.
        ''' </summary>
        Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
            wrt.WriteStartElement("Fs2_IndiciNodiElemento", ns_uri)
            wrt.WriteAttributeString("versione", ns_uri, "1.0")
            Call XmlConv.XmlArrayIntegerSalva(wrt, ns_uri, m_in)
            wrt.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Checks the element name and the "versione" attribute like DatiGdl does, then reads the
        ''' first child element as the integer array.
        ''' </summary>
        Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
            If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "Fs2_IndiciNodiElemento" Then Throw New ErrXmlConvNomeElementoException("Fs2_IndiciNodiElemento", rdr.LocalName)
            If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("Fs2_IndiciNodiElemento", "versione")
            If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("Fs2_IndiciNodiElemento", rdr.Value)
            ' Returns from the attribute to the element so that Depth and Read refer to the
            ' element and its content.
            rdr.MoveToElement()
            Dim idepth As Int32 = rdr.Depth
            rdr.Read()
            ' An element with no children ends here and leaves m_in unchanged, empty for a new
            ' instance.
            If rdr.Depth <= idepth Then Exit Sub
            ' Skips non-element nodes such as whitespace or comments until it meets the first
            ' child element, or leaves when the reader climbs back to the element's depth.
            Do
                If rdr.NodeType = Xml.XmlNodeType.Element Then
                    m_in = XmlConv.XmlArrayIntegerLeggi(rdr, ns_uri)
                    ' Moves the reader out of this element using the recorded depth, so any later
                    ' children are not read.
                    XmlConv.XmlEsciDaElemento(rdr, idepth)
                    Exit Sub
                End If
                rdr.Read()
                If rdr.Depth <= idepth Then Exit Sub
            Loop
        End Sub
        ''' <summary>
        ''' Same naming rule as DatiGdl.NomeElementoXml, applied to this element's name.
        ''' </summary>
        Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
            If String.IsNullOrEmpty(ns_prefix) Then Return "Fs2_IndiciNodiElemento" Else Return ns_prefix & ":" & "Fs2_IndiciNodiElemento"
        End Function

#End Region

    End Class

#End Region

#Region "Funzioni interne al gruppo"

    ''' <summary>
    ''' Finds the resultant qr and its abscissa xr for a load varying linearly from q0 at x0 to q1
    ''' at x1. When both ends share a sign, the G2d trapezoid centroid is used on the length x1-x0,
    ''' and x0 is added because that abscissa is measured from the start. Loads that are zero
    ''' everywhere take the first branch.
    ''' </summary>
    Friend Sub RisultanteCaricoLineareTrapezio(ByVal x0 As Double, ByVal q0 As Double, _
                                               ByVal x1 As Double, ByVal q1 As Double, _
                                               ByRef qr As Double, ByRef xr As Double)
        qr = 0 : xr = 0
        If q0 >= 0 AndAlso q1 >= 0 Then
            Call G2d.CentroideTrapezioX(x1 - x0, q0, q1, xr, qr)
            xr = xr + x0
            Exit Sub
        End If
        ' For non-positive loads the magnitude is computed the same way and then given back its
        ' negative sign.
        If q0 <= 0 AndAlso q1 <= 0 Then
            Call G2d.CentroideTrapezioX(x1 - x0, q0, q1, xr, qr)
            xr = xr + x0
            qr = -qr
            Exit Sub
        End If
        ' This point is reached only when one end is strictly positive and the other strictly
        ' negative, so q1-q0 is never zero. xz is where the load crosses zero. Example: x0=0,
        ' q0=-2, x1=3, q1=4 gives xz = 0 + 2*3/6 = 1.
        Dim xz As Double = x0 - q0 * (x1 - x0) / (q1 - q0)
        Dim q0a As Double = 0.5 * q0 * (xz - x0)
        Dim q1a As Double = 0.5 * q1 * (x1 - xz)
        ' Each triangle's centroid lies a third of its base from its loaded end, and the two are
        ' weighted by absolute areas, so xr is the centroid of the load magnitude. In the example,
        ' q0a=-1 and q1a=4, so xr = (1/3*1 + 7/3*4)/5 ≈ 1.933 and qr = 3.
        xr = ((x0 + (xz - x0) / 3) * Math.Abs(q0a) + (x1 - (x1 - xz) / 3) * Math.Abs(q1a)) / (Math.Abs(q0a) + Math.Abs(q1a))
        qr = q0a + q1a
    End Sub

    ''' <summary>
    ''' Superposes linear loads over the same span by summing all start values and all end values.
    ''' An empty list gives 0 and 0.
    ''' </summary>
    Friend Sub RisultanteCarichiTrapeziY(ByVal qty As System.Collections.Generic.IList(Of Fs2CarAstaTrapezioYLoc), ByRef q0 As Double, ByRef q1 As Double)
        q0 = 0 : q1 = 0
        For i As Int32 = 0 To qty.Count - 1
            q0 += qty(i).ValoreIniziale
            q1 += qty(i).ValoreFinale
        Next
    End Sub

    ''' <summary>
    ''' Clips [x0, x1] to the bar [0, lun] and interpolates the combined load at both clipped ends
    ''' before taking the resultant. An empty list, an empty or inverted interval, or lun &lt;= 0
    ''' return qr = xr = 0. Example: q0=2, q1=6, lun=4, x0=1, x1=3 gives qi=3 and qj=5.
    ''' </summary>
    Friend Sub RisultanteCarichiTrapeziY(ByVal qty As System.Collections.Generic.IList(Of Fs2CarAstaTrapezioYLoc), ByVal x0 As Double, ByVal x1 As Double, ByVal lun As Double, ByRef qr As Double, ByRef xr As Double)
        qr = 0 : xr = 0
        If qty.Count <= 0 Then Exit Sub
        Dim q0 As Double = 0
        Dim q1 As Double = 0
        Call RisultanteCarichiTrapeziY(qty, q0, q1)
        x0 = Math.Max(x0, 0)
        x1 = Math.Min(x1, lun)
        If x1 <= x0 Then Exit Sub
        If lun <= 0 Then Exit Sub 'Aste di lunghezza nulla non gestite
        Dim qi As Double = q0 + x0 * (q1 - q0) / lun
        Dim qj As Double = q0 + x1 * (q1 - q0) / lun
        Call RisultanteCaricoLineareTrapezio(x0, qi, x1, qj, qr, xr)
    End Sub

    ''' <summary>
    ''' Axial counterpart of the Y summation: adds all start values and all end values, returning 0
    ''' and 0 for an empty list.
    ''' </summary>
    Friend Sub RisultanteCarichiTrapeziX(ByVal qtx As System.Collections.Generic.IList(Of Fs2CarAstaTrapezioXLoc), ByRef p0 As Double, ByRef p1 As Double)
        p0 = 0 : p1 = 0
        For i As Int32 = 0 To qtx.Count - 1
            p0 += qtx(i).ValoreIniziale
            p1 += qtx(i).ValoreFinale
        Next
    End Sub

    ''' <summary>
    ''' Same clipping, interpolation and zero-return rules as the Y overload, applied to axial
    ''' loads.
    ''' </summary>
    Friend Sub RisultanteCarichiTrapeziX(ByVal qtx As System.Collections.Generic.IList(Of Fs2CarAstaTrapezioXLoc), ByVal x0 As Double, ByVal x1 As Double, ByVal lun As Double, ByRef pr As Double, ByRef xr As Double)
        pr = 0 : xr = 0
        If qtx.Count <= 0 Then Exit Sub
        Dim p0 As Double = 0
        Dim p1 As Double = 0
        Call RisultanteCarichiTrapeziX(qtx, p0, p1)
        x0 = Math.Max(x0, 0)
        x1 = Math.Min(x1, lun)
        If x1 <= x0 Then Exit Sub
        If lun <= 0 Then Exit Sub 'Aste di lunghezza nulla non gestite
        Dim pi As Double = p0 + x0 * (p1 - p0) / lun
        Dim pj As Double = p0 + x1 * (p1 - p0) / lun
        Call RisultanteCaricoLineareTrapezio(x0, pi, x1, pj, pr, xr)
    End Sub

    ''' <summary>
    ''' Axial stiffness E·A/L, with model taken as the modulus and a as the area.
    ''' </summary>
    Friend Sub TerminiRigidezzaTraveLon(ByVal lun As Double, ByVal a As Double, ByVal model As Double, ByRef k_ea_l As Double)
        k_ea_l = (model * a) / lun
    End Sub

    ''' <summary>
    ''' Bending terms for a beam fixed at both ends: 2EJ/L, 4EJ/L, 6EJ/L² and 12EJ/L³. Example:
    ''' model·j = 1 and lun = 2 give 1, 2, 1.5 and 1.5.
    ''' </summary>
    Friend Sub TerminiRigidezzaTraveTraIncInc(ByVal lun As Double, ByVal j As Double, ByVal model As Double, ByRef k_2ej_l As Double, ByRef k_4ej_l As Double, ByRef k_6ej_l2 As Double, ByRef k_12ej_l3 As Double)
        k_2ej_l = (2 * model * j) / lun
        k_4ej_l = 2 * k_2ej_l
        k_6ej_l2 = (6 * model * j) / (lun * lun)
        k_12ej_l3 = (12 * model * j) / (lun * lun * lun)
    End Sub

    ''' <summary>
    ''' The three 3EJ/Lⁿ terms of a beam fixed at one end and pinned at the other. Example: model·j
    ''' = 1 and lun = 1 make all three equal to 3.
    ''' </summary>
    Friend Sub TerminiRigidezzaTraveTraIncCer(ByVal lun As Double, ByVal j As Double, ByVal model As Double, ByRef k_3ej_l As Double, ByRef k_3ej_l2 As Double, ByRef k_3ej_l3 As Double)
        k_3ej_l = (3 * model * j) / lun
        k_3ej_l2 = (3 * model * j) / (lun * lun)
        k_3ej_l3 = (3 * model * j) / (lun * lun * lun)
    End Sub

    Friend Sub TerminiRigidezzaTraveWinklerInf(ByVal lun As Double, ByVal j As Double, ByVal model As Double, ByVal mky As Double, _
                                               ByRef mr00 As Double, ByRef mr01 As Double, ByRef mr02 As Double, ByRef mr03 As Double, _
                                               ByRef mr10 As Double, ByRef mr11 As Double, ByRef mr12 As Double, ByRef mr13 As Double, _
                                               ByRef mr20 As Double, ByRef mr21 As Double, ByRef mr22 As Double, ByRef mr23 As Double, _
                                               ByRef mr30 As Double, ByRef mr31 As Double, ByRef mr32 As Double, ByRef mr33 As Double)
        ' Calcola i termini della matrice di rigidezza di una trave inflessa su suolo elastico alla Winkler
        Dim beta As Double, bq As Double
        Dim fi As Double, fi2 As Double, psi As Double, psi2 As Double, zeta As Double, zeta2 As Double, zeta4 As Double
        Dim rig As Double, a As Double

        ' The Sdc attenuation factors all depend only on beta and lun, and beta combines modulus,
        ' inertia and foundation constant.
        beta = Sdc.WinklerBeta(model, j, mky)
        bq = beta * beta
        ' fattori di attenuazione
        fi = Sdc.WinklerFnFi(beta, lun)
        psi = Sdc.WinklerFnPsi(beta, lun)
        zeta = Sdc.WinklerFnZeta(beta, lun)
        fi2 = fi * fi
        psi2 = psi * psi
        zeta2 = zeta * zeta
        zeta4 = zeta2 * zeta2

        ' coefficiente comune a tutta la matrice
        a = 1.0 - fi2 - 4.0 * zeta2 + 4.0 * zeta4 - psi2 + fi2 * psi2 + 4.0 * zeta2 * fi * psi
        ' The same denominator a appears in TerminiRigidezzaTraveWinkler and
        ' TerminiNotiCarTraTraveWinkler, so all three routines use matching scaling.
        rig = (4.0 * model * j * beta) / a

        ' The raw terms form a symmetric matrix (mr01=mr10, mr03=mr30, mr12=mr21 and so on), with
        ' mr22=mr00, mr33=mr11, mr23=-mr01 and mr12=-mr03.
        mr00 = -2.0 * bq * (-1.0 + 2.0 * zeta2 + psi2)
        mr01 = 2.0 * zeta * (fi - psi) * beta
        mr02 = 2.0 * bq * (-fi + fi * psi2 + 2.0 * zeta2 * psi)
        mr03 = -2.0 * beta * zeta * (-1.0 + 2.0 * zeta2 + fi * psi)
        mr10 = 2.0 * zeta * (fi - psi) * beta
        mr11 = 1.0 - fi2 - 2.0 * zeta2
        mr12 = 2.0 * beta * zeta * (-1.0 + 2.0 * zeta2 + fi * psi)
        mr13 = -psi + fi2 * psi + 2.0 * zeta2 * fi
        mr20 = 2.0 * bq * (-fi + fi * psi2 + 2.0 * zeta2 * psi)
        mr21 = 2.0 * beta * zeta * (-1.0 + 2.0 * zeta2 + fi * psi)
        mr22 = -2.0 * bq * (-1.0 + 2.0 * zeta2 + psi2)
        mr23 = -2.0 * zeta * (fi - psi) * beta
        mr30 = -2.0 * beta * zeta * (-1.0 + 2.0 * zeta2 + fi * psi)
        mr31 = -psi + fi2 * psi + 2.0 * zeta2 * fi
        mr32 = -2.0 * zeta * (fi - psi) * beta
        mr33 = 1.0 - fi2 - 2.0 * zeta2

        ' The common factor 4EJβ/a is applied only after every raw term has been built.
        mr00 = mr00 * rig : mr01 = mr01 * rig : mr02 = mr02 * rig : mr03 = mr03 * rig
        mr10 = mr10 * rig : mr11 = mr11 * rig : mr12 = mr12 * rig : mr13 = mr13 * rig
        mr20 = mr20 * rig : mr21 = mr21 * rig : mr22 = mr22 * rig : mr23 = mr23 * rig
        mr30 = mr30 * rig : mr31 = mr31 * rig : mr32 = mr32 * rig : mr33 = mr33 * rig
    End Sub

    ''' <summary>
    ''' Bending stiffness on a Winkler foundation for slots 1, 2, 4 and 5, the transverse and
    ''' rotation slots at each end of the six-slot bar layout. It uses teta as well as the three
    ''' factors of TerminiRigidezzaTraveWinkerInf, and each row is scaled by -rig with rig = 2βJE/a.
    ''' The end-2 rows repeat the end-1 rows with some signs changed: mr44=mr11, mr55=mr22,
    ''' mr41=mr14, mr52=mr25, mr45=-mr12, mr42=-mr15 and mr51=-mr24.
    ''' </summary>
    Friend Sub TerminiRigidezzaTraveWinkler(ByVal lun As Double, ByVal j As Double, ByVal model As Double, ByVal mky As Double, _
                                            ByRef mr11 As Double, ByRef mr12 As Double, ByRef mr14 As Double, ByRef mr15 As Double, ByRef mr21 As Double, ByRef mr22 As Double, ByRef mr24 As Double, ByRef mr25 As Double, ByRef mr41 As Double, ByRef mr42 As Double, ByRef mr44 As Double, ByRef mr45 As Double, ByRef mr51 As Double, ByRef mr52 As Double, ByRef mr54 As Double, ByRef mr55 As Double)
        Dim beta As Double, bq As Double, teta As Double, teta2 As Double
        Dim fi As Double, fi2 As Double, fi3 As Double, psi As Double, psi2 As Double, psi3 As Double, zeta As Double, zeta2 As Double, zeta3 As Double, zeta4 As Double
        Dim a As Double, rig As Double

        beta = Sdc.WinklerBeta(model, j, mky)
        bq = beta * beta
        ' fattori di attenuazione
        fi = Sdc.WinklerFnFi(beta, lun)
        psi = Sdc.WinklerFnPsi(beta, lun)
        zeta = Sdc.WinklerFnZeta(beta, lun)
        teta = Sdc.WinklerFnTeta(beta, lun)
        fi2 = fi * fi
        psi2 = psi * psi
        zeta2 = zeta * zeta
        teta2 = teta * teta
        fi3 = fi2 * fi
        psi3 = psi2 * psi
        zeta3 = zeta2 * zeta
        zeta4 = zeta2 * zeta2

        ' coefficiente comune a tutta la matrice
        a = 1.0 - fi2 - 4.0 * zeta2 + 4.0 * zeta4 - psi2 + fi2 * psi2 + 4.0 * zeta2 * fi * psi
        rig = (2.0 * beta * j * model) / a
        mr11 = 2.0 * (fi2 * psi * zeta + fi * psi2 * teta + 2.0 * fi * zeta3 _
            + 2.0 * psi * teta * zeta2 - fi * teta - 2.0 * fi * zeta + psi2 + psi * zeta + 2.0 * zeta2 - 1) * bq
        mr12 = -(fi3 * psi + 2.0 * fi2 * zeta2 - 2.0 * fi * psi * teta * zeta - 4.0 * teta * zeta3 - fi2 _
            - fi * psi + 2.0 * fi * zeta - 2.0 * psi * zeta + 2.0 * teta * zeta - 2.0 * zeta2 + 1) * beta
        mr14 = 2.0 * (fi2 * zeta - fi * psi2 - 2.0 * fi * psi * zeta - psi2 * teta - 2.0 * psi * zeta2 _
       - 2.0 * teta * zeta2 - 2.0 * zeta3 + fi + teta + zeta) * bq
        mr15 = (fi3 - fi2 * psi + 2.0 * fi * psi * zeta - 2.0 * fi * teta * zeta + 2.0 * psi * teta * zeta _
        + 4.0 * zeta3 - fi + psi - 2.0 * zeta) * beta
        mr11 = mr11 * -rig : mr12 = mr12 * -rig : mr14 = mr14 * -rig : mr15 = mr15 * -rig

        mr21 = -(fi * psi3 + 2.0 * fi * psi * teta * zeta + 2.0 * psi2 * zeta2 + 4.0 * teta * zeta3 - fi * psi _
        + 2.0 * fi * zeta - psi2 - 2.0 * psi * zeta - 2.0 * teta * zeta - 2.0 * zeta2 + 1) * beta
        mr22 = fi2 * psi * teta - fi * psi2 * zeta + 2.0 * fi * teta * zeta2 - 2.0 * psi * zeta3 + fi2 - fi * zeta - psi * teta _
        + 2.0 * psi * zeta + 2.0 * zeta2 - 1
        mr24 = -(fi * psi2 + 2.0 * fi * psi * zeta + 2.0 * fi * teta * zeta - psi3 - 2.0 * psi * teta * zeta + 4.0 * zeta3 - fi _
        + psi - 2.0 * zeta) * beta
        mr25 = -fi2 * psi - fi2 * teta + 2.0 * fi * psi * zeta - 2.0 * fi * zeta2 - psi2 * zeta - 2.0 * teta * zeta2 + 2.0 * zeta3 _
                + psi + teta - zeta
        mr21 = mr21 * -rig : mr22 = mr22 * -rig : mr24 = mr24 * -rig : mr25 = mr25 * -rig

        mr41 = 2.0 * (fi2 * zeta - fi * psi2 - 2.0 * fi * psi * zeta - psi2 * teta - 2.0 * psi * zeta2 _
        - 2.0 * teta * zeta2 - 2.0 * zeta3 + fi + teta + zeta) * bq
        mr42 = -(fi3 - fi2 * psi + 2.0 * fi * psi * zeta - 2.0 * fi * teta * zeta + 2.0 * psi * teta * zeta + 4.0 * zeta3 - fi _
                + psi - 2.0 * zeta) * beta
        mr44 = 2.0 * (fi2 * psi * zeta + fi * psi2 * teta + 2.0 * fi * zeta3 _
        + 2.0 * psi * teta * zeta2 - fi * teta - 2.0 * fi * zeta + psi2 + psi * zeta + 2.0 * zeta2 - 1) * bq
        mr45 = (fi3 * psi + 2.0 * fi2 * zeta2 - 2.0 * fi * psi * teta * zeta - 4.0 * teta * zeta3 - fi2 - fi * psi _
                + 2.0 * fi * zeta - 2.0 * psi * zeta + 2.0 * teta * zeta - 2.0 * zeta2 + 1) * beta
        mr41 = mr41 * -rig : mr42 = mr42 * -rig : mr44 = mr44 * -rig : mr45 = mr45 * -rig

        mr51 = (fi * psi2 + 2.0 * fi * psi * zeta + 2.0 * fi * teta * zeta - psi3 - 2.0 * psi * teta * zeta + 4.0 * zeta3 - fi _
        + psi - 2.0 * zeta) * beta
        mr52 = -fi2 * psi - fi2 * teta + 2.0 * fi * psi * zeta - 2.0 * fi * zeta2 - psi2 * zeta - 2.0 * teta * zeta2 + 2.0 * zeta3 _
        + psi + teta - zeta
        mr54 = (fi * psi3 + 2.0 * fi * psi * teta * zeta + 2.0 * psi2 * zeta2 + 4.0 * teta * zeta3 - fi * psi _
        + 2.0 * fi * zeta - psi2 - 2.0 * psi * zeta - 2.0 * teta * zeta - 2.0 * zeta2 + 1) * beta
        mr55 = fi2 * psi * teta - fi * psi2 * zeta + 2.0 * fi * teta * zeta2 - 2.0 * psi * zeta3 + fi2 - fi * zeta - psi * teta _
                + 2.0 * psi * zeta + 2.0 * zeta2 - 1
        mr51 = mr51 * -rig : mr52 = mr52 * -rig : mr54 = mr54 * -rig : mr55 = mr55 * -rig
    End Sub

    ''' <summary>
    ''' Axial stiffness on a Winkler foundation for slots 0 and 3. It returns a symmetric 2x2 block
    ''' with equal diagonal terms, built from x = √(E·A·k) and the kappa factor evaluated at lun and
    ''' at 2·lun.
    ''' </summary>
    Friend Sub TerminiRigidezzaTraveWinkler(ByVal lun As Double, ByVal asez As Double, ByVal model As Double, ByVal mkx As Double, _
                                              ByRef mr00 As Double, ByRef mr03 As Double, ByRef mr30 As Double, ByRef mr33 As Double)

        Dim del As Double = Sdc.WinklerDelta(model, asez, mkx)
        Dim kap As Double = Sdc.WinklerFnKappa(del, lun)
        Dim kap2 As Double = Sdc.WinklerFnKappa(del, 2 * lun)
        Dim x As Double = Math.Sqrt(model * asez * mkx)
        mr00 = x * (kap2 + 1) / (kap2 - 1)
        mr03 = -2 * x * kap / (kap2 - 1)
        mr30 = mr03
        mr33 = mr00
    End Sub

    ''' <summary>
    ''' Fixed-end terms of a fixed-fixed beam under a transverse load going linearly from q0 to q1.
    ''' The uniform part q0 adds the classic qL/2 and ±qL²/12 terms; the triangular part q1-q0 adds
    ''' 3/20 and 7/20 of its intensity times L to the end forces and +L²/30 and -L²/20 times it to
    ''' the end moments. tn1+tn4 always equals the total load (q0+q1)L/2. Example: q0=0, q1=6, L=2
    ''' gives tn1=1.8, tn4=4.2, tn2=0.8, tn5=-1.2.
    ''' </summary>
    Friend Sub TerminiNotiCarTraTraveIncInc(ByVal q0 As Double, ByVal q1 As Double, ByVal lun As Double, ByRef tn1 As Double, ByRef tn2 As Double, ByRef tn4 As Double, ByRef tn5 As Double)
        Dim aq As Double, bq As Double
        tn1 = 0 : tn2 = 0 : tn4 = 0 : tn5 = 0
        aq = q0 : bq = q1
        ' componenti costanti
        tn1 = tn1 + aq * lun / 2.0#
        tn4 = tn4 + aq * lun / 2.0#
        tn2 = tn2 + aq * lun * lun / 12.0#
        tn5 = tn5 - aq * lun * lun / 12.0#
        ' componenti legate alla variazione lineare
        tn1 = tn1 + 3.0# * (bq - aq) * lun / 20.0#
        tn4 = tn4 + 7.0# * (bq - aq) * lun / 20.0#
        tn2 = tn2 + (bq - aq) * lun * lun / 30.0#
        tn5 = tn5 - (bq - aq) * lun * lun / 20.0#
    End Sub

    ''' <summary>
    ''' Same load with the moment term only at the start: the uniform part gives 5/8 and 3/8 of qL
    ''' plus qL²/8, and the triangular part gives 9/40 and 11/40 plus 7L²/120. tn5 stays zero, and
    ''' tn1+tn4 again totals (q0+q1)L/2.
    ''' </summary>
    Friend Sub TerminiNotiCarTraTraveIncCer(ByVal q0 As Double, ByVal q1 As Double, ByVal lun As Double, ByRef tn1 As Double, ByRef tn2 As Double, ByRef tn4 As Double, ByRef tn5 As Double)
        Dim aq As Double, bq As Double
        tn1 = 0 : tn2 = 0 : tn4 = 0 : tn5 = 0
        aq = q0 : bq = q1
        ' componenti costanti
        tn1 = tn1 + 5.0# * aq * lun / 8.0#
        tn4 = tn4 + 3.0# * aq * lun / 8.0#
        tn2 = tn2 + aq * lun * lun / 8.0#
        ' componenti legate alla variazione lineare
        tn1 = tn1 + 9.0# * (bq - aq) * lun / 40.0#
        tn4 = tn4 + 11.0# * (bq - aq) * lun / 40.0#
        tn2 = tn2 + 7.0# * (bq - aq) * lun * lun / 120.0#
    End Sub

    ''' <summary>
    ''' Mirror of the previous case with the moment only at the end: 3/8 and 5/8 of qL plus -qL²/8,
    ''' and 1/10 and 2/5 plus -L²/15 for the triangular part. tn2 stays zero.
    ''' </summary>
    Friend Sub TerminiNotiCarTraTraveCerInc(ByVal q0 As Double, ByVal q1 As Double, ByVal lun As Double, ByRef tn1 As Double, ByRef tn2 As Double, ByRef tn4 As Double, ByRef tn5 As Double)
        Dim aq As Double, bq As Double
        tn1 = 0 : tn2 = 0 : tn4 = 0 : tn5 = 0
        aq = q0 : bq = q1
        ' componenti costanti
        tn1 = tn1 + 3.0# * aq * lun / 8.0#
        tn4 = tn4 + 5.0# * aq * lun / 8.0#
        tn5 = tn5 - aq * lun * lun / 8.0#
        ' componenti legate alla variazione lineare
        tn1 = tn1 + (bq - aq) * lun / 10.0#
        tn4 = tn4 + 2.0# * (bq - aq) * lun / 5.0#
        tn5 = tn5 - (bq - aq) * lun * lun / 15.0#
    End Sub

    ''' <summary>
    ''' No end moments, so tn2 and tn5 stay zero. The triangular part splits 1/6 and 1/3. Example:
    ''' q0=0, q1=6, L=3 gives tn1=3 and tn4=6, which sum to the load of 9.
    ''' </summary>
    Friend Sub TerminiNotiCarTraTraveCerCer(ByVal q0 As Double, ByVal q1 As Double, ByVal lun As Double, ByRef tn1 As Double, ByRef tn2 As Double, ByRef tn4 As Double, ByRef tn5 As Double)
        Dim aq As Double, bq As Double
        tn1 = 0 : tn2 = 0 : tn4 = 0 : tn5 = 0
        aq = q0 : bq = q1
        ' componenti costanti
        tn1 = tn1 + aq * lun / 2.0#
        tn4 = tn4 + aq * lun / 2.0#
        ' componenti legate alla variazione lineare
        tn1 = tn1 + (bq - aq) * lun / 6.0#
        tn4 = tn4 + (bq - aq) * lun / 3.0#
    End Sub

    ''' <summary>
    ''' tn0 simplifies to p0·L/3 + p1·L/6, the mirror of tn3. Their sum is the total axial load
    ''' (p0+p1)L/2, and a uniform p gives pL/2 at each end.
    ''' </summary>
    Friend Sub TerminiNotiCarLonTraveIncInc(ByVal p0 As Double, ByVal p1 As Double, ByVal lun As Double, ByRef tn0 As Double, ByRef tn3 As Double)
        tn0 = 5.0# * p0 * lun / 6.0# - p1 * lun / 3.0# + 1.0# / 2.0# * (p1 - p0) * lun
        tn3 = p0 * lun / 6.0# + p1 * lun / 3.0#
    End Sub

    ''' <summary>
    ''' End displacements equal the local load intensity divided by the foundation constant, and
    ''' both rotations equal the slope of the line joining them. Example: q0=2, q1=4, ky=2, lun=1
    ''' give sy0=1, sy1=2 and rz0=rz1=1.
    ''' </summary>
    Friend Sub SpostamentiCarTraTraveWinkler(ByVal lun As Double, ByVal ky As Double, ByVal q0 As Double, ByVal q1 As Double, ByRef sy0 As Double, ByRef sy1 As Double, ByRef rz0 As Double, ByRef rz1 As Double)
        sy0 = q0 / ky
        sy1 = q1 / ky
        rz0 = (sy1 - sy0) / lun
        rz1 = rz0
    End Sub


    ''' <summary>
    ''' Transverse known terms for a bar on a Winkler foundation, in slots 1, 2, 4 and 5. It
    ''' computes the same attenuation factors and denominator as the bending stiffness overload of
    ''' TerminiRigidezzaTraveWinkler, takes the end displacements and rotations caused by the load
    ''' from SpostamentiCarTraTraveWinkler, and combines them in four polynomials. All four are
    ''' finally scaled by -cpla, with cpla = 2βEJ/a.
    ''' </summary>
    Friend Sub TerminiNotiCarTraTraveWinkler(ByVal q0 As Double, ByVal q1 As Double, ByVal lun As Double, ByVal j As Double, ByVal model As Double, ByVal mky As Double, _
                                             ByRef tn1 As Double, ByRef tn2 As Double, ByRef tn4 As Double, ByRef tn5 As Double)
        tn1 = 0 : tn2 = 0 : tn4 = 0 : tn5 = 0

        ' prepara le costanti
        Dim beta As Double = Sdc.WinklerBeta(model, j, mky)

        ' fattori di attenuazione
        Dim fi As Double = Sdc.WinklerFnFi(beta, lun)
        Dim fi2 As Double = fi * fi
        Dim fi3 As Double = fi2 * fi
        Dim psi As Double = Sdc.WinklerFnPsi(beta, lun)
        Dim psi2 As Double = psi * psi
        Dim psi3 As Double = psi2 * psi
        Dim zeta As Double = Sdc.WinklerFnZeta(beta, lun)
        Dim zeta2 As Double = zeta * zeta
        Dim zeta3 As Double = zeta2 * zeta
        Dim zeta4 As Double = zeta2 * zeta2
        Dim teta As Double = Sdc.WinklerFnTeta(beta, lun)

        ' spostamenti xs(0) , xs(1) , rz(0) e rz(1) dovuti ai carichi esterni
        Dim xs0, xs1, rz0, rz1 As Double
        ' mky is passed as the foundation constant, so xs0 = q0/mky, xs1 = q1/mky and rz0 = rz1 =
        ' their chord slope.
        Call SpostamentiCarTraTraveWinkler(lun, mky, q0, q1, xs0, xs1, rz0, rz1)

        ' coefficiente comune
        Dim cpla As Double = (2 * beta * model * j) / (1.0# - fi2 - 4 * zeta2 + 4 * zeta4 - psi2 + fi2 * psi2 + 4.0# * zeta2 * fi * psi)

        ' Each term is linear in xs0, xs1, rz0 and rz1, so a load that is zero at both ends yields
        ' all four terms zero.
        tn1 = (4.0# * beta * fi * xs0 * zeta3 - 2.0# * beta * fi * psi2 * xs1 + 2.0# * beta * fi2 * xs1 * zeta _
         - 4.0# * beta * psi * xs1 * zeta2 - 2.0# * beta * psi2 * xs1 * teta - 4.0# * beta * xs1 * teta * zeta2 _
         - 4.0# * beta * fi * xs0 * zeta - 2.0# * beta * fi * xs0 * teta + 2.0# * beta * psi * xs0 * zeta _
         + 2.0# * rz0 * zeta2 - 4.0# * beta * xs1 * zeta3 - fi3 * psi * rz0 - 2.0# * fi2 * rz0 * zeta2 _
         + 4.0# * rz0 * teta * zeta3 + fi * psi * rz0 - 2.0# * fi * rz0 * zeta + 2.0# * psi * rz0 * zeta _
         - 2.0# * rz0 * teta * zeta - fi2 * psi * rz1 + 2.0# * beta * xs1 * teta + 2.0# * beta * xs1 * zeta _
         + 4.0# * beta * xs0 * zeta2 + 2.0# * beta * psi2 * xs0 + 2.0# * beta * fi * psi2 * xs0 * teta _
         + 2.0# * beta * fi2 * psi * xs0 * zeta + fi3 * rz1 + 4.0# * rz1 * zeta3 - fi * rz1 + psi * rz1 _
         - 2.0# * rz1 * zeta + 4.0# * beta * psi * xs0 * teta * zeta2 + fi2 * rz0 _
         + 2.0# * fi * psi * rz0 * teta * zeta + 2.0# * fi * psi * rz1 * zeta - 2.0# * fi * rz1 * teta * zeta _
         + 2.0# * psi * rz1 * teta * zeta - 4.0# * beta * fi * psi * xs1 * zeta - 2.0# * beta * xs0 - rz0 _
         + 2.0# * beta * fi * xs1) * beta
        tn2 = -(-2.0# * fi * psi * rz1 * zeta + beta * fi * psi2 * xs1 + 4.0# * beta * xs0 * teta * zeta3 _
         + 2.0# * beta * psi2 * xs0 * zeta2 + beta * fi * psi3 * xs0 - beta * fi * psi * xs0 - 2.0# * psi * rz0 * zeta _
         + fi * rz0 * zeta + fi2 * psi * rz1 + rz0 + psi * rz0 * teta + 2.0# * psi * rz0 * zeta3 + psi2 * rz1 * zeta _
         + 2.0# * fi * rz1 * zeta2 + fi2 * rz1 * teta - rz1 * teta - fi2 * rz0 - 2.0# * rz0 * zeta2 _
         - 2.0# * fi * rz0 * teta * zeta2 - fi2 * psi * rz0 * teta + fi * psi2 * rz0 * zeta + rz1 * zeta - psi * rz1 _
         - 2.0# * rz1 * zeta3 + 2.0# * rz1 * teta * zeta2 + 2.0# * beta * fi * xs0 * zeta - beta * psi3 * xs1 _
         - 2.0# * beta * psi * xs0 * zeta - 2.0# * beta * xs0 * teta * zeta - beta * psi2 * xs0 + 4.0# * beta * xs1 * zeta3 _
         - 2.0# * beta * xs0 * zeta2 - beta * fi * xs1 + 2.0# * beta * fi * psi * xs0 * teta * zeta + beta * psi * xs1 _
         + 2.0# * beta * fi * psi * xs1 * zeta + 2.0# * beta * fi * xs1 * teta * zeta - 2.0# * beta * xs1 * zeta _
         + beta * xs0 - 2.0# * beta * psi * xs1 * teta * zeta)
        tn4 = (-4.0# * beta * fi * xs1 * zeta - 4.0# * beta * xs0 * zeta3 - 4.0# * beta * psi * xs0 * zeta2 _
         - 2.0# * beta * psi2 * xs0 * teta - 2.0# * beta * fi * psi2 * xs0 + 2.0# * beta * fi2 * xs0 * zeta _
         + 4.0# * beta * fi * xs1 * zeta3 - 2.0# * beta * fi * xs1 * teta - 4.0# * beta * xs0 * teta * zeta2 _
         + 2.0# * beta * fi2 * psi * xs1 * zeta + 4.0# * beta * psi * xs1 * teta * zeta2 + 2.0# * beta * fi * psi2 * xs1 * teta _
         + 2.0# * beta * psi * xs1 * zeta - 4.0# * beta * fi * psi * xs0 * zeta + 2.0# * beta * psi2 * xs1 _
         + 2.0# * beta * fi * xs0 - 2.0# * psi * rz0 * teta * zeta + 2.0# * fi * rz1 * zeta - 2.0# * psi * rz1 * zeta _
         + 4.0# * beta * xs1 * zeta2 - 4.0# * rz0 * zeta3 + 2.0# * rz0 * zeta - 2.0# * beta * xs1 + 2.0# * beta * xs0 * teta _
         + 2.0# * rz1 * teta * zeta - 2.0# * fi * psi * rz0 * zeta + 2.0# * beta * xs0 * zeta - psi * rz0 - fi2 * rz1 _
         - 2.0# * rz1 * zeta2 + rz1 + fi2 * psi * rz0 + 2.0# * fi * rz0 * teta * zeta + fi3 * psi * rz1 _
         + 2.0# * fi2 * rz1 * zeta2 - 4.0# * rz1 * teta * zeta3 - fi * psi * rz1 - fi3 * rz0 + fi * rz0 _
         - 2.0# * fi * psi * rz1 * teta * zeta) * beta
        tn5 = -(-beta * fi * psi3 * xs1 + beta * fi * psi * xs1 - 2.0# * beta * psi2 * xs1 * zeta2 _
         - 2.0# * fi * psi * rz0 * zeta - 4.0# * beta * xs1 * teta * zeta3 + 2.0# * beta * xs0 * zeta _
         - beta * fi * psi2 * xs0 - 2.0# * psi * rz1 * zeta + fi * rz1 * zeta + rz0 * zeta - 2.0# * rz0 * zeta3 + rz1 _
         - rz0 * teta + fi * psi2 * rz1 * zeta - fi2 * psi * rz1 * teta - 2.0# * fi * rz1 * teta * zeta2 _
         + psi2 * rz0 * zeta + 2.0# * rz0 * teta * zeta2 - fi2 * rz1 - psi * rz0 - 2.0# * rz1 * zeta2 _
         - 2.0# * beta * fi * xs1 * zeta + 2.0# * beta * psi * xs1 * zeta + 2.0# * fi * rz0 * zeta2 _
         + 2.0# * beta * xs1 * teta * zeta + fi2 * psi * rz0 + fi2 * rz0 * teta + 2.0# * psi * rz1 * zeta3 _
         + psi * rz1 * teta - beta * xs1 + 2.0# * beta * psi * xs0 * teta * zeta + 2.0# * beta * xs1 * zeta2 _
         + beta * psi2 * xs1 - 4.0# * beta * xs0 * zeta3 + beta * psi3 * xs0 - beta * psi * xs0 + beta * fi * xs0 _
         - 2.0# * beta * fi * psi * xs0 * zeta - 2.0# * beta * fi * xs0 * teta * zeta _
         - 2.0# * beta * fi * psi * xs1 * teta * zeta)
        ' Applied last, matching how the stiffness overload scales its rows by -rig.
        tn1 = tn1 * -cpla : tn2 = tn2 * -cpla : tn4 = tn4 * -cpla : tn5 = tn5 * -cpla
    End Sub

    Friend Sub TerminiNotiCarLonTraveWinkler(ByVal p0 As Double, ByVal p1 As Double, ByVal lun As Double, ByVal asez As Double, ByVal model As Double, ByVal mkx As Double, _
                                             ByRef tn0 As Double, ByRef tn3 As Double)

        ' Calcola i termini noti di carichi lungo l'asse dell'asta dovuti ad un carico
        ' trapezoidale agente su asta piana elastica doppiamente incastrata.
        ' Considera l'azione di uno strato elastico alla Winkler allo spiccato dell'asta.

        Dim del As Double = Sdc.WinklerDelta(model, asez, mkx)
        Dim kap As Double = Sdc.WinklerFnKappa(del, lun)
        Dim kap2 As Double = Sdc.WinklerFnKappa(del, 2 * lun)

        ' den and cf are shared by both end terms. kap2 is the kappa factor over twice the length.
        Dim den As Double = mkx * (kap2 - 1) * lun
        Dim cf As Double = Math.Sqrt(asez * model) / den
        Dim rad As Double = Math.Sqrt(mkx)
        ' b is a with p0 and p1 swapped, so a uniform load (p0 = p1) gives tn0 = tn3.
        Dim a As Double = -rad * lun * p0 + 2 * rad * kap * lun * p1 - rad * kap2 * lun * p0 - kap2 * Math.Sqrt(asez * model) * p1 + Math.Sqrt(asez * model) * p1 + kap2 * Math.Sqrt(asez * model) * p0 - Math.Sqrt(asez * model) * p0
        Dim b As Double = -rad * lun * p1 + 2 * rad * kap * lun * p0 - rad * kap2 * lun * p1 + kap2 * Math.Sqrt(asez * model) * p1 - Math.Sqrt(asez * model) * p1 - kap2 * Math.Sqrt(asez * model) * p0 + Math.Sqrt(asez * model) * p0

        'Calcolo coefficienti tensori nodali(indice 0 inizio 3 fine), dovuti ai carichi p0 e p1 (distribuzione trapezoidale)
        tn0 = -cf * a : tn3 = -cf * b
    End Sub

    ''' <summary>
    ''' Builds the 6x6 rotation for a bar at angle alfa in radians, with 2x2 blocks on slots 0-1 and
    ''' 3-4 and ones on the rotation slots 2 and 5. dalag False gives the blocks [c s; -s c], and
    ''' True gives their transpose, so the two matrices are inverses of each other. Example: alfa =
    ''' π/2 with dalag False makes slot 0 take the value of slot 1.
    ''' </summary>
    Friend Function MatriceTrasformazioneAsta(ByVal alfa As Double, ByVal dalag As Boolean) As MatMatrice
        Dim c As Double, s As Double
        Dim m As New MatMatrice(6, 6)
        c = Math.Cos(alfa) : s = Math.Sin(alfa)
        ' Clears every entry, so only the entries set below are nonzero.
        m.MatZero()
        If Not dalag Then
            m(0, 0) = c : m(0, 1) = s
            m(1, 0) = -s : m(1, 1) = c
            m(2, 2) = 1.0#
            m(3, 3) = c : m(3, 4) = s
            m(4, 3) = -s : m(4, 4) = c
            m(5, 5) = 1.0#
        Else
            m(0, 0) = c : m(0, 1) = -s
            m(1, 0) = s : m(1, 1) = c
            m(2, 2) = 1.0#
            m(3, 3) = c : m(3, 4) = -s
            m(4, 3) = s : m(4, 4) = c
            m(5, 5) = 1.0#
        End If
        MatriceTrasformazioneAsta = m
    End Function

#End Region

#End Region

End Module
