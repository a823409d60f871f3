''' <summary>
''' Elemento molla lineare su un nodo.
''' </summary>
<Serializable()> _
Public NotInheritable Class Fs2EleMolla
    Inherits Fs2EleMollaBase

#Region "Inizializzazione"
    ''' <summary>
    ''' Molla con rigidezze nulle, senza nome ne' nodo.
    ''' </summary>
    Public Sub New()
        Me.New(0.0#, 0.0#, 0.0#, String.Empty, Nothing)
    End Sub

    ''' <summary>
    ''' Crea una nuova istanza della classe.
    ''' </summary>
    ''' <param name="ktx">Rigidezza di traslazione x.</param>
    ''' <param name="kty">Rigidezza di traslazione y.</param>
    ''' <param name="krz">Rigidezza di rotazione z.</param>
    ''' <param name="n">Nome dell'elemento.</param>
    ''' <param name="nod">Nodo dell'elemento.</param>
    Public Sub New(ByVal ktx As Double, ByVal kty As Double, ByVal krz As Double, ByVal n As String, ByVal nod As Fs2Nodo)
        MyBase.New(ktx, kty, krz, n, nod)
    End Sub

    ''' <summary>
    ''' Costruttore di copia.
    ''' </summary>
    ''' <param name="m">Elemento d'origine.</param>
    Public Sub New(ByVal m As Fs2EleMolla)
        MyBase.New(m)
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Ritorna o imposta la rigidezza traslazionale X.
    ''' </summary>
    Public Property RigidezzaKtX() As Double
        Get
            Return m_ktx
        End Get
        Set(ByVal value As Double)
            m_ktx = value
        End Set
    End Property
    ''' <summary>
    ''' Ritorna o imposta la rigidezza traslazionale Y.
    ''' </summary>
    Public Property RigidezzaKtY() As Double
        Get
            Return m_kty
        End Get
        Set(ByVal value As Double)
            m_kty = value
        End Set
    End Property
    ''' <summary>
    ''' Ritorna o imposta la rigidezza rotazionale Z.
    ''' </summary>
    Public Property RigidezzaKrZ() As Double
        Get
            Return m_krz
        End Get
        Set(ByVal value As Double)
            m_krz = value
        End Set
    End Property

    ''' <summary>
    ''' Ritorna o imposta lo spostamento impresso traslazionale X.
    ''' </summary>
    Public Property SpostImpDtX() As Double
        Get
            Return m_dtx
        End Get
        Set(ByVal value As Double)
            m_dtx = value
        End Set
    End Property
    ''' <summary>
    ''' Ritorna o imposta lo spostamento impresso traslazionale Y.
    ''' </summary>
    Public Property SpostImpDtY() As Double
        Get
            Return m_dty
        End Get
        Set(ByVal value As Double)
            m_dty = value
        End Set
    End Property
    ''' <summary>
    ''' Ritorna o imposta la rotazione impressa attorno a Z.
    ''' </summary>
    Public Property SpostImpDrZ() As Double
        Get
            Return m_drz
        End Get
        Set(ByVal value As Double)
            m_drz = value
        End Set
    End Property
#End Region

#Region "Utilita'"
    Public Overrides Function Clone() As Fs2Elemento
        Return New Fs2EleMolla(Me)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not MyBase.Equals(obj) Then Return False
        Return TypeOf obj Is Fs2EleMolla
    End Function
    Public Overloads Shared Operator =(ByVal a As Fs2EleMolla, ByVal b As Fs2EleMolla) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Overloads Shared Operator <>(ByVal a As Fs2EleMolla, ByVal b As Fs2EleMolla) As Boolean
        Return Not (a = b)
    End Operator

    Public Overrides Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String)
        wrt.WriteStartElement("Fs2EleMolla", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("tipo", ns_uri, Me.GetType().FullName)
        MyBase.ConvertiInXml(wrt, ns_uri)
        wrt.WriteEndElement()
    End Sub

    Public Overrides Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String)
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "Fs2EleMolla" Then Throw New ErrXmlConvNomeElementoException("Fs2EleMolla", rdr.LocalName)
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("Fs2EleMolla", "versione")
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("Fs2EleMolla", rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "tipo" Then Throw New ErrXmlConvAttributoMancanteException("Fs2EleMolla", "tipo")
        rdr.MoveToElement()

        Dim d As Integer = rdr.Depth
        If rdr.IsEmptyElement Then
            rdr.Read()
            Exit Sub
        End If
        rdr.Read()
        Do While rdr.Depth > d
            If rdr.NodeType = XmlNodeType.Element Then
                MyBase.ConvertiDaXml(rdr, ns_uri)
                Exit Do
            End If
            rdr.Read()
        Loop
        XmlConv.XmlEsciDaElemento(rdr, d)
    End Sub

    Public Shared Shadows Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "Fs2EleMolla"
        Else
            Return ns_prefix & ":Fs2EleMolla"
        End If
    End Function
#End Region

End Class
