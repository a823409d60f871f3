''' <summary>
''' Tinta di riempimento: colore pieno o sfumatura lineare fra due colori
''' </summary>
<Serializable()> _
Public Class CadDatiTinta

#Region "Enumerazioni"
    ''' <summary>
    ''' Tipo di riempimento
    ''' </summary>
    Public Enum TipoRetino
        Solido
        GradualeLineare
    End Enum
#End Region

#Region "Campi"
    Private m_tipo As TipoRetino = TipoRetino.Solido
    Private m_col As Color = Color.Black
    Private m_gla As Single = 0.0!
    Private m_glc0 As Color = Color.Black
    Private m_glc1 As Color = Color.White
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Tipo di riempimento
    ''' </summary>
    Public Property Tipo As TipoRetino
        Get
            Return m_tipo
        End Get
        Set(ByVal value As TipoRetino)
            m_tipo = value
        End Set
    End Property
    ''' <summary>
    ''' Colore del riempimento solido
    ''' </summary>
    Public Property Colore As Color
        Get
            Return m_col
        End Get
        Set(ByVal value As Color)
            m_col = value
        End Set
    End Property
    ''' <summary>
    ''' Angolo della sfumatura lineare (gradi, antiorario dall'asse x)
    ''' </summary>
    Public Property GradLinAngolo As Single
        Get
            Return m_gla
        End Get
        Set(ByVal value As Single)
            m_gla = value
        End Set
    End Property
    ''' <summary>
    ''' Colore iniziale della sfumatura lineare
    ''' </summary>
    Public Property GradLinColore0 As Color
        Get
            Return m_glc0
        End Get
        Set(ByVal value As Color)
            m_glc0 = value
        End Set
    End Property
    ''' <summary>
    ''' Colore finale della sfumatura lineare
    ''' </summary>
    Public Property GradLinColore1 As Color
        Get
            Return m_glc1
        End Get
        Set(ByVal value As Color)
            m_glc1 = value
        End Set
    End Property
#End Region

#Region "Metodi"
    ''' <summary>
    ''' Pennello GDI+ della tinta; la sfumatura copre il rettangolo r (in pixel)
    ''' </summary>
    Friend Function CreaPennello(ByVal r As RectangleF) As Brush
        If m_tipo = TipoRetino.GradualeLineare AndAlso r.Width > 0 AndAlso r.Height > 0 Then
            ' Lo schermo ha l'asse y verso il basso: l'angolo antiorario del disegno cambia segno
            Return New Drawing2D.LinearGradientBrush(r, m_glc0, m_glc1, -m_gla, True)
        End If
        If m_tipo = TipoRetino.GradualeLineare Then
            Return New SolidBrush(m_glc0)
        End If
        Return New SolidBrush(m_col)
    End Function
#End Region

End Class
