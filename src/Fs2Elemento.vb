''' <summary>
''' Classe base per tutti gli elementi del modello piano.
''' </summary>
<Serializable()> _
Public MustInherit Class Fs2Elemento
    Implements ICloneable, IXmlConvertibile

#Region "Dati privati"
    ''' <summary>
    ''' Posizioni dei nodi, dimensionate alla costruzione. Una posizione resta Nothing finche'
    ''' non viene assegnata, e Controlla segnala ogni posizione vuota.
    ''' </summary>
    Private m_ndi() As Fs2Nodo
    Private m_n As String
    Private m_id As Integer
#End Region

#Region "Inizializzazione"
    ''' <summary>
    ''' Crea una nuova istanza dell'elemento.
    ''' </summary>
    ''' <param name="nnd">Il numero di nodi.</param>
    ''' <param name="n">Il nome dell'elemento.</param>
    Protected Sub New(ByVal nnd As Integer, ByVal n As String)
        m_n = n
        m_id = 0
        ReDim m_ndi(nnd - 1)
    End Sub

    ''' <summary>
    ''' Crea una copia dell'elemento: nome, Id e riferimenti ai nodi (i nodi sono condivisi).
    ''' </summary>
    ''' <param name="e">Elemento d'origine.</param>
    Protected Sub New(ByVal e As Fs2Elemento)
        ReDim m_ndi(e.m_ndi.Length - 1)
        Array.Copy(e.m_ndi, m_ndi, m_ndi.Length)
        m_n = e.m_n
        m_id = e.m_id
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Ritorna il numero di nodi dell'elemento.
    ''' </summary>
    Public ReadOnly Property NumeroNodi() As Integer
        Get
            Return m_ndi.Length
        End Get
    End Property

    ''' <summary>
    ''' Ritorna o imposta il nodo i-esimo.
    ''' </summary>
    ''' <param name="i">Numero del nodo [0..NumeroNodi-1].</param>
    Default Public Property Nodi(ByVal i As Integer) As Fs2Nodo
        Get
            Return m_ndi(i)
        End Get
        Set(ByVal value As Fs2Nodo)
            m_ndi(i) = value
        End Set
    End Property

    ''' <summary>
    ''' Ritorna o imposta il nome dell'elemento.
    ''' </summary>
    Public Property Nome() As String
        Get
            Return m_n
        End Get
        Set(ByVal value As String)
            m_n = value
        End Set
    End Property

    ''' <summary>
    ''' Ritorna l'id dell'elemento; lo assegna solo il modello.
    ''' </summary>
    Public Property Id() As Integer
        Get
            Return m_id
        End Get
        Friend Set(ByVal value As Integer)
            m_id = value
        End Set
    End Property
#End Region

#Region "Analisi"
    ''' <summary>
    ''' Ritorna True se l'elemento e' caricato.
    ''' </summary>
    Protected Friend MustOverride ReadOnly Property Caricato() As Boolean

    ''' <summary>
    ''' Calcola la matrice di rigidezza dell'elemento in coordinate globali
    ''' (3 gradi di liberta' per nodo: x, y, rz).
    ''' </summary>
    ''' <param name="m">Matrice della rigidezza.</param>
    Protected Friend MustOverride Sub CalcolaRigidezza(ByVal m As MatMatrice)

    ''' <summary>
    ''' Calcola le forze nodali equivalenti ai carichi dell'elemento, in coordinate globali.
    ''' </summary>
    ''' <param name="v">Vettore dei carichi risultanti.</param>
    Protected Friend MustOverride Sub CalcolaForzeNodali(ByVal v As MatVettore)

    ''' <summary>
    ''' Ritorna True se l'elemento ha bisogno di analisi non lineare.
    ''' </summary>
    Protected Friend Overridable ReadOnly Property NonLineare() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Avvia l'analisi non lineare.
    ''' </summary>
    Protected Friend Overridable Sub NonLineareAvvia()
    End Sub

    ''' <summary>
    ''' Aggiorna l'elemento dopo che e' stato ottenuto l'equilibrio globale.
    ''' </summary>
    Protected Friend Overridable Sub NonLineareAggiorna()
    End Sub

    ''' <summary>
    ''' Ritorna l'errore relativo dell'elemento allo stato corrente.
    ''' </summary>
    Protected Friend Overridable Function NonLineareErrore() As Double
        Return 0.0#
    End Function
#End Region

#Region "Utilita'"
    ''' <summary>
    ''' Controlla i dati inseriti nell'elemento.
    ''' </summary>
    ''' <param name="aee">Ascoltatore degli errori.</param>
    ''' <returns>Numero di errori riscontrati.</returns>
    Public Overridable Function Controlla(ByVal aee As IErrAscoltatoreEsteso) As Integer
        Dim ne As Integer = aee.NumeroErrori
        For i As Integer = 0 To m_ndi.Length - 1
            If m_ndi(i) Is Nothing Then
                aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"": nodo {2} non assegnato.", m_id, m_n, i + 1), _
                           Err.LivelloErrore.Errore)
            End If
        Next
        Return aee.NumeroErrori - ne
    End Function

    ''' <summary>
    ''' Copia dell'elemento, dello stesso tipo.
    ''' </summary>
    Public MustOverride Function Clone() As Fs2Elemento

    Private Function CloneICloneable() As Object Implements ICloneable.Clone
        Return Me.Clone()
    End Function

    ''' <summary>
    ''' Uguaglianza di tipo, nodi, nome e Id.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Not TypeOf obj Is Fs2Elemento Then Return False
        Dim op As Fs2Elemento = DirectCast(obj, Fs2Elemento)
        If op.GetType() IsNot Me.GetType() Then Return False
        If m_ndi.Length <> op.m_ndi.Length Then Return False
        For i As Integer = 0 To m_ndi.Length - 1
            If Not Object.Equals(m_ndi(i), op.m_ndi(i)) Then Return False
        Next
        If m_n <> op.m_n Then Return False
        If m_id <> op.m_id Then Return False
        Return True
    End Function

    Public Overloads Shared Operator =(ByVal a As Fs2Elemento, ByVal b As Fs2Elemento) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Overloads Shared Operator <>(ByVal a As Fs2Elemento, ByVal b As Fs2Elemento) As Boolean
        Return Not (a = b)
    End Operator

    ''' <summary>
    ''' Scrive nome e Id; i riferimenti ai nodi li scrive il modello.
    ''' </summary>
    Public Overridable Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("Fs2Elemento", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("n", ns_uri, m_n)
        wrt.WriteAttributeString("id", ns_uri, XmlConvert.ToString(m_id))
        wrt.WriteEndElement()
    End Sub
    Public Overridable Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "Fs2Elemento" Then
            Throw New ErrXmlConvNomeElementoException("Fs2Elemento", rdr.LocalName)
        End If
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("Fs2Elemento", "versione")
        ElseIf rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("Fs2Elemento", rdr.Value)
        End If
        Do While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "n"
                    m_n = rdr.Value
                Case "id"
                    m_id = XmlConvert.ToInt32(rdr.Value)
            End Select
        Loop
        rdr.MoveToElement()
        rdr.Skip()
    End Sub
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "Fs2Elemento"
        Else
            Return ns_prefix & ":Fs2Elemento"
        End If
    End Function

    ''' <summary>
    ''' Ordina gli elementi per Id crescente.
    ''' </summary>
    Public NotInheritable Class ConfrontaPerIdCrescente
        Implements IComparer(Of Fs2Elemento)

        Public Function Compare(ByVal a As Fs2Elemento, ByVal b As Fs2Elemento) As Integer Implements IComparer(Of Fs2Elemento).Compare
            Return a.Id.CompareTo(b.Id)
        End Function
    End Class
#End Region

End Class
