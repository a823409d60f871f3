' Provides helpers and data types for a three-dimensional frame model. RisultanteCarichiTrapezi
' sums the end values of trapezoid loads, TerminiRigidezzaTraveTor gives the stiffness term
' modg·jx/lun, and MatriceTrasformazioneAsta builds the 12x12 matrix that changes between global
' and local axes. DatiGdl holds the data of one degree of freedom, and IndiciNodiElemento stores
' an element's nodes as positions in a node list. Both classes compare by value and round-trip
' through XML. Each writes a "versione" attribute of "1.0" first, and each reader rejects input
' unless that attribute comes first with that exact value.
Imports System.Xml

Public Module Fs3
    ''' <summary>
    ''' Resets both outputs and then adds every load's ValoreIniziale into q0 and ValoreFinale into
    ''' q1. An empty list therefore yields 0 and 0. For example, loads (2, 4) and (1, 3) give q0 = 3
    ''' and q1 = 7.
    ''' </summary>
    Friend Sub RisultanteCarichiTrapezi(ByVal qt As System.Collections.Generic.IList(Of Fs3CarAstaTrapezio), _
                                        ByRef q0 As Double, ByRef q1 As Double)
        q0 = 0
        q1 = 0
        For i As Integer = 0 To qt.Count - 1
            q0 += qt(i).ValoreIniziale
            q1 += qt(i).ValoreFinale
        Next i
    End Sub
    ''' <summary>
    ''' The result is the plain ratio modg·jx/lun, for example 80000·2/4 = 40000. Because this is
    ''' floating-point division, a zero lun gives infinity, or NaN when the numerator is also zero,
    ''' rather than an exception.
    ''' </summary>
    Friend Sub TerminiRigidezzaTraveTor(ByVal lun As Double, _
                                        ByVal jx As Double, _
                                        ByVal modg As Double, _
                                        ByRef k_gj_l As Double)
        k_gj_l = modg * jx / lun
    End Sub

    ''' <summary>
    ''' Fills four identical 3x3 blocks on the diagonal, at rows and columns 0-2, 3-5, 6-8 and 9-11.
    ''' When dalag is False, the three axis vectors form the rows of each block, which is the
    ''' global-to-local direction. When dalag is True, the vectors form the columns, giving the
    ''' transpose. That transpose is the inverse only when the three vectors are mutually orthogonal
    ''' unit vectors.
    ''' </summary>
    Friend Function MatriceTrasformazioneAsta(ByVal vix As G3dVettore, ByVal vjy As G3dVettore, _
                                              ByVal vkz As G3dVettore, ByVal dalag As Boolean) As MatMatrice
        Dim T As New MatMatrice(12, 12)
        ' The off-diagonal blocks are never assigned, so they rely on this zeroing.
        T.MatZero()

        If Not dalag Then
            ' matrice T di passaggio dalla terna globale alla terna locale
            T(0, 0) = vix.u : T(0, 1) = vix.v : T(0, 2) = vix.w
            T(1, 0) = vjy.u : T(1, 1) = vjy.v : T(1, 2) = vjy.w
            T(2, 0) = vkz.u : T(2, 1) = vkz.v : T(2, 2) = vkz.w

            T(3, 3) = vix.u : T(3, 4) = vix.v : T(3, 5) = vix.w
            T(4, 3) = vjy.u : T(4, 4) = vjy.v : T(4, 5) = vjy.w
            T(5, 3) = vkz.u : T(5, 4) = vkz.v : T(5, 5) = vkz.w

            T(6, 6) = vix.u : T(6, 7) = vix.v : T(6, 8) = vix.w
            T(7, 6) = vjy.u : T(7, 7) = vjy.v : T(7, 8) = vjy.w
            T(8, 6) = vkz.u : T(8, 7) = vkz.v : T(8, 8) = vkz.w

            T(9, 9) = vix.u : T(9, 10) = vix.v : T(9, 11) = vix.w
            T(10, 9) = vjy.u : T(10, 10) = vjy.v : T(10, 11) = vjy.w
            T(11, 9) = vkz.u : T(11, 10) = vkz.v : T(11, 11) = vkz.w
        Else
            ' matrice T di passaggio dalla terna locale alla terna globale
            T(0, 0) = vix.u : T(0, 1) = vjy.u : T(0, 2) = vkz.u
            T(1, 0) = vix.v : T(1, 1) = vjy.v : T(1, 2) = vkz.v
            T(2, 0) = vix.w : T(2, 1) = vjy.w : T(2, 2) = vkz.w

            T(3, 3) = vix.u : T(3, 4) = vjy.u : T(3, 5) = vkz.u
            T(4, 3) = vix.v : T(4, 4) = vjy.v : T(4, 5) = vkz.v
            T(5, 3) = vix.w : T(5, 4) = vjy.w : T(5, 5) = vkz.w

            T(6, 6) = vix.u : T(6, 7) = vjy.u : T(6, 8) = vkz.u
            T(7, 6) = vix.v : T(7, 7) = vjy.v : T(7, 8) = vkz.v
            T(8, 6) = vix.w : T(8, 7) = vjy.w : T(8, 8) = vkz.w

            T(9, 9) = vix.u : T(9, 10) = vjy.u : T(9, 11) = vkz.u
            T(10, 9) = vix.v : T(10, 10) = vjy.v : T(10, 11) = vkz.v
            T(11, 9) = vix.w : T(11, 10) = vjy.w : T(11, 11) = vkz.w
        End If

        Return T
    End Function

    ''' <summary>
    ''' DatiGdl writes these values to XML as integers. Renumbering them would change the meaning of
    ''' data already saved.
    ''' </summary>
    <Serializable()> _
    Public Enum TipoGdl
        Nessuno = 0
        TraslazioneX = 1
        TraslazioneY = 2
        TraslazioneZ = 3
        RotazioneX = 4
        RotazioneY = 5
        RotazioneZ = 6
    End Enum

    <Serializable()> _
    Friend Class DatiGdl
        Implements ICloneable, IXmlConvertibile

        ''' <summary>
        ''' The five fields map one-to-one onto the XML attributes t, v, c, rs and rr.
        ''' </summary>
        Private m_t As TipoGdl
        Private m_v As Boolean
        Private m_c As Double
        Private m_rs As Double
        Private m_rr As Double

        ''' <summary>
        ''' Starts with Vincolato False and all three doubles at zero.
        ''' </summary>
        Friend Sub New(ByVal t As TipoGdl)
            MyClass.New(t, False, 0, 0, 0)
        End Sub
        Friend Sub New(ByVal t As TipoGdl, ByVal v As Boolean, ByVal c As Double, ByVal rs As Double, ByVal rr As Double)
            m_t = t
            m_v = v
            m_c = c
            m_rs = rs
            m_rr = rr
        End Sub
        ''' <summary>
        ''' Reads the source's private fields directly, and Clone relies on this constructor. A
        ''' Nothing argument throws.
        ''' </summary>
        Friend Sub New(ByVal d As DatiGdl)
            MyClass.New(d.m_t, d.m_v, d.m_c, d.m_rs, d.m_rr)
        End Sub

        Friend Property Tipo() As TipoGdl
            Get
                Return m_t
            End Get
            Set(ByVal value As TipoGdl)
                m_t = value
            End Set
        End Property
        Friend Property Vincolato() As Boolean
            Get
                Return m_v
            End Get
            Set(ByVal value As Boolean)
                m_v = value
            End Set
        End Property
        Friend Property Cedimento() As Double
            Get
                Return m_c
            End Get
            Set(ByVal value As Double)
                m_c = value
            End Set
        End Property
        Friend Property Spostamento() As Double
            Get
                Return m_rs
            End Get
            Set(ByVal value As Double)
                m_rs = value
            End Set
        End Property
        Friend Property Reazione() As Double
            Get
                Return m_rr
            End Get
            Set(ByVal value As Double)
                m_rr = value
            End Set
        End Property

        ''' <summary>
        ''' Explicit ICloneable implementation that forwards to the typed Clone.
        ''' </summary>
        Private Function IClnblClone() As Object Implements ICloneable.Clone
            Return Me.Clone
        End Function
        Public Function Clone() As DatiGdl
            Return New DatiGdl(Me)
        End Function
        '-------------------------------------------------
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' Compares all five fields exactly, so two values that differ only by rounding, such
            ' as 0.1 + 0.2 and 0.3, are unequal. A field holding NaN makes an instance unequal
            ' even to itself.
            If obj Is Nothing OrElse _
                Not (TypeOf (obj) Is DatiGdl) Then Return False

            Dim tmp As DatiGdl = DirectCast(obj, DatiGdl)
            If m_t <> tmp.m_t OrElse _
                m_v <> tmp.m_v OrElse _
                m_c <> tmp.m_c OrElse _
                m_rs <> tmp.m_rs OrElse _
                m_rr <> tmp.m_rr Then Return False

            Return True
        End Function
        Public Shared Operator =(ByVal a As DatiGdl, ByVal b As DatiGdl) As Boolean
            ' A Nothing left operand equals only a Nothing right operand.
            If a Is Nothing Then
                Return b Is Nothing
            Else
                ' A non-Nothing a with a Nothing b returns False through the Nothing check in
                ' Equals.
                Return a.Equals(b)
            End If
        End Operator
        Public Shared Operator <>(ByVal a As DatiGdl, ByVal b As DatiGdl) As Boolean
            Return Not (a = b)
        End Operator
        '-------------------------------------------------
#If 1 Then
        ''' <summary>
        ''' Attribute order matters: ConvertiDaXml demands that "versione" be the first attribute.
        ''' XmlConvert formats numbers and booleans independently of the current culture.
        ''' </summary>
        Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
            wrt.WriteStartElement("Fs3_DatiGdl", ns_uri)

            wrt.WriteAttributeString("versione", ns_uri, "1.0")

            ' attributi obbligatori
            wrt.WriteAttributeString("t", ns_uri, System.Xml.XmlConvert.ToString(CInt(m_t)))
            wrt.WriteAttributeString("v", ns_uri, System.Xml.XmlConvert.ToString(m_v))
            wrt.WriteAttributeString("c", ns_uri, System.Xml.XmlConvert.ToString(m_c))
            wrt.WriteAttributeString("rs", ns_uri, System.Xml.XmlConvert.ToString(m_rs))
            wrt.WriteAttributeString("rr", ns_uri, System.Xml.XmlConvert.ToString(m_rr))

            wrt.WriteEndElement()
        End Sub
        ''' <summary>
        ''' The reader must already sit on an Fs3_DatiGdl element. After "versione", attributes may
        ''' come in any order. Unknown names are ignored, and a missing attribute leaves its field
        ''' at its current value. Malformed text makes XmlConvert throw.
        ''' </summary>
        Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml

            If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "Fs3_DatiGdl" Then
                Throw New ErrXmlConvNomeElementoException("Fs3_DatiGdl", rdr.LocalName)
            End If

            ' attributo "versione" [obbligatorio]
            If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then
                Throw New ErrXmlConvAttributoMancanteException("Fs3_DatiGdl", "versione")
            ElseIf rdr.Value <> "1.0" Then
                Throw New ErrXmlConvVersioneException("Fs3_DatiGdl", rdr.Value)
            End If

            ' attributi obbligatori
            Do While rdr.MoveToNextAttribute()
                Select Case rdr.LocalName

                    Case "t" : m_t = CType(XmlConvert.ToInt32(rdr.Value), TipoGdl)
                    Case "v" : m_v = XmlConvert.ToBoolean(rdr.Value)
                    Case "c" : m_c = XmlConvert.ToDouble(rdr.Value)
                    Case "rs" : m_rs = XmlConvert.ToDouble(rdr.Value)
                    Case "rr" : m_rr = XmlConvert.ToDouble(rdr.Value)

                End Select
            Loop

            ' Moves past the whole Fs3_DatiGdl element so that the caller continues after it.
            rdr.Skip()
        End Sub
        ''' <summary>
        ''' Builds the qualified element name. A Nothing or empty prefix gives the bare name, and
        ''' the prefix "fs" gives "fs:Fs3_DatiGdl".
        ''' </summary>
        Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
            If String.IsNullOrEmpty(ns_prefix) Then
                Return "Fs3_DatiGdl"
            Else
                Return ns_prefix & ":" & "Fs3_DatiGdl"
            End If
        End Function
#End If
    End Class

    <Serializable()> _
    Friend NotInheritable Class IndiciNodiElemento
        Implements ICloneable, IXmlConvertibile

        ''' <summary>
        ''' One entry per element node, holding that node's position in the list passed to
        ''' LeggiNodi. The value is -1 when the node slot is Nothing or the node is not found in the
        ''' list.
        ''' </summary>
        Private m_in() As Integer

        Public Sub New()
            ' ReDim with upper bound -1 creates a zero-length array, so NumeroIndici is 0 and not
            ' Nothing.
            ReDim m_in(-1)
        End Sub
        Friend Sub New(ByVal ele As Fs3Elemento, ByVal nodi As System.Collections.Generic.IList(Of Fs3Nodo))
            ReDim m_in(-1)
            LeggiNodi(ele, nodi)
        End Sub
        ''' <summary>
        ''' Copies the source's values into a new array, so the clone and the source never share
        ''' storage.
        ''' </summary>
        Friend Sub New(ByVal i As IndiciNodiElemento)
            ReDim m_in(-1)
            ReDim m_in(i.m_in.Length - 1)
            Array.Copy(i.m_in, m_in, i.m_in.Length)
        End Sub

        Friend ReadOnly Property NumeroIndici() As Integer
            Get
                Return m_in.Length
            End Get
        End Property
        ''' <summary>
        ''' An index outside 0 to NumeroIndici - 1 throws IndexOutOfRangeException.
        ''' </summary>
        Default Friend ReadOnly Property Indice(ByVal i As Integer) As Integer
            Get
                Return m_in(i)
            End Get
        End Property

        ''' <summary>
        ''' Reallocates only when the node count has changed; otherwise it overwrites entries in
        ''' place. For example, an element whose first node sits at position 5 and whose second slot
        ''' is Nothing gives {5, -1`}`. Each lookup is a linear IndexOf search over nodi.
        ''' </summary>
        Friend Sub LeggiNodi(ByVal ele As Fs3Elemento, ByVal nodi As System.Collections.Generic.IList(Of Fs3Nodo))
            If m_in.Length <> ele.NumeroNodi Then ReDim m_in(ele.NumeroNodi - 1)
            For i As Integer = 0 To m_in.Length - 1
                If ele(i) Is Nothing Then
                    m_in(i) = -1
                Else
                    m_in(i) = nodi.IndexOf(ele(i))
                End If
            Next i
        End Sub

        Private Function IClnblClone() As Object Implements ICloneable.Clone
            Return Me.Clone
        End Function
        Public Function Clone() As IndiciNodiElemento
            Return New IndiciNodiElemento(Me)
        End Function
        '-------------------------------------------------
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            ' Compares position by position, so order matters: {1, 2`}` and {2, 1`}` are unequal.
            If obj Is Nothing OrElse _
                Not (TypeOf (obj) Is IndiciNodiElemento) Then Return False

            Dim tmp As IndiciNodiElemento = DirectCast(obj, IndiciNodiElemento)

            If m_in.Length <> tmp.m_in.Length Then Return False
            For i As Integer = 0 To m_in.Length - 1
                If m_in(i) <> tmp.m_in(i) Then Return False
            Next i

            Return True
        End Function
        Public Shared Operator =(ByVal a As IndiciNodiElemento, ByVal b As IndiciNodiElemento) As Boolean
            ' A Nothing left operand equals only a Nothing right operand.
            If a Is Nothing Then
                Return b Is Nothing
            Else
                Return a.Equals(b)
            End If
        End Operator
        Public Shared Operator <>(ByVal a As IndiciNodiElemento, ByVal b As IndiciNodiElemento) As Boolean
            Return Not (a = b)
        End Operator
        '-------------------------------------------------
#If 1 Then
        ''' <summary>
        ''' The integer array is written by XmlConv.XmlArrayIntegerSalva and read back in
        ''' ConvertiDaXml through XmlConv.XmlArrayIntegerLeggi.
        ''' </summary>
        Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
            wrt.WriteStartElement("Fs3_IndiciNodiElemento", ns_uri)

            wrt.WriteAttributeString("versione", ns_uri, "1.0")

            ' array degli indici dei nodi
            XmlConv.XmlArrayIntegerSalva(wrt, ns_uri, m_in)

            wrt.WriteEndElement()
        End Sub
        Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
            If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "Fs3_IndiciNodiElemento" Then
                Throw New ErrXmlConvNomeElementoException("Fs3_IndiciNodiElemento", rdr.LocalName)
            End If

            Dim dp As Integer

            ' attributo "versione" [obbligatorio]
            If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then
                Throw New ErrXmlConvAttributoMancanteException("Fs3_IndiciNodiElemento", "versione")
            ElseIf rdr.Value <> "1.0" Then
                Throw New ErrXmlConvVersioneException("Fs3_IndiciNodiElemento", rdr.Value)
            End If
            ' Returns from the "versione" attribute to the element, so that Depth and Read refer
            ' to the element itself.
            rdr.MoveToElement()

            ' legge gli elementi figli dell'elemento <Fs3_IndiciNodiElemento>
            dp = rdr.Depth
            rdr.Read()
            ' If the depth does not increase after Read, the element has no children and m_in
            ' keeps its previous contents.
            If rdr.Depth <= dp Then Exit Sub
            ' Passes over non-element nodes such as whitespace. Only the first child element is
            ' read as the index array, and the loop then stops.
            Do
                If rdr.NodeType = Xml.XmlNodeType.Element Then
                    ' legge l'array degli indici dei nodi
                    m_in = XmlConv.XmlArrayIntegerLeggi(rdr, ns_uri)

                    XmlConv.XmlEsciDaElemento(rdr, dp)
                    Exit Do
                End If
                rdr.Read()
            Loop While rdr.Depth > dp
        End Sub
        Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
            If String.IsNullOrEmpty(ns_prefix) Then
                Return "Fs3_IndiciNodiElemento"
            Else
                Return ns_prefix & ":" & "Fs3_IndiciNodiElemento"
            End If
        End Function
#End If
    End Class

End Module
