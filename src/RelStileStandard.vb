''' <summary>
''' Stile standard con nome di una relazione: altezza del testo (punti), font e allineamento.
''' </summary>
<Serializable()> _
Friend Class RelStileStandard

    ''' <summary>
    ''' Set only by the constructor, so changing a report's standard style means assigning a new
    ''' object.
    ''' </summary>
    Private m_nome As String
    Private m_alt As Double
    Private m_font As String
    Private m_all As G2d.Allineamento

    ''' <summary>
    ''' The name comes first here, while the Rel.AssegnaStile helpers take it last.
    ''' </summary>
    Public Sub New(ByVal nome As String, ByVal altezza As Double, ByVal font As String, ByVal allineamento As G2d.Allineamento)
        m_nome = nome
        m_alt = altezza
        m_font = font
        m_all = allineamento
    End Sub

    Public ReadOnly Property Nome() As String
        Get
            Return m_nome
        End Get
    End Property

    ''' <summary>
    ''' Becomes the CSS font-size in points, written through XmlConvert so the decimal separator is
    ''' a dot.
    ''' </summary>
    Public ReadOnly Property AltezzaTesto() As Double
        Get
            Return m_alt
        End Get
    End Property

    Public ReadOnly Property NomeFont() As String
        Get
            Return m_font
        End Get
    End Property

    Public ReadOnly Property Allineamento() As G2d.Allineamento
        Get
            Return m_all
        End Get
    End Property

End Class
