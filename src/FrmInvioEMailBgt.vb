''' <summary>
''' Collects the sender, recipient, subject, attachment and body of one email, shows them in the
''' form's controls, and sends the message through the c_msg execution control. Each property setter
''' stores its field and calls CtrAggiorna to redraw the controls. A "lock" flag disables its
''' control, so CtrLeggi skips it when copying edits back and keeps the value set through the
''' property. Sending copies the enabled controls back into the fields, disables the buttons, and
''' hands EseguiInvio to c_msg. The completion event then re-enables the buttons, reports the
''' outcome and may close the form.
''' </summary>
Public Class FrmInvioEMailBgt

    Private m_em_nmit As String
    Private m_em_imit As String
    ''' <summary>
    ''' Lock flag for the sender; when True the sender box is disabled and CtrLeggi keeps m_em_nmit
    ''' and m_em_imit as set.
    ''' </summary>
    Private m_em_bmit As Boolean
    Private m_em_ndes As String
    Private m_em_ides As String
    Private m_em_bdes As Boolean
    Private m_em_dogg As String
    Private m_em_bogg As Boolean
    Private m_em_tmsg As String
    ''' <summary>
    ''' No control shows this text, so the user cannot edit it; EseguiInvio appends it after the
    ''' editable body.
    ''' </summary>
    Private m_em_pmsg As String
    Private m_em_bmsg As Boolean

    Private m_em_pall As String
    Private m_em_ball As Boolean
    ''' <summary>
    ''' Zips the attachment into a temporary file before sending; no control shows this, so its
    ''' setter does not redraw.
    ''' </summary>
    Private m_em_call As Boolean

    Private m_em_smtp As String

    ''' <summary>
    ''' Close the form after a send that ends with no errors.
    ''' </summary>
    Private m_cfis As Boolean

    Sub New()

        Me.InitializeComponent()
        m_em_nmit = String.Empty
        m_em_imit = String.Empty
        m_em_bmit = False
        m_em_ndes = String.Empty
        m_em_ides = String.Empty
        m_em_bdes = False
        m_em_dogg = String.Empty
        m_em_bogg = False
        m_em_tmsg = String.Empty
        m_em_pmsg = String.Empty
        m_em_bmsg = False
        m_em_pall = String.Empty
        m_em_ball = False
        m_em_call = False
        m_em_smtp = String.Empty
        m_cfis = False

        ' Needs InitializeComponent to have run first, because CtrAggiorna writes to the controls;
        ' with every field empty the sender and recipient boxes show " []".
        CtrAggiorna()

    End Sub

    Public Property EMailNomeMittente() As String
        Get
            Return m_em_nmit
        End Get
        Set(ByVal value As String)
            m_em_nmit = value
            CtrAggiorna()
        End Set
    End Property

    Public Property EMailIndirizzoMittente() As String
        Get
            Return m_em_imit
        End Get
        Set(ByVal value As String)
            m_em_imit = value
            CtrAggiorna()
        End Set
    End Property

    Public Property EMailBloccaMittente() As Boolean
        Get
            Return m_em_bmit
        End Get
        Set(ByVal value As Boolean)
            m_em_bmit = value
            CtrAggiorna()
        End Set
    End Property

    Public Property EMailNomeDestinatario() As String
        Get
            Return m_em_ndes
        End Get
        Set(ByVal value As String)
            m_em_ndes = value
            CtrAggiorna()
        End Set
    End Property

    Public Property EMailIndirizzoDestinatario() As String
        Get
            Return m_em_ides
        End Get
        Set(ByVal value As String)
            m_em_ides = value
            CtrAggiorna()
        End Set
    End Property

    Public Property EMailBloccaDestinatario() As Boolean
        Get
            Return m_em_bdes
        End Get
        Set(ByVal value As Boolean)
            m_em_bdes = value
            CtrAggiorna()
        End Set
    End Property

    Public Property EMailOggetto() As String
        Get
            Return m_em_dogg
        End Get
        Set(ByVal value As String)
            m_em_dogg = value
            CtrAggiorna()
        End Set
    End Property

    Public Property EMailBloccaOggetto() As Boolean
        Get
            Return m_em_bogg
        End Get
        Set(ByVal value As Boolean)
            m_em_bogg = value
            CtrAggiorna()
        End Set
    End Property

    Public Property EMailMessaggio() As String
        Get
            Return m_em_tmsg
        End Get
        Set(ByVal value As String)
            m_em_tmsg = value
            CtrAggiorna()
        End Set
    End Property

    Public Property EMailMessaggioProtetto() As String
        Get
            Return m_em_pmsg
        End Get
        Set(ByVal value As String)
            ' Setting this redraws the controls but changes nothing visible, since CtrAggiorna
            ' never displays this field.
            m_em_pmsg = value
            CtrAggiorna()
        End Set
    End Property

    Public Property EMailBloccaMessaggio() As Boolean
        Get
            Return m_em_bmsg
        End Get
        Set(ByVal value As Boolean)
            m_em_bmsg = value
            CtrAggiorna()
        End Set
    End Property

    Public Property EMailAllegato() As String
        Get
            Return m_em_pall
        End Get
        Set(ByVal value As String)
            m_em_pall = value
            CtrAggiorna()
        End Set
    End Property

    Public Property EMailBloccaAllegato() As Boolean
        Get
            Return m_em_ball
        End Get
        Set(ByVal value As Boolean)
            m_em_ball = value
            CtrAggiorna()
        End Set
    End Property

    Public Property EMailComprimiAllegato() As Boolean
        Get
            Return m_em_call
        End Get
        Set(ByVal value As Boolean)
            m_em_call = value
        End Set
    End Property

    ''' <summary>
    ''' Like EMailComprimiAllegato and EMailChiudiSuInvio, this setter does not redraw, because no
    ''' control shows the value.
    ''' </summary>
    Public Property EMailSmtpServer() As String
        Get
            Return m_em_smtp
        End Get
        Set(ByVal value As String)
            m_em_smtp = value
        End Set
    End Property

    Public Property EMailChiudiSuInvio() As Boolean
        Get
            Return m_cfis
        End Get
        Set(ByVal value As Boolean)
            m_cfis = value
        End Set
    End Property

    Private Sub CtrAggiorna()

        ' Shows "name [address]" in one box; CtrLeggi splits the same format back into two parts.
        c_email_da.Text = String.Format("{0} [{1}]", m_em_nmit, m_em_imit)
        c_email_da.Enabled = Not m_em_bmit

        c_email_a.Text = String.Format("{0} [{1}]", m_em_ndes, m_em_ides)
        c_email_a.Enabled = Not m_em_bdes

        c_email_oggetto.Text = m_em_dogg
        c_email_oggetto.Enabled = Not m_em_bogg

        c_email_allegato.Text = m_em_pall
        c_email_allegato.Enabled = Not m_em_ball
        ' The browse button follows the attachment lock, so a locked path cannot be replaced
        ' through the file dialog either.
        c_cerca_allegato.Enabled = Not m_em_ball

        c_email_testo.Text = m_em_tmsg
        c_email_testo.Enabled = Not m_em_bmsg

    End Sub

    Private Sub CtrLeggi()

        Dim idx_iniz As Integer
        Dim idx_finz As Integer

        ' Only enabled controls are read, so locked values set through properties survive any text
        ' left in a disabled box.
        If c_email_da.Enabled Then
            idx_iniz = c_email_da.Text.IndexOf("["c)
            idx_finz = c_email_da.Text.LastIndexOf("]"c)
            If idx_iniz >= 0 AndAlso idx_finz >= 0 AndAlso idx_finz > idx_iniz Then
                m_em_nmit = c_email_da.Text.Substring(0, idx_iniz).Trim
                m_em_imit = c_email_da.Text.Substring(idx_iniz + 1, idx_finz - idx_iniz - 1).Trim
            Else
                m_em_nmit = String.Empty
                m_em_imit = String.Empty
            End If
        End If

        If c_email_a.Enabled Then
            idx_iniz = c_email_a.Text.IndexOf("["c)
            idx_finz = c_email_a.Text.LastIndexOf("]"c)
            If idx_iniz >= 0 AndAlso idx_finz >= 0 AndAlso idx_finz > idx_iniz Then
                m_em_ndes = c_email_a.Text.Substring(0, idx_iniz).Trim
                m_em_ides = c_email_a.Text.Substring(idx_iniz + 1, idx_finz - idx_iniz - 1).Trim
            Else
                m_em_ndes = String.Empty
                m_em_ides = String.Empty
            End If
        End If

        If c_email_oggetto.Enabled Then
            m_em_dogg = c_email_oggetto.Text
        End If

        If c_email_allegato.Enabled Then
            m_em_pall = c_email_allegato.Text
        End If

        If c_email_testo.Enabled Then
            m_em_tmsg = c_email_testo.Text
        End If

    End Sub

    ''' <summary>
    ''' Runs as the c_msg function and reports every step through msg_dir.MsgAscoltatore. Checks run
    ''' in order, and the first failure posts an ERRORE message and returns without sending.
    ''' </summary>
    Private Sub EseguiInvio(ByVal msg_dir As IMsgEsecuzione)

        Try

            If Not My.Computer.Network.IsAvailable Then
                msg_dir.MsgAscoltatore.Messaggio("Il computer non ha accesso alla rete.", Msg.TipoMessaggio.ERRORE)
                Return
            End If

            If String.IsNullOrEmpty(m_em_imit) Then
                msg_dir.MsgAscoltatore.Messaggio("Occorre specificare un mittente valido.", Msg.TipoMessaggio.ERRORE)
                Return
            End If

            If String.IsNullOrEmpty(m_em_ides) Then
                msg_dir.MsgAscoltatore.Messaggio("Occorre specificare un destinatario valido.", Msg.TipoMessaggio.ERRORE)
                Return
            End If

            If String.IsNullOrEmpty(m_em_dogg) Then
                msg_dir.MsgAscoltatore.Messaggio("Occorre specificare un oggetto valido.", Msg.TipoMessaggio.ERRORE)
                Return
            End If

            ' The attachment is optional; it is checked against the file system only when a path
            ' was given.
            If Not String.IsNullOrEmpty(m_em_pall) AndAlso Not System.IO.File.Exists(m_em_pall) Then
                msg_dir.MsgAscoltatore.Messaggio("L'allegato specificato non esiste.", Msg.TipoMessaggio.ERRORE)
                Return
            End If

            If String.IsNullOrEmpty(m_em_smtp) Then
                msg_dir.MsgAscoltatore.Messaggio("Occorre specificare un server SMTP.", Msg.TipoMessaggio.ERRORE)
                Return
            End If

            msg_dir.MsgAscoltatore.Messaggio("Invio in corso.", Msg.TipoMessaggio.INFORMAZIONE)

            ' The protected text always follows the body after one blank line, even when it is
            ' empty.
            Dim bdy As String = m_em_tmsg & Environment.NewLine & Environment.NewLine & m_em_pmsg

            ' Stays Nothing when there is no attachment, and is passed that way to InviaEMailSmtp.
            Dim aall As String() = Nothing

            If Not String.IsNullOrEmpty(m_em_pall) Then
                If m_em_call Then
                    msg_dir.MsgAscoltatore.Messaggio("Compressione allegati.", Msg.TipoMessaggio.INFORMAZIONE)
                    ' The zipped copy goes to the system temp folder under the original file name
                    ' plus ".iscomp", e.g. "report.xls" becomes "report.xls.iscomp".
                    Dim fcmp As String = System.IO.Path.GetTempPath & System.IO.Path.DirectorySeparatorChar & System.IO.Path.GetFileName(m_em_pall) & ".iscomp"
                    App.ZipComprimiFile(m_em_pall, fcmp)
                    msg_dir.MsgAscoltatore.Messaggio("Allegati compressi.", Msg.TipoMessaggio.INFORMAZIONE)
                    aall = New String() {fcmp}
                Else
                    aall = New String() {m_em_pall}
                End If

            End If

            ' Uses the fields as CtrLeggi left them before the run started, not the live control
            ' text.
            App.InviaEMailSmtp(m_em_nmit, m_em_imit, m_em_ndes, m_em_ides, m_em_dogg, bdy, m_em_smtp, String.Empty, String.Empty, aall, True)

            msg_dir.MsgAscoltatore.Messaggio("Invio eseguito.", Msg.TipoMessaggio.INFORMAZIONE)

        Catch ex As Exception
            msg_dir.MsgAscoltatore.Messaggio(ex.Message, Msg.TipoMessaggio.ERRORE)
        End Try

    End Sub

    Private Sub c_cerca_allegato_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles c_cerca_allegato.Click
        c_ofd.Filter = "Tutti i file (*.*)|*.*"
        c_ofd.FilterIndex = 1
        ' Opens the dialog on whatever path is currently typed in the attachment box.
        c_ofd.FileName = c_email_allegato.Text
        If c_ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            c_email_allegato.Text = c_ofd.FileName
        End If
    End Sub

    ''' <summary>
    ''' Undoes the button lockout from c_invia_Click, whatever the outcome.
    ''' </summary>
    Private Sub c_msg_IsMsgEsecuzioneTerminata(ByVal sender As Object, ByVal e As System.EventArgs) Handles c_msg.IsMsgEsecuzioneTerminata
        c_invia.Enabled = True
        c_chiudi.Enabled = True

        ' Success is judged only by c_msg.MsgNumeroErrori, so any error posted during the run
        ' counts as a failed send.
        If c_msg.MsgNumeroErrori <= 0 Then
            MessageBox.Show("Invio eseguito!", "Avviso", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Else
            MessageBox.Show("Attenzione: invio non eseguito!", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End If

        ' Closes only when EMailChiudiSuInvio is set and the run ended without errors; on failure
        ' the form stays open for correction.
        If m_cfis AndAlso c_msg.MsgNumeroErrori <= 0 Then Me.Close()

    End Sub

    Private Sub c_invia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles c_invia.Click

        ' Allows one send at a time, because c_msg holds a single function and run.
        If c_msg.MsgInEsecuzione Then
            MessageBox.Show("Un altro invio è in corso, attendere...", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' Must come before MsgAvvia so that EseguiInvio validates and sends the values currently
        ' shown in the form.
        Me.CtrLeggi()

        ' Both buttons stay disabled until IsMsgEsecuzioneTerminata fires, so the form cannot be
        ' closed during a send.
        c_invia.Enabled = False
        c_chiudi.Enabled = False

        c_msg.MsgFunzione = New MideVan.CtrMsgEsecuzioneBgt.Funzione(AddressOf Me.EseguiInvio)
        c_msg.MsgAvvia()

    End Sub

    Private Sub c_chiudi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles c_chiudi.Click

        ' Copies edits back into the fields so that the caller can read the final values from the
        ' properties after the form closes.
        Me.CtrLeggi()

        Me.Close()

    End Sub


End Class
