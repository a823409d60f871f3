''' <summary>
''' Stile di testo: carattere, colore del testo e, se usati, sfondo e bordo del rettangolo
''' che contiene il testo
''' </summary>
<Serializable()> _
Public Class CadStileTesto
    Inherits CadStile

#Region "Campi"
    Private m_testo As New CadDatiTesto
    Private m_usariete As Boolean = False
    Private m_riete As New CadDatiTinta
    Private m_trbo As New CadDatiTratto
    Private m_usabo As Boolean = False
    Private m_riebo As New CadDatiTinta
    Private m_usasf As Boolean = False
    Private m_riesf As New CadDatiTinta
#End Region

#Region "Costruttori"
    Friend Sub New(ByVal nome As String, ByVal indice As Integer, ByVal altezza As Single, ByVal font As String)
        MyBase.New(nome, indice)
        m_testo.Altezza = altezza
        m_testo.NomeFont = font
        m_riesf.Colore = Color.White
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Altezza e font
    ''' </summary>
    Public ReadOnly Property Testo As CadDatiTesto
        Get
            Return m_testo
        End Get
    End Property
    ''' <summary>
    ''' Vero se il testo usa la tinta RiempimentoTesto invece del colore dell'entita'
    ''' </summary>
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
    ''' <summary>
    ''' Tratto del bordo del rettangolo del testo
    ''' </summary>
    Public ReadOnly Property TrattoBordo As CadDatiTratto
        Get
            Return m_trbo
        End Get
    End Property
    ''' <summary>
    ''' Vero se si disegna il bordo del rettangolo del testo
    ''' </summary>
    Public Property UsaBordo As Boolean
        Get
            Return m_usabo
        End Get
        Set(ByVal value As Boolean)
            m_usabo = value
        End Set
    End Property
    Public ReadOnly Property RiempimentoBordo As CadDatiTinta
        Get
            Return m_riebo
        End Get
    End Property
    ''' <summary>
    ''' Vero se si riempie il rettangolo del testo
    ''' </summary>
    Public Property UsaSfondo As Boolean
        Get
            Return m_usasf
        End Get
        Set(ByVal value As Boolean)
            m_usasf = value
        End Set
    End Property
    Public ReadOnly Property RiempimentoSfondo As CadDatiTinta
        Get
            Return m_riesf
        End Get
    End Property
#End Region

End Class
