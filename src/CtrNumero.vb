''' <summary>
''' Casella per un numero: il testo si scrive e si legge nella cultura corrente, accanto compare il
''' nome dell'unità di NumGrandezza. Ogni nuovo valore passa prima per ISNumTextChanging (che lo può
''' rifiutare) e, se accettato, è segnalato da ISNumTextChanged. Il testo scritto dall'utente è
''' confermato con Invio o all'uscita dalla casella; un testo non numerico o rifiutato torna al
''' valore precedente.
''' </summary>
<System.ComponentModel.DefaultEvent("ISNumTextChanged")>
Public Class CtrNumero
    Inherits UserControl

#Region " tipi "
    '
    ''' <summary>
    ''' Argomenti di ISNumTextChanging: il valore proposto e il consenso alla modifica.
    ''' </summary>
    Public Class ISNumTextChangingEventArgs
        Inherits EventArgs

        Private m_val As Double
        Private m_cons As Boolean

        Public Sub New(ByVal valoreNuovo As Double)
            m_val = valoreNuovo
            m_cons = True
        End Sub

        ''' <summary>
        ''' Valore proposto.
        ''' </summary>
        Public ReadOnly Property ValoreNuovo() As Double
            Get
                Return m_val
            End Get
        End Property

        ''' <summary>
        ''' Vero (predefinito) se il valore può essere accettato; False lo rifiuta.
        ''' </summary>
        Public Property ConsentiModifica() As Boolean
            Get
                Return m_cons
            End Get
            Set(ByVal value As Boolean)
                m_cons = value
            End Set
        End Property

    End Class
    '
#End Region

#Region " eventi "
    '
    ''' <summary>
    ''' Sollevato prima di accettare un nuovo valore; ConsentiModifica = False lo rifiuta.
    ''' </summary>
    Public Event ISNumTextChanging(ByVal sender As Object, ByVal e As ISNumTextChangingEventArgs)
    ''' <summary>
    ''' Sollevato dopo che un nuovo valore è stato accettato.
    ''' </summary>
    Public Event ISNumTextChanged(ByVal sender As Object, ByVal e As EventArgs)
    '
#End Region

#Region " campi privati "
    '
    Private WithEvents m_txt As TextBox
    Private m_lbl As Label
    Private m_val As Double
    Private m_gra As UMisGrandezza
    '
#End Region

#Region " costruttore "
    '
    Public Sub New()
        MyBase.New()
        '
        m_val = 0.0
        m_gra = Nothing
        '
        m_lbl = New Label()
        m_lbl.AutoSize = True
        m_lbl.Dock = DockStyle.Right
        m_lbl.TextAlign = ContentAlignment.MiddleLeft
        m_lbl.Visible = False
        '
        m_txt = New TextBox()
        m_txt.Dock = DockStyle.Fill
        m_txt.TextAlign = HorizontalAlignment.Right
        '
        Me.Controls.Add(m_txt)
        Me.Controls.Add(m_lbl)
        Me.Size = New Size(72, 20)
        MostraValore()
        '
    End Sub
    '
#End Region

#Region " proprietà "
    '
    ''' <summary>
    ''' Valore mostrato; un valore assegnato passa per ISNumTextChanging come quelli scritti.
    ''' </summary>
    Public Property NumValore() As Double
        Get
            Return m_val
        End Get
        Set(ByVal value As Double)
            Accetta(value)
            MostraValore()
        End Set
    End Property
    '
    ''' <summary>
    ''' Grandezza del numero: il nome della sua unità è scritto a destra della casella.
    ''' </summary>
    Public Property NumGrandezza() As UMisGrandezza
        Get
            Return m_gra
        End Get
        Set(ByVal value As UMisGrandezza)
            m_gra = value
            If m_gra Is Nothing OrElse String.IsNullOrEmpty(m_gra.Nome) Then
                m_lbl.Text = String.Empty
                m_lbl.Visible = False
            Else
                m_lbl.Text = m_gra.Nome
                m_lbl.Visible = True
            End If
        End Set
    End Property
    '
#End Region

#Region " metodi privati "
    '
    ''' <summary>
    ''' Propone v: se nessun gestore di ISNumTextChanging lo rifiuta lo memorizza e solleva
    ''' ISNumTextChanged.
    ''' </summary>
    Private Function Accetta(ByVal v As Double) As Boolean
        Dim e As New ISNumTextChangingEventArgs(v)
        RaiseEvent ISNumTextChanging(Me, e)
        If Not e.ConsentiModifica Then Return False
        m_val = v
        RaiseEvent ISNumTextChanged(Me, EventArgs.Empty)
        Return True
    End Function
    '
    Private Sub MostraValore()
        m_txt.Text = TestoValore()
    End Sub
    '
    ''' <summary>
    ''' Testo del valore: un valore venuto da un Single si scrive come quel Single (0.01, non 0.00999999977648258).
    ''' </summary>
    Private Function TestoValore() As String
        If CDbl(CSng(m_val)) = m_val Then Return CSng(m_val).ToString(Globalization.CultureInfo.CurrentCulture)
        Return m_val.ToString(Globalization.CultureInfo.CurrentCulture)
    End Function
    '
    ''' <summary>
    ''' Conferma il testo scritto: se è cambiato e rappresenta un numero lo propone, altrimenti (o se
    ''' rifiutato) riporta il testo al valore corrente.
    ''' </summary>
    Private Sub ConfermaTesto()
        If m_txt.Text = TestoValore() Then Exit Sub
        Dim v As Double
        If Double.TryParse(m_txt.Text, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.CurrentCulture, v) Then
            Accetta(v)
        End If
        MostraValore()
    End Sub
    '
    Private Sub m_txt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_txt.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ConfermaTesto()
        End If
    End Sub
    '
    Private Sub m_txt_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles m_txt.Validating
        ConfermaTesto()
    End Sub
    '
#End Region

End Class
