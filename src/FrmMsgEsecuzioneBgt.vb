''' <summary>
''' Runs one FunzioneAvvio delegate on the c_bkw background worker while the form shows its progress
''' and the messages and errors it reports. The first timer tick starts the worker, and later ticks
''' advance c_prt. Objects the worker reports arrive in ProgressChanged and are queued in m_emr.
''' VisualizzaMessaggi drains that queue on the UI thread, counting each item by kind, storing it in
''' m_rme and sending it to c_ma when its checkbox is ticked. When the worker finishes, m_opc and
''' the error count decide whether the form closes with OK or stays open so the user can filter the
''' stored messages.
''' </summary>
Public Class FrmMsgEsecuzioneBgt

    ' frm-bgw

    Public Enum OpzioniChiusura
        ''' <summary>
        ''' The form never closes by itself; the user closes it with OK once the run ends.
        ''' </summary>
        LasciaAperto
        ChiudiSempre
        ChiudiSeNessunErrore
    End Enum

    ''' <summary>
    ''' Invoked on the worker thread by c_bkw_DoWork, which passes m_asc as the argument.
    ''' </summary>
    Public Delegate Sub FunzioneAvvio(msg_dir As IMsgEsecuzione)

#Region " campi privati "
    '
    Private m_eventoff As Boolean
    '''<summary>
    '''Gestione messaggi nel background worker
    '''</summary>
    Private m_asc As AppMsgBgw
    '''<summary>
    '''Flag di esecuzione, è true quando l'esecuzione del background worker è stata avviata
    '''</summary>
    Private m_esa As Boolean
    '''<summary>
    '''Funzione in esecuzione
    '''</summary>
    Private m_del_fun As FunzioneAvvio
    '''<summary>
    '''Flag di processamento intermedio, è true quando la pompa di messaggi "Application.DoEvents" è in
    '''esecuzione
    '''</summary>
    Private m_bpc As Boolean
    '''<summary>
    '''Coda di messaggi utilizzata per la gestione degli eventi durante l'esecuzione
    '''</summary>
    Private m_emr As Queue
    '''<summary>
    '''Opzioni di chiusura dell'intero span
    '''</summary>
    Private m_opc As OpzioniChiusura
    '''<summary>
    '''Orario di inizio esecuzione
    '''</summary>
    Private m_iaec As Date
    '''<summary>
    '''Orario di termine esecuzione
    '''</summary>
    Private m_itec As Date
    '''<summary>
    '''Conta degli errori registrati
    '''</summary>
    Private m_n_err As Integer
    '''<summary>
    '''Conta degli avvisi registrati
    '''</summary>
    Private m_n_avv As Integer
    '''<summary>
    '''Conta dei messaggi registrati
    '''</summary>
    Private m_n_msg As Integer
    '''<summary>
    '''Collezione dei messaggi registrati
    '''</summary>
    Private m_rme As ArrayList
    '
#End Region

#Region " costruttore "
    '
    Public Sub New()
        ' m_eventoff is raised around InitializeComponent so CheckedChanged events fired by
        ' designer values do not replay messages; m_asc is built afterwards because it wraps the
        ' c_bkw instance created there.
        MyBase.New()
        '
        m_eventoff = True
        '
        InitializeComponent()
        '
        m_eventoff = False
        '
        m_asc = New AppMsgBgw(c_bkw)
        '
        m_esa = False
        m_del_fun = Nothing
        m_bpc = False
        m_emr = New Queue
        ' By default the form closes by itself only when it has counted no errors.
        m_opc = OpzioniChiusura.ChiudiSeNessunErrore
        ' Start and end times are equal until RunWorkerCompleted sets m_itec.
        m_iaec = DateTime.Now
        m_itec = m_iaec
        m_n_err = 0
        m_n_avv = 0
        m_n_msg = 0
        m_rme = New ArrayList
        '
        c_ck_err.Enabled = False
        c_ck_avv.Enabled = False
        c_ck_msg.Enabled = False
        c_ok.Enabled = False
        '
    End Sub
    '
#End Region

#Region " proprietà "
    '
    ''' <summary>
    ''' Opzioni di chiusura della form
    ''' </summary>
    ''' 
    Public Property MsgOpzioniChiusura() As OpzioniChiusura
        Get
            Return m_opc
        End Get
        Set(ByVal value As OpzioniChiusura)
            m_opc = value
        End Set
    End Property
    '
    ''' <summary>
    ''' Funzione da eseguire in background
    ''' </summary>
    '''
    Public Property MsgFunzioneAvvio() As FunzioneAvvio
        Get
            Return m_del_fun
        End Get
        Set(ByVal value As FunzioneAvvio)
            m_del_fun = value
        End Set
    End Property
    '
    ''' <summary>
    ''' Mostra gli errori durante l'esecuzione
    ''' </summary>
    ''' 
    Public Property MsgMostraErrori() As Boolean
        Get
            Return c_ck_err.Checked
        End Get
        Set(value As Boolean)
            ' m_eventoff stops the CheckedChanged handler from replaying m_rme when the value is
            ' set from code rather than by the user.
            m_eventoff = True
            c_ck_err.Checked = value
            m_eventoff = False
        End Set
    End Property
    '
    ''' <summary>
    ''' Mostra gli avvisi durante l'esecuzione
    ''' </summary>
    ''' 
    Public Property MsgMostraAvvisi() As Boolean
        Get
            Return c_ck_avv.Checked
        End Get
        Set(value As Boolean)
            m_eventoff = True
            c_ck_avv.Checked = value
            m_eventoff = False
        End Set
    End Property
    '
    ''' <summary>
    ''' Mostra i messaggi durante l'esecuzione
    ''' </summary>
    ''' 
    Public Property MsgMostraMessaggi() As Boolean
        Get
            Return c_ck_msg.Checked
        End Get
        Set(value As Boolean)
            m_eventoff = True
            c_ck_msg.Checked = value
            m_eventoff = False
        End Set
    End Property
    '
    '''<summary>
    '''Nome del file di log formato testo
    '''</summary>
    '''<remarks>
    '''Se il parametro non è impostato o è una stringa vuota,
    '''la gestione è disattivata.
    '''</remarks>
    Public Property MsgFileLogTxt() As String
        Get
            ' The log file name is stored in m_asc, not in the form.
            Return m_asc.MsgFileLogTxt
        End Get
        Set(ByVal value As String)
            m_asc.MsgFileLogTxt = value
        End Set
    End Property
    '
    Private ReadOnly Property MsgAscoltatoreI() As IMsgAscoltatore
        Get
            ' Both private properties return the same m_asc object, each seen through a different
            ' interface.
            Return m_asc
        End Get
    End Property
    '
    Private ReadOnly Property ErrAscoltatoreEstesoI() As IErrAscoltatoreEsteso
        Get
            Return m_asc
        End Get
    End Property
    '
#End Region

#Region " shadows "
    '
    Public Overloads Sub Show(owner As IWin32Window)
        '
        ShowDialog(owner)
        '
    End Sub
    '
#End Region

#Region " metodi privati "
    '
    ''' <summary>
    '''Avvia l'esecuzione
    ''' </summary>
    '''
    Private Sub AvviaEsecuzione()
        '
        If m_del_fun Is Nothing Then
            ' With no function to run, the form closes at once; the timer still sets m_esa
            ' afterwards, so this path runs only once.
            Me.Close()
            Exit Sub
        End If
        ' BackgroundWorker throws InvalidOperationException if RunWorkerAsync is called while it
        ' is busy.
        If c_bkw.IsBusy Then Exit Sub
        '
        c_txt.Text = "Esecuzione avviata."
        ' The start time is taken here, so the reported duration leaves out the 500 ms delay
        ' before the first tick.
        m_iaec = DateTime.Now
        '
        c_bkw.RunWorkerAsync()
        '
    End Sub
    '
    ''' <summary>
    '''Termina l'esecuzione
    ''' </summary>
    '''
    Private Sub InterrompiEsecuzione()
        '
        If m_del_fun Is Nothing Then Exit Sub
        If Not c_bkw.IsBusy Then Exit Sub
        '
        c_bkw.CancelAsync()
        '
    End Sub
    '
    ''' <summary>
    '''Visualizza i messaggi in attesa nelle finestre
    ''' </summary>
    '''
    Private Sub VisualizzaMessaggi()
        '
        Dim i_mex As Integer = m_emr.Count
        Dim obj As Object
        Dim dat As Msg.DatiMessaggio
        Dim der As Err.DatiErrore
        '
        For i As Integer = 0 To i_mex - 1
            ' Guards against the queue having fewer items than the snapshot count.
            If m_emr.Count <= 0 Then Exit Sub
            obj = m_emr.Dequeue()
            ' An item that is neither type is dequeued and dropped without being counted or
            ' stored.
            If TypeOf obj Is Msg.DatiMessaggio Then
                dat = TryCast(obj, Msg.DatiMessaggio)
                If dat IsNot Nothing Then
                    If RegistraMessaggio(dat) Then c_ma.InviaMessaggio(dat.Testo, dat.Titolo, dat.Tipo)
                End If
                ' While DoEvents pumps messages, m_bpc makes ProgressChanged only enqueue, so
                ' VisualizzaMessaggi is never re-entered.
                m_bpc = True
                Application.DoEvents()
                m_bpc = False
            ElseIf TypeOf obj Is Err.DatiErrore Then
                der = TryCast(obj, Err.DatiErrore)
                If der IsNot Nothing Then
                    If RegistraErrore(der) Then c_ma.InviaErrore(der.Testo, der.Titolo, der.Livello)
                End If
                m_bpc = True
                Application.DoEvents()
                m_bpc = False
            End If
        Next
        '
    End Sub
    '
    ''' <summary>
    ''' Registra il messaggio e ne restituisce lo stato. Se Vero visualizza il messaggio
    ''' </summary>
    '''
    Private Function RegistraMessaggio(dm As Msg.DatiMessaggio) As Boolean
        '
        Select Case dm.Tipo
            ' A DatiMessaggio of type errore counts toward m_n_err, so it can stop
            ' ChiudiSeNessunErrore from closing the form. Example: a second error relabels the box
            ' "Errori 2".
            Case Msg.TipoMessaggio.errore
                m_n_err = m_n_err + 1
                c_ck_err.Text = String.Format("Errori {0}", m_n_err)
            Case Msg.TipoMessaggio.avviso
                m_n_avv = m_n_avv + 1
                c_ck_avv.Text = String.Format("Avvisi {0}", m_n_avv)
            Case Else
                m_n_msg = m_n_msg + 1
                c_ck_msg.Text = String.Format("Messaggi {0}", m_n_msg)
        End Select
        '
        m_rme.Add(dm)
        '
        Return MostraMessaggio(dm)
    End Function
    '
    ''' <summary>
    ''' Registra l'errore e ne restituisce lo stato. Se Vero visualizza l'errore
    ''' </summary>
    '''
    Private Function RegistraErrore(de As Err.DatiErrore) As Boolean
        '
        Select Case de.Livello
            ' Only level avviso counts as a warning; any other level counts as an error.
            Case Err.LivelloErrore.avviso
                m_n_avv = m_n_avv + 1
                c_ck_avv.Text = String.Format("Avvisi {0}", m_n_avv)
            Case Else
                m_n_err = m_n_err + 1
                c_ck_err.Text = String.Format("Errori {0}", m_n_err)
        End Select
        '
        m_rme.Add(de)
        '
        Return MostraErrore(de)
    End Function
    '
    ''' <summary>
    ''' Stabilisce se il messaggio andrebbe mostrato secondo lo stato delle caselle di spunta
    ''' </summary>
    '''
    Private Function MostraMessaggio(dm As Msg.DatiMessaggio) As Boolean
        '
        Select Case dm.Tipo
            ' Message types map to the three boxes; any type other than errore or avviso falls
            ' under MsgMostraMessaggi.
            Case Msg.TipoMessaggio.errore
                Return MsgMostraErrori
            Case Msg.TipoMessaggio.avviso
                Return MsgMostraAvvisi
            Case Else
                Return MsgMostraMessaggi
        End Select
        '
    End Function
    '
    ''' <summary>
    ''' Stabilisce se l'errore andrebbe mostrato secondo lo stato delle caselle di spunta
    ''' </summary>
    '''
    Private Function MostraErrore(de As Err.DatiErrore) As Boolean
        '
        Select Case de.Livello
            Case Err.LivelloErrore.avviso
                Return MsgMostraAvvisi
            Case Else
                Return MsgMostraErrori
        End Select
        '
    End Function
    '
    ''' <summary>
    ''' Visualizza i messaggi registrati
    ''' </summary>
    '''
    Private Sub VisualizzaMessaggiRegistrati()
        '
        c_rtb.Clear()
        '
        Dim obj As Object
        Dim dat As Msg.DatiMessaggio
        Dim der As Err.DatiErrore
        '
        For i As Integer = 0 To m_rme.Count - 1
            obj = m_rme(i)
            If TypeOf obj Is Msg.DatiMessaggio Then
                dat = TryCast(obj, Msg.DatiMessaggio)
                If dat IsNot Nothing Then
                    If MostraMessaggio(dat) Then c_ma.InviaMessaggio(dat.Testo, dat.Titolo, dat.Tipo)
                End If
            ElseIf TypeOf obj Is Err.DatiErrore Then
                der = TryCast(obj, Err.DatiErrore)
                If der IsNot Nothing Then
                    If MostraErrore(der) Then c_ma.InviaErrore(der.Testo, der.Titolo, der.Livello)
                End If
            End If
        Next
        '
    End Sub
    '
#End Region

#Region " gestione eventi form "
    '
    Protected Overrides Sub OnLoad(e As EventArgs)
        '
        MyBase.OnLoad(e)
        '
        If c_tim IsNot Nothing Then
            ' The first tick fires 500 ms after load, which lets the form appear before the worker
            ' starts.
            c_tim.Interval = 500
            c_tim.Enabled = True
        End If
        '
    End Sub
    '
#End Region

#Region " controlli "
    '
    Private Sub c_tim_Tick(sender As Object, e As EventArgs) Handles c_tim.Tick
        ' The first tick starts the run; later ticks every 250 ms advance c_prt and pump messages
        ' under m_bpc like VisualizzaMessaggi.
        If Not m_esa Then
            AvviaEsecuzione()
            m_esa = True
            c_tim.Interval = 250
        Else
            If c_prt IsNot Nothing Then
                c_prt.ProPasso += 1
                m_bpc = True
                Application.DoEvents()
                m_bpc = False
            End If
        End If
    End Sub
    '
    Private Sub c_bkw_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles c_bkw.DoWork
        ' The event args are handed to m_asc before the call, since the function gets only m_asc;
        ' an exception thrown here reaches RunWorkerCompleted as e.Error.
        m_asc.DoWorkEventArgs = e
        m_del_fun(m_asc)
    End Sub
    '
    Private Sub c_bkw_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles c_bkw.ProgressChanged
        ' Runs on the UI thread; the item is queued first so nothing is lost when processing is
        ' skipped during a DoEvents pump.
        m_emr.Enqueue(e.UserState)
        If m_bpc Then Exit Sub
        VisualizzaMessaggi()
    End Sub
    '
    Private Sub c_bkw_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles c_bkw.RunWorkerCompleted
        m_itec = DateTime.Now
        ' Example: start 10:00:00, end 10:00:12.5 gives "12.50 sec".
        Dim dtm As TimeSpan = m_itec - m_iaec
        If e.Cancelled Then
            c_txt.Text = String.Format("Esecuzione interrotta (avvio: {0}, termine: {1}, tempo: {2:N2} sec).", m_iaec.ToLongTimeString, m_itec.ToLongTimeString, dtm.TotalSeconds)
        Else
            c_txt.Text = String.Format("Esecuzione terminata (avvio: {0}, termine: {1}, tempo: {2:N2} sec).", m_iaec.ToLongTimeString, m_itec.ToLongTimeString, dtm.TotalSeconds)
        End If
        ' Items still queued are drained before the worker error and the cancel notice are
        ' appended, which keeps m_rme in arrival order.
        VisualizzaMessaggi()
        If e.Error IsNot Nothing Then
            ' The worker exception is recorded as an error, so ChiudiSeNessunErrore keeps the form
            ' open.
            If RegistraErrore(New Err.DatiErrore(e.Error.Message, "Errore", Err.LivelloErrore.errore)) Then
                c_ma.InviaErrore(e.Error.Message, "Errore", Err.LivelloErrore.errore)
            End If
        End If
        If e.Cancelled Then
            ' The cancel notice is a warning and does not raise m_n_err.
            If RegistraMessaggio(New Msg.DatiMessaggio("L'esecuzione è stata interrotta", "Attenzione", Msg.TipoMessaggio.avviso)) Then
                c_ma.InviaMessaggio("L'esecuzione è stata interrotta", "Attenzione", Msg.TipoMessaggio.avviso)
            End If
        End If
        ' The timer stops before any close so c_prt is no longer advanced.
        c_tim.Enabled = False
        Select Case m_opc
            Case OpzioniChiusura.ChiudiSeNessunErrore
                ' Example: 0 errors and 2 warnings closes with OK; 1 error falls through to enable
                ' the controls. LasciaAperto always falls through.
                If m_n_err <= 0 Then
                    DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                    Exit Sub
                End If
            Case OpzioniChiusura.ChiudiSempre
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
                Exit Sub
        End Select
        ' Enabling the boxes lets the user refilter m_rme; OK closes the form.
        c_ck_err.Enabled = True
        c_ck_avv.Enabled = True
        c_ck_msg.Enabled = True
        c_ok.Enabled = True
    End Sub
    '
    Private Sub c_ck_err_CheckedChanged(sender As Object, e As EventArgs) Handles c_ck_err.CheckedChanged
        ' The same replay serves all three boxes, because MostraMessaggio and MostraErrore read
        ' every checkbox's current state.
        If m_eventoff Then Exit Sub
        VisualizzaMessaggiRegistrati()
    End Sub
    '
    Private Sub c_ck_avv_CheckedChanged(sender As Object, e As EventArgs) Handles c_ck_avv.CheckedChanged
        If m_eventoff Then Exit Sub
        VisualizzaMessaggiRegistrati()
    End Sub
    '
    Private Sub c_ck_msg_CheckedChanged(sender As Object, e As EventArgs) Handles c_ck_msg.CheckedChanged
        If m_eventoff Then Exit Sub
        VisualizzaMessaggiRegistrati()
    End Sub
    '
    Private Sub c_ok_Click(sender As Object, e As EventArgs) Handles c_ok.Click
        ' The dialog result is set before Close, so the dialog returns OK.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    '
#End Region
    '
End Class
