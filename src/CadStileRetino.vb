''' <summary>
''' Stile di retino: riempimento delle figure chiuse (poligoni, cerchi); senza riempimento la
''' figura resta vuota
''' </summary>
<Serializable()> _
Public Class CadStileRetino
    Inherits CadStile

#Region "Campi"
    Private m_usarie As Boolean = False
    Private m_rie As New CadDatiTinta
#End Region

#Region "Costruttori"
    Friend Sub New(ByVal nome As String, ByVal indice As Integer)
        MyBase.New(nome, indice)
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Vero se la figura e' riempita con la tinta Riempimento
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
    ''' Tinta del riempimento
    ''' </summary>
    Public ReadOnly Property Riempimento As CadDatiTinta
        Get
            Return m_rie
        End Get
    End Property
#End Region

End Class
