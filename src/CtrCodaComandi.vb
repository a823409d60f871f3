Imports System.ComponentModel

''' <summary>Controllo per visualizzare e gestire l'andamento della coda dei comandi.</summary>
Public Class CtrCodaComandi

 ''' <summary>Coda per visualizzare usata attualmente nel controllo.</summary>
 ''' <remarks> Se è nothing nessuna coda collegata.</remarks>
 Private WithEvents m_cc As AppCodaComandi

 ''' <summary>
 ''' Inizializza una nuova istanza della classe CrtCodaComandi.
 ''' </summary>
 Public Sub New()
  ' Runs only while the control is hosted by the designer; at run time UsageMode is Runtime and
  ' the call is skipped.
  If (LicenseManager.UsageMode = LicenseUsageMode.Designtime) Then FlightControl.LaunchStatusCheck(Me.GetType, Me, True)
  ' Chiamata richiesta da Progettazione Windows Form.
  InitializeComponent()

  ' Inizializza formattazione.
  m_cc = Nothing
  ' m_cc is Nothing here, so this puts the control in its detached state with every label and
  ' button disabled.
  CtrImposta()
 End Sub

#Region "Proprietà per la gestione dei comandi."
 ''' <summary>Coda per visualizzare usata attualmente nel controllo.</summary>
 ''' <remarks> Se è nothing nessuna coda collegata.</remarks>
 <Category("MideVan"), Description("Coda dei comandi gestita da questo controllo."), _
  DefaultValue(GetType(AppCodaComandi), Nothing)> _
 Public Property CmdCoda() As AppCodaComandi
  Get
   Return m_cc
  End Get
  Set(ByVal value As AppCodaComandi)
   ' Assigning goes through AssegnaCoda, so setting the same queue again does not reset the
   ' labels.
   AssegnaCoda(value)
  End Set
 End Property

 ''' <summary>Assegna una coda di comandi al controllo per visualizzarne lo stato
 '''  e le azioni correlate.</summary>
 ''' <param name="cc">Coda dei comandi da associare al controllo.</param>
 Private Sub AssegnaCoda(ByVal cc As AppCodaComandi)
  ' Controlla se è la stessa coda.
  If m_cc Is cc Then Exit Sub

  ' Estrae nuova coda.
  m_cc = cc

  ' Reinizializza il controllo alla nuova coda.
  CtrImposta()
 End Sub

 ''' <summary>Inizializza lo stato del controllo.</summary>
 Private Sub CtrImposta()
  ' Controlla se esiste una coda.
  If m_cc Is Nothing Then

   c_nc.Text = "Nessuna coda collegata."
   c_nc.Enabled = False
   c_cp.Text = String.Empty
   c_cp.Enabled = False
   c_ca.Text = String.Empty
   c_ca.Enabled = False
   c_cr.Text = String.Empty
   c_cr.Enabled = False
   c_chcmd.Enabled = False
   c_ascmd.Enabled = False
   c_atcmd.Enabled = False
   ' The log is cleared only when the queue is detached; attaching a different queue keeps the
   ' messages already listed.
   c_lm.Items.Clear()
   c_lm.Enabled = False
   c_svlm.Enabled = False

  Else

   ' For example, 3 queued commands with a limit of 10 show "Numero di comandi in coda 3 (max.
   ' 10).".
   c_nc.Text = String.Format("Numero di comandi in coda {0} (max. {1}).", m_cc.Numero, m_cc.NumeroMax)
   c_nc.Enabled = True
   If m_cc.Piena Then
    c_cp.Text = "La coda è piena."
   Else
    c_cp.Text = String.Empty
   End If
   c_cp.Enabled = True
   If m_cc.Nome = String.Empty Then
    c_ca.Text = "Nessun comando attivo."
   Else
    ' The step is shown one higher than Passo, so Passo = 2 is displayed as "Passo 3".
    c_ca.Text = String.Format("{0} - Passo {1}", m_cc.Nome, m_cc.Passo + 1)
   End If
   c_ca.Enabled = True
   ' Title and text are joined as "Titolo - Testo" when both are set, either one alone is shown by
   ' itself, and neither leaves the label empty.
   If Not m_cc.RichiestaTitolo = String.Empty Then
    If Not m_cc.RichiestaTesto = String.Empty Then
     c_cr.Text = String.Format("{0} - {1}", m_cc.RichiestaTitolo, m_cc.RichiestaTesto)
    Else
     c_cr.Text = m_cc.RichiestaTitolo
    End If
   Else
    If Not m_cc.RichiestaTesto = String.Empty Then
     c_cr.Text = m_cc.RichiestaTesto
    Else
     c_cr.Text = String.Empty
    End If
   End If
   c_cr.Enabled = True
   c_chcmd.Enabled = True
   c_ascmd.Enabled = True
   c_atcmd.Enabled = True
   c_lm.Enabled = True
   c_svlm.Enabled = True

  End If
 End Sub

 ''' <summary>Chiude il comando corrente torando ad accodare e ad eseguire
 '''  i successivi.</summary>
 Private Sub c_chcmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles c_chcmd.Click
  ' Controlla se esiste una coda.
  If m_cc Is Nothing Then Exit Sub

  m_cc.Chiudi()
 End Sub

 ''' <summary>Annulla la richiesta corrente ma continua ad eseguire il comando
 '''  senza rimetterlo in coda.</summary>
 Private Sub c_ascmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles c_ascmd.Click
  ' Controlla se esiste una coda.
  If m_cc Is Nothing Then Exit Sub

  m_cc.Annulla(True)
 End Sub

 ''' <summary>Annulla tutte le richieste e di comandi in coda.</summary>
 Private Sub c_atcmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles c_atcmd.Click
  ' Controlla se esiste una coda.
  If m_cc Is Nothing Then Exit Sub

  m_cc.AnnullaTutto(True)
 End Sub

 ''' <summary>Cancella i messaggi dalla lista.</summary>
 Private Sub c_svlm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles c_svlm.Click
  ' Cancella i messaggi.
  c_lm.Items.Clear()
 End Sub

 ''' <summary>Messaggio per l'utente.</summary>
 ''' <param name="e">Parametri degli eventi connessi al messaggio.</param>
 Private Sub m_cc_IsCmdMessaggio(ByVal sender As Object, ByVal e As Msg.MessaggioEventArgs) Handles m_cc.IsCmdMessaggio
  ' Only Informazione messages go to the log without interrupting the user; every other type opens a
  ' message box.
  Select Case e.Tipo
   Case Msg.TipoMessaggio.Informazione : c_lm.Items.Add(String.Format("{0} - {1}", e.Titolo, e.Testo))
   Case Else
    Dim msgbx As IMsgAscoltatore = New AppMsgMessageBox
    msgbx.Messaggio(e.Testo, e.Titolo, e.Tipo)
  End Select
 End Sub

 ''' <summary>Domanda per l'utente.</summary>
 ''' <param name="e">Parametri degli eventi connessi al messaggio.</param>
 Private Sub m_cc_IsCmdDomanda(ByVal sender As Object, ByVal e As Msg.DomandaEventArgs) Handles m_cc.IsCmdDomanda
  Dim msgbx As IMsgDialogo = New AppMsgMessageBox
  ' The answer goes back to whoever raised the event through e.Risposta, so this must be set
  ' before the handler returns.
  e.Risposta = msgbx.Domanda(e.Testo, e.Titolo, e.Tipo)
 End Sub

 ''' <summary>Annullamento di un comando.</summary>
 ''' <param name="e">Parametri degli eventi connessi al comando.</param>
 Private Sub m_cc_IsCmdAnnullato(ByVal sender As Object, ByVal e As AppCodaComandi.AppComandoEventArgs) Handles m_cc.IsCmdAnnullato
  c_lm.Items.Add(String.Format("Comando ""{0}"" Annullato.", e.Nome))
  ' Labels are rebuilt from the queue after the log line is added, so count and active command
  ' follow each event.
  CtrImposta()
 End Sub

 ''' <summary>Esecuzione di un passo.</summary>
 ''' <param name="e">Parametri degli eventi connessi al comando.</param>
 Private Sub m_cc_IsCmdPassoEseguito(ByVal sender As Object, ByVal e As AppCodaComandi.AppComandoEventArgs) Handles m_cc.IsCmdPassoEseguito
  CtrImposta()
 End Sub

 ''' <summary>Annullamento di un passo.</summary>
 ''' <param name="e">Parametri degli eventi connessi al comando.</param>
 Private Sub m_cc_IsCmdPassoAnnullato(ByVal sender As Object, ByVal e As AppCodaComandi.AppComandoEventArgs) Handles m_cc.IsCmdPassoAnnullato
  c_lm.Items.Add("Ultimo passo annullato.")
  CtrImposta()
 End Sub

 ''' <summary>Avvio di un comando.</summary>
 ''' <param name="e">Parametri degli eventi connessi al comando.</param>
 Private Sub m_cc_IsCmdAvviato(ByVal sender As Object, ByVal e As AppCodaComandi.AppComandoEventArgs) Handles m_cc.IsCmdAvviato
  c_lm.Items.Add(String.Format("Comando ""{0}"" Avviato.", e.Nome))
  CtrImposta()
 End Sub

 ''' <summary>Fine di un comando.</summary>
 ''' <param name="e">Parametri degli eventi connessi al comando.</param>
 Private Sub m_cc_IsCmdEseguito(ByVal sender As Object, ByVal e As AppCodaComandi.AppComandoEventArgs) Handles m_cc.IsCmdEseguito
  c_lm.Items.Add(String.Format("Comando ""{0}"" Eseguito.", e.Nome))
  CtrImposta()
 End Sub

 ''' <summary>Richiesta da eseguire prima di proseguire nell'esecuzione del comando.</summary>
 ''' <param name="e">Parametri degli eventi connessi al comando.</param>
 Private Sub m_cc_IsCmdRichiesta(ByVal sender As Object, ByVal e As AppCodaComandi.AppRichiestaEventArgs) Handles m_cc.IsCmdRichiesta
  c_cr.Text = String.Format("{0} - {1}", e.Titolo, e.Testo)
  ' Same title and text rule as in CtrImposta.
  If Not e.Titolo = String.Empty Then
   If Not e.Testo = String.Empty Then
    c_cr.Text = String.Format("{0} - {1}", e.Titolo, e.Testo)
   Else
    c_cr.Text = e.Titolo
   End If
  Else
   If Not e.Testo = String.Empty Then
    c_cr.Text = e.Testo
   Else
    c_cr.Text = String.Empty

   End If
  End If
 End Sub

 ''' <summary>Annulla le eventuali richieste pendenti.</summary>
 ''' <param name="e">Parametri degli eventi connessi al comando.</param>
 Private Sub m_cc_IsCmdCancellaRichieste(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_cc.IsCmdCancellaRichieste
  ' Only the request label is cleared; count, full state and active command keep their values
  ' until the next refresh.
  c_cr.Text = String.Empty
 End Sub
#End Region

End Class
