' Defines one-variable functions that share the IMatFunzione contract: each concrete class keeps
' one parameter and returns its result from Valore, while the abstract base supplies an unbounded
' domain through XMin and XMax. The base operators do not compute numbers; they wrap two functions
' in composite objects, so f + g is evaluated only when Valore is later called on the result. Copy
' constructors first chain to the base, which holds no state, and then copy their own single
' field.
Imports System.Math
Imports System.Xml.Serialization

<Serializable()> _
Public MustInherit Class MatFunzione
    Implements IMatFunzione

#Region "IMatFunzione"

    ''' <summary>
    ''' Every concrete subclass must supply this, since it is the member the integrators in MatFunz
    ''' call to sample a function.
    ''' </summary>
    Public MustOverride Function Valore(ByVal x As Double) As Double Implements IMatFunzione.Valore

    ''' <summary>
    ''' By default the domain is the whole real line; a subclass with a restricted domain overrides
    ''' both bounds.
    ''' </summary>
    Public Overridable ReadOnly Property XMin As Double Implements IMatFunzione.XMin
        Get
            Return Double.NegativeInfinity
        End Get
    End Property

    Public Overridable ReadOnly Property XMax As Double Implements IMatFunzione.XMax
        Get
            Return Double.PositiveInfinity
        End Get
    End Property

#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads nothing from m because the base stores no data; derived copy constructors pass their
    ''' source here, then copy their own field.
    ''' </summary>
    Public Sub New(ByVal m As MatFunzione)
    End Sub

    Public Shared Operator +(ByVal a As MatFunzione, ByVal b As MatFunzione) As MatFunOpSomma
        Return New MatFunOpSomma(a, b)
    End Operator

    ''' <summary>
    ''' Operands reach the constructor in the order (b, a), as in the division operator, while + and
    ''' * keep (a, b). Any change must match the argument order that MatFunOpSottrai expects.
    ''' </summary>
    Public Shared Operator -(ByVal a As MatFunzione, ByVal b As MatFunzione) As MatFunOpSottrai
        Return New MatFunOpSottrai(b, a)
    End Operator

    Public Shared Operator *(ByVal a As MatFunzione, ByVal b As MatFunzione) As MatFunOpMoltiplica
        Return New MatFunOpMoltiplica(a, b)
    End Operator

    Public Shared Operator /(ByVal a As MatFunzione, ByVal b As MatFunzione) As MatFunOpDividi
        Return New MatFunOpDividi(b, a)
    End Operator

End Class

''' <summary>
''' Classe per rappresentare una funzione f(x) = c.
''' </summary>
<Serializable()> _
Public NotInheritable Class MatFunCostante
    Inherits MatFunzione

    Private m_c As Double

    ''' <summary>
    ''' Chains with 0.0, so a default instance returns zero for every x.
    ''' </summary>
    Public Sub New()
        MyClass.New(0.0)
    End Sub

    Public Sub New(ByVal c As Double)
        m_c = c
    End Sub

    Public Sub New(ByVal o As MatFunCostante)
        MyBase.New(o)
        m_c = o.m_c
    End Sub

    Public Property Costante As Double
        Get
            Return m_c
        End Get
        Set(ByVal value As Double)
            m_c = value
        End Set
    End Property

    Public Overloads Overrides Function Valore(ByVal x As Double) As Double
        Return m_c
    End Function

End Class

''' <summary>
''' Classe per rappresentare un binomio del tipo f(x) = x+a.
''' </summary>
<Serializable()> _
Public NotInheritable Class MatFunBinomio
    Inherits MatFunzione

    Private m_a As Double

    ''' <summary>
    ''' A default term of 0.0 makes Valore the identity, e.g. Valore(3) = 3.
    ''' </summary>
    Public Sub New()
        MyClass.New(0.0)
    End Sub

    Public Sub New(ByVal a As Double)
        m_a = a
    End Sub

    Public Sub New(ByVal o As MatFunBinomio)
        MyBase.New(o)
        m_a = o.m_a
    End Sub

    Public Property Termine As Double
        Get
            Return m_a
        End Get
        Set(ByVal value As Double)
            m_a = value
        End Set
    End Property

    Public Overloads Overrides Function Valore(ByVal x As Double) As Double
        Return x + m_a
    End Function

End Class

''' <summary>
''' Classe per rappresentare una funzione potenza: f(x) = x^n
''' </summary>
<Serializable()> _
Public NotInheritable Class MatFunPotenza
    Inherits MatFunzione

    Private m_n As Double

    ''' <summary>
    ''' A default exponent of 0.0 gives x ^ 0, which is 1.0 for every x, including 0.
    ''' </summary>
    Public Sub New()
        MyClass.New(0.0)
    End Sub

    Public Sub New(ByVal n As Double)
        m_n = n
    End Sub

    Public Sub New(ByVal o As MatFunPotenza)
        MyBase.New(o)
        m_n = o.m_n
    End Sub

    Public Property Esponente As Double
        Get
            Return m_n
        End Get
        Set(ByVal value As Double)
            m_n = value
        End Set
    End Property

    Public Overloads Overrides Function Valore(ByVal x As Double) As Double
        ' Follows Math.Pow rules, so a negative x with a non-integer exponent, e.g. (-8) ^ (1/3),
        ' yields NaN rather than -2.
        Return x ^ m_n
    End Function

End Class

<Serializable()> _
Public NotInheritable Class MatFunDelegato
    Inherits MatFunzione

    Private m_d As Mat.Funz

    Public Sub New(ByVal d As Mat.Funz)
        m_d = d
    End Sub

    Public Sub New(ByVal o As MatFunDelegato)
        MyBase.New(o)
        ' Copies the delegate reference, so both instances call the same target.
        m_d = o.m_d
    End Sub

    Public Property Metodo As Mat.Funz
        Get
            Return m_d
        End Get
        Set(ByVal value As Mat.Funz)
            m_d = value
        End Set
    End Property

    Public Overloads Overrides Function Valore(ByVal x As Double) As Double
        ' Metodo must hold a delegate; if it is Nothing, Invoke throws NullReferenceException.
        Return m_d.Invoke(x)
    End Function

End Class
