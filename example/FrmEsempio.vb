''' <summary>
''' Form dell'esempio: ospita i controlli della libreria, li collega alla coda dei comandi e
''' apre, calcola e disegna un modello Fs2 salvato in XML.
''' </summary>
Public Class FrmEsempio
    Inherits Form

    ''' <summary>Spazio dei nomi XML del modello (quello di example/modello.xml).</summary>
    Private Const NS_MODELLO As String = "urn:midevan:fs2"

    ''' <summary>
    ''' The command queue shared by the command line, the queue panel and the CAD events; every menu
    ''' command also reaches it through Avvia.
    ''' </summary>
    Private m_coda As New AppCodaComandi()
    Private m_cad As New CtrMiniCad()
    Private m_testo As New CtrTestoComandi()
    Private m_ctrcoda As New CtrCodaComandi()
    Private m_ctrfs2 As New CtrFs2DisegnoCad()
    ''' <summary>
    ''' The drawing options are shared with the side control, which edits them, and with Ridisegna,
    ''' which draws with them.
    ''' </summary>
    Private m_fdc As New Fs2DisegnoCad()
    ''' <summary>
    ''' This stays Nothing until a model has been read and calculated without errors, and until then
    ''' Ridisegna does nothing.
    ''' </summary>
    Private m_modello As Fs2Modello
    ''' <summary>
    ''' This stays empty until a model opens, and InviaEMail attaches a file only when it is not
    ''' empty.
    ''' </summary>
    Private m_file As String = String.Empty

#Region "Costruzione"
    Public Sub New()
        Text = "MideVan - esempio"
        ClientSize = New Size(1180, 740)

        ' Disposizione: disegno al centro, riga dei comandi sotto, coda e opzioni di disegno a lato.
        m_cad.Dock = DockStyle.Fill
        m_testo.Dock = DockStyle.Bottom
        m_ctrcoda.Dock = DockStyle.Top
        m_ctrfs2.Dock = DockStyle.Fill
        m_ctrfs2.AutoScroll = True
        Dim lato As New Panel With {.Dock = DockStyle.Right, .Width = 330}
        ' The fill control is added before the top one, so the queue panel takes the top edge and
        ' the options fill the rest.
        lato.Controls.Add(m_ctrfs2)
        lato.Controls.Add(m_ctrcoda)
        ' WinForms docks controls in reverse order of addition, so the menu, side panel and
        ' command line claim their edges before the drawing fills what remains.
        Controls.Add(m_cad)
        Controls.Add(m_testo)
        Controls.Add(lato)
        Controls.Add(CreaMenu())

        ' Collegamenti alla coda dei comandi.
        AddHandler m_cad.ISCadMouseClick, AddressOf m_coda.DatiCadMouseClick
        AddHandler m_cad.ISCadMouseMove, AddressOf m_coda.DatiCadMouseMove
        AddHandler m_cad.ISCadDoubleClick, AddressOf m_coda.DatiCadDoubleClick
        ' Enter on the command line reaches the queue as a KeyDown with a made-up Enter key and
        ' the typed text. Typed coordinates and clicks therefore go through the same command
        ' handlers.
        AddHandler m_testo.ISCmdTestoInvio, Sub(s, e) m_coda.DatiKeyDown(s, New KeyEventArgs(Keys.Enter), e.Testo)
        AddHandler m_testo.ISCmdTestoEscape, AddressOf m_coda.DatiCmdTestoEscape
        AddHandler m_testo.ISCmdTestoCambiato, AddressOf m_coda.DatiCmdTestoCambiato
        ' The command line and the queue panel get the same queue instance as the CAD events, so
        ' they all show and drive the same running command.
        m_testo.CmdCoda = m_coda
        m_ctrcoda.CmdCoda = m_coda

        ' Opzioni di disegno per un telaio di qualche metro (lunghezze in m, forze in N); il
        ' controllo a lato le modifica e ogni modifica ridisegna il modello.
        m_fdc.DimensioniNodi = 0.1
        m_fdc.DimensioniAzioniConcentrate = 0.6
        m_fdc.DimensioniAzioniDistribuite = 0.4
        m_fdc.DimensioniDiagrammiSollecitazione = 0.6
        m_fdc.CoefficienteDeformata = 100
        m_fdc.PassoDeformata = 0.25
        m_fdc.PassoDiagrammiSollecitazione = 0.25
        m_fdc.AzioniTrattoSpessore = 0.01
        m_fdc.SollecitazioniTrattoSpessore = 0.01
        m_fdc.ReazioniTrattoSpessore = 0.01
        m_fdc.AzioniTestoAltezza = 0.12
        m_fdc.SollecitazioniTestoAltezza = 0.12
        m_fdc.ReazioniTestoAltezza = 0.12
        m_fdc.OpzioniNodoBase.TrattoSpessore = 0.01
        m_fdc.OpzioniNodoBase.TestoAltezza = 0.12
        ' The same line thickness and text height go to the base options of each of the four
        ' element kinds.
        For Each o As Fs2DisegnoCad.OpzElemento In {m_fdc.OpzioniEleMollaBase, m_fdc.OpzioniEleAstaBase, m_fdc.OpzioniEleTraveBase, m_fdc.OpzioniEleTraveWinklerBase}
            o.TrattoSpessoreBase = 0.01
            o.TestoAltezzaBase = 0.12
        Next
        m_ctrfs2.Fs2Dati = m_fdc
        ' A change of option redraws with False, so the current zoom and pan are kept.
        AddHandler m_ctrfs2.ISDatoCambiato, Sub(s, e) Ridisegna(False)
    End Sub

    Private Function CreaMenu() As MenuStrip
        Dim ms As New MenuStrip()
        ' Every selection command captures this value, and nothing changes it, so each new
        ' selection replaces the previous one.
        Dim sel As Cad.MCSelezione = Cad.MCSelezione.Sostituisci

        Dim file As New ToolStripMenuItem("File")
        file.DropDownItems.Add("Apri modello...", Nothing, Sub(s, e) ApriModelloDaDialogo())
        file.DropDownItems.Add("Invia e-mail...", Nothing, Sub(s, e) InviaEMail())
        file.DropDownItems.Add(New ToolStripSeparator())
        file.DropDownItems.Add("Esci", Nothing, Sub(s, e) Close())

        Dim vista As New ToolStripMenuItem("Vista")
        vista.DropDownItems.Add("Ottimizza", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadOttimizza(m_cad)))
        vista.DropDownItems.Add("Centra", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadCentra(m_cad)))
        vista.DropDownItems.Add("Zoom (%)", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadZoom(m_cad)))
        vista.DropDownItems.Add("Zoom finestra", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadZoomIn(m_cad)))
        vista.DropDownItems.Add("Zoom indietro", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadZoomOut(m_cad)))
        vista.DropDownItems.Add("Trasla", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadPan(m_cad)))

        Dim selezione As New ToolStripMenuItem("Selezione")
        selezione.DropDownItems.Add("Finestra", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadSelezionaFinestra(m_cad, sel)))
        selezione.DropDownItems.Add("Segmento", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadSelezionaSegmento(m_cad, sel)))
        selezione.DropDownItems.Add("Livelli", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadSelezionaLivelli(m_cad, sel)))
        selezione.DropDownItems.Add("Tutti", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadSelezionaTutti(m_cad)))
        selezione.DropDownItems.Add("Nessuno", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadSelezionaNessuno(m_cad)))
        selezione.DropDownItems.Add("Inverti", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadSelezionaInverti(m_cad)))
        selezione.DropDownItems.Add(New ToolStripSeparator())
        selezione.DropDownItems.Add("Sposta", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadSelezioneTrasla(m_cad, True)))
        selezione.DropDownItems.Add("Copia", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadSelezioneCopia(m_cad, True)))
        selezione.DropDownItems.Add("Ruota", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CmdSelezioneRuota(m_cad, True)))
        selezione.DropDownItems.Add("Elimina", Nothing, Sub(s, e) Avvia(New AppComandiStandard.CadSelezioneElimina(m_cad, True)))

        ms.Items.AddRange(New ToolStripItem() {file, vista, selezione})
        MainMenuStrip = ms
        Return ms
    End Function
#End Region

#Region "Comandi"
    ''' <summary>Avvia un comando sulla coda; la coda lo rifiuta se un altro comando non può essere sospeso.</summary>
    Private Sub Avvia(ByVal cmd As AppComando)
        ' When the queue refuses the command, nothing starts and only a message is shown.
        If Not m_coda.Avvia(cmd) Then
            MessageBox.Show(Me, "Il comando '" & cmd.Nome & "' non può essere avviato ora.", Text)
        End If
        ' Focus goes back to the command line, so the new command's prompt can be answered at once
        ' by typing.
        m_testo.Focus()
    End Sub
#End Region

#Region "Modello"
    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        ' Il primo argomento, se c'è, è il file del modello da aprire.
        Dim args As String() = Environment.GetCommandLineArgs()
        ' args(0) is the program itself, so args(1) is the first real argument; any further
        ' arguments are ignored.
        If args.Length > 1 Then ApriModello(args(1))
    End Sub

    Private Sub ApriModelloDaDialogo()
        Using dlg As New OpenFileDialog With {.Filter = "Modello Fs2 (*.xml)|*.xml|Tutti i file|*.*"}
            If dlg.ShowDialog(Me) = DialogResult.OK Then ApriModello(dlg.FileName)
        End Using
    End Sub

    ''' <summary>Legge il modello, lo calcola in FrmMsgEsecuzioneBgt e lo disegna.</summary>
    Private Sub ApriModello(ByVal nf As String)
        ' The model is read into a local object, so a failed read or calculation leaves the model
        ' on screen untouched.
        Dim m As New Fs2Modello()
        Try
            Using r As Xml.XmlReader = Xml.XmlReader.Create(nf)
                ' This moves the reader past the XML declaration and comments to the root element
                ' before the model parses it.
                r.MoveToContent()
                m.ConvertiDaXml(r, NS_MODELLO)
            End Using
        Catch ex As Exception
            MessageBox.Show(Me, "Impossibile leggere " & nf & ": " & ex.Message, Text)
            Exit Sub
        End Try

        ' The start function sets this inside the dialog, and it is read only after ShowDialog
        ' returns.
        Dim calcolato As Boolean = False
        Using frm As New FrmMsgEsecuzioneBgt()
            frm.Text = "Calcolo " & IO.Path.GetFileName(nf)
            frm.MsgMostraErrori = True
            frm.MsgMostraAvvisi = True
            frm.MsgMostraMessaggi = True
            ' The dialog closes by itself only when no error was reported; otherwise it stays open
            ' so the errors can be read.
            frm.MsgOpzioniChiusura = FrmMsgEsecuzioneBgt.OpzioniChiusura.ChiudiSeNessunErrore
            frm.MsgFunzioneAvvio = Sub(ese As IMsgEsecuzione)
                                       ese.MsgAscoltatore.Messaggio(String.Format("Modello: {0} nodi, {1} travi, {2} aste, {3} molle.", m.NumeroNodi, m.NumeroEleTrave, m.NumeroEleAsta, m.NumeroEleMolla), "Controllo", Msg.TipoMessaggio.Informazione)
                                       ' When the check returns a count above zero, the solver is
                                       ' skipped and calcolato stays False.
                                       If m.Controlla(ese.ErrAscoltatoreEsteso) > 0 Then Exit Sub
                                       Dim s As New Fs2Solutore()
                                       s.Calcola(m)
                                       calcolato = True
                                       ese.MsgAscoltatore.Messaggio("Calcolo lineare eseguito.", "Calcolo", Msg.TipoMessaggio.Informazione)
                                   End Sub
            frm.ShowDialog(Me)
        End Using
        ' A model that was not calculated is dropped, and the previous model, file and title stay
        ' as they were.
        If Not calcolato Then Exit Sub

        m_modello = m
        m_file = nf
        Text = "MideVan - esempio - " & IO.Path.GetFileName(nf)
        ' Only a newly opened model gets its view fitted.
        Ridisegna(True)
    End Sub

    ''' <summary>Ridisegna il modello nel controllo con le opzioni di m_fdc.</summary>
    Private Sub Ridisegna(ByVal ottimizza As Boolean)
        If m_modello Is Nothing Then Exit Sub
        ' Drawing is suspended while the content is cleared and redrawn, and resumed at the end,
        ' so the control shows the finished drawing at once.
        m_cad.CadSospendiDisegno = True
        m_cad.CadSvuotaTutto(False)
        m_fdc.Disegna(m_modello, m_cad)
        If ottimizza Then m_cad.CadVistaOttimizza(10)
        m_cad.CadSospendiDisegno = False
    End Sub

    Private Sub InviaEMail()
        Using frm As New FrmInvioEMailBgt()
            frm.EMailSmtpServer = "127.0.0.1"
            ' A model file is attached and named in the subject only after a model has been
            ' opened.
            If m_file.Length > 0 Then
                frm.EMailOggetto = "Modello " & IO.Path.GetFileName(m_file)
                frm.EMailAllegato = m_file
            End If
            frm.ShowDialog(Me)
        End Using
    End Sub
#End Region

End Class
