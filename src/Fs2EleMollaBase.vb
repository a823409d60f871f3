''' <summary>
''' Elemento molla base su un nodo: rigidezze e spostamenti impressi in x, y e rotazione z.
''' </summary>
<Serializable()> _
Public Class Fs2EleMollaBase
    Inherits Fs2Elemento

#Region "Dati privati"
    ' Rigidezze
    Protected m_ktx As Double
    Protected m_kty As Double
    Protected m_krz As Double

    ' Spostamenti a vuoto (impressi)
    Protected m_dtx As Double
    Protected m_dty As Double
    Protected m_drz As Double
#End Region

#Region "Inizializzazione"
    ''' <summary>
    ''' Crea una molla su un nodo, senza spostamenti impressi.
    ''' </summary>
    ''' <param name="ktx">Rigidezza di traslazione x.</param>
    ''' <param name="kty">Rigidezza di traslazione y.</param>
    ''' <param name="krz">Rigidezza di rotazione z.</param>
    ''' <param name="n">Nome dell'elemento.</param>
    ''' <param name="nod">Nodo dell'elemento (puo' essere Nothing).</param>
    Friend Sub New(ByVal ktx As Double, ByVal kty As Double, ByVal krz As Double, ByVal n As String, ByVal nod As Fs2Nodo)
        MyBase.New(1, n)
        m_ktx = ktx
        m_kty = kty
        m_krz = krz
        m_dtx = 0
        m_dty = 0
        m_drz = 0
        Me(0) = nod
    End Sub

    ''' <summary>
    ''' Costruttore di copia.
    ''' </summary>
    Friend Sub New(ByVal m As Fs2EleMollaBase)
        MyBase.New(m)
        m_ktx = m.m_ktx
        m_kty = m.m_kty
        m_krz = m.m_krz
        m_dtx = m.m_dtx
        m_dty = m.m_dty
        m_drz = m.m_drz
    End Sub
#End Region

#Region "Vincoli e reazioni"
    ''' <summary>
    ''' True se la molla vincola la traslazione x (rigidezza positiva).
    ''' </summary>
    Public Overridable ReadOnly Property VincolaTx() As Boolean
        Get
            Return m_ktx > 0
        End Get
    End Property
    ''' <summary>
    ''' True se la molla vincola la traslazione y (rigidezza positiva).
    ''' </summary>
    Public Overridable ReadOnly Property VincolaTy() As Boolean
        Get
            Return m_kty > 0
        End Get
    End Property
    ''' <summary>
    ''' True se la molla vincola la rotazione z (rigidezza positiva).
    ''' </summary>
    Public Overridable ReadOnly Property VincolaRz() As Boolean
        Get
            Return m_krz > 0
        End Get
    End Property

    ''' <summary>
    ''' Reazione in x della molla sul nodo: -k·(spostamento - spostamento impresso).
    ''' </summary>
    Public Overridable Function ReazioneFx() As Double
        If NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0
        Return -m_ktx * (Me(0).SpostamentoX - m_dtx)
    End Function
    ''' <summary>
    ''' Reazione in y della molla sul nodo.
    ''' </summary>
    Public Overridable Function ReazioneFy() As Double
        If NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0
        Return -m_kty * (Me(0).SpostamentoY - m_dty)
    End Function
    ''' <summary>
    ''' Coppia di reazione attorno a z della molla sul nodo.
    ''' </summary>
    Public Overridable Function ReazioneCz() As Double
        If NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0
        Return -m_krz * (Me(0).RotazioneZ - m_drz)
    End Function
#End Region

#Region "Analisi"
    ''' <summary>
    ''' Caricata se ha uno spostamento impresso non nullo.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property Caricato() As Boolean
        Get
            Return Not (m_dtx = 0 AndAlso m_dty = 0 AndAlso m_drz = 0)
        End Get
    End Property

    ''' <summary>
    ''' Matrice diagonale 3x3 nell'ordine x, y, rz; scrive tutti i 9 termini.
    ''' </summary>
    Protected Friend Overrides Sub CalcolaRigidezza(ByVal m As MatMatrice)
        m(0, 0) = m_ktx : m(0, 1) = 0 : m(0, 2) = 0
        m(1, 0) = 0 : m(1, 1) = m_kty : m(1, 2) = 0
        m(2, 0) = 0 : m(2, 1) = 0 : m(2, 2) = m_krz
    End Sub

    ''' <summary>
    ''' Forze nodali equivalenti agli spostamenti impressi: k·d0.
    ''' </summary>
    Protected Friend Overrides Sub CalcolaForzeNodali(ByVal v As MatVettore)
        v(0) = m_ktx * m_dtx
        v(1) = m_kty * m_dty
        v(2) = m_krz * m_drz
    End Sub
#End Region

#Region "Utilita'"
    Public Overrides Function Controlla(ByVal aee As IErrAscoltatoreEsteso) As Integer
        Dim ne As Integer = aee.NumeroErrori
        MyBase.Controlla(aee)
        If m_ktx = 0 AndAlso m_kty = 0 AndAlso m_krz = 0 Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Molla"": rigidezze tutte nulle.", Id, Nome), Err.LivelloErrore.Errore)
        End If
        If Double.IsNaN(m_ktx) OrElse Double.IsInfinity(m_ktx) OrElse m_ktx < 0 Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Molla"": rigidezza traslazione X negativa.", Id, Nome), Err.LivelloErrore.Errore)
        End If
        If Double.IsNaN(m_kty) OrElse Double.IsInfinity(m_kty) OrElse m_kty < 0 Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Molla"": rigidezza traslazione Y negativa.", Id, Nome), Err.LivelloErrore.Errore)
        End If
        If Double.IsNaN(m_krz) OrElse Double.IsInfinity(m_krz) OrElse m_krz < 0 Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Molla"": rigidezza rotazione Z negativa.", Id, Nome), Err.LivelloErrore.Errore)
        End If
        Return aee.NumeroErrori - ne
    End Function

    Public Overrides Function Clone() As Fs2Elemento
        Return New Fs2EleMollaBase(Me)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not MyBase.Equals(obj) Then Return False
        If Not TypeOf obj Is Fs2EleMollaBase Then Return False
        Dim o As Fs2EleMollaBase = DirectCast(obj, Fs2EleMollaBase)
        If m_ktx <> o.m_ktx OrElse m_kty <> o.m_kty OrElse m_krz <> o.m_krz Then Return False
        If m_dtx <> o.m_dtx OrElse m_dty <> o.m_dty OrElse m_drz <> o.m_drz Then Return False
        Return True
    End Function
    Public Overloads Shared Operator =(ByVal a As Fs2EleMollaBase, ByVal b As Fs2EleMollaBase) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Overloads Shared Operator <>(ByVal a As Fs2EleMollaBase, ByVal b As Fs2EleMollaBase) As Boolean
        Return Not (a = b)
    End Operator

    Public Overrides Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String)
        wrt.WriteStartElement("Fs2EleMollaBase", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("tipo", ns_uri, Me.GetType().FullName)
        wrt.WriteAttributeString("ktx", ns_uri, XmlConvert.ToString(m_ktx))
        wrt.WriteAttributeString("kty", ns_uri, XmlConvert.ToString(m_kty))
        wrt.WriteAttributeString("krz", ns_uri, XmlConvert.ToString(m_krz))
        wrt.WriteAttributeString("dtx", ns_uri, XmlConvert.ToString(m_dtx))
        wrt.WriteAttributeString("dty", ns_uri, XmlConvert.ToString(m_dty))
        wrt.WriteAttributeString("drz", ns_uri, XmlConvert.ToString(m_drz))
        MyBase.ConvertiInXml(wrt, ns_uri)
        wrt.WriteEndElement()
    End Sub

    Public Overrides Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String)
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "Fs2EleMollaBase" Then Throw New ErrXmlConvNomeElementoException("Fs2EleMollaBase", rdr.LocalName)
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaBase", "versione")
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("Fs2EleMollaBase", rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "tipo" Then Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaBase", "tipo")
        Do While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "ktx" : m_ktx = XmlConvert.ToDouble(rdr.Value)
                Case "kty" : m_kty = XmlConvert.ToDouble(rdr.Value)
                Case "krz" : m_krz = XmlConvert.ToDouble(rdr.Value)
                Case "dtx" : m_dtx = XmlConvert.ToDouble(rdr.Value)
                Case "dty" : m_dty = XmlConvert.ToDouble(rdr.Value)
                Case "drz" : m_drz = XmlConvert.ToDouble(rdr.Value)
            End Select
        Loop
        rdr.MoveToElement()

        ' Il primo elemento figlio e' la classe base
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
            Return "Fs2EleMollaBase"
        Else
            Return ns_prefix & ":Fs2EleMollaBase"
        End If
    End Function
#End Region

End Class
