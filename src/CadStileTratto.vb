''' <summary>
''' Stile di tratto: spessore, tratteggio e, se usato, colore proprio del tratto
''' (altrimenti il tratto prende il colore dell'entita')
''' </summary>
<Serializable()> _
Public Class CadStileTratto
    Inherits CadStile

#Region "Campi"
    Private m_tratto As New CadDatiTratto
    Private m_usarie As Boolean = False
    Private m_rie As New CadDatiTinta
#End Region

#Region "Costruttori"
    Friend Sub New(ByVal nome As String, ByVal indice As Integer, ByVal spessore As Single)
        MyBase.New(nome, indice)
        m_tratto.Spessore = spessore
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Spessore e tratteggio
    ''' </summary>
    Public ReadOnly Property Tratto As CadDatiTratto
        Get
            Return m_tratto
        End Get
    End Property
    ''' <summary>
    ''' Vero se il tratto usa la tinta Riempimento invece del colore dell'entita'
    ''' </summary>
    Public Property UsaRiempimento As Boolean
        Get
            Return m_usarie
        End Get
        Set(ByVal value As Boolean)
            m_usarie = value
        End Set
    End Property
    ''' <summary>
    ''' Tinta del tratto
    ''' </summary>
    Public ReadOnly Property Riempimento As CadDatiTinta
        Get
            Return m_rie
        End Get
    End Property
#End Region

End Class
