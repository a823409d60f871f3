''' <summary>
''' Elemento trave base nel piano, incastrata ai due nodi, con carichi distribuiti trapezoidali
''' assiali (X locale) e trasversali (Y locale). Le classi derivate danno le formule di
''' rigidezza, dei carichi nodali, degli spostamenti e delle sollecitazioni.
''' </summary>
<Serializable()> _
Public MustInherit Class Fs2EleTraveBase
    Inherits Fs2Elemento

#Region "Dati privati"
    ''' <summary>
    ''' Modulo elastico, area e momento d'inerzia della sezione.
    ''' </summary>
    Protected m_E, m_A, m_J As Double
    ''' <summary>
    ''' Carichi distribuiti lungo l'asse locale x e lungo l'asse locale y (positivi nel verso
    ''' degli assi locali); le intensita' si sommano.
    ''' </summary>
    Private m_ctx As List(Of Fs2CarAstaTrapezioXLoc)
    Private m_cty As List(Of Fs2CarAstaTrapezioYLoc)
#End Region

#Region "Inizializzazione"
    ''' <summary>
    ''' Crea una nuova istanza della classe.
    ''' </summary>
    ''' <param name="model">Modulo elastico.</param>
    ''' <param name="area">Area della sezione.</param>
    ''' <param name="momj">Momento d'inerzia della sezione.</param>
    ''' <param name="n">Nome dell'elemento.</param>
    ''' <param name="n0">Nodo iniziale.</param>
    ''' <param name="n1">Nodo finale.</param>
    Protected Sub New(ByVal model As Double, ByVal area As Double, ByVal momj As Double, ByVal n As String, ByVal n0 As Fs2Nodo, ByVal n1 As Fs2Nodo)
        MyBase.New(2, n)
        m_E = model
        m_A = area
        m_J = momj
        m_ctx = New List(Of Fs2CarAstaTrapezioXLoc)
        m_cty = New List(Of Fs2CarAstaTrapezioYLoc)
        Me(0) = n0
        Me(1) = n1
    End Sub
    ''' <summary>
    ''' Costruttore di copia: i carichi sono clonati, i nodi condivisi.
    ''' </summary>
    Protected Sub New(ByVal t As Fs2EleTraveBase)
        MyBase.New(t)
        m_E = t.m_E
        m_A = t.m_A
        m_J = t.m_J
        m_ctx = New List(Of Fs2CarAstaTrapezioXLoc)(t.m_ctx.Count)
        For Each c As Fs2CarAstaTrapezioXLoc In t.m_ctx
            m_ctx.Add(c.Clone())
        Next
        m_cty = New List(Of Fs2CarAstaTrapezioYLoc)(t.m_cty.Count)
        For Each c As Fs2CarAstaTrapezioYLoc In t.m_cty
            m_cty.Add(c.Clone())
        Next
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Modulo elastico.
    ''' </summary>
    Public Property ModEl() As Double
        Get
            Return m_E
        End Get
        Set(ByVal value As Double)
            m_E = value
        End Set
    End Property
    ''' <summary>
    ''' Area della sezione.
    ''' </summary>
    Public Property Area() As Double
        Get
            Return m_A
        End Get
        Set(ByVal value As Double)
            m_A = value
        End Set
    End Property
    ''' <summary>
    ''' Momento d'inerzia della sezione.
    ''' </summary>
    Public Property MomJ() As Double
        Get
            Return m_J
        End Get
        Set(ByVal value As Double)
            m_J = value
        End Set
    End Property

    ''' <summary>
    ''' Numero di carichi trapezoidali lungo l'asse locale x.
    ''' </summary>
    Public ReadOnly Property NumeroCarichiTrapeziX() As Integer
        Get
            Return m_ctx.Count
        End Get
    End Property
    ''' <summary>
    ''' Numero di carichi trapezoidali lungo l'asse locale y.
    ''' </summary>
    Public ReadOnly Property NumeroCarichiTrapeziY() As Integer
        Get
            Return m_cty.Count
        End Get
    End Property
    ''' <summary>
    ''' Carico trapezoidale i-esimo lungo l'asse locale x.
    ''' </summary>
    Public ReadOnly Property CaricoTrapezioX(ByVal i As Integer) As Fs2CarAstaTrapezioXLoc
        Get
            Return m_ctx(i)
        End Get
    End Property
    ''' <summary>
    ''' Carico trapezoidale i-esimo lungo l'asse locale y.
    ''' </summary>
    Public ReadOnly Property CaricoTrapezioY(ByVal i As Integer) As Fs2CarAstaTrapezioYLoc
        Get
            Return m_cty(i)
        End Get
    End Property
    ''' <summary>
    ''' Elimina i carichi lungo l'asse locale x.
    ''' </summary>
    Public Sub SvuotaCarichiTrapeziX()
        m_ctx.Clear()
    End Sub
    ''' <summary>
    ''' Elimina i carichi lungo l'asse locale y.
    ''' </summary>
    Public Sub SvuotaCarichiTrapeziY()
        m_cty.Clear()
    End Sub

    ''' <summary>
    ''' Tipo della trave nei messaggi di Controlla ("Trave", "TraveWinkler"); l'elemento XML si
    ''' chiama "Fs2Ele" seguito dal tipo.
    ''' </summary>
    Protected MustOverride ReadOnly Property Tipo() As String
#End Region

#Region "Geometria"
    ''' <summary>
    ''' La lunghezza dell'elemento; zero se manca un nodo.
    ''' </summary>
    Public Function Lunghezza() As Double
        If NumeroNodi = 2 AndAlso Me(0) IsNot Nothing AndAlso Me(1) IsNot Nothing Then
            Return G2d.DistanzaPuntoPunto(Me(0).Coordinate, Me(1).Coordinate)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Angolo formato dall'asse globale X e l'asse locale x (dal nodo 0 al nodo 1).
    ''' </summary>
    Private Function AngoloXGlobale() As Double
        If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then Return 0
        Dim vr As G2dVettore = New G2dVettore(Me(0).Coordinate, Me(1).Coordinate)
        Return G2d.Angolo(1, 0, vr.u, vr.v)
    End Function

    ''' <summary>
    ''' Punto della trave deformata a distanza x dal nodo iniziale: lo spostamento locale,
    ''' moltiplicato per coed, e' ruotato negli assi globali e sommato al punto indeformato.
    ''' </summary>
    Public Function PuntoSuTrave(ByVal x As Double, ByVal coed As Double) As G2dPunto
        If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then Return G2dPunto.Zero

        Dim L As Double = Lunghezza()
        Dim p As G2dPunto = Me(0).Coordinate
        If L > 0 Then
            x = Math.Min(Math.Max(x, 0), L)
            p += (Me(1).Coordinate - Me(0).Coordinate) * (x / L)
        End If

        Dim sp As G2dVettore = Spostamento(x) * coed
        sp.Ruota(AngoloXGlobale())
        p += sp
        Return p
    End Function

    ''' <summary>
    ''' Spostamenti dei nodi negli assi locali (sx lungo la trave).
    ''' </summary>
    Private Sub SpostamentiLocali(ByRef sx0 As Double, ByRef sy0 As Double, ByRef rz0 As Double, ByRef sx1 As Double, ByRef sy1 As Double, ByRef rz1 As Double)
        Dim bta As Double = AngoloXGlobale()
        Dim c As Double = Math.Cos(bta)
        Dim s As Double = Math.Sin(bta)
        sx0 = Me(0).SpostamentoX * c + Me(0).SpostamentoY * s
        sy0 = -Me(0).SpostamentoX * s + Me(0).SpostamentoY * c
        rz0 = Me(0).RotazioneZ
        sx1 = Me(1).SpostamentoX * c + Me(1).SpostamentoY * s
        sy1 = -Me(1).SpostamentoX * s + Me(1).SpostamentoY * c
        rz1 = Me(1).RotazioneZ
    End Sub
#End Region

#Region "Analisi statica"
    ''' <summary>
    ''' Spostamento locale (assiale, trasversale) a distanza x dal nodo iniziale.
    ''' </summary>
    Private Function Spostamento(ByVal x As Double) As G2dVettore
        Dim sx0, sy0, rz0, sx1, sy1, rz1 As Double
        SpostamentiLocali(sx0, sy0, rz0, sx1, sy1, rz1)
        Dim L As Double = Lunghezza()
        If L <= 0 Then Return New G2dVettore(sx0, sy0)

        Dim p0, p1, q0, q1 As Double
        Fs2.RisultanteCarichiTrapeziX(m_ctx, p0, p1)
        Fs2.RisultanteCarichiTrapeziY(m_cty, q0, q1)
        Return SpostamentoLocale(L, sx0, sy0, rz0, sx1, sy1, rz1, p0, p1, q0, q1, x)
    End Function

    ''' <summary>
    ''' Sollecitazioni nella sezione a distanza x dal nodo iniziale, negli assi locali:
    ''' sforzo normale (positivo di trazione), taglio (dM/dx) e momento flettente (E·J·y'').
    ''' </summary>
    Public Function Sollecitazioni(ByVal x As Double) As SdcTernaSol
        If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then Return New SdcTernaSol(0, 0, 0)
        Dim L As Double = Lunghezza()
        If L <= 0 Then Return New SdcTernaSol(0, 0, 0)

        Dim sx0, sy0, rz0, sx1, sy1, rz1 As Double
        SpostamentiLocali(sx0, sy0, rz0, sx1, sy1, rz1)
        Dim p0, p1, q0, q1 As Double
        Fs2.RisultanteCarichiTrapeziX(m_ctx, p0, p1)
        Fs2.RisultanteCarichiTrapeziY(m_cty, q0, q1)
        Return SollecitazioniLocali(L, sx0, sy0, rz0, sx1, sy1, rz1, p0, p1, q0, q1, x)
    End Function

    ''' <summary>
    ''' Spostamento locale (assiale, trasversale) a distanza x dal nodo iniziale, dati la
    ''' lunghezza L > 0, gli spostamenti locali dei nodi e i carichi risultanti (p lungo x,
    ''' q lungo y, ai due estremi).
    ''' </summary>
    Protected MustOverride Function SpostamentoLocale(ByVal L As Double, ByVal sx0 As Double, ByVal sy0 As Double, ByVal rz0 As Double, _
                                                      ByVal sx1 As Double, ByVal sy1 As Double, ByVal rz1 As Double, _
                                                      ByVal p0 As Double, ByVal p1 As Double, ByVal q0 As Double, ByVal q1 As Double, _
                                                      ByVal x As Double) As G2dVettore

    ''' <summary>
    ''' Sollecitazioni (sforzo normale, taglio, momento) a distanza x dal nodo iniziale, con gli
    ''' stessi dati di SpostamentoLocale.
    ''' </summary>
    Protected MustOverride Function SollecitazioniLocali(ByVal L As Double, ByVal sx0 As Double, ByVal sy0 As Double, ByVal rz0 As Double, _
                                                         ByVal sx1 As Double, ByVal sy1 As Double, ByVal rz1 As Double, _
                                                         ByVal p0 As Double, ByVal p1 As Double, ByVal q0 As Double, ByVal q1 As Double, _
                                                         ByVal x As Double) As SdcTernaSol

    ''' <summary>
    ''' Riempie la matrice di rigidezza 6x6 in assi locali (kl e' nulla all'ingresso).
    ''' </summary>
    Protected MustOverride Sub RigidezzaLocale(ByVal L As Double, ByVal kl As MatMatrice)

    ''' <summary>
    ''' Riempie le forze nodali locali fl(0..5) equivalenti ai carichi risultanti.
    ''' </summary>
    Protected MustOverride Sub ForzeNodaliLocali(ByVal L As Double, ByVal p0 As Double, ByVal p1 As Double, ByVal q0 As Double, ByVal q1 As Double, ByVal fl() As Double)

    Protected Friend Overrides ReadOnly Property Caricato() As Boolean
        Get
            Return m_ctx.Count > 0 OrElse m_cty.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Matrice di rigidezza 6x6 in assi globali (x, y, rz del nodo 0 e poi del nodo 1).
    ''' </summary>
    Protected Friend Overrides Sub CalcolaRigidezza(ByVal m As MatMatrice)
        Dim kl As New MatMatrice(6, 6)
        RigidezzaLocale(Lunghezza(), kl)
        RuotaRigidezza(kl, AngoloXGlobale(), m)
    End Sub

    ''' <summary>
    ''' Forze nodali equivalenti ai carichi distribuiti (trave doppiamente incastrata), in assi
    ''' globali.
    ''' </summary>
    Protected Friend Overrides Sub CalcolaForzeNodali(ByVal v As MatVettore)
        Dim L As Double = Lunghezza()
        Dim p0, p1, q0, q1 As Double
        Fs2.RisultanteCarichiTrapeziX(m_ctx, p0, p1)
        Fs2.RisultanteCarichiTrapeziY(m_cty, q0, q1)

        Dim fl(5) As Double
        ForzeNodaliLocali(L, p0, p1, q0, q1, fl)
        RuotaForze(fl, AngoloXGlobale(), v)
    End Sub

    ''' <summary>
    ''' m = Tt · kl · T, con T la matrice di trasformazione da assi globali a locali.
    ''' </summary>
    Private Shared Sub RuotaRigidezza(ByVal kl As MatMatrice, ByVal alfa As Double, ByVal m As MatMatrice)
        Dim t As MatMatrice = Fs2.MatriceTrasformazioneAsta(alfa, False)
        Dim tt As MatMatrice = Fs2.MatriceTrasformazioneAsta(alfa, True)
        Dim kt As New MatMatrice(6, 6)
        For i As Integer = 0 To 5
            For j As Integer = 0 To 5
                Dim s As Double = 0
                For k As Integer = 0 To 5
                    s += kl(i, k) * t(k, j)
                Next
                kt(i, j) = s
            Next
        Next
        For i As Integer = 0 To 5
            For j As Integer = 0 To 5
                Dim s As Double = 0
                For k As Integer = 0 To 5
                    s += tt(i, k) * kt(k, j)
                Next
                m(i, j) = s
            Next
        Next
    End Sub

    ''' <summary>
    ''' v = Tt · fl: forze nodali locali riportate in assi globali.
    ''' </summary>
    Private Shared Sub RuotaForze(ByVal fl() As Double, ByVal alfa As Double, ByVal v As MatVettore)
        Dim tt As MatMatrice = Fs2.MatriceTrasformazioneAsta(alfa, True)
        For i As Integer = 0 To 5
            Dim s As Double = 0
            For k As Integer = 0 To 5
                s += tt(i, k) * fl(k)
            Next
            v(i) = s
        Next
    End Sub
#End Region

#Region "Utilita'"
    Public Overrides Function Controlla(ByVal aee As IErrAscoltatoreEsteso) As Integer
        Dim ne As Integer = aee.NumeroErrori
        MyBase.Controlla(aee)
        If Double.IsNaN(m_E) OrElse Double.IsInfinity(m_E) OrElse m_E <= 0 Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""{2}"": modulo elastico negativo o nullo.", Id, Nome, Tipo), Err.LivelloErrore.Errore)
        End If
        If Double.IsNaN(m_A) OrElse Double.IsInfinity(m_A) OrElse m_A <= 0 Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""{2}"": area negativa o nulla.", Id, Nome, Tipo), Err.LivelloErrore.Errore)
        End If
        If Double.IsNaN(m_J) OrElse Double.IsInfinity(m_J) OrElse m_J <= 0 Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""{2}"": momento d'inerzia negativo o nullo.", Id, Nome, Tipo), Err.LivelloErrore.Errore)
        End If
        Return aee.NumeroErrori - ne
    End Function

    ''' <summary>
    ''' Uguaglianza della classe base (stesso tipo), di E, A, J e dei carichi.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not MyBase.Equals(obj) Then Return False
        If Not TypeOf obj Is Fs2EleTraveBase Then Return False
        Dim t As Fs2EleTraveBase = DirectCast(obj, Fs2EleTraveBase)
        If m_E <> t.m_E OrElse m_A <> t.m_A OrElse m_J <> t.m_J Then Return False
        If Not m_ctx.SequenceEqual(t.m_ctx) Then Return False
        If Not m_cty.SequenceEqual(t.m_cty) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Elemento "Fs2Ele" seguito da Tipo; attributi versione, tipo, E, A, J e quelli di
    ''' ScriviAttributiXml; figli: classe base, carichi x, carichi y.
    ''' </summary>
    Public Overrides Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String)
        wrt.WriteStartElement("Fs2Ele" & Tipo, ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("tipo", ns_uri, Me.GetType().FullName)
        wrt.WriteAttributeString("E", ns_uri, XmlConvert.ToString(m_E))
        wrt.WriteAttributeString("A", ns_uri, XmlConvert.ToString(m_A))
        wrt.WriteAttributeString("J", ns_uri, XmlConvert.ToString(m_J))
        ScriviAttributiXml(wrt, ns_uri)
        MyBase.ConvertiInXml(wrt, ns_uri)
        XmlConv.XmlTCollectionSalva(wrt, ns_uri, m_ctx)
        XmlConv.XmlTCollectionSalva(wrt, ns_uri, m_cty)
        wrt.WriteEndElement()
    End Sub

    Public Overrides Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String)
        Dim nome_el As String = "Fs2Ele" & Tipo
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> nome_el Then Throw New ErrXmlConvNomeElementoException(nome_el, rdr.LocalName)
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException(nome_el, "versione")
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException(nome_el, rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "tipo" Then Throw New ErrXmlConvAttributoMancanteException(nome_el, "tipo")
        Do While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "E" : m_E = XmlConvert.ToDouble(rdr.Value)
                Case "A" : m_A = XmlConvert.ToDouble(rdr.Value)
                Case "J" : m_J = XmlConvert.ToDouble(rdr.Value)
                Case Else : LeggiAttributoXml(rdr.LocalName, rdr.Value)
            End Select
        Loop
        rdr.MoveToElement()

        m_ctx.Clear()
        m_cty.Clear()
        Dim d As Integer = rdr.Depth
        If rdr.IsEmptyElement Then
            rdr.Read()
            Exit Sub
        End If
        rdr.Read()
        Dim nfig As Integer = 0
        Do While rdr.Depth > d
            If rdr.NodeType <> XmlNodeType.Element Then
                rdr.Read()
                Continue Do
            End If
            Select Case nfig
                Case 0 : MyBase.ConvertiDaXml(rdr, ns_uri)
                Case 1 : XmlConv.XmlTCollectionLeggi(rdr, ns_uri, m_ctx)
                Case 2 : XmlConv.XmlTCollectionLeggi(rdr, ns_uri, m_cty)
                Case Else : rdr.Skip()
            End Select
            nfig += 1
        Loop
        XmlConv.XmlEsciDaElemento(rdr, d)
    End Sub

    ''' <summary>
    ''' Scrive gli attributi propri della classe derivata, dopo J.
    ''' </summary>
    Protected Overridable Sub ScriviAttributiXml(ByVal wrt As XmlWriter, ByVal ns_uri As String)
    End Sub

    ''' <summary>
    ''' Legge un attributo diverso da versione, tipo, E, A, J; quelli sconosciuti sono ignorati.
    ''' </summary>
    Protected Overridable Sub LeggiAttributoXml(ByVal nome As String, ByVal valore As String)
    End Sub
#End Region

End Class
