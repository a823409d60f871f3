' Builds an abstract command that collects two points on a CtrMiniCad and hands mouse and keyboard
' input to an AppComandiStandard.DatiRettangoloCad object, which holds the points. OnAvvia prompts
' for the first point and returns False, so the base Avvia leaves the command waiting at Passo 0.
' Each handler picks the data object's step-0 or step-1 routine by Passo. The Risposta it gets
' back goes to the base EseguiPasso: DatoAccettato moves Passo to 1, and DatiCompleti runs
' OnEsegui. Undo and cancel redraw the control before giving their answers.
Imports System.Windows.Forms

''' <summary>
''' Rappresenta un comando che richiede due punti di un finestra e fornisce le funzioni necessarie per richiedere i due punti
''' e gestisce anche i punti da tastiera controllando il MiniCad.
''' </summary>
Public MustInherit Class AppComandoFinestraMinicad
    Inherits AppComando

#Region " Interfaccia. "

    Public Sub New(ByVal c As CtrMiniCad, ByVal ap As Boolean)
        Me.New(c, ap, False, New Char() {" "c, ","c, ";"c})
    End Sub

    Public Sub New(ByVal c As CtrMiniCad, ByVal ap As Boolean, ByVal ri As Boolean)
        Me.New(c, ap, ri, New Char() {" "c, ","c, ";"c})
    End Sub

    ''' <summary>
    ''' The delegates bind the overridable hooks, so a derived class's overrides of the point
    ''' transforms and of DisegnoInCadMouseMove1 are the versions the data object calls.
    ''' </summary>
    Public Sub New(ByVal c As CtrMiniCad, ByVal ap As Boolean, ByVal ri As Boolean, _
                   ByVal sep As Char())
        m_cad = c
        m_d = New AppComandiStandard.DatiRettangoloCad(ap)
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

#End Region

#Region " Metodi protetti. "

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

    ''' <summary>
    ''' The array is read on every key event, so a new one takes effect from the next typed entry.
    ''' </summary>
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

    ''' <summary>
    ''' This prompt is handed to the step-0 click and key routines for the second point.
    ''' </summary>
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

#End Region

#Region " Interfaccia col comando standard. "

    Protected Overrides Function OnAvvia(ByVal info As IAppCmdRichieste) As Boolean
        info.RichiediDato(Nome, RichiestaPunto0)
        Return False
    End Function

    Protected Overrides Function OnCadMouseClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, _
                                                 ByVal info As IAppInfoComandi) As Risposta
        ' Passo 0 waits for the first point and any later step for the second; the click's answer
        ' is what advances or executes the command in EseguiPasso.
        If Me.Passo = 0 Then
            Return m_d.CadMouseClick0(Nome, RichiestaPunto1, info, m_cad, sender, e)
        Else
            Return m_d.CadMouseClick1(Nome, info, m_cad, sender, e)
        End If
    End Function

    Protected Overrides Function OnCadMouseMove(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, _
                                                ByVal info As IAppInfoComandi) As Risposta
        ' Mouse moves matter only while the second point is awaited, and the data object's answer
        ' is passed on unchanged to EseguiPasso.
        If Me.Passo = 1 Then
            Return m_d.CadMouseMove1(m_cad, info, sender, e)
        End If
        Return Risposta.DatoIgnorato
    End Function

    Protected Overrides Function OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String, _
                                           ByVal info As IAppInfoComandi) As Risposta

        If Me.Passo = 0 Then
            Return m_d.KeyDown0(Nome, RichiestaPunto1, m_sep, info, sender, e, txt)
        Else
            Return m_d.KeyDown1(Nome, m_sep, info, sender, e, txt)
        End If

    End Function

    Protected Overrides Function OnRipetiDaPasso(ByVal info As IAppInfoComandi) As Integer
        ' With repetition on, the first point is asked for again, and 0 makes the base
        ' RipetiDaPasso reset Passo to 0; otherwise the base -1 leaves Passo alone and reports
        ' that the command cannot repeat.
        If m_ri Then
            info.RichiediDato(Nome, RichiestaPunto0)
            Return 0
        Else
            Return MyBase.OnRipetiDaPasso(info)
        End If
    End Function

    ''' <summary>
    ''' The base calls this only when Passo is above 0 and subtracts one on True, so undoing from
    ''' Passo 1 goes back to waiting for the first point after the redraw.
    ''' </summary>
    Protected Overrides Function OnAnnullaUltimoPasso(ByVal info As IAppCmdRichieste) As Boolean
        m_cad.CadFormRidisegna()
        Return True
    End Function

    ''' <summary>
    ''' Both cancel paths redraw the control first and then keep the base results: no message, and
    ''' cancellation accepted.
    ''' </summary>
    Protected Overrides Function OnAnnulla() As String
        m_cad.CadFormRidisegna()
        Return MyBase.OnAnnulla()
    End Function

    Protected Overrides Function OnAnnulla(ByVal info As IAppCmdMessaggi) As Boolean
        m_cad.CadFormRidisegna()
        Return MyBase.OnAnnulla(info)
    End Function

#End Region

#Region " Dati. "

    Private m_cad As CtrMiniCad
    Private m_d As AppComandiStandard.DatiRettangoloCad
    Private m_ri As Boolean
    Private m_sep() As Char

#End Region

End Class
