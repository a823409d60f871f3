''' <summary>
''' Relazione: elementi in ordine più gli stili standard di paragrafi, tabelle e immagini.
''' </summary>
<Serializable()> _
Public Class RelRelazione
    Implements IRelInsElementi

    Private m_ele As New List(Of RelElemento)
    Private m_sti_par As RelStileStandard
    Private m_sti_tab As RelStileStandard
    Private m_sti_img As RelStileStandard

    Public Sub New()
    End Sub

    Private Sub InserisciElemento(ByVal e As RelElemento) Implements IRelInsElementi.InserisciElemento
        m_ele.Add(e)
    End Sub

    Private ReadOnly Property Elementi() As IList(Of RelElemento) Implements IRelInsElementi.Elementi
        Get
            Return m_ele
        End Get
    End Property

#Region " Stili standard "

    ''' <summary>
    ''' Stile standard dei paragrafi; Nothing finché non è assegnato.
    ''' </summary>
    Friend Property StileParagrafo() As RelStileStandard
        Get
            Return m_sti_par
        End Get
        Set(ByVal v As RelStileStandard)
            m_sti_par = v
        End Set
    End Property

    ''' <summary>
    ''' Stile standard delle tabelle; Nothing finché non è assegnato.
    ''' </summary>
    Friend Property StileTabella() As RelStileStandard
        Get
            Return m_sti_tab
        End Get
        Set(ByVal v As RelStileStandard)
            m_sti_tab = v
        End Set
    End Property

    ''' <summary>
    ''' Stile standard delle immagini; Nothing finché non è assegnato.
    ''' </summary>
    Friend Property StileImmagine() As RelStileStandard
        Get
            Return m_sti_img
        End Get
        Set(ByVal v As RelStileStandard)
            m_sti_img = v
        End Set
    End Property

#End Region

End Class
