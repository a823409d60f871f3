''' <summary>
''' Classe che contiene una funzione g(x) ottenuta come somma di due funzioni f e l.
''' </summary>
Public NotInheritable Class MatFunOpSomma
    Inherits MatFunOpBinario

    ''' <summary>
    ''' Costruttore della classe.
    ''' </summary>
    ''' <param name="g">Funzione g del tipo g(x)=[funzione composta di (f(x))].</param>
    ''' <param name="f">Funzione f del tipo g(x)=[funzione composta di (f(x))].</param>
    Public Sub New(ByVal g As MatFunzione, ByVal f As MatFunzione)
        ' The arguments are swapped; since addition commutes, Valore still equals g(x) + f(x).
        MyBase.New(f, g)
    End Sub

    Public Overrides Function Valore(ByVal x As Double) As Double
        Return m_g.Valore(x) + m_f.Valore(x)
    End Function
End Class
