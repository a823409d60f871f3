''' <summary>
''' Funzioni matematiche di base e eccezioni dei calcoli con matrici e vettori.
''' </summary>
Public Module Mat

#Region " Delegati "

    ''' <summary>
    ''' Funzione reale di variabile reale.
    ''' </summary>
    Public Delegate Function Funz(ByVal x As Double) As Double

#End Region

#Region " Funzioni "

    ''' <summary>
    ''' Radice di a² + b² senza overflow né underflow (scala per il maggiore).
    ''' </summary>
    Public Function Pitag(ByVal a As Double, ByVal b As Double) As Double
        Dim aa As Double = Math.Abs(a)
        Dim ab As Double = Math.Abs(b)
        If aa > ab Then
            Return aa * Math.Sqrt(1.0 + (ab / aa) ^ 2)
        ElseIf ab = 0.0 Then
            Return 0.0
        Else
            Return ab * Math.Sqrt(1.0 + (aa / ab) ^ 2)
        End If
    End Function

    ''' <summary>
    ''' Valore assoluto di a con il segno di b (b = 0 conta come positivo).
    ''' </summary>
    Public Function ConSegno(ByVal a As Double, ByVal b As Double) As Double
        If b >= 0.0 Then Return Math.Abs(a)
        Return -Math.Abs(a)
    End Function

    ''' <summary>
    ''' Ordinata in x della retta per (x0, y0) e (x1, y1); fuori dall'intervallo estrapola.
    ''' </summary>
    Public Function InterpolaLin(ByVal x As Double, ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As Double
        Return y0 + (y1 - y0) * (x - x0) / (x1 - x0)
    End Function

    ''' <summary>
    ''' Fattori di scala per disegnare valori fra vmin (&lt;= 0) e vmax (&gt;= 0) in una fascia di altezza
    ''' dimensione: |vmin|·|fattNeg| + vmax·|fattPos| = dimensione. I due fattori sono uguali (il disegno
    ''' resta proporzionale); con inverti sono negativi (valori disegnati dall'altra parte).
    ''' </summary>
    ''' <param name="vmin">Valore minimo</param>
    ''' <param name="vmax">Valore massimo</param>
    ''' <param name="dimensione">Altezza della fascia di disegno</param>
    ''' <param name="inverti">Se vero i fattori sono negativi</param>
    ''' <param name="fattNeg">Fattore per i valori negativi</param>
    ''' <param name="fattPos">Fattore per i valori positivi</param>
    Public Sub FattoriScala(ByVal vmin As Double, ByVal vmax As Double, ByVal dimensione As Double, ByVal inverti As Boolean, ByRef fattNeg As Double, ByRef fattPos As Double)
        Dim f As Double = 0.0
        If vmax > vmin Then f = dimensione / (vmax - vmin)
        If inverti Then f = -f
        fattNeg = f
        fattPos = f
    End Sub

#End Region

#Region " Eccezioni "

    ''' <summary>
    ''' Matrice inadatta all'operazione (vuota, non quadrata, ...).
    ''' </summary>
    <Serializable()>
    Public Class ErrMatriceInadattaException
        Inherits Exception

        Public Sub New(ByVal messaggio As String)
            MyBase.New(messaggio)
        End Sub

    End Class

    ''' <summary>
    ''' Vettore inadatto all'operazione (dimensione errata, ...).
    ''' </summary>
    <Serializable()>
    Public Class ErrVettoreInadattoException
        Inherits Exception

        Public Sub New(ByVal messaggio As String)
            MyBase.New(messaggio)
        End Sub

    End Class

    ''' <summary>
    ''' Matrice singolare.
    ''' </summary>
    <Serializable()>
    Public Class ErrMatriceSingolareException
        Inherits Exception

        Public Sub New(ByVal messaggio As String)
            MyBase.New(messaggio)
        End Sub

    End Class

#End Region

End Module
