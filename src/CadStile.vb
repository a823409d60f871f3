''' <summary>
''' Base degli stili di un disegno: nome, indice nella tabella del suo tipo e unita' delle dimensioni
''' </summary>
<Serializable()> _
Public MustInherit Class CadStile

#Region "Campi"
    Private m_nome As String
    Private m_ind As Integer
    Private m_ds As Cad.DimensioniStile = Cad.DimensioniStile.Modello
#End Region

#Region "Costruttori"
    Protected Sub New(ByVal nome As String, ByVal indice As Integer)
        m_nome = nome
        m_ind = indice
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Nome dello stile
    ''' </summary>
    Public ReadOnly Property Nome As String
        Get
            Return m_nome
        End Get
    End Property
    ''' <summary>
    ''' Indice dello stile fra quelli del suo tipo
    ''' </summary>
    Public ReadOnly Property Indice As Integer
        Get
            Return m_ind
        End Get
    End Property
    ''' <summary>
    ''' Unita' in cui sono date le dimensioni dello stile
    ''' </summary>
    Public Property DimensioniStile As Cad.DimensioniStile
        Get
            Return m_ds
        End Get
        Set(ByVal value As Cad.DimensioniStile)
            m_ds = value
        End Set
    End Property
#End Region

End Class
