Imports System.ComponentModel


''' <summary>
''' Component holding a stack of AppComando. Only the top command receives input and is closed,
''' cancelled or undone, while the commands below stay suspended. Events report starts, completions,
''' cancellations, steps, messages, questions and prompts.
''' </summary>
Public Class AppCodaComandi
    Inherits Component
    Implements IAppInfoComandi

    Implements IAppCmdMessaggi
    Implements IAppCmdRichieste

#Region "Eventi"

#Region "Definizione di tipi di eventi"

    Public Event IsCmdMessaggio(ByVal sender As Object, ByVal e As Msg.MessaggioEventArgs)

    Public Event IsCmdDomanda(ByVal sender As Object, ByVal e As Msg.DomandaEventArgs)

    Public Event IsCmdAvviato(ByVal sender As Object, ByVal e As AppComandoEventArgs)

    Public Event IsCmdEseguito(ByVal sender As Object, ByVal e As AppComandoEventArgs)

    Public Event IsCmdAnnullato(ByVal sender As Object, ByVal e As AppComandoEventArgs)

    Public Event IsCmdPassoEseguito(ByVal sender As Object, ByVal e As AppComandoEventArgs)

    Public Event IsCmdPassoAnnullato(ByVal sender As Object, ByVal e As AppComandoEventArgs)

    Public Event IsCmdRichiesta(ByVal sender As Object, ByVal e As AppRichiestaEventArgs)

    Public Event IsCmdCancellaRichieste(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region "Classi per argomenti di eventi"

    ''' <summary>
    ''' Classe per gli argomenti dell'evento IsCmdAvviato e IsCmdEseguito.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class AppComandoEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' The values are copied when the arguments are built. A handler therefore sees the
        ''' command's state at the moment of the event, even if the command changes later.
        ''' </summary>
        Private m_nc As String
        Private m_da As Date
        Private m_ul As Boolean
        Private m_ne As Integer

        Friend Sub New(ByVal cmd As AppComando)
            m_nc = cmd.Nome
            m_da = cmd.IstanteAvvio
            m_ul = cmd.Ultimato
            m_ne = cmd.NumeroEsecuzioni
        End Sub

        Public ReadOnly Property Nome() As String
            ' --------------------------------
            ' Restituisce il nome del comando
            ' --------------------------------
            Get
                Return m_nc
            End Get
        End Property

        Public ReadOnly Property IstanteAvvio() As Date
            ' ---------------------------------------------------
            ' Restituisce l'istante in cui il comando è avviato
            ' ---------------------------------------------------
            Get
                Return m_da
            End Get
        End Property

        Public ReadOnly Property Ultimato() As Boolean
            ' --------------------------------
            ' Indica se il comando è ultimato
            ' --------------------------------
            Get
                Return m_ul
            End Get
        End Property

        Public ReadOnly Property NumeroEsecuzioni() As Integer
            ' -------------------------
            ' Numero di esecuzioni fatte
            ' -------------------------
            Get
                Return m_ne
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Classe per gli argomenti dell'evento CmdRichiesta.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class AppRichiestaEventArgs
        Inherits System.EventArgs

        Private m_tit As String
        Private m_tes As String

        Public Sub New(ByVal tit As String, ByVal tes As String)
            ' -----------------------------------------------------
            ' Procedura di avvio dei parametri delle richiesta
            ' -----------------------------------------------------
            MyBase.New()
            m_tit = tit
            m_tes = tes
        End Sub

        Public ReadOnly Property Titolo() As String
            ' ---------------------------------
            ' Restituisce il titolo richiesto
            ' ---------------------------------
            Get
                Return m_tit
            End Get
        End Property

        Public ReadOnly Property Testo() As String
            ' ---------------------------------
            ' Restituisce il testo richiesto
            ' ---------------------------------
            Get
                Return m_tes
            End Get
        End Property

    End Class

#End Region
#End Region

#Region "Dati"

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The three stacks move together: every entry of m_cc has a prompt title in m_ti and a prompt
    ''' text in m_te at the same depth. Avvia pushes all three, and UltimoEseguito and
    ''' UltimoAnnullato pop all three.
    ''' </summary>
    Private m_cc As New Stack(Of AppComando)
    Private m_ti As New Stack(Of String)
    Private m_te As New Stack(Of String)
    ''' <summary>
    ''' Integer.MaxValue leaves the queue effectively unbounded and matches the DefaultValue
    ''' attribute, so the designer does not serialize the default.
    ''' </summary>
    Private m_nm As Integer = Integer.MaxValue

#End Region

#Region "Costruzione e distruzione"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        ' Adding itself to the container lets the container dispose this component with the rest.
        ' A null container throws here.
        Container.Add(Me)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

#End Region

#Region "Proprietà"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Numero() As Integer
        ' -----------------------------------------------
        ' Restituisce il numero di comandi sullo stack
        ' -----------------------------------------------
        Get
            Return m_cc.Count
        End Get
    End Property

    <Description("Numero di comandi che possono essere accodati."), Category("MideVan")> _
    <DefaultValue(Integer.MaxValue)> _
    Public Property NumeroMax() As Integer
        Get
            Return m_nm
        End Get
        Set(ByVal value As Integer)
            ' No range check is made: a value of zero or less makes Piena always True, so every
            ' Avvia fails.
            m_nm = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Piena() As Boolean
        ' ======================================================================
        ' Routine di gestione della funzione di proprietà <Piena>.
        '
        ' restituisce True se c'è nella coda un numero di comandi pari a NumeroMax
        '
        '   Ver.   Data        Descrizione
        ' ----------------------------------------------------------------------
        '   1.00   12/11/2009  Prima stesura.
        '
        ' ======================================================================
        Get
            ' Uses >= so lowering NumeroMax below the current count keeps the queue full until
            ' enough commands leave.
            If m_cc.Count >= m_nm Then
                Return True
            End If

            Return False
        End Get
    End Property
#End Region

#Region "Implementazione di IAppInfoComandi"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Passo() As Integer Implements IAppInfoComandi.Passo
        ' ==================================================================
        ' Routine di gestione della funzione di proprietà <Passo>.
        '
        ' Restituisce il numero dell'ultimo passo eseguito
        ' da parte del comando in cima allo stack.
        ' Restituisce -1 se lo stack è vuoto.
        '
        '   Ver.   Data        Descrizione
        ' ----------------------------------------------------------------------
        '   1.00   12/11/2009  Prima stesura.
        '
        ' ======================================================================
        Get
            ' Returns -1 when no command is active.
            If m_cc.Count <= 0 Then
                Return -1
            End If

            ' --- restituisce il passo dell'ultimo comando ---
            Return m_cc.Peek().Passo
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Nome() As String Implements IAppInfoComandi.Nome
        ' ==================================================================
        ' Routine di gestione della funzione di proprietà <Nome>.
        '
        ' Restituisce il nome del comando in esecuzione da meno tempo
        '
        '   Ver.   Data        Descrizione
        ' ----------------------------------------------------------------------
        '   1.00   16/01/2010  Prima stesura.
        '
        ' ======================================================================
        Get
            If m_cc.Count <= 0 Then
                Return String.Empty
            End If

            ' --- restituisce il nome dell'ultimo comando in esecuzione ---
            Return m_cc.Peek().Nome
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property NumeroEsecuzioni() As Integer Implements IAppInfoComandi.NumeroEsecuzioni
        ' ==================================================================
        ' Routine di gestione della funzione di proprietà <NumeroEsecuzioni>
        '
        ' Restituisce il numero di esecuzioni fatte da parte del comando
        ' in cima allo stack.
        '
        '   Ver.   Data        Descrizione
        ' ----------------------------------------------------------------------
        '   1.00   12/11/2009  Prima stesura.
        '
        ' ======================================================================
        Get
            If m_cc.Count <= 0 Then
                Return 0
            End If

            ' --- restituisce il numero di esecuzioni dell'ultimo comando ---
            Return m_cc.Peek().NumeroEsecuzioni
        End Get
    End Property

    ''' <summary>
    ''' Empty string when there is no prompt. After Avvia it stays empty until the top command calls
    ''' RichiediDato.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property RichiestaTitolo() As String Implements IAppInfoComandi.RichiestaTitolo
        ' ------------------------------------
        ' Restituisce la richiesta in cima...
        ' ------------------------------------
        Get
            If m_ti.Count <= 0 Then Return String.Empty
            Return m_ti.Peek
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property RichiestaTesto() As String Implements IAppInfoComandi.RichiestaTesto
        ' ------------------------------------
        ' Restituisce la richiesta in cima...
        ' ------------------------------------
        Get
            If m_te.Count <= 0 Then Return String.Empty
            Return m_te.Peek
        End Get
    End Property

#End Region

#Region "Routine..."

#Region "Interfaccia Standard..."

    ''' <summary>
    ''' Returns False with nothing pushed and no event raised when the queue is full or suspension
    ''' is refused.
    ''' </summary>
    Public Function Avvia(ByVal cmd As AppComando) As Boolean Implements IAppInfoComandi.Avvia
        ' ===================================================================
        ' Avvia il comando restituendo un valore booleano che indica se il
        ' comando stesso è stato accodato e avviato.
        '
        ' Viene verificato se il comando può essere messo in attesa quello in
        ' cima (e viceversa) nel caso il comando in cima non fosse ultimato.
        '
        ' (Riservato)
        ' ===================================================================
        If Piena Then
            Return False
        End If

        ' --- Verifica se posso sospendere il comando in cima allo stack ---
        If m_cc.Count > 0 Then
            ' Both sides must agree: the running command must accept being suspended and the new
            ' one must accept suspending it. Either refusal leaves the stack unchanged. With an
            ' empty stack no check is made.
            If Not m_cc.Peek.PuoEssereSospeso(Me) Then Return False
            If Not cmd.PuoSospendere(Me) Then Return False
        End If

        ' --- inserisce il nuovo comando in cima ---
        m_cc.Push(cmd)
        ' Empty placeholders keep the prompt stacks aligned with m_cc until the command asks for
        ' data.
        m_te.Push(String.Empty)
        m_ti.Push(String.Empty)

        ' --- lancia l'avvio del comnado stesso ---
        Dim res As Boolean
        ' The command is pushed before it starts. Prompts it sends through RichiediDato during its
        ' own Avvia then replace its empty placeholder, not the prompt of the suspended command.
        res = cmd.Avvia(Me)

        ' --- Avvisa dell'avvenuto avvio ---
        SegnalaCmdAvviato(cmd)

        ' --- se è già ultimato, lo conclude ---
        If res Then
            ' A True from the command's Avvia means it finished at once, so it is closed or
            ' repeated straight away. IsCmdAvviato has already been raised, so listeners always
            ' see the start before the completion.
            UltimoEseguito()
        End If

        ' True means the command was queued, not that it finished. A False from the command's own
        ' Avvia only means it is waiting for input.
        Return True
    End Function

    Public Function Chiudi() As Boolean Implements IAppInfoComandi.Chiudi
        ' ===================================================================
        ' Esegue l'ultimazione del comando e, se effettuata
        ' viene rimosso dallo stack.
        '
        ' Restituisce True se il comando è ultimato a seguito dell'invocazione
        ' della routine di chiusura.
        '
        ' (Riservato)
        ' ===================================================================
        If m_cc.Count <= 0 Then
            Return False
        End If

        ' --- prova a chiudere il comando ---
        Dim res As Boolean
        ' The command decides whether it can close. The value returned is the command's own, even
        ' when UltimoEseguito then keeps it on the stack for a repetition.
        res = m_cc.Peek.Chiudi(Me)

        ' --- Se chiuso lo conclude ---
        If res Then
            UltimoEseguito()
        End If

        Return res
    End Function

    Public Sub ChiudiOAnnulla(ByVal forzato As Boolean) Implements IAppInfoComandi.ChiudiOAnnulla
        ' ===================================================================
        ' Tenta di chiudere il comando. 
        ' Se non riesce lo annulla, anche in forma forzata.
        '
        ' ===================================================================
        If m_cc.Count <= 0 Then
            Exit Sub
        End If

        ' --- Se non chiude lo annulla ---
        If Not Chiudi() Then
            Annulla(forzato)
        End If

    End Sub

    Public Function AnnullaUltimoPasso() As Boolean Implements IAppInfoComandi.AnnullaUltimoPasso
        ' ===================================================================
        ' Restituisce True se l'ultimo passo viene effettivamente annullato.
        '
        ' 31/07/2011  Segnala che viene annullato un passo
        ' ===================================================================
        If m_cc.Count <= 0 Then
            Return False
        End If

        ' --- Tenta l'annullamento dell'ultimo passo eseguito ---
        AnnullaUltimoPasso = m_cc.Peek.AnnullaUltimoPasso(Me)

        ' --- Se annullato segnala ---
        If AnnullaUltimoPasso Then
            ' Raised after the undo with the command that remains on top; undoing a step never
            ' removes the command from the stack.
            SegnalaCmdPassoAnnullato(m_cc.Peek)
        End If

    End Function

    Public Sub Annulla(ByVal forzato As Boolean) Implements IAppInfoComandi.Annulla
        ' ------------------------------------------------------------------
        ' Annulla il comando forzatamente oppure lo rimuove se è possibile
        ' ------------------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If

        ' --- Annulla il comando che si trova in cima allo stack ---
        If forzato Then
            ' A forced cancel ignores what the command does in Annulla and always removes it from
            ' the stack.
            m_cc.Peek.Annulla(Me)
            UltimoAnnullato()
        Else
            ' A non-forced cancel removes the command only when AnnullaOpzionale accepts.
            If m_cc.Peek.AnnullaOpzionale(Me) Then
                UltimoAnnullato()
            End If

        End If

    End Sub

    Public Sub AnnullaTutto(ByVal forzato As Boolean) Implements IAppInfoComandi.AnnullaTutto
        ' ------------------------------------------------------------------
        ' Annulla tutti i comandi presenti sullo stack forzatamente oppure
        ' rimuovendoli da esso se possibile.
        ' ------------------------------------------------------------------
        If forzato Then
            ' --- Annulla tutti i comandi senza nemmeno chiederlo ---
            Do While m_cc.Count > 0
                ' Each removal raises IsCmdAnnullato and then IsCmdRichiesta with the prompt of
                ' the command below, so listeners see one pair of events per command.
                m_cc.Peek.Annulla(Me)
                UltimoAnnullato()
            Loop
        Else
            Do While m_cc.Count > 0
                ' Stops at the first command that refuses, leaving it and every command below it
                ' on the stack.
                If Not m_cc.Peek.AnnullaOpzionale(Me) Then Exit Do
                UltimoAnnullato()
            Loop
        End If

    End Sub

    Public Function CmdInEsecuzione(ByVal nome As String) As Boolean Implements IAppInfoComandi.CmdInEsecuzione
        ' ===================================================================
        ' Routine di gestione della funzione di metodo <CmdInEsecuzione>.
        '
        ' Questa funzione restituisce True se il comando identificato da
        ' <Nome> è in esecuzione (attualmente il comando non è annullato
        ' nè ultimato e si trova in cima allo stack).
        '
        ' (Riservato)
        '
        '   Ver.   Data        Descrizione
        ' ----------------------------------------------------------------------
        '   1.00   06/09/2008  Prima stesura.
        '          12/12/2008  Gestione nulla della variabile comando locale.
        '
        ' ===================================================================
        If m_cc.Count <= 0 Then
            Return False
        End If

        ' --- se il comando è in esecuzione rispetto al nome ---
        If m_cc.Peek.Nome = nome Then Return True
        Return False
    End Function

    Public Function CmdInCoda(ByVal nome As String) As Boolean Implements IAppInfoComandi.CmdInCoda
        ' ===================================================================
        ' Routine di gestione della funzione di metodo <CmdInCoda>.
        '
        ' Questa funzione restituisce True se il comando identificato da
        ' <Nome> non è in cima alla coda dei comandi.
        '
        '
        '   Ver.   Data        Descrizione
        ' ----------------------------------------------------------------------
        '   1.00   06/09/2008  Prima stesura.
        '
        ' ===================================================================
        If m_cc.Count <= 1 Then
            ' With one command or none there is nothing below the top, so the answer is False.
            Return False
        End If

        ' --- Estrae il top ---
        Dim rif As AppComando = m_cc.Peek

        For Each cmd As AppComando In m_cc
            ' Compares by reference, so every entry that is the very instance on top is skipped. A
            ' different instance with the same name below the top still counts.
            If cmd IsNot rif Then
                If cmd.Nome = nome Then Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Every input handler follows the same rule. True from the top command ends or repeats it
    ''' through UltimoEseguito. Otherwise IsCmdPassoEseguito is raised, even when the input changed
    ''' nothing.
    ''' </summary>
    Public Sub DatiMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IAppInfoComandi.DatiMouseUp
        ' --------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento MouseUp
        ' --------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If

        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.MouseUp(sender, e, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If

    End Sub

    Public Sub DatiMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IAppInfoComandi.DatiMouseDown
        ' --------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento MouseDown
        ' --------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If

        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.MouseDown(sender, e, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If

    End Sub

    Public Sub DatiMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IAppInfoComandi.DatiMouseClick
        ' --------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento MouseClick
        ' --------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If

        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.MouseClick(sender, e, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If
    End Sub

    ''' <summary>
    ''' This runs on every mouse movement, so IsCmdPassoEseguito listeners are called at that rate
    ''' while a command is active.
    ''' </summary>
    Public Sub DatiMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IAppInfoComandi.DatiMouseMove
        ' --------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento MouseMove
        ' --------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If

        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.MouseMove(sender, e, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If
    End Sub

    Public Sub DatiDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements IAppInfoComandi.DatiDoubleClick
        ' -------------------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento DoubleClick (Mouse)
        ' -------------------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If

        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.DoubleClick(sender, e, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If

    End Sub

    Public Sub DatiCadMouseClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) Implements IAppInfoComandi.DatiCadMouseClick
        ' --------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento Click
        ' --------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If

        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.CadMouseClick(sender, e, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If
    End Sub

    Public Sub DatiCadMouseMove(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) Implements IAppInfoComandi.DatiCadMouseMove
        ' --------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento MouseMove
        ' --------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If

        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.CadMouseMove(sender, e, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If
    End Sub

    Public Sub DatiCadDoubleClick(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs) Implements IAppInfoComandi.DatiCadDoubleClick
        ' -------------------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento DoubleClick (Cad)
        ' -------------------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If

        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.CadDoubleClick(sender, e, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If
    End Sub

    Public Sub DatiKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Implements IAppInfoComandi.DatiKeyDown
        ' --------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento KeyDown
        ' --------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If


        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.KeyDown(sender, e, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If
    End Sub

    Public Sub DatiKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByVal txt As String) Implements IAppInfoComandi.DatiKeyDown
        ' --------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento KeyDown
        ' --------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If


        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.KeyDown(sender, e, txt, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If
    End Sub

    Public Sub DatiTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements IAppInfoComandi.DatiTextChanged
        ' -------------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento TextChanged
        ' -------------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If


        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.TextChanged(sender, e, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If
    End Sub

    Public Sub DatiTextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs, ByVal txt As String) Implements IAppInfoComandi.DatiTextChanged
        ' -------------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento TextChanged
        ' -------------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If


        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.TextChanged(sender, e, txt, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If
    End Sub

    Public Sub DatiCmdTestoCambiato(ByVal sender As System.Object, ByVal e As CtrTestoComandi.ISCtrComandiEventArgs) Implements IAppInfoComandi.DatiCmdTestoCambiato
        ' -------------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento CmdTestoCambiato
        ' -------------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If

        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.CmdTestoCambiato(sender, e, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If
    End Sub

    Public Sub DatiCmdTestoInvio(ByVal sender As System.Object, ByVal e As CtrTestoComandi.ISCtrComandiEventArgs) Implements IAppInfoComandi.DatiCmdTestoInvio
        ' -------------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento CmdTestoInvio
        ' -------------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If

        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        If m_cc.Peek.CmdTestoInvio(sender, e, Me) Then
            UltimoEseguito()
        Else
            ' --- Segnala comunque l'avanzamento di un passo ---
            SegnalaCmdPassoEseguito(m_cc.Peek)
        End If
    End Sub

    Public Sub DatiCmdTestoEscape(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements IAppInfoComandi.DatiCmdTestoEscape
        ' -------------------------------------------------------------
        ' Routine chiamante per la gestione dell'evento CmdTestoEscape
        ' -------------------------------------------------------------
        If m_cc.Count <= 0 Then
            Exit Sub
        End If

        ' --- Nel caso viene premuto il tasto ESC annulla l'ultimo passo eseguito ---
        If Not AnnullaUltimoPasso() Then
            Annulla(False)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Callers check that m_cc is not empty first; on an empty stack Peek would throw
    ''' InvalidOperationException.
    ''' </summary>
    Private Sub UltimoEseguito()
        ' ===================================================================
        ' Routine di gestione della funzione <UltimoEseguito>.
        '
        ' Questa funzione effettua l'ultimazione dell'ultimo comando messo
        ' nella coda. Se eseguito correttamente il comando stesso viene
        ' tolto da essa.
        '
        ' (Riservato)
        '
        '   Ver.   Data        Descrizione
        ' ----------------------------------------------------------------------
        '   1.00   11/11/2009  Prima stesura.
        '
        ' ===================================================================
        Dim npa As Integer

        ' --- serve esclusivamente per chiudere e iterare il comando in cima ---
        npa = m_cc.Peek.RipetiDaPasso(Me)
        ' A negative result from RipetiDaPasso means the command is finished and leaves the stack.
        ' Zero or more means it restarts from that step and stays on top, so IsCmdEseguito is
        ' raised once per repetition with the same command still active.
        If npa < 0 Then
            ' The prompt stacks are popped together with m_cc so the three stacks keep the same
            ' depth. The prompt left on top then belongs to the newly exposed command.
            m_te.Pop()
            m_ti.Pop()
            ' m_cc.Pop is evaluated before the event is raised, so handlers of IsCmdEseguito
            ' already see the next command as the top, and Nome, Passo and the prompt properties
            ' describe that command.
            SegnalaCmdEseguito(m_cc.Pop)

            ' --- è rimasto un comando dovrò richiedere la successiva fase ---
            If m_cc.Count > 0 Then
                ' The suspended command that is now on top gets its last prompt shown again. When
                ' the stack is empty, an empty title and text tell listeners to clear the prompt.
                SegnalaCmdRichiesta(m_ti.Peek, m_te.Peek)
            Else
                SegnalaCmdRichiesta(String.Empty, String.Empty)
            End If
        Else
            ' --- indicazione della ripetizione del comando...
            SegnalaCmdEseguito(m_cc.Peek)
        End If

    End Sub

    ''' <summary>
    ''' Same precondition as UltimoEseguito: with an empty stack the first Pop would throw
    ''' InvalidOperationException.
    ''' </summary>
    Private Sub UltimoAnnullato()
        ' ===================================================================
        ' Routine di gestione della funzione <UltimoAnnullato>.
        '
        ' Questa funzione effettua l'annullamento dell'ultimo comando messo
        ' nella coda. Devono essere richestati eventuali dati supplementari.
        '
        ' (Riservato)
        '
        '   Ver.   Data        Descrizione
        ' ----------------------------------------------------------------------
        '   1.00   11/11/2009  Prima stesura.
        '
        ' ===================================================================
        ' --- Toglie l'ultima richiesta dallo stack testi e titoli ---
        m_te.Pop()
        m_ti.Pop()

        ' --- è rimasto un comando dovrò richiedere la successiva fase ---
        SegnalaCmdAnnullato(m_cc.Pop)

        If m_cc.Count > 0 Then
            ' The exposed command's prompt is raised again, or an empty one when nothing is left,
            ' as in UltimoEseguito.
            SegnalaCmdRichiesta(m_ti.Peek, m_te.Peek)
        Else
            SegnalaCmdRichiesta(String.Empty, String.Empty)
        End If

    End Sub

#Region "Segnalazione eventi"

#Region "Inoltrata all'esterno..."

    ''' <summary>
    ''' Segnalazione dell'invio di un messaggio di informazione.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SegnalaCmdMessaggio(ByVal testo As String, ByVal titolo As String, ByVal tipo As Msg.TipoMessaggio)
        Dim d As Msg.MessaggioEventArgs

        If IsCmdMessaggioEvent Is Nothing Then Exit Sub

        ' --- Predispone gli argomenti della segnalazione dell'evento ---
        d = New Msg.MessaggioEventArgs(testo, titolo, tipo)

        Dim h As IsCmdMessaggioEventHandler
        ' Handlers run one after another in subscription order. An exception from one stops the
        ' rest and reaches the caller of the method that raised the event.
        For Each h In IsCmdMessaggioEvent.GetInvocationList
            ' --- Esegue ogni delegate agganciato all'evento ---
            h.Invoke(Me, d)
        Next
    End Sub

    ''' <summary>
    ''' Segnalazione dell'invio di una domanda.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function SegnalaCmdDomanda(ByVal testo As String, ByVal titolo As String, ByVal tipo As Msg.TipoDomanda) As Msg.TipoRisposta
        Dim d As Msg.DomandaEventArgs

        ' With no handlers the default value of Msg.TipoRisposta is returned.
        If IsCmdDomandaEvent Is Nothing Then Exit Function

        ' --- Predispone gli argomenti della segnalazione dell'evento ---
        d = New Msg.DomandaEventArgs(testo, titolo, tipo)

        Dim h As IsCmdDomandaEventHandler
        ' Every handler gets the same arguments object, and Risposta is read only after all of
        ' them have run.
        For Each h In IsCmdDomandaEvent.GetInvocationList
            ' --- Esegue ogni delegate agganciato all'evento ---
            h.Invoke(Me, d)
        Next

        ' --- Restituisce all'esterno la risposta ---
        Return d.Risposta
    End Function

    ''' <summary>
    ''' Segnalazione dell'avvenuto avvio di un comando.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SegnalaCmdAvviato(ByVal c As AppComando)
        Dim d As AppComandoEventArgs

        If IsCmdAvviatoEvent Is Nothing Then Exit Sub

        ' --- Predispone gli argomenti della segnalazione dell'evento ---
        d = New AppComandoEventArgs(c)

        Dim h As IsCmdAvviatoEventHandler
        For Each h In IsCmdAvviatoEvent.GetInvocationList
            ' --- Esegue ogni delegate agganciato all'evento ---
            h.Invoke(Me, d)
        Next
    End Sub

    ''' <summary>
    ''' Segnalazione dell'avvenuta esecuzione di un comando.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SegnalaCmdEseguito(ByVal c As AppComando)
        Dim d As AppComandoEventArgs

        If IsCmdEseguitoEvent Is Nothing Then Exit Sub

        ' --- Predispone gli argomenti della segnalazione dell'evento ---
        d = New AppComandoEventArgs(c)

        Dim h As IsCmdEseguitoEventHandler
        For Each h In IsCmdEseguitoEvent.GetInvocationList
            ' --- Esegue ogni delegate agganciato all'evento ---
            h.Invoke(Me, d)
        Next
    End Sub

    ''' <summary>
    ''' Segnalazione dell'avvenuto annullamento di un comando.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SegnalaCmdAnnullato(ByVal c As AppComando)
        Dim d As AppComandoEventArgs

        If IsCmdAnnullatoEvent Is Nothing Then Exit Sub

        ' --- Predispone gli argomenti della segnalazione dell'evento ---
        d = New AppComandoEventArgs(c)

        Dim h As IsCmdAnnullatoEventHandler
        For Each h In IsCmdAnnullatoEvent.GetInvocationList
            ' --- Esegue ogni delegate agganciato all'evento ---
            h.Invoke(Me, d)
        Next
    End Sub

    ''' <summary>
    ''' Segnalazione dell'avvenuto passaggio ad uno step successivo
    ''' del comando.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SegnalaCmdPassoEseguito(ByVal c As AppComando)
        Dim d As AppComandoEventArgs

        If IsCmdPassoEseguitoEvent Is Nothing Then Exit Sub

        ' --- Predispone gli argomenti della segnalazione dell'evento ---
        d = New AppComandoEventArgs(c)

        Dim h As IsCmdPassoEseguitoEventHandler
        For Each h In IsCmdPassoEseguitoEvent.GetInvocationList
            ' --- Esegue ogni delegate agganciato all'evento ---
            h.Invoke(Me, d)
        Next
    End Sub

    ''' <summary>
    ''' Segnalazione dell'avvenuto annullamento di un step
    ''' del comando.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SegnalaCmdPassoAnnullato(ByVal c As AppComando)
        Dim d As AppComandoEventArgs

        If IsCmdPassoAnnullatoEvent Is Nothing Then Exit Sub

        ' --- Predispone gli argomenti della segnalazione dell'evento ---
        d = New AppComandoEventArgs(c)

        Dim h As IsCmdPassoAnnullatoEventHandler
        For Each h In IsCmdPassoAnnullatoEvent.GetInvocationList
            ' --- Esegue ogni delegate agganciato all'evento ---
            h.Invoke(Me, d)
        Next
    End Sub

    ''' <summary>
    ''' Segnalazione della richiesta di dati supplementari.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SegnalaCmdRichiesta(ByVal titolo As String, ByVal testo As String)
        Dim d As AppRichiestaEventArgs

        If IsCmdRichiestaEvent Is Nothing Then Exit Sub

        ' --- Predispone gli argomenti della segnalazione dell'evento ---
        d = New AppRichiestaEventArgs(titolo, testo)

        Dim h As IsCmdRichiestaEventHandler
        For Each h In IsCmdRichiestaEvent.GetInvocationList
            ' --- Esegue ogni delegate agganciato all'evento ---
            h.Invoke(Me, d)
        Next
    End Sub

    Private Sub SegnalaCmdCancellaRichieste()
        Dim h As IsCmdCancellaRichiesteEventHandler

        If IsCmdCancellaRichiesteEvent Is Nothing Then Exit Sub

        For Each h In IsCmdCancellaRichiesteEvent.GetInvocationList
            ' --- Esegue ogni delegate agganciato all'evento ---
            h.Invoke(Me, EventArgs.Empty)
        Next
    End Sub

#End Region

#End Region

#End Region

#Region "Implementazione delle interfaccie"

    ' -------------------------------
    ' Invio Messaggi e richieste
    ' -------------------------------
    Private Sub InviaMessaggio(ByVal testo As String, ByVal titolo As String, ByVal tipo As Msg.TipoMessaggio) Implements IAppCmdMessaggi.InviaMessaggio
        ' ------------------------------------------
        ' Invia un messaggio di informazione.
        ' ------------------------------------------
        SegnalaCmdMessaggio(testo, titolo, tipo)
    End Sub

    ''' <summary>
    ''' Private, so it is reachable only through the IAppCmdMessaggi interface.
    ''' </summary>
    Private Function InviaDomanda(ByVal testo As String, ByVal titolo As String, ByVal tipo As Msg.TipoDomanda) As Msg.TipoRisposta Implements IAppCmdMessaggi.InviaDomanda
        ' ------------------------------------------
        ' Restituisce una risposta ad una domanda.
        ' ------------------------------------------
        Return SegnalaCmdDomanda(testo, titolo, tipo)
    End Function

    Private Sub RichiediDato(ByVal titolo As String, ByVal testo As String) Implements IAppCmdRichieste.RichiediDato
        ' ------------------------------------------
        ' Segnala che vengono richesti dati.
        ' ------------------------------------------

        If m_ti.Count > 0 Then
            m_ti.Pop()
        End If

        ' The top prompt is replaced rather than stacked, so each command keeps one current prompt
        ' and the stacks stay as deep as m_cc. With empty stacks the pop is skipped and the new
        ' prompt is simply pushed.
        m_ti.Push(titolo)

        If m_te.Count > 0 Then
            m_te.Pop()
        End If

        m_te.Push(testo)

        SegnalaCmdRichiesta(titolo, testo)

    End Sub

    ''' <summary>
    ''' Only the event is raised; m_ti and m_te keep their values, so RichiestaTitolo and
    ''' RichiestaTesto still return the last prompt.
    ''' </summary>
    Private Sub CancellaRichieste() Implements IAppCmdRichieste.CancellaRichieste
        ' ------------------------------------------------------------------
        ' Segnala la necessità di cancellare ogni richiesta in corso
        ' ------------------------------------------------------------------
        SegnalaCmdCancellaRichieste()
    End Sub

#End Region

End Class
