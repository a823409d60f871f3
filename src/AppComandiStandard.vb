' Collects input helpers and ready-made commands for a CtrMiniCad control. The Dati classes hold
' one to four points, each filled by a mouse click, a double click or typed "x y" text, optionally
' passed through a transform supplied by the owner, and they draw dashed previews while the mouse
' moves. Every input method answers with an AppComando.Risposta: the overloads that take a prompt
' text tric ask info for the next datum and return DatoAccettato, while the others close input
' with DatiCompleti. The command classes gather their points through AppComando steps and, in
' OnEsegui, pass the collected coordinates to the control's view, node or selection methods.
Imports MideVan.Geometria2d

Public Module AppComandiStandard
#Region "Dati"
    ''' <summary>
    ''' Holds a single point. m_dc chooses which mouse family may set it: while it is False only the
    ''' CadMouseClick overloads act, while it is True only the CadDoubleClick overloads act. Typed
    ''' input through KeyDown is accepted in both modes.
    ''' </summary>
    Public Class DatiPuntoCad
        ''' <summary>
        ''' The collected point. It starts at G2dPunto.Zero and is replaced by each accepted click
        ''' and each typed entry.
        ''' </summary>
        Private m_p0 As G2dPunto
        Private m_dc As Boolean
        ''' <summary>
        ''' Optional transform for clicked points. When it is Nothing, the trapped point is stored
        ''' unchanged.
        ''' </summary>
        Private m_dmpm As Deleg.FunG2dPunto
        ''' <summary>
        ''' Optional transform for typed points, applied once both coordinates have been parsed.
        ''' </summary>
        Private m_dmpt As Deleg.FunG2dPunto
        ''' <summary>
        ''' Both transforms start as Nothing, so points are stored exactly as received until a
        ''' setter is used.
        ''' </summary>
        Public Sub New(ByVal dc As Boolean)
            m_dc = dc
            m_p0 = G2dPunto.Zero
            m_dmpm = Nothing
            m_dmpt = Nothing
        End Sub
        ''' <summary>
        ''' Returns the last stored point. Reading it before any accepted input yields
        ''' G2dPunto.Zero.
        ''' </summary>
        Public ReadOnly Property PuntoReale As G2dPunto
            Get
                Return m_p0
            End Get
        End Property
        ''' <summary>
        ''' Setting a transform affects later clicks only. A point that is already stored is not
        ''' transformed again.
        ''' </summary>
        Public WriteOnly Property TrasformaPuntoDaMouse As Deleg.FunG2dPunto
            Set(ByVal dmpm As Deleg.FunG2dPunto)
                m_dmpm = dmpm
            End Set
        End Property
        Public WriteOnly Property TrasformaPuntoDaTastiera As Deleg.FunG2dPunto
            Set(ByVal dmpt As Deleg.FunG2dPunto)
                m_dmpt = dmpt
            End Set
        End Property
        ''' <summary>
        ''' Single-click path for the last datum. It answers DatoIgnorato while m_dc is True, so
        ''' single clicks cannot complete an instance that was built for double clicks.
        ''' </summary>
        Public Function CadMouseClick(ByVal nome As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If m_dc Then Return AppComando.Risposta.DatoIgnorato
            ' This is a reference comparison: an event from any other sender, even another
            ' CtrMiniCad, is ignored and m_p0 is left untouched.
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            ' The trapped point goes through m_dmpm when one is set; otherwise it is stored as
            ' delivered by the event.
            If m_dmpm IsNot Nothing Then
                m_p0 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_p0 = e.TrappolaPuntoReale
            End If
            ' No further datum is requested, and DatiCompleti tells the caller that input is
            ' finished.
            Return AppComando.Risposta.DatiCompleti
        End Function
        ''' <summary>
        ''' Intermediate single-click step. It stores the point the same way as the overload above,
        ''' then asks info for the next datum using tric as the prompt and answers DatoAccettato.
        ''' </summary>
        Public Function CadMouseClick(ByVal nome As String, ByVal tric As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If m_dc Then Return AppComando.Risposta.DatoIgnorato
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            If m_dmpm IsNot Nothing Then
                m_p0 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_p0 = e.TrappolaPuntoReale
            End If
            ' The next request is issued only after m_p0 already holds the new point.
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        ''' <summary>
        ''' Double-click counterpart of CadMouseClick. The m_dc test is inverted, so for a given
        ''' instance only one of the two mouse families can ever store the point.
        ''' </summary>
        Public Function CadDoubleClick(ByVal nome As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If Not m_dc Then Return AppComando.Risposta.DatoIgnorato
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            ' The same transform rule as for single clicks applies: m_dmpm is used when set,
            ' otherwise the trapped point is kept as is.
            If m_dmpm IsNot Nothing Then
                m_p0 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_p0 = e.TrappolaPuntoReale
            End If
            Return AppComando.Risposta.DatiCompleti
        End Function
        ''' <summary>
        ''' Intermediate double-click step: stores the point, prompts with tric and answers
        ''' DatoAccettato.
        ''' </summary>
        Public Function CadDoubleClick(ByVal nome As String, ByVal tric As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If Not m_dc Then Return AppComando.Risposta.DatoIgnorato
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            If m_dmpm IsNot Nothing Then
                m_p0 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_p0 = e.TrappolaPuntoReale
            End If
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        ''' <summary>
        ''' Typed final step. Keys other than Enter are ignored, so the text is parsed only when the
        ''' user confirms. Example with sep {" ", ","}: "12.5 3" splits into two tokens and stores
        ''' (12.5, 3) before m_dmpt runs. How the decimal mark is read depends on the current
        ''' culture that Double.Parse uses.
        ''' </summary>
        Public Function KeyDown(ByVal nome As String, ByVal sep As Char(), ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String) As AppComando.Risposta
            If e.KeyCode <> Keys.Enter Then Return AppComando.Risposta.DatoIgnorato
            ' RemoveEmptyEntries drops the empty pieces left by leading, trailing or repeated
            ' separators, so "  4   7 " still gives exactly two tokens.
            Dim t As String() = txt.Split(sep, StringSplitOptions.RemoveEmptyEntries)
            ' One value, three values or empty text all answer DatoErrato; for example, "1 2 3"
            ' gives three tokens.
            If t.Length <> 2 Then Return AppComando.Risposta.DatoErrato
            ' A token that is not a number makes Double.Parse throw, and the exception is turned
            ' into DatoErrato instead of escaping to the caller.
            Try
                m_p0.x = Double.Parse(t(0))
                m_p0.y = Double.Parse(t(1))
            Catch ex As Exception
                Return AppComando.Risposta.DatoErrato
            End Try
            ' The keyboard transform runs only after both coordinates are in place, so it always
            ' receives the whole typed point.
            If m_dmpt IsNot Nothing Then m_p0 = m_dmpt(m_p0)
            Return AppComando.Risposta.DatiCompleti
        End Function
        ''' <summary>
        ''' Intermediate typed step. It parses the text with the same rules as above, applies
        ''' m_dmpt, then prompts for the next datum with tric and answers DatoAccettato.
        ''' </summary>
        Public Function KeyDown(ByVal nome As String, ByVal tric As String, ByVal sep As Char(), ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String) As AppComando.Risposta
            If e.KeyCode <> Keys.Enter Then Return AppComando.Risposta.DatoIgnorato
            Dim t As String() = txt.Split(sep, StringSplitOptions.RemoveEmptyEntries)
            If t.Length <> 2 Then Return AppComando.Risposta.DatoErrato
            Try
                m_p0.x = Double.Parse(t(0))
                m_p0.y = Double.Parse(t(1))
            Catch ex As Exception
                Return AppComando.Risposta.DatoErrato
            End Try
            ' The transform runs before the prompt, so the stored point is final when the next
            ' datum is requested.
            If m_dmpt IsNot Nothing Then m_p0 = m_dmpt(m_p0)
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
    End Class
    ''' <summary>
    ''' Collects two opposite corners, m_p0 then m_p1, by click or typed text, and draws a dashed
    ''' rectangle from the first corner to the cursor while the second corner is pending. m_ap adds
    ''' a hatched fill to that preview. Callers that read PuntoRealeInfSin and PuntoRealeSupDes do
    ''' not depend on the order in which the corners were entered.
    ''' </summary>
    Public Class DatiRettangoloCad
        Private m_p0 As G2dPunto
        Private m_p1 As G2dPunto
        Private m_ap As Boolean
        Private m_dmpm As Deleg.FunG2dPunto
        Private m_dmpt As Deleg.FunG2dPunto
        ''' <summary>
        ''' Drawing supplied by the owner. CadMouseMove1 calls it after the redraw and before the
        ''' rectangle, so the rectangle is painted over whatever it draws.
        ''' </summary>
        Private m_dcmm1 As Deleg.SubCadMouseMove
        ''' <summary>
        ''' m_ap is fixed for the life of the instance, because no member changes it afterwards.
        ''' </summary>
        Public Sub New(ByVal ap As Boolean)
            m_ap = ap
            m_p0 = G2dPunto.Zero
            m_p1 = G2dPunto.Zero
            m_dmpm = Nothing
            m_dmpt = Nothing
            m_dcmm1 = Nothing
        End Sub
        Public ReadOnly Property PuntoReale0 As G2dPunto
            Get
                Return m_p0
            End Get
        End Property
        Public ReadOnly Property PuntoReale1 As G2dPunto
            Get
                Return m_p1
            End Get
        End Property
        ''' <summary>
        ''' Normalises the two corners per axis. Example: p0 (5, 1) and p1 (2, 4) give (2, 1) here
        ''' and (5, 4) from PuntoRealeSupDes, whichever corner was entered first.
        ''' </summary>
        Public ReadOnly Property PuntoRealeInfSin As G2dPunto
            Get
                ' Math.Min works on each axis separately, so the result need not be either of the
                ' two entered points.
                Dim p As New G2dPunto(Math.Min(m_p0.x, m_p1.x), Math.Min(m_p0.y, m_p1.y))
                Return p
            End Get
        End Property
        ''' <summary>
        ''' Per-axis maximum of the two corners, paired with PuntoRealeInfSin; equal corners make
        ''' both properties return the same point.
        ''' </summary>
        Public ReadOnly Property PuntoRealeSupDes As G2dPunto
            Get
                Dim p As New G2dPunto(Math.Max(m_p0.x, m_p1.x), Math.Max(m_p0.y, m_p1.y))
                Return p
            End Get
        End Property
        Public WriteOnly Property TrasformaPuntoDaMouse As Deleg.FunG2dPunto
            Set(ByVal dmpm As Deleg.FunG2dPunto)
                m_dmpm = dmpm
            End Set
        End Property
        Public WriteOnly Property TrasformaPuntoDaTastiera As Deleg.FunG2dPunto
            Set(ByVal dmpt As Deleg.FunG2dPunto)
                m_dmpt = dmpt
            End Set
        End Property
        Public WriteOnly Property DisegnoInCadMouseMove1 As Deleg.SubCadMouseMove
            Set(ByVal dcmm As Deleg.SubCadMouseMove)
                m_dcmm1 = dcmm
            End Set
        End Property
        ''' <summary>
        ''' First-corner step. No overload of it finishes input, because a rectangle always needs a
        ''' second corner; it always prompts with tric.
        ''' </summary>
        Public Function CadMouseClick0(ByVal nome As String, ByVal tric As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            ' Clicks from other senders are ignored here as in every handler of these classes.
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            If m_dmpm IsNot Nothing Then
                m_p0 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_p0 = e.TrappolaPuntoReale
            End If
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        ''' <summary>
        ''' Second corner as the last datum: stores m_p1 and answers DatiCompleti without prompting.
        ''' </summary>
        Public Function CadMouseClick1(ByVal nome As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            If m_dmpm IsNot Nothing Then
                m_p1 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_p1 = e.TrappolaPuntoReale
            End If
            Return AppComando.Risposta.DatiCompleti
        End Function
        ''' <summary>
        ''' Second corner when more data follow: stores m_p1, prompts with tric and answers
        ''' DatoAccettato.
        ''' </summary>
        Public Function CadMouseClick1(ByVal nome As String, ByVal tric As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            If m_dmpm IsNot Nothing Then
                m_p1 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_p1 = e.TrappolaPuntoReale
            End If
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        ''' <summary>
        ''' Live preview while the second corner is pending. It clears earlier graphics with
        ''' CadFormRidisegna, lets the owner delegate draw, then draws a 2-pixel dashed rectangle
        ''' with round caps from the first corner to the cursor. It always answers DatoIgnorato, so
        ''' moving the mouse never stores a point.
        ''' </summary>
        Public Function CadMouseMove1(ByVal mcd As CtrMiniCad, ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            ' Redrawing first removes the rectangle left by the previous move; without it every
            ' mouse move would leave a trail of outlines.
            mcd.CadFormRidisegna()
            If m_dcmm1 IsNot Nothing Then m_dcmm1(sender, e)
            ' m_p0 is in real coordinates, so it is converted to form pixels to match the cursor
            ' point used as the opposite corner.
            Dim p0 As Drawing.Point = mcd.CadPuntoFormDaReale(m_p0.x, m_p0.y)
            ' The moving corner is the trapped mouse point in form pixels as delivered by the
            ' event; m_dmpm is not applied to it.
            Dim p1 As Drawing.Point = e.TrappolaPuntoMouse
            ' The pen and brush are GDI+ objects created on each move and disposed right after
            ' drawing, which releases their handles on every event.
            Dim penna As New Drawing.Pen(Drawing.Color.Black, 2.0F)
            penna.DashStyle = Drawing2D.DashStyle.Dash
            penna.SetLineCap(Drawing2D.LineCap.Round, Drawing2D.LineCap.Round, Drawing2D.DashCap.Flat)
            If m_ap Then
                ' A 25 percent hatch, black on a transparent background, leaves the drawing under
                ' the rectangle partly visible.
                Dim pennello As Drawing.Brush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent25, Drawing.Color.Black, Drawing.Color.Transparent)
                mcd.CadFormRettangolo(p0, p1, penna, pennello)
                pennello.Dispose()
            Else
                mcd.CadFormRettangolo(p0, p1, penna)
            End If
            penna.Dispose()
            ' DatoIgnorato reports the move without storing any datum.
            Return AppComando.Risposta.DatoIgnorato
        End Function
        ''' <summary>
        ''' Typed first corner. It reacts to Enter only, requires two tokens, applies m_dmpt if set,
        ''' then prompts with tric.
        ''' </summary>
        Public Function KeyDown0(ByVal nome As String, ByVal tric As String, ByVal sep As Char(), ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String) As AppComando.Risposta
            If e.KeyCode <> Keys.Enter Then Return AppComando.Risposta.DatoIgnorato
            Dim t As String() = txt.Split(sep, StringSplitOptions.RemoveEmptyEntries)
            If t.Length <> 2 Then Return AppComando.Risposta.DatoErrato
            Try
                m_p0.x = Double.Parse(t(0))
                m_p0.y = Double.Parse(t(1))
            Catch ex As Exception
                Return AppComando.Risposta.DatoErrato
            End Try
            ' The transform is applied to the complete point, after both coordinates are parsed.
            If m_dmpt IsNot Nothing Then m_p0 = m_dmpt(m_p0)
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        ''' <summary>
        ''' Typed second corner as the last datum; a correct entry answers DatiCompleti.
        ''' </summary>
        Public Function KeyDown1(ByVal nome As String, ByVal sep As Char(), ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String) As AppComando.Risposta
            If e.KeyCode <> Keys.Enter Then Return AppComando.Risposta.DatoIgnorato
            Dim t As String() = txt.Split(sep, StringSplitOptions.RemoveEmptyEntries)
            If t.Length <> 2 Then Return AppComando.Risposta.DatoErrato
            Try
                m_p1.x = Double.Parse(t(0))
                m_p1.y = Double.Parse(t(1))
            Catch ex As Exception
                Return AppComando.Risposta.DatoErrato
            End Try
            If m_dmpt IsNot Nothing Then m_p1 = m_dmpt(m_p1)
            Return AppComando.Risposta.DatiCompleti
        End Function
        ''' <summary>
        ''' Typed second corner when further data follow; a correct entry prompts with tric.
        ''' </summary>
        Public Function KeyDown1(ByVal nome As String, ByVal tric As String, ByVal sep As Char(), ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String) As AppComando.Risposta
            If e.KeyCode <> Keys.Enter Then Return AppComando.Risposta.DatoIgnorato
            Dim t As String() = txt.Split(sep, StringSplitOptions.RemoveEmptyEntries)
            If t.Length <> 2 Then Return AppComando.Risposta.DatoErrato
            Try
                m_p1.x = Double.Parse(t(0))
                m_p1.y = Double.Parse(t(1))
            Catch ex As Exception
                Return AppComando.Risposta.DatoErrato
            End Try
            If m_dmpt IsNot Nothing Then m_p1 = m_dmpt(m_p1)
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
    End Class
    ''' <summary>
    ''' Collects a start point m_p0 and an end point m_p1 with the same click and text rules as
    ''' DatiRettangoloCad, but previews a dashed line instead of a rectangle. m_fi and m_ff choose
    ''' arrow heads at the start and at the end of that line.
    ''' </summary>
    Public Class DatiSegmentoCad
        Private m_p0 As G2dPunto
        Private m_p1 As G2dPunto
        Private m_fi As Boolean
        Private m_ff As Boolean
        Private m_dmpm As Deleg.FunG2dPunto
        Private m_dmpt As Deleg.FunG2dPunto
        ''' <summary>
        ''' Owner drawing, called in CadMouseMove1 before the segment is drawn.
        ''' </summary>
        Private m_dcmm1 As Deleg.SubCadMouseMove
        Public Sub New(ByVal fi As Boolean, ByVal ff As Boolean)
            m_fi = fi
            m_ff = ff
            m_p0 = G2dPunto.Zero
            m_p1 = G2dPunto.Zero
            m_dmpm = Nothing
            m_dmpt = Nothing
            m_dcmm1 = Nothing
        End Sub
        ''' <summary>
        ''' The points are returned in entry order, with no normalisation.
        ''' </summary>
        Public ReadOnly Property PuntoRealeIni As G2dPunto
            Get
                Return m_p0
            End Get
        End Property
        Public ReadOnly Property PuntoRealeFin As G2dPunto
            Get
                Return m_p1
            End Get
        End Property
        Public WriteOnly Property TrasformaPuntoDaMouse As Deleg.FunG2dPunto
            Set(ByVal dmpm As Deleg.FunG2dPunto)
                m_dmpm = dmpm
            End Set
        End Property
        Public WriteOnly Property TrasformaPuntoDaTastiera As Deleg.FunG2dPunto
            Set(ByVal dmpt As Deleg.FunG2dPunto)
                m_dmpt = dmpt
            End Set
        End Property
        Public WriteOnly Property DisegnoInCadMouseMove1 As Deleg.SubCadMouseMove
            Set(ByVal dcmm As Deleg.SubCadMouseMove)
                m_dcmm1 = dcmm
            End Set
        End Property
        ''' <summary>
        ''' Start-point step. It always prompts with tric, since a segment needs a second point.
        ''' </summary>
        Public Function CadMouseClick0(ByVal nome As String, ByVal tric As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            If m_dmpm IsNot Nothing Then
                m_p0 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_p0 = e.TrappolaPuntoReale
            End If
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        ''' <summary>
        ''' End point as the last datum: stores m_p1 and answers DatiCompleti.
        ''' </summary>
        Public Function CadMouseClick1(ByVal nome As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            If m_dmpm IsNot Nothing Then
                m_p1 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_p1 = e.TrappolaPuntoReale
            End If
            Return AppComando.Risposta.DatiCompleti
        End Function
        ''' <summary>
        ''' End point when further data follow: stores m_p1, prompts with tric and answers
        ''' DatoAccettato.
        ''' </summary>
        Public Function CadMouseClick1(ByVal nome As String, ByVal tric As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            If m_dmpm IsNot Nothing Then
                m_p1 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_p1 = e.TrappolaPuntoReale
            End If
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        ''' <summary>
        ''' Segment preview. It redraws, runs the owner drawing, then draws a 4-pixel dashed line
        ''' from the start point, converted to form pixels, to the raw cursor point. It always
        ''' answers DatoIgnorato.
        ''' </summary>
        Public Function CadMouseMove1(ByVal mcd As CtrMiniCad, ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            mcd.CadFormRidisegna()
            If m_dcmm1 IsNot Nothing Then m_dcmm1(sender, e)
            Dim p0 As Drawing.Point = mcd.CadPuntoFormDaReale(m_p0.x, m_p0.y)
            Dim p1 As Drawing.Point = e.TrappolaPuntoMouse
            Dim penna As New Drawing.Pen(Drawing.Color.Black, 4.0F)
            penna.DashStyle = Drawing2D.DashStyle.Dash
            ' Both caps default to Flat, and each flag switches its own end to ArrowAnchor
            ' independently. Example: with m_fi False and m_ff True the line starts flat and ends
            ' in an arrow at the cursor.
            Dim ls As Drawing2D.LineCap = Drawing2D.LineCap.Flat
            If m_fi Then ls = Drawing2D.LineCap.ArrowAnchor
            Dim le As Drawing2D.LineCap = Drawing2D.LineCap.Flat
            If m_ff Then le = Drawing2D.LineCap.ArrowAnchor
            penna.SetLineCap(ls, le, Drawing2D.DashCap.Flat)
            mcd.CadFormLinea(p0, p1, penna)
            ' The pen is created on each move and disposed as soon as the line is drawn.
            penna.Dispose()
            Return AppComando.Risposta.DatoIgnorato
        End Function
        ''' <summary>
        ''' Typed start point, parsed with the same rules as every other KeyDown method here.
        ''' </summary>
        Public Function KeyDown0(ByVal nome As String, ByVal tric As String, ByVal sep As Char(), ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String) As AppComando.Risposta
            If e.KeyCode <> Keys.Enter Then Return AppComando.Risposta.DatoIgnorato
            Dim t As String() = txt.Split(sep, StringSplitOptions.RemoveEmptyEntries)
            If t.Length <> 2 Then Return AppComando.Risposta.DatoErrato
            Try
                m_p0.x = Double.Parse(t(0))
                m_p0.y = Double.Parse(t(1))
            Catch ex As Exception
                Return AppComando.Risposta.DatoErrato
            End Try
            If m_dmpt IsNot Nothing Then m_p0 = m_dmpt(m_p0)
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        ''' <summary>
        ''' Typed end point as the last datum; a correct entry answers DatiCompleti.
        ''' </summary>
        Public Function KeyDown1(ByVal nome As String, ByVal sep As Char(), ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String) As AppComando.Risposta
            If e.KeyCode <> Keys.Enter Then Return AppComando.Risposta.DatoIgnorato
            Dim t As String() = txt.Split(sep, StringSplitOptions.RemoveEmptyEntries)
            If t.Length <> 2 Then Return AppComando.Risposta.DatoErrato
            Try
                m_p1.x = Double.Parse(t(0))
                m_p1.y = Double.Parse(t(1))
            Catch ex As Exception
                Return AppComando.Risposta.DatoErrato
            End Try
            If m_dmpt IsNot Nothing Then m_p1 = m_dmpt(m_p1)
            Return AppComando.Risposta.DatiCompleti
        End Function
        ''' <summary>
        ''' Typed end point when further data follow; a correct entry prompts with tric.
        ''' </summary>
        Public Function KeyDown1(ByVal nome As String, ByVal tric As String, ByVal sep As Char(), ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String) As AppComando.Risposta
            If e.KeyCode <> Keys.Enter Then Return AppComando.Risposta.DatoIgnorato
            Dim t As String() = txt.Split(sep, StringSplitOptions.RemoveEmptyEntries)
            If t.Length <> 2 Then Return AppComando.Risposta.DatoErrato
            Try
                m_p1.x = Double.Parse(t(0))
                m_p1.y = Double.Parse(t(1))
            Catch ex As Exception
                Return AppComando.Risposta.DatoErrato
            End Try
            If m_dmpt IsNot Nothing Then m_p1 = m_dmpt(m_p1)
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
    End Class
    ''' <summary>
    ''' Combines both collectors into one sequence of four points: rectangle corners m_r0 and m_r1,
    ''' then segment start m_s0 and end m_s1. Each point has its own numbered click and key methods,
    ''' and three move handlers cover the steps after m_r0, m_r1 and m_s0. Only the methods for m_s1
    ''' have overloads that finish with DatiCompleti; all the others always prompt for more.
    ''' </summary>
    Public Class DatiRettangoloSegmentoCad
        Private m_r0 As G2dPunto
        Private m_r1 As G2dPunto
        Private m_s0 As G2dPunto
        Private m_s1 As G2dPunto
        Private m_ap As Boolean
        Private m_fi As Boolean
        Private m_ff As Boolean
        Private m_dmpm As Deleg.FunG2dPunto
        Private m_dmpt As Deleg.FunG2dPunto
        ''' <summary>
        ''' Owner drawing hooks for the three preview steps: m_dcmm1 while the second corner is
        ''' pending, m_dcmm2 in CadMouseMove2, and m_dcmm3 while the segment end is pending.
        ''' </summary>
        Private m_dcmm1 As Deleg.SubCadMouseMove
        Private m_dcmm2 As Deleg.SubCadMouseMove
        Private m_dcmm3 As Deleg.SubCadMouseMove
        Public Sub New(ByVal ap As Boolean, ByVal fi As Boolean, ByVal ff As Boolean)
            m_ap = ap
            m_fi = fi
            m_ff = ff
            m_r0 = G2dPunto.Zero
            m_r1 = G2dPunto.Zero
            m_s0 = G2dPunto.Zero
            m_s1 = G2dPunto.Zero
            m_dmpm = Nothing
            m_dmpt = Nothing
            m_dcmm1 = Nothing
            m_dcmm2 = Nothing
            m_dcmm3 = Nothing
        End Sub
        Public ReadOnly Property PuntoReale0 As G2dPunto
            Get
                Return m_r0
            End Get
        End Property
        Public ReadOnly Property PuntoReale1 As G2dPunto
            Get
                Return m_r1
            End Get
        End Property
        ''' <summary>
        ''' PuntoReale2 and PuntoRealeIni both return m_s0, and PuntoReale3 and PuntoRealeFin both
        ''' return m_s1.
        ''' </summary>
        Public ReadOnly Property PuntoReale2 As G2dPunto
            Get
                Return m_s0
            End Get
        End Property
        Public ReadOnly Property PuntoReale3 As G2dPunto
            Get
                Return m_s1
            End Get
        End Property
        ''' <summary>
        ''' The normalised bounds use only the rectangle corners; the segment points never affect
        ''' them.
        ''' </summary>
        Public ReadOnly Property PuntoRealeInfSin As G2dPunto
            Get
                Dim p As New G2dPunto(Math.Min(m_r0.x, m_r1.x), Math.Min(m_r0.y, m_r1.y))
                Return p
            End Get
        End Property
        Public ReadOnly Property PuntoRealeSupDes As G2dPunto
            Get
                Dim p As New G2dPunto(Math.Max(m_r0.x, m_r1.x), Math.Max(m_r0.y, m_r1.y))
                Return p
            End Get
        End Property
        Public ReadOnly Property PuntoRealeIni As G2dPunto
            Get
                Return m_s0
            End Get
        End Property
        Public ReadOnly Property PuntoRealeFin As G2dPunto
            Get
                Return m_s1
            End Get
        End Property
        Public WriteOnly Property TrasformaPuntoDaMouse As Deleg.FunG2dPunto
            Set(ByVal dmpm As Deleg.FunG2dPunto)
                m_dmpm = dmpm
            End Set
        End Property
        Public WriteOnly Property TrasformaPuntoDaTastiera As Deleg.FunG2dPunto
            Set(ByVal dmpt As Deleg.FunG2dPunto)
                m_dmpt = dmpt
            End Set
        End Property
        Public WriteOnly Property DisegnoInCadMouseMove1 As Deleg.SubCadMouseMove
            Set(ByVal dcmm As Deleg.SubCadMouseMove)
                m_dcmm1 = dcmm
            End Set
        End Property
        Public WriteOnly Property DisegnoInCadMouseMove2 As Deleg.SubCadMouseMove
            Set(ByVal dcmm As Deleg.SubCadMouseMove)
                m_dcmm2 = dcmm
            End Set
        End Property
        Public WriteOnly Property DisegnoInCadMouseMove3 As Deleg.SubCadMouseMove
            Set(ByVal dcmm As Deleg.SubCadMouseMove)
                m_dcmm3 = dcmm
            End Set
        End Property
        ''' <summary>
        ''' The numbered click methods store m_r0, m_r1, m_s0 and m_s1 in turn, each after the same
        ''' sender check and optional m_dmpm transform.
        ''' </summary>
        Public Function CadMouseClick0(ByVal nome As String, ByVal tric As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            If m_dmpm IsNot Nothing Then
                m_r0 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_r0 = e.TrappolaPuntoReale
            End If
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        Public Function CadMouseClick1(ByVal nome As String, ByVal tric As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            If m_dmpm IsNot Nothing Then
                m_r1 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_r1 = e.TrappolaPuntoReale
            End If
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        Public Function CadMouseClick2(ByVal nome As String, ByVal tric As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            If m_dmpm IsNot Nothing Then
                m_s0 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_s0 = e.TrappolaPuntoReale
            End If
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        Public Function CadMouseClick3(ByVal nome As String, ByVal tric As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            If m_dmpm IsNot Nothing Then
                m_s1 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_s1 = e.TrappolaPuntoReale
            End If
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        ''' <summary>
        ''' Final clicked datum: stores m_s1 and answers DatiCompleti without prompting.
        ''' </summary>
        Public Function CadMouseClick3(ByVal nome As String, ByVal info As IAppInfoComandi, ByVal mcd As CtrMiniCad, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            If m_dmpm IsNot Nothing Then
                m_s1 = m_dmpm(e.TrappolaPuntoReale)
            Else
                m_s1 = e.TrappolaPuntoReale
            End If
            Return AppComando.Risposta.DatiCompleti
        End Function
        ''' <summary>
        ''' Rectangle preview from m_r0, using the same pen, caps and hatch rule as
        ''' DatiRettangoloCad.CadMouseMove1.
        ''' </summary>
        Public Function CadMouseMove1(ByVal mcd As CtrMiniCad, ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            mcd.CadFormRidisegna()
            If m_dcmm1 IsNot Nothing Then m_dcmm1(sender, e)
            Dim p0 As Drawing.Point = mcd.CadPuntoFormDaReale(m_r0.x, m_r0.y)
            Dim p1 As Drawing.Point = e.TrappolaPuntoMouse
            Dim penna As New Drawing.Pen(Drawing.Color.Black, 2.0F)
            penna.DashStyle = Drawing2D.DashStyle.Dash
            penna.SetLineCap(Drawing2D.LineCap.Round, Drawing2D.LineCap.Round, Drawing2D.DashCap.Flat)
            If m_ap Then
                Dim pennello As Drawing.Brush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent25, Drawing.Color.Black, Drawing.Color.Transparent)
                mcd.CadFormRettangolo(p0, p1, penna, pennello)
                pennello.Dispose()
            Else
                mcd.CadFormRettangolo(p0, p1, penna)
            End If
            penna.Dispose()
            Return AppComando.Risposta.DatoIgnorato
        End Function
        ''' <summary>
        ''' This step has no preview of its own: it only redraws and lets m_dcmm2 draw.
        ''' </summary>
        Public Function CadMouseMove2(ByVal mcd As CtrMiniCad, ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            mcd.CadFormRidisegna()
            If m_dcmm2 IsNot Nothing Then m_dcmm2(sender, e)
            Return AppComando.Risposta.DatoIgnorato
        End Function
        ''' <summary>
        ''' Segment preview from m_s0, using the same pen and caps as DatiSegmentoCad.CadMouseMove1.
        ''' </summary>
        Public Function CadMouseMove3(ByVal mcd As CtrMiniCad, ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) As AppComando.Risposta
            If sender IsNot mcd Then Return AppComando.Risposta.DatoIgnorato
            mcd.CadFormRidisegna()
            If m_dcmm3 IsNot Nothing Then m_dcmm3(sender, e)
            Dim p0 As Drawing.Point = mcd.CadPuntoFormDaReale(m_s0.x, m_s0.y)
            Dim p1 As Drawing.Point = e.TrappolaPuntoMouse
            Dim penna As New Drawing.Pen(Drawing.Color.Black, 4.0F)
            penna.DashStyle = Drawing2D.DashStyle.Dash
            Dim ls As Drawing2D.LineCap = Drawing2D.LineCap.Flat
            If m_fi Then ls = Drawing2D.LineCap.ArrowAnchor
            Dim le As Drawing2D.LineCap = Drawing2D.LineCap.Flat
            If m_ff Then le = Drawing2D.LineCap.ArrowAnchor
            penna.SetLineCap(ls, le, Drawing2D.DashCap.Flat)
            mcd.CadFormLinea(p0, p1, penna)
            penna.Dispose()
            Return AppComando.Risposta.DatoIgnorato
        End Function
        ''' <summary>
        ''' KeyDown0 to KeyDown3 fill m_r0, m_r1, m_s0 and m_s1 in turn with the shared parsing
        ''' rules; only the second KeyDown3 overload ends input.
        ''' </summary>
        Public Function KeyDown0(ByVal nome As String, ByVal tric As String, ByVal sep As Char(), ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String) As AppComando.Risposta
            If e.KeyCode <> Keys.Enter Then Return AppComando.Risposta.DatoIgnorato
            Dim t As String() = txt.Split(sep, StringSplitOptions.RemoveEmptyEntries)
            If t.Length <> 2 Then Return AppComando.Risposta.DatoErrato
            Try
                m_r0.x = Double.Parse(t(0))
                m_r0.y = Double.Parse(t(1))
            Catch ex As Exception
                Return AppComando.Risposta.DatoErrato
            End Try
            If m_dmpt IsNot Nothing Then m_r0 = m_dmpt(m_r0)
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        Public Function KeyDown1(ByVal nome As String, ByVal tric As String, ByVal sep As Char(), ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String) As AppComando.Risposta
            If e.KeyCode <> Keys.Enter Then Return AppComando.Risposta.DatoIgnorato
            Dim t As String() = txt.Split(sep, StringSplitOptions.RemoveEmptyEntries)
            If t.Length <> 2 Then Return AppComando.Risposta.DatoErrato
            Try
                m_r1.x = Double.Parse(t(0))
                m_r1.y = Double.Parse(t(1))
            Catch ex As Exception
                Return AppComando.Risposta.DatoErrato
            End Try
            If m_dmpt IsNot Nothing Then m_r1 = m_dmpt(m_r1)
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        Public Function KeyDown2(ByVal nome As String, ByVal tric As String, ByVal sep As Char(), ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String) As AppComando.Risposta
            If e.KeyCode <> Keys.Enter Then Return AppComando.Risposta.DatoIgnorato
            Dim t As String() = txt.Split(sep, StringSplitOptions.RemoveEmptyEntries)
            If t.Length <> 2 Then Return AppComando.Risposta.DatoErrato
            Try
                m_s0.x = Double.Parse(t(0))
                m_s0.y = Double.Parse(t(1))
            Catch ex As Exception
                Return AppComando.Risposta.DatoErrato
            End Try
            If m_dmpt IsNot Nothing Then m_s0 = m_dmpt(m_s0)
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        Public Function KeyDown3(ByVal nome As String, ByVal tric As String, ByVal sep As Char(), ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String) As AppComando.Risposta
            If e.KeyCode <> Keys.Enter Then Return AppComando.Risposta.DatoIgnorato
            Dim t As String() = txt.Split(sep, StringSplitOptions.RemoveEmptyEntries)
            If t.Length <> 2 Then Return AppComando.Risposta.DatoErrato
            Try
                m_s1.x = Double.Parse(t(0))
                m_s1.y = Double.Parse(t(1))
            Catch ex As Exception
                Return AppComando.Risposta.DatoErrato
            End Try
            If m_dmpt IsNot Nothing Then m_s1 = m_dmpt(m_s1)
            info.RichiediDato(nome, tric)
            Return AppComando.Risposta.DatoAccettato
        End Function
        ''' <summary>
        ''' Final typed datum: stores m_s1 and answers DatiCompleti without prompting.
        ''' </summary>
        Public Function KeyDown3(ByVal nome As String, ByVal sep As Char(), ByVal info As IAppInfoComandi, ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String) As AppComando.Risposta
            If e.KeyCode <> Keys.Enter Then Return AppComando.Risposta.DatoIgnorato
            Dim t As String() = txt.Split(sep, StringSplitOptions.RemoveEmptyEntries)
            If t.Length <> 2 Then Return AppComando.Risposta.DatoErrato
            Try
                m_s1.x = Double.Parse(t(0))
                m_s1.y = Double.Parse(t(1))
            Catch ex As Exception
                Return AppComando.Risposta.DatoErrato
            End Try
            If m_dmpt IsNot Nothing Then m_s1 = m_dmpt(m_s1)
            Return AppComando.Risposta.DatiCompleti
        End Function
    End Class
#End Region
#Region "Comandi"
    ''' <summary>
    ''' Immediate command that calls CadVistaOttimizza on the control and returns an empty string.
    ''' Like CadCentra, CadZoomIn, CadZoomOut and CadPan, it answers True from PuoSospendere.
    ''' </summary>
    Public NotInheritable Class CadOttimizza
        Inherits AppComandoImmediato
        Private m_cad As CtrMiniCad
        Public Sub New(ByVal c As CtrMiniCad)
            m_cad = c
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Zoom Ottimizza"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            m_cad.CadVistaOttimizza()
            Return String.Empty
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return True
        End Function
    End Class
    ''' <summary>
    ''' Immediate command that calls CadVistaCentra with 1.0.
    ''' </summary>
    Public NotInheritable Class CadCentra
        Inherits AppComandoImmediato
        Private m_cad As CtrMiniCad
        Public Sub New(ByVal c As CtrMiniCad)
            m_cad = c
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Zoom Centra"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            m_cad.CadVistaCentra(1.0)
            Return String.Empty
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return True
        End Function
    End Class
    ''' <summary>
    ''' Text command: the user types a percentage, VerificaTesto turns it into a factor in m_z, and
    ''' OnEsegui passes that factor to CadVistaScala.
    ''' </summary>
    Public NotInheritable Class CadZoom
        Inherits AppComandoTesto
        Private m_cad As CtrMiniCad
        ''' <summary>
        ''' Scale factor; it stays at 1.0 until text has been verified.
        ''' </summary>
        Private m_z As Double
        Public Sub New(ByVal c As CtrMiniCad)
            MyBase.New(False)
            m_cad = c
            m_z = 1.0
        End Sub
        Public Sub New(ByVal c As CtrMiniCad, ByVal sep As Char())
            ' This overload forwards custom separators to the text base class.
            MyBase.New(False, sep)
            m_cad = c
            m_z = 1.0
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Imposta Zoom"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            m_cad.CadVistaScala(m_z)
            Return String.Empty
        End Function
        Protected Overrides ReadOnly Property RichiestaTesto As String
            Get
                Return "Inserire il valore di zoom (%)."
            End Get
        End Property
        ''' <summary>
        ''' Accepts only a positive number and stores it divided by 100: "150" gives m_z = 1.5 and
        ''' "25" gives 0.25, while "0", "-10" or non-numeric text return False. The whole typed text
        ''' txtint is parsed, not the separated tokens.
        ''' </summary>
        Protected Overrides Function VerificaTesto(ByVal txtint As String, ByVal txtsep As String(), ByVal info As IAppInfoComandi) As Boolean
            Try
                m_z = Double.Parse(txtint) / 100.0
                If m_z > 0.0 Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
    ''' <summary>
    ''' Window command. The base class collects two real corners, and OnEsegui passes the normalised
    ''' corners to CadVistaFinestra, so the same window results whichever corner was picked first.
    ''' </summary>
    Public NotInheritable Class CadZoomIn
        Inherits AppComandoFinestraMinicad
        Public Sub New(ByVal c As CtrMiniCad)
            MyBase.New(c, False)
        End Sub
        Public Sub New(ByVal c As CtrMiniCad, ByVal sep As Char())
            MyBase.New(c, False, False, sep)
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Zoom Finestra (In)"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            Dim ii As G2dPunto = PuntoRealeInfSin
            Dim is_ As G2dPunto = PuntoRealeSupDes
            Minicad.CadVistaFinestra(ii.x, ii.y, is_.x, is_.y)
            Return String.Empty
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return True
        End Function
    End Class
    ''' <summary>
    ''' Collects a window like CadZoomIn, but converts both normalised corners to form pixels and
    ''' passes them to the four-integer CadVistaOttimizza overload.
    ''' </summary>
    Public NotInheritable Class CadZoomOut
        Inherits AppComandoFinestraMinicad
        Public Sub New(ByVal c As CtrMiniCad)
            MyBase.New(c, False)
        End Sub
        Public Sub New(ByVal c As CtrMiniCad, ByVal sep As Char())
            MyBase.New(c, False, False, sep)
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Zoom Finestra (Out)"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            Dim ii As G2dPunto = PuntoRealeInfSin
            Dim is_ As G2dPunto = PuntoRealeSupDes
            ' The pixel conversion uses the view in effect now, before CadVistaOttimizza changes
            ' it.
            Dim pii As Drawing.Point = Minicad.CadPuntoFormDaReale(ii.x, ii.y)
            Dim pis As Drawing.Point = Minicad.CadPuntoFormDaReale(is_.x, is_.y)
            Minicad.CadVistaOttimizza(pii.X, pii.Y, pis.X, pis.Y)
            Return String.Empty
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return True
        End Function
    End Class
    ''' <summary>
    ''' Segment command: the start and end points collected by the base class are converted to form
    ''' pixels, and their difference is passed to CadVistaTrasla.
    ''' </summary>
    Public NotInheritable Class CadPan
        Inherits AppComandoSegmentoMinicad
        Public Sub New(ByVal c As CtrMiniCad)
            MyBase.New(c, False, True)
        End Sub
        Public Sub New(ByVal c As CtrMiniCad, ByVal sep As Char())
            MyBase.New(c, False, True, False, sep)
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Trasla Vista"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            Dim pi As Drawing.Point = Minicad.CadPuntoFormDaReale(PuntoRealeIni.x, PuntoRealeIni.y)
            Dim ps As Drawing.Point = Minicad.CadPuntoFormDaReale(PuntoRealeFin.x, PuntoRealeFin.y)
            ' Example: a start at form pixel (100, 50) and an end at (130, 40) give
            ' CadVistaTrasla(30, -10). Both points are converted with the same current view, so
            ' the offset is in pixels of that view.
            Minicad.CadVistaTrasla(ps.X - pi.X, ps.Y - pi.Y)
            Return String.Empty
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return True
        End Function
    End Class
#End Region
#Region "Nodi"
    ''' <summary>
    ''' Works on the nodes handled by CadNodiBloccatiSposta, using a fixed origin given as x0, y0
    ''' and one clicked point. OnAvvia prompts once; each mouse move redraws an arrow from the
    ''' origin to the cursor plus CadNodiBloccatiDisegna at the cursor; the click completes the data
    ''' so OnEsegui can call CadNodiBloccatiSposta. Every end path, including each cancel and undo
    ''' override, calls CadNodiSblocca.
    ''' </summary>
    Public NotInheritable Class CadSpostaNodi
        Inherits AppComando
        Private m_cad As CtrMiniCad
        Private m_p0 As G2dPunto
        Private m_p1 As G2dPunto
        Private m_sep As Char()
        Public Sub New(ByVal c As CtrMiniCad, ByVal x0 As Double, ByVal y0 As Double)
            ' Chains to the full constructor, with space, comma and semicolon as the separators.
            Me.New(c, x0, y0, New Char() {" "c, ","c, ";"c})
        End Sub
        Public Sub New(ByVal c As CtrMiniCad, ByVal x0 As Double, ByVal y0 As Double, ByVal sep As Char())
            m_cad = c
            m_p0 = New G2dPunto(x0, y0)
            m_sep = sep
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Sposta Nodi"
            End Get
        End Property
        ''' <summary>
        ''' Asks for the single point and resets CadTrappolaPuntoChiave to zero before any click
        ''' arrives.
        ''' </summary>
        Protected Overrides Function OnAvvia(ByVal info As IAppCmdRichieste) As Boolean
            info.RichiediDato(Nome, "Inserire un punto.")
            m_cad.CadTrappolaPuntoChiave = G2dPunto.Zero
            Return False
        End Function
        Protected Overrides Function OnEsegui() As String
            ' m_p1 holds the point from the completing click, and it is used before CadNodiSblocca
            ' is called.
            m_cad.CadNodiBloccatiSposta(New G2dPunto(m_p1.x, m_p1.y))
            m_cad.CadNodiSblocca()
            Return String.Empty
        End Function
        Protected Overrides Function OnCadMouseClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, ByVal info As IAppInfoComandi) As AppComando.Risposta
            ' Any click completes the command; there is no sender check and no transform.
            m_p1 = e.TrappolaPuntoReale
            Return AppComando.Risposta.DatiCompleti
        End Function
        Protected Overrides Function OnCadMouseMove(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, ByVal info As IAppInfoComandi) As AppComando.Risposta
            ' CadFormRidisegna(True, True) wipes the previous arrow and node preview before the
            ' new ones are drawn.
            m_cad.CadFormRidisegna(True, True)
            m_p1 = e.TrappolaPuntoReale
            Dim p0 As Drawing.Point = m_cad.CadPuntoFormDaReale(m_p0.x, m_p0.y)
            ' Both ends are converted from real coordinates, so the arrow follows the trapped
            ' point rather than the raw mouse position.
            Dim p1 As Drawing.Point = m_cad.CadPuntoFormDaReale(m_p1.x, m_p1.y)
            Dim penna As New Drawing.Pen(Drawing.Color.Black, 3.0F)
            penna.DashStyle = Drawing2D.DashStyle.Dash
            ' Only the end at the cursor gets an arrow; the origin end stays flat.
            penna.SetLineCap(Drawing2D.LineCap.Flat, Drawing2D.LineCap.ArrowAnchor, Drawing2D.DashCap.Flat)
            m_cad.CadFormLinea(p0, p1, penna)
            penna.Dispose()
            ' The nodes are previewed after the arrow, so they are drawn over it.
            m_cad.CadNodiBloccatiDisegna(New G2dPunto(m_p1.x, m_p1.y))
            Return AppComando.Risposta.DatoIgnorato
        End Function
        ''' <summary>
        ''' Undoing the step also calls CadNodiSblocca and redraws, so no preview is left on screen.
        ''' </summary>
        Protected Overrides Function OnAnnullaUltimoPasso(ByVal info As IAppCmdRichieste) As Boolean
            m_cad.CadNodiSblocca()
            m_cad.CadFormRidisegna(True, True)
            Return True
        End Function
        ''' <summary>
        ''' Both OnAnnulla overloads call CadNodiSblocca and clear the preview before handing over
        ''' to the base implementation.
        ''' </summary>
        Protected Overrides Function OnAnnulla() As String
            m_cad.CadNodiSblocca()
            m_cad.CadFormRidisegna(True, True)
            Return MyBase.OnAnnulla()
        End Function
        Protected Overrides Function OnAnnulla(ByVal info As IAppCmdMessaggi) As Boolean
            m_cad.CadNodiSblocca()
            m_cad.CadFormRidisegna(True, True)
            Return MyBase.OnAnnulla(info)
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return False
        End Function
    End Class
#End Region
#Region "Selezione 1"
    ''' <summary>
    ''' Window selection. After the base class collects two real corners, the normalised window goes
    ''' to CadSelCreaRettangolo with mode m_ms. The boolean argument depends on the drag direction
    ''' and is True only when the first corner lies to the right of the second.
    ''' </summary>
    Public NotInheritable Class CadSelezionaFinestra
        Inherits AppComandoFinestraMinicad
        Private m_ms As Cad.MCSelezione
        Public Sub New(ByVal c As CtrMiniCad, ByVal ms As Cad.MCSelezione)
            MyBase.New(c, False)
            m_ms = ms
        End Sub
        Public Sub New(ByVal c As CtrMiniCad, ByVal ms As Cad.MCSelezione, ByVal sep As Char())
            MyBase.New(c, False, False, sep)
            m_ms = ms
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Seleziona Finestra"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            Dim ii As G2dPunto = PuntoRealeInfSin
            Dim is_ As G2dPunto = PuntoRealeSupDes
            Dim ix As G2dPunto = PuntoReale0
            ' Example: first corner (8, 2) and second (3, 6) give 8 > 3, so True; picking them the
            ' other way round passes False for the same window (3, 2)-(8, 6). Equal x values pass
            ' False.
            If ix.x > PuntoReale1.x Then
                Minicad.CadSelCreaRettangolo(ii.x, ii.y, is_.x, is_.y, True, m_ms)
            Else
                Minicad.CadSelCreaRettangolo(ii.x, ii.y, is_.x, is_.y, False, m_ms)
            End If
            Return String.Empty
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Segment selection: the start and end points go to CadSelCreaSegmento in entry order, with
    ''' mode m_ms.
    ''' </summary>
    Public NotInheritable Class CadSelezionaSegmento
        Inherits AppComandoSegmentoMinicad
        Private m_ms As Cad.MCSelezione
        Public Sub New(ByVal c As CtrMiniCad, ByVal ms As Cad.MCSelezione)
            MyBase.New(c, False, True)
            m_ms = ms
        End Sub
        Public Sub New(ByVal c As CtrMiniCad, ByVal ms As Cad.MCSelezione, ByVal sep As Char())
            MyBase.New(c, False, True, False, sep)
            m_ms = ms
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Seleziona Segmento"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            Dim pi As G2dPunto = PuntoRealeIni
            Dim ps As G2dPunto = PuntoRealeFin
            Minicad.CadSelCreaSegmento(pi.x, pi.y, ps.x, ps.y, m_ms)
            Return String.Empty
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Text command that turns level names or indices typed by the user into indices in m_il;
    ''' OnEsegui then calls CadSelCreaLivello once for each index.
    ''' </summary>
    Public NotInheritable Class CadSelezionaLivelli
        Inherits AppComandoTesto
        Private m_cad As CtrMiniCad
        Private m_ms As Cad.MCSelezione
        ''' <summary>
        ''' Indices checked by the last VerificaTesto; the array is empty until then.
        ''' </summary>
        Private m_il As Integer()
        Public Sub New(ByVal c As CtrMiniCad, ByVal ms As Cad.MCSelezione)
            MyBase.New(False)
            m_cad = c
            m_ms = ms
            ' ReDim with upper bound -1 gives a zero-length array, so OnEsegui does nothing if it
            ' runs before any text is verified.
            ReDim m_il(-1)
        End Sub
        Public Sub New(ByVal c As CtrMiniCad, ByVal ms As Cad.MCSelezione, ByVal sep As Char())
            MyBase.New(False, sep)
            m_cad = c
            m_ms = ms
            ReDim m_il(-1)
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Seleziona Livelli"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            ' Each listed index is passed on in the order typed. In replace mode only the first
            ' level replaces the selection; the next ones add to it.
            For il As Integer = 0 To m_il.Length - 1 Step +1
                m_cad.CadSelCreaLivello(m_il(il), If(il > 0 AndAlso m_ms = Cad.MCSelezione.Sostituisci, Cad.MCSelezione.Aggiungi, m_ms))
            Next
            Return String.Empty
        End Function
        Protected Overrides ReadOnly Property RichiestaTesto As String
            Get
                Return "Inserire i nomi o gli indici dei livelli."
            End Get
        End Property
        ''' <summary>
        ''' Each token is first looked up as a level name, and only when IndiceDi returns a negative
        ''' value is it parsed as an integer. A token that fails both, or falls outside 0 to Numero
        ''' - 1, rejects the whole text. Example with 4 levels: "2", with no level of that name,
        ''' gives index 2, while "4" is rejected because the last index is 3.
        ''' </summary>
        Protected Overrides Function VerificaTesto(ByVal txtint As String, ByVal txtsep As String(), ByVal info As IAppInfoComandi) As Boolean
            ' The array is sized to the number of tokens; an empty token list leaves it empty, and
            ' the method returns True.
            ReDim m_il(txtsep.Length - 1)
            For i As Integer = 0 To m_il.Length - 1 Step +1
                m_il(i) = m_cad.CadLivelli.IndiceDi(txtsep(i))
                If m_il(i) < 0 Then
                    Try
                        m_il(i) = Integer.Parse(txtsep(i))
                    Catch ex As Exception
                        Return False
                    End Try
                End If
                ' The range check also covers parsed integers, so "-1" or "99" are refused as
                ' well.
                If (m_il(i) < 0) OrElse (m_il(i) > m_cad.CadLivelli.Numero - 1) Then Return False
            Next
            Return True
        End Function
    End Class
#End Region
#Region "Selezione 2"
    ''' <summary>
    ''' Immediate command that calls CadSelTutti. Like the other selection commands that override
    ''' PuoSospendere, it answers False.
    ''' </summary>
    Public NotInheritable Class CadSelezionaTutti
        Inherits AppComandoImmediato
        Private m_cad As CtrMiniCad
        Public Sub New(ByVal c As CtrMiniCad)
            m_cad = c
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Seleziona Tutti"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            m_cad.CadSelTutti()
            Return String.Empty
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Immediate command that calls CadSelNessuno.
    ''' </summary>
    Public NotInheritable Class CadSelezionaNessuno
        Inherits AppComandoImmediato
        Private m_cad As CtrMiniCad
        Public Sub New(ByVal c As CtrMiniCad)
            m_cad = c
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Seleziona Nessuno"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            m_cad.CadSelNessuno()
            Return String.Empty
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Immediate command that calls CadSelInverti.
    ''' </summary>
    Public NotInheritable Class CadSelezionaInverti
        Inherits AppComandoImmediato
        Private m_cad As CtrMiniCad
        Public Sub New(ByVal c As CtrMiniCad)
            m_cad = c
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Seleziona Inverti"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            m_cad.CadSelInverti()
            Return String.Empty
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Moves the selection by the segment the base class collects: the offset from start to end
    ''' builds the G2dTrasf passed to CadSelEleTrasforma. When m_asf is True, CadSelNessuno runs
    ''' afterwards.
    ''' </summary>
    Public NotInheritable Class CadSelezioneTrasla
        Inherits AppComandoSegmentoMinicad
        Private m_asf As Boolean
        Public Sub New(ByVal c As CtrMiniCad, ByVal asf As Boolean)
            MyBase.New(c, False, True)
            m_asf = asf
        End Sub
        Public Sub New(ByVal c As CtrMiniCad, ByVal asf As Boolean, ByVal sep As Char())
            MyBase.New(c, False, True, False, sep)
            m_asf = asf
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Trasla Selezione"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            Dim pi As G2dPunto = PuntoRealeIni
            Dim ps As G2dPunto = PuntoRealeFin
            ' Example: start (1, 2) and end (4, 6) give G2dTrasf(3, 4).
            Dim tra As New G2dTrasf(ps.x - pi.x, ps.y - pi.y)
            Minicad.CadSelEleTrasforma(tra)
            If m_asf Then Minicad.CadSelNessuno()
            Return String.Empty
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return False
        End Function
        ''' <summary>
        ''' Extends the base class's move drawing: the base drawing runs first, then, only when
        ''' Passo is 1, the selection is drawn with the offset from the start to the cursor.
        ''' </summary>
        Protected Overrides Sub DisegnoInCadMouseMove1(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs)
            MyBase.DisegnoInCadMouseMove1(sender, e)
            If Passo = 1 Then
                Dim pi As G2dPunto = PuntoRealeIni
                ' The preview uses e.PuntoReale, while OnEsegui uses the end point stored by the
                ' base class.
                Dim ps As G2dPunto = e.PuntoReale
                Dim tra As New G2dTrasf(ps.x - pi.x, ps.y - pi.y)
                Minicad.CadSelEleDisegna(tra)
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Three clicks, counted by Passo, give a pivot m_p0, a reference point m_p1 and a target point
    ''' m_p2. G2d.Angolo computes a value from the vectors m_p1 - m_p0 and m_p2 - m_p0, and that
    ''' value with the pivot builds the G2dTrasf applied to the selection in OnEsegui. When m_asf is
    ''' True, CadSelNessuno runs afterwards.
    ''' </summary>
    Public NotInheritable Class CmdSelezioneRuota
        Inherits AppComando
        Private m_cad As CtrMiniCad
        Private m_p0 As G2dPunto
        Private m_p1 As G2dPunto
        Private m_p2 As G2dPunto
        Private m_sep As Char()
        Private m_asf As Boolean
        Public Sub New(ByVal c As CtrMiniCad, ByVal asf As Boolean)
            ' Chains to the full constructor, with space, comma and semicolon as the separators.
            Me.New(c, asf, New Char() {" "c, ","c, ";"c})
        End Sub
        Public Sub New(ByVal c As CtrMiniCad, ByVal asf As Boolean, ByVal sep As Char())
            m_cad = c
            m_asf = asf
            m_sep = sep
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Ruota Selezione"
            End Get
        End Property
        ''' <summary>
        ''' Asks for the pivot and resets CadTrappolaPuntoChiave to zero.
        ''' </summary>
        Protected Overrides Function OnAvvia(ByVal info As IAppCmdRichieste) As Boolean
            info.RichiediDato(Nome, "Inserire primo punto.")
            m_cad.CadTrappolaPuntoChiave = G2dPunto.Zero
            Return False
        End Function
        Protected Overrides Function OnEsegui() As String
            Dim a As Double = G2d.Angolo(m_p1.x - m_p0.x, m_p1.y - m_p0.y, m_p2.x - m_p0.x, m_p2.y - m_p0.y)
            Dim tra As New G2dTrasf(a, m_p0.x, m_p0.y)
            m_cad.CadSelEleTrasforma(tra)
            If m_asf Then m_cad.CadSelNessuno()
            Return String.Empty
        End Function
        Protected Overrides Function OnCadMouseClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, ByVal info As IAppInfoComandi) As AppComando.Risposta
            ' At step 0 the pivot is stored and set as CadTrappolaPuntoChiave before the second
            ' point is requested.
            If Passo = 0 Then
                m_p0 = e.TrappolaPuntoReale
                m_cad.CadTrappolaPuntoChiave = m_p0
                info.RichiediDato(Nome, "Inserire secondo punto.")
                Return AppComando.Risposta.DatoAccettato
            ElseIf Passo = 1 Then
                m_p1 = e.TrappolaPuntoReale
                ' A reference point equal to the pivot would give a zero vector, so it is refused
                ' with DatoErrato.
                If m_p1 = m_p0 Then Return AppComando.Risposta.DatoErrato
                ' The accepted reference point becomes the new CadTrappolaPuntoChiave.
                m_cad.CadTrappolaPuntoChiave = m_p1
                info.RichiediDato(Nome, "Inserire terzo punto.")
                Return AppComando.Risposta.DatoAccettato
            ElseIf Passo = 2 Then
                m_p2 = e.TrappolaPuntoReale
                ' The target must differ from both earlier points; for example, pivot (0, 0),
                ' reference (1, 0) and target (1, 0) is refused.
                If m_p2 = m_p0 OrElse m_p2 = m_p1 Then Return AppComando.Risposta.DatoErrato
                Return AppComando.Risposta.DatiCompleti
            End If
            ' A click at any other Passo value answers DatoIgnorato.
            Return AppComando.Risposta.DatoIgnorato
        End Function
        ''' <summary>
        ''' At Passo 1 it draws the line from the pivot to the cursor. At Passo 2 it draws the fixed
        ''' pivot-to-reference line, the pivot-to-cursor line, and the selection rotated by the
        ''' angle the cursor would give. m_p1 and m_p2 are overwritten with the cursor point during
        ''' these previews, and the click handler sets them again before OnEsegui reads them.
        ''' </summary>
        Protected Overrides Function OnCadMouseMove(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, ByVal info As IAppInfoComandi) As AppComando.Risposta
            If Passo = 1 Then
                m_cad.CadFormRidisegna(True, True)
                m_p1 = e.TrappolaPuntoReale
                Dim p0 As Drawing.Point = m_cad.CadPuntoFormDaReale(m_p0.x, m_p0.y)
                Dim p1 As Drawing.Point = m_cad.CadPuntoFormDaReale(m_p1.x, m_p1.y)
                Dim penna As New Drawing.Pen(Drawing.Color.Black, 3.0F)
                penna.DashStyle = Drawing2D.DashStyle.Dash
                penna.SetLineCap(Drawing2D.LineCap.RoundAnchor, Drawing2D.LineCap.Round, Drawing2D.DashCap.Flat)
                m_cad.CadFormLinea(p0, p1, penna)
                penna.Dispose()
            ElseIf Passo = 2 Then
                m_cad.CadFormRidisegna(True, True)
                Dim p0 As Drawing.Point = m_cad.CadPuntoFormDaReale(m_p0.x, m_p0.y)
                Dim p1 As Drawing.Point = m_cad.CadPuntoFormDaReale(m_p1.x, m_p1.y)
                Dim penna As Drawing.Pen
                penna = New Drawing.Pen(Drawing.Color.Black, 3.0F)
                penna.DashStyle = Drawing2D.DashStyle.Dash
                penna.SetLineCap(Drawing2D.LineCap.RoundAnchor, Drawing2D.LineCap.Round, Drawing2D.DashCap.Flat)
                m_cad.CadFormLinea(p0, p1, penna)
                penna.Dispose()
                m_p2 = e.TrappolaPuntoReale
                p0 = m_cad.CadPuntoFormDaReale(m_p0.x, m_p0.y)
                p1 = m_cad.CadPuntoFormDaReale(m_p2.x, m_p2.y)
                penna = New Drawing.Pen(Drawing.Color.Black, 3.0F)
                penna.DashStyle = Drawing2D.DashStyle.Dash
                penna.SetLineCap(Drawing2D.LineCap.RoundAnchor, Drawing2D.LineCap.Round, Drawing2D.DashCap.Flat)
                m_cad.CadFormLinea(p0, p1, penna)
                penna.Dispose()
                ' The angle is computed on each move, the same way as in OnEsegui, so the preview
                ' matches what a click at this point would apply.
                Dim a As Double = G2d.Angolo(m_p1.x - m_p0.x, m_p1.y - m_p0.y, m_p2.x - m_p0.x, m_p2.y - m_p0.y)
                Dim rot As New G2dTrasf(a, m_p0.x, m_p0.y)
                m_cad.CadSelEleDisegna(rot)
            End If
            Return AppComando.Risposta.DatoIgnorato
        End Function
        ''' <summary>
        ''' Undoing a step only redraws to clear the previews; the stored points are overwritten by
        ''' later input.
        ''' </summary>
        Protected Overrides Function OnAnnullaUltimoPasso(ByVal info As IAppCmdRichieste) As Boolean
            m_cad.CadFormRidisegna(True, True)
            Return True
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Uses the same segment input and preview as CadSelezioneTrasla, but OnEsegui calls
    ''' CadSelEleDuplica with the offset transform and False, then calls CadSelNessuno when m_asf is
    ''' True.
    ''' </summary>
    Public NotInheritable Class CadSelezioneCopia
        Inherits AppComandoSegmentoMinicad
        Private m_asf As Boolean
        Public Sub New(ByVal c As CtrMiniCad, ByVal asf As Boolean)
            MyBase.New(c, False, True)
            m_asf = asf
        End Sub
        Public Sub New(ByVal c As CtrMiniCad, ByVal asf As Boolean, ByVal sep As Char())
            MyBase.New(c, False, True, False, sep)
            m_asf = asf
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Copia Selezione"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            Dim pi As G2dPunto = PuntoRealeIni
            Dim ps As G2dPunto = PuntoRealeFin
            ' Example: start (0, 0) and end (10, -5) give G2dTrasf(10, -5).
            Dim tra As New G2dTrasf(ps.x - pi.x, ps.y - pi.y)
            Minicad.CadSelEleDuplica(tra, False)
            If m_asf Then Minicad.CadSelNessuno()
            Return String.Empty
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return False
        End Function
        ''' <summary>
        ''' As in CadSelezioneTrasla, the base drawing runs first, and only when Passo is 1 the
        ''' selection is drawn at the offset to e.PuntoReale.
        ''' </summary>
        Protected Overrides Sub DisegnoInCadMouseMove1(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs)
            MyBase.DisegnoInCadMouseMove1(sender, e)
            If Passo = 1 Then
                Dim pi As G2dPunto = PuntoRealeIni
                Dim ps As G2dPunto = e.PuntoReale
                Dim tra As New G2dTrasf(ps.x - pi.x, ps.y - pi.y)
                Minicad.CadSelEleDisegna(tra)
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Immediate command: calls CadSelEleElimina, then CadSelNessuno when m_asf is True.
    ''' </summary>
    Public NotInheritable Class CadSelezioneElimina
        Inherits AppComandoImmediato
        Private m_cad As CtrMiniCad
        Private m_asf As Boolean
        Public Sub New(ByVal c As CtrMiniCad, ByVal asf As Boolean)
            m_cad = c
            m_asf = asf
        End Sub
        Public Overrides ReadOnly Property Nome As String
            Get
                Return "Elimina Selezione"
            End Get
        End Property
        Protected Overrides Function OnEsegui() As String
            m_cad.CadSelEleElimina()
            If m_asf Then m_cad.CadSelNessuno()
            Return String.Empty
        End Function
        Public Overrides Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
            Return False
        End Function
    End Class
#End Region
End Module
