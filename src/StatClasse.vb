''' <summary>
''' Rappresentazione di una classe in una distribuzione statistica
''' </summary>

Public NotInheritable Class StatClasse

    ''' <summary>
    ''' The defaults leave both bounds at 0 and excluded, so a new instance contains no value
    ''' until its bounds are set.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies all six fields, so the new instance shares no state with o.
    ''' </summary>
    Public Sub New(o As StatClasse)
        m_x0 = o.m_x0
        m_x0i = o.m_x0i
        m_x1 = o.m_x1
        m_x1i = o.m_x1i
        m_n = o.m_n
        m_f = o.m_f
    End Sub

    Private m_x0 As Double = 0.0
    Private m_x0i As Boolean = False
    Private m_x1 As Double = 0.0
    Private m_x1i As Boolean = False
    Private m_n As Integer = 0
    Private m_f As Double = 0.0

    ''' <summary>
    ''' Restituisce il limite inferiore della classe
    ''' </summary>
    ''' <returns>Limite inferiore</returns>
    Public Property LimiteInferiore As Double
        Get
            Return m_x0
        End Get
        Friend Set(value As Double)
            m_x0 = value
        End Set
    End Property

    ''' <summary>
    ''' Restituisce vero se il limite inferiore della classe è incluso
    ''' </summary>
    ''' <returns>Vero se il limite inferiore della classe è incluso; falso altrimenti</returns>
    Public Property LimiteInferioreIncluso As Boolean
        Get
            Return m_x0i
        End Get
        Friend Set(value As Boolean)
            m_x0i = value
        End Set
    End Property

    ''' <summary>
    ''' Restituisce il limite superiore della classe
    ''' </summary>
    ''' <returns>Limite superiore</returns>
    Public Property LimiteSuperiore As Double
        Get
            Return m_x1
        End Get
        Friend Set(value As Double)
            m_x1 = value
        End Set
    End Property

    ''' <summary>
    ''' Restituisce vero se il limite superiore della classe è incluso
    ''' </summary>
    ''' <returns>Vero se il limite superiore della classe è incluso; falso altrimenti</returns>
    Public Property LimiteSuperioreIncluso As Boolean
        Get
            Return m_x1i
        End Get
        Friend Set(value As Boolean)
            m_x1i = value
        End Set
    End Property

    ''' <summary>
    ''' Restituisce la frequenza assoluta della classe
    ''' </summary>
    ''' <returns>Frequenza asluta della classe</returns>
    Public Property FrequenzaAssoluta As Integer
        Get
            Return m_n
        End Get
        Friend Set(value As Integer)
            m_n = value
        End Set
    End Property

    ''' <summary>
    ''' Restituisce la frequenza relativa della classe
    ''' </summary>
    ''' <returns>Frequenza realativa della classe</returns>
    Public Property FrequenzaRelativa As Double
        Get
            Return m_f
        End Get
        Friend Set(value As Double)
            m_f = value
        End Set
    End Property

    ''' <summary>
    ''' Restituisce l'ampiezza della classe
    ''' </summary>
    ''' <returns>Ampiezza della classe</returns>
    Public ReadOnly Property Ampiezza As Double
        Get
            ' A plain difference of the bounds; the inclusion flags do not change it.
            Return m_x1 - m_x0
        End Get
    End Property


    ''' <summary>
    ''' Restituisce il valore centrale della classe
    ''' </summary>
    ''' <returns>Valore centrale della classe</returns>
    Public ReadOnly Property ValoreCentrale As Double
        Get
            ' The midpoint of the bounds, e.g. (2, 4] gives 3.
            Return 0.5 * (m_x0 + m_x1)
        End Get
    End Property

    ''' <summary>
    ''' Restituisce vero se il valore dato appartiene alla classe
    ''' </summary>
    ''' <param name="x">Valore testato</param>
    ''' <returns>Vero se x appartiene alla classe, falso altrimenti</returns>
    Public Function Contiene(x As Double) As Boolean
        ' Each bound is open or closed by its flag. NaN fails every comparison and is never
        ' contained. [a, a] contains only a, and (a, a] contains nothing.
        If m_x0i AndAlso Not (x >= m_x0) Then Return False
        If Not m_x0i AndAlso Not (x > m_x0) Then Return False
        If m_x1i AndAlso Not (x <= m_x1) Then Return False
        If Not m_x1i AndAlso Not (x < m_x1) Then Return False
        Return True
    End Function

End Class
