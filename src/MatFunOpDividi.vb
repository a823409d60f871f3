''' <summary>
''' Classe che contiene una funzione g(x) ottenuta come divisione delle funzioni l e f.
''' </summary>
Public NotInheritable Class MatFunOpDividi
    Inherits MatFunOpBinario

    ''' <summary>
    ''' Costruttore della classe.
    ''' </summary>
    ''' <param name="g">Funzione g del tipo g(x)=[funzione composta di (f(x))].</param>
    ''' <param name="f">Funzione f del tipo g(x)=[funzione composta di (f(x))].</param>
    Public Sub New(ByVal g As MatFunzione, ByVal f As MatFunzione)
        ' The arguments are swapped, so Valore returns f(x)/g(x). A zero divisor yields Infinity
        ' or NaN, not an exception.
        MyBase.New(f, g)
    End Sub

    Public Overrides Function Valore(ByVal x As Double) As Double
        Return m_g.Valore(x) / m_f.Valore(x)
    End Function
End Class
