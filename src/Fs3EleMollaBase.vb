' Models a spring attached to a single node, with six independent stiffnesses (three
' translational, three rotational) and six offset displacements subtracted from the node's
' movement. During analysis the element supplies a diagonal 6x6 stiffness matrix and a nodal force
' vector k·d built from the offsets. After the solution the reaction functions read the node's
' displacements back to give -k·(u - d) per direction. Controlla validates the stiffnesses, Clone
' and Equals cover all twelve values, and the XML writer and reader keep a fixed attribute order
' (versione, then tipo) that the reader enforces.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Xml
Imports MideVan.XmlConv

''' <summary>
''' The six stiffness fields and the six offset fields map in order to degrees of freedom 0 to 5
''' (tx, ty, tz, rx, ry, rz), the same indices used by CalcolaRigidezza and CalcolaForzeNodali.
''' </summary>
<Serializable()> _
Public Class Fs3EleMollaBase
    Inherits Fs3Elemento

    ' Rigidezze
    Protected m_ktx As Double
    Protected m_kty As Double
    Protected m_ktz As Double
    Protected m_krx As Double
    Protected m_kry As Double
    Protected m_krz As Double

    ' Spostamenti a vuoto
    Protected m_dtx As Double
    ''' <summary>
    ''' The offsets start at zero in every constructor except the copy constructor, and in the code
    ''' shown they change only by copying or by reading from XML; any nonzero value makes Caricato
    ''' True.
    ''' </summary>
    Protected m_dty As Double
    Protected m_dtz As Double
    Protected m_drx As Double
    Protected m_dry As Double
    Protected m_drz As Double

    ' Costruttore
    Friend Sub New()
        ' All constructors funnel into the eight-argument one; with all stiffnesses zero,
        ' Controlla reports an error until real values are loaded, for example through
        ' ConvertiDaXml.
        Me.New(0, 0, 0, 0, 0, 0)
    End Sub
    Friend Sub New(ktx As Double, kty As Double, ktz As Double, krx As Double, kry As Double, krz As Double)
        Me.New(ktx, kty, ktz, krx, kry, krz, String.Empty)
    End Sub
    Friend Sub New(ktx As Double, kty As Double, ktz As Double, krx As Double, kry As Double, krz As Double, n As String)
        Me.New(ktx, kty, ktz, krx, kry, krz, n, Nothing)
    End Sub
    Friend Sub New(ktx As Double, kty As Double, ktz As Double, krx As Double, kry As Double, krz As Double, n As String, nod As Fs3Nodo)

        ' The base is created with one node slot, so Me(0) is the only node; the reaction
        ' functions return 0 whenever NumeroNodi is not exactly 1.
        MyBase.New(1, n)
        Me.m_ktx = ktx
        Me.m_kty = kty
        Me.m_ktz = ktz
        Me.m_krx = krx
        Me.m_kry = kry
        Me.m_krz = krz

        ' Offsets are zeroed explicitly so a newly built spring reports Caricato as False and
        ' contributes zero nodal forces.
        Me.m_dtx = 0
        Me.m_dty = 0
        Me.m_dtz = 0
        Me.m_drx = 0
        Me.m_dry = 0
        Me.m_drz = 0

        ' nod may be Nothing; the slot can be filled later, and until then every reaction returns
        ' 0.
        Me(0) = nod

    End Sub

    'Copy constructor 
    Friend Sub New(m As Fs3EleMollaBase)
        ' Clone depends on this constructor copying all twelve values, while the base constructor
        ' copies its own state, node included.
        MyBase.New(m)
        Me.m_ktx = m.m_ktx
        Me.m_kty = m.m_kty
        Me.m_ktz = m.m_ktz
        Me.m_krx = m.m_krx
        Me.m_kry = m.m_kry
        Me.m_krz = m.m_krz

        Me.m_dtx = m.m_dtx
        Me.m_dty = m.m_dty
        Me.m_dtz = m.m_dtz
        Me.m_drx = m.m_drx
        Me.m_dry = m.m_dry
        Me.m_drz = m.m_drz
    End Sub


    ' Funzione che indicano se l'elemento vincola uno spostamento
    Public Overridable ReadOnly Property VincolaTx As Boolean
        Get
            ' A direction counts as restrained only for a strictly positive stiffness; zero,
            ' negative and NaN values all give False, since any comparison with NaN is false.
            Return Me.m_ktx > 0
        End Get
    End Property
    Public Overridable ReadOnly Property VincolaTy As Boolean
        Get
            Return Me.m_kty > 0
        End Get
    End Property
    Public Overridable ReadOnly Property VincolaTz As Boolean
        Get
            Return Me.m_ktz > 0
        End Get
    End Property
    Public Overridable ReadOnly Property VincolaRx As Boolean
        Get
            Return Me.m_krx > 0
        End Get
    End Property
    Public Overridable ReadOnly Property VincolaRy As Boolean
        Get
            Return Me.m_kry > 0
        End Get
    End Property
    Public Overridable ReadOnly Property VincolaRz As Boolean
        Get
            Return Me.m_krz > 0
        End Get
    End Property

    ' Funzioni che calcolano i valori delle reazioni vincolari

    Public Overridable Function ReazioneFx() As Double
        ' Reactions are read after the node holds its solved displacements. Example: ktx = 1000,
        ' SpostamentoX = 0.002 and m_dtx = 0.0005 give a spring force of 1000 × 0.0015 = 1.5 and a
        ' returned reaction of -1.5.
        If Me.NumeroNodi <> 1 Then Return 0
        If Me(0) Is Nothing Then Return 0
        Dim dt, fx As Double
        dt = Me(0).SpostamentoX
        fx = Me.m_ktx * (dt - Me.m_dtx)
        Return -fx
    End Function
    Public Overridable Function ReazioneFy() As Double
        If Me.NumeroNodi <> 1 Then Return 0
        If Me(0) Is Nothing Then Return 0
        Dim dt, fy As Double
        dt = Me(0).SpostamentoY
        fy = Me.m_kty * (dt - Me.m_dty)
        Return -fy
    End Function
    Public Overridable Function ReazioneFz() As Double
        If Me.NumeroNodi <> 1 Then Return 0
        If Me(0) Is Nothing Then Return 0
        Dim dt, fz As Double
        dt = Me(0).SpostamentoZ
        fz = Me.m_ktz * (dt - Me.m_dtz)
        Return -fz
    End Function
    Public Overridable Function ReazioneCx() As Double
        If Me.NumeroNodi <> 1 Then Return 0
        If Me(0) Is Nothing Then Return 0
        Dim dr, cx As Double
        dr = Me(0).RotazioneX
        cx = Me.m_krx * (dr - Me.m_drx)
        Return -cx
    End Function
    Public Overridable Function ReazioneCy() As Double
        If Me.NumeroNodi <> 1 Then Return 0
        If Me(0) Is Nothing Then Return 0
        Dim dr, cy As Double
        dr = Me(0).RotazioneY
        cy = Me.m_kry * (dr - Me.m_dry)
        Return -cy

    End Function
    Public Overridable Function ReazioneCz() As Double
        If Me.NumeroNodi <> 1 Then Return 0
        If Me(0) Is Nothing Then Return 0
        ' Same formula as the other reactions, applied to rotation about Z with stiffness m_krz
        ' and offset m_drz.
        Dim dr, cy As Double
        dr = Me(0).RotazioneZ
        cy = Me.m_krz * (dr - Me.m_drz)
        Return -cy
    End Function

    ' --- Funzioni che modificano lo stato dell'oggetto ---

    ' Indica se l'elemento ha uno spostamento a vuoto
    Protected Friend Overrides ReadOnly Property Caricato As Boolean
        Get
            ' Any single nonzero offset makes the element loaded; a NaN offset also gives True,
            ' because NaN = 0 is false and breaks the AndAlso chain.
            If Me.m_dtx = 0 AndAlso _
                Me.m_dty = 0 AndAlso _
                Me.m_dtz = 0 AndAlso _
                Me.m_drx = 0 AndAlso _
                Me.m_dry = 0 AndAlso _
                Me.m_drz = 0 _
            Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ' Calcola la matrice di rigidezza
    Protected Friend Overrides Sub CalcolaRigidezza(m As MatMatrice)
        ' The caller must pass a matrix of at least 6x6. Every entry is written, so earlier
        ' contents do not matter; only the diagonal is nonzero, so the six directions are not
        ' coupled.
        m(0, 0) = Me.m_ktx
        m(0, 1) = 0
        m(0, 2) = 0
        m(0, 3) = 0
        m(0, 4) = 0
        m(0, 5) = 0
        m(1, 0) = 0
        m(1, 1) = Me.m_kty
        m(1, 2) = 0
        m(1, 3) = 0
        m(1, 4) = 0
        m(1, 5) = 0
        m(2, 0) = 0
        m(2, 1) = 0
        m(2, 2) = Me.m_ktz
        m(2, 3) = 0
        m(2, 4) = 0
        m(2, 5) = 0
        m(3, 0) = 0
        m(3, 1) = 0
        m(3, 2) = 0
        m(3, 3) = Me.m_krx
        m(3, 4) = 0
        m(3, 5) = 0
        m(4, 0) = 0
        m(4, 1) = 0
        m(4, 2) = 0
        m(4, 3) = 0
        m(4, 4) = Me.m_kry
        m(4, 5) = 0
        m(5, 0) = 0
        m(5, 1) = 0
        m(5, 2) = 0
        m(5, 3) = 0
        m(5, 4) = 0
        m(5, 5) = Me.m_krz
    End Sub

    ' Calcola le forze nodali a vuoto
    Protected Friend Overrides Sub CalcolaForzeNodali(v As MatVettore)
        ' Each entry is stiffness times offset, for example kty = 200 and dty = 0.01 give v(1) =
        ' 2. This matches the reaction formula -k·(u - d): when the node displacement equals the
        ' offset, the reaction is zero.
        v(0) = Me.m_ktx * Me.m_dtx
        v(1) = Me.m_kty * Me.m_dty
        v(2) = Me.m_ktz * Me.m_dtz
        v(3) = Me.m_krx * Me.m_drx
        v(4) = Me.m_kry * Me.m_dry
        v(5) = Me.m_krz * Me.m_drz
    End Sub

    ' Verifica la correttezza dell'elemento
    Public Overrides Function Controlla(aee As IErrAscoltatoreEsteso) As Integer

        ' Conta gli errori
        Dim ierr_0 As Integer
        ' The count is taken before the base check, so the return value is the number of errors
        ' this call added, including the ones the base class reported.
        ierr_0 = aee.NumeroErrori

        ' Controlla l'elemento base
        Call MyBase.Controlla(aee)

        ' Controlla le rigidezze
        If Me.m_ktx = 0 AndAlso Me.m_kty = 0 AndAlso Me.m_ktz = 0 AndAlso Me.m_krx = 0 AndAlso Me.m_kry = 0 AndAlso Me.m_krz = 0 Then aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Molla"": rigidezze tutte nulle.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
        ' Each stiffness is checked separately. NaN and infinity are reported with the same
        ' "negative" message, while zero is accepted here; the all-zero case is caught only by the
        ' preceding line.
        If Double.IsNaN(Me.m_ktx) OrElse Double.IsInfinity(Me.m_ktx) OrElse Me.m_ktx < 0 Then aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Molla"": rigidezza traslazione X negativa.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
        If Double.IsNaN(Me.m_kty) OrElse Double.IsInfinity(Me.m_kty) OrElse Me.m_kty < 0 Then aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Molla"": rigidezza traslazione Y negativa.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
        If Double.IsNaN(Me.m_ktz) OrElse Double.IsInfinity(Me.m_ktz) OrElse Me.m_ktz < 0 Then aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Molla"": rigidezza traslazione Z negativa.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
        If Double.IsNaN(Me.m_krx) OrElse Double.IsInfinity(Me.m_krx) OrElse Me.m_krx < 0 Then aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Molla"": rigidezza rotazione X negativa.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
        If Double.IsNaN(Me.m_kry) OrElse Double.IsInfinity(Me.m_kry) OrElse Me.m_kry < 0 Then aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Molla"": rigidezza rotazione Y negativa.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
        If Double.IsNaN(Me.m_krz) OrElse Double.IsInfinity(Me.m_krz) OrElse Me.m_krz < 0 Then aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Molla"": rigidezza rotazione Z negativa.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)

        ' Termina
        Return aee.NumeroErrori - ierr_0

    End Function

    ' --- Funzioni di utilità ---

    ' Clona
    Public Overrides Function Clone() As Fs3Elemento
        ' A new Fs3EleMollaBase is always built here, so a subclass that does not override Clone
        ' gets back a base-class copy.
        Return New Fs3EleMollaBase(Me)
    End Function

    ' Equals
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        ' Controlla la superclasse
        If Not MyBase.Equals(obj) Then Return False

        ' Controlla se sono dello stesso tipo
        If obj Is Nothing Then Return False
        ' The type test also accepts subclasses. Doubles are compared with <>, so an element
        ' holding a NaN stiffness or offset never equals anything, not even itself.
        If TypeOf obj IsNot Fs3EleMollaBase Then Return False
        Dim o As Fs3EleMollaBase = DirectCast(obj, Fs3EleMollaBase)

        ' Controlla i dati
        If Me.m_ktx <> o.m_ktx Then Return False
        If Me.m_kty <> o.m_kty Then Return False
        If Me.m_ktz <> o.m_ktz Then Return False
        If Me.m_krx <> o.m_krx Then Return False
        If Me.m_kry <> o.m_kry Then Return False
        If Me.m_krz <> o.m_krz Then Return False

        If Me.m_dtx <> o.m_dtx Then Return False
        If Me.m_dty <> o.m_dty Then Return False
        If Me.m_dtz <> o.m_dtz Then Return False
        If Me.m_drx <> o.m_drx Then Return False
        If Me.m_dry <> o.m_dry Then Return False
        If Me.m_drz <> o.m_drz Then Return False

        ' Terminato 
        Return True
    End Function
    ''' <summary>
    ''' A Nothing left operand equals only a Nothing right operand, so Nothing = Nothing is
    ''' True and &lt;&gt; is False.
    ''' </summary>
    Public Overloads Shared Operator =(a As Fs3EleMollaBase, b As Fs3EleMollaBase) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Overloads Shared Operator <>(a As Fs3EleMollaBase, b As Fs3EleMollaBase) As Boolean
        ' Defined as the negation of = so that the two operators always agree.
        Return Not (a = b)
    End Operator

    ' --- Funzioni di I/O con XML ---

    ' Converte in XML
    Public Overrides Sub ConvertiInXml(wrt As XmlWriter, ns_uri As String)

        ' Scrive l'inizio dell'elemento
        wrt.WriteStartElement("Fs3EleMollaBase", ns_uri)
        ' Versione and tipo are written as the first two attributes because ConvertiDaXml requires
        ' them in that order. XmlConvert gives culture-independent number text, and the element's
        ' own attributes come before the base call because XmlWriter accepts attributes only
        ' before any child content.
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("tipo", ns_uri, Me.GetType().FullName)

        ' Scrive gli attributi
        wrt.WriteAttributeString("ktx", ns_uri, XmlConvert.ToString(Me.m_ktx))
        wrt.WriteAttributeString("kty", ns_uri, XmlConvert.ToString(Me.m_kty))
        wrt.WriteAttributeString("ktz", ns_uri, XmlConvert.ToString(Me.m_ktz))
        wrt.WriteAttributeString("krx", ns_uri, XmlConvert.ToString(Me.m_krx))
        wrt.WriteAttributeString("kry", ns_uri, XmlConvert.ToString(Me.m_kry))
        wrt.WriteAttributeString("krz", ns_uri, XmlConvert.ToString(Me.m_krz))

        wrt.WriteAttributeString("dtx", ns_uri, XmlConvert.ToString(Me.m_dtx))
        wrt.WriteAttributeString("dty", ns_uri, XmlConvert.ToString(Me.m_dty))
        wrt.WriteAttributeString("dtz", ns_uri, XmlConvert.ToString(Me.m_dtz))
        wrt.WriteAttributeString("drx", ns_uri, XmlConvert.ToString(Me.m_drx))
        wrt.WriteAttributeString("dry", ns_uri, XmlConvert.ToString(Me.m_dry))
        wrt.WriteAttributeString("drz", ns_uri, XmlConvert.ToString(Me.m_drz))

        ' Scrive le proprietà della classe base
        Call MyBase.ConvertiInXml(wrt, ns_uri)

        ' Scrive la fine dell'elemento
        wrt.WriteEndElement()

    End Sub

    ' Converte da XML
    Public Overrides Sub ConvertiDaXml(rdr As XmlReader, ns_uri As String)

        ' Controlla che l'elemento attuale sia quello che devo leggere
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "Fs3EleMollaBase" Then Throw New ErrXmlConvNomeElementoException("Fs3EleMollaBase", rdr.LocalName)

        ' Legge gli attributi
        If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("Fs3EleMollaBase", "versione")
        ' The version must be exactly "1.0"; the value of tipo is not checked.
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("Fs3EleMollaBase", rdr.Value)
        If Not rdr.MoveToNextAttribute OrElse rdr.LocalName <> "tipo" Then Throw New ErrXmlConvAttributoMancanteException("Fs3EleMollaBase", "tipo")
        Do While rdr.MoveToNextAttribute
            Select Case rdr.LocalName
                Case "ktx" : Me.m_ktx = XmlConvert.ToDouble(rdr.Value)
                Case "kty" : Me.m_kty = XmlConvert.ToDouble(rdr.Value)
                Case "ktz" : Me.m_ktz = XmlConvert.ToDouble(rdr.Value)
                Case "krx" : Me.m_krx = XmlConvert.ToDouble(rdr.Value)
                Case "kry" : Me.m_kry = XmlConvert.ToDouble(rdr.Value)
                Case "krz" : Me.m_krz = XmlConvert.ToDouble(rdr.Value)
                Case "dtx" : Me.m_dtx = XmlConvert.ToDouble(rdr.Value)
                Case "dty" : Me.m_dty = XmlConvert.ToDouble(rdr.Value)
                Case "dtz" : Me.m_dtz = XmlConvert.ToDouble(rdr.Value)
                Case "drx" : Me.m_drx = XmlConvert.ToDouble(rdr.Value)
                Case "dry" : Me.m_dry = XmlConvert.ToDouble(rdr.Value)
                Case "drz" : Me.m_drz = XmlConvert.ToDouble(rdr.Value)
            End Select
        Loop
        ' Returns to the element node so that Depth and the following Read are measured from the
        ' element itself, not from its last attribute.
        rdr.MoveToElement()

        ' Salta tutto fino alla fine dell'elemento
        Dim depth As Integer
        ' For a self-closing element, Read lands at the same depth or shallower and the method
        ' exits. Otherwise non-element nodes are skipped, leaving the reader on the end tag if no
        ' child element turns up.
        depth = rdr.Depth
        Call rdr.Read()
        If rdr.Depth <= depth Then Exit Sub
        Do
            If rdr.NodeType <> XmlNodeType.Element Then
                Call rdr.Read()
                If rdr.Depth <= depth Then Exit Do
            Else
                ' Only the first child element is passed to the base reader; XmlEsciDaElemento
                ' then receives the saved depth of this element.
                Call MyBase.ConvertiDaXml(rdr, ns_uri)
                Call XmlEsciDaElemento(rdr, depth)
                Exit Do
            End If
        Loop

    End Sub

    ' Nome dell'elemento usato per la conversione da e verso XML
    Public Shared Function NomeElementoXml(ns_prefix As String) As String
        ' An empty or Nothing prefix gives the bare name; "fs" gives "fs:Fs3EleMollaBase".
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "Fs3EleMollaBase"
        Else
            Return ns_prefix + ":" + "Fs3EleMollaBase"
        End If
    End Function

End Class
