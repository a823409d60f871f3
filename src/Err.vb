''' <summary>
''' Modulo per la gestione e la segnalazione degli errori.
''' </summary>
Public Module Err

#Region "Tipi"

    ''' <summary>
    ''' Livello di gravità di un errore. Tutti i livelli tranne Avviso contano come errore.
    ''' </summary>
    Public Enum LivelloErrore
        Avviso
        Errore
        Serio
    End Enum

    ''' <summary>
    ''' Dati di un errore segnalato (testo, titolo e livello).
    ''' </summary>
    <Serializable()> _
    Public Class DatiErrore
        Private m_testo As String
        Private m_titolo As String
        Private m_livello As LivelloErrore

        Public Sub New(ByVal testo As String, ByVal titolo As String, ByVal livello As LivelloErrore)
            m_testo = testo
            m_titolo = titolo
            m_livello = livello
        End Sub

        ''' <summary>
        ''' Testo dell'errore.
        ''' </summary>
        Public ReadOnly Property Testo() As String
            Get
                Return m_testo
            End Get
        End Property

        ''' <summary>
        ''' Titolo dell'errore.
        ''' </summary>
        Public ReadOnly Property Titolo() As String
            Get
                Return m_titolo
            End Get
        End Property

        ''' <summary>
        ''' Livello di gravità dell'errore.
        ''' </summary>
        Public ReadOnly Property Livello() As LivelloErrore
            Get
                Return m_livello
            End Get
        End Property
    End Class

#End Region

#Region "Testi degli errori"

    ''' <summary>
    ''' Testo dell'errore di indice non valido.
    ''' </summary>
    Public Function StringaErrIndiceInadatto(ByVal i As Integer) As String
        Return String.Format("Indice {0} non valido.", i)
    End Function

    ''' <summary>
    ''' Testo dell'errore di valore numerico non valido.
    ''' </summary>
    Public Function StringaErrNumeroInadatto(ByVal v As Double, ByVal g As UMisGrandezza) As String
        Return String.Format("Valore {0} non valido.", TestoValore(v, g))
    End Function

    ''' <summary>
    ''' Testo dell'errore di valore minore del limite inferiore; msg, se presente, precede il testo.
    ''' </summary>
    Public Function StringaErrNumeroOltreLimiteInf(ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, Optional ByVal msg As String = Nothing) As String
        Return Prefisso(msg) & String.Format("Valore {0} minore del limite inferiore {1}.", TestoValore(v, g), TestoValore(vmin, g))
    End Function

    ''' <summary>
    ''' Testo dell'errore di valore maggiore del limite superiore; msg, se presente, precede il testo.
    ''' </summary>
    Public Function StringaErrNumeroOltreLimiteSup(ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, Optional ByVal msg As String = Nothing) As String
        Return Prefisso(msg) & String.Format("Valore {0} maggiore del limite superiore {1}.", TestoValore(v, g), TestoValore(vmax, g))
    End Function

    ''' <summary>
    ''' Testo dell'errore di valore fuori dall'intervallo vmin..vmax; msg, se presente, precede il testo.
    ''' </summary>
    Public Function StringaErrNumeroOltreLimiti(ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, Optional ByVal msg As String = Nothing) As String
        Return Prefisso(msg) & String.Format("Valore {0} fuori dall'intervallo da {1} a {2}.", TestoValore(v, g), TestoValore(vmin, g), TestoValore(vmax, g))
    End Function

    ''' <summary>
    ''' Testo dell'errore di testo non valido.
    ''' </summary>
    Public Function StringaErrTestoInadatto(ByVal s As String) As String
        Return String.Format("Testo ""{0}"" non valido.", s)
    End Function

    ''' <summary>
    ''' Valore seguito dal nome della grandezza, se ne ha uno; come in RelTabCella, v (nell'unità
    ''' di base) è convertito nell'unità di g se la sua conversione è lineare.
    ''' </summary>
    Private Function TestoValore(ByVal v As Double, ByVal g As UMisGrandezza) As String
        If g Is Nothing OrElse String.IsNullOrEmpty(g.Nome) Then Return v.ToString()
        If g.TipoDimensione = UMis.TipoDimensione.Lineare Then v /= g.Fattore
        Return String.Format("{0} [{1}]", v, g.Nome)
    End Function

    Private Function Prefisso(ByVal msg As String) As String
        If String.IsNullOrEmpty(msg) Then Return String.Empty
        Return msg & ": "
    End Function

#End Region

#Region "Pattumiera"

    Private ReadOnly m_pattumiera As New PattumieraErrori

    ''' <summary>
    ''' Ascoltatore condiviso che scarta tutti gli errori.
    ''' </summary>
    Public ReadOnly Property PattumieraErroriEsteso() As IErrAscoltatoreEsteso
        Get
            Return m_pattumiera
        End Get
    End Property

    ''' <summary>
    ''' Ascoltatore che scarta ogni segnalazione; non conta nulla.
    ''' </summary>
    Private Class PattumieraErrori
        Implements IErrAscoltatoreEsteso

        Public ReadOnly Property NumeroErrori() As Integer Implements IErrAscoltatore.NumeroErrori
            Get
                Return 0
            End Get
        End Property
        Public Sub AzzeraErrori() Implements IErrAscoltatore.AzzeraErrori
        End Sub
        Public Sub Errore(ByVal testo As String, ByVal liv As LivelloErrore) Implements IErrAscoltatore.Errore
        End Sub
        Public Sub Errore(ByVal testo As String, ByVal titolo As String, ByVal liv As LivelloErrore) Implements IErrAscoltatore.Errore
        End Sub
        Public Sub ErroreIndiceInadatto(ByVal i As Integer, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreIndiceInadatto
        End Sub
        Public Sub ErroreIndiceInadatto(ByVal i As Integer, ByVal titolo As String, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreIndiceInadatto
        End Sub
        Public Sub ErroreNumeroInadatto(ByVal v As Double, ByVal g As UMisGrandezza, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroInadatto
        End Sub
        Public Sub ErroreNumeroInadatto(ByVal v As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroInadatto
        End Sub
        Public Sub ErroreNumeroOltreLimiteInf(ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        End Sub
        Public Sub ErroreNumeroOltreLimiteInf(ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        End Sub
        Public Sub ErroreNumeroOltreLimiteInf(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        End Sub
        Public Sub ErroreNumeroOltreLimiteInf(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        End Sub
        Public Sub ErroreNumeroOltreLimiteSup(ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        End Sub
        Public Sub ErroreNumeroOltreLimiteSup(ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        End Sub
        Public Sub ErroreNumeroOltreLimiteSup(ByVal msg As String, ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        End Sub
        Public Sub ErroreNumeroOltreLimiteSup(ByVal msg As String, ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        End Sub
        Public Sub ErroreNumeroOltreLimiti(ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        End Sub
        Public Sub ErroreNumeroOltreLimiti(ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        End Sub
        Public Sub ErroreNumeroOltreLimiti(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        End Sub
        Public Sub ErroreNumeroOltreLimiti(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        End Sub
        Public Sub ErroreTestoInadatto(ByVal s As String, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreTestoInadatto
        End Sub
        Public Sub ErroreTestoInadatto(ByVal s As String, ByVal titolo As String, ByVal liv As LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreTestoInadatto
        End Sub
    End Class

#End Region

End Module
