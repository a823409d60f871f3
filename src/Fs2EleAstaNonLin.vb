''' <summary>
''' Elemento asta nel piano con sforzo normale legato alla deformazione assiale da una
''' funzione non lineare (X = deformazione assiale, Y = sforzo normale).
''' </summary>
<Serializable()> _
Public Class Fs2EleAstaNonLin
    Inherits Fs2EleAstaBase

#Region "Dati privati"
    ''' <summary>
    ''' Curva deformazione assiale - sforzo normale. Se Nothing l'elemento e' lineare.
    ''' </summary>
    Private m_len As MatFunLineaSpezzata
    ''' <summary>
    ''' Posizione attuale sulla curva; la sposta solo NonLineareAggiorna.
    ''' </summary>
    Private m_pen As MatFunLineaSpezzata.Posizione
    ''' <summary>
    ''' Deformazione assiale impressa accumulata dall'iterazione.
    ''' </summary>
    Private m_del As Double
#End Region

#Region "Inizializzazione"
    Public Sub New()
        Me.New(Nothing, 0.0#, 0.0#, String.Empty, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Crea una nuova istanza della classe.
    ''' </summary>
    ''' <param name="len">Funzione sforzo normale rispetto alla deformazione assiale.</param>
    ''' <param name="model">Modulo di elasticita' longitudinale.</param>
    ''' <param name="area">Area della sezione trasversale.</param>
    ''' <param name="n">Nome dell'elemento.</param>
    ''' <param name="n0">Primo nodo.</param>
    ''' <param name="n1">Secondo nodo.</param>
    Public Sub New(ByVal len As MatFunLineaSpezzata, ByVal model As Double, ByVal area As Double, ByVal n As String, ByVal n0 As Fs2Nodo, ByVal n1 As Fs2Nodo)
        MyBase.New(model, area, n, n0, n1)
        m_len = len

        ' Con area o modulo elastico nulli si prende la pendenza massima della curva
        ' come rigidezza assiale E*A, con area unitaria.
        If m_E * m_A <= 0.0# AndAlso m_len IsNot Nothing Then
            Dim am, bm As Double
            m_len.CalcolaDySuDxMinMax(bm, am)
            m_A = 1.0#
            m_E = am
        End If

        ' L'iterazione parte da deformazione impressa nulla, nel punto X = 0 della curva.
        m_del = 0.0#
        RigeneraPosizioneEpsNor()
    End Sub

    ''' <summary>
    ''' Costruttore di copia: curva e posizione sono clonate.
    ''' </summary>
    Public Sub New(ByVal t As Fs2EleAstaNonLin)
        MyBase.New(t)
        m_len = Nothing
        m_pen = Nothing
        If t.m_len IsNot Nothing Then m_len = t.m_len.Clone()
        If t.m_pen IsNot Nothing Then m_pen = t.m_pen.Clone()
        m_del = t.m_del
    End Sub

    Private Sub RigeneraPosizioneEpsNor()
        m_pen = Nothing
        If m_len IsNot Nothing Then m_pen = m_len.PosizioneDaX(0.0#)
    End Sub
#End Region

#Region "Analisi statica"
    ''' <summary>
    ''' Spostamento locale (assiale, trasversale) a distanza x dal nodo iniziale, con la
    ''' deformazione impressa.
    ''' </summary>
    Public Overrides Function Spostamento(ByVal x As Double) As G2dVettore
        If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then Return G2dVettore.Zero

        Dim sx0, sy0, rz0, sx1, sy1, rz1 As Double
        SpostamentiLocali(sx0, sy0, rz0, sx1, sy1, rz1)

        Dim L As Double = Lunghezza()
        If L <= 0 Then Return New G2dVettore(sx0, sy0)

        Dim s As Double = Sdc.DeformazioneAssialeTrave(L, m_A, m_E, sx0, sx1, 0.0#, 0.0#, m_del, m_del, x)
        Dim t As Double = sy0 + x * (sy1 - sy0) / L
        Return New G2dVettore(s, t)
    End Function

    ''' <summary>
    ''' Sforzo normale (positivo di trazione), al netto della deformazione impressa.
    ''' </summary>
    Public Overrides Function Sollecitazione(ByVal x As Double) As Double
        If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then Return 0

        Dim sx0, sy0, rz0, sx1, sy1, rz1 As Double
        SpostamentiLocali(sx0, sy0, rz0, sx1, sy1, rz1)

        Dim L As Double = Lunghezza()
        If L <= 0 Then Return 0

        Return Sdc.SforzoNormaleTrave(L, m_A, m_E, sx0, sx1, 0.0#, 0.0#, m_del, m_del, x)
    End Function

    ''' <summary>
    ''' Caricata quando ha una curva: la deformazione impressa diventa forze nodali.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property Caricato() As Boolean
        Get
            Return m_len IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Forze nodali della deformazione impressa: del·E·A lungo l'asse, uscenti dall'asta.
    ''' </summary>
    Protected Friend Overrides Sub CalcolaForzeNodali(ByVal v As MatVettore)
        v(0) = 0 : v(1) = 0 : v(2) = 0 : v(3) = 0 : v(4) = 0 : v(5) = 0
        If m_len IsNot Nothing AndAlso m_E * m_A > 0.0# Then
            Dim f As Double = m_del * m_E * m_A
            Dim alfa As Double = AngoloXGlobale()
            Dim c As Double = Math.Cos(alfa)
            Dim s As Double = Math.Sin(alfa)
            v(0) = -c * f : v(1) = -s * f
            v(3) = c * f : v(4) = s * f
        End If
    End Sub
#End Region

#Region "Analisi non lineare"
    Protected Friend Overrides ReadOnly Property NonLineare() As Boolean
        Get
            Return m_len IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Ogni analisi riparte da deformazione impressa nulla.
    ''' </summary>
    Protected Friend Overrides Sub NonLineareAvvia()
        MyBase.NonLineareAvvia()
        m_del = 0.0#
        RigeneraPosizioneEpsNor()
    End Sub

    ''' <summary>
    ''' Un passo di punto fisso: la deformazione totale (elastica + impressa) porta la posizione
    ''' sulla curva; la differenza fra lo sforzo elastico e quello della curva, divisa per E*A,
    ''' si aggiunge alla deformazione impressa.
    ''' </summary>
    Protected Friend Overrides Sub NonLineareAggiorna()
        MyBase.NonLineareAggiorna()
        If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then Exit Sub
        Dim L As Double = Lunghezza()
        If L <= 0 Then Exit Sub
        If m_len Is Nothing OrElse m_E * m_A <= 0.0# Then Exit Sub

        Dim sx0, sy0, rz0, sx1, sy1, rz1 As Double
        SpostamentiLocali(sx0, sy0, rz0, sx1, sy1, rz1)

        Dim fs1 As Double = Sdc.SforzoNormaleTrave(L, m_A, m_E, sx0, sx1, 0.0#, 0.0#, m_del, m_del, 0.5 * L)
        Dim eps As Double = m_del + fs1 / (m_A * m_E)
        m_len.AggiornaPosizioneDaX(m_pen, eps - m_pen.X)
        Dim fs0 As Double = m_pen.Y
        m_del += (fs1 - fs0) / (m_A * m_E)
    End Sub

    ''' <summary>
    ''' Differenza relativa fra lo sforzo elastico e quello della curva.
    ''' </summary>
    Protected Friend Overrides Function NonLineareErrore() As Double
        If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then Return 0
        Dim L As Double = Lunghezza()
        If L <= 0 Then Return 0
        If m_len Is Nothing OrElse m_E * m_A <= 0.0# Then Return 0

        Dim sx0, sy0, rz0, sx1, sy1, rz1 As Double
        SpostamentiLocali(sx0, sy0, rz0, sx1, sy1, rz1)

        Dim fs1 As Double = Sdc.SforzoNormaleTrave(L, m_A, m_E, sx0, sx1, 0.0#, 0.0#, m_del, m_del, 0.5 * L)
        Dim fs0 As Double = m_pen.Y
        If fs1 <> 0 Then
            Return Math.Abs((fs0 - fs1) / fs1)
        Else
            Return Math.Abs((fs1 - fs0) / (m_E * m_A))
        End If
    End Function
#End Region

#Region "Utilita'"
    Public Overrides Function Controlla(ByVal aee As IErrAscoltatoreEsteso) As Integer
        Dim ne As Integer = aee.NumeroErrori
        MyBase.Controlla(aee)
        ' La curva deve avere un dominio in x non nullo.
        If m_len IsNot Nothing AndAlso (m_len.Numero <= 1 OrElse m_len.PuntoX(m_len.Numero - 1) - m_len.PuntoX(0) <= 0.0#) Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""AstaNonLineare"": deformazione assiale - sforzo normale, curva non definita o con dominio nullo.", Id, Nome), _
                       Err.LivelloErrore.Errore)
        End If
        Return aee.NumeroErrori - ne
    End Function

    Public Overrides Function Clone() As Fs2Elemento
        Return New Fs2EleAstaNonLin(Me)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not MyBase.Equals(obj) Then Return False
        If Not TypeOf obj Is Fs2EleAstaNonLin Then Return False
        Dim op As Fs2EleAstaNonLin = DirectCast(obj, Fs2EleAstaNonLin)
        If Not Object.Equals(m_len, op.m_len) Then Return False
        If Not Object.Equals(m_pen, op.m_pen) Then Return False
        If m_del <> op.m_del Then Return False
        Return True
    End Function
    Public Overloads Shared Operator =(ByVal a As Fs2EleAstaNonLin, ByVal b As Fs2EleAstaNonLin) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Overloads Shared Operator <>(ByVal a As Fs2EleAstaNonLin, ByVal b As Fs2EleAstaNonLin) As Boolean
        Return Not (a = b)
    End Operator

    ''' <summary>
    ''' Attributi nell'ordine versione, tipo, del, lennull, pennull; figli: classe base, curva,
    ''' posizione (questi due solo se presenti).
    ''' </summary>
    Public Overrides Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String)
        wrt.WriteStartElement("Fs2EleAstaNonLin", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("tipo", ns_uri, Me.GetType().FullName)
        wrt.WriteAttributeString("del", ns_uri, XmlConvert.ToString(m_del))
        wrt.WriteAttributeString("lennull", ns_uri, XmlConvert.ToString(m_len Is Nothing))
        wrt.WriteAttributeString("pennull", ns_uri, XmlConvert.ToString(m_pen Is Nothing))
        MyBase.ConvertiInXml(wrt, ns_uri)
        If m_len IsNot Nothing Then m_len.ConvertiInXml(wrt, ns_uri)
        If m_pen IsNot Nothing Then m_pen.ConvertiInXml(wrt, ns_uri)
        wrt.WriteEndElement()
    End Sub

    Public Overrides Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String)
        Const nome_el As String = "Fs2EleAstaNonLin"
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> nome_el Then Throw New ErrXmlConvNomeElementoException(nome_el, rdr.LocalName)
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException(nome_el, "versione")
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException(nome_el, rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "tipo" Then Throw New ErrXmlConvAttributoMancanteException(nome_el, "tipo")
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "del" Then Throw New ErrXmlConvAttributoMancanteException(nome_el, "del")
        Dim del As Double = XmlConvert.ToDouble(rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "lennull" Then Throw New ErrXmlConvAttributoMancanteException(nome_el, "lennull")
        Dim lennull As Boolean = XmlConvert.ToBoolean(rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "pennull" Then Throw New ErrXmlConvAttributoMancanteException(nome_el, "pennull")
        Dim pennull As Boolean = XmlConvert.ToBoolean(rdr.Value)
        rdr.MoveToElement()

        m_del = del
        m_len = Nothing
        m_pen = Nothing
        Dim d As Integer = rdr.Depth
        If rdr.IsEmptyElement Then
            rdr.Read()
            Exit Sub
        End If
        rdr.Read()
        ' Classe base, poi curva e posizione se presenti
        Dim nfig As Integer = 0
        Do While rdr.Depth > d
            If rdr.NodeType <> XmlNodeType.Element Then
                rdr.Read()
                Continue Do
            End If
            If nfig = 0 Then
                MyBase.ConvertiDaXml(rdr, ns_uri)
            ElseIf Not lennull AndAlso m_len Is Nothing Then
                m_len = New MatFunLineaSpezzata()
                m_len.ConvertiDaXml(rdr, ns_uri)
            ElseIf Not pennull AndAlso m_pen Is Nothing Then
                m_pen = New MatFunLineaSpezzata.Posizione()
                m_pen.ConvertiDaXml(rdr, ns_uri)
            Else
                rdr.Skip()
            End If
            nfig += 1
        Loop
        XmlConv.XmlEsciDaElemento(rdr, d)
    End Sub

    Public Overloads Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "Fs2EleAstaNonLin"
        Else
            Return ns_prefix & ":Fs2EleAstaNonLin"
        End If
    End Function
#End Region

End Class
