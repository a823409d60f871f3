Imports System.Windows.Forms

''' <summary>
''' Rappresenta un comando eseguibile dall'applicazione e quindi il prototipo dei comandi.
''' </summary>
Public MustInherit Class AppComando

#Region " Interfaccia. "

    ''' <summary>
    ''' Tipi di risposta restituita dalle varie funzioni 
    ''' </summary>
    Public Enum Risposta
        ''' <summary>
        ''' Il comando ignora tale dato.
        ''' </summary>
        DatoIgnorato = 0
        ''' <summary>
        ''' Il comando non accetta tale dato.
        ''' </summary>
        DatoErrato = 1
        ''' <summary>
        ''' Il comando accetta tale dato ma può eseguire il passo successivo. Questo può essere utile quando si richiede una serie
        ''' di dati da inserire in sequenza.
        ''' </summary>
        DatoAccettato = 2
        ''' <summary>
        ''' Il comando accetta tale dato e può essere eseguito.
        ''' </summary>
        DatiCompleti = 3
    End Enum

    ''' <summary>
    ''' Restituisce il nome del comando.
    ''' </summary>
    Public MustOverride ReadOnly Property Nome() As String

    ''' <summary>
    ''' Avvia il comando.
    ''' </summary>
    ''' <remarks>La funzione restituisce False e viene sempre invocata. Il comando richiede
    ''' i dati necessari ma non esegue nulla.</remarks>
    Protected MustOverride Function OnAvvia(ByVal info As IAppCmdRichieste) As Boolean

    ''' <summary>
    ''' Esegue il comando e restituisce una stringa con eventuali messaggi da
    ''' visualizzare.
    ''' </summary>
    Protected MustOverride Function OnEsegui() As String

    ''' <summary>
    ''' Indica il passo corrente del comando. A partire da 0 e incrementato automaticamente di 1 ogni volta
    ''' che un dato è accettato e senza eseguire il comando.
    ''' </summary>
    Public ReadOnly Property Passo() As Integer
        Get
            Return m_ip
        End Get
    End Property

    ''' <summary>
    ''' Indica la data e l'ora in cui il comando corrente è stato avviato o rimane avviato nel caso il comando è stato
    ''' sospeso. Se il comando non è attivo, allora restituisce DateTime.MinValue.
    ''' </summary>
    Public ReadOnly Property IstanteAvvio() As DateTime
        Get
            Return m_ia
        End Get
    End Property

    ''' <summary>
    ''' Indica che il comando è stato eseguito o annullato.
    ''' </summary>
    Public ReadOnly Property Ultimato() As Boolean
        Get
            Return m_ul
        End Get
    End Property

    ''' <summary>
    ''' Indica il numero di volte in cui il comando è stato eseguito. Normalmente rimane a 0 fino a che il comando non è
    ''' stato eseguito. Nel caso di comando ripetitivo, ogni volta che è eseguito si incrementa di 1.
    ''' </summary>
    Public ReadOnly Property NumeroEsecuzioni() As Integer
        Get
            Return m_ne
        End Get
    End Property

    ''' <summary>
    ''' Avvia questo comando e richiede, se necessario, i dati. Se non sono richiesti dati, esegue direttamente il comando.
    ''' </summary>
    Friend Function Avvia(ByVal info As IAppInfoComandi) As Boolean
        ' Only the step and the start time are reset here. Ultimato and NumeroEsecuzioni keep the
        ' values from any earlier run of this instance.
        m_ip = 0
        m_ia = DateTime.Now
        ' If OnAvvia returns True, the command runs at once through the DatiCompleti path.
        ' Otherwise the step stays at 0 and False is returned while the command waits for input.
        If OnAvvia(info) Then
            Return EseguiPasso(Risposta.DatiCompleti, info)
        Else
            Return EseguiPasso(Risposta.DatoIgnorato, info)
        End If
    End Function

    ''' <summary>
    ''' This is the single place where an input answer changes state, and it returns True only when
    ''' the command has run. DatoIgnorato and DatoErrato leave the step unchanged. DatoAccettato
    ''' moves the step on by one and returns False, the default Boolean value.
    ''' </summary>
    Private Function EseguiPasso(ByVal ris As Risposta, _
                                 ByVal info As IAppInfoComandi) As Boolean
        Select Case ris
            Case Risposta.DatiCompleti
                ' If OnEsegui throws, none of the lines below run: the count does not rise, the
                ' command is not marked finished and the pending requests stay open.
                Dim s As String = OnEsegui()
                m_ne = m_ne + 1
                m_ul = True
                info.CancellaRichieste()
                ' The VB string comparison treats Nothing as empty, so a Nothing result also sends
                ' no message.
                If s <> String.Empty Then
                    info.InviaMessaggio(s, TitoloMessaggi, Msg.TipoMessaggio.Informazione)
                End If
                Return True
            Case Risposta.DatoAccettato
                ' There is no Return in this branch, so the function ends with the default False.
                m_ip = m_ip + 1
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Ripete questo comando da un determinato passo, specificato nell'apposita funzione. Restituisce il passo
    ''' a cui ripetere il comando oppure un valore negativo se il comando non può essere ripetuto.
    ''' </summary>
    Friend Function RipetiDaPasso(ByVal info As IAppInfoComandi) As Integer
        ' A negative result leaves the current step as it was, so a command that cannot repeat
        ' keeps its last step. The base OnRipetiDaPasso always returns -1.
        Dim i As Integer = OnRipetiDaPasso(info)

        If i >= 0 Then m_ip = i
        Return i

    End Function

    ''' <summary>
    ''' Chiude questo comando prima della sua esecuzione.
    ''' </summary>
    ''' <params name="info">Le informazioni comandi dell'applicazione.</params>
    ''' <remarks>Questa funzione permette di chiudere i comandi ripetitivi terminando l'ultima
    ''' esecuzione.</remarks>
    Friend Function Chiudi(ByVal info As IAppInfoComandi) As Boolean
        ' A successful close counts as an execution and marks the command finished, like
        ' DatiCompleti, but OnEsegui is not called. With the base OnChiudi, which always refuses,
        ' this always shows "Comando non chiuso."
        Dim ris As Boolean = OnChiudi(info)
        If ris Then
            m_ne = m_ne + 1
            m_ul = True
            info.CancellaRichieste()
        Else
            info.InviaMessaggio("Comando non chiuso.", TitoloMessaggi, Msg.TipoMessaggio.Errore)
        End If
        Return ris
    End Function

    ''' <summary>
    ''' Annulla l'ultimo passo eseguito.
    ''' </summary>
    Friend Function AnnullaUltimoPasso(ByVal info As IAppInfoComandi) As Boolean
        ' At step 0 there is nothing to undo. OnAnnullaUltimoPasso is not called and no message is
        ' shown.
        If m_ip <= 0 Then Return False

        If OnAnnullaUltimoPasso(info) Then
            m_ip = m_ip - 1
            Return True
        Else
            ' The number shown is Passo + 1. For example, at Passo = 2 the message reads "Passo 3
            ' non annullato."
            info.InviaMessaggio(String.Format("Passo {0} non annullato.", m_ip + 1), TitoloMessaggi, Msg.TipoMessaggio.Errore)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Annulla questo comando così come è prestabilito per esso. Se non è prestabilito nulla, allora chiede all'utente se
    ''' annullare o no.
    ''' </summary>
    Friend Sub Annulla(ByVal info As IAppCmdMessaggi)
        ' The command is marked finished whatever OnAnnulla returns. The execution count is not
        ' increased, and an empty message is not shown.
        Dim m As String = OnAnnulla()
        m_ul = True
        If m <> String.Empty Then
            info.InviaMessaggio(m, TitoloMessaggi, Msg.TipoMessaggio.Informazione)
        End If
    End Sub

    ''' <summary>
    ''' Annulla opzionalmente questo comando. Il comando puo essere sospeso, per permettere il completamento di questo, in questo caso
    ''' la funzione restituisce False.
    ''' </summary>
    Friend Function AnnullaOpzionale(ByVal info As IAppCmdMessaggi) As Boolean
        ' A False result leaves Ultimato unchanged, so the command stays active and can be
        ' resumed.
        If OnAnnulla(info) Then
            m_ul = True
            Return True
        Else
            info.InviaMessaggio("Comando non annullato.", TitoloMessaggi, Msg.TipoMessaggio.Errore)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Every input entry point below passes the override's answer to EseguiPasso. Each returns True
    ''' only when that input completed and ran the command.
    ''' </summary>
    Friend Function MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs, _
                            ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnMouseUp(sender, e, info)
        Return EseguiPasso(ris, info)
    End Function

    Friend Function MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs, _
                              ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnMouseDown(sender, e, info)
        Return EseguiPasso(ris, info)
    End Function

    Friend Function MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs, _
                               ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnMouseClick(sender, e, info)
        Return EseguiPasso(ris, info)
    End Function

    Friend Function MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs, _
                              ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnMouseMove(sender, e, info)
        Return EseguiPasso(ris, info)
    End Function

    Friend Function DoubleClick(ByVal sender As Object, ByVal e As EventArgs, _
                                ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnDoubleClick(sender, e, info)
        Return EseguiPasso(ris, info)
    End Function

    Friend Function CadMouseClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, _
                                  ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnCadMouseClick(sender, e, info)
        Return EseguiPasso(ris, info)

    End Function

    Friend Function CadMouseMove(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, _
                                 ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnCadMouseMove(sender, e, info)
        Return EseguiPasso(ris, info)
    End Function

    Friend Function CadDoubleClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, _
                                   ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnCadDoubleClick(sender, e, info)
        Return EseguiPasso(ris, info)
    End Function

    Friend Function KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs, _
                            ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnKeyDown(sender, e, info)
        Return EseguiPasso(ris, info)
    End Function

    Friend Function KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String, _
                            ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnKeyDown(sender, e, txt, info)
        Return EseguiPasso(ris, info)
    End Function

    Friend Function TextChanged(ByVal sender As Object, ByVal e As EventArgs, _
                                ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnTextChanged(sender, e, info)
        Return EseguiPasso(ris, info)
    End Function

    Friend Function TextChanged(ByVal sender As Object, ByVal e As EventArgs, ByVal txt As String, _
                                ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnTextChanged(sender, e, txt, info)
        Return EseguiPasso(ris, info)
    End Function

    Friend Function CmdTestoCambiato(ByVal sender As Object, ByVal e As CtrTestoComandi.ISCtrComandiEventArgs, _
                                     ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnCmdTestoCambiato(sender, e, info)
        Return EseguiPasso(ris, info)
    End Function

    Friend Function CmdTestoInvio(ByVal sender As Object, ByVal e As CtrTestoComandi.ISCtrComandiEventArgs, _
                                  ByVal info As IAppInfoComandi) As Boolean
        Dim ris As Risposta = OnCmdTestoInvio(sender, e, info)
        Return EseguiPasso(ris, info)
    End Function

    ''' <summary>
    ''' For example, Nome = "Linea" gives the title Comando "Linea", with the quotes included.
    ''' </summary>
    Protected Overridable Function TitoloMessaggi() As String
        Return "Comando """ + Nome + """"
    End Function

#End Region

#Region " Metodi virtuali. "

    ''' <summary>
    ''' Indica se può essere sospeso. Normalmente può essere sospeso e in questo caso non è
    ''' mai richiamato. Se il comando concatena più comandi bisogna che questa proprietà restituisca False.
    ''' </summary>
    Public Overridable Function PuoEssereSospeso(ByVal info As IAppCmdInformazioni) As Boolean
        ' This is the default. A command that chains other commands must override it to return
        ' False.
        Return True
    End Function

    ''' <summary>
    ''' Indica se può essere sospeso. Normalmente può essere sospeso e in questo caso non è
    ''' mai richiamato. Se si vuole che il comando chieda eventuali conferme passare False.
    ''' </summary>
    Public Overridable Function PuoSospendere(ByVal info As IAppCmdInformazioni) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Ripete questo comando da un determinato passo. Se torna un valore negativo allora il comando non può essere ripetuto.
    ''' In genere si ripete sempre dal passo 0 ma può anche ripetersi da un passo precedente. Se si vuole controllare con una raggiuta
    ''' di sicurezza dopo un certo numero di ripetizioni allora si può specificare un passo negativo che causerà l'annullamento
    ''' del comando.
    ''' </summary>
    ''' <param name="info">Le informazioni comandi dell'applicazione.</param>
    Protected Overridable Function OnRipetiDaPasso(ByVal info As IAppInfoComandi) As Integer
        ' By default -1 is returned, so the command is not repeated.
        Return -1
    End Function

    ''' <summary>
    ''' Chiude questo comando prima della sua esecuzione.
    ''' </summary>
    Protected Overridable Function OnChiudi(ByVal info As IAppCmdMessaggi) As Boolean
        ' By default a close is refused, and Chiudi then shows an error.
        Return False
    End Function

    ''' <summary>
    ''' Annulla l'ultimo passo eseguito. Restituisce True se è possibile annullare. Se si restituisce
    ''' False l'annullamento non avviene.
    ''' </summary>
    Protected Overridable Function OnAnnullaUltimoPasso(ByVal info As IAppCmdRichieste) As Boolean
        ' By default an undo is refused. The step then stays as it is and an error message is
        ' shown.
        Return False
    End Function

    ''' <summary>
    ''' Annulla questo comando così come è prestabilito per esso. In genere resituisce Comando Annullato, e non richiede conferme.
    ''' </summary>
    Protected Overridable Function OnAnnulla() As String
        ' An empty result means Annulla shows no message.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Annulla opzionalmente questo comando. In genere resituisce True  non cancella nulla che dipende 
    ''' tipicamente dai dati immessi nei passi precedenti.
    ''' </summary>
    Protected Overridable Function OnAnnulla(ByVal info As IAppCmdMessaggi) As Boolean
        ' By default an optional cancel is always accepted.
        Return True
    End Function

    Protected Overridable Function OnMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs, _
                                             ByVal info As IAppInfoComandi) As Risposta
        ' Every input handler ignores its event by default, so an unhandled input never changes
        ' the step.
        Return Risposta.DatoIgnorato
    End Function

    Protected Overridable Function OnMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs, _
                                               ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatoIgnorato
    End Function

    Protected Overridable Function OnMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs, _
                                                ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatoIgnorato
    End Function

    Protected Overridable Function OnMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs, _
                                               ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatoIgnorato
    End Function

    Protected Overridable Function OnDoubleClick(ByVal sender As Object, ByVal e As EventArgs, _
                                                 ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatoIgnorato
    End Function

    Protected Overridable Function OnCadMouseClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, _
                                                   ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatoIgnorato
    End Function

    Protected Overridable Function OnCadMouseMove(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, _
                                                  ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatoIgnorato
    End Function

    Protected Overridable Function OnCadDoubleClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs, _
                                                    ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatoIgnorato
    End Function

    Protected Overridable Function OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs, _
                                             ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatoIgnorato
    End Function

    Protected Overridable Function OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String, _
                                             ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatoIgnorato
    End Function

    Protected Overridable Function OnTextChanged(ByVal sender As Object, ByVal e As EventArgs, _
                                                 ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatoIgnorato
    End Function

    Protected Overridable Function OnTextChanged(ByVal sender As Object, ByVal e As EventArgs, ByVal txt As String, _
                                                 ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatoIgnorato
    End Function

    Protected Overridable Function OnCmdTestoCambiato(ByVal sender As Object, ByVal e As CtrTestoComandi.ISCtrComandiEventArgs, _
                                                      ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatoIgnorato
    End Function

    Protected Overridable Function OnCmdTestoInvio(ByVal sender As Object, ByVal e As CtrTestoComandi.ISCtrComandiEventArgs, _
                                                   ByVal info As IAppInfoComandi) As Risposta
        Return Risposta.DatoIgnorato
    End Function

#End Region

#Region " Dati "


    ''' <summary>
    ''' m_ip is the current step. It is set to 0 by Avvia, raised by DatoAccettato, lowered by a
    ''' successful undo and set by RipetiDaPasso.
    ''' </summary>
    Private m_ip As Integer = 0
    ''' <summary>
    ''' m_ia stays MinValue until the first Avvia. No code here sets it back.
    ''' </summary>
    Private m_ia As DateTime = DateTime.MinValue
    ''' <summary>
    ''' m_ul is set to True by execution, close or cancel. Nothing here clears it.
    ''' </summary>
    Private m_ul As Boolean = False
    Private m_ne As Integer = 0

#End Region

End Class
