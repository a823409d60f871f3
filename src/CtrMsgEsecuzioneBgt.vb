''' <summary>
''' A user control that runs a caller-supplied routine on a BackgroundWorker and shows the messages
''' and errors that routine reports while it runs. MsgAvvia clears the previous state, starts the
''' worker, and starts a 200 ms timer that steps the progress indicator. DoWork hands the routine
''' the AppMsgBgw wrapped around the worker, and each ProgressChanged queues the reported object in
''' m_emr and drains it into m_rme, the counters and c_ma. The kind filters rebuild the display from
''' m_rme whenever no run is active, and calls that change content return False while m_esa is set.
''' RunWorkerCompleted writes the timing summary, flushes the queue, appends any error or
''' cancellation entry, clears the running flag and raises IsMsgEsecuzioneTerminata.
''' </summary>
<System.ComponentModel.DefaultEvent("IsMsgEsecuzioneTerminata")> _
Public Class CtrMsgEsecuzioneBgt


    '********************************************************************************
    Public Sub New()
        '
        ' Inizializzazione della componente grafica.
        '
        InitializeComponent()
        '
        ' Crea oggetti.
        '
        m_asc = New AppMsgBgw(c_bkw)
        '
        ' Inizializza variabili.
        '
        m_esa = False
        ' m_del_fun stays Nothing until MsgFunzione is assigned, and both AvviaEsecuzione and
        ' InterrompiEsecuzione do nothing while it is Nothing.
        m_del_fun = Nothing
        ' m_bpc is True only while this control is itself inside Application.DoEvents;
        ' ProgressChanged then only queues its item, so the drain loop is not re-entered.
        m_bpc = False
        m_emr = New Queue()
        ' All three kinds are shown by default, matching the DefaultValue(True) attributes on the
        ' filter properties.
        m_mo_err = True
        m_mo_avv = True
        m_mo_msg = True

        ' Start and end times begin equal, so the measured span is zero until a run completes.
        m_iaec = Date.Now()
        m_itec = m_iaec
        m_n_err = 0
        m_n_avv = 0
        m_n_msg = 0
        ' m_rme keeps every registered entry, shown or filtered out, in arrival order, so the
        ' display can be rebuilt when a filter changes.
        m_rme = New ArrayList
        '
        ' Inizializza lo stato del controllo per renderlo visivamente simile ad un
        ' RichTextBox disabilitato.
        '
        c_rtb.Enabled = False
        ' MsgAvvia enables all four controls, and no code in this class disables them again, so
        ' they remain enabled after the first run.
        c_txt.Enabled = False
        c_num.Enabled = False
        c_prt.Enabled = False
        '
        ' Nessun evento.
        '
    End Sub

    '********************************************************************************
    Public Delegate Sub Funzione(ByVal msg_dir As IMsgEsecuzione)
    ''' <summary>
    ''' The routine is invoked on the worker thread, not the UI thread, and receives the listener
    ''' object; if it is not set, MsgAvvia returns False.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility _
        (System.ComponentModel.DesignerSerializationVisibility.Hidden), _
     System.ComponentModel.Browsable(False)> _
    Public Property MsgFunzione() As Funzione
        Get
            '
            ' Restituisce il valore della proprietà.
            '
            Return m_del_fun
        End Get
        Set(ByVal par_val As Funzione)
            '
            ' Assegna il valore della proprietà.
            '
            m_del_fun = par_val
        End Set
    End Property
    Private m_del_fun As Funzione
    '
    '********************************************************************************
    <System.ComponentModel.Category("MideVan"), _
     System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.Description("Stabilisce se mostrare gli errori.")> _
    Public Property MsgMostraErrori() As Boolean
        Get
            '
            ' Restituisce il valore della proprietà.
            '
            Return m_mo_err
        End Get
        Set(ByVal par_val As Boolean)
            '
            ' Assegna il valore della proprietà.
            '
            m_mo_err = par_val
            ' During a run only the flag changes: entries already passed to c_ma stay, and later
            ' ones follow the new setting through MostraMessaggio and MostraErrore.
            If m_esa Then
                Exit Property
            End If
            ' Outside a run the whole of m_rme is replayed with the new filter, so hidden entries
            ' reappear when their kind is re-enabled.
            VisualizzaMessaggiRegistrati()
        End Set
    End Property
    Private m_mo_err As Boolean

    '********************************************************************************
    '
    <System.ComponentModel.Category("MideVan"), _
     System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.Description("Stabilisce se mostrare gli avvisi.")> _
    Public Property MsgMostraAvvisi() As Boolean
        Get
            '
            ' Restituisce il valore della proprietà.
            '
            Return m_mo_avv
        End Get
        Set(ByVal par_val As Boolean)
            '
            ' Assegna il valore della proprietà.
            '
            m_mo_avv = par_val
            ' Same rule as MsgMostraErrori: no rebuild while running.
            If m_esa Then
                Exit Property
            End If
            VisualizzaMessaggiRegistrati()
        End Set
    End Property
    Private m_mo_avv As Boolean

    '********************************************************************************
    '
    <System.ComponentModel.Category("MideVan"), _
     System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.Description("Stabilisce se mostrare i messaggi.")> _
    Public Property MsgMostraMessaggi() As Boolean
        Get
            '
            ' Restituisce il valore della proprietà.
            '
            Return (m_mo_msg)
        End Get
        Set(ByVal par_val As Boolean)
            '
            ' Assegna il valore della proprietà.
            '
            m_mo_msg = par_val
            ' Same rule as MsgMostraErrori: no rebuild while running.
            If m_esa Then
                Exit Property
            End If
            VisualizzaMessaggiRegistrati()
        End Set
    End Property
    Private m_mo_msg As Boolean
    '
    '********************************************************************************
    <System.ComponentModel.DesignerSerializationVisibility _
        (System.ComponentModel.DesignerSerializationVisibility.Hidden), _
     System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property MsgInEsecuzione() As Boolean
        Get
            '
            ' Restituisce il valore della proprietà.
            '
            Return m_esa
        End Get
    End Property
    Private m_esa As Boolean

    '********************************************************************************
    <System.ComponentModel.DesignerSerializationVisibility _
        (System.ComponentModel.DesignerSerializationVisibility.Hidden), _
     System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property MsgNumeroErrori() As Integer
        Get
            '
            ' Restituisce il valore della proprietà.
            '
            Return (m_n_err)
        End Get
    End Property

    '********************************************************************************
    '
    <System.ComponentModel.DesignerSerializationVisibility _
        (System.ComponentModel.DesignerSerializationVisibility.Hidden), _
     System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property MsgNumeroAvvisi() As Integer
        Get
            '
            ' Restituisce il valore della proprietà.
            '
            Return (m_n_avv)
        End Get
    End Property

    '********************************************************************************
    '
    <System.ComponentModel.DesignerSerializationVisibility _
        (System.ComponentModel.DesignerSerializationVisibility.Hidden), _
     System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property MsgNumeroMessaggi() As Integer
        Get
            '
            ' Restituisce il valore della proprietà.
            '
            Return (m_n_msg)
        End Get
    End Property

    '********************************************************************************
    '
    Private ReadOnly Property MsgAscoltatoreI() As IMsgAscoltatore
        Get
            ' Both private views return the same m_asc instance, typed as different interfaces.
            Return (m_asc)
        End Get
    End Property
    ''' <summary>
    ''' Created once in New around c_bkw and reused across runs; DoWork hands it the current
    ''' DoWorkEventArgs each time.
    ''' </summary>
    Private m_asc As AppMsgBgw
    Private ReadOnly Property ErrAscoltatoreEstesoI() As IErrAscoltatoreEsteso
        Get
            Return (m_asc)
        End Get
    End Property
    '
    '********************************************************************************
    Public Function MsgSvuota() As Boolean
        ' Refused while running: it returns False and leaves the display and counters untouched.
        If m_esa Then return false

        c_rtb.Clear()
        c_txt.Text = String.Empty
        c_num.Text = String.Empty
        c_prt.ProPasso = 0

        ' After this, a later filter change cannot bring the discarded entries back.
        m_rme.Clear()

        m_n_err = 0
        m_n_avv = 0
        m_n_msg = 0

        Return True
    End Function

    '********************************************************************************
    Public Function MsgAggiungi(ByVal testo As String, ByVal titolo As String, _
         ByVal tipo As Msg.TipoMessaggio) As Boolean
        ' Manual entries are accepted only between runs; AvviaEsecuzione calls MsgSvuota, so the
        ' next start discards them.
        If m_esa Then return false

        ' RegistraMessaggio counts and stores the entry, and the full replay below shows it, so
        ' its Boolean result is not needed here.
        RegistraMessaggio(New Msg.DatiMessaggio(testo, titolo, tipo))
        VisualizzaMessaggiRegistrati()

        Return True
    End Function
    ''' <summary>
    ''' Overload for error data: Avviso level counts as a warning, and any other level counts as an
    ''' error.
    ''' </summary>
    Public Function MsgAggiungi(ByVal testo As String, ByVal titolo As String, _
         ByVal liv As Err.LivelloErrore) As Boolean
        If m_esa Then Return False

        RegistraErrore(New Err.DatiErrore(testo, titolo, liv))
        VisualizzaMessaggiRegistrati()

        Return True
    End Function
    '
    '********************************************************************************
    Public Function MsgAvvia() As Boolean
        ' AvviaEsecuzione fails when no routine is set or the worker is busy, and in that case
        ' nothing is changed.
        If Not AvviaEsecuzione() Then
            Return False
        End If

        ' From here until RunWorkerCompleted clears the flag, every Msg* call that changes content
        ' returns False.
        m_esa = True

        c_rtb.Enabled = True
        c_txt.Enabled = True
        c_num.Enabled = True
        c_prt.Enabled = True

        ' The timer steps c_prt every 200 ms while running; RunWorkerCompleted disables it.
        c_tim.Enabled = True
        c_tim.Interval = 200

        Return True
    End Function

    '********************************************************************************
    Public Sub MsgInterrompi()
        ' This only requests cancellation: the routine must observe it through the
        ' DoWorkEventArgs, and the run still ends through RunWorkerCompleted.
        InterrompiEsecuzione()
    End Sub

    '********************************************************************************
    '
    Private Function AvviaEsecuzione() As Boolean
        '
        ' Verifica la presenz di almeno un gestore
        If IsNothing(m_del_fun) Then Return (False)
        'Controlla che non sia già in esecuzione
        If c_bkw.IsBusy() Then Return (False)
        ' Called while m_esa is still False, so the clear is not refused.
        MsgSvuota()

        c_txt.Text = "Esecuzione avviata."
        c_num.Text = "Nessun messaggio."

        ' This start time is paired with m_itec in RunWorkerCompleted to compute the duration.
        m_iaec = Date.Now
        c_bkw.RunWorkerAsync()
        Return (True)
        '
    End Function
    '
    '********************************************************************************
    '
    Private Sub InterrompiEsecuzione()
        If IsNothing(m_del_fun) Then Exit Sub
        ' A cancellation request is sent only when a routine is set and the worker is running;
        ' otherwise nothing happens.
        If Not c_bkw.IsBusy() Then Exit Sub

        c_bkw.CancelAsync()

    End Sub

    '********************************************************************************
    '
    Private Sub VisualizzaMessaggi()
        '
        ' Recupera il numero di messaggi
        '
        Dim nr_elm As Integer
        ' The count is taken once, so entries queued by ProgressChanged events that fire while
        ' DoEvents pumps wait for the next drain. For example, with 3 queued and 2 arriving
        ' meanwhile, this pass handles 3 and the other 2 wait for a later ProgressChanged or
        ' RunWorkerCompleted.
        nr_elm = m_emr.Count()
        For i = 0 To (nr_elm - 1)
            '
            ' Verifica la presenza di messaggi nella coda
            '
            If (m_emr.Count() <= 0) Then Exit Sub
            '
            ' Recupera l'ultimo messaggio nella coda e lo visualizza
            '
            Dim mv As Object
            ' The Queue is FIFO, so this is the oldest pending entry, not the newest. Objects of
            ' any other type are dequeued and dropped without display.
            mv = m_emr.Dequeue()
            '
            If (TypeOf (mv) Is Msg.DatiMessaggio) Then
                Dim dm As Msg.DatiMessaggio = TryCast(mv, Msg.DatiMessaggio)
                If Not IsNothing(dm) Then
                    ' The entry is always registered and counted, but it goes to c_ma only if its
                    ' kind is currently shown.
                    If RegistraMessaggio(dm) Then
                        c_ma.InviaMessaggio(dm.Testo, dm.Titolo, dm.Tipo)
                    End If
                End If
                '
                ' Visualizza
                '
                m_bpc = True
                ' DoEvents lets the UI repaint between entries; m_bpc makes any ProgressChanged
                ' raised meanwhile only enqueue.
                Application.DoEvents()
                m_bpc = False
                '
            Else If (TypeOf (mv) Is Err.DatiErrore) Then
                Dim de As Err.DatiErrore = TryCast(mv, Err.DatiErrore)
                If Not IsNothing(de) Then
                    If RegistraErrore(de) Then
                        c_ma.InviaErrore(de.Testo, de.Titolo, de.Livello)
                    End If
                End If
                '
                ' Visualizza
                '
                m_bpc = True
                ' Same pumping and re-entrancy guard as for message data.
                Application.DoEvents()
                m_bpc = False
            End If
            '
        Next
        '
    End Sub

    '********************************************************************************
    '
    Private Function RegistraMessaggio(ByVal dm As Msg.DatiMessaggio) As Boolean

        ' Counters grow whatever the filters say. For example, after one Errore and two Avviso
        ' messages, c_num reads "Messaggi 0, Avvisi 2, Errori 1".
        Select Case dm.Tipo
            Case Msg.TipoMessaggio.Errore
                m_n_err += 1
            Case Msg.TipoMessaggio.Avviso
                m_n_avv += 1
            Case Else
                m_n_msg += 1
        End Select
        c_num.Text = String.Format("Messaggi {0}, Avvisi {1}, Errori {2}", _
                                   m_n_msg, m_n_avv, m_n_err)

        m_rme.Add(dm)

        ' The result tells the caller whether to pass the entry to c_ma; the entry is stored
        ' either way.
        Return (MostraMessaggio(dm))

    End Function
    '
    '********************************************************************************
    '
    Private Function RegistraErrore(ByVal de As Err.DatiErrore) As Boolean

        ' Errors map onto only two counters: Avviso level counts as a warning, and every other
        ' level counts as an error.
        Select Case de.Livello
            Case Err.LivelloErrore.Avviso
                m_n_avv += 1
            Case Else
                m_n_err += 1
        End Select
        c_num.Text = String.Format("Messaggi {0}, Avvisi {1}, Errori {2}", _
                                   m_n_msg, m_n_avv, m_n_err)

        m_rme.Add(de)

        Return (MostraErrore(de))

    End Function
    '
    '********************************************************************************
    '
    Private Function MostraMessaggio(ByVal dm As Msg.DatiMessaggio) As Boolean

        ' Any TipoMessaggio other than Errore and Avviso falls under the messages filter.
        Select Case dm.Tipo
            Case Msg.TipoMessaggio.Errore
                Return (MsgMostraErrori)
            Case Msg.TipoMessaggio.Avviso
                Return (MsgMostraAvvisi)
            Case Else
                Return (MsgMostraMessaggi)
        End Select

    End Function

    '********************************************************************************
    '
    Private Function MostraErrore(ByVal de As Err.DatiErrore) As Boolean

        ' MsgMostraMessaggi never affects error data.
        Select Case de.Livello
            Case Err.LivelloErrore.Avviso
                Return (MsgMostraAvvisi)
            Case Else
                Return (MsgMostraErrori)
        End Select

    End Function

    '********************************************************************************
    '
    Private Sub VisualizzaMessaggiRegistrati()

        ' Full rebuild: the rich text box is cleared and every stored entry that passes the
        ' current filters is resent in stored order. The counters are not touched.
        c_rtb.Clear()

        For i As Integer = 0 To (m_rme.Count() - 1)
            Dim md As Object = m_rme(i)
            If (TypeOf (md) Is Msg.DatiMessaggio) Then
                Dim dm As Msg.DatiMessaggio = TryCast(md, Msg.DatiMessaggio)
                If IsNothing(dm) Then Continue For
                If MostraMessaggio(dm) Then
                    c_ma.InviaMessaggio(dm.Testo, dm.Titolo, dm.Tipo)
                End If
            Else If (TypeOf (md) Is Err.DatiErrore) Then
                Dim de As Err.DatiErrore = TryCast(md, Err.DatiErrore)
                If IsNothing(de) Then Continue For
                If MostraErrore(de) Then
                    c_ma.InviaErrore(de.Testo, de.Titolo, de.Livello)
                End If
            End If
        Next

    End Sub
    Private m_rme As ArrayList
    '
    '********************************************************************************
    '
    Private Sub c_tim_Tick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles c_tim.Tick
        If Not IsNothing(c_prt) Then
            ' ProPasso grows by one per tick and is reset only by MsgSvuota.
            c_prt.ProPasso += 1
            ' The previous value is restored rather than set to False, because the tick can fire
            ' while VisualizzaMessaggi is already inside DoEvents.
            Dim bpc_prec As Boolean = m_bpc
            m_bpc = True
            Application.DoEvents()
            m_bpc = bpc_prec
        End If
    End Sub
    Private m_bpc As Boolean

    '********************************************************************************
    '
    Private Sub c_bkw_DoWork(ByVal sender As Object, _
                             ByVal e As System.ComponentModel.DoWorkEventArgs) _
        Handles c_bkw.DoWork

        ' Runs on the worker thread. An exception thrown by the routine ends the work and arrives
        ' as e.Error in RunWorkerCompleted.
        m_asc.DoWorkEventArgs = e
        m_del_fun.Invoke(m_asc)

    End Sub

    '********************************************************************************
    '
    Private Sub c_bkw_ProgressChanged(ByVal sender As Object, _
                                      ByVal e As System.ComponentModel.ProgressChangedEventArgs) _
        Handles c_bkw.ProgressChanged

        ' UserState is queued unchecked; VisualizzaMessaggi sorts it by type later.
        m_emr.Enqueue(e.UserState)
        ' Inside a DoEvents of this control, the item is only queued; the outer drain or a later
        ' event picks it up.
        If m_bpc Then Exit Sub
        VisualizzaMessaggi()

    End Sub
    Private m_emr As Queue
    Private m_iaec As Date
    Private m_itec As Date
    Private m_n_err As Integer
    Private m_n_avv As Integer
    Private m_n_msg As Integer

    '********************************************************************************
    '
    Private Sub c_bkw_RunWorkerCompleted(ByVal sender As Object, _
                 ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
                 Handles c_bkw.RunWorkerCompleted
        '
        ' Segna fine carico.
        '
        m_itec = Date.Now
        ' For example, a run lasting 3.5 seconds shows "tempo: 3.50 sec" through the N2 format.
        Dim td As TimeSpan = m_itec - m_iaec
        If e.Cancelled Then
            c_txt.Text = String.Format("Esecuzione interrotta (avvio: {0}, termine: {1}, tempo: {2:N2} sec).", m_iaec.ToLongTimeString, m_itec.ToLongTimeString, td.TotalSeconds)
        Else
            c_txt.Text = String.Format("Esecuzione terminata (avvio: {0}, termine: {1}, tempo: {2:N2} sec).", m_iaec.ToLongTimeString, m_itec.ToLongTimeString, td.TotalSeconds)
        End If

        ' Entries still queued are flushed first, so they come before the error and cancellation
        ' entries appended below.
        VisualizzaMessaggi()
        ' The worker's exception message becomes an error-level entry titled "Errore", shown only
        ' if errors are currently displayed.
        If Not e.Error Is Nothing Then
            If (RegistraErrore(New Err.DatiErrore(e.Error.Message, "Errore", Err.LivelloErrore.Errore))) Then
                c_ma.InviaErrore(e.Error.Message, "Errore", Err.LivelloErrore.Errore)
            End If
        End If
        ' Cancelled reflects whether the work was marked as cancelled in DoWorkEventArgs, not
        ' merely whether MsgInterrompi was called.
        If e.Cancelled Then
            If (RegistraMessaggio(New Msg.DatiMessaggio("L'esecuzione è stata interrotta", "Attenzione", Msg.TipoMessaggio.Avviso))) Then
                c_ma.InviaMessaggio("L'esecuzione è stata interrotta", "Attenzione", Msg.TipoMessaggio.Avviso)
            End If
        End If
        ' The timer stops and m_esa is cleared before the event is raised, so handlers can clear
        ' or add entries.
        c_tim.Enabled = False
        m_esa = False

        SegnalaISMsgEsecuzioneTerminata()
    End Sub

    '********************************************************************************
    '
    Public Event IsMsgEsecuzioneTerminata(ByVal sender As Object, _
        ByVal e As System.EventArgs)

    Private Sub SegnalaISMsgEsecuzioneTerminata()
        ' With no subscribers there is nothing to raise.
        If IsMsgEsecuzioneTerminataEvent Is Nothing Then Exit Sub
        ' Each subscriber is invoked in turn with this control as sender; an exception from one
        ' stops the ones after it.
        For Each x As IsMsgEsecuzioneTerminataEventHandler In _
            IsMsgEsecuzioneTerminataEvent.GetInvocationList()
            x.Invoke(Me, EventArgs.Empty)
        Next
    End Sub

End Class
