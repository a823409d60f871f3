''' <summary>
''' Modulo per le unità di misura e la formattazione dei numeri.
''' </summary>
Public Module UMis

#Region "Tipi"

    ''' <summary>
    ''' Dimensione fisica di una grandezza.
    ''' </summary>
    Public Enum Dimensione
        NoDim
        Adimensionale
        Forza
        Momento
    End Enum

    ''' <summary>
    ''' Tipo di conversione fra unità: Nessuno (nessuna conversione), Lineare (per un fattore).
    ''' </summary>
    Public Enum TipoDimensione
        Nessuno
        Lineare
    End Enum

    ''' <summary>
    ''' Unità di misura di una coppia.
    ''' </summary>
    Public Enum UnitaCoppia
        Nm
    End Enum

    ''' <summary>
    ''' Opzioni di formattazione del simbolo dell'unità.
    ''' </summary>
    <Serializable()> _
    Public Class OpzTestoSimbolo
        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Opzioni di formattazione di un numero.
    ''' </summary>
    <Serializable()> _
    Public Class OpzTestoNumero

        ''' <summary>
        ''' Metodo di arrotondamento. CifreSignificativeDecimali: le cifre significative limitano
        ''' solo i decimali, la parte intera resta intera.
        ''' </summary>
        Public Enum MetodoArrotondamento
            CifreSignificativeDecimali
        End Enum

        Private m_arr As MetodoArrotondamento
        Private m_cs As Integer

        Public Sub New()
            m_arr = MetodoArrotondamento.CifreSignificativeDecimali
            m_cs = 4
        End Sub

        ''' <summary>
        ''' Metodo di arrotondamento.
        ''' </summary>
        Public Property Arrotondamento() As MetodoArrotondamento
            Get
                Return m_arr
            End Get
            Set(ByVal value As MetodoArrotondamento)
                m_arr = value
            End Set
        End Property

        ''' <summary>
        ''' Numero di cifre significative.
        ''' </summary>
        Public Property CifreSignificative() As Integer
            Get
                Return m_cs
            End Get
            Set(ByVal value As Integer)
                m_cs = value
            End Set
        End Property

        ''' <summary>
        ''' Testo del numero v arrotondato secondo le opzioni.
        ''' </summary>
        Friend Function Testo(ByVal v As Double) As String
            If Double.IsNaN(v) OrElse Double.IsInfinity(v) OrElse v = 0 Then Return v.ToString()
            ' Cifre della parte intera (0 se |v| < 1: allora contano le cifre dopo gli zeri iniziali).
            Dim ci As Integer = CInt(Math.Floor(Math.Log10(Math.Abs(v)))) + 1
            Dim nd As Integer = Math.Max(0, Math.Min(15, m_cs - ci))
            Return v.ToString("F" & nd.ToString())
        End Function

    End Class

    ''' <summary>
    ''' Opzioni di formattazione di un testo con numero e simbolo dell'unità.
    ''' </summary>
    <Serializable()> _
    Public Class OpzTesto

        ''' <summary>
        ''' Opzioni predefinite.
        ''' </summary>
        Public Shared ReadOnly Predefinito As New OpzTesto

        Private m_sim As OpzTestoSimbolo
        Private m_num As OpzTestoNumero

        Public Sub New()
            m_sim = New OpzTestoSimbolo
            m_num = New OpzTestoNumero
        End Sub

        ''' <summary>
        ''' Opzioni del simbolo dell'unità.
        ''' </summary>
        Public Property OpzioniSimbolo() As OpzTestoSimbolo
            Get
                Return m_sim
            End Get
            Set(ByVal value As OpzTestoSimbolo)
                m_sim = value
            End Set
        End Property

        ''' <summary>
        ''' Opzioni del numero.
        ''' </summary>
        Public Property OpzioniNumero() As OpzTestoNumero
            Get
                Return m_num
            End Get
            Set(ByVal value As OpzTestoNumero)
                m_num = value
            End Set
        End Property

    End Class

#End Region

#Region "Unità per indice"

    ' Unità di forza (indice i1) e di lunghezza (indice i2), con la loro ampiezza in N e in m.
    Private ReadOnly m_forze() As String = {"N", "kN", "MN"}
    Private ReadOnly m_fforze() As Double = {1.0, 1000.0, 1000000.0}
    Private ReadOnly m_lunghezze() As String = {"m", "cm", "mm"}
    Private ReadOnly m_flunghezze() As Double = {1.0, 0.01, 0.001}

    ''' <summary>
    ''' Testo del valore v (in N per la forza, in Nm per il momento) convertito nell'unità scelta
    ''' dagli indici e seguito dal suo simbolo: i1 sceglie l'unità di forza (0 N, 1 kN, 2 MN),
    ''' i2 quella di lunghezza del momento (0 m, 1 cm, 2 mm). Con dimensione NoDim o Adimensionale,
    ''' o tipo Nessuno, il valore resta com'è e non ha simbolo.
    ''' </summary>
    Public Function TestoNumeroDaIndice(ByVal v As Double, ByVal d As Dimensione, ByVal t As TipoDimensione, ByVal i1 As Integer, ByVal i2 As Integer, ByVal opz As OpzTestoNumero) As String
        If opz Is Nothing Then opz = New OpzTestoNumero
        Dim sim As String = String.Empty
        Dim f As Double = 1.0
        Select Case d
            Case Dimensione.Forza
                sim = m_forze(i1)
                f = m_fforze(i1)
            Case Dimensione.Momento
                sim = m_forze(i1) & m_lunghezze(i2)
                f = m_fforze(i1) * m_flunghezze(i2)
        End Select
        If t = TipoDimensione.Nessuno Then f = 1.0 : sim = String.Empty
        Dim s As String = opz.Testo(v / f)
        If sim.Length = 0 Then Return s
        Return s & " " & sim
    End Function

#End Region

End Module
