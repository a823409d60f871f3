''' <summary>
''' Ascoltatore che mostra ogni messaggio e ogni domanda in una finestra di messaggio.
''' </summary>
Public Class AppMsgMessageBox
    Implements IMsgAscoltatore, IMsgDialogo

    Public Sub New()
    End Sub

#Region "IMsgAscoltatore"

    Public Sub Messaggio(ByVal testo As String, ByVal tipo As Msg.TipoMessaggio) Implements IMsgAscoltatore.Messaggio
        Messaggio(testo, String.Empty, tipo)
    End Sub

    ''' <summary>
    ''' Mostra il messaggio con l'icona del tipo (informazione, avviso, errore).
    ''' </summary>
    Public Sub Messaggio(ByVal testo As String, ByVal titolo As String, ByVal tipo As Msg.TipoMessaggio) Implements IMsgAscoltatore.Messaggio
        Dim ico As MessageBoxIcon
        Select Case tipo
            Case Msg.TipoMessaggio.Errore : ico = MessageBoxIcon.Error
            Case Msg.TipoMessaggio.Avviso : ico = MessageBoxIcon.Warning
            Case Else : ico = MessageBoxIcon.Information
        End Select
        MessageBox.Show(testo, titolo, MessageBoxButtons.OK, ico)
    End Sub

#End Region

#Region "IMsgDialogo"

    ''' <summary>
    ''' Mostra la domanda con i pulsanti del tipo e restituisce la risposta; la chiusura senza
    ''' scelta dà TipoRisposta.Nessuna.
    ''' </summary>
    Public Function Domanda(ByVal testo As String, ByVal titolo As String, ByVal tipo As Msg.TipoDomanda) As Msg.TipoRisposta Implements IMsgDialogo.Domanda
        Dim btn As MessageBoxButtons
        Select Case tipo
            Case Msg.TipoDomanda.SiNoAnnulla : btn = MessageBoxButtons.YesNoCancel
            Case Msg.TipoDomanda.OkAnnulla : btn = MessageBoxButtons.OKCancel
            Case Else : btn = MessageBoxButtons.YesNo
        End Select
        Select Case MessageBox.Show(testo, titolo, btn, MessageBoxIcon.Question)
            Case DialogResult.Yes : Return Msg.TipoRisposta.Si
            Case DialogResult.No : Return Msg.TipoRisposta.No
            Case DialogResult.OK : Return Msg.TipoRisposta.Ok
            Case DialogResult.Cancel : Return Msg.TipoRisposta.Annulla
            Case Else : Return Msg.TipoRisposta.Nessuna
        End Select
    End Function

#End Region

End Class
