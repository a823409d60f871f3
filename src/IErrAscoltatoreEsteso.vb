''' <summary>
''' Ascoltatore degli errori con segnalazioni specifiche per indici, numeri e testi non validi.
''' </summary>
Public Interface IErrAscoltatoreEsteso
    Inherits IErrAscoltatore

    ''' <summary>
    ''' Indice non valido.
    ''' </summary>
    Sub ErroreIndiceInadatto(ByVal i As Integer, ByVal liv As Err.LivelloErrore)
    ''' <summary>
    ''' Each report has a form without and with titolo, matching the two Errore overloads of
    ''' IErrAscoltatore. The level liv is always the last parameter.
    ''' </summary>
    Sub ErroreIndiceInadatto(ByVal i As Integer, ByVal titolo As String, ByVal liv As Err.LivelloErrore)

    ''' <summary>
    ''' Valore numerico non valido per la grandezza g.
    ''' </summary>
    Sub ErroreNumeroInadatto(ByVal v As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore)
    ''' <summary>
    ''' g names the quantity that the rejected value v belongs to.
    ''' </summary>
    Sub ErroreNumeroInadatto(ByVal v As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore)

    ''' <summary>
    ''' Valore minore del limite inferiore vmin.
    ''' </summary>
    Sub ErroreNumeroOltreLimiteInf(ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore)
    ''' <summary>
    ''' The overloads that start with msg put an extra text ahead of the numbers. The remaining
    ''' parameters keep the same order as the plain forms.
    ''' </summary>
    Sub ErroreNumeroOltreLimiteInf(ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore)
    Sub ErroreNumeroOltreLimiteInf(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore)
    Sub ErroreNumeroOltreLimiteInf(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore)

    ''' <summary>
    ''' Valore maggiore del limite superiore vmax.
    ''' </summary>
    Sub ErroreNumeroOltreLimiteSup(ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore)
    ''' <summary>
    ''' Here vmax is the upper bound that v went beyond; the argument order mirrors the lower-bound
    ''' group.
    ''' </summary>
    Sub ErroreNumeroOltreLimiteSup(ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore)
    Sub ErroreNumeroOltreLimiteSup(ByVal msg As String, ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore)
    Sub ErroreNumeroOltreLimiteSup(ByVal msg As String, ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore)

    ''' <summary>
    ''' Valore fuori dall'intervallo vmin..vmax.
    ''' </summary>
    Sub ErroreNumeroOltreLimiti(ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore)
    ''' <summary>
    ''' The bounds follow v as vmin then vmax, before g. Swapping them at a call site compiles but
    ''' reports a reversed range.
    ''' </summary>
    Sub ErroreNumeroOltreLimiti(ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore)
    Sub ErroreNumeroOltreLimiti(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore)
    Sub ErroreNumeroOltreLimiti(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore)

    ''' <summary>
    ''' Testo non valido.
    ''' </summary>
    Sub ErroreTestoInadatto(ByVal s As String, ByVal liv As Err.LivelloErrore)
    ''' <summary>
    ''' As in every other pair, titolo sits just before liv.
    ''' </summary>
    Sub ErroreTestoInadatto(ByVal s As String, ByVal titolo As String, ByVal liv As Err.LivelloErrore)

End Interface
