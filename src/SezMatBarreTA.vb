''' <summary>
''' Stores an allowable stress, a CoefOmog ratio, an elastic modulus, a unit weight and a name for a
''' bar material, and passes the first three to the check code through
''' ISezVerMomNorBarreTA.DatiVerMomNorTA. The ISezMateriale members are private implementations that
''' forward to the public properties, so the same values are seen whether they are read directly or
''' through an interface.
''' </summary>
Public NotInheritable Class SezMatBarreTA
    Implements ISezVerMomNorBarreTA

    Private m_no As String
    Private m_ta As Double
    Private m_n As Double          'Rapporto di omogeneizzazione
    Private m_E As Double          'modulo di elasticità dell'acciaio
    Private m_pv As Double

    Public Sub New()
        m_no = "FeB 44k"
        m_ta = 2550
        m_n = 15
        m_E = 2060000.0
        m_pv = 0.00785
    End Sub

    Public Sub New(ByVal no As String, ByVal ta As Double, ByVal n As Double, ByVal e As Double, ByVal pv As Double)
        ' The class has no Inherits clause, so this calls Object's constructor. The defaults of
        ' the parameterless constructor are not applied, and every field comes from the arguments.
        MyBase.new()
        'new
        m_no = no
        m_ta = ta
        m_n = n
        m_E = e
        m_pv = pv

    End Sub

    Public Property Nome() As String
        Get
            Return m_no
        End Get
        Set(ByVal value As String)
            m_no = value
        End Set
    End Property

    Public Property TensAmm() As Double
        Get
            Return m_ta
        End Get
        Set(ByVal value As Double)
            m_ta = value
        End Set
    End Property

    Public Property CoefOmog() As Double
        Get
            Return m_n
        End Get
        Set(ByVal value As Double)
            m_n = value
        End Set
    End Property

    Public Property E() As Double
        Get
            Return m_E
        End Get
        Set(ByVal value As Double)
            m_E = value
        End Set
    End Property
    Public Property PesoVol() As Double
        Get
            Return m_pv
        End Get
        Set(ByVal value As Double)
            m_pv = value
        End Set
    End Property


    Private ReadOnly Property GetNome() As String Implements ISezMateriale.Nome
        Get
            Return Me.Nome
        End Get
    End Property

    Private ReadOnly Property ISezMateriale_ModEl() As Double Implements ISezMateriale.ModEl
        Get
            Return Me.E
        End Get
    End Property

    Private ReadOnly Property ISezMateriale_PesoVol() As Double Implements ISezMateriale.PesoVol
        Get
            Return Me.PesoVol
        End Get
    End Property

    ''' <summary>
    ''' Reads through the public properties, so the outputs always match what TensAmm, E and
    ''' CoefOmog return. The output order is allowable stress, modulus, ratio, which differs from
    ''' the constructor order ta, n, e.
    ''' </summary>
    Private Sub DatiVerMomNorTA(ByRef ta As Double, ByRef modEl As Double, ByRef n As Double) Implements ISezVerMomNorBarreTA.DatiVerMomNorTA
        ta = Me.TensAmm
        modEl = Me.E
        n = Me.CoefOmog
    End Sub

End Class
