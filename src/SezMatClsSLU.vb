''' <summary>
''' Stores the parameters of a material law for the SLU check (two strains, a stress and an Espn
''' value) plus an elastic modulus, a unit weight and a name. DatiVerMomNorSLU passes everything
''' except the weight and the name to the check code in one call. The ISezMateriale members forward
''' privately to the public properties, so interface callers see the same values as direct readers.
''' </summary>
Public NotInheritable Class SezMatClsSLU
    Implements ISezVerMomNorClsSLU

    Private m_no As String
    Private m_eps0 As Double
    Private m_eps1 As Double
    Private m_sig0 As Double
    Private m_espn As Double

    Private m_e As Double     'modulo di elasticità del calcestruzzo
    Private m_pv As Double

    Public Sub New()
        m_no = "Rck 30"
        m_eps0 = 0.002
        m_eps1 = 0.0035
        m_sig0 = 132.28
        m_espn = 2

        m_e = 311769
        m_pv = 0.0025
    End Sub

    ''' <summary>
    ''' Parameter order is eps0, eps1, sig0, espn. The bar SLU class uses eps0, sig0, eps1, sig1
    ''' instead, so copying positional arguments from one to the other swaps strains and stresses.
    ''' Values are stored as given.
    ''' </summary>
    Public Sub New(ByVal no As String, _
                   ByVal eps0 As Double, ByVal eps1 As Double, ByVal sig0 As Double, ByVal espn As Double, _
                   ByVal e As Double, ByVal pv As Double)
        'new
        m_no = no
        m_eps0 = eps0
        m_eps1 = eps1
        m_sig0 = sig0
        m_espn = espn

        m_e = e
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

    Public Property Eps1() As Double
        Get
            Return m_eps1
        End Get
        Set(ByVal value As Double)
            m_eps1 = value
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

    Public Property Espn() As Double
        Get
            Return m_espn
        End Get
        Set(ByVal value As Double)
            m_espn = value
        End Set
    End Property


    Public Property E() As Double
        Get
            Return m_e
        End Get
        Set(ByVal value As Double)
            m_e = value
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
    ''' Copies the fields straight to the ByRef outputs in the same order as the constructor: eps0,
    ''' eps1, sig0, espn, then the modulus. The unit weight and the name are not passed, so the
    ''' check sees only the law and the modulus.
    ''' </summary>
    Private Sub DatiVerMomNorSLU(ByRef eps0 As Double, ByRef eps1 As Double, ByRef sig0 As Double, ByRef espn As Double, ByRef modEl As Double) Implements ISezVerMomNorClsSLU.DatiVerMomNorSLU
        eps0 = Me.m_eps0
        eps1 = Me.m_eps1
        sig0 = Me.m_sig0
        espn = Me.m_espn
        modEl = Me.m_e
    End Sub
End Class
