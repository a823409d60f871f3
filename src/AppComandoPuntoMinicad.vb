' Builds an abstract command that asks for a single point on a CtrMiniCad. Clicks, double clicks
' and typed text go to an AppComandiStandard.DatiPuntoCad object, whose Risposta then drives the
' base EseguiPasso. OnAvvia only prompts and returns False, so execution waits for that answer.
' PuntoReale exposes the point held by the data object. Unlike the two-point commands, these
' handlers do not look at Passo.
Imports System.Windows.Forms

''' <summary>
''' Rappresenta un comando che richiede un punto e fornisce le funzioni necessarie per richiedere un punto
''' e gestisce anche il punto da tastiera controllando il MiniCad.
''' </summary>
Public MustInherit Class AppComandoPuntoMinicad
    Inherits AppComando

#Region " Interfaccia. "

    ''' <summary>
    ''' Defaults to space, comma and semicolon as coordinate separators and to no repetition.
    ''' </summary>
    Public Sub New(ByVal c As CtrMiniCad, ByVal dc As Boolean)
        Me.New(c, dc, False, New Char() {" "c, ","c, ";"c})
    End Sub

    Public Sub New(ByVal c As CtrMiniCad, ByVal dc As Boolean, ByVal ri As Boolean)
        Me.New(c, dc, ri, New Char() {" "c, ","c, ";"c})
    End Sub

    ''' <summary>
    ''' The transform delegates bind the overridable methods, so a derived class's overrides are the
    ''' versions the data object calls.
    ''' </summary>
    Public Sub New(ByVal c As CtrMiniCad, ByVal dc As Boolean, ByVal ri As Boolean, _
                   ByVal sep As Char())
        m_cad = c
        m_d = New AppComandiStandard.DatiPuntoCad(dc)
        m_d.TrasformaPuntoDaMouse = New Deleg.FunG2dPunto(AddressOf TrasformaPuntoDaMouse)
        m_d.TrasformaPuntoDaTastiera = New Deleg.FunG2dPunto(AddressOf TrasformaPuntoDaTastiera)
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

    Protected ReadOnly Property PuntoReale() As G2dPunto
        Get
            Return m_d.PuntoReale
        End Get
    End Property

    ''' <summary>
    ''' The array is read on each key event, so a new one applies from the next typed entry.
    ''' </summary>
    Protected Property SeparatoriTesto() As Char()
        Get
            Return m_sep
        End Get
        Set(ByVal value() As Char)
            m_sep = value
        End Set
    End Property

    Protected Overridable ReadOnly Property RichiestaPunto() As String
        Get
            Return "Selezionare un punto sul disegno."
        End Get
    End Property

    ''' <summary>
    ''' Returns the point unchanged by default; the data object reaches it through the delegate set
    ''' in the constructor.
    ''' </summary>
    Protected Overridable Function TrasformaPuntoDaMouse(ByVal p As G2dPunto) As G2dPunto
        Return p
    End Function

    Protected Overridable Function TrasformaPuntoDaTastiera(ByVal p As G2dPunto) As G2dPunto
        Return p
    End Function

#End Region

#Region " Interfaccia col comando standard. "

    Protected Overrides Function OnAvvia(ByVal info As IAppCmdRichieste) As Boolean
        info.RichiediDato(Nome, RichiestaPunto)
        Return False
    End Function

    ''' <summary>
    ''' Every click goes to the data object whatever Passo is; a DatiCompleti answer runs OnEsegui,
    ''' while DatoAccettato would only raise Passo.
    ''' </summary>
    Protected Overrides Function OnCadMouseClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, _
                                                 ByVal info As IAppInfoComandi) As Risposta
        Return m_d.CadMouseClick(Nome, info, m_cad, sender, e)
    End Function

    Protected Overrides Function OnCadDoubleClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, _
                                                  ByVal info As IAppInfoComandi) As Risposta
        Return m_d.CadDoubleClick(Nome, info, m_cad, sender, e)
    End Function

    Protected Overrides Function OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String, _
                                           ByVal info As IAppInfoComandi) As Risposta

        Return m_d.KeyDown(Nome, m_sep, info, sender, e, txt)

    End Function

    Protected Overrides Function OnRipetiDaPasso(ByVal info As IAppInfoComandi) As Integer
        ' With repetition on, the prompt is shown again and 0 returns the base to Passo 0;
        ' otherwise the base -1 means the command is not repeated.
        If m_ri Then
            info.RichiediDato(Nome, RichiestaPunto)
            Return 0
        Else
            Return MyBase.OnRipetiDaPasso(info)
        End If
    End Function

#End Region

#Region " Dati. "

    Private m_cad As CtrMiniCad
    Private m_d As AppComandiStandard.DatiPuntoCad
    Private m_ri As Boolean
    Private m_sep() As Char

#End Region

End Class
