''' <summary>
''' Ascoltatore che conserva in ordine tutti gli errori ricevuti.
''' </summary>
Public Class ErrAscoltaElenco
    Implements IErrAscoltatoreEsteso

    ''' <summary>
    ''' Only grows until AzzeraErrori clears it; no member removes a single entry, and warnings are
    ''' stored alongside errors.
    ''' </summary>
    Private m_el As New List(Of Err.DatiErrore)

    ''' <summary>
    ''' Starts with an empty list, so Numero and NumeroErrori are both 0.
    ''' </summary>
    Public Sub New()
    End Sub

#Region "Elenco"

    ''' <summary>
    ''' Numero di segnalazioni conservate, di ogni livello.
    ''' </summary>
    Public ReadOnly Property Numero() As Integer
        Get
            ' Unlike NumeroErrori, this count includes warnings: after one Avviso and two other
            ' errors, Numero is 3 while NumeroErrori is 2.
            Return m_el.Count
        End Get
    End Property

    ''' <summary>
    ''' Errore di indice i (a partire da 0), nell'ordine di ricezione.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal i As Integer) As Err.DatiErrore
        Get
            ' The index goes straight to the list, so a value below 0 or not less than Numero
            ' makes List throw ArgumentOutOfRangeException.
            Return m_el(i)
        End Get
    End Property

    ''' <summary>
    ''' Every public reporting method ends here, so each call adds exactly one DatiErrore holding
    ''' the finished text, the title and the level.
    ''' </summary>
    Private Sub Aggiungi(ByVal testo As String, ByVal titolo As String, ByVal liv As Err.LivelloErrore)
        m_el.Add(New Err.DatiErrore(testo, titolo, liv))
    End Sub

#End Region

#Region "IErrAscoltatore"

    ''' <summary>
    ''' Numero di errori conservati, senza quelli di livello Avviso.
    ''' </summary>
    Public ReadOnly Property NumeroErrori() As Integer Implements IErrAscoltatore.NumeroErrori
        Get
            ' Recomputed by a full scan on every read, so it always matches the current list after
            ' any Aggiungi or AzzeraErrori.
            Dim n As Integer = 0
            For Each de As Err.DatiErrore In m_el
                If de.Livello <> Err.LivelloErrore.Avviso Then n += 1
            Next
            Return n
        End Get
    End Property

    Public Sub AzzeraErrori() Implements IErrAscoltatore.AzzeraErrori
        ' Removes warnings too, so Numero as well as NumeroErrori drop to 0.
        m_el.Clear()
    End Sub

    Public Sub Errore(ByVal testo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatore.Errore
        ' Overloads without a title store String.Empty, so an entry made here cannot be told apart
        ' from one given an empty title explicitly.
        Aggiungi(testo, String.Empty, liv)
    End Sub

    Public Sub Errore(ByVal testo As String, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatore.Errore
        Aggiungi(testo, titolo, liv)
    End Sub

#End Region

#Region "IErrAscoltatoreEsteso"

    Public Sub ErroreIndiceInadatto(ByVal i As Integer, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreIndiceInadatto
        ' The message text is built on receipt through Err.StringaErrIndiceInadatto; only that
        ' text is stored, not the index i.
        Aggiungi(Err.StringaErrIndiceInadatto(i), String.Empty, liv)
    End Sub

    Public Sub ErroreIndiceInadatto(ByVal i As Integer, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreIndiceInadatto
        Aggiungi(Err.StringaErrIndiceInadatto(i), titolo, liv)
    End Sub

    ''' <summary>
    ''' The value and the quantity g serve only to build the text; neither is kept in the stored
    ''' entry.
    ''' </summary>
    Public Sub ErroreNumeroInadatto(ByVal v As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroInadatto
        Aggiungi(Err.StringaErrNumeroInadatto(v, g), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroInadatto(ByVal v As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroInadatto
        Aggiungi(Err.StringaErrNumeroInadatto(v, g), titolo, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteInf(ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        Aggiungi(Err.StringaErrNumeroOltreLimiteInf(v, vmin, g), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteInf(ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        Aggiungi(Err.StringaErrNumeroOltreLimiteInf(v, vmin, g), titolo, liv)
    End Sub

    ''' <summary>
    ''' The caller's msg comes first, yet the text builder receives it after v, vmin and g.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiteInf(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        Aggiungi(Err.StringaErrNumeroOltreLimiteInf(v, vmin, g, msg), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteInf(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        Aggiungi(Err.StringaErrNumeroOltreLimiteInf(v, vmin, g, msg), titolo, liv)
    End Sub

    ''' <summary>
    ''' Same pattern as the lower-limit methods, with vmax as the bound.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiteSup(ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        Aggiungi(Err.StringaErrNumeroOltreLimiteSup(v, vmax, g), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteSup(ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        Aggiungi(Err.StringaErrNumeroOltreLimiteSup(v, vmax, g), titolo, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteSup(ByVal msg As String, ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        Aggiungi(Err.StringaErrNumeroOltreLimiteSup(v, vmax, g, msg), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteSup(ByVal msg As String, ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        Aggiungi(Err.StringaErrNumeroOltreLimiteSup(v, vmax, g, msg), titolo, liv)
    End Sub

    ''' <summary>
    ''' Both bounds go to the text builder in the order vmin, vmax; the stored entry keeps only the
    ''' resulting text.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiti(ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        Aggiungi(Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiti(ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        Aggiungi(Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g), titolo, liv)
    End Sub

    ''' <summary>
    ''' msg is again passed last to the text builder.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiti(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        Aggiungi(Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g, msg), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiti(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        Aggiungi(Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g, msg), titolo, liv)
    End Sub

    ''' <summary>
    ''' The rejected string s is turned into message text by Err.StringaErrTestoInadatto before it
    ''' is stored.
    ''' </summary>
    Public Sub ErroreTestoInadatto(ByVal s As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreTestoInadatto
        Aggiungi(Err.StringaErrTestoInadatto(s), String.Empty, liv)
    End Sub

    ''' <summary>
    ''' Adds the caller's title; otherwise identical to the overload above.
    ''' </summary>
    Public Sub ErroreTestoInadatto(ByVal s As String, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreTestoInadatto
        Aggiungi(Err.StringaErrTestoInadatto(s), titolo, liv)
    End Sub

#End Region

End Class
