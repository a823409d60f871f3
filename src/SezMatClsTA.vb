''' <summary>
''' Stores an allowable stress, an elastic modulus, a unit weight and a name for a material, and
''' passes the stress and the modulus to the check code through ISezVerMomNorClsTA.DatiVerMomNorTA.
''' The ISezMateriale members forward privately to the public properties, so interface readers and
''' direct readers see the same values.
''' </summary>
Public NotInheritable Class SezMatClsTA
    Implements ISezVerMomNorClsTA

    Private m_no As String
    Private m_ta As Double
    Private m_e As Double     'modulo di elasticità del calcestruzzo
    Private m_pv As Double

    Public Sub New()
        m_no = "Rck 30"
        m_ta = 300
        m_e = 311769
    End Sub
    Public Sub New(ByVal no As String, ByVal ta As Double, ByVal e As Double, ByVal pv As Double)
        'new
        m_no = no
        m_ta = ta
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

    Public Property TensAmm() As Double
        Get
            Return m_ta
        End Get
        Set(ByVal value As Double)
            m_ta = value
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
    ''' Reads through the TensAmm and E properties and writes them to the ByRef outputs in that
    ''' order. Unlike the bar TA version, there is no third ratio output.
    ''' </summary>
    Private Sub DatiVerMomNorTA(ByRef ta As Double, ByRef modEl As Double) Implements ISezVerMomNorClsTA.DatiVerMomNorTA
        ta = Me.TensAmm
        modEl = Me.E
    End Sub


End Class
