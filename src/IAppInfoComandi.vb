''' <summary>
''' Coda di comandi: avvio, chiusura, annullamento e smistamento dei dati di ingresso
''' al comando in cima alla coda.
''' </summary>
Public Interface IAppInfoComandi
    Inherits IAppCmdInformazioni, IAppCmdMessaggi, IAppCmdRichieste

#Region "Gestione comandi"

    ''' <summary>
    ''' These operations start, close and cancel commands in the queue whose state
    ''' IAppCmdInformazioni exposes. The forzato flag is handed to the implementation unchanged.
    ''' </summary>
    Function Avvia(ByVal cmd As AppComando) As Boolean
    Function Chiudi() As Boolean
    Sub ChiudiOAnnulla(ByVal forzato As Boolean)
    Function AnnullaUltimoPasso() As Boolean
    Sub Annulla(ByVal forzato As Boolean)
    Sub AnnullaTutto(ByVal forzato As Boolean)

#End Region

#Region "Dati di ingresso"

    ''' <summary>
    ''' Every input member has the (sender, e) shape of a Windows Forms event handler, so it can be
    ''' attached directly to a control's event and passed on to the command at the head of the
    ''' queue.
    ''' </summary>
    Sub DatiMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
    Sub DatiMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
    Sub DatiMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
    Sub DatiMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
    Sub DatiDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
    Sub DatiCadMouseClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs)
    Sub DatiCadMouseMove(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs)
    Sub DatiCadDoubleClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs)
    Sub DatiKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
    ''' <summary>
    ''' This overload also carries a text alongside the key event arguments.
    ''' </summary>
    Sub DatiKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String)
    Sub DatiTextChanged(ByVal sender As Object, ByVal e As EventArgs)
    Sub DatiTextChanged(ByVal sender As Object, ByVal e As EventArgs, ByVal txt As String)
    ''' <summary>
    ''' Text changes, Enter and Escape from CtrTestoComandi arrive through three separate entry
    ''' points.
    ''' </summary>
    Sub DatiCmdTestoCambiato(ByVal sender As Object, ByVal e As CtrTestoComandi.ISCtrComandiEventArgs)
    Sub DatiCmdTestoInvio(ByVal sender As Object, ByVal e As CtrTestoComandi.ISCtrComandiEventArgs)
    Sub DatiCmdTestoEscape(ByVal sender As Object, ByVal e As EventArgs)

#End Region

End Interface
