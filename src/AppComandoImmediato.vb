' Turns the base command cycle into one-shot execution. OnAvvia returns True, so the base Avvia at
' once calls EseguiPasso with DatiCompleti, which runs OnEsegui, counts the run, marks the command
' finished and clears pending requests. Nome and OnEsegui are the MustOverride members left to a
' derived class, and the overrides here are sealed. None of these handlers returns DatoAccettato,
' so they never advance Passo.
Imports System.Windows.Forms

''' <summary>
''' Rappresenta un comando semplice eseguibile dall'applicazione senza richiedere dati. Eventuali comandi
''' di finestre di dialogo non sono classificati come comandi immediati però possono comunque essere eseguiti
''' durante l'esecuzione di un comando di dialogo.
''' </summary>
Public MustInherit Class AppComandoImmediato
    Inherits AppComando

#Region " Interfaccia. "

    ''' <summary>
    ''' Returning False marks the command as not suspendable; the base default is True.
    ''' </summary>
    Public NotOverridable Overrides Function PuoEssereSospeso(ByVal info As IAppCmdInformazioni) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' True makes the base Avvia execute right away, without requesting any data.
    ''' </summary>
    Protected NotOverridable Overrides Function OnAvvia(ByVal info As IAppCmdRichieste) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' With False, the base Chiudi counts no run and sends the "Comando non chiuso." error.
    ''' </summary>
    Protected NotOverridable Overrides Function OnChiudi(ByVal info As IAppCmdMessaggi) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Undo is refused; at Passo 0 the base returns False before even calling this.
    ''' </summary>
    Protected NotOverridable Overrides Function OnAnnullaUltimoPasso(ByVal info As IAppCmdRichieste) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' An empty string makes the base Annulla mark the command finished without sending a message.
    ''' </summary>
    Protected NotOverridable Overrides Function OnAnnulla() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' True lets the base AnnullaOpzionale mark the command finished instead of reporting it as not
    ''' cancelled.
    ''' </summary>
    Protected NotOverridable Overrides Function OnAnnulla(ByVal info As IAppCmdMessaggi) As Boolean
        Return True
    End Function

#End Region

#Region " Evento di comandi. "

    ''' <summary>
    ''' Any routed event answers DatiCompleti, so each one runs OnEsegui again and adds one to
    ''' NumeroEsecuzioni; for example, two clicks routed after the start bring it from 1 to 3.
    ''' </summary>
    Protected NotOverridable Overrides Function OnMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs, _
                                                             ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatiCompleti
    End Function

    ''' <summary>
    ''' Mouse moves also count as complete data, so every move routed here executes the command
    ''' again.
    ''' </summary>
    Protected NotOverridable Overrides Function OnMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs, _
                                                             ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatiCompleti
    End Function

    Protected NotOverridable Overrides Function OnDoubleClick(ByVal sender As Object, ByVal e As EventArgs, _
                                                               ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatiCompleti
    End Function

    Protected NotOverridable Overrides Function OnCadMouseClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, _
                                                     ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatiCompleti
    End Function

    Protected NotOverridable Overrides Function OnCadMouseMove(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, _
                                                    ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatiCompleti
    End Function

    Protected NotOverridable Overrides Function OnCadDoubleClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, _
                                                      ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatiCompleti
    End Function

    Protected NotOverridable Overrides Function OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs, _
                                                          ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatiCompleti
    End Function

    Protected NotOverridable Overrides Function OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String, _
                                                          ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatiCompleti
    End Function

    Protected NotOverridable Overrides Function OnTextChanged(ByVal sender As Object, ByVal e As EventArgs, _
                                                              ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatiCompleti
    End Function

    Protected NotOverridable Overrides Function OnTextChanged(ByVal sender As Object, ByVal e As EventArgs, ByVal txt As String, _
                                                              ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatiCompleti
    End Function

    Protected NotOverridable Overrides Function OnCmdTestoCambiato(ByVal sender As Object, ByVal e As CtrTestoComandi.ISCtrComandiEventArgs, _
                                                                   ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatiCompleti
    End Function

    ''' <summary>
    ''' Text events execute the command like the others; OnMouseUp and OnMouseDown are the mouse
    ''' events left at the base DatoIgnorato.
    ''' </summary>
    Protected NotOverridable Overrides Function OnCmdTestoInvio(ByVal sender As Object, ByVal e As CtrTestoComandi.ISCtrComandiEventArgs, _
                                                                ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatiCompleti
    End Function

#End Region


End Class
