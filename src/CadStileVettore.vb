''' <summary>
''' Stile di vettore: asta e punta della freccia, lunghezza dell'asta dal modulo, testo del modulo
''' </summary>
<Serializable()> _
Public Class CadStileVettore
    Inherits CadStile

#Region "Campi"
    Private m_asta As New CadDatiTratto
    Private m_usarieas As Boolean = False
    Private m_rieas As New CadDatiTinta
    ''' <summary>
    ''' Set by the constructor to half the text height; with the height 1.0 that
    ''' CadStili.Inizializza passes for its "Standard" vector, the arrowhead is 0.5 long.
    ''' </summary>
    Private m_dpf As Single
    ''' <summary>
    ''' Set by the constructor to a tenth of the text height; a height of 1.0 gives a gap of 0.1
    ''' between text and shaft.
    ''' </summary>
    Private m_dtl As Single
    ''' <summary>
    ''' By default the module is written with two decimal places.
    ''' </summary>
    Private m_nd As Integer = 2
    ''' <summary>
    ''' Starts at 1.0, so each unit of module gives one unit of shaft length until it is changed.
    ''' </summary>
    Private m_scala As Single = 1.0!
    ''' <summary>
    ''' Each minimum and maximum length is stored apart from its Usa flag; both flags start False,
    ''' and assigning a length through its setter does not turn the flag on.
    ''' </summary>
    Private m_usamin As Boolean = False
    Private m_min As Single = 0.0!
    Private m_usamax As Boolean = False
    Private m_max As Single = 0.0!
    ''' <summary>
    ''' Starts False, so the text is horizontal until AdattaTesto is set.
    ''' </summary>
    Private m_adatta As Boolean = False
    ''' <summary>
    ''' These text fields follow the same layout as CadStileTesto: text data, an optional text tint,
    ''' and a border and a background for the text rectangle, each with its own Usa flag.
    ''' </summary>
    Private m_testo As New CadDatiTesto
    Private m_usariete As Boolean = False
    Private m_riete As New CadDatiTinta
    Private m_trbote As New CadDatiTratto
    Private m_usabote As Boolean = False
    Private m_riebote As New CadDatiTinta
    Private m_usasfte As Boolean = False
    Private m_riesfte As New CadDatiTinta
#End Region

#Region "Costruttori"
    ''' <summary>
    ''' The arrowhead size and the text-to-shaft gap are derived once from altezza; both setters can
    ''' later overwrite them.
    ''' </summary>
    Friend Sub New(ByVal nome As String, ByVal indice As Integer, ByVal altezza As Single, ByVal font As String)
        MyBase.New(nome, indice)
        m_testo.Altezza = altezza
        m_testo.NomeFont = font
        m_dpf = 0.5! * altezza
        m_dtl = 0.1! * altezza
        ' The background tint starts white, as in CadStileTesto, so turning on UsaSfondoTesto
        ' without choosing a colour gives a white background.
        m_riesfte.Colore = Color.White
    End Sub
#End Region

#Region "Proprieta' dell'asta"
    ''' <summary>
    ''' Tratto dell'asta
    ''' </summary>
    Public ReadOnly Property Asta As CadDatiTratto
        Get
            Return m_asta
        End Get
    End Property
    ''' <summary>
    ''' Vero se asta e punta usano la tinta RiempimentoAsta invece del colore dell'entita'
    ''' </summary>
    Public Property UsaRiempimentoAsta As Boolean
        Get
            Return m_usarieas
        End Get
        Set(ByVal value As Boolean)
            m_usarieas = value
        End Set
    End Property
    Public ReadOnly Property RiempimentoAsta As CadDatiTinta
        Get
            Return m_rieas
        End Get
    End Property
    ''' <summary>
    ''' Lunghezza della punta della freccia
    ''' </summary>
    Public Property DimensioniPuntaFreccia As Single
        Get
            Return m_dpf
        End Get
        Set(ByVal value As Single)
            ' The value is stored as given, and nothing here recomputes it from the text height
            ' after construction.
            m_dpf = value
        End Set
    End Property
    ''' <summary>
    ''' Distanza del testo dall'asta
    ''' </summary>
    Public Property DistanzaTestoLinea As Single
        Get
            Return m_dtl
        End Get
        Set(ByVal value As Single)
            m_dtl = value
        End Set
    End Property
    ''' <summary>
    ''' Cifre decimali del modulo scritto
    ''' </summary>
    Public Property NumeroDecimali As Integer
        Get
            Return m_nd
        End Get
        Set(ByVal value As Integer)
            ' The value is stored without any check on its range.
            m_nd = value
        End Set
    End Property
    ''' <summary>
    ''' Lunghezza dell'asta per unita' di modulo
    ''' </summary>
    Public Property ScalaAstaDaModulo As Single
        Get
            Return m_scala
        End Get
        Set(ByVal value As Single)
            ' The value is stored as given, with no check for zero or a negative value.
            m_scala = value
        End Set
    End Property
    Public Property UsaLunghezzaMinAsta As Boolean
        Get
            Return m_usamin
        End Get
        Set(ByVal value As Boolean)
            m_usamin = value
        End Set
    End Property
    Public Property LunghezzaMinAsta As Single
        Get
            Return m_min
        End Get
        Set(ByVal value As Single)
            m_min = value
        End Set
    End Property
    Public Property UsaLunghezzaMaxAsta As Boolean
        Get
            Return m_usamax
        End Get
        Set(ByVal value As Boolean)
            m_usamax = value
        End Set
    End Property
    Public Property LunghezzaMaxAsta As Single
        Get
            Return m_max
        End Get
        Set(ByVal value As Single)
            m_max = value
        End Set
    End Property
#End Region

#Region "Proprieta' del testo"
    ''' <summary>
    ''' Vero se il testo e' scritto parallelo all'asta, accanto al suo punto medio; altrimenti
    ''' orizzontale
    ''' </summary>
    Public Property AdattaTesto As Boolean
        Get
            Return m_adatta
        End Get
        Set(ByVal value As Boolean)
            m_adatta = value
        End Set
    End Property
    Public ReadOnly Property Testo As CadDatiTesto
        Get
            Return m_testo
        End Get
    End Property
    Public Property UsaRiempimentoTesto As Boolean
        Get
            Return m_usariete
        End Get
        Set(ByVal value As Boolean)
            m_usariete = value
        End Set
    End Property
    Public ReadOnly Property RiempimentoTesto As CadDatiTinta
        Get
            Return m_riete
        End Get
    End Property
    Public ReadOnly Property TrattoBordoTesto As CadDatiTratto
        Get
            Return m_trbote
        End Get
    End Property
    Public Property UsaBordoTesto As Boolean
        Get
            Return m_usabote
        End Get
        Set(ByVal value As Boolean)
            m_usabote = value
        End Set
    End Property
    Public ReadOnly Property RiempimentoBordoTesto As CadDatiTinta
        Get
            Return m_riebote
        End Get
    End Property
    Public Property UsaSfondoTesto As Boolean
        Get
            Return m_usasfte
        End Get
        Set(ByVal value As Boolean)
            m_usasfte = value
        End Set
    End Property
    Public ReadOnly Property RiempimentoSfondoTesto As CadDatiTinta
        Get
            Return m_riesfte
        End Get
    End Property
#End Region

End Class
