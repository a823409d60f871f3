''' <summary>
''' Sezione a tendina: una striscia di titolo alta 20 pixel (immagine facoltativa, testo, sfondo
''' sfumato da PanColoreSfondoTitolo0 a PanColoreSfondoTitolo1) sopra il contenuto. Un clic sul
''' titolo chiude la sezione alla sola striscia o la riapre all'altezza che aveva.
''' </summary>
Public Class CtrPanTendina
    Inherits Panel

#Region " costanti "
    '
    ''' <summary>
    ''' Altezza in pixel della striscia del titolo.
    ''' </summary>
    Private Const ALTEZZA_TITOLO As Integer = 20
    '
#End Region

#Region " campi privati "
    '
    Private m_tit As String
    Private m_img As Image
    Private m_col_tes As Color
    Private m_col_sf0 As Color
    Private m_col_sf1 As Color
    Private m_chiusa As Boolean
    Private m_alt_aperta As Integer
    '
#End Region

#Region " costruttore "
    '
    Public Sub New()
        MyBase.New()
        '
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        Me.Padding = New Padding(0, ALTEZZA_TITOLO, 0, 0)
        '
        m_tit = String.Empty
        m_img = Nothing
        m_col_tes = Color.Black
        m_col_sf0 = SystemColors.ActiveCaption
        m_col_sf1 = Color.White
        m_chiusa = False
        m_alt_aperta = 0
        '
    End Sub
    '
#End Region

#Region " proprietà "
    '
    ''' <summary>
    ''' Testo del titolo.
    ''' </summary>
    Public Property PanTitolo() As String
        Get
            Return m_tit
        End Get
        Set(ByVal value As String)
            m_tit = value
            Me.Invalidate()
        End Set
    End Property
    '
    ''' <summary>
    ''' Immagine a sinistra del titolo (Nothing per nessuna).
    ''' </summary>
    Public Property PanImmagine() As Image
        Get
            Return m_img
        End Get
        Set(ByVal value As Image)
            m_img = value
            Me.Invalidate()
        End Set
    End Property
    '
    ''' <summary>
    ''' Colore del testo del titolo.
    ''' </summary>
    Public Property PanColoreTestoTitolo() As Color
        Get
            Return m_col_tes
        End Get
        Set(ByVal value As Color)
            m_col_tes = value
            Me.Invalidate()
        End Set
    End Property
    '
    ''' <summary>
    ''' Colore dello sfondo del titolo a sinistra.
    ''' </summary>
    Public Property PanColoreSfondoTitolo0() As Color
        Get
            Return m_col_sf0
        End Get
        Set(ByVal value As Color)
            m_col_sf0 = value
            Me.Invalidate()
        End Set
    End Property
    '
    ''' <summary>
    ''' Colore dello sfondo del titolo a destra.
    ''' </summary>
    Public Property PanColoreSfondoTitolo1() As Color
        Get
            Return m_col_sf1
        End Get
        Set(ByVal value As Color)
            m_col_sf1 = value
            Me.Invalidate()
        End Set
    End Property
    '
#End Region

#Region " disegno e clic sul titolo "
    '
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        '
        Dim rt As New Rectangle(0, 0, Me.Width, ALTEZZA_TITOLO)
        If rt.Width <= 0 Then Exit Sub
        Using br As New Drawing2D.LinearGradientBrush(rt, m_col_sf0, m_col_sf1, Drawing2D.LinearGradientMode.Horizontal)
            e.Graphics.FillRectangle(br, rt)
        End Using
        '
        Dim xt As Integer = 4
        If m_img IsNot Nothing Then
            Dim hi As Integer = ALTEZZA_TITOLO - 4
            e.Graphics.DrawImage(m_img, New Rectangle(2, 2, hi, hi))
            xt += hi + 2
        End If
        '
        ' segno della tendina: meno se aperta, più se chiusa
        Dim segno As String = If(m_chiusa, "+", "-")
        Dim rs As New Rectangle(Me.Width - ALTEZZA_TITOLO, 0, ALTEZZA_TITOLO, ALTEZZA_TITOLO)
        Dim rtes As New Rectangle(xt, 0, Math.Max(0, rs.Left - xt), ALTEZZA_TITOLO)
        Dim fl As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine
        Using fnt As New Font(Me.Font, FontStyle.Bold)
            TextRenderer.DrawText(e.Graphics, m_tit, fnt, rtes, m_col_tes, fl Or TextFormatFlags.Left)
            TextRenderer.DrawText(e.Graphics, segno, fnt, rs, m_col_tes, fl Or TextFormatFlags.HorizontalCenter)
        End Using
    End Sub
    '
    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        If e.Button <> MouseButtons.Left OrElse e.Y >= ALTEZZA_TITOLO Then Exit Sub
        If m_chiusa Then
            m_chiusa = False
            Me.Height = m_alt_aperta
        Else
            m_alt_aperta = Me.Height
            m_chiusa = True
            Me.Height = ALTEZZA_TITOLO
        End If
        Me.Invalidate()
    End Sub
    '
#End Region

End Class
