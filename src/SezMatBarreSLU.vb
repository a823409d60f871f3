''' <summary>
''' Stores two strain-stress points, an elastic modulus, a unit weight and a name for a bar
''' material, and passes the points and the modulus to the check code through the
''' ISezVerMomNorBarreSLU interface. Values come from either constructor or from the public
''' properties. The check code reads them back in a single DatiVerMomNorSLU call. The ISezMateriale
''' members are private implementations that forward to the public properties, so outside the class
''' they are reachable only through an interface reference.
''' </summary>
Public NotInheritable Class SezMatBarreSLU
    Implements ISezVerMomNorBarreSLU

    Private m_no As String
    Private m_eps0 As Double        'deformazione iniziale
    Private m_sig0 As Double        'tensione iniziale
    Private m_eps1 As Double        'deformazione calcolo
    Private m_sig1 As Double        'tensione di calcolo
    Private m_E As Double           'modulo di elasticità dell'acciaio
    Private m_pv As Double

    Public Sub New()
        m_no = "FeB 44k"
        ' The default initial strain is the initial stress divided by the modulus, 3826 / 2060000
        ' ≈ 0.001857, so the first point lies on the elastic line of slope E.
        m_eps0 = 3826 / 2060000.0
        m_sig0 = 3826
        m_eps1 = 0.01
        m_sig1 = 3826
        m_E = 2060000.0
        m_pv = 0.00785
    End Sub

    Public Sub New(ByVal no As String, _
                   ByVal eps0 As Double, ByVal sig0 As Double, ByVal eps1 As Double, ByVal sig1 As Double, _
                   ByVal e As Double, ByVal pv As Double)
        'new
        m_no = no
        ' Arguments are stored as given. Unlike the default constructor, eps0 here need not equal
        ' sig0 / e, and changing E later does not update Eps0.
        m_eps0 = eps0
        m_sig0 = sig0
        m_eps1 = eps1
        m_sig1 = sig1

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

    Public Property Eps0() As Double
        Get
            Return m_eps0
        End Get
        Set(ByVal value As Double)
            m_eps0 = value
        End Set
    End Property


    Public Property Sig0() As Double
        Get
            Return m_sig0
        End Get
        Set(ByVal value As Double)
            m_sig0 = value
        End Set
    End Property

    Public Property Eps1() As Double
        Get
            Return m_eps1
        End Get
        Set(ByVal value As Double)
            m_eps1 = value
        End Set
    End Property


    Public Property Sig1() As Double
        Get
            Return m_sig1
        End Get
        Set(ByVal value As Double)
            m_sig1 = value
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
    ''' Copies the fields to the ByRef outputs in the order eps0, sig0, eps1, sig1, modulus. The
    ''' concrete SLU class uses a different order, so positional callers must follow this
    ''' interface's signature.
    ''' </summary>
    Private Sub DatiVerMomNorSLU(ByRef eps0 As Double, ByRef sig0 As Double, ByRef eps1 As Double, ByRef sig1 As Double, ByRef modEl As Double) Implements ISezVerMomNorBarreSLU.DatiVerMomNorSLU
        sig0 = m_sig0
        eps0 = m_eps0
        sig1 = m_sig1
        eps1 = m_eps1
        modEl = m_E
    End Sub


End Class
