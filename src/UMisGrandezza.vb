''' <summary>
''' Grandezza fisica con nome (simbolo dell'unità), dimensione, tipo di conversione e fattore
''' di scala (ampiezza dell'unità espressa nell'unità di base della dimensione).
''' </summary>
<Serializable()> _
Public Class UMisGrandezza

    Private m_nome As String
    Private m_dim As UMis.Dimensione
    Private m_tipo As UMis.TipoDimensione
    Private m_fattore As Double

    Public Sub New(ByVal nome As String, ByVal d As UMis.Dimensione, ByVal t As UMis.TipoDimensione, ByVal fattore As Double)
        m_nome = nome
        m_dim = d
        m_tipo = t
        m_fattore = fattore
    End Sub

    ''' <summary>
    ''' Nome (simbolo) dell'unità della grandezza.
    ''' </summary>
    Public ReadOnly Property Nome() As String
        Get
            Return m_nome
        End Get
    End Property

    ''' <summary>
    ''' Tipo di conversione dell'unità.
    ''' </summary>
    Public ReadOnly Property TipoDimensione() As UMis.TipoDimensione
        Get
            Return m_tipo
        End Get
    End Property

    ''' <summary>
    ''' Ampiezza dell'unità della grandezza nell'unità di base della dimensione.
    ''' </summary>
    Public ReadOnly Property Fattore() As Double
        Get
            Return m_fattore
        End Get
    End Property

End Class
