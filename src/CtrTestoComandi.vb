Option Explicit On
Option Strict On
Imports MideVan.Base

''' <summary>
''' Double-clicking the control in the designer creates a handler for ISCmdTestoInvio, the Enter
''' event.
''' </summary>
<ComponentModel.DefaultEvent("ISCmdTestoInvio")> Public Class CtrTestoComandi

#Region "Eventi"
    Public Event ISCmdTestoInvio(ByVal sender As Object, ByVal e As ISCtrComandiEventArgs)
    Public Event ISCmdTestoEscape(ByVal sender As Object, ByVal e As ISCtrComandiEventArgs)
    Public Event ISCmdTestoCambiato(ByVal sender As Object, ByVal e As ISCtrComandiEventArgs)
#End Region

    ' Campo collegato alla proprietà CmdCoda.
    Private WithEvents m_cc As AppCodaComandi = Nothing
    ' Controlla l'invio degli eventi.
    Private m_EventsOff As Boolean = False
    ' Valore della proprietà CmdAutoFocus.
    Private m_afo As Boolean = True
    ' Valore della proprietà CmdAutoSeleziona.
    Private m_ase As Boolean = True
    ' Valore della proprietà CmdAutoCancella.
    Private m_act As Boolean = True
    ' Valore della proprietà CmdAutoLista.
    Private m_ilt As Boolean = True
    ' Valore della proprietà CmdAltoInBasso.
    Private m_aib As Boolean = True
    ' Valore della proprietà CmdRichiestaPredefinita.
    Private m_ted As String = "Nessun dato richiesto."

    Public Sub New()
        ' Runs only when the control is hosted by the designer, not at run time.
        If ComponentModel.LicenseManager.UsageMode = ComponentModel.LicenseUsageMode.Designtime Then
            FlightControl.LaunchStatusCheck(Me.GetType(), Me, True)
        End If
        InitializeComponent()
    End Sub

    ' Definisce un elemento di ogni singola lista.
    Private Class EleLista
        Private m_s As String
        Private m_d As Date
        Public Sub New(ByVal s As String)
            ' The timestamp is taken when the entry is built, which is the moment it is added to
            ' the list.
            m_s = s : m_d = DateTime.Now
        End Sub
        Public Property Testo() As String
            Get
                Return m_s
            End Get
            Set(ByVal value As String)
                m_s = value
            End Set
        End Property
        Public Property Istante() As Date
            Get
                Return m_d
            End Get
            Set(ByVal value As Date)
                m_d = value
            End Set
        End Property
        Public Overrides Function ToString() As String
            ' Uses the same "time: text" layout that c_list_DrawItem paints.
            Return m_d.ToLongTimeString & ": " & m_s
        End Function
    End Class

    ' Argomenti per gli eventi relativi al controllo.
    Public Class ISCtrComandiEventArgs
        Inherits EventArgs
        Private m_tes As String
        Friend Sub New()
            m_tes = String.Empty
        End Sub
        Friend Sub New(ByVal tes As String)
            m_tes = tes
        End Sub
        Public ReadOnly Property Testo() As String
            Get
                Return m_tes
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Proprietà che definisce la coda dei comandi su cui verranno 
    ''' eseguiti eventualmente alcune gestioni automatiche.
    ''' </summary>
    <ComponentModel.Category("MideVan")> _
    <ComponentModel.Description("Coda di comandi di cui, eventualmente, vengono gestiti " & _
                                "automaticamente alcuni eventi.")> _
    <ComponentModel.DefaultValue(GetType(AppCodaComandi), Nothing)> _
    Public Property CmdCoda() As AppCodaComandi
        Get
            Return m_cc
        End Get
        Set(ByVal value As AppCodaComandi)
            ' The field is WithEvents, so assigning a new queue moves the m_cc_* handlers to it
            ' and detaches them from the old one. Nothing clears the handlers on Nothing.
            m_cc = value
        End Set
    End Property
    ''' <summary>
    ''' Proprietà che definisce se il controllo deve acquisire il focus su richiesta.
    ''' </summary>
    <ComponentModel.DefaultValue(True)> _
    <ComponentModel.Category("MideVan")> _
    <ComponentModel.Description("Acquisisce automaticamente il focus quando richiesto.")> _
    Public Property CmdAutoFocus() As Boolean
        Get
            Return m_afo
        End Get
        Set(ByVal value As Boolean)
            m_afo = value
        End Set
    End Property
    ''' <summary>
    ''' Proprietà che definisce se il controllo deve selezionare il testo ad ogni attivazione.
    ''' </summary>
    <ComponentModel.DefaultValue(True)> _
    <ComponentModel.Category("MideVan")> _
    <ComponentModel.Description("Seleziona automaticamente il testo quando attivato.")> _
    Public Property CmdAutoSeleziona() As Boolean
        Get
            Return m_ase
        End Get
        Set(ByVal value As Boolean)
            m_ase = value
        End Set
    End Property
    ''' <summary>
    ''' Proprietà che definisce se il controllo deve cancellare il testo al tasto [invio].
    ''' </summary>
    <ComponentModel.DefaultValue(True)> _
    <ComponentModel.Category("MideVan")> _
    <ComponentModel.Description("Cancella automaticamente il testo su Invio.")> _
    Public Property CmdAutoCancella() As Boolean
        Get
            Return m_act
        End Get
        Set(ByVal value As Boolean)
            m_act = value
        End Set
    End Property
    ''' <summary>
    ''' Proprietà che definisce se il controllo deve inserire automaticamente 
    ''' il testo inserito al tasto [invio] i nella lista visualizzata sotto.
    ''' </summary>
    <ComponentModel.Category("MideVan")> _
    <ComponentModel.DefaultValue(True)> _
    <ComponentModel.Description("Inserisce il testo nella lista su Invio.")> _
    Public Property CmdAutoLista() As Boolean
        Get
            Return m_ilt
        End Get
        Set(ByVal value As Boolean)
            m_ilt = value
        End Set
    End Property
    ''' <summary>
    ''' Proprietà che definisce se il controllo deve aggiungere gli elementi della lista
    ''' in cima o in fondo alla lista stessa.
    ''' </summary>
    <ComponentModel.DefaultValue(True)> _
    <ComponentModel.Category("MideVan")> _
    <ComponentModel.Description("Ordina gli elementi della lista dall'alto in basso.")> _
    Public Property CmdAltoInBasso() As Boolean
        Get
            Return m_aib
        End Get
        Set(ByVal value As Boolean)
            m_aib = value
        End Set
    End Property
    ''' <summary>
    ''' Proprietà che definisce la stringa di richiesta predefinita
    ''' </summary>
    <ComponentModel.DefaultValue("Nessun dato richiesto.")> _
    <ComponentModel.Category("MideVan")> _
    <ComponentModel.Description("Stringa predefinita di richiesta all'utente.")> _
    Public Property CmdRichiestaPredefinita() As String
        Get
            Return m_ted
        End Get
        Set(ByVal value As String)
            m_ted = value
        End Set
    End Property
    ''' <summary>
    ''' Ritorna il testo impostato.
    ''' </summary>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property CmdTesto() As String
        Get
            Return c_text.Text
        End Get
    End Property

    ''' <summary>
    ''' Routine di richiesta dati.
    ''' </summary>
    ''' <param name="s">Testo di richiesta, se "" richiede quello predefinito.</param>
    Public Sub CmdRichiedi(ByVal s As String)
        ' s must not be Nothing. An empty string shows CmdRichiestaPredefinita instead.
        If s.Length > 0 Then
            c_lab.Text = s
        Else
            c_lab.Text = m_ted
        End If
        Dim xg As Graphics = c_lab.CreateGraphics
        Dim xp As SizeF = xg.MeasureString(c_lab.Text, c_lab.Font)
        ' The label width is the measured text width plus 4, with a floor of 20. For example, 57.6
        ' rounds to 58 and gives 62, while 18 gives 20 with no padding.
        If xp.Width > 20 Then
            c_lab.Width = 4 + Convert.ToInt32(xp.Width)
        Else
            c_lab.Width = 20
        End If
        xg.Dispose()
        If m_afo Then
            ' Any handler that runs during this Focus call sees m_EventsOff set and returns early.
            ' The flag is lowered straight after.
            m_EventsOff = True
            c_text.Focus()
            m_EventsOff = False
        End If
    End Sub
    ''' <summary>
    ''' Aggiunge una stringa alla lista dei testi inviati.
    ''' </summary>
    ''' <param name="s">Stringa di aggiunta.</param>
    Public Sub CmdListaAggiungi(ByVal s As String)
        ' When CmdAltoInBasso is true the newest entry goes on top, otherwise at the bottom.
        ' Either way the selection moves to the new entry.
        If m_aib Then
            c_list.Items.Insert(0, New EleLista(s))
            c_list.SelectedIndex = 0
        Else
            c_list.Items.Add(New EleLista(s))
            c_list.SelectedIndex = c_list.Items.Count - 1
        End If
    End Sub

    ' Comodo richiamo dell'evento connesso.
    Private Sub SegnalaCmdTestoInvio()
        If Not ISCmdTestoInvioEvent Is Nothing Then
            ' One argument object is shared by every handler. It holds the text as it was when the
            ' event was raised.
            Dim xea As New ISCtrComandiEventArgs(CmdTesto)
            Dim xd As ISCmdTestoInvioEventHandler
            ' Handlers run in subscription order on the calling thread. An exception in one skips
            ' the rest and reaches the caller.
            For Each xd In ISCmdTestoInvioEvent.GetInvocationList
                xd.Invoke(Me, xea)
            Next
        End If
    End Sub
    ' Comodo richiamo dell'evento connesso.
    Private Sub SegnalaCmdTestoEscape()
        If Not ISCmdTestoEscapeEvent Is Nothing Then
            Dim xea As New ISCtrComandiEventArgs(CmdTesto)
            Dim xd As ISCmdTestoEscapeEventHandler
            For Each xd In ISCmdTestoEscapeEvent.GetInvocationList
                xd.Invoke(Me, xea)
            Next
        End If
    End Sub
    ' Comodo richiamo dell'evento connesso.
    Private Sub SegnalaCmdTestoCambiato()
        If Not ISCmdTestoCambiatoEvent Is Nothing Then
            Dim xea As New ISCtrComandiEventArgs(CmdTesto)
            Dim xd As ISCmdTestoCambiatoEventHandler
            For Each xd In ISCmdTestoCambiatoEvent.GetInvocationList
                xd.Invoke(Me, xea)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Evento fatto scattare dal caricamento della form che ottene il focus.
    ''' </summary>
    ''' <param name="e">Argomenti dell'evento.</param>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' Shows the default prompt at load, sizes the label and, if CmdAutoFocus is set, focuses
        ' the text box.
        CmdRichiedi(m_ted)
    End Sub
    ''' <summary>
    ''' Imposta il focus al testo quando il controllo lo ottiene.
    ''' </summary>
    ''' <param name="e">Argomentni dell'evento.</param>
    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
        MyBase.OnEnter(e)
        ' Focus given to the control as a whole is passed on to the text box.
        m_EventsOff = True
        c_text.Focus()
        m_EventsOff = False
    End Sub

    ' Cambiamento del testo.
    Private Sub c_text_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                               Handles c_text.TextChanged
        ' Changes made while m_EventsOff is set, such as the automatic clear, are not reported.
        If m_EventsOff Then Exit Sub
        SegnalaCmdTestoCambiato()
    End Sub
    ' Invio o Escape,
    Private Sub c_text_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                                Handles c_text.KeyPress
        If m_EventsOff Then Exit Sub
        ' Invio
        If e.KeyChar = CChar(ControlChars.CrLf) Then
            ' The comparison above matches the carriage return, because CChar keeps only the first
            ' character of CrLf. Marking the key handled stops the multiline text box from
            ' inserting a line break.
            e.Handled = True
            ' Aggiunge alla lista?
            If m_ilt Then CmdListaAggiungi(c_text.Text)
            ' Evento di invio.
            SegnalaCmdTestoInvio()
            ' Cancella?
            If m_act Then
                ' The clear happens after ISCmdTestoInvio, so handlers still see the entered text
                ' through CmdTesto. The flag keeps the reset from raising ISCmdTestoCambiato.
                m_EventsOff = True
                c_text.Text = ""
                m_EventsOff = False
            End If
            ' Escape
        ElseIf e.KeyChar = ChrW(27) Then
            ' Escape never adds to the list. It only raises its event and optionally clears.
            e.Handled = True
            ' Evento di esc.
            SegnalaCmdTestoEscape()
            ' Cancella?
            If m_act Then
                m_EventsOff = True
                c_text.Text = ""
                m_EventsOff = False
            End If
        End If
    End Sub
    ' Il controllo testo acquisisce il focus.
    Private Sub c_text_Enter(ByVal sender As Object, ByVal e As System.EventArgs) _
                             Handles c_text.Enter
        If m_EventsOff Then Exit Sub
        ' Returns early whenever it runs while one of this class's own focus moves holds
        ' m_EventsOff.
        If m_ase Then
            m_EventsOff = True
            c_text.SelectAll()
            m_EventsOff = False
        End If
    End Sub
    ' La lista acquisisce il focus.
    Private Sub c_list_Enter(ByVal sender As Object, ByVal e As System.EventArgs) _
                             Handles c_list.Enter
        If m_EventsOff Then Exit Sub
        ' The list never keeps focus. Input always returns to the text box.
        m_EventsOff = True
        c_text.Focus()
        m_EventsOff = False
    End Sub

    ''' <summary>
    ''' Disegna un elemento della lista.
    ''' </summary>
    ''' <param name="sender">Lista che ha richiesto l'evento.</param>
    ''' <param name="e">Eventuali parametri.</param>
    Private Sub c_list_DrawItem(ByVal sender As Object, _
                                ByVal e As System.Windows.Forms.DrawItemEventArgs) _
                                Handles c_list.DrawItem
        If m_EventsOff Then Exit Sub
        ' DrawItem can arrive with index -1, for example on an empty list.
        If e.Index < 0 OrElse e.Index >= c_list.Items.Count Then Exit Sub
        Dim xb As SolidBrush
        ' Every item is an EleLista, because CmdListaAggiungi is the only place that adds items.
        Dim xe As EleLista = DirectCast(c_list.Items(e.Index), EleLista)
        ' Rettangoli.
        Dim xrts As RectangleF
        Dim xsy As SizeF
        Dim xs1, xs2 As String
        xs1 = xe.Istante.ToLongTimeString & ": "
        xs2 = xe.Testo
        xrts = New RectangleF(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
        ' The background uses the highlight brush when the item is selected, otherwise the item's
        ' own back colour.
        If (e.State And DrawItemState.Selected) <> 0 Then
            e.Graphics.FillRectangle(SystemBrushes.Highlight, xrts)
        Else
            xb = New SolidBrush(e.BackColor)
            e.Graphics.FillRectangle(xb, xrts)
            xb.Dispose()
        End If
        xsy = e.Graphics.MeasureString(xs1, e.Font)
        ' The timestamp is always drawn in red. The text follows in the item's fore colour.
        xb = New SolidBrush(Color.Red)
        e.Graphics.DrawString(xs1, e.Font, xb, xrts)
        xb.Dispose()
        ' The text is drawn only in the width left after the timestamp. For example, with a
        ' 100-wide item and a 60-wide timestamp, it starts 60 in and gets 40. If the timestamp
        ' fills the row, the text is not drawn.
        If xsy.Width < xrts.Width Then
            xrts.X += xsy.Width
            xrts.Width -= xsy.Width
            xb = New SolidBrush(e.ForeColor)
            e.Graphics.DrawString(xs2, e.Font, xb, xrts)
            xb.Dispose()
        End If
    End Sub

    ' Rilevamento degli eventi legati alla coda eventuale.

    Private Sub m_cc_IsCmdAnnullato(ByVal sender As Object, _
                                    ByVal e As AppCodaComandi.AppComandoEventArgs) _
                                    Handles m_cc.IsCmdAnnullato
        ' Queue entries are logged whatever CmdAutoLista says, and they follow CmdAltoInBasso
        ' ordering. The time shown is when the command started.
        CmdListaAggiungi(e.Nome & " [" & e.IstanteAvvio.ToLongTimeString & "] Annullato")
    End Sub
    Private Sub m_cc_IsCmdEseguito(ByVal sender As Object, _
                                   ByVal e As AppCodaComandi.AppComandoEventArgs) _
                                   Handles m_cc.IsCmdEseguito
        CmdListaAggiungi(e.Nome & " [" & e.IstanteAvvio.ToLongTimeString & "] Completo")
    End Sub
    Private Sub m_cc_IsCmdCancellaRichieste(ByVal sender As Object, _
                                            ByVal e As System.EventArgs) _
                                            Handles m_cc.IsCmdCancellaRichieste
        ' An empty string makes CmdRichiedi fall back to CmdRichiestaPredefinita.
        CmdRichiedi(String.Empty)
    End Sub
    Private Sub m_cc_IsCmdRichiesta(ByVal sender As Object, ByVal e As AppCodaComandi.AppRichiestaEventArgs) Handles m_cc.IsCmdRichiesta
        CmdRichiedi(e.Testo)
    End Sub

End Class
