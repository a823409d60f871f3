''' <summary>J36, J37, J38: finestre dei messaggi e invio della posta (sotto Xvfb).</summary>
Public Class FormsTests

#Region " appoggi "

    ''' <summary>Controllo discendente di radice con quel nome.</summary>
    Private Shared Function Trova(Of T As System.Windows.Forms.Control)(radice As System.Windows.Forms.Control, nome As String) As T
        ' Find with True searches nested containers too. First throws when no control has that
        ' name, and DirectCast throws when it has another type.
        Return DirectCast(radice.Controls.Find(nome, True).First(), T)
    End Function

    ''' <summary>
    ''' Timer del thread dell'interfaccia: chiama passo ogni 50 ms finché non restituisce True;
    ''' dopo 20 s chiude tutte le finestre aperte e segna Tag = True, così un ciclo modale non
    ''' resta appeso.
    ''' </summary>
    Private Shared Function Sorveglia(passo As Func(Of Boolean)) As System.Windows.Forms.Timer
        ' The 20 s timeout counts from the call to Sorveglia, not from the first tick.
        Dim t0 As DateTime = DateTime.Now
        ' Once passo returns True, later ticks skip it, but the timeout branch can still fire
        ' until the caller disposes the timer.
        Dim fatto As Boolean = False
        ' A Windows Forms timer ticks on the UI thread through the message loop, so passo may
        ' touch controls directly, and it only runs while a loop such as ShowDialog is pumping.
        Dim tim As New System.Windows.Forms.Timer()
        tim.Interval = 50
        AddHandler tim.Tick, Sub()
                                 If (DateTime.Now - t0).TotalSeconds > 20 Then
                                     tim.Stop()
                                     ' Tests check that Tag is still Nothing to prove passo
                                     ' finished before the timeout.
                                     tim.Tag = True
                                     ' OpenForms is copied first because closing a form removes it
                                     ' from that collection during the loop.
                                     For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().ToList()
                                         f.Close()
                                     Next
                                 ElseIf Not fatto Then
                                     fatto = passo()
                                 End If
                             End Sub
        tim.Start()
        Return tim
    End Function

    ''' <summary>Chiude la prima finestra di messaggio aperta (titolo Avviso o Errore) e ne restituisce il titolo.</summary>
    Private Shared Function ChiudiMessageBox() As String
        ' The window is matched by caption only; returning right after Close stops the enumeration
        ' of a collection that has just changed.
        For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
            If f.Text = "Avviso" OrElse f.Text = "Errore" Then
                Dim tit As String = f.Text
                f.Close()
                Return tit
            End If
        Next
        ' Nothing means no such window yet, so the caller's passo returns False and polls again on
        ' the next tick.
        Return Nothing
    End Function

    ''' <summary>Server SMTP minimo su 127.0.0.1:25 che conserva la parte DATA di ogni messaggio.</summary>
    Private Class ServerSmtpProva
        Implements IDisposable
        ''' <summary>
        ''' The listener uses port 25 on the loopback address, and Start throws if that port cannot
        ''' be bound.
        ''' </summary>
        Private ReadOnly m_lis As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 25)
        ''' <summary>
        ''' Filled on the server thread and read by the test, so additions are made under SyncLock
        ''' on the list.
        ''' </summary>
        Public ReadOnly Messaggi As New List(Of String)
        ''' <summary>
        ''' Incremented with Interlocked on the server thread; it counts accepted clients, whether
        ''' or not they send a message.
        ''' </summary>
        Public Connessioni As Integer

        Public Sub New()
            ' The listener starts before the thread, so a client that connects right after the
            ' constructor returns is queued.
            m_lis.Start()
            Dim th As New System.Threading.Thread(AddressOf Servi)
            ' A background thread blocked in AcceptTcpClient does not keep the process alive.
            th.IsBackground = True
            th.Start()
        End Sub

        ''' <summary>
        ''' Serves one client at a time: accept, greet with 220, answer each command line until QUIT
        ''' or end of stream, then accept the next client.
        ''' </summary>
        Private Sub Servi()
            Try
                Do
                    Using cl As System.Net.Sockets.TcpClient = m_lis.AcceptTcpClient()
                        System.Threading.Interlocked.Increment(Connessioni)
                        Dim ns As System.Net.Sockets.NetworkStream = cl.GetStream()
                        Dim rd As New StreamReader(ns, Text.Encoding.ASCII)
                        ' AutoFlush sends each reply at once, because the client waits for it
                        ' before its next command; SMTP lines end in CRLF.
                        Dim wr As New StreamWriter(ns, Text.Encoding.ASCII) With {.NewLine = vbCrLf, .AutoFlush = True}
                        wr.WriteLine("220 prova")
                        Do
                            Dim riga As String = rd.ReadLine()
                            If riga Is Nothing Then Exit Do
                            ' Command names are compared without regard to case.
                            Dim cmd As String = riga.ToUpperInvariant()
                            ' After 354, body lines are gathered up to the lone "." that ends SMTP
                            ' data; they are joined with LF, which is why the tests search with
                            ' vbLf.
                            If cmd.StartsWith("DATA") Then
                                wr.WriteLine("354 avanti")
                                Dim sb As New Text.StringBuilder()
                                Do
                                    riga = rd.ReadLine()
                                    If riga Is Nothing OrElse riga = "." Then Exit Do
                                    sb.Append(riga).Append(vbLf)
                                Loop
                                SyncLock Messaggi
                                    Messaggi.Add(sb.ToString())
                                End SyncLock
                                wr.WriteLine("250 ok")
                            ElseIf cmd.StartsWith("QUIT") Then
                                wr.WriteLine("221 ciao")
                                Exit Do
                            Else
                                ' Every other command, such as the greeting, MAIL or RCPT, is
                                ' accepted with 250 and not checked.
                                wr.WriteLine("250 ok")
                            End If
                        Loop
                    End Using
                Loop
            Catch ex As Exception
                ' listener fermato
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stopping the listener makes the pending AcceptTcpClient throw, which ends Servi
            ' through its Catch.
            m_lis.Stop()
        End Sub
    End Class

#End Region

#Region " J36 FrmMsgEsecuzione "

    <Fact>
    Public Sub J36_CompitoConErroriMostraTuttoERestaAperta()
        Dim log As String = Path.GetTempFileName()
        Dim frm As New FrmMsgEsecuzione()
        frm.MsgFileLogTxt = log
        ' The task sends one message and three errors, so the log file is expected to hold four
        ' lines.
        frm.MsgFunzioneAvvio = Sub(md As IMsgEsecuzione)
                                   md.MsgAscoltatore.Messaggio("Calcolo avviato", Msg.TipoMessaggio.Informazione)
                                   md.ErrAscoltatore.Errore("Nodo 3 non vincolato", Err.LivelloErrore.Errore)
                                   md.ErrAscoltatoreEsteso.ErroreIndiceInadatto(7, Err.LivelloErrore.Errore)
                                   ' -2500 N mostrati nell'unità della grandezza: -2.5 [kN]
                                   md.ErrAscoltatoreEsteso.ErroreNumeroInadatto(-2500, New UMisGrandezza("kN", UMis.Dimensione.Forza, UMis.TipoDimensione.Lineare, 1000), Err.LivelloErrore.Errore)
                               End Sub
        ' Written by the timer on the UI thread just before Chiudi is pressed, and read after Show
        ' returns.
        Dim testo As String = Nothing
        ' Quando Chiudi si abilita, legge il testo della finestra f e preme Chiudi.
        Dim leggiEChiudi = Function(f As FrmMsgEsecuzione) Sorveglia(Function()
                                                                         ' Chiudi becomes enabled only once the task has
                                                                         ' ended, which is the moment to read the text.
                                                                         Dim ok As System.Windows.Forms.Button = Trova(Of System.Windows.Forms.Button)(f, "c_ok")
                                                                         If Not ok.Enabled Then Return False
                                                                         testo = Trova(Of System.Windows.Forms.RichTextBox)(f, "c_rtb").Text
                                                                         ok.PerformClick()
                                                                         Return True
                                                                     End Function)
        ' ChiudiSeNessunErrore (predefinita) con errori: resta aperta finché non si preme Chiudi.
        Using tim As System.Windows.Forms.Timer = leggiEChiudi(frm)
            ' The checks that follow expect Show(Nothing) to run until the window closes, with the
            ' timer ticking inside it.
            frm.Show(Nothing)
        End Using
        Assert.Equal(System.Windows.Forms.DialogResult.OK, frm.DialogResult)
        Assert.Contains("Calcolo avviato", testo)
        Assert.Contains("Nodo 3 non vincolato", testo)
        ' ToString uses the current culture, so the decimal separator matches the one the form
        ' writes.
        Assert.Contains("Valore " & (-2.5).ToString() & " [kN] non valido.", testo)
        Dim righe As String() = File.ReadAllLines(log)
        Assert.Equal(4, righe.Length)
        ' The third log line is the one for the index error.
        Assert.EndsWith("| Error->Index: 7", righe(2))
        frm.Dispose()
        ' Un compito che lancia un'eccezione: anche con ChiudiSempre la finestra resta aperta e mostra l'errore.
        testo = Nothing
        Using frm2 As New FrmMsgEsecuzione()
            frm2.MsgOpzioniChiusura = FrmMsgEsecuzione.OpzioniChiusura.ChiudiSempre
            frm2.MsgFunzioneAvvio = Sub(md As IMsgEsecuzione) Throw New InvalidOperationException("Disco pieno")
            Using tim As System.Windows.Forms.Timer = leggiEChiudi(frm2)
                frm2.Show(Nothing)
                ' Tag still Nothing means the window was closed by the Chiudi press, not by the 20
                ' s timeout.
                Assert.Null(tim.Tag)
            End Using
        End Using
        ' The exception text was shown, so the window stayed open despite ChiudiSempre.
        Assert.Contains("Disco pieno", testo)
    End Sub

    <Fact>
    Public Sub J36_ChiusuraDaSolaSecondoOpzione()
        Dim esegui = Function(opc As FrmMsgEsecuzione.OpzioniChiusura, fun As FrmMsgEsecuzione.FunzioneAvvio) As System.Windows.Forms.DialogResult
                         Using frm As New FrmMsgEsecuzione()
                             frm.MsgOpzioniChiusura = opc
                             frm.MsgFunzioneAvvio = fun
                             ' The step never completes, so the window has to close on its own,
                             ' and Tag proves it did so within 20 s.
                             Using tim As System.Windows.Forms.Timer = Sorveglia(Function() False)
                                 frm.Show(Nothing)
                                 Assert.Null(tim.Tag)
                             End Using
                             Return frm.DialogResult
                         End Using
                     End Function
        ' Sempre: chiude con OK anche dopo un errore.
        Assert.Equal(System.Windows.Forms.DialogResult.OK, esegui(FrmMsgEsecuzione.OpzioniChiusura.ChiudiSempre, Sub(md) md.ErrAscoltatore.Errore("guasto", Err.LivelloErrore.Serio)))
        ' Se nessun errore: chiude con OK quando ci sono solo messaggi.
        Assert.Equal(System.Windows.Forms.DialogResult.OK, esegui(FrmMsgEsecuzione.OpzioniChiusura.ChiudiSeNessunErrore, Sub(md) md.MsgAscoltatore.Messaggio("tutto bene", "Esito", Msg.TipoMessaggio.Informazione)))
        ' Senza compito si chiude subito, ma non con OK.
        Assert.NotEqual(System.Windows.Forms.DialogResult.OK, esegui(FrmMsgEsecuzione.OpzioniChiusura.ChiudiSempre, Nothing))
    End Sub

#End Region

#Region " J37 FrmMsgEsecuzioneBgt, CtrMsgEsecuzioneBgt "

    <Fact>
    Public Sub J37_FinestraBgtContaEFiltra()
        Dim frm As New FrmMsgEsecuzioneBgt()
        ' The task sends two plain messages, one warning message, one error and one warning-level
        ' error, so the expected counts are Errori 1, Avvisi 2, Messaggi 2.
        frm.MsgFunzioneAvvio = Sub(md As IMsgEsecuzione)
                                   md.MsgAscoltatore.Messaggio("msg uno", Msg.TipoMessaggio.Informazione)
                                   md.MsgAscoltatore.Messaggio("msg due", "Titolo", Msg.TipoMessaggio.Informazione)
                                   md.MsgAscoltatore.Messaggio("avviso uno", Msg.TipoMessaggio.Avviso)
                                   md.ErrAscoltatore.Errore("errore uno", Err.LivelloErrore.Errore)
                                   md.ErrAscoltatore.Errore("avviso due", Err.LivelloErrore.Avviso)
                               End Sub
        Dim conte As String = Nothing, prima As String = Nothing, conMsg As String = Nothing, senzaErr As String = Nothing
        Using tim As System.Windows.Forms.Timer = Sorveglia(Function()
                                                                Dim ok As System.Windows.Forms.Button = Trova(Of System.Windows.Forms.Button)(frm, "c_ok")
                                                                If Not ok.Enabled Then Return False
                                                                Dim rtb As System.Windows.Forms.RichTextBox = Trova(Of System.Windows.Forms.RichTextBox)(frm, "c_rtb")
                                                                ' The check box captions carry the counts, joined
                                                                ' here as "caption|caption|caption".
                                                                conte = String.Join("|", {"c_ck_err", "c_ck_avv", "c_ck_msg"}.Select(Function(n) Trova(Of System.Windows.Forms.CheckBox)(frm, n).Text))
                                                                ' Read before any filter changes: warnings and
                                                                ' errors are shown but plain messages are not.
                                                                prima = rtb.Text
                                                                ' il filtro dei messaggi parte spento: lo si accende, poi si spengono gli errori
                                                                Trova(Of System.Windows.Forms.CheckBox)(frm, "c_ck_msg").Checked = True
                                                                conMsg = rtb.Text
                                                                ' Switching a check box re-filters the text at once,
                                                                ' so rtb.Text is read again right after each change.
                                                                Trova(Of System.Windows.Forms.CheckBox)(frm, "c_ck_err").Checked = False
                                                                senzaErr = rtb.Text
                                                                ok.PerformClick()
                                                                Return True
                                                            End Function)
            frm.Show(Nothing)
        End Using
        Assert.Equal(System.Windows.Forms.DialogResult.OK, frm.DialogResult)
        Assert.Equal("Errori 1|Avvisi 2|Messaggi 2", conte)
        Assert.DoesNotContain("msg uno", prima)
        Assert.Contains("avviso due", prima)
        Assert.Contains("errore uno", prima)
        Assert.Contains("msg due", conMsg)
        Assert.DoesNotContain("errore uno", senzaErr)
        Assert.Contains("avviso uno", senzaErr)
        ' L'anello di attività, sotto il tasto Chiudi, lo incornicia: spicchi a sinistra, a destra, sopra e sotto.
        Dim prt As CtrProgressoTondo = Trova(Of CtrProgressoTondo)(frm, "c_prt")
        ' Moving the button rectangle by the ring's Left and Top puts it in the ring control's
        ' pixel coordinates, which are the ones DrawToBitmap produces.
        Dim tasto As Rectangle = Trova(Of Control)(frm, "c_ok").Bounds
        tasto.Offset(-prt.Left, -prt.Top)
        Dim lati(3) As Integer
        Using bmp As New Bitmap(prt.Width, prt.Height)
            prt.DrawToBitmap(bmp, New Rectangle(Point.Empty, prt.Size))
            For x As Integer = 0 To bmp.Width - 1
                For y As Integer = 0 To bmp.Height - 1
                    ' Pixels under the button and pixels in the ring's background colour are not
                    ' counted.
                    If tasto.Contains(x, y) OrElse bmp.GetPixel(x, y).ToArgb() = prt.BackColor.ToArgb() Then Continue For
                    ' A pixel left of the button counts as left even when it is also above it;
                    ' only pixels within the button's width are counted as above or below.
                    lati(If(x < tasto.Left, 0, If(x >= tasto.Right, 1, If(y < tasto.Top, 2, 3)))) += 1
                Next
            Next
        End Using
        ' Each of the four sides needs more than 20 painted pixels, and the failure message lists
        ' all four counts.
        Assert.All(lati, Sub(n) Assert.True(n > 20, String.Join(" ", lati)))
        frm.Dispose()

        ' ChiudiSeNessunErrore decide sul conto "Errori" della finestra, non su quello del compito:
        ' un'eccezione o un messaggio di errore la lasciano aperta, un solo avviso la chiude con OK.
        Dim esegui = Function(fun As FrmMsgEsecuzioneBgt.FunzioneAvvio) As String
                         Using f As New FrmMsgEsecuzioneBgt()
                             f.MsgFunzioneAvvio = fun
                             Dim aperta As String = Nothing
                             Using tim As System.Windows.Forms.Timer = Sorveglia(Function()
                                                                                     Dim ok As System.Windows.Forms.Button = Trova(Of System.Windows.Forms.Button)(f, "c_ok")
                                                                                     If Not ok.Enabled Then Return False
                                                                                     aperta = Trova(Of System.Windows.Forms.CheckBox)(f, "c_ck_err").Text
                                                                                     ok.PerformClick()
                                                                                     Return True
                                                                                 End Function)
                                 f.Show(Nothing)
                             End Using
                             Return If(aperta, f.DialogResult.ToString())
                         End Using
                     End Function
        ' The task's exception is counted as one window error, so the window stays open.
        Assert.Equal("Errori 1", esegui(Sub(md) Throw New InvalidOperationException("compito fallito")))
        ' A message of type Errore also counts as an error.
        Assert.Equal("Errori 1", esegui(Sub(md) md.MsgAscoltatore.Messaggio("errore", Msg.TipoMessaggio.Errore)))
        ' An error at warning level is counted as a warning, so the window closes with OK.
        Assert.Equal("OK", esegui(Sub(md) md.ErrAscoltatore.Errore("solo un avviso", Err.LivelloErrore.Avviso)))
    End Sub

    ''' <summary>Ospita il controllo in una finestra, lo avvia con fun e attende la fine.</summary>
    Private Shared Function EseguiCtr(fun As CtrMsgEsecuzioneBgt.Funzione, Optional interrompi As Boolean = False) As CtrMsgEsecuzioneBgt
        Dim frm As New System.Windows.Forms.Form()
        Dim ctr As New CtrMsgEsecuzioneBgt()
        frm.Controls.Add(ctr)
        ' Counts IsMsgEsecuzioneTerminata events; exactly one is expected per run.
        Dim terminate As Integer = 0
        AddHandler ctr.IsMsgEsecuzioneTerminata, Sub(s, e) terminate += 1
        Dim avvio As String = Nothing
        ' Starting in Shown means the control is visible and the dialog's message loop is already
        ' running.
        AddHandler frm.Shown, Sub()
                                  ctr.MsgFunzione = fun
                                  ' mentre gira, MsgAggiungi è rifiutato
                                  avvio = String.Format("{0} {1} {2}", ctr.MsgAvvia(), ctr.MsgInEsecuzione, ctr.MsgAggiungi("rifiutato", "", Msg.TipoMessaggio.Informazione))
                                  ' The interruption is requested right after the start, while the
                                  ' task is still running.
                                  If interrompi Then ctr.MsgInterrompi()
                              End Sub
        Using tim As System.Windows.Forms.Timer = Sorveglia(Function()
                                                                ' Polls until the termination event has fired, then
                                                                ' closes the form, which ends ShowDialog.
                                                                If terminate = 0 Then Return False
                                                                frm.Close()
                                                                Return True
                                                            End Function)
            frm.ShowDialog()
            Assert.Null(tim.Tag)
        End Using
        Assert.Equal("True True False", avvio)
        Assert.Equal(1, terminate)
        Assert.False(ctr.MsgInEsecuzione)
        Return ctr
    End Function

    <Fact>
    Public Sub J37_ControlloBgtContaEFiltra()
        ' L'eccezione del compito si conta come errore, dopo i messaggi già inviati.
        Dim ctr As CtrMsgEsecuzioneBgt = EseguiCtr(Sub(md As IMsgEsecuzione)
                                                        md.MsgAscoltatore.Messaggio("msg uno", Msg.TipoMessaggio.Informazione)
                                                        md.MsgAscoltatore.Messaggio("avviso uno", Msg.TipoMessaggio.Avviso)
                                                        md.ErrAscoltatoreEsteso.ErroreTestoInadatto("xyz", Err.LivelloErrore.Errore)
                                                        Throw New InvalidOperationException("compito fallito")
                                                    End Sub)
        Assert.Equal(1, ctr.MsgNumeroMessaggi)
        Assert.Equal(1, ctr.MsgNumeroAvvisi)
        ' ErroreTestoInadatto counts as one error and the task's exception as a second.
        Assert.Equal(2, ctr.MsgNumeroErrori)
        Dim rtb As System.Windows.Forms.RichTextBox = Trova(Of System.Windows.Forms.RichTextBox)(ctr, "c_rtb")
        Dim iMsg As Integer = rtb.Text.IndexOf("msg uno"), iEcc As Integer = rtb.Text.IndexOf("compito fallito")
        ' The exception text comes after the messages sent before it.
        Assert.True(iMsg >= 0 AndAlso iMsg < iEcc)
        ' Hiding messages and errors removes them from the text at once and leaves the warning.
        ctr.MsgMostraMessaggi = False
        ctr.MsgMostraErrori = False
        Assert.DoesNotContain("msg uno", rtb.Text)
        Assert.DoesNotContain("compito fallito", rtb.Text)
        Assert.Contains("avviso uno", rtb.Text)
    End Sub

    <Fact>
    Public Sub J37_ControlloBgtInterrotto()
        Dim ctr As CtrMsgEsecuzioneBgt = EseguiCtr(Sub(md As IMsgEsecuzione)
                                                        Dim t0 As DateTime = DateTime.Now
                                                        ' Polls every 20 ms until cancellation is requested,
                                                        ' giving up after 10 s, then reports that the
                                                        ' cancellation was carried out.
                                                        While Not md.MsgAvanzamento.CancellazioneRichiesta AndAlso (DateTime.Now - t0).TotalSeconds < 10
                                                            System.Threading.Thread.Sleep(20)
                                                        End While
                                                        md.MsgAvanzamento.CancellazioneEffettuata = True
                                                    End Sub, interrompi:=True)
        ' An interrupted run is reported as one warning and no error.
        Assert.Equal(1, ctr.MsgNumeroAvvisi)
        Assert.Equal(0, ctr.MsgNumeroErrori)
        Assert.StartsWith("Esecuzione interrotta", Trova(Of System.Windows.Forms.Label)(ctr, "c_txt").Text)
        Assert.Contains("L'esecuzione è stata interrotta", Trova(Of System.Windows.Forms.RichTextBox)(ctr, "c_rtb").Text)
    End Sub

#End Region

#Region " J38 FrmInvioEMailBgt "

    ''' <summary>Mostra la finestra, preme Invia e chiude il messaggio finale; restituisce il suo titolo.</summary>
    Private Shared Function Invia(frm As FrmInvioEMailBgt, chiudiDopo As Boolean) As String
        Dim esito As String = Nothing
        ' Invia is pressed as soon as the dialog is shown.
        AddHandler frm.Shown, Sub() Trova(Of System.Windows.Forms.Button)(frm, "c_invia").PerformClick()
        Using tim As System.Windows.Forms.Timer = Sorveglia(Function()
                                                                esito = ChiudiMessageBox()
                                                                If esito Is Nothing Then Return False
                                                                ' BeginInvoke queues the Chiudi click, so it runs
                                                                ' after this tick handler instead of inside it. When
                                                                ' chiudiDopo is False, the form has to close itself,
                                                                ' as EMailChiudiSuInvio asks.
                                                                If chiudiDopo Then frm.BeginInvoke(New Action(Sub() Trova(Of System.Windows.Forms.Button)(frm, "c_chiudi").PerformClick()))
                                                                Return True
                                                            End Function)
            frm.ShowDialog()
            Assert.Null(tim.Tag)
        End Using
        Return esito
    End Function

    <Fact>
    Public Sub J38_InviaConAllegatoCompresso()
        ' A directory with a GUID name keeps runs apart and lets the attachment keep its plain
        ' file name.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "j38_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim all As String = Path.Combine(dir, "relazione.txt")
        File.WriteAllText(all, "Verifica trave 30x50: esito positivo")
        Using srv As New ServerSmtpProva(), frm As New FrmInvioEMailBgt()
            frm.EMailNomeMittente = "Ufficio tecnico"
            frm.EMailIndirizzoMittente = "tecnico@prova.invalid"
            frm.EMailNomeDestinatario = "Cliente"
            frm.EMailIndirizzoDestinatario = "cliente@prova.invalid"
            frm.EMailOggetto = "Relazione di calcolo"
            frm.EMailMessaggio = "In allegato la relazione."
            frm.EMailMessaggioProtetto = "Firma protetta"
            frm.EMailAllegato = all
            frm.EMailComprimiAllegato = True
            frm.EMailSmtpServer = "127.0.0.1"
            frm.EMailChiudiSuInvio = True
            ' The success box is titled "Avviso". The server stores the data before it replies
            ' 250, so the message is already in the list here.
            Assert.Equal("Avviso", Invia(frm, chiudiDopo:=False))
            Assert.Equal(1, srv.Messaggi.Count)
            Dim m As String = srv.Messaggi(0)
            Assert.Contains("Subject: Relazione di calcolo", m)
            Assert.Contains("cliente@prova.invalid", m)
            Assert.Contains("tecnico@prova.invalid", m)
            Assert.Contains("In allegato la relazione.", m)
            Assert.Contains("Firma protetta", m)
            ' l'allegato è uno zip con una voce che porta il nome del file originale
            Dim i As Integer = m.IndexOf("relazione.txt.iscomp")
            Assert.True(i > 0)
            Dim b64 As New Text.StringBuilder()
            ' Skipping the two LF characters leaves the base64 lines, which run up to a blank line
            ' or a "--" boundary.
            For Each riga As String In m.Substring(m.IndexOf(vbLf & vbLf, i) + 2).Split(vbLf)
                If riga.Length = 0 OrElse riga.StartsWith("--") Then Exit For
                b64.Append(riga)
            Next
            ' The decoded bytes must open as a zip with one entry under the original name and the
            ' original text.
            Dim za As New Compression.ZipArchive(New MemoryStream(Convert.FromBase64String(b64.ToString())))
            Assert.Equal(1, za.Entries.Count)
            Assert.Equal("relazione.txt", za.Entries(0).FullName)
            Using sr As New StreamReader(za.Entries(0).Open())
                Assert.Equal("Verifica trave 30x50: esito positivo", sr.ReadToEnd())
            End Using
        End Using
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub J38_DestinatarioMancanteRifiutato()
        Using srv As New ServerSmtpProva(), frm As New FrmInvioEMailBgt()
            frm.EMailIndirizzoMittente = "tecnico@prova.invalid"
            frm.EMailOggetto = "Relazione"
            frm.EMailSmtpServer = "127.0.0.1"
            frm.EMailChiudiSuInvio = True
            ' Failure shows a box titled "Errore" and leaves the window open, so Chiudi is pressed
            ' afterwards.
            Assert.Equal("Errore", Invia(frm, chiudiDopo:=True))
            Assert.Contains("Occorre specificare un destinatario valido.", Trova(Of System.Windows.Forms.RichTextBox)(frm, "c_rtb").Text)
            ' No connection was made: the missing recipient is rejected before the server is
            ' contacted.
            Assert.Equal(0, srv.Connessioni)
        End Using
    End Sub

#End Region

End Class
