' Provides abstract base commands that gather input for a CtrMiniCad control one step at a time.
' Each command pairs the AppComando step counter (Passo) with a helper from AppComandiStandard
' that turns mouse clicks, mouse moves and typed coordinates into real-world points. Each class
' sends OnCadMouseClick, OnCadMouseMove and OnKeyDown to the helper method for the current Passo,
' along with the prompt text for the following step. The three Testo classes add a Passo 0 in
' which typed text is split on the separator characters and checked by the subclass's
' VerificaTesto before any point is requested. Point transforms and mouse-move drawing are
' overridable hooks that the constructors hand to the helper as delegates.
Imports _20.TipiTestoControllo

' Derivare da questa classe per creare un comando che acquisisce una finestra con il Minicad.
' Viene implementato in automatico l'acquisizione della finestra con una facile traduzione dal mondo reale a quello grafico
' Il comando va derivato per implementare funzionalità specifiche
Public MustInherit Class AppComandoFinestraSegmentoMinicad
    Inherits AppComando
    ''' <summary>
    ''' Control that receives every forwarded click, move and key event, and that is redrawn on undo
    ''' and on both cancel paths.
    ''' </summary>
    Private m_cad As CtrMiniCad
    ''' <summary>
    ''' Helper that holds the four points and the step-by-step input logic; this class only chooses
    ''' which of its methods runs for the current Passo.
    ''' </summary>
    Private m_d As AppComandiStandard.DatiRettangoloSegmentoCad
    ''' <summary>
    ''' When True, repeating the command restarts at Passo 3 instead of the base class's step; see
    ''' OnRipetiDaPasso.
    ''' </summary>
    Private m_ri As Boolean
    ''' <summary>
    ''' Characters that separate coordinates in typed input. They are passed to the helper on every
    ''' key event, so a change through SeparatoriTesto applies from the next keystroke.
    ''' </summary>
    Private m_sep() As Char
    Public Sub New(ByVal c As CtrMiniCad, ByVal ap As Boolean, ByVal fi As Boolean, ByVal ff As Boolean)
        ' Defaults: no repeat from step 3, and space, comma and semicolon as separators.
        Me.New(c, ap, fi, ff, False, New Char() {" "c, ","c, ";"c})

    End Sub
    Public Sub New(ByVal c As CtrMiniCad, ByVal ap As Boolean, ByVal fi As Boolean, ByVal ff As Boolean, ByVal ri As Boolean)
        Me.New(c, ap, fi, ff, ri, New Char() {" "c, ","c, ";"c})
    End Sub
    ''' <summary>
    ''' ap, fi and ff go to the helper unchanged. The delegates are built from overridable members,
    ''' and AddressOf on an overridable method binds to the most derived override of the object
    ''' being built, so the helper receives a subclass's overrides rather than these base bodies.
    ''' </summary>
    Public Sub New(ByVal c As CtrMiniCad, ByVal ap As Boolean, ByVal fi As Boolean, ByVal ff As Boolean, ByVal ri As Boolean, ByVal sep() As Char)
        m_cad = c
        m_d = New AppComandiStandard.DatiRettangoloSegmentoCad(ap, fi, ff)
        m_d.TrasformaPuntoDaMouse = New Deleg.FunG2dPunto(AddressOf TrasformaPuntoDaMouse)
        m_d.TrasformaPuntoDaTastiera = New Deleg.FunG2dPunto(AddressOf TrasformaPuntoDaTastiera)
        m_d.DisegnoInCadMouseMove1 = New Deleg.SubCadMouseMove(AddressOf DisegnoInCadMouseMove1)
        m_d.DisegnoInCadMouseMove2 = New Deleg.SubCadMouseMove(AddressOf DisegnoInCadMouseMove2)
        m_d.DisegnoInCadMouseMove3 = New Deleg.SubCadMouseMove(AddressOf DisegnoInCadMouseMove3)
        m_ri = ri
        m_sep = sep


    End Sub
    Protected ReadOnly Property Minicad() As CtrMiniCad
        Get
            Return m_cad
        End Get
    End Property
    ''' <summary>
    ''' Each point property reads straight from the helper; nothing is cached in this class.
    ''' </summary>
    Public ReadOnly Property PuntoReale0() As G2dPunto
        Get
            Return m_d.PuntoReale0
        End Get
    End Property
    Public ReadOnly Property PuntoReale1() As G2dPunto
        Get
            Return m_d.PuntoReale1
        End Get
    End Property
    Public ReadOnly Property PuntoReale2() As G2dPunto
        Get
            Return m_d.PuntoReale2
        End Get
    End Property
    Public ReadOnly Property PuntoReale3() As G2dPunto
        Get
            Return m_d.PuntoReale3
        End Get
    End Property
    ''' <summary>
    ''' The corner and end-point views are also delegated, so how they relate to the four points is
    ''' decided by the helper.
    ''' </summary>
    Protected ReadOnly Property PuntoRealeInfSin() As G2dPunto
        Get
            Return m_d.PuntoRealeInfSin
        End Get
    End Property
    Protected ReadOnly Property PuntoRealeSupDes() As G2dPunto
        Get
            Return m_d.PuntoRealeSupDes
        End Get
    End Property
    Protected ReadOnly Property PuntoRealeIni() As G2dPunto
        Get
            Return m_d.PuntoRealeIni
        End Get
    End Property
    Protected ReadOnly Property PuntoRealeFin() As G2dPunto
        Get
            Return m_d.PuntoRealeFin
        End Get
    End Property
    Protected Property SeparatoriTesto() As Char()
        Get
            Return m_sep

        End Get
        Set(ByVal value() As Char)
            m_sep = value
        End Set
    End Property
    ''' <summary>
    ''' The constructor wiring sends RichiestaPunto1 to the helper at Passo 0, RichiestaPunto2 at
    ''' Passo 1 and RichiestaPunto3 at Passo 2; OnAvvia shows RichiestaPunto0. Override these to
    ''' change the wording.
    ''' </summary>
    Protected Overridable ReadOnly Property RichiestaPunto0() As String
        Get
            Return "Inserire primo punto."
        End Get
    End Property
    Protected Overridable ReadOnly Property RichiestaPunto1() As String
        Get
            Return "Inserire secondo punto."
        End Get
    End Property
    Protected Overridable ReadOnly Property RichiestaPunto2() As String
        Get
            Return "Inserire punto principale."
        End Get
    End Property
    Protected Overridable ReadOnly Property RichiestaPunto3() As String
        Get
            Return "Inserire punto secondario."
        End Get
    End Property
    ''' <summary>
    ''' Identity by default; override to convert or snap a clicked point. It reaches the helper
    ''' through the delegate set in the constructor.
    ''' </summary>
    Protected Overridable Function TrasformaPuntoDaMouse(ByVal p As G2dPunto) As G2dPunto
        Return p

    End Function
    ''' <summary>
    ''' A separate hook for typed points, so keyboard and mouse input can be transformed
    ''' differently.
    ''' </summary>
    Protected Overridable Function TrasformaPuntoDaTastiera(ByVal p As G2dPunto) As G2dPunto
        Return p

    End Function
    ''' <summary>
    ''' Empty by default; override to draw on the control while the pointer moves. Each of the three
    ''' hooks is handed to the helper under the DisegnoInCadMouseMove name with the same number.
    ''' </summary>
    Protected Overridable Sub DisegnoInCadMouseMove1(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs)

    End Sub
    Protected Overridable Sub DisegnoInCadMouseMove2(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs)

    End Sub
    Protected Overridable Sub DisegnoInCadMouseMove3(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs)

    End Sub
    ''' <summary>
    ''' Only prompts for the first point; the points themselves arrive through the event overrides
    ''' below, starting at Passo 0.
    ''' </summary>
    Protected Overrides Function OnAvvia(ByVal info As IAppCmdRichieste) As Boolean
        info.RichiediDato(Nome, RichiestaPunto0)
        Return False

    End Function
    Protected Overrides Function OnCadMouseClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, ByVal info As IAppInfoComandi) As AppComando.Risposta
        ' Passo n selects CadMouseClick n and passes the prompt for step n+1. For example, a click
        ' at Passo 1 goes to CadMouseClick1 with RichiestaPunto2. Case Else sends every Passo from
        ' 3 upward to CadMouseClick3, which gets no further prompt.
        Select Case Me.Passo
            Case 0
                Return m_d.CadMouseClick0(Nome, RichiestaPunto1, info, m_cad, sender, e)

            Case 1
                Return m_d.CadMouseClick1(Nome, RichiestaPunto2, info, m_cad, sender, e)

            Case 2
                Return m_d.CadMouseClick2(Nome, RichiestaPunto3, info, m_cad, sender, e)

            Case Else
                Return m_d.CadMouseClick3(Nome, info, m_cad, sender, e)

        End Select
    End Function
    Protected Overrides Function OnCadMouseMove(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, ByVal info As IAppInfoComandi) As AppComando.Risposta
        ' Moves at Passo 0 are ignored because no click has been captured yet; Passo 1 to 3 go to
        ' the helper method with the same number, and any higher Passo is ignored.
        Select Case Me.Passo
            Case 1
                Return m_d.CadMouseMove1(m_cad, info, sender, e)

            Case 2
                Return m_d.CadMouseMove2(m_cad, info, sender, e)

            Case 3
                Return m_d.CadMouseMove3(m_cad, info, sender, e)


            Case Else
                Return AppComando.Risposta.DatoIgnorato

        End Select

    End Function
    Protected Overrides Function OnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByVal txt As String, ByVal info As IAppInfoComandi) As AppComando.Risposta
        ' Mirrors OnCadMouseClick: Passo n uses KeyDown n with the next prompt. It also passes
        ' m_sep, so the helper can split the raw text in txt into coordinates.
        Select Case Me.Passo
            Case 0
                Return m_d.KeyDown0(Nome, RichiestaPunto1, m_sep, info, sender, e, txt)

            Case 1
                Return m_d.KeyDown1(Nome, RichiestaPunto2, m_sep, info, sender, e, txt)

            Case 2
                Return m_d.KeyDown2(Nome, RichiestaPunto3, m_sep, info, sender, e, txt)

            Case Else
                Return m_d.KeyDown3(Nome, m_sep, info, sender, e, txt)

        End Select
    End Function
    ''' <summary>
    ''' With m_ri set, this prompts again for the secondary point and returns 3, so a repeat resumes
    ''' at the step handled by CadMouseClick3 and KeyDown3. Nothing here clears m_d. Otherwise the
    ''' base class chooses the step.
    ''' </summary>
    Protected Overrides Function OnRipetiDaPasso(ByVal info As IAppInfoComandi) As Integer
        If m_ri Then
            info.RichiediDato(Nome, RichiestaPunto3)
            Return 3
        Else
            Return MyBase.OnRipetiDaPasso(info)
        End If
    End Function
    ''' <summary>
    ''' Redraws the control before undoing a step and returns True.
    ''' </summary>
    Protected Overrides Function OnAnnullaUltimoPasso(ByVal info As IAppCmdRichieste) As Boolean
        m_cad.CadFormRidisegna()
        Return True

    End Function
    ''' <summary>
    ''' Both cancel overloads redraw the control first and then return the base class's result.
    ''' </summary>
    Protected Overrides Function OnAnnulla() As String
        m_cad.CadFormRidisegna()
        Return MyBase.OnAnnulla()

    End Function
    Protected Overrides Function OnAnnulla(ByVal info As IAppCmdMessaggi) As Boolean
        m_cad.CadFormRidisegna()
        Return MyBase.OnAnnulla(info)

    End Function

End Class
''' <summary>
''' A two-step command: Passo 0 takes typed text checked by VerificaTesto, and Passo 1 takes one
''' point by click, double click or keyboard through DatiPuntoCad.
''' </summary>
Public MustInherit Class AppComandoTestoPuntoMinicad
    Inherits AppComando
    Private m_cad As CtrMiniCad
    ''' <summary>
    ''' Helper for the single point; dc is passed to it unchanged.
    ''' </summary>
    Private m_d As AppComandiStandard.DatiPuntoCad
    ''' <summary>
    ''' When True, a repeat skips the text step and restarts at Passo 1.
    ''' </summary>
    Private m_ri As Boolean
    Private m_sep() As Char
    Public Sub New(ByVal c As CtrMiniCad, ByVal dc As Boolean)
        Me.New(c, dc, False, New Char() {" "c, ","c, ";"c})

    End Sub
    Public Sub New(ByVal c As CtrMiniCad, ByVal dc As Boolean, ByVal ri As Boolean)
        Me.New(c, dc, ri, New Char() {" "c, ","c, ";"c})

    End Sub
    Public Sub New(ByVal c As CtrMiniCad, ByVal dc As Boolean, ByVal ri As Boolean, ByVal sep() As Char)
        m_d = New AppComandiStandard.DatiPuntoCad(dc)
        m_d.TrasformaPuntoDaMouse = New Deleg.FunG2dPunto(AddressOf TrasformaPuntoDaMouse)
        m_d.TrasformaPuntoDaTastiera = New Deleg.FunG2dPunto(AddressOf TrasformaPuntoDaTastiera)
        m_cad = c
        m_ri = ri
        m_sep = sep
    End Sub
    Protected ReadOnly Property Minicad() As CtrMiniCad
        Get
            Return m_cad
        End Get
    End Property
    Protected ReadOnly Property PuntoReale() As G2dPunto
        Get
            Return m_d.PuntoReale
        End Get
    End Property
    Protected Property SeparatoriTesto() As Char()
        Get
            Return m_sep

        End Get
        Set(ByVal value() As Char)
            m_sep = value
        End Set
    End Property
    ''' <summary>
    ''' Prompt for the text, shown by OnAvvia; each subclass must supply it.
    ''' </summary>
    Protected MustOverride ReadOnly Property RichiestaTesto() As String

    Protected Overridable ReadOnly Property RichiestaPunto() As String
        Get
            Return "Selezionare un punto sul disegno."
        End Get
    End Property
    Protected Overridable Function TrasformaPuntoDaMouse(ByVal p As G2dPunto) As G2dPunto
        Return p

    End Function
    Protected Overridable Function TrasformaPuntoDaTastiera(ByVal p As G2dPunto) As G2dPunto
        Return p

    End Function
    ''' <summary>
    ''' Receives both the whole input (txtint) and its pieces, split on m_sep with empty entries
    ''' removed. Returning True moves on to the point request; returning False rejects the entry as
    ''' DatoErrato.
    ''' </summary>
    Protected MustOverride Function VerificaTesto(ByVal txtint As String, ByVal txtsep() As String, ByVal info As IAppInfoComandi) As Boolean
    Protected Overrides Function OnAvvia(ByVal info As IAppCmdRichieste) As Boolean
        info.RichiediDato(Nome, RichiestaTesto)
        Return False

    End Function
    Protected Overrides Function OnCadMouseClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, ByVal info As IAppInfoComandi) As AppComando.Risposta
        ' Clicks count only at Passo 1, after the text has been accepted; at Passo 0 they are
        ' ignored.
        If Passo = 1 Then
            Return m_d.CadMouseClick(Nome, info, m_cad, sender, e)
        Else
            Return AppComando.Risposta.DatoIgnorato
        End If
    End Function
    Protected Overrides Function OnCadDoubleClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, ByVal info As IAppInfoComandi) As AppComando.Risposta
        If Passo = 1 Then
            Return m_d.CadDoubleClick(Nome, info, m_cad, sender, e)
        Else
            Return AppComando.Risposta.DatoIgnorato
        End If
    End Function

    Protected Overrides Function OnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByVal txt As String, ByVal info As IAppInfoComandi) As AppComando.Risposta
        ' At Passo 0, keys other than Enter are ignored, so the text is checked only once it is
        ' complete. With the default separators, "10, 20" splits into "10", "" and "20", and
        ' RemoveEmptyEntries leaves {"10", "20"}.
        Select Case Passo
            Case 0
                If e.KeyCode = Windows.Forms.Keys.Enter Then
                    Dim s As String() = txt.Split(m_sep, StringSplitOptions.RemoveEmptyEntries)
                    If VerificaTesto(txt, s, info) Then
                        info.RichiediDato(Nome, RichiestaPunto)
                        Return AppComando.Risposta.DatoAccettato
                    Else
                        Return AppComando.Risposta.DatoErrato
                    End If
                Else
                    Return AppComando.Risposta.DatoIgnorato
                End If


            Case 1
                Return m_d.KeyDown(Nome, m_sep, info, sender, e, txt)


            Case Else
                Return AppComando.Risposta.DatoIgnorato

        End Select
    End Function
    ''' <summary>
    ''' Returns 1, so a repeat goes straight to the point request and skips the text step.
    ''' </summary>
    Protected Overrides Function OnRipetiDaPasso(ByVal info As IAppInfoComandi) As Integer
        If m_ri Then
            info.RichiediDato(Nome, RichiestaPunto)
            Return 1
        Else
            Return MyBase.OnRipetiDaPasso(info)
        End If
    End Function

End Class
''' <summary>
''' A three-step command: Passo 0 takes typed text checked by VerificaTesto, and Passo 1 and 2 take
''' the two corners through DatiRettangoloCad. The helper's method numbers run one behind Passo, so
''' Passo 1 uses CadMouseClick0 and KeyDown0.
''' </summary>
Public MustInherit Class AppComandoTestoFinestraMinicad
    Inherits AppComando
    Private m_cad As CtrMiniCad
    ''' <summary>
    ''' ap is passed to the helper unchanged.
    ''' </summary>
    Private m_d As AppComandiStandard.DatiRettangoloCad
    Private m_ri As Boolean
    Private m_sep() As Char
    Public Sub New(ByVal c As CtrMiniCad, ByVal ap As Boolean)
        Me.New(c, ap, False, New Char() {" "c, ","c, ";"c})

    End Sub
    Public Sub New(ByVal c As CtrMiniCad, ByVal ap As Boolean, ByVal ri As Boolean)
        Me.New(c, ap, ri, New Char() {" "c, ","c, ";"c})

    End Sub
    Public Sub New(ByVal c As CtrMiniCad, ByVal ap As Boolean, ByVal ri As Boolean, ByVal sep() As Char)
        m_d = New AppComandiStandard.DatiRettangoloCad(ap)
        m_d.TrasformaPuntoDaMouse = New Deleg.FunG2dPunto(AddressOf TrasformaPuntoDaMouse)
        m_d.TrasformaPuntoDaTastiera = New Deleg.FunG2dPunto(AddressOf TrasformaPuntoDaTastiera)
        m_d.DisegnoInCadMouseMove1 = New Deleg.SubCadMouseMove(AddressOf DisegnoInCadMouseMove1)
        m_cad = c
        m_ri = ri
        m_sep = sep


    End Sub
    Protected ReadOnly Property Minicad() As CtrMiniCad
        Get
            Return m_cad
        End Get
    End Property
    ''' <summary>
    ''' Corners are read straight from the helper; nothing is stored in this class.
    ''' </summary>
    Public ReadOnly Property PuntoReale0() As G2dPunto
        Get
            Return m_d.PuntoReale0
        End Get
    End Property
    Public ReadOnly Property PuntoReale1() As G2dPunto
        Get
            Return m_d.PuntoReale1
        End Get
    End Property
    Protected ReadOnly Property PuntoRealeInfSin() As G2dPunto
        Get
            Return m_d.PuntoRealeInfSin
        End Get
    End Property
    Protected ReadOnly Property PuntoRealeSupDes() As G2dPunto
        Get
            Return m_d.PuntoRealeSupDes
        End Get
    End Property
    Protected Property SeparatoriTesto() As Char()
        Get
            Return m_sep

        End Get
        Set(ByVal value() As Char)
            m_sep = value
        End Set
    End Property
    Protected Overridable ReadOnly Property RichiestaPunto0() As String
        Get
            Return "Inserire primo punto."
        End Get
    End Property
    Protected Overridable ReadOnly Property RichiestaPunto1() As String
        Get
            Return "Inserire secondo punto."
        End Get
    End Property
    Protected Overridable Function TrasformaPuntoDaMouse(ByVal p As G2dPunto) As G2dPunto
        Return p

    End Function
    Protected Overridable Function TrasformaPuntoDaTastiera(ByVal p As G2dPunto) As G2dPunto
        Return p

    End Function
    Protected Overridable Sub DisegnoInCadMouseMove1(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs)

    End Sub
    ''' <summary>
    ''' The subclass supplies the prompt for the text step and the check that receives both the raw
    ''' text and its split pieces.
    ''' </summary>
    Protected MustOverride ReadOnly Property RichiestaTesto() As String
    Protected MustOverride Function VerificaTesto(ByVal txtint As String, ByVal txtsep() As String, ByVal info As IAppInfoComandi) As Boolean
    Protected Overrides Function OnAvvia(ByVal info As IAppCmdRichieste) As Boolean
        info.RichiediDato(Nome, RichiestaTesto)
        Return False

    End Function
    Protected Overrides Function OnCadMouseClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, ByVal info As IAppInfoComandi) As AppComando.Risposta
        ' Passo 0 is the text step, so clicks there are ignored. Passo 1 passes RichiestaPunto1
        ' for the corner that follows, Passo 2 has no further prompt, and any Passo beyond 2 is
        ' ignored.
        Select Case Me.Passo
            Case 1
                Return m_d.CadMouseClick0(Nome, RichiestaPunto1, info, m_cad, sender, e)

            Case 2
                Return m_d.CadMouseClick1(Nome, info, m_cad, sender, e)

            Case Else
                Return AppComando.Risposta.DatoIgnorato

        End Select
    End Function
    Protected Overrides Function OnCadMouseMove(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, ByVal info As IAppInfoComandi) As AppComando.Risposta
        ' Moves are forwarded only at Passo 2, once the first corner has been taken.
        If Me.Passo = 2 Then
            Return m_d.CadMouseMove1(m_cad, info, sender, e)
        Else
            Return AppComando.Risposta.DatoIgnorato
        End If
    End Function
    Protected Overrides Function OnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByVal txt As String, ByVal info As IAppInfoComandi) As AppComando.Risposta
        ' Passo 0 splits and checks the text on Enter, then asks for the first corner. Passo 1 and
        ' 2 go to KeyDown0 and KeyDown1.
        Select Case Me.Passo
            Case 0
                If e.KeyCode = Windows.Forms.Keys.Enter Then
                    Dim s As String() = txt.Split(m_sep, StringSplitOptions.RemoveEmptyEntries)
                    If VerificaTesto(txt, s, info) Then
                        info.RichiediDato(Nome, RichiestaPunto0)
                        Return AppComando.Risposta.DatoAccettato
                    Else
                        Return AppComando.Risposta.DatoErrato
                    End If
                Else
                    Return AppComando.Risposta.DatoIgnorato
                End If


            Case 1
                Return m_d.KeyDown0(Nome, RichiestaPunto1, m_sep, info, sender, e, txt)

            Case 2
                Return m_d.KeyDown1(Nome, m_sep, info, sender, e, txt)

            Case Else
                Return AppComando.Risposta.DatoIgnorato
        End Select
    End Function
    Protected Overrides Function OnRipetiDaPasso(ByVal info As IAppInfoComandi) As Integer
        ' A repeat restarts at Passo 1 with the first-corner prompt, skipping the text step.
        If m_ri Then
            info.RichiediDato(Nome, RichiestaPunto0)
            Return 1
        Else
            Return MyBase.OnRipetiDaPasso(info)
        End If
    End Function
    ''' <summary>
    ''' Redraws the control on undo and on both cancel paths, as the segment-window class does.
    ''' </summary>
    Protected Overrides Function OnAnnullaUltimoPasso(ByVal info As IAppCmdRichieste) As Boolean
        m_cad.CadFormRidisegna()
        Return True

    End Function
    Protected Overrides Function OnAnnulla() As String
        m_cad.CadFormRidisegna()
        Return MyBase.OnAnnulla()

    End Function
    Protected Overrides Function OnAnnulla(ByVal info As IAppCmdMessaggi) As Boolean
        m_cad.CadFormRidisegna()
        Return MyBase.OnAnnulla(info)

    End Function

End Class
''' <summary>
''' Same three-step flow as AppComandoTestoFinestraMinicad, but Passo 1 and 2 capture the start and
''' end of a segment through DatiSegmentoCad; fi and ff are passed to that helper unchanged.
''' </summary>
Public MustInherit Class AppComandoTestoSegmentoMinicad
    Inherits AppComando
    Private m_cad As CtrMiniCad
    Private m_d As AppComandiStandard.DatiSegmentoCad
    Private m_ri As Boolean
    Private m_sep() As Char
    Public Sub New(ByVal c As CtrMiniCad, ByVal fi As Boolean, ByVal ff As Boolean)
        Me.New(c, fi, ff, False, New Char() {" "c, ","c, ";"c})

    End Sub
    Public Sub New(ByVal c As CtrMiniCad, ByVal fi As Boolean, ByVal ff As Boolean, ByVal ri As Boolean)
        Me.New(c, fi, ff, ri, New Char() {" "c, ","c, ";"c})
    End Sub
    Public Sub New(ByVal c As CtrMiniCad, ByVal fi As Boolean, ByVal ff As Boolean, ByVal ri As Boolean, ByVal sep() As Char)
        m_cad = c
        m_d = New AppComandiStandard.DatiSegmentoCad(fi, ff)
        m_d.TrasformaPuntoDaMouse = New Deleg.FunG2dPunto(AddressOf TrasformaPuntoDaMouse)
        m_d.TrasformaPuntoDaTastiera = New Deleg.FunG2dPunto(AddressOf TrasformaPuntoDaTastiera)
        m_d.DisegnoInCadMouseMove1 = New Deleg.SubCadMouseMove(AddressOf DisegnoInCadMouseMove1)
        m_ri = ri
        m_sep = sep


    End Sub
    Protected ReadOnly Property Minicad() As CtrMiniCad
        Get
            Return m_cad
        End Get
    End Property
    ''' <summary>
    ''' Start and end points are read straight from the helper.
    ''' </summary>
    Protected ReadOnly Property PuntoRealeIni() As G2dPunto
        Get
            Return m_d.PuntoRealeIni
        End Get
    End Property
    Protected ReadOnly Property PuntoRealeFin() As G2dPunto
        Get
            Return m_d.PuntoRealeFin
        End Get
    End Property
    Protected Property SeparatoriTesto() As Char()
        Get
            Return m_sep

        End Get
        Set(ByVal value() As Char)
            m_sep = value
        End Set
    End Property
    Protected Overridable ReadOnly Property RichiestaPunto0() As String
        Get
            Return "Inserire primo punto."
        End Get
    End Property
    Protected Overridable ReadOnly Property RichiestaPunto1() As String
        Get
            Return "Inserire secondo punto."
        End Get
    End Property
    Protected Overridable Function TrasformaPuntoDaMouse(ByVal p As G2dPunto) As G2dPunto
        Return p

    End Function
    Protected Overridable Function TrasformaPuntoDaTastiera(ByVal p As G2dPunto) As G2dPunto
        Return p

    End Function
    Protected Overridable Sub DisegnoInCadMouseMove1(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs)

    End Sub
    Protected MustOverride ReadOnly Property RichiestaTesto() As String
    Protected MustOverride Function VerificaTesto(ByVal txtint As String, ByVal txtsep() As String, ByVal info As IAppInfoComandi) As Boolean
    Protected Overrides Function OnAvvia(ByVal info As IAppCmdRichieste) As Boolean
        info.RichiediDato(Nome, RichiestaTesto)
        Return False

    End Function
    Protected Overrides Function OnCadMouseClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, ByVal info As IAppInfoComandi) As AppComando.Risposta
        ' The helper's method number is Passo minus one; Passo 0 (the text step) and any Passo
        ' past 2 are ignored.
        Select Case Me.Passo
            Case 1
                Return m_d.CadMouseClick0(Nome, RichiestaPunto1, info, m_cad, sender, e)

            Case 2
                Return m_d.CadMouseClick1(Nome, info, m_cad, sender, e)

            Case Else
                Return AppComando.Risposta.DatoIgnorato

        End Select
    End Function
    Protected Overrides Function OnCadMouseMove(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, ByVal info As IAppInfoComandi) As AppComando.Risposta
        ' Moves are forwarded only at Passo 2, between the start and end clicks.
        If Me.Passo = 2 Then
            Return m_d.CadMouseMove1(m_cad, info, sender, e)
        Else
            Return AppComando.Risposta.DatoIgnorato
        End If
    End Function
    Protected Overrides Function OnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByVal txt As String, ByVal info As IAppInfoComandi) As AppComando.Risposta
        ' Enter at Passo 0 splits the text on m_sep and lets VerificaTesto accept or reject it;
        ' other keys are ignored until then.
        Select Case Me.Passo
            Case 0
                If e.KeyCode = Windows.Forms.Keys.Enter Then
                    Dim s As String() = txt.Split(m_sep, StringSplitOptions.RemoveEmptyEntries)
                    If VerificaTesto(txt, s, info) Then
                        info.RichiediDato(Nome, RichiestaPunto0)
                        Return AppComando.Risposta.DatoAccettato
                    Else
                        Return AppComando.Risposta.DatoErrato
                    End If
                Else
                    Return AppComando.Risposta.DatoIgnorato
                End If


            Case 1
                Return m_d.KeyDown0(Nome, RichiestaPunto1, m_sep, info, sender, e, txt)

            Case 2
                Return m_d.KeyDown1(Nome, m_sep, info, sender, e, txt)

            Case Else
                Return AppComando.Risposta.DatoIgnorato

        End Select
    End Function
    Protected Overrides Function OnRipetiDaPasso(ByVal info As IAppInfoComandi) As Integer
        ' A repeat skips the text step and asks again for the start point.
        If m_ri Then
            info.RichiediDato(Nome, RichiestaPunto0)
            Return 1
        Else
            Return MyBase.OnRipetiDaPasso(info)
        End If
    End Function
    ''' <summary>
    ''' Redraws the control before undo or cancel, as the other two-point classes do.
    ''' </summary>
    Protected Overrides Function OnAnnullaUltimoPasso(ByVal info As IAppCmdRichieste) As Boolean
        m_cad.CadFormRidisegna()
        Return True

    End Function
    Protected Overrides Function OnAnnulla() As String
        m_cad.CadFormRidisegna()
        Return MyBase.OnAnnulla()

    End Function
    Protected Overrides Function OnAnnulla(ByVal info As IAppCmdMessaggi) As Boolean
        m_cad.CadFormRidisegna()
        Return MyBase.OnAnnulla(info)

    End Function

End Class
