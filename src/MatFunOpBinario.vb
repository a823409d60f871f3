''' <summary>
''' Classe base delle funzioni ottenute operando su funzioni base.
''' </summary>
Public MustInherit Class MatFunOpBinario
    Inherits MatFunzione

    ''' <summary>
    ''' Stores the operands in the order given. Subclasses pass their constructor arguments swapped,
    ''' so m_g receives their f and m_f their g.
    ''' </summary>
    Public Sub New(ByVal g As MatFunzione, ByVal f As MatFunzione)
        m_g = g
        m_f = f
    End Sub

    ''' <summary>
    ''' Funzione g del tipo g(x)=[funzione composta di (f(x))].
    ''' </summary>
    ''' <value>Funzione g.</value>
    Public Property FunG() As MatFunzione
        Get
            Return m_g
        End Get
        Set(ByVal value As MatFunzione)
            m_g = value
        End Set
    End Property

    ''' <summary>
    ''' Funzione f del tipo g(x)=[funzione composta di (f(x))].
    ''' </summary>
    ''' <value>Funzione f.</value>
    Public Property FunF() As MatFunzione
        Get
            Return m_f
        End Get
        Set(ByVal value As MatFunzione)
            m_f = value
        End Set
    End Property

    ''' <summary>
    ''' Read at every Valore call, so replacing FunG or FunF changes later results; Nothing raises
    ''' NullReferenceException there.
    ''' </summary>
    Protected m_g As MatFunzione
    Protected m_f As MatFunzione

End Class
