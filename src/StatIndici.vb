Imports System.IO
Imports System.Xml

''' <summary>
''' Classe che definisce gli indici statistici per un insieme di dati.  
''' </summary>
Public NotInheritable Class StatIndici
    Implements ICloneable, IXmlConvertibile, IBinConvertibile

    '======================================================================
    '== Costruttori
    '======================================================================

    Public Sub New()
        m_aov = New Double() {}
        m_pos = New StatIndiciPosizione()
        m_var = New StatIndiciVariabilita()
        m_for = New StatIndiciForma()
    End Sub

    ''' <summary>
    ''' Costruttore di copia
    ''' </summary>
    Public Sub New(ByVal o As StatIndici)
        m_aov = CType(o.m_aov.Clone(), Double())
        m_pos = New StatIndiciPosizione(o.m_pos)
        m_var = New StatIndiciVariabilita(o.m_var)
        m_for = New StatIndiciForma(o.m_for)
    End Sub

    '====================================================================== 
    '== Proprietà
    '======================================================================

    Public ReadOnly Property Numerosita() As Integer
        Get
            ' 0 for a new instance.
            Return m_aov.Length
        End Get
    End Property

    ''' <summary>
    ''' Restituisce il campione ordinato
    ''' </summary>
    Public ReadOnly Property CampioneOrdinato() As IList(Of Double)
        Get
            ' This is the internal array itself, not a copy. Writes through the list change the
            ' stored sample without recomputing the indices, and Add or Remove throw because an
            ' array has a fixed size.
            Return m_aov
        End Get
    End Property

    Public ReadOnly Property IndiciPosizione() As StatIndiciPosizione
        Get
            Return m_pos
        End Get
    End Property

    Public ReadOnly Property IndiciVariabilita() As StatIndiciVariabilita
        Get
            Return m_var
        End Get
    End Property

    Public ReadOnly Property IndiciForma() As StatIndiciForma
        Get
            Return m_for
        End Get
    End Property

    '======================================================================
    '== Metodi pubblici
    '======================================================================

    ''' <summary>
    ''' Metodo per inizializzare gli indici statistici con i dati forniti dal chiamante.
    ''' </summary>
    ''' <param name="f">Lista dei dati (da 0 a n-1)</param>
    ''' <param name="i0">Indice minimo (compreso) dei dati su cui eseguire l'analisi.</param>
    ''' <param name="i1">Indice massimo (compreso) dei dati su cui eseguire l'analisi.</param>
    Public Function Calcola(ByVal f As IList(Of Double), ByVal i0 As Integer, ByVal i1 As Integer) As Double

        'Inizializza variabili
        m_pos = New StatIndiciPosizione()
        m_var = New StatIndiciVariabilita()
        m_for = New StatIndiciForma()
        Dim s As Double

        'Trasferisce gli elementi dalla lista all'array
        Dim n As Integer = i1 - i0 + 1
        ' An empty or inverted range (i1 < i0) skips the calculation, so the position, variability
        ' and shape indices stay as the freshly constructed objects above.
        If n > 0 Then
            ' The copy is sorted below before the private Calcola runs, because that method reads
            ' the minimum, maximum and median from array positions.
            m_aov = Stat.CreaArray(f, i0, i1)

            'Controlla che vi siano dei dati validi
            If m_aov.Length > 0 Then

                'Ordina gli elementi in modo ascendente
                Array.Sort(m_aov)

                'Calcola gli indici 
                Me.Calcola()
            End If
        End If

        Return s
    End Function

    ''' <summary>
    ''' Metodo per inizializzare gli indici statistici con i dati forniti dal chiamante.
    ''' </summary>
    ''' <param name="f">Delegato che restituisce il dato iesimo (da 0 a n-1)</param>
    ''' <param name="i0">Indice minimo (compreso) dei dati su cui eseguire l'analisi.</param>
    ''' <param name="i1">Indice massimo (compreso) dei dati su cui eseguire l'analisi.</param>
    Public Sub Calcola(ByVal f As Func(Of Integer, Double), ByVal i0 As Integer, ByVal i1 As Integer)

        'Inizializza variabili
        m_pos = New StatIndiciPosizione()
        m_var = New StatIndiciVariabilita()
        m_for = New StatIndiciForma()

        'Trasferisce gli elementi dal delegato all'array
        Dim n As Integer = i1 - i0 + 1
        If n > 0 Then
            ' The length of the resulting array is checked below, not n. The private Calcola reads
            ' element 0 and must not run on an empty array.
            m_aov = Stat.CreaArray(f, i0, i1)

            'Controlla che vi siano dei dati validi
            If m_aov.Length > 0 Then

                'Ordina gli elementi in modo ascendente
                Array.Sort(m_aov)

                'Calcola gli indici 
                Me.Calcola()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Metodo per inizializzare gli indici statistici con i dati forniti dal chiamante.
    ''' </summary>
    ''' <param name="f">Delegato che restituisce la coppia (valido, dato) iesimo (da 0 a n-1)</param>
    ''' <param name="i0">Indice minimo (compreso) dei dati su cui eseguire l'analisi.</param>
    ''' <param name="i1">Indice massimo (compreso) dei dati su cui eseguire l'analisi.</param>
    Public Sub Calcola(ByVal f As Func(Of Integer, GenCoppiaStr(Of Boolean, Double)), ByVal i0 As Integer, ByVal i1 As Integer)

        'Inizializza variabili
        m_pos = New StatIndiciPosizione()
        m_var = New StatIndiciVariabilita()
        m_for = New StatIndiciForma()

        'Trasferisce gli elementi dal delegato all'array
        Dim n As Integer = i1 - i0 + 1
        If n > 0 Then
            ' The delegate yields (valid, value) pairs. The length of the resulting array, not n,
            ' decides below whether any indices are computed.
            m_aov = Stat.CreaArray(f, i0, i1)

            'Controlla che vi siano dei dati validi
            If m_aov.Length > 0 Then

                'Ordina gli elementi in modo ascendente
                Array.Sort(m_aov)

                'Calcola gli indici 
                Me.Calcola()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Metodo per raggruppare i dati dell'insieme in classi
    ''' </summary>
    ''' <param name="ac">Coppire numerica positiva che definisce l'ampiezza di una classe.
    ''' Il valore deve essere sufficiente a non creare un numero di classi esagerato.
    ''' </param>
    ''' <param name="ecv">Se True il centro delle classi coincide con un valore dell'insieme.
    ''' Se False il confine tra due classi coincide con un elemento dell'insieme (o comunque
    ''' con un valore reale nella classe successiva). </param>
    ''' <returns>Restituisce un array di oggetti StatClasse</returns>
    Public Function Raggruppa(ByVal ac As Double, ByVal ecv As Boolean) As StatClasse()
        Return Stat.Raggruppa(m_aov, ac, ecv)
    End Function

    ''' <summary>
    ''' Metodo per raggruppare i dati dell'insieme in classi
    ''' </summary>
    ''' <param name="xmin">Valore minimo dell'insieme determinato automaticamente tramite 
    ''' la stima della variabilità.</param>
    ''' <param name="xmax">Valore massimo dell'insieme determinato automaticamente tramite 
    ''' la stima della variabilità.</param>
    ''' <param name="ncl">Numero preferibile di classi. A seconda delle riscrizioni 
    ''' numeriche, il numero effettivo può essere leggermente diverso.</param>
    ''' <returns>Restituisce un array di oggetti StatClasse</returns>
    Public Function Raggruppa(ByVal xmin As Double, ByVal xmax As Double, ByVal ncl As Integer) As StatClasse()
        Return Stat.Raggruppa(m_aov, xmin, xmax, ncl)
    End Function

    ''' <summary>
    ''' Calcola e resitutisce il percentile p-iesimo di un insieme di dati.
    ''' </summary>
    ''' <param name="p">Ordine del percentile (fra 0 e 1)</param>
    ''' <returns>Restituisce il valore del percentile</returns>
    Public Function CalcolaPercentile(ByVal p As Double) As Double
        Return Stat.CalcolaPercentile(m_aov, p, 0, m_aov.Length - 1)
    End Function

    ''' <summary>
    ''' Metodo per standardizzare i valori dell'insieme
    ''' </summary>
    ''' <param name="f">Delegato che restituisce il dato iesimo (da 0 a n-1)</param>
    ''' <param name="i0">Indice minimo (compreso) dei dati su cui eseguire l'analisi.</param>
    ''' <param name="i1">Indice massimo (compreso) dei dati su cui eseguire l'analisi.</param>
    Public Function Standardizza(ByVal f As Func(Of Integer, Double), ByVal i0 As Integer, ByVal i1 As Integer) As Double()
        ' Uses the mean and population deviation from the last Calcola. The values read here are
        ' not sorted and need not be the range that produced the indices. Example: mean 10,
        ' deviation 2 and value 14 give (14 - 10) / 2 = 2.
        Dim a() As Double = Stat.CreaArray(f, i0, i1)
        For i As Integer = 0 To a.Length - 1
            Dim x As Double = a(i) - m_pos.MediaAritmetica
            ' With a constant sample the deviation is 0, so each result follows Double division by
            ' zero: NaN for a value equal to the mean, infinity otherwise.
            a(i) = x / m_var.ScartoQuadraticoMedioN
        Next
        Return a
    End Function

    '======================================================================
    '== Metodi privati chiamabili solo internamente o tramite interfaccia
    '======================================================================

    ''' <summary>
    ''' Metodo privato per calcolare gli indici
    ''' </summary>
    ''' <remarks>Il calcolo é eseguito sull'array ordinato dei dati validi</remarks>
    Private Sub Calcola()

        'Assegna variabili
        Dim n As Integer = m_aov.Length

        'Indici di posizione
        m_pos.Minimo = m_aov(0)
        ' Assumes m_aov is non-empty and sorted in ascending order. The minimum came from position
        ' 0 and the maximum comes from position n - 1, so an unsorted array would give wrong
        ' extremes and a wrong median.
        m_pos.Massimo = m_aov(n - 1)

        ' Sum and product are built in one pass starting from element 0. A zero value makes the
        ' geometric mean 0. A negative product with n > 1 gives NaN, since Math.Pow of a negative
        ' base with a fractional exponent is NaN.
        m_pos.MediaAritmetica = m_aov(0)
        m_pos.MediaGeometrica = m_aov(0)
        For i As Integer = 1 To n - 1
            m_pos.MediaAritmetica += m_aov(i)
            m_pos.MediaGeometrica *= m_aov(i)
        Next i
        m_pos.MediaAritmetica /= n
        m_pos.MediaGeometrica = Math.Pow(m_pos.MediaGeometrica, 1.0 / n)

        m_pos.Mediana = Stat.CalcolaMediana(m_aov, 0, n - 1)

        ' A single value is its own mode, so CalcolaModa is only called with at least two values.
        If n = 1 Then
            m_pos.Moda = m_aov(0)
        Else
            ' The delegate reads the sorted array, so CalcolaModa receives the values in ascending
            ' order.
            Dim f As Func(Of Integer, Double) = Function(i As Integer) (m_aov(i))
            m_pos.Moda = Stat.CalcolaModa(f, 0, n - 1)
        End If

        'Indici di variabilita'
        m_var.Devianza = 0
        ' Sum of squared deviations from the mean. Example: 2, 4, 6 has mean 4 and Devianza 4 + 0
        ' + 4 = 8, so VarianzaN = 8 / 3 ≈ 2.667 and VarianzaN1 = 8 / 2 = 4.
        For i As Integer = 0 To n - 1
            Dim x As Double = m_aov(i) - m_pos.MediaAritmetica
            m_var.Devianza += x * x
        Next i
        m_var.VarianzaN = m_var.Devianza / n
        ' With one value the n - 1 denominator would be zero. VarianzaN1, and with it
        ' ScartoQuadraticoMedioN1, is set to 0 instead.
        If n > 1 Then
            m_var.VarianzaN1 = m_var.Devianza / (n - 1)
        Else
            m_var.VarianzaN1 = 0
        End If
        m_var.ScartoQuadraticoMedioN = Math.Sqrt(m_var.VarianzaN)
        m_var.ScartoQuadraticoMedioN1 = Math.Sqrt(m_var.VarianzaN1)

        m_var.ScostamentoSempliceDallaMedia = 0
        m_var.ScostamentoSempliceDallaMediana = 0
        ' Mean absolute deviation, taken once from the mean and once from the median, both divided
        ' by n.
        For i As Integer = 0 To n - 1
            Dim x As Double = Math.Abs(m_aov(i) - m_pos.MediaAritmetica)
            m_var.ScostamentoSempliceDallaMedia += x
            x = Math.Abs(m_aov(i) - m_pos.Mediana)
            m_var.ScostamentoSempliceDallaMediana += x
        Next i
        m_var.ScostamentoSempliceDallaMedia /= n
        m_var.ScostamentoSempliceDallaMediana /= n

        m_var.CoefficienteDiVariazione = 0
        ' Expressed as a percentage of the absolute mean. Example: deviation 2 and mean -10 give
        ' 20. A zero mean leaves the value at 0.
        If m_pos.MediaAritmetica <> 0 Then
            m_var.CoefficienteDiVariazione = 100 * m_var.ScartoQuadraticoMedioN / Math.Abs(m_pos.MediaAritmetica)
        End If

        'Indici di forma
        m_for.IndiceAsimmetriaNormalizzato = 0
        ' Mean minus median over the population deviation, left at 0 when all values are equal.
        ' Example: 1, 2, 6 has mean 3, median 2 and deviation √(14/3) ≈ 2.160, giving ≈ 0.463.
        If m_var.ScartoQuadraticoMedioN > 0 Then m_for.IndiceAsimmetriaNormalizzato = (m_pos.MediaAritmetica - m_pos.Mediana) / m_var.ScartoQuadraticoMedioN

        m_for.IndiceAsimmetriaFisher = 0
        m_for.IndiceCurtosiPearson = 0
        ' Third and fourth moments of the standardised values, each divided by n. The kurtosis is
        ' not reduced by 3, so a normal sample gives about 3. Both stay 0 for a constant sample.
        If m_var.ScartoQuadraticoMedioN > 0 Then
            For i As Integer = 0 To n - 1
                Dim x As Double = (m_aov(i) - m_pos.MediaAritmetica) / m_var.ScartoQuadraticoMedioN
                m_for.IndiceAsimmetriaFisher += x * x * x
                m_for.IndiceCurtosiPearson += x * x * x * x
            Next i
            m_for.IndiceAsimmetriaFisher /= n
            m_for.IndiceCurtosiPearson /= n
        End If
    End Sub

    '======================================================================
    '== IClone
    '======================================================================

    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' Metodo per creare una copia dell'oggetto
    ''' </summary>
    Public Function Clone() As StatIndici
        ' MemberwiseClone alone would share the sample array and the three index objects with the
        ' original. Each one is replaced below so the copy can change independently.
        Dim x As StatIndici = DirectCast(Me.MemberwiseClone(), StatIndici)
        ' For an empty sample, ReDim to index -1 yields a zero-length array.
        ReDim x.m_aov(m_aov.Length - 1)
        For i As Integer = 0 To m_aov.Length - 1
            x.m_aov(i) = m_aov(i)
        Next i
        x.m_pos = m_pos.Clone()
        x.m_var = m_var.Clone()
        x.m_for = m_for.Clone()
        Return x
    End Function

    '======================================================================
    '== Metodi di supporto per XmlConvertibile
    '======================================================================

    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        Else
            If TypeOf obj Is StatIndici Then
                Dim x As StatIndici = DirectCast(obj, StatIndici)
                ' The samples are compared element by element with exact Double equality. A NaN in
                ' either sample makes the objects unequal, since NaN never equals itself.
                If m_aov.Length = x.m_aov.Length Then
                    For i As Integer = 0 To m_aov.Length - 1
                        If m_aov(i) <> x.m_aov(i) Then
                            Return False
                        End If
                    Next
                Else
                    Return False
                End If
                ' Object.Equals handles a Nothing on either side before it delegates to the index
                ' object's own Equals.
                If Not Object.Equals(m_pos, x.m_pos) Then Return False
                If Not Object.Equals(m_var, x.m_var) Then Return False
                If Not Object.Equals(m_for, x.m_for) Then Return False
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Operatore di uguaglianza
    ''' </summary>
    Public Shared Operator =(ByVal a As StatIndici, ByVal b As StatIndici) As Boolean
        ' A Nothing left operand equals only a Nothing right operand, so Nothing <> Nothing is
        ' False.
        If a Is Nothing Then
            Return b Is Nothing
        Else
            Return a.Equals(b)
        End If
    End Operator

    ''' <summary>
    ''' Operatore di disuguaglianza
    ''' </summary>
    Public Shared Operator <>(ByVal a As StatIndici, ByVal b As StatIndici) As Boolean
        Return Not (a = b)
    End Operator

    '======================================================================
    '== Metodi di supporto per IXmlConvertibile
    '======================================================================

    ''' <summary>
    ''' Metodo di supporto per la conversione in xml
    ''' </summary>
    ''' <param name="wrt">XmlWriter su cui scrivere</param>
    ''' <param name="ns_uri">Namespace relativo all'uri</param>
    Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        ' The children are written in the order sample, position, variability, shape.
        ' ConvertiDaXml reads them in this order without checking their names.
        wrt.WriteStartElement("StatIndici", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        Dim x() As Double = m_aov
        XmlConv.XmlArrayDoubleSalva(wrt, ns_uri, x)
        m_pos.ConvertiInXml(wrt, ns_uri)
        m_var.ConvertiInXml(wrt, ns_uri)
        m_for.ConvertiInXml(wrt, ns_uri)
        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Metodo di supporto per la conversione da xml
    ''' </summary>
    ''' <param name="rdr">XmlReader da cui leggere</param>
    ''' <param name="ns_uri">Namespace relativo all'uri</param>
    Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        Dim prof As Integer
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "StatIndici" Then Throw New ErrXmlConvNomeElementoException("StatIndici", rdr.LocalName)
        ' versione must be the first attribute. Any other first attribute is reported as missing.
        If rdr.MoveToFirstAttribute() = False OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("StatIndici", "versione")
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("StatIndici", rdr.Value)
        rdr.MoveToElement()
        prof = rdr.Depth
        rdr.Read()
        ' An element with no content returns here with every field unchanged.
        If rdr.Depth <= prof Then Return
        Do
            If rdr.NodeType = XmlNodeType.Element Then
                Dim x() As Double = XmlConv.XmlArrayDoubleLeggi(rdr, ns_uri)
                m_aov = x
                ' Text, comments and end tags between children are passed over. If the reader
                ' leaves the element before the next child, the remaining index objects keep their
                ' current values.
                Do Until rdr.NodeType = XmlNodeType.Element
                    rdr.Read()
                    If rdr.Depth <= prof Then Return
                Loop
                ' Reads into the existing index objects rather than new ones.
                m_pos.ConvertiDaXml(rdr, ns_uri)
                Do Until rdr.NodeType = XmlNodeType.Element
                    rdr.Read()
                    If rdr.Depth <= prof Then Return
                Loop
                m_var.ConvertiDaXml(rdr, ns_uri)
                Do Until rdr.NodeType = XmlNodeType.Element
                    rdr.Read()
                    If rdr.Depth <= prof Then Return
                Loop
                m_for.ConvertiDaXml(rdr, ns_uri)
                Exit Do
            End If
            rdr.Read()
            If rdr.Depth <= prof Then Return
        Loop
        XmlConv.XmlEsciDaElemento(rdr, prof)
    End Sub

    ''' <summary>
    ''' Restituisce il nome dell'elemento xml
    ''' </summary>
    Public Overloads Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        ' Example: prefix "zt" gives "zt:StatIndici". Nothing or "" gives the bare name.
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "StatIndici"
        Else
            Return ns_prefix & ":" & "StatIndici"
        End If
    End Function

    '======================================================================
    '== Metodi di supporto per IBinConvertibile
    '======================================================================

    ''' <summary>
    ''' Metodo di supporto per la conversione in binario
    ''' </summary>
    ''' <param name="wrt">Stream su cui scrivere</param>
    Public Sub ConvertiInBin(ByVal wrt As BinaryWriter) Implements IBinConvertibile.ConvertiInBin
        ' Version 1 layout: an Int16 version, an Int32 count, that many Doubles, then the
        ' position, variability and shape blocks. ConvertiDaBin reads in exactly this order.
        wrt.Write(CShort(1))

        wrt.Write(m_aov.Length)
        For i As Integer = 0 To m_aov.Length - 1
            wrt.Write(m_aov(i))
        Next

        m_pos.ConvertiInBin(wrt)
        m_var.ConvertiInBin(wrt)
        m_for.ConvertiInBin(wrt)
    End Sub

    ''' <summary>
    ''' Metodo di supporto per la conversione da binario
    ''' </summary>
    ''' <param name="rdr">Binary da cui leggere</param>
    Public Sub ConvertiDaBin(ByVal rdr As BinaryReader) Implements IBinConvertibile.ConvertiDaBin
        Dim ver As Int16 = rdr.ReadInt16()
        ' Any other version throws before any field is changed.
        If ver = 1 Then

            Dim n As Integer = rdr.ReadInt32()
            ' A count of 0 gives ReDim to index -1, which is an empty array.
            ReDim m_aov(n - 1)
            For i As Integer = 0 To m_aov.Length - 1
                m_aov(i) = rdr.ReadDouble()
            Next

            m_pos.ConvertiDaBin(rdr)
            m_var.ConvertiDaBin(rdr)
            m_for.ConvertiDaBin(rdr)

        Else
            Throw New ErrBinConvVersioneException(ver)
        End If
    End Sub

    '======================================================================
    '== Campi privati
    '======================================================================

    Private m_aov() As Double                  'Campione in ordine ascendente
    Private m_pos As StatIndiciPosizione      'Indici di posizione
    Private m_var As StatIndiciVariabilita    'Indici di variabilita'
    Private m_for As StatIndiciForma          'Indici di forma

End Class
