Imports System.ComponentModel

''' <summary>
''' Classe che implementa le interfacce di ascolto errori,
''' messaggi e avanzamento attraverso un BackGround Worker
''' </summary>
Public Class AppMsgBgw
    Implements IMsgAscoltatore, IErrAscoltatoreEsteso
    Implements IMsgAvanzamento
    Implements IMsgEsecuzione
    '
    Private m_bkw As BackgroundWorker
    ''' <summary>
    ''' m_dwe stays Nothing until the DoWorkEventArgs property is assigned. Until then cancellation
    ''' cannot be marked, and the CancellazioneEffettuata getter reports False.
    ''' </summary>
    Private m_dwe As DoWorkEventArgs
    ''' <summary>
    ''' Both counters start at zero. m_nerr goes back to zero only through AzzeraErrori, and m_nmsg
    ''' is never reset in this class.
    ''' </summary>
    Private m_nmsg As Integer
    Private m_nerr As Integer
    ''' <summary>
    ''' An empty path turns the text log off entirely.
    ''' </summary>
    Private m_fltxt As String
    Friend Sub New(ByVal bkw As BackgroundWorker)
        m_bkw = bkw
        m_dwe = Nothing
        m_nmsg = 0
        m_nerr = 0
        m_fltxt = String.Empty
    End Sub
    '
    Friend Property DoWorkEventArgs() As DoWorkEventArgs
        Get
            Return m_dwe
        End Get
        Set(ByVal Value As DoWorkEventArgs)
            m_dwe = Value
        End Set
    End Property
    '
    Friend Property MsgFileLogTxt() As String
        Get
            Return m_fltxt
        End Get
        Set(ByVal value As String)
            m_fltxt = value
        End Set
    End Property
    '
    Private Sub LogTxt(ByVal txt As String)
        ' Logging is opt-in, so with no path set nothing is written.
        If (String.IsNullOrEmpty(m_fltxt) = True) Then Exit Sub
        ' The log file is never created here and must already exist, otherwise every line is
        ' dropped without notice. Each call opens and closes the file, so it is not held open
        ' between messages.
        If (System.IO.File.Exists(m_fltxt) = False) Then Exit Sub
        '
        Try
            ' Each line carries only the time, in the current culture's long time format, and
            ' never the date, for example "14:05:33 | Load failed" followed by a newline.
            Dim d As DateTime = Date.Now()
            System.IO.File.AppendAllText( _
                    m_fltxt, _
                    String.Format("{0} | {1}{2}", d.ToLongTimeString(), txt, Environment.NewLine) _
                )
        Catch ex As Exception
            ' tanto che facciamo?
        End Try
    End Sub
    ''' <summary>
    ''' Implementazione della notifica di messaggio.
    ''' Attraverso la funzione ProgressChanged del backgroundworker
    ''' invia la notifica al gruppo principale (thread principale)
    ''' </summary>
    Private Sub IMsgAscoltatore_Messaggio(ByVal testo As System.String, ByVal tipo As Msg.TipoMessaggio) Implements IMsgAscoltatore.Messaggio
        ' The text is logged before the counter and the report, so a line is written even when
        ' ReportProgress fails.
        LogTxt(testo)
        ' The percentage is always 0. The main-thread ProgressChanged handler must tell messages
        ' from errors by the UserState type: DatiMessaggio here, DatiErrore in the error methods.
        ' ReportProgress throws InvalidOperationException when WorkerReportsProgress is False. By
        ' then the counter has already been incremented and the exception is swallowed, so the
        ' count can exceed the notifications actually delivered.
        Try
            '-- incremento numero messaggi (x auditing)
            m_nmsg = m_nmsg + 1
            '-- invio la segnalazione al thread principale
            m_bkw.ReportProgress(0, New Msg.DatiMessaggio(testo, String.Empty, tipo))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    ''' <summary>
    ''' This works the same as the overload above, except that the title is passed through to
    ''' DatiMessaggio.
    ''' </summary>
    Private Sub IMsgAscoltatore_Messaggio(ByVal testo As String, ByVal titolo As String, ByVal tipo As Msg.TipoMessaggio) Implements IMsgAscoltatore.Messaggio
        LogTxt(testo)
        Try
            '-- incremento numero messaggi (x auditing)
            m_nmsg = m_nmsg + 1
            '-- invio la segnalazione al thread principale
            m_bkw.ReportProgress(0, New Msg.DatiMessaggio(testo, titolo, tipo))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    ''' <summary>
    ''' This counts every error notification since construction or the last AzzeraErrori, whether or
    ''' not its report reached the main thread.
    ''' </summary>
    Private ReadOnly Property IErrAscoltatore_NumeroErrori() As Integer Implements IErrAscoltatore.NumeroErrori
        Get
            Return m_nerr
        End Get
    End Property
    Private Sub IErrAscoltatore_AzzeraErrori() Implements IErrAscoltatore.AzzeraErrori
        m_nerr = 0
    End Sub
    ''' <summary>
    ''' Implementazione della notifica di errore.
    ''' Attraverso la funzione ProgressChanged del backgroundworker
    ''' invia la notifica al gruppo principale (thread principale)
    ''' </summary>
    Private Sub IErrAscoltatore_Errore(ByVal testo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatore.Errore
        ' Every error overload follows the same pattern: log, count, build the text with the
        ' matching Err.StringaErr function, then report with percentage 0. Keep them in step when
        ' changing one.
        LogTxt(testo)
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            m_bkw.ReportProgress(0, New Err.DatiErrore(testo, String.Empty, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatore_Errore(ByVal testo As String, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatore.Errore
        LogTxt(testo)
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            m_bkw.ReportProgress(0, New Err.DatiErrore(testo, titolo, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreIndiceInadatto(ByVal i As Integer, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreIndiceInadatto
        ' The log line holds only the raw index, not the text built by
        ' Err.StringaErrIndiceInadatto, so the file and the main-thread notification differ. The
        ' text is built inside the Try, so if building it fails the error is still counted but
        ' nothing is reported.
        LogTxt(String.Format("Error->Index: {0}", i))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrIndiceInadatto(i)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, String.Empty, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreIndiceInadatto(ByVal i As Integer, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreIndiceInadatto
        LogTxt(String.Format("Error->Index: {0}", i))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrIndiceInadatto(i)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, titolo, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroInadatto(ByVal v As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroInadatto
        ' Only v is logged; the unit g is used only for the reported text.
        LogTxt(String.Format("Error->Number: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroInadatto(v, g)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, String.Empty, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroInadatto(ByVal v As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroInadatto
        LogTxt(String.Format("Error->Number: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroInadatto(v, g)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, titolo, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroOltreLimiteInf(ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        ' Only v is logged; vmin appears only in the reported text.
        LogTxt(String.Format("Error->LowerBound: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroOltreLimiteInf(v, vmin, g)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, String.Empty, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroOltreLimiteInf(ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        LogTxt(String.Format("Error->LowerBound: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroOltreLimiteInf(v, vmin, g)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, titolo, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroOltreLimiteInf(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        ' msg goes to Err.StringaErrNumeroOltreLimiteInf as its last argument, and the log line
        ' leaves it out.
        LogTxt(String.Format("Error->LowerBound: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroOltreLimiteInf(v, vmin, g, msg)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, String.Empty, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroOltreLimiteInf(ByVal msg As System.String, ByVal v As System.Double, ByVal vmin As System.Double, ByVal g As UMisGrandezza, ByVal titolo As System.String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        LogTxt(String.Format("Error->LowerBound: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroOltreLimiteInf(v, vmin, g, msg)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, titolo, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroOltreLimiteSup(ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        ' Only v is logged; vmax appears only in the reported text.
        LogTxt(String.Format("Error->UpperBound: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroOltreLimiteSup(v, vmax, g)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, String.Empty, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroOltreLimiteSup(ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        LogTxt(String.Format("Error->UpperBound: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroOltreLimiteSup(v, vmax, g)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, titolo, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroOltreLimiteSup(ByVal msg As String, ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        LogTxt(String.Format("Error->UpperBound: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroOltreLimiteSup(v, vmax, g, msg)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, String.Empty, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroOltreLimiteSup(ByVal msg As String, ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        LogTxt(String.Format("Error->UpperBound: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroOltreLimiteSup(v, vmax, g, msg)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, titolo, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroOltreLimiti(ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        ' Only v is logged; vmin and vmax appear only in the reported text.
        LogTxt(String.Format("Error->OutOfBound: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, String.Empty, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroOltreLimiti(ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        LogTxt(String.Format("Error->OutOfBound: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, titolo, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroOltreLimiti(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        LogTxt(String.Format("Error->OutOfBound: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g, msg)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, String.Empty, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreNumeroOltreLimiti(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        LogTxt(String.Format("Error->OutOfBound: {0}", v))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g, msg)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, titolo, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreTestoInadatto(ByVal s As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreTestoInadatto
        ' s is written as given, so a multi-line s spans several log lines under a single time
        ' stamp.
        LogTxt(String.Format("Error->Text: {0}", s))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrTestoInadatto(s)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, String.Empty, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IErrAscoltatoreEsteso_ErroreTestoInadatto(ByVal s As String, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreTestoInadatto
        LogTxt(String.Format("Error->Text: {0}", s))
        Try
            '-- incremento numero errori (x auditing)
            m_nerr = m_nerr + 1
            '-- invio la segnalazione al thread principale
            Dim m As String = Err.StringaErrTestoInadatto(s)
            m_bkw.ReportProgress(0, New Err.DatiErrore(m, titolo, liv))
        Catch ex As Exception
            '-- filosofia corringe: continua a lavorare!!
        End Try
    End Sub
    Private Sub IMsgAvanzamento_Avanza(ByVal np As Integer) Implements IMsgAvanzamento.Avanza
    End Sub
    ''' <summary>
    ''' Cancellazione da parte del thread principale (richiesta iniziale)
    ''' oppure il thread non iniziale (richiesta definitiva)
    ''' NB: opera sull'oggetto DoWorkEventArgs passato al secondo
    ''' thread dal metodo DoWork() del BackgroundWorker.
    ''' Si istanzia questo oggetto MsgAvanzamento e lo si assegna
    ''' al BackgroundWorker in modo da poter chiamare questa proprietà
    ''' ed effettuare sp.CancellazioneEffettuata = True 
    ''' </summary>
    Private Property IMsgAvanzamento_CancellazioneEffettuata() As Boolean Implements IMsgAvanzamento.CancellazioneEffettuata
        Get
            ' Setting Cancel on the DoWorkEventArgs is what makes
            ' RunWorkerCompletedEventArgs.Cancelled True on the main thread.
            If (m_dwe Is Nothing = True) Then Return False
            Return m_dwe.Cancel
        End Get
        Set(ByVal Value As Boolean)
            ' If no DoWorkEventArgs has been assigned, the value is ignored without notice.
            If (m_dwe Is Nothing = True) Then Exit Property
            m_dwe.Cancel = Value
        End Set
    End Property
    ''' <summary>
    ''' Eseguito solo dal thread esecutore per verificare
    ''' se è stata richiesta la cancellazione dal thread trascinatore
    ''' </summary>
    Private ReadOnly Property IMsgAvanzamento_CancellazioneRichiesta() As Boolean Implements IMsgAvanzamento.CancellazioneRichiesta
        Get
            ' CancellationPending turns True only after CancelAsync is called on the main thread,
            ' which in turn requires WorkerSupportsCancellation. Reading it does not stop the
            ' work: the worker must poll it and then set CancellazioneEffettuata.
            Return m_bkw.CancellationPending
        End Get
    End Property
    Public ReadOnly Property ErrAscoltatore() As IErrAscoltatore Implements IMsgEsecuzione.ErrAscoltatore
        Get
            ' Every listener role returns this same instance, so messages and errors from any role
            ' share the counters and the log file.
            Return Me
        End Get
    End Property
    Public ReadOnly Property ErrAscoltatoreEsteso() As IErrAscoltatoreEsteso Implements IMsgEsecuzione.ErrAscoltatoreEsteso
        Get
            Return Me
        End Get
    End Property
    Public ReadOnly Property MsgAscoltatore() As IMsgAscoltatore Implements IMsgEsecuzione.MsgAscoltatore
        Get
            Return Me
        End Get
    End Property
    Public ReadOnly Property MsgAvanzamento() As IMsgAvanzamento Implements IMsgEsecuzione.MsgAvanzamento
        Get
            Return Me
        End Get
    End Property
    ''' <summary>
    ''' Pattumieradialogo perchè non è previsto il dialogo in questo contesto
    ''' </summary>
    Public ReadOnly Property MsgDialogo() As IMsgDialogo Implements IMsgEsecuzione.MsgDialogo
        Get
            Return Msg.PattumieraDialogo
        End Get
    End Property
    ''' <summary>
    ''' La pattumiera per togliere di mezzo le notifiche di ultimazione
    ''' che non ci servono in Xbim in quanto siamo legati al concetto
    ''' di evento in .Net
    ''' </summary>
    Public ReadOnly Property MsgUltimazione() As IMsgUltimazione Implements IMsgEsecuzione.MsgUltimazione
        Get
            Return Msg.PattumieraUltimazione
        End Get
    End Property

End Class
