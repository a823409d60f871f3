''' <summary>
''' Shows a modal window that runs a task supplied by the caller on the UI thread and displays the
''' messages and errors that task reports. After OnLoad, a one-shot thread-pool timer waits 500 ms,
''' then marshals FormProc onto the UI thread, which calls the MsgFunzioneAvvio delegate and passes
''' the form itself as its IMsgEsecuzione. Each message or error the task sends through the listener
''' interfaces does four things: it bumps the shared counter m_ncr, appends a line to the optional
''' log file, forwards the report to c_ma, and calls DoEvents. DoEvents lets the window repaint and
''' lets c_tim_es advance c_prt while the task still holds the UI thread. When the task returns,
''' MsgOpzioniChiusura decides whether the window closes itself or enables OK for the user. Set the
''' delegate, the closing option and the log path before Show, because FormProc reads them once the
''' timer fires.
''' </summary>
Public Class FrmMsgEsecuzione
    Implements IMsgAscoltatore, IErrAscoltatoreEsteso, IMsgEsecuzione
    '===============================================================================
    '   DICHIARAZIONI
    '===============================================================================
    '-------------------------------------------------------------------------------
    Public Enum OpzioniChiusura
        ''' <summary>
        ''' Never closes by itself: FormProc falls through its Select and only enables the OK
        ''' button.
        ''' </summary>
        LasciaAperto = 0
        ''' <summary>
        ''' Closes with DialogResult.OK whatever the error count, but only when the task returned
        ''' without throwing.
        ''' </summary>
        ChiudiSempre
        ''' <summary>
        ''' Closes with OK only when c_ma reports zero errors; otherwise the window stays open with
        ''' OK enabled. The constructor makes this the default.
        ''' </summary>
        ChiudiSeNessunErrore
    End Enum
    ''' <summary>
    ''' Counts every message and error received since FormProc reset it. Each listener method
    ''' increments it before forwarding, so entries that c_ma fails to show are counted too.
    ''' </summary>
    Private m_ncr As Integer                            'numero crescente
    ''' <summary>
    ''' Value of m_ncr at the last tick that advanced the progress; any difference from m_ncr means
    ''' new entries arrived since then.
    ''' </summary>
    Private m_ncr_u As Integer                          'ultimo numero crescente
    Private m_opc As OpzioniChiusura                    'opzione chiusura
    ''' <summary>
    ''' Built once and handed to Invoke by TimerProc, so that FormProc runs on the thread that owns
    ''' the form.
    ''' </summary>
    Private m_sc_mar As Deleg.SubVoid = New Deleg.SubVoid(AddressOf FormProc)  'marshal da rimbalzo a UI
    Private m_del_fun As FunzioneAvvio                  'funzione avvio
    ''' <summary>
    ''' Set to Nothing after its first callback; both TimerProc and OnLoad test for Nothing before
    ''' using it.
    ''' </summary>
    Private m_th_tim As Threading.Timer                 'timer avvio (simula la gestione message loop)
    ''' <summary>
    ''' Empty means no logging. LogTxt only appends to a file that already exists.
    ''' </summary>
    Private m_fltxt As String                           'nome file in cui copiare il log
    '-------------------------------------------------------------------------------
    Public Delegate Sub FunzioneAvvio(msg_dir As IMsgEsecuzione)
    '===============================================================================
    '   COSTRUTTORE
    '===============================================================================
    '-------------------------------------------------------------------------------
    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Me.m_ncr = 0
        Me.m_ncr_u = 0

        Me.m_opc = OpzioniChiusura.ChiudiSeNessunErrore
        Me.m_del_fun = Nothing

        ' OK stays disabled while the task runs, so the user cannot close the window midway.
        ' FormProc enables it whenever the window is left open.
        Me.c_ok.Enabled = False
        ' Infinite due time and period keep the timer idle until OnLoad arms it.
        Me.m_th_tim = New Threading.Timer(New Threading.TimerCallback(AddressOf TimerProc), Nothing, Threading.Timeout.Infinite, Threading.Timeout.Infinite)
        Me.m_fltxt = String.Empty

    End Sub
    '===============================================================================
    '   PROPRIETA'
    '===============================================================================
    '-------------------------------------------------------------------------------
    Public Property MsgOpzioniChiusura() As OpzioniChiusura
        Get
            Return Me.m_opc
        End Get
        Set(value As OpzioniChiusura)
            Me.m_opc = value
        End Set
    End Property
    '-------------------------------------------------------------------------------
    Public Property MsgFunzioneAvvio() As FunzioneAvvio
        Get
            Return Me.m_del_fun
        End Get
        Set(value As FunzioneAvvio)
            Me.m_del_fun = value
        End Set
    End Property
    '-------------------------------------------------------------------------------
    Public Property MsgFileLogTxt() As String
        Get
            Return Me.m_fltxt
        End Get
        Set(value As String)
            Me.m_fltxt = value
        End Set
    End Property
    '===============================================================================
    '   SHOW
    '===============================================================================
    '-------------------------------------------------------------------------------
    Public Overloads Sub Show(owner As System.Windows.Forms.IWin32Window)
        ' 
        ' INPUT : -
        '
        ' OUTPUT: -
        '
        ' EFFECT: show
        '
        ' NOTE  : -
        ' 
        Me.ShowDialog(owner)
    End Sub
    '===============================================================================
    '   TIMER
    '===============================================================================
    '-------------------------------------------------------------------------------
    Private Sub TimerProc(state As Object)

        ' A callback that arrives after the timer has been cleared does nothing, so FormProc is
        ' started only once.
        If (Me.m_th_tim Is Nothing) Then Return
        ' Disposed before the blocking Invoke, so no further callback can start the task a second
        ' time while it runs.
        Me.m_th_tim.Dispose()
        Me.m_th_tim = Nothing

        ' Invoke blocks this thread-pool thread until FormProc, and with it the whole task, has
        ' finished on the UI thread.
        Me.Invoke(Me.m_sc_mar)

    End Sub
    '===============================================================================
    '   FORM PROC
    '===============================================================================
    '-------------------------------------------------------------------------------
    Private Sub FormProc()

        ' Resets both counters so the first entry of this run makes them differ and moves the
        ' progress.
        Me.m_ncr = 0
        Me.m_ncr_u = 0

        If (Me.m_del_fun IsNot Nothing) Then
            ' The progress timer runs only while the task runs. Because the task holds the UI
            ' thread, Tick is processed only during the DoEvents calls in the listener methods.
            Me.c_tim_es.Enabled = True
            Try
                ' The task runs synchronously here and receives the form itself, so all of its
                ' reports pass through the listener methods below.
                Me.m_del_fun(Me)
            Catch ex As Exception
                ' A task that ends with an exception is reported as an error and leaves the window
                ' open so the user can read it and close it.
                Me.c_tim_es.Enabled = False
                ' Goes through this form's own IErrAscoltatore implementation, so the exception
                ' message is counted, logged and shown in c_ma like any other error.
                Me.ErrAscoltatore.Errore(ex.Message, Err.LivelloErrore.Errore)
                Me.c_ok.Enabled = True
                Return
            End Try
            Me.c_tim_es.Enabled = False
        Else
            ' With no task there is nothing to show. Closing a modal form without setting
            ' DialogResult leaves it as Cancel, which lets the caller tell this case apart from
            ' OK.
            Me.Close()
            Return
        End If

        ' The closing options are reached only after the task returned normally; an exception has
        ' already returned above.
        Select Case (Me.m_opc)

            Case OpzioniChiusura.ChiudiSeNessunErrore
                ' Reads the error count kept by c_ma. For example, two reported errors give a
                ' count of 2, so the window is not closed and execution falls to enabling OK.
                If (Me.ErrAscoltatoreEstesoI.NumeroErrori <= 0) Then
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                    Return
                End If

            Case OpzioniChiusura.ChiudiSempre
                Me.DialogResult = DialogResult.OK
                Me.Close()
                Return

        End Select

        ' Reached for LasciaAperto, and for ChiudiSeNessunErrore when errors exist. The user then
        ' closes through c_ok, which also sets DialogResult.OK.
        Me.c_ok.Enabled = True

    End Sub
    '===============================================================================
    '   LOGTXT
    '===============================================================================
    '-------------------------------------------------------------------------------
    Private Sub LogTxt(txt As String)
        ' No path configured means no log line.
        If String.IsNullOrEmpty(Me.m_fltxt) Then Return
        ' The file is never created here, so the caller turns logging on by creating the file
        ' beforehand.
        If (Not IO.File.Exists(Me.m_fltxt)) Then Return
        ' Any write failure is swallowed, so logging can never interrupt the task or its display.
        Try
            Dim dt As DateTime = DateTime.Now
            ' Writes one line per entry, such as "14:03:27 | Loading data", with the time in the
            ' current culture's long time format.
            IO.File.AppendAllText(Me.m_fltxt, String.Format("{0} | {1}{2}", dt.ToLongTimeString(), txt, Environment.NewLine))
        Catch ex As Exception
            'non plus ultra
        End Try
    End Sub
    '===============================================================================
    '   INTERFACCIA IMsgAscoltatore
    '===============================================================================
    '-------------------------------------------------------------------------------
    Private Sub ImsgAscoltatoreMessaggio(testo As String, tipo As Msg.TipoMessaggio) Implements IMsgAscoltatore.Messaggio
        ' Counted before forwarding, so the progress still moves even if c_ma throws.
        Me.m_ncr += 1
        ' Only the text is written to the log; the message type is not.
        Me.LogTxt(testo)
        Try
            Me.MsgAscoltatoreI.Messaggio(testo, tipo)
            ' The task holds the UI thread, so this call is the only point where the window
            ' repaints and c_tim_es ticks. Exceptions from c_ma or from events processed here are
            ' swallowed.
            Application.DoEvents()
        Catch ex As Exception
            'stai muto
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub ImsgAscoltatoreMessaggio(testo As String, titolo As String, tipo As Msg.TipoMessaggio) Implements IMsgAscoltatore.Messaggio
        ' The title is passed to c_ma but not written to the log.
        Me.m_ncr += 1
        Me.LogTxt(testo)
        Try
            Me.MsgAscoltatoreI.Messaggio(testo, titolo, tipo)
            Application.DoEvents()
        Catch ex As Exception
            'stai muto
        End Try
    End Sub
    '===============================================================================
    '   INTERFACCIA IErrAscoltatore
    '===============================================================================
    '-------------------------------------------------------------------------------
    Private ReadOnly Property ImsgAscoltatoreNumeroErrori() As Integer Implements IErrAscoltatore.NumeroErrori
        Get
            ' If c_ma throws, the Get ends without a Return, so VB returns the default 0, and
            ' callers see that as no errors.
            Try
                Return Me.ErrAscoltatoreEstesoI.NumeroErrori
            Catch ex As Exception
                'stai muto
            End Try
        End Get
    End Property
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreAzzeraErrori() Implements IErrAscoltatore.AzzeraErrori
        Try
            ' Clears the errors kept by c_ma only; m_ncr and the log are left as they are.
            Me.ErrAscoltatoreEstesoI.AzzeraErrori()
        Catch ex As Exception
            'stai muto
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErrore(testo As String, liv As Err.LivelloErrore) Implements IErrAscoltatore.Errore
        ' Errors follow the same count, log, forward and DoEvents sequence as messages. The level
        ' liv reaches c_ma but is not logged.
        Me.m_ncr += 1
        Me.LogTxt(testo)
        Try
            Me.ErrAscoltatoreEstesoI.Errore(testo, liv)
            Application.DoEvents()
        Catch ex As Exception
            'stai muto
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErrore(testo As String, titolo As String, liv As Err.LivelloErrore) Implements IErrAscoltatore.Errore
        Me.m_ncr += 1
        Me.LogTxt(testo)
        Try
            Me.ErrAscoltatoreEstesoI.Errore(testo, titolo, liv)
            Application.DoEvents()
        Catch ex As Exception
            'stai muto
        End Try
    End Sub
    '===============================================================================
    '   INTERFACCIA IErrAscoltatoreEsteso
    '===============================================================================
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreIndiceInadatto(i As Integer, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreIndiceInadatto
        Me.m_ncr += 1
        ' Only the index goes to the log, after a fixed prefix; for example, i = 7 logs
        ' "Error->Index: 7". The level and any title go to c_ma only.
        Me.LogTxt(String.Format("Error->Index: {0}", i))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreIndiceInadatto(i, liv)
            Application.DoEvents()
        Catch ex As Exception
            'stai muto
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreIndiceInadatto(i As Integer, titolo As String, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreIndiceInadatto
        Me.m_ncr += 1
        Me.LogTxt(String.Format("Error->Index: {0}", i))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreIndiceInadatto(i, titolo, liv)
            Application.DoEvents()
        Catch ex As Exception
            'stai muto
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroInadatto(v As Double, g As UMisGrandezza, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroInadatto
        Me.m_ncr += 1
        ' Only v is logged. The quantity g and the level go to c_ma. The number is formatted with
        ' the current culture, so 2.5 may appear as "2,5".
        Me.LogTxt(String.Format("Error->Number: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroInadatto(v, g, liv)
            Application.DoEvents()
        Catch ex As Exception
            'stai muto
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroInadatto(v As Double, g As UMisGrandezza, titolo As String, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroInadatto
        Me.m_ncr += 1
        Me.LogTxt(String.Format("Error->Number: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroInadatto(v, g, titolo, liv)
            Application.DoEvents()
        Catch ex As Exception
            'stai muto
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroOltreLimiteInf(v As Double, vmin As Double, g As UMisGrandezza, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        Me.m_ncr += 1
        ' The log records the offending value but not the bound: v = -3 with vmin = 0 logs
        ' "Error->LowerBound: -3".
        Me.LogTxt(String.Format("Error->LowerBound: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroOltreLimiteInf(v, vmin, g, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroOltreLimiteInf(v As Double, vmin As Double, g As UMisGrandezza, titolo As String, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        Me.m_ncr += 1
        Me.LogTxt(String.Format("Error->LowerBound: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroOltreLimiteInf(v, vmin, g, titolo, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroOltreLimiteInf(msg As String, v As Double, vmin As Double, g As UMisGrandezza, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        Me.m_ncr += 1
        ' The custom text msg is passed to c_ma, but the log still holds only the fixed prefix and
        ' the value.
        Me.LogTxt(String.Format("Error->LowerBound: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroOltreLimiteInf(msg, v, vmin, g, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroOltreLimiteInf(msg As String, v As Double, vmin As Double, g As UMisGrandezza, titolo As String, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        Me.m_ncr += 1
        Me.LogTxt(String.Format("Error->LowerBound: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroOltreLimiteInf(msg, v, vmin, g, titolo, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroOltreLimiteSup(v As Double, vmax As Double, g As UMisGrandezza, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        Me.m_ncr += 1
        ' Same pattern for upper bounds: v = 120 with vmax = 100 logs "Error->UpperBound: 120".
        Me.LogTxt(String.Format("Error->UpperBound: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroOltreLimiteSup(v, vmax, g, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroOltreLimiteSup(v As Double, vmax As Double, g As UMisGrandezza, titolo As String, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        Me.m_ncr += 1
        Me.LogTxt(String.Format("Error->UpperBound: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroOltreLimiteSup(v, vmax, g, titolo, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroOltreLimiteSup(msg As String, v As Double, vmax As Double, g As UMisGrandezza, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        Me.m_ncr += 1
        ' The msg text reaches c_ma only; the log line is the same as in the overloads without
        ' msg.
        Me.LogTxt(String.Format("Error->UpperBound: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroOltreLimiteSup(msg, v, vmax, g, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroOltreLimiteSup(msg As String, v As Double, vmax As Double, g As UMisGrandezza, titolo As String, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        Me.m_ncr += 1
        Me.LogTxt(String.Format("Error->UpperBound: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroOltreLimiteSup(msg, v, vmax, g, titolo, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroOltreLimiti(v As Double, vmin As Double, vmax As Double, g As UMisGrandezza, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        Me.m_ncr += 1
        ' Both limits are forwarded to c_ma, but the log keeps only the value, such as
        ' "Error->OutOfBound: 5".
        Me.LogTxt(String.Format("Error->OutOfBound: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroOltreLimiti(v, vmin, vmax, g, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroOltreLimiti(v As Double, vmin As Double, vmax As Double, g As UMisGrandezza, titolo As String, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        Me.m_ncr += 1
        Me.LogTxt(String.Format("Error->OutOfBound: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroOltreLimiti(v, vmin, vmax, g, titolo, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroOltreLimiti(msg As String, v As Double, vmin As Double, vmax As Double, g As UMisGrandezza, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        Me.m_ncr += 1
        Me.LogTxt(String.Format("Error->OutOfBound: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroOltreLimiti(msg, v, vmin, vmax, g, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreNumeroOltreLimiti(msg As String, v As Double, vmin As Double, vmax As Double, g As UMisGrandezza, titolo As String, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        Me.m_ncr += 1
        Me.LogTxt(String.Format("Error->OutOfBound: {0}", v))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreNumeroOltreLimiti(msg, v, vmin, vmax, g, titolo, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreTestoInadatto(s As String, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreTestoInadatto
        Me.m_ncr += 1
        ' The rejected text is logged in full after the prefix, so a multi-line string spreads
        ' over several log lines.
        Me.LogTxt(String.Format("Error->Text: {0}", s))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreTestoInadatto(s, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub IErrAscoltatoreErroreTestoInadatto(s As String, titolo As String, liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreTestoInadatto
        Me.m_ncr += 1
        Me.LogTxt(String.Format("Error->Text: {0}", s))
        Try
            Me.ErrAscoltatoreEstesoI.ErroreTestoInadatto(s, titolo, liv)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub
    '===============================================================================
    '   PROPRIETA' INTERFACCIA IMsgEsecuzione
    '===============================================================================
    '-------------------------------------------------------------------------------
    Public ReadOnly Property ErrAscoltatore() As IErrAscoltatore Implements IMsgEsecuzione.ErrAscoltatore
        Get
            ' Returning the form itself, rather than c_ma, makes every report pass through the
            ' counting and logging wrappers above.
            Return Me
        End Get
    End Property
    '-------------------------------------------------------------------------------
    Public ReadOnly Property ErrAscoltatoreEsteso() As IErrAscoltatoreEsteso Implements IMsgEsecuzione.ErrAscoltatoreEsteso
        Get
            Return Me
        End Get
    End Property
    '-------------------------------------------------------------------------------
    Public ReadOnly Property MsgAscoltatore() As IMsgAscoltatore Implements IMsgEsecuzione.MsgAscoltatore
        Get
            Return Me
        End Get
    End Property
    '-------------------------------------------------------------------------------
    Public ReadOnly Property MsgAvanzamento() As IMsgAvanzamento Implements IMsgEsecuzione.MsgAvanzamento
        Get
            ' Progress requests are not handled by this form: calls made through the object from
            ' Msg do not touch m_ncr, the log or c_ma.
            Return Msg.PattumieraAvanzamento
        End Get
    End Property
    '-------------------------------------------------------------------------------
    Public ReadOnly Property MsgDialogo() As IMsgDialogo Implements IMsgEsecuzione.MsgDialogo
        Get
            ' Dialog requests likewise go to the object from Msg and bypass this form's counting
            ' and display.
            Return Msg.PattumieraDialogo
        End Get
    End Property
    '-------------------------------------------------------------------------------
    Public ReadOnly Property MsgUltimazione() As IMsgUltimazione Implements IMsgEsecuzione.MsgUltimazione
        Get
            ' Completion requests likewise go to the object from Msg and are not seen by this
            ' form.
            Return Msg.PattumieraUltimazione
        End Get
    End Property
    '===============================================================================
    '   PROPRIETA' PER RIFERIMENTO
    '===============================================================================
    '-------------------------------------------------------------------------------
    Private ReadOnly Property MsgAscoltatoreI() As IMsgAscoltatore
        Get
            ' c_ma receives both messages and errors, so it must implement IMsgAscoltatore as well
            ' as IErrAscoltatoreEsteso.
            Return Me.c_ma
        End Get
    End Property
    '-------------------------------------------------------------------------------
    Private ReadOnly Property ErrAscoltatoreEstesoI() As IErrAscoltatoreEsteso
        Get
            Return Me.c_ma
        End Get
    End Property
    '===============================================================================
    '   OVERRIDE
    '===============================================================================
    '-------------------------------------------------------------------------------
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        ' Arms the one-shot timer: 500 ms due time and a period of -1, so it does not repeat. The
        ' delay lets the window appear before the task takes the UI thread. The Nothing test skips
        ' this once the timer has already fired.
        If (Me.m_th_tim IsNot Nothing) Then Me.m_th_tim.Change(500, -1)
    End Sub
    '===============================================================================
    '   EVENTI
    '===============================================================================
    '-------------------------------------------------------------------------------
    Private Sub c_tim_es_Tick(sender As Object, e As EventArgs) Handles c_tim_es.Tick
        ' Without the progress control there is nothing to advance.
        If (Me.c_prt Is Nothing) Then Return
        ' The progress moves one step per tick in which new entries arrived, not one per entry.
        ' For example, if m_ncr goes from 4 to 7 between ticks, ProPasso rises by 1 and m_ncr_u
        ' becomes 7.
        If (Me.m_ncr_u <> Me.m_ncr) Then
            Me.c_prt.ProPasso += 1
            Me.m_ncr_u = Me.m_ncr
            Application.DoEvents()
        End If
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub c_ok_Click(sender As Object, e As EventArgs) Handles c_ok.Click
        ' Gives the same DialogResult.OK as the automatic closing paths, so callers need not tell
        ' them apart.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


End Class
