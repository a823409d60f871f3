''' <summary>
''' Pulsante dagli angoli tondi: una nicchia incassata attorno alla faccia, una smussatura chiara
''' sul bordo superiore della faccia e, a scelta, un'ombreggiatura a cupola.
''' </summary>
Public Class CtrTastoTondo
    Inherits Button

#Region " campi privati "
    '
    Private m_alt_smu As Integer
    ''' <summary>
    ''' Inset of the face inside the niche, in pixels; the setter keeps it at 0 or more, and OnPaint
    ''' also caps it at a quarter of each side.
    ''' </summary>
    Private m_nic As Integer
    ''' <summary>
    ''' When True, the face gets a vertical gradient instead of a flat fill of its base colour.
    ''' </summary>
    Private m_cup As Boolean
    '
#End Region

#Region " costruttore "
    '
    Public Sub New()
        MyBase.New()
        '
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        '
        m_alt_smu = 2
        m_nic = 4
        m_cup = True
        '
    End Sub
    '
#End Region

#Region " proprietà "
    '
    ''' <summary>
    ''' Altezza in pixel della smussatura chiara sul bordo della faccia.
    ''' </summary>
    Public Property AltezzaSmussatura() As Integer
        Get
            Return m_alt_smu
        End Get
        Set(ByVal value As Integer)
            ' Negative values become 0, and 0 makes OnPaint skip the bevel band entirely.
            m_alt_smu = Math.Max(0, value)
            Me.Invalidate()
        End Set
    End Property
    '
    ''' <summary>
    ''' Rientro in pixel della faccia rispetto al bordo della nicchia.
    ''' </summary>
    Public Property Nicchia() As Integer
        Get
            Return m_nic
        End Get
        Set(ByVal value As Integer)
            ' At 0 the face coincides with the niche outline.
            m_nic = Math.Max(0, value)
            Me.Invalidate()
        End Set
    End Property
    '
    ''' <summary>
    ''' Ombreggiatura a cupola della faccia.
    ''' </summary>
    Public Property Cupola() As Boolean
        Get
            Return m_cup
        End Get
        Set(ByVal value As Boolean)
            m_cup = value
            Me.Invalidate()
        End Set
    End Property
    '
#End Region

#Region " disegno "
    '
    ''' <summary>
    ''' Percorso di un rettangolo con angoli di raggio r.
    ''' </summary>
    Private Shared Function PercorsoTondo(rc As RectangleF, r As Single) As Drawing2D.GraphicsPath
        Dim p As New Drawing2D.GraphicsPath()
        ' The radius is kept between 1 and half the shorter side so the four corner arcs never
        ' overlap; with r = height / 2, as OnPaint passes, a 100x20 rectangle gets r = 10, d = 20
        ' and becomes a pill with semicircular ends.
        r = Math.Max(1.0F, Math.Min(r, Math.Min(rc.Width, rc.Height) / 2.0F))
        Dim d As Single = 2.0F * r
        ' Arcs go clockwise from the top-left corner; GraphicsPath joins consecutive arcs with
        ' straight edges, and CloseFigure adds the left edge.
        p.AddArc(rc.X, rc.Y, d, d, 180.0F, 90.0F)
        p.AddArc(rc.Right - d, rc.Y, d, d, 270.0F, 90.0F)
        p.AddArc(rc.Right - d, rc.Bottom - d, d, d, 0.0F, 90.0F)
        p.AddArc(rc.X, rc.Bottom - d, d, d, 90.0F, 90.0F)
        p.CloseFigure()
        Return p
    End Function
    '
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        '
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        '
        Dim sfondo As Color = If(Me.Parent IsNot Nothing, Me.Parent.BackColor, SystemColors.Control)
        ' The base OnPaint is never called, so the whole surface is painted here; clearing with
        ' the parent's colour makes the area outside the rounded shape blend with what surrounds
        ' the button.
        g.Clear(sfondo)
        '
        Dim rcn As New RectangleF(0.0F, 0.0F, Me.ClientSize.Width - 1, Me.ClientSize.Height - 1)
        ' Below 4 pixels on either side only the background is drawn.
        If rcn.Width < 4 OrElse rcn.Height < 4 Then Exit Sub
        Dim rcf As RectangleF = rcn
        ' The inset is limited to a quarter of each side so the face keeps at least half the size:
        ' a 40x20 client gives rcn 39x19, and with m_nic = 4 both insets stay 4, giving rcf 31x11
        ' at (4, 4).
        rcf.Inflate(-Math.Min(m_nic, CInt(rcn.Width / 4)), -Math.Min(m_nic, CInt(rcn.Height / 4)))
        '
        ' Nicchia incassata.
        Using pn As Drawing2D.GraphicsPath = PercorsoTondo(rcn, rcn.Height / 2.0F)
            ' Niche fill is 5% darker than the background, its outline 20% darker.
            Using b As New SolidBrush(ControlPaint.Dark(sfondo, 0.05F))
                g.FillPath(b, pn)
            End Using
            Using pen As New Pen(ControlPaint.Dark(sfondo, 0.2F))
                g.DrawPath(pen, pn)
            End Using
        End Using
        '
        ' Faccia, con cupola o piatta.
        Dim base As Color = If(Me.Enabled, Me.BackColor, SystemColors.ControlLight)
        Using pf As Drawing2D.GraphicsPath = PercorsoTondo(rcf, rcf.Height / 2.0F)
            If m_cup Then
                ' Top of the face is very light and the bottom 10% darker than the base, giving
                ' the dome look.
                Using b As New Drawing2D.LinearGradientBrush(rcf, ControlPaint.LightLight(base), ControlPaint.Dark(base, 0.1F), Drawing2D.LinearGradientMode.Vertical)
                    g.FillPath(b, pf)
                End Using
            Else
                Using b As New SolidBrush(base)
                    g.FillPath(b, pf)
                End Using
            End If
            ' The outline turns to the highlight colour while the button has focus, which is the
            ' only focus cue drawn.
            Using pen As New Pen(If(Me.Focused, SystemColors.Highlight, ControlPaint.Dark(base, 0.3F)))
                g.DrawPath(pen, pf)
            End Using
        End Using
        '
        ' Smussatura: fascia chiara lungo il bordo superiore della faccia.
        If m_alt_smu > 0 Then
            Dim rcs As RectangleF = rcf
            ' The band is inset by a quarter of the face height at each end to stay inside the
            ' rounded ends, moved 1 pixel below the outline, and no taller than half the face: for
            ' rcf 31x11 at (4, 4) and height 2 it is 25.5x2 at (6.75, 5).
            rcs.Inflate(-rcf.Height / 4.0F, 0.0F)
            rcs.Offset(0.0F, 1.0F)
            rcs.Height = Math.Min(m_alt_smu, rcf.Height / 2.0F)
            ' Alpha 140 of 255 lets the face colour show through the white.
            Using b As New SolidBrush(Color.FromArgb(140, Color.White))
                g.FillRectangle(b, rcs)
            End Using
        End If
        '
        ' Testo.
        Dim fl As TextFormatFlags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis
        Dim col As Color = If(Me.Enabled, Me.ForeColor, SystemColors.GrayText)
        ' The text is centred in the face rectangle rounded to whole pixels, on one line, with an
        ' ellipsis when it does not fit.
        TextRenderer.DrawText(g, Me.Text, Me.Font, Rectangle.Round(rcf), col, fl)
        '
    End Sub
    '
#End Region

End Class
