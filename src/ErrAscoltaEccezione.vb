''' <summary>
''' Ascoltatore che conta gli errori ricevuti (il livello Avviso non conta) e li inoltra all'ascoltatore fornito, se presente.
''' Se non c'è un ascoltatore a cui inoltrarli e lancia è Vero, ogni errore solleva un'eccezione
''' con il testo dell'errore.
''' </summary>
Public Class ErrAscoltaEccezione
    Implements IErrAscoltatoreEsteso

    ''' <summary>
    ''' Listener that receives every call first, with the same overload and the same arguments; when
    ''' it is Nothing, nothing is forwarded and Conta may throw instead.
    ''' </summary>
    Private m_aee As IErrAscoltatoreEsteso
    ''' <summary>
    ''' Stored unconditionally, but read only in Conta, and only after m_aee has been found to be
    ''' Nothing.
    ''' </summary>
    Private m_lancia As Boolean
    ''' <summary>
    ''' Errors of any level other than Avviso counted since construction or the last AzzeraErrori;
    ''' it counts this instance's calls only, separately from any count kept by m_aee.
    ''' </summary>
    Private m_nerr As Integer

    ''' <summary>
    ''' Inoltra ad aee senza sollevare eccezioni.
    ''' </summary>
    Public Sub New(ByVal aee As IErrAscoltatoreEsteso)
        Me.New(aee, False)
    End Sub

    ''' <summary>
    ''' Inoltra ad aee; se aee è Nothing e lancia è Vero ogni errore solleva un'eccezione.
    ''' </summary>
    Public Sub New(ByVal aee As IErrAscoltatoreEsteso, ByVal lancia As Boolean)
        m_aee = aee
        m_lancia = lancia
        m_nerr = 0
    End Sub

#Region "Utilità"

    ''' <summary>
    ''' Conta l'errore e, se non c'è a chi inoltrarlo e lancia è Vero, solleva l'eccezione.
    ''' Il livello Avviso non conta come errore.
    ''' </summary>
    Private Sub Conta(ByVal testo As String, ByVal liv As Err.LivelloErrore)
        ' The Avviso check comes first, so a warning is neither counted nor thrown, even when
        ' m_aee is Nothing and m_lancia is True.
        If liv = Err.LivelloErrore.Avviso Then Exit Sub
        ' The count rises before the throw below, so the error that raises the exception is
        ' already included in NumeroErrori. For example, with m_aee Nothing and m_lancia True, a
        ' first non-Avviso Errore("x", liv) sets m_nerr to 1 and then throws ApplicationException
        ' with message "x".
        m_nerr += 1
        ' When a forward target exists, the error is never thrown here; m_aee alone decides what
        ' happens to it.
        If m_aee Is Nothing AndAlso m_lancia Then Throw New ApplicationException(testo)
    End Sub

#End Region

#Region "IErrAscoltatore"

    ''' <summary>
    ''' Reports the local counter only and never queries m_aee.
    ''' </summary>
    Public ReadOnly Property NumeroErrori() As Integer Implements IErrAscoltatore.NumeroErrori
        Get
            Return m_nerr
        End Get
    End Property

    ''' <summary>
    ''' Clears the local counter only; any count kept by m_aee is left unchanged.
    ''' </summary>
    Public Sub AzzeraErrori() Implements IErrAscoltatore.AzzeraErrori
        m_nerr = 0
    End Sub

    Public Sub Errore(ByVal testo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatore.Errore
        ' Forwarding runs before Conta, so m_aee sees the error even when Conta then throws; if
        ' m_aee itself throws, Conta is skipped and the error goes uncounted.
        If m_aee IsNot Nothing Then m_aee.Errore(testo, liv)
        Conta(testo, liv)
    End Sub

    ''' <summary>
    ''' The title is passed on to m_aee but is not part of the exception text, which Conta builds
    ''' from testo alone.
    ''' </summary>
    Public Sub Errore(ByVal testo As String, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatore.Errore
        If m_aee IsNot Nothing Then m_aee.Errore(testo, titolo, liv)
        Conta(testo, liv)
    End Sub

#End Region

#Region "IErrAscoltatoreEsteso"

    ''' <summary>
    ''' Each extended method takes the same two steps: it forwards with the identical overload, then
    ''' counts the text made by the matching Err.StringaErr function. That text is built before
    ''' Conta looks at the level, so it is computed even for Avviso or when no exception can follow.
    ''' </summary>
    Public Sub ErroreIndiceInadatto(ByVal i As Integer, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreIndiceInadatto
        If m_aee IsNot Nothing Then m_aee.ErroreIndiceInadatto(i, liv)
        Conta(Err.StringaErrIndiceInadatto(i), liv)
    End Sub

    ''' <summary>
    ''' As above, the title reaches m_aee only; the exception message is the index text without it.
    ''' </summary>
    Public Sub ErroreIndiceInadatto(ByVal i As Integer, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreIndiceInadatto
        If m_aee IsNot Nothing Then m_aee.ErroreIndiceInadatto(i, titolo, liv)
        Conta(Err.StringaErrIndiceInadatto(i), liv)
    End Sub

    ''' <summary>
    ''' The value and the quantity g go unchanged to m_aee, which formats its own message; here they
    ''' only make the text for a possible exception.
    ''' </summary>
    Public Sub ErroreNumeroInadatto(ByVal v As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroInadatto
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroInadatto(v, g, liv)
        Conta(Err.StringaErrNumeroInadatto(v, g), liv)
    End Sub

    Public Sub ErroreNumeroInadatto(ByVal v As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroInadatto
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroInadatto(v, g, titolo, liv)
        Conta(Err.StringaErrNumeroInadatto(v, g), liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteInf(ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroOltreLimiteInf(v, vmin, g, liv)
        Conta(Err.StringaErrNumeroOltreLimiteInf(v, vmin, g), liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteInf(ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroOltreLimiteInf(v, vmin, g, titolo, liv)
        Conta(Err.StringaErrNumeroOltreLimiteInf(v, vmin, g), liv)
    End Sub

    ''' <summary>
    ''' The caller's msg comes first here, but Err.StringaErrNumeroOltreLimiteInf receives it last,
    ''' after v, vmin and g.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiteInf(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroOltreLimiteInf(msg, v, vmin, g, liv)
        Conta(Err.StringaErrNumeroOltreLimiteInf(v, vmin, g, msg), liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteInf(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroOltreLimiteInf(msg, v, vmin, g, titolo, liv)
        Conta(Err.StringaErrNumeroOltreLimiteInf(v, vmin, g, msg), liv)
    End Sub

    ''' <summary>
    ''' Mirrors the lower-limit methods, with vmax in place of vmin.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiteSup(ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroOltreLimiteSup(v, vmax, g, liv)
        Conta(Err.StringaErrNumeroOltreLimiteSup(v, vmax, g), liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteSup(ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroOltreLimiteSup(v, vmax, g, titolo, liv)
        Conta(Err.StringaErrNumeroOltreLimiteSup(v, vmax, g), liv)
    End Sub

    ''' <summary>
    ''' As with the lower limit, msg moves to the last position when the local text is built.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiteSup(ByVal msg As String, ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroOltreLimiteSup(msg, v, vmax, g, liv)
        Conta(Err.StringaErrNumeroOltreLimiteSup(v, vmax, g, msg), liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteSup(ByVal msg As String, ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroOltreLimiteSup(msg, v, vmax, g, titolo, liv)
        Conta(Err.StringaErrNumeroOltreLimiteSup(v, vmax, g, msg), liv)
    End Sub

    ''' <summary>
    ''' Both limits go to m_aee and to the text builder in the order vmin, vmax.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiti(ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroOltreLimiti(v, vmin, vmax, g, liv)
        Conta(Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g), liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiti(ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroOltreLimiti(v, vmin, vmax, g, titolo, liv)
        Conta(Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g), liv)
    End Sub

    ''' <summary>
    ''' msg is again the last argument of the text builder, after g.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiti(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroOltreLimiti(msg, v, vmin, vmax, g, liv)
        Conta(Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g, msg), liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiti(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        If m_aee IsNot Nothing Then m_aee.ErroreNumeroOltreLimiti(msg, v, vmin, vmax, g, titolo, liv)
        Conta(Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g, msg), liv)
    End Sub

    ''' <summary>
    ''' The offending string s is forwarded as given, and its formatted text becomes the exception
    ''' message when Conta throws.
    ''' </summary>
    Public Sub ErroreTestoInadatto(ByVal s As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreTestoInadatto
        If m_aee IsNot Nothing Then m_aee.ErroreTestoInadatto(s, liv)
        Conta(Err.StringaErrTestoInadatto(s), liv)
    End Sub

    ''' <summary>
    ''' Only the title is added for m_aee; counting and throwing work as in the overload above.
    ''' </summary>
    Public Sub ErroreTestoInadatto(ByVal s As String, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreTestoInadatto
        If m_aee IsNot Nothing Then m_aee.ErroreTestoInadatto(s, titolo, liv)
        Conta(Err.StringaErrTestoInadatto(s), liv)
    End Sub

#End Region

End Class
