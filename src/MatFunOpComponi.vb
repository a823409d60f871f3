''' <summary>
''' Classe che contiene una funzione g(x) ottenuta come funzione composta f di g.
''' </summary>
Public NotInheritable Class MatFunOpComponi
    Inherits MatFunOpBinario

    ''' <summary>
    ''' Costruttore della classe.
    ''' </summary>
    ''' <param name="g">Funzione g del tipo g(x)=[funzione composta di (f(x))].</param>
    ''' <param name="f">Funzione f del tipo g(x)=[funzione composta di (f(x))].</param>
    Public Sub New(ByVal g As MatFunzione, ByVal f As MatFunzione)
        ' The arguments are swapped, so Valore returns f(g(x)) in terms of this constructor's g
        ' and f.
        MyBase.New(f, g)
    End Sub

    Public Overrides Function Valore(ByVal x As Double) As Double
        Return m_g.Valore(m_f.Valore(x))
    End Function
End Class
