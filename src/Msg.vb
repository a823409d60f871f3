''' <summary>
''' Modulo per la gestione dei messaggi e delle domande per l'utente.
''' </summary>
Public Module Msg

#Region "Tipi"

    ''' <summary>
    ''' Tipo di messaggio.
    ''' </summary>
    Public Enum TipoMessaggio
        Informazione
        Avviso
        Errore
    End Enum

    ''' <summary>
    ''' Tipo di domanda, cioè le risposte possibili.
    ''' </summary>
    Public Enum TipoDomanda
        SiNo
        SiNoAnnulla
        OkAnnulla
    End Enum

    ''' <summary>
    ''' Risposta a una domanda. Nessuna (il valore predefinito) indica che non c'è stata risposta.
    ''' </summary>
    Public Enum TipoRisposta
        Nessuna
        Si
        No
        Ok
        Annulla
    End Enum

    ''' <summary>
    ''' Dati di un messaggio (testo, titolo e tipo).
    ''' </summary>
    <Serializable()> _
    Public Class DatiMessaggio
        Private m_testo As String
        Private m_titolo As String
        Private m_tipo As TipoMessaggio

        Public Sub New(ByVal testo As String, ByVal titolo As String, ByVal tipo As TipoMessaggio)
            m_testo = testo
            m_titolo = titolo
            m_tipo = tipo
        End Sub

        ''' <summary>
        ''' Testo del messaggio.
        ''' </summary>
        Public ReadOnly Property Testo() As String
            Get
                Return m_testo
            End Get
        End Property

        ''' <summary>
        ''' Titolo del messaggio.
        ''' </summary>
        Public ReadOnly Property Titolo() As String
            Get
                Return m_titolo
            End Get
        End Property

        ''' <summary>
        ''' Tipo del messaggio.
        ''' </summary>
        Public ReadOnly Property Tipo() As TipoMessaggio
            Get
                Return m_tipo
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Argomenti dell'evento di invio di un messaggio.
    ''' </summary>
    Public Class MessaggioEventArgs
        Inherits EventArgs

        Private m_testo As String
        Private m_titolo As String
        Private m_tipo As TipoMessaggio

        Public Sub New(ByVal testo As String, ByVal titolo As String, ByVal tipo As TipoMessaggio)
            m_testo = testo
            m_titolo = titolo
            m_tipo = tipo
        End Sub

        ''' <summary>
        ''' Testo del messaggio.
        ''' </summary>
        Public ReadOnly Property Testo() As String
            Get
                Return m_testo
            End Get
        End Property

        ''' <summary>
        ''' Titolo del messaggio.
        ''' </summary>
        Public ReadOnly Property Titolo() As String
            Get
                Return m_titolo
            End Get
        End Property

        ''' <summary>
        ''' Tipo del messaggio.
        ''' </summary>
        Public ReadOnly Property Tipo() As TipoMessaggio
            Get
                Return m_tipo
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Argomenti dell'evento di invio di una domanda; chi gestisce l'evento scrive la risposta.
    ''' </summary>
    Public Class DomandaEventArgs
        Inherits EventArgs

        Private m_testo As String
        Private m_titolo As String
        Private m_tipo As TipoDomanda
        Private m_risposta As TipoRisposta

        Public Sub New(ByVal testo As String, ByVal titolo As String, ByVal tipo As TipoDomanda)
            m_testo = testo
            m_titolo = titolo
            m_tipo = tipo
            m_risposta = TipoRisposta.Nessuna
        End Sub

        ''' <summary>
        ''' Testo della domanda.
        ''' </summary>
        Public ReadOnly Property Testo() As String
            Get
                Return m_testo
            End Get
        End Property

        ''' <summary>
        ''' Titolo della domanda.
        ''' </summary>
        Public ReadOnly Property Titolo() As String
            Get
                Return m_titolo
            End Get
        End Property

        ''' <summary>
        ''' Tipo della domanda.
        ''' </summary>
        Public ReadOnly Property Tipo() As TipoDomanda
            Get
                Return m_tipo
            End Get
        End Property

        ''' <summary>
        ''' Risposta data alla domanda.
        ''' </summary>
        Public Property Risposta() As TipoRisposta
            Get
                Return m_risposta
            End Get
            Set(ByVal value As TipoRisposta)
                m_risposta = value
            End Set
        End Property
    End Class

#End Region

#Region "Pattumiere"

    Private ReadOnly m_pattumiera As New Pattumiera

    ''' <summary>
    ''' Avanzamento condiviso che scarta tutto; la cancellazione non è mai richiesta.
    ''' </summary>
    Public ReadOnly Property PattumieraAvanzamento() As IMsgAvanzamento
        Get
            Return m_pattumiera
        End Get
    End Property

    ''' <summary>
    ''' Dialogo condiviso che non chiede nulla e risponde sempre TipoRisposta.Nessuna.
    ''' </summary>
    Public ReadOnly Property PattumieraDialogo() As IMsgDialogo
        Get
            Return m_pattumiera
        End Get
    End Property

    ''' <summary>
    ''' Ultimazione condivisa che scarta tutto.
    ''' </summary>
    Public ReadOnly Property PattumieraUltimazione() As IMsgUltimazione
        Get
            Return m_pattumiera
        End Get
    End Property

    ''' <summary>
    ''' Destinatario che scarta ogni avanzamento, domanda e ultimazione.
    ''' </summary>
    Private Class Pattumiera
        Implements IMsgAvanzamento, IMsgDialogo, IMsgUltimazione

        Public Sub Avanza(ByVal np As Integer) Implements IMsgAvanzamento.Avanza
        End Sub

        Public Property CancellazioneEffettuata() As Boolean Implements IMsgAvanzamento.CancellazioneEffettuata
            Get
                Return False
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        Public ReadOnly Property CancellazioneRichiesta() As Boolean Implements IMsgAvanzamento.CancellazioneRichiesta
            Get
                Return False
            End Get
        End Property

        Public Function Domanda(ByVal testo As String, ByVal titolo As String, ByVal tipo As TipoDomanda) As TipoRisposta Implements IMsgDialogo.Domanda
            Return TipoRisposta.Nessuna
        End Function
    End Class

#End Region

End Module
