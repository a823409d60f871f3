Imports System.Xml

''' <summary>
''' Distribuzione statistica normale
''' </summary>
<Serializable()> _
Public NotInheritable Class StatDistribuzioneNormale : Implements IStatDistribuzione, ICloneable, IXmlConvertibile

    '==========================================================================
    '== Metodi statici di calcolo ddelle distribuzioni
    '==========================================================================

    ''' <summary>
    ''' Calcola la densità di probabilità della distribuzione normale
    ''' </summary>
    ''' <param name="med">Media dell'insieme dei dati</param>
    ''' <param name="sqm">Scarto quadratico medio della popolazione</param>
    ''' <param name="x">dato</param>
    ''' <returns>Restituisce la probabilita'</returns>
    Friend Shared Function Densita(ByVal med As Double, ByVal sqm As Double, ByVal x As Double) As Double
        ' sqm must be positive: 0 divides by zero and a negative value gives a negative density.
        ' The constant is 1/√(2π). Example: med 0, sqm 1 and x 0 give 0.3989, while x 1 gives
        ' 0.3989 · e^-0.5 ≈ 0.2420.
        Dim dx As Double = (x - med) / sqm
        Return 0.3989422804014327 / sqm * Math.Exp(-0.5 * dx * dx)
    End Function

    ''' <summary>
    ''' Calcola la distribuzione cumulativa della distribuzione normale
    ''' </summary>
    ''' <param name="med">Media dell'insieme dei dati</param>
    ''' <param name="sqm">Scarto quadratico medio della popolazione</param>
    ''' <param name="x">dato</param>
    ''' <returns>Restituisce la probabilita'</returns>
    Friend Shared Function DistribuzioneCumulativa(ByVal med As Double, ByVal sqm As Double, ByVal x As Double) As Double
        Dim z As Double = (x - med) / sqm
        ' Uses Φ(z) = ½·Erfc(-z/√2), where 0.7071067811865476 is 1/√2. Example: z = 0 gives 0.5,
        ' and z = 1.96 gives about 0.975.
        Return 0.5 * MideVan.MatFunz.Erfc(-0.7071067811865476 * z)
    End Function

    ''' <summary>
    ''' Calcola l'inversa della distribuzione cumulativa 
    ''' </summary>
    ''' <param name="med">Media dell'insieme dei dati</param>
    ''' <param name="sqm">Scarto quadratico medio della popolazione</param>
    ''' <param name="p">Probabilità associata alla distribuzione cumulativa</param>
    ''' <returns>Restituisce la variabile t che compete alla probabilità p</returns>
    Friend Shared Function DistribuzioneCumulativaInversa(ByVal med As Double, ByVal sqm As Double, ByVal p As Double) As Double
        ' The interval is open because the quantile is unbounded at p = 0 and p = 1, which map to
        ' InvErfc arguments 0 and 2.
        If p <= 0 OrElse p >= 1 Then Throw New Exception("bad p in Normaldist")
        ' Inverts the cumulative above. Example: p = 0.5 gives InvErfc(1) = 0 and returns med. p =
        ' 0.975 gives InvErfc(1.95) ≈ -1.386, so the result is med + 1.96·sqm.
        Dim y As Double = -1.4142135623730951 * sqm * MideVan.MatFunz.InvErfc(2.0 * p) + med
        Return y
    End Function

    ''' <summary>
    ''' Calcola la distribuzione cumulativa della distribuzione normale standardizzata
    ''' </summary>
    ''' <param name="z">dato</param>
    ''' <returns>Restituisce la probabilita'</returns>
    Public Shared Function DistribuzioneCumulativaStandard(ByVal z As Double) As Double
        Return DistribuzioneCumulativa(0, 1, z)
    End Function

    ''' <summary>
    ''' Calcola l'inversa della distribuzione cumulativa standardizzata 
    ''' </summary>
    ''' <param name="p">Probabilità associata alla distribuzione cumulativa</param>
    ''' <returns>Restituisce la variabile t che compete alla probabilità p</returns>
    Public Shared Function DistribuzioneCumulativaInversaStandard(ByVal p As Double) As Double
        Return DistribuzioneCumulativaInversa(0, 1, p)
    End Function

    '==========================================================================
    '== Costruttori
    '==========================================================================

    ''' <summary>
    ''' Costruttore standardizzato
    ''' </summary>
    ''' <remarks>Ricade nel caso della normale standard.</remarks>
    Public Sub New()
        Me.New(0, 1)
    End Sub

    ''' <summary>
    ''' Costruttore
    ''' </summary>
    ''' <param name="med">Media</param>
    ''' <param name="sqm">Scarto quadratico medio</param>
    Public Sub New(ByVal med As Double, ByVal sqm As Double)
        m_med = med
        m_sqm = sqm
    End Sub

    ''' <summary>
    ''' Costruttore di copia
    ''' </summary>
    Public Sub New(ByVal s As StatDistribuzioneNormale)
        Me.New(s.m_med, s.m_sqm)
    End Sub


    '==========================================================================
    '== Proprieta' pubbliche
    '==========================================================================

    ''' <summary>
    ''' Permette di leggere o impostare la media
    ''' </summary>
    Public Property Media() As Double
        Get
            Return m_med
        End Get
        Set(ByVal value As Double)
            m_med = value
        End Set
    End Property

    ''' <summary>
    ''' Permette di leggere o impostare lo scarto quadratico medio
    ''' </summary>
    Public Property ScartoQuadraticoMedio() As Double
        Get
            Return m_sqm
        End Get
        Set(ByVal value As Double)
            m_sqm = value
        End Set
    End Property

    '==========================================================================
    '== Metodi pubblici
    '==========================================================================

    Public Function Densita(ByVal x As Double) As Double Implements IStatDistribuzione.Densita
        Return Densita(m_med, m_sqm, x)
    End Function

    Public Function DistribuzioneCumulativa(ByVal x As Double) As Double Implements IStatDistribuzione.DistribuzioneCumulativa
        Return DistribuzioneCumulativa(m_med, m_sqm, x)
    End Function

    Public Function DistribuzioneCumulativaInversa(ByVal p As Double) As Double Implements IStatDistribuzione.DistribuzioneCumulativaInversa
        Return DistribuzioneCumulativaInversa(m_med, m_sqm, p)
    End Function

    '==========================================================================
    '== Metodi di supporto per ICloneable
    '==========================================================================

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' Copia dell'oggetto.
    ''' </summary>
    ''' <returns>Restituisce la copia dell'oggetto.</returns>
    Public Function Clone() As StatDistribuzioneNormale
        ' Every field is a Double, so MemberwiseClone already gives a fully independent copy.
        Return DirectCast(Me.MemberwiseClone(), StatDistribuzioneNormale)
    End Function

    '==========================================================================
    '== Metodi di supporto per XmlConvertibile
    '==========================================================================

    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        ElseIf TypeOf obj Is StatDistribuzioneNormale Then
            Dim x As StatDistribuzioneNormale = DirectCast(obj, StatDistribuzioneNormale)
            ' Exact Double comparison: parameters that differ in the last bit make the objects
            ' unequal.
            If m_med <> x.m_med Then Return False
            If m_sqm <> x.m_sqm Then Return False
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Operator =(ByVal a As StatDistribuzioneNormale, ByVal b As StatDistribuzioneNormale) As Boolean
        ' A Nothing left operand equals only a Nothing right operand.
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator

    Public Shared Operator <>(ByVal a As StatDistribuzioneNormale, ByVal b As StatDistribuzioneNormale) As Boolean
        Return Not (a = b)
    End Operator

    '==========================================================================
    '== Metodi di supporto per IXmlConvertibile
    '==========================================================================

    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("StatDistribuzioneNormale", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        ' XmlConvert formats independently of the current culture, so the attribute reads back the
        ' same on any locale.
        wrt.WriteAttributeString("med", ns_uri, XmlConvert.ToString(m_med))
        wrt.WriteAttributeString("sqm", ns_uri, XmlConvert.ToString(m_sqm))
        wrt.WriteEndElement()
    End Sub

    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "StatDistribuzioneNormale" Then Throw New ErrXmlConvNomeElementoException("StatDistribuzioneNormale", rdr.LocalName)
        ' versione must be the first attribute. Any other first attribute is reported as missing.
        If rdr.MoveToFirstAttribute() = False OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("StatDistribuzioneNormale", "versione")
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("StatDistribuzioneNormale", rdr.Value)
        Dim ver As String = rdr.Value
        ' The remaining attributes may come in any order. Unknown ones are ignored, and a missing
        ' med or sqm keeps its current value.
        Do While rdr.MoveToNextAttribute()
            Dim key As String = rdr.LocalName
            Select Case key
                Case "med" : m_med = XmlConvert.ToDouble(rdr.Value)
                Case "sqm" : m_sqm = XmlConvert.ToDouble(rdr.Value)
            End Select
        Loop
        rdr.Skip()
    End Sub

    ''' <summary>
    ''' Example: prefix "zt" gives "zt:StatDistribuzioneNormale".
    ''' </summary>
    Public Overloads Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "StatDistribuzioneNormale"
        Else
            Return String.Concat(ns_prefix, ":", "StatDistribuzioneNormale")
        End If
    End Function

    '==========================================================================
    '== Campi privati
    '==========================================================================

    Private m_med As Double
    Private m_sqm As Double

End Class


''' <summary>
''' Distribuzione statistica log-normale
''' </summary>
<Serializable()> _
Public NotInheritable Class StatDistribuzioneLogNormale : Implements IStatDistribuzione, ICloneable, IXmlConvertibile

    '==========================================================================
    '== Metodi statici di calcolo delle distribuzioni
    '==========================================================================

    ''' <summary>
    ''' Calcola la densità di probabilità della distribuzione log-normale
    ''' </summary>
    ''' <param name="med">Media dell'insieme dei dati</param>
    ''' <param name="sqm">Scarto quadratico medio della popolazione</param>
    ''' <param name="x">dato</param>
    ''' <returns>Restituisce la probabilita'</returns>
    Friend Shared Function Densita(ByVal med As Double, ByVal sqm As Double, ByVal x As Double) As Double
        ' med and sqm describe ln x, not x: they are the mean and deviation of the logarithm. A
        ' negative x throws, and x = 0 returns 0 before Math.Log, which would give negative
        ' infinity.
        If x < 0 Then Throw New Exception("bad x in Lognormaldist")
        If x = 0 Then Return 0
        Dim dx As Double = (Math.Log(x) - med) / sqm
        ' The normal density of ln x, divided by x for the change of variable. Example: med 0, sqm
        ' 1 and x 1 give ln 1 = 0 and a result of 0.3989.
        Return 0.3989422804014327 / (sqm * x) * Math.Exp(-0.5 * dx * dx)
    End Function

    ''' <summary>
    ''' Calcola la distribuzione cumulativa della distribuzione log-normale
    ''' </summary>
    ''' <param name="med">Media dell'insieme dei dati</param>
    ''' <param name="sqm">Scarto quadratico medio della popolazione</param>
    ''' <param name="x">dato</param>
    ''' <returns>Restituisce la probabilita'</returns>
    Friend Shared Function DistribuzioneCumulativa(ByVal med As Double, ByVal sqm As Double, ByVal x As Double) As Double
        If x < 0 Then Throw New Exception("bad x in Lognormaldist")
        ' 0 is the limit of the cumulative as x approaches 0 from above.
        If x = 0 Then Return 0
        Dim z As Double = (Math.Log(x) - med) / sqm
        Return 0.5 * MideVan.MatFunz.Erfc(-0.7071067811865476 * z)
    End Function

    ''' <summary>
    ''' Calcola l'inversa della distribuzione cumulativa 
    ''' </summary>
    ''' <param name="med">Media dell'insieme dei dati</param>
    ''' <param name="sqm">Scarto quadratico medio della popolazione</param>
    ''' <param name="p">Probabilità associata alla distribuzione cumulativa</param>
    ''' <returns>Restituisce la variabile t che compete alla probabilità p</returns>
    Friend Shared Function DistribuzioneCumulativaInversa(ByVal med As Double, ByVal sqm As Double, ByVal p As Double) As Double
        If p <= 0 OrElse p >= 1 Then Throw New Exception("bad p in Lognormaldist")
        ' The exponential of the normal quantile of ln x. With med 0 and sqm 1, p = 0.5 returns
        ' e^0 = 1, the median, and p = 0.975 returns e^1.96 ≈ 7.10.
        Dim x As Double = Math.Exp(-1.4142135623730951 * sqm * MideVan.MatFunz.InvErfc(2.0 * p) + med)
        Return x
    End Function

    '==========================================================================
    '== Costruttori
    '==========================================================================

    ''' <summary>
    ''' Costruttore standardizzato
    ''' </summary>
    ''' <remarks>Ricade nel caso della normale standard.</remarks>
    Public Sub New()
        ' The logarithm then has mean 0 and deviation 1. The mean of x itself is e^0.5, not 0.
        Me.New(0, 1)
    End Sub

    ''' <summary>
    ''' Costruttore
    ''' </summary>
    ''' <param name="med">Media</param>
    ''' <param name="sqm">Scarto quadratico medio</param>
    Public Sub New(ByVal med As Double, ByVal sqm As Double)
        m_med = med
        m_sqm = sqm
    End Sub

    ''' <summary>
    ''' Costruttore di copia
    ''' </summary>
    Public Sub New(ByVal s As StatDistribuzioneLogNormale)
        Me.New(s.m_med, s.m_sqm)
    End Sub

    '==========================================================================
    '== Proprieta' pubbliche
    '==========================================================================

    ''' <summary>
    ''' Permette di leggere o impostare la media
    ''' </summary>
    Public Property Media() As Double
        Get
            Return m_med
        End Get
        Set(ByVal value As Double)
            m_med = value
        End Set
    End Property

    ''' <summary>
    ''' Permette di leggere o impostare lo scarto quadratico medio
    ''' </summary>
    Public Property ScartoQuadraticoMedio() As Double
        Get
            Return m_sqm
        End Get
        Set(ByVal value As Double)
            m_sqm = value
        End Set
    End Property

    '==========================================================================
    '== Metodi pubblici
    '==========================================================================

    Public Function Densita(ByVal x As Double) As Double Implements IStatDistribuzione.Densita
        Return Densita(m_med, m_sqm, x)
    End Function

    Public Function DistribuzioneCumulativa(ByVal x As Double) As Double Implements IStatDistribuzione.DistribuzioneCumulativa
        Return DistribuzioneCumulativa(m_med, m_sqm, x)
    End Function

    Public Function DistribuzioneCumulativaInversa(ByVal p As Double) As Double Implements IStatDistribuzione.DistribuzioneCumulativaInversa
        Return DistribuzioneCumulativaInversa(m_med, m_sqm, p)
    End Function

    '==========================================================================
    '== Metodi di supporto per ICloneable
    '==========================================================================

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' Copia dell'oggetto.
    ''' </summary>
    ''' <returns>Restituisce la copia dell'oggetto.</returns>
    Public Function Clone() As StatDistribuzioneLogNormale
        ' Every field is a Double, so MemberwiseClone already gives a fully independent copy.
        Return DirectCast(Me.MemberwiseClone(), StatDistribuzioneLogNormale)
    End Function

    '==========================================================================
    '== Metodi di supporto per XmlConvertibile
    '==========================================================================

    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        ElseIf TypeOf obj Is StatDistribuzioneLogNormale Then
            Dim x As StatDistribuzioneLogNormale = DirectCast(obj, StatDistribuzioneLogNormale)
            ' Exact Double comparison, as in the normal distribution.
            If m_med <> x.m_med Then Return False
            If m_sqm <> x.m_sqm Then Return False
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Operator =(ByVal a As StatDistribuzioneLogNormale, ByVal b As StatDistribuzioneLogNormale) As Boolean
        ' A Nothing left operand equals only a Nothing right operand.
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator

    Public Shared Operator <>(ByVal a As StatDistribuzioneLogNormale, ByVal b As StatDistribuzioneLogNormale) As Boolean
        Return Not (a = b)
    End Operator

    '==========================================================================
    '== Metodi di supporto per IXmlConvertibile
    '==========================================================================


    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("StatDistribuzioneLogNormale", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("med", ns_uri, XmlConvert.ToString(m_med))
        wrt.WriteAttributeString("sqm", ns_uri, XmlConvert.ToString(m_sqm))
        wrt.WriteEndElement()
    End Sub

    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "StatDistribuzioneLogNormale" Then Throw New ErrXmlConvNomeElementoException("StatDistribuzioneLogNormale", rdr.LocalName)
        If rdr.MoveToFirstAttribute() = False OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("StatDistribuzioneLogNormale", "versione")
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("StatDistribuzioneLogNormale", rdr.Value)
        Dim ver As String = rdr.Value
        ' The remaining attributes may come in any order. Unknown ones are ignored, and a missing
        ' med or sqm keeps its current value.
        Do While rdr.MoveToNextAttribute()
            Dim key As String = rdr.LocalName
            Select Case key
                Case "med" : m_med = XmlConvert.ToDouble(rdr.Value)
                Case "sqm" : m_sqm = XmlConvert.ToDouble(rdr.Value)
            End Select
        Loop
        rdr.Skip()
    End Sub

    Public Overloads Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "StatDistribuzioneLogNormale"
        Else
            Return String.Concat(ns_prefix, ":", "StatDistribuzioneLogNormale")
        End If
    End Function

    '==========================================================================
    '== Campi privati
    '==========================================================================

    Private m_med As Double
    Private m_sqm As Double

End Class

''' <summary>
''' Distribuzione statistica t student
''' </summary>
<Serializable()> _
Public NotInheritable Class StatDistribuzioneStudentT : Implements IStatDistribuzione, ICloneable, IXmlConvertibile

    '==========================================================================
    '== Metodi statici di calcolo delle distribuzioni
    '==========================================================================

    ''' <summary>
    ''' Calcola la densità di probabilità della distribuzione t-student
    ''' </summary>
    ''' <param name="med">Media dell'insieme dei dati</param>
    ''' <param name="sqm">Scarto quadratico medio della popolazione</param>
    ''' <param name="n">Gradi di libertà della distribuzione</param>
    ''' <param name="t">dato</param>
    ''' <returns>Restituisce la probabilita'</returns>
    ''' <remarks>Interno solo al modulo</remarks>
    Friend Shared Function Densita(ByVal med As Double, ByVal sqm As Double, ByVal n As Double, ByVal t As Double) As Double
        Dim aa, bb As Double
        bb = 0.5 * (n + 1)
        ' aa enters Exp as a log-scale term, so the ratio of the two gamma factors is formed from
        ' a difference of GammLn values and exponentiated once, together with the power term.
        aa = MideVan.MatFunz.GammLn(bb) - MideVan.MatFunz.GammLn(0.5 * n)
        Dim x As Double = (t - med) / sqm
        ' n and sqm must be positive, since both are divisors. Example: n 1, med 0, sqm 1 and t 0
        ' give 1/π ≈ 0.318, the peak of the Cauchy case.
        Return (Math.Exp(-(bb) * Math.Log(1.0 + x * x / n) + aa) / (Math.Sqrt(Math.PI * n) * (sqm)))
    End Function

    ''' <summary>
    ''' Calcola la funzione di distribuzione cumulativa della distribuzione t-student
    ''' </summary>
    ''' <param name="med">Media dell'insieme dei dati</param>
    ''' <param name="sqm">Scarto quadratico medio della popolazione</param>
    ''' <param name="n">Gradi di libertà della distribuzione</param>
    ''' <param name="t">dato</param>
    ''' <returns>Restituisce la probabilita'</returns>
    ''' <remarks>Interno solo al modulo</remarks>
    Friend Shared Function DistribuzioneCumulativa(ByVal med As Double, ByVal sqm As Double, ByVal n As Double, ByVal t As Double) As Double
        Dim x, prb As Double
        x = (t - med) / sqm
        ' BetaI with last argument n/(n + x²) gives the probability that |T| ≥ |x|, and halving it
        ' gives one tail. Example: t = med makes x = 0, so the last argument is 1, prb is 0.5, and
        ' 0.5 is returned.
        prb = 0.5 * MideVan.MatFunz.BetaI(0.5 * n, 0.5, n / (n + x * x))
        ' The tail is chosen by comparing t with med. This matches the sign of x only while sqm is
        ' positive.
        If t >= med Then
            Return (1.0 - prb)
        Else
            Return prb
        End If
    End Function

    ''' <summary>
    ''' Calcola la funzione di densità cumulativa inversa della distribuzione t-student
    ''' </summary>
    ''' <param name="med">Media dell'insieme dei dati</param>
    ''' <param name="sqm">Scarto quadratico medio della popolazione</param>
    ''' <param name="n">Gradi di libertà della distribuzione</param>
    ''' <param name="p">Livello di confidenza della distribuzione</param>
    ''' <returns>Restituisce la probabilita'</returns>
    ''' <remarks>Interno solo al modulo</remarks>
    Friend Shared Function DistribuzioneCumulativaInversa(ByVal med As Double, ByVal sqm As Double, ByVal n As Double, ByVal p As Double) As Double
        ' The interval is open because the quantile is unbounded at p = 0 and p = 1.
        If p <= 0 OrElse p >= 1 Then Throw New Exception("bad p in Studentdist")
        ' Works on the smaller tail, 2·min(p, 1 - p), and restores the sign below. InvBetaI takes
        ' the probability first, while BetaI takes it last.
        Dim x As Double = MideVan.MatFunz.InvBetaI(2.0 * Math.Min(p, 1.0 - p), 0.5 * n, 0.5)
        ' Inverts x = n/(n + t²) to give t = √(n(1 - x)/x), scaled by sqm. p = 0.5 gives x = 1, t
        ' = 0 and returns med.
        x = sqm * Math.Sqrt(n * (1.0 - x) / x)
        Return If(p >= 0.5, med + x, med - x)
    End Function

    ''' <summary>
    ''' Calcola la funzione di distribuzione cumulativa della distribuzione t-student standardizzata
    ''' </summary>
    ''' <param name="n">Numero di gradi di libertà della distribuzione</param>
    ''' <param name="t">Variabile</param>
    ''' <returns>Restituisce la distribuzione</returns>
    Public Shared Function DistribuzioneCumulativaStandardDueCode(ByVal n As Double, ByVal t As Double) As Double
        ' Two-tailed: returns the probability that |T| ≤ t for the standard distribution, so t
        ' must be non-negative. t = 0 gives 0.
        If t < 0 Then Throw New Exception("bad t in Studentdist")
        Return 1.0 - MideVan.MatFunz.BetaI(0.5 * n, 0.5, n / (n + t * t))
    End Function

    ''' <summary>
    ''' Calcola la funzione di densità cumulativa inversa della distribuzione t-student
    ''' </summary>
    ''' <param name="n">Gradi di libertà della distribuzione</param>
    ''' <param name="p">Livello di confidenza della distribuzione</param>
    ''' <returns>Restituisce il valore limite.</returns>
    Public Shared Function DistribuzioneCumulativaInversaStandardDueCode(ByVal n As Double, ByVal p As Double) As Double
        If p <= 0 OrElse p >= 1 Then Throw New Exception("bad p in Studentdist")
        ' p is the two-sided confidence level, and 1 - p is split over both tails. Example: n 10
        ' and p 0.95 give about 2.228.
        Dim x As Double = MideVan.MatFunz.InvBetaI(1.0 - p, 0.5 * n, 0.5)
        Return Math.Sqrt(n * (1.0 - x) / x)
    End Function

    '==========================================================================
    '== Costruttori
    '==========================================================================

    ''' <summary>
    ''' Costruttore standardizzato
    ''' </summary>
    ''' <remarks>Ricade nel caso della normale standard.</remarks>
    Public Sub New()
        ' One degree of freedom, the Cauchy case.
        Me.New(0, 1, 1)
    End Sub

    ''' <summary>
    ''' Costruttore
    ''' </summary>
    ''' <param name="med">Media</param>
    ''' <param name="sqm">Scarto quadratico medio</param>
    ''' <param name="n">Grado di libertà</param>
    Public Sub New(ByVal med As Double, ByVal sqm As Double, ByVal n As Double)
        m_med = med
        m_sqm = sqm
        ' n is a Double, so non-integer degrees of freedom are accepted. It must be positive,
        ' since every formula divides by it.
        m_n = n
    End Sub

    ''' <summary>
    ''' Costruttore di copia
    ''' </summary>
    Public Sub New(ByVal s As StatDistribuzioneStudentT)
        Me.New(s.m_med, s.m_sqm, s.m_n)
    End Sub

    '==========================================================================
    '== Proprieta' pubbliche
    '==========================================================================

    ''' <summary>
    ''' Permette di leggere o impostare la media
    ''' </summary>
    Public Property Media() As Double
        Get
            Return m_med
        End Get
        Set(ByVal value As Double)
            m_med = value
        End Set
    End Property

    ''' <summary>
    ''' Permette di leggere o impostare lo scarto quadratico medio
    ''' </summary>
    Public Property ScartoQuadraticoMedio() As Double
        Get
            Return m_sqm
        End Get
        Set(ByVal value As Double)
            m_sqm = value
        End Set
    End Property

    ''' <summary>
    ''' Permette di leggere o impostare i gradi di libertà
    ''' </summary>
    Public Property GradiDiLiberta() As Double
        Get
            Return m_n
        End Get
        Set(ByVal value As Double)
            m_n = value
        End Set
    End Property

    '==========================================================================
    '== Metodi pubblici
    '==========================================================================

    Public Function Densita(ByVal t As Double) As Double Implements IStatDistribuzione.Densita
        Return Densita(m_med, m_sqm, m_n, t)
    End Function

    Public Function DistribuzioneCumulativa(ByVal t As Double) As Double Implements IStatDistribuzione.DistribuzioneCumulativa
        Return DistribuzioneCumulativa(m_med, m_sqm, m_n, t)
    End Function

    Public Function DistribuzioneCumulativaInversa(ByVal p As Double) As Double Implements IStatDistribuzione.DistribuzioneCumulativaInversa
        Return DistribuzioneCumulativaInversa(m_med, m_sqm, m_n, p)
    End Function

    '==========================================================================
    '== Metodi di supporto per ICloneable
    '==========================================================================

    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' Copia dell'oggetto.
    ''' </summary>
    ''' <returns>Restituisce la copia dell'oggetto.</returns>
    Public Function Clone() As StatDistribuzioneStudentT
        ' Every field is a Double, so MemberwiseClone already gives a fully independent copy.
        Return DirectCast(Me.MemberwiseClone(), StatDistribuzioneStudentT)
    End Function

    '==========================================================================
    '== Metodi di supporto per XmlConvertibile
    '==========================================================================

    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        ElseIf TypeOf obj Is StatDistribuzioneStudentT Then
            Dim x As StatDistribuzioneStudentT = DirectCast(obj, StatDistribuzioneStudentT)
            If m_med <> x.m_med Then Return False
            If m_sqm <> x.m_sqm Then Return False
            ' Exact Double comparison on all three parameters.
            If m_n <> x.m_n Then Return False
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Operator =(ByVal a As StatDistribuzioneStudentT, ByVal b As StatDistribuzioneStudentT) As Boolean
        ' A Nothing left operand equals only a Nothing right operand.
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator

    Public Shared Operator <>(ByVal a As StatDistribuzioneStudentT, ByVal b As StatDistribuzioneStudentT) As Boolean
        Return Not (a = b)
    End Operator

    '==========================================================================
    '== Metodi di supporto per IXmlConvertibile
    '==========================================================================


    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("StatDistribuzioneStudentT", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("med", ns_uri, XmlConvert.ToString(m_med))
        wrt.WriteAttributeString("sqm", ns_uri, XmlConvert.ToString(m_sqm))
        ' The degrees of freedom are stored too, so a read restores all three parameters.
        wrt.WriteAttributeString("n", ns_uri, XmlConvert.ToString(m_n))
        wrt.WriteEndElement()
    End Sub

    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "StatDistribuzioneStudentT" Then Throw New ErrXmlConvNomeElementoException("StatDistribuzioneStudentT", rdr.LocalName)
        If rdr.MoveToFirstAttribute() = False OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("StatDistribuzioneStudentT", "versione")
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("StatDistribuzioneStudentT", rdr.Value)
        Dim ver As String = rdr.Value
        ' The remaining attributes may come in any order. Unknown ones are ignored, and a missing
        ' med, sqm or n keeps its current value.
        Do While rdr.MoveToNextAttribute()
            Dim key As String = rdr.LocalName
            Select Case key
                Case "med" : m_med = XmlConvert.ToDouble(rdr.Value)
                Case "sqm" : m_sqm = XmlConvert.ToDouble(rdr.Value)
                Case "n" : m_n = XmlConvert.ToDouble(rdr.Value)
            End Select
        Loop
        rdr.Skip()
    End Sub

    ''' <summary>
    ''' Example: prefix "zt" gives "zt:StatDistribuzioneStudentT".
    ''' </summary>
    Public Overloads Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "StatDistribuzioneStudentT"
        Else
            Return String.Concat(ns_prefix, ":", "StatDistribuzioneStudentT")
        End If
    End Function

    '==========================================================================
    '== Campi privati
    '==========================================================================

    Private m_n As Double
    Private m_med As Double
    Private m_sqm As Double

End Class
