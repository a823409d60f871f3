''' <summary>
''' Indicatore di attività tondo: una corona di ProNumeroPassi spicchi attorno a un centro;
''' lo spicchio di indice ProPasso è acceso con ProColoreAttivo0, quello che lo precede con
''' ProColoreAttivo1, gli altri restano spenti.
''' </summary>
Public Class CtrProgressoTondo
    Inherits Control

#Region " tipi "
    '
    ''' <summary>
    ''' Spessore della corona rispetto al raggio del controllo.
    ''' </summary>
    Public Enum DimCorona
        Piccola
        Media
        Grande
    End Enum
    '
#End Region

#Region " campi privati "
    '
    Private m_col_att0 As Color
    Private m_col_att1 As Color
    Private m_col_sfc As Color
    Private m_dim_cor As DimCorona
    Private m_num_pas As Integer
    Private m_pas As Integer
    '
#End Region

#Region " costruttore "
    '
    Public Sub New()
        MyBase.New()
        '
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        '
        m_col_att0 = Color.Red
        m_col_att1 = Color.Yellow
        m_col_sfc = SystemColors.Control
        m_dim_cor = DimCorona.Media
        m_num_pas = 12
        m_pas = 0
        '
    End Sub
    '
#End Region

#Region " proprietà "
    '
    ''' <summary>
    ''' Colore dello spicchio acceso.
    ''' </summary>
    Public Property ProColoreAttivo0() As Color
        Get
            Return m_col_att0
        End Get
        Set(ByVal value As Color)
            m_col_att0 = value
            Me.Invalidate()
        End Set
    End Property
    '
    ''' <summary>
    ''' Colore della scia, lo spicchio che precede quello acceso.
    ''' </summary>
    Public Property ProColoreAttivo1() As Color
        Get
            Return m_col_att1
        End Get
        Set(ByVal value As Color)
            m_col_att1 = value
            Me.Invalidate()
        End Set
    End Property
    '
    ''' <summary>
    ''' Colore di riempimento del centro della corona.
    ''' </summary>
    Public Property ProColoreSfondoCentrale() As Color
        Get
            Return m_col_sfc
        End Get
        Set(ByVal value As Color)
            m_col_sfc = value
            Me.Invalidate()
        End Set
    End Property
    '
    ''' <summary>
    ''' Spessore della corona.
    ''' </summary>
    Public Property ProDimensioneCorona() As DimCorona
        Get
            Return m_dim_cor
        End Get
        Set(ByVal value As DimCorona)
            m_dim_cor = value
            Me.Invalidate()
        End Set
    End Property
    '
    ''' <summary>
    ''' Numero di spicchi della corona (almeno 1).
    ''' </summary>
    Public Property ProNumeroPassi() As Integer
        Get
            Return m_num_pas
        End Get
        Set(ByVal value As Integer)
            m_num_pas = Math.Max(1, value)
            m_pas = m_pas Mod m_num_pas
            Me.Invalidate()
        End Set
    End Property
    '
    ''' <summary>
    ''' Spicchio acceso, preso modulo ProNumeroPassi; l'assegnazione ridisegna il controllo.
    ''' </summary>
    Public Property ProPasso() As Integer
        Get
            Return m_pas
        End Get
        Set(ByVal value As Integer)
            m_pas = value Mod m_num_pas
            If m_pas < 0 Then m_pas += m_num_pas
            Me.Invalidate()
        End Set
    End Property
    '
#End Region

#Region " disegno "
    '
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        '
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        '
        ' Corona lungo il bordo del controllo, così incornicia ciò che gli sta sopra al centro.
        Dim lw As Integer = Me.ClientSize.Width - 2
        Dim lh As Integer = Me.ClientSize.Height - 2
        If lw <= 2 OrElse lh <= 2 Then Exit Sub
        Dim x0 As Integer = 1
        Dim y0 As Integer = 1
        '
        ' Spicchi: angolo iniziale in alto, verso orario, con uno stacco tra uno e l'altro.
        Dim ang As Single = 360.0F / m_num_pas
        Dim stacco As Single = If(m_num_pas > 1, Math.Min(4.0F, ang / 4.0F), 0.0F)
        Dim spento As Color = If(Me.Enabled, SystemColors.ControlDark, SystemColors.ControlLight)
        Dim scia As Integer = (m_pas - 1 + m_num_pas) Mod m_num_pas
        For i As Integer = 0 To m_num_pas - 1
            Dim col As Color = spento
            If Me.Enabled Then
                If i = m_pas Then
                    col = m_col_att0
                ElseIf i = scia Then
                    col = m_col_att1
                End If
            End If
            Using b As New SolidBrush(col)
                g.FillPie(b, x0, y0, lw, lh, -90.0F + i * ang + stacco / 2.0F, ang - stacco)
            End Using
        Next
        '
        ' Centro: il suo diametro fissa lo spessore della corona.
        Dim fraz As Single
        Select Case m_dim_cor
            Case DimCorona.Piccola
                fraz = 0.75F
            Case DimCorona.Grande
                fraz = 0.4F
            Case Else
                fraz = 0.6F
        End Select
        Using b As New SolidBrush(m_col_sfc)
            g.FillEllipse(b, x0 + lw * (1.0F - fraz) / 2.0F, y0 + lh * (1.0F - fraz) / 2.0F, lw * fraz, lh * fraz)
        End Using
        '
    End Sub
    '
#End Region

End Class
