''' <summary>
''' Elemento trave nel piano, incastrata ai due nodi, con carichi distribuiti trapezoidali
''' assiali (X locale) e trasversali (Y locale).
''' </summary>
<Serializable()> _
Public Class Fs2EleTrave
    Inherits Fs2EleTraveBase

#Region "Inizializzazione"
    Public Sub New()
        Me.New(0.0#, 0.0#, 0.0#, String.Empty, Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Crea una nuova istanza della classe.
    ''' </summary>
    ''' <param name="model">Modulo elastico.</param>
    ''' <param name="area">Area della sezione.</param>
    ''' <param name="momj">Momento d'inerzia della sezione.</param>
    ''' <param name="n">Nome dell'elemento.</param>
    ''' <param name="n0">Nodo iniziale.</param>
    ''' <param name="n1">Nodo finale.</param>
    Public Sub New(ByVal model As Double, ByVal area As Double, ByVal momj As Double, ByVal n As String, ByVal n0 As Fs2Nodo, ByVal n1 As Fs2Nodo)
        MyBase.New(model, area, momj, n, n0, n1)
    End Sub
    ''' <summary>
    ''' Costruttore di copia: i carichi sono clonati, i nodi condivisi.
    ''' </summary>
    Public Sub New(ByVal t As Fs2EleTrave)
        MyBase.New(t)
    End Sub
#End Region

#Region "Proprieta'"
    Protected Overrides ReadOnly Property Tipo() As String
        Get
            Return "Trave"
        End Get
    End Property
#End Region

#Region "Analisi statica"
    Protected Overrides Function SpostamentoLocale(ByVal L As Double, ByVal sx0 As Double, ByVal sy0 As Double, ByVal rz0 As Double, _
                                                   ByVal sx1 As Double, ByVal sy1 As Double, ByVal rz1 As Double, _
                                                   ByVal p0 As Double, ByVal p1 As Double, ByVal q0 As Double, ByVal q1 As Double, _
                                                   ByVal x As Double) As G2dVettore
        ' DeformazioneAssialeTrave risolve EA·u'' = p: il carico lungo +x vi entra cambiato di segno.
        Dim s As Double = Sdc.DeformazioneAssialeTrave(L, m_A, m_E, sx0, sx1, -p0, -p1, x)
        Dim t As Double = Sdc.LineaElasticaTrave(L, m_J, m_E, rz0, sy0, rz1, sy1, q0, q1, x)
        Return New G2dVettore(s, t)
    End Function

    Protected Overrides Function SollecitazioniLocali(ByVal L As Double, ByVal sx0 As Double, ByVal sy0 As Double, ByVal rz0 As Double, _
                                                      ByVal sx1 As Double, ByVal sy1 As Double, ByVal rz1 As Double, _
                                                      ByVal p0 As Double, ByVal p1 As Double, ByVal q0 As Double, ByVal q1 As Double, _
                                                      ByVal x As Double) As SdcTernaSol
        Dim n As Double = Sdc.SforzoNormaleTrave(L, m_A, m_E, sx0, sx1, p0, p1, x)
        Dim t As Double = Sdc.SforzoDiTaglioTrave(L, m_J, m_E, rz0, sy0, rz1, sy1, q0, q1, x)
        Dim m As Double = Sdc.MomentoFlettenteTrave(L, m_J, m_E, rz0, sy0, rz1, sy1, q0, q1, x)
        Return New SdcTernaSol(n, t, m)
    End Function

    Protected Overrides Sub RigidezzaLocale(ByVal L As Double, ByVal kl As MatMatrice)
        Dim ea_l, k2, k4, k6, k12 As Double
        Fs2.TerminiRigidezzaTraveLon(L, m_A, m_E, ea_l)
        Fs2.TerminiRigidezzaTraveTraIncInc(L, m_J, m_E, k2, k4, k6, k12)

        kl(0, 0) = ea_l : kl(0, 3) = -ea_l
        kl(3, 0) = -ea_l : kl(3, 3) = ea_l
        kl(1, 1) = k12 : kl(1, 2) = k6 : kl(1, 4) = -k12 : kl(1, 5) = k6
        kl(2, 1) = k6 : kl(2, 2) = k4 : kl(2, 4) = -k6 : kl(2, 5) = k2
        kl(4, 1) = -k12 : kl(4, 2) = -k6 : kl(4, 4) = k12 : kl(4, 5) = -k6
        kl(5, 1) = k6 : kl(5, 2) = k2 : kl(5, 4) = -k6 : kl(5, 5) = k4
    End Sub

    Protected Overrides Sub ForzeNodaliLocali(ByVal L As Double, ByVal p0 As Double, ByVal p1 As Double, ByVal q0 As Double, ByVal q1 As Double, ByVal fl() As Double)
        Fs2.TerminiNotiCarLonTraveIncInc(p0, p1, L, fl(0), fl(3))
        Fs2.TerminiNotiCarTraTraveIncInc(q0, q1, L, fl(1), fl(2), fl(4), fl(5))
    End Sub
#End Region

#Region "Utilita'"
    Public Overrides Function Clone() As Fs2Elemento
        Return New Fs2EleTrave(Me)
    End Function

    Public Overloads Shared Operator =(ByVal a As Fs2EleTrave, ByVal b As Fs2EleTrave) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Overloads Shared Operator <>(ByVal a As Fs2EleTrave, ByVal b As Fs2EleTrave) As Boolean
        Return Not (a = b)
    End Operator

    Public Shared Shadows Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "Fs2EleTrave"
        Else
            Return ns_prefix & ":Fs2EleTrave"
        End If
    End Function
#End Region

End Class
