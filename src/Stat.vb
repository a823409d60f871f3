''' <summary>
''' Funzioni di calcolo statistico e composizione delle relazioni riassuntive delle analisi statistiche
''' </summary>

Public Module Stat

    ''' <summary>
    ''' Calcola la media aritmetica del valore di ingresso della funzione data, per argomenti all'interno dell'intervallo chiuso definito dagli intereri dati
    ''' </summary>
    ''' <param name="f">Funzione di ingresso</param>
    ''' <param name="i0"></param>
    ''' <param name="i1"></param>
    ''' <returns>Media aritmetica. Se l'intervallo non è formato corrrattamente restituisce il valore zero</returns>
    Public Function CalcolaMediaAritmetica(f As Func(Of Integer, Double), ByVal i0 As Integer, ByVal i1 As Integer) As Double
        ' An empty or reversed range returns 0 rather than throwing, so a 0 here cannot be
        ' told apart from a real mean of 0.
        If i1 < i0 Then Return 0.0
        Dim m As Double = f(i0)
        For i = i0 + 1 To i1
            m += f(i)
        Next
        ' Divides by the size of the closed range; i0 = 2 and i1 = 4 give three values.
        Return m / (1 + i1 - i0)
    End Function
    ''' <summary>
    ''' Calcola la media geometrica del valore di ingresso della funzione data, per argomenti all'interno dell'intervallo chiuso definito dagli intereri dati
    ''' </summary>
    ''' <param name="f">Funzione di ingresso</param>
    ''' <param name="i0"></param>
    ''' <param name="i1"></param>
    ''' <returns>Media geometrica. Se l'intervallo non è formato corrrattamente restituisce il valore zero</returns>
    Public Function CalcolaMediaGeometrica(f As Func(Of Integer, Double), ByVal i0 As Integer, ByVal i1 As Integer) As Double
        If i1 < i0 Then Return 0.0
        Dim m As Double = f(i0)
        For i = i0 + 1 To i1
            m *= f(i)
        Next
        ' The whole product is formed before the root, e.g. 2 and 8 give 16^(1/2) = 4. A
        ' negative product with two or more values gives NaN from Math.Pow, since the exponent
        ' is then not an integer.
        Return Math.Pow(m, 1.0 / (1 + i1 - i0))
    End Function
    ''' <summary>
    ''' Calcola la mediana delle immagini della funzione data f, per argomenti all'interno dell'intervallo chiuso definito dagli intereri dati
    ''' </summary>
    ''' <param name="f">Funzione</param>
    ''' <param name="i0"></param>
    ''' <param name="i1"></param>
    ''' <returns>Mediana del campione. Se l'intervallo non è formato corrrattamente restituisce il valore zero</returns>
    Public Function CalcolaMediana(f As Func(Of Integer, Double), ByVal i0 As Integer, ByVal i1 As Integer) As Double
        If i1 < i0 Then Return 0.0
        ' The sort works on a copy, so f is only read.
        Dim cm() As Double = CreaArray(f, i0, i1)
        Array.Sort(cm)
        ' The overload reads the whole sorted copy, which holds exactly the values of the
        ' range.
        Return CalcolaMediana(cm, i0, i1)
    End Function
    ''' <summary>
    ''' Expects a sorted, non-empty list. For example, 4 values give the average of positions 1
    ''' and 2, and 5 values give position 2.
    ''' </summary>
    Friend Function CalcolaMediana(f As IList(Of Double), ByVal i0 As Integer, ByVal i1 As Integer) As Double
        Dim n As Integer = f.Count
        Dim m As Integer = n \ 2
        If n Mod 2 <> 0 Then Return f(m)
        Return 0.5 * (f(m) + f(m - 1))
    End Function
    ''' <summary>
    ''' Calcola la moda delle immagini della funzione data f, per argomenti all'interno dell'intervallo chiuso definito dagli intereri dati
    ''' </summary>
    ''' <param name="f">Funzione</param>
    ''' <param name="i0"></param>
    ''' <param name="i1"></param>
    ''' <returns>Moda del campione. Se l'intervallo non è formato corrrattamente restituisce il valore zero</returns>
    ''' <remarks>
    ''' Se più immagini condividono la medesima latenza massima (moda) viene restituita solo l'imagine prodotta dall'argomento di valore minimo (il più irrilevante...)
    ''' </remarks>
    Public Function CalcolaModa(f As Func(Of Integer, Double), ByVal i0 As Integer, ByVal i1 As Integer) As Double
        If i1 < i0 Then Return 0.0
        ' Values are grouped by exact Double equality, so 0.1 + 0.2 and 0.3 count as different
        ' values.
        Dim ef As New Dictionary(Of Double, Integer)
        Dim x As Double
        For i = i0 To i1
            x = f(i)
            If ef.ContainsKey(x) Then
                ef(x) += 1
            Else
                ef(x) = 1
            End If
        Next
        ' Starts below any count so the first key is always taken. The range is non-empty
        ' here, so xx is always replaced.
        Dim xx As Double = Double.MinValue
        Dim ef0 As Integer = Integer.MinValue
        For Each y As Double In ef.Keys
            ' Strict comparison keeps the first key met in dictionary enumeration among equal
            ' counts.
            If ef(y) > ef0 Then
                ef0 = ef(y)
                xx = y
            End If
        Next
        Return xx
    End Function
    ''' <summary>
    ''' Calcola il p-esimo percentile delle immagini della funzione data f, per argomenti all'interno dell'intervallo chiuso definito dagli intereri dati
    ''' </summary>
    ''' <param name="f">Funzione</param>
    ''' <param name="p">Argomento del percentile, 0 &gt;= p &lt;= 100</param>
    ''' <param name="i0"></param>
    ''' <param name="i1"></param>
    ''' <returns>Percentile p-esimo del campione. Se l'intervallo non è formato corrrattamente restituisce il valore zero</returns>
    Public Function CalcolaPercentile(f As Func(Of Integer, Double), p As Double, ByVal i0 As Integer, ByVal i1 As Integer) As Double
        If i1 < i0 Then Return 0.0
        Dim cm() As Double = CreaArray(f, i0, i1)
        Array.Sort(cm)
        Return CalcolaPercentile(cm, p, i0, i1)
    End Function
    Friend Function CalcolaPercentile(f As IList(Of Double), p As Double, ByVal i0 As Integer, ByVal i1 As Integer) As Double
        ' Handled first because at p = 100 the rank i below equals Count, and f(Count) would
        ' be out of range; a single value is every percentile, and it has no f(1) to read.
        If p >= 100.0 OrElse f.Count = 1 Then Return f(f.Count - 1)
        p /= 100.0
        Dim r As Double = (f.Count + 1) * p
        Dim i As Double
        Dim x0 As Double = 0.0
        Dim x1 As Double = 0.0
        ' i is the 1-based rank p*(n-1)+1. With 4 values and p = 50, i = 2.5, so the result
        ' lies midway between positions 1 and 2, which is the median. With 5 values and p =
        ' 25, i = 2, which is exactly position 1.
        i = (p * (f.Count - 1)) + 1
        ' For p >= 0 both branches read positions 0 and 1 whenever r < 1, since i is then
        ' below 2. A negative p also lands in the second branch, so it never indexes -1. Two
        ' values are read, so a single entry is returned above.
        If r >= 1.0 Then
            x0 = f(Convert.ToInt32(Math.Floor(i)) - 1)
            x1 = f(Convert.ToInt32(Math.Floor(i)))
        Else
            x0 = f(0)
            x1 = f(1)
        End If
        ' Equal neighbours are returned exactly, also when both are infinite, where the
        ' interpolation below would give NaN.
        If x0 = x1 Then Return x0
        Dim di As Double = i - Math.Floor(i)
        Return x0 + (di * (x1 - x0))
    End Function
    ''' <summary>
    ''' Counts values in the interval, with each end open or closed by its flag. NaN never
    ''' satisfies a comparison, so it is never counted.
    ''' </summary>
    Friend Function CalcolaFrequenzaAssolutaClasse(f As IList(Of Double), x0 As Double, ix0 As Boolean, x1 As Double, ix1 As Boolean) As Integer
        Dim n As Integer = 0
        For i = 0 To f.Count - 1
            If ix0 Then
                If Not (f(i) >= x0) Then Continue For
            Else
                If Not (f(i) > x0) Then Continue For
            End If
            If ix1 Then
                If Not (f(i) <= x1) Then Continue For
            Else
                If Not (f(i) < x1) Then Continue For
            End If
            n += 1
        Next
        Return n
    End Function
    ''' <summary>
    ''' Expects f sorted ascending. f(0) and the last entry are taken as minimum and maximum,
    ''' and values are assigned in one forward pass.
    ''' </summary>
    Friend Function Raggruppa(f As IList(Of Double), ac As Double, ecv As Boolean) As StatClasse()
        If f.Count <= 0 Then Return {}
        ' A non-positive width gives one class per value, with bounds at the midpoints between
        ' neighbours; e.g. 1, 3, 4 give [1, 2], (2, 3.5], (3.5, 4].
        If ac <= 0.0 Then
            Dim _clx(f.Count - 1) As StatClasse
            For i = 0 To f.Count - 1
                _clx(i) = New StatClasse
                If i > 0 Then
                    _clx(i).LimiteInferiore = 0.5 * (f(i) + f(i - 1))
                    _clx(i).LimiteInferioreIncluso = False
                Else
                    _clx(i).LimiteInferiore = f(i)
                    _clx(i).LimiteInferioreIncluso = True
                End If
                If i < f.Count - 1 Then
                    _clx(i).LimiteSuperiore = 0.5 * (f(i) + f(i + 1))
                    _clx(i).LimiteSuperioreIncluso = True
                Else
                    _clx(i).LimiteSuperiore = f(i)
                    _clx(i).LimiteSuperioreIncluso = True
                End If
                ' Each class gets frequency 1 without testing Contiene, so repeated values
                ' still count once each.
                _clx(i).FrequenzaAssoluta = 1
                _clx(i).FrequenzaRelativa = 1.0 / f.Count
            Next
            Return _clx
        End If
        Dim cls As New List(Of StatClasse)
        Dim x0 As Double = f(0)
        Dim x1 As Double = f(f.Count - 1)
        Dim a As Double = x0
        ' Classes of width ac start at the minimum, and every upper bound is clipped to the
        ' maximum.
        Dim b As Double = x0 + ac
        cls.Add(New StatClasse)
        cls(0).LimiteInferiore = a
        cls(0).LimiteSuperiore = Math.Min(b, x1)
        cls(0).LimiteInferioreIncluso = True
        cls(0).LimiteSuperioreIncluso = True
        cls(0).FrequenzaAssoluta = 0
        Dim ni As Integer = 0
        While ni < f.Count
            ' A value not in the current class is tested again against the next one, since ni
            ' advances only on a match.
            If cls(cls.Count - 1).Contiene(f(ni)) Then
                cls(cls.Count - 1).FrequenzaAssoluta += 1
                ni += 1
            Else
                a = b
                b = a + ac
                'Crea una nuova classe
                cls.Add(New StatClasse)
                cls(cls.Count - 1).LimiteInferiore = a
                cls(cls.Count - 1).LimiteSuperiore = Math.Min(b, x1)
                ' Only the first class includes its lower bound, so a value equal to a shared
                ' boundary belongs to the lower class.
                cls(cls.Count - 1).LimiteInferioreIncluso = False
                cls(cls.Count - 1).LimiteSuperioreIncluso = True
                cls(cls.Count - 1).FrequenzaAssoluta = 0
                ' An empty class is checked only when the next class opens. The last class
                ' always holds the final value and is never removed.
                If ecv Then
                    If cls(cls.Count - 2).FrequenzaAssoluta <= 0 Then
                        cls.RemoveAt(cls.Count - 2)
                    End If
                End If
            End If
        End While
        If Not ecv Then
            While b < x1 - (ac / 10.0)   'QUANTOSENZIBILEMENTESENZIBILE!
                a = b
                b = a + ac
                'Crea una nuova classe
                cls.Add(New StatClasse)
                cls(cls.Count - 1).FrequenzaAssoluta = 0
                cls(cls.Count - 1).LimiteInferiore = a
                cls(cls.Count - 1).LimiteSuperiore = Math.Min(b, x1)
                cls(cls.Count - 1).LimiteInferioreIncluso = False
                cls(cls.Count - 1).LimiteSuperioreIncluso = True
                cls(cls.Count - 1).FrequenzaAssoluta = 0
            End While
        End If
        For i = 0 To cls.Count - 1
            ' Divides by the whole sample size. In Visual Basic, / on two Integers yields
            ' Double, so 3 of 12 gives 0.25, not 0.
            cls(i).FrequenzaRelativa = cls(i).FrequenzaAssoluta / f.Count
        Next
        Return cls.ToArray
    End Function
    Friend Function Raggruppa(f As IList(Of Double), xmin As Double, xmax As Double, ncl As Integer) As StatClasse()
        ' Splits [xmin, xmax] into ncl equal classes; e.g. 0, 10 and 4 give bounds 0, 2.5, 5,
        ' 7.5, 10. Values outside the range fall in no class.
        If xmax - xmin <= 0.0 OrElse ncl < 1 Then Return {}
        Dim amp As Double = (xmax - xmin) / ncl
        Dim kn() As StatClasse = New StatClasse(ncl - 1) {}
        Dim tf As Integer
        Dim x0 As Double = xmin
        Dim x1 As Double = xmin + amp
        For j = 0 To ncl - 1
            kn(j) = New StatClasse
            kn(j).FrequenzaAssoluta = 0
            kn(j).FrequenzaRelativa = 0.0
            kn(j).LimiteInferioreIncluso = False
            kn(j).LimiteSuperioreIncluso = True
            kn(j).LimiteInferiore = x0
            kn(j).LimiteSuperiore = x1
            If j = 0 Then
                kn(j).LimiteInferiore = xmin
                kn(j).LimiteInferioreIncluso = True
            End If
            If j = ncl - 1 Then
                ' The last bound is set to xmax directly instead of being taken from repeated
                ' additions of amp, so rounding cannot leave xmax outside.
                kn(j).LimiteSuperiore = xmax
                kn(j).LimiteSuperioreIncluso = True
            End If

            x0 = x1
            x1 += amp
        Next
        tf = 0
        For i = 0 To f.Count - 1
            For j = 0 To ncl - 1
                ' The first matching class wins, so a value is counted at most once.
                If kn(j).Contiene(f(i)) Then
                    kn(j).FrequenzaAssoluta += 1
                    tf += 1 : Exit For
                End If
            Next
        Next
        ' Relative frequencies are taken over the counted values tf, not f.Count. With nothing
        ' counted they all stay 0 instead of 0/0 = NaN.
        If tf > 0 Then
            For j = 0 To ncl - 1
                kn(j).FrequenzaRelativa = kn(j).FrequenzaAssoluta / tf
            Next
        End If
        Return kn
    End Function
    ''' <summary>
    ''' Resets and recounts the given classes in place for f(i0)..f(i1). A value goes to the
    ''' first class that contains it, and relative frequencies use only the values that matched
    ''' a class.
    ''' </summary>
    Friend Sub CalcolaFrequenza(f As Func(Of Integer, Double), sc As IList(Of StatClasse), ByVal i0 As Integer, ByVal i1 As Integer)
        Dim tf As Integer = 0
        For j = 0 To sc.Count - 1
            sc(j).FrequenzaAssoluta = 0
            sc(j).FrequenzaRelativa = 0.0
        Next
        For i = i0 To i1
            Dim x As Double = f(i)
            For j = 0 To sc.Count - 1
                If sc(j).Contiene(x) Then
                    sc(j).FrequenzaAssoluta += 1
                    tf += 1 : Exit For
                End If
            Next
        Next

        If tf > 0.0 Then
            For j = 0 To sc.Count - 1
                sc(j).FrequenzaRelativa = sc(j).FrequenzaAssoluta / tf
            Next
        End If
    End Sub
    ''' <summary>
    ''' Calcola la devianza delle immagini della funzione data f, per argomenti all'interno dell'intervallo chiuso definito dagli intereri dati
    ''' </summary>
    ''' <param name="f">Funzione</param>
    ''' <param name="m">Media</param>
    ''' <param name="i0"></param>
    ''' <param name="i1"></param>
    ''' <returns>Devianza del campione. Se l'intervallo non è formato corrrattamente restituisce il valore zero</returns>
    Public Function CalcolaDevianza(f As Func(Of Integer, Double), m As Double, ByVal i0 As Integer, ByVal i1 As Integer) As Double
        If i1 < i0 Then Return 0.0
        Dim d As Double = 0.0
        ' m is taken as given, not computed; 1, 2, 3 with m = 2 give 2.
        For i = i0 To i1
            Dim di As Double = f(i)
            Dim dm As Double = di - m
            d += dm * dm
        Next
        Return d
    End Function
    ''' <summary>
    ''' Calcola la varianza biased delle immagini della funzione data f, per argomenti all'interno dell'intervallo chiuso definito dagli intereri dati
    ''' </summary>
    ''' <param name="f">Funzione</param>
    ''' <param name="m">Media</param>
    ''' <param name="i0"></param>
    ''' <param name="i1"></param>
    ''' <returns>Varianza del campione. Se l'intervallo non è formato corrrattamente restituisce il valore zero</returns>
    Public Function CalcolaVarianza(f As Func(Of Integer, Double), m As Double, ByVal i0 As Integer, ByVal i1 As Integer) As Double
        If i1 < i0 Then Return 0.0
        Dim d As Double = CalcolaDevianza(f, m, i0, i1)
        ' Divides by n, not n - 1; 1, 2, 3 with m = 2 give 2/3.
        Return d / (i1 - i0 + 1)
    End Function
    ''' <summary>
    ''' Calcola lo scarto quadratico medio delle immagini della funzione data f, per argomenti all'interno dell'intervallo chiuso definito dagli intereri dati
    ''' </summary>
    ''' <param name="f">Funzione</param>
    ''' <param name="m">Media</param>
    ''' <param name="i0"></param>
    ''' <param name="i1"></param>
    ''' <returns>Scarto quadratico medio. Se l'intervallo non è formato corrrattamente restituisce il valore zero</returns>
    Public Function CalcolaScartoQuadraticoMedio(f As Func(Of Integer, Double), m As Double, ByVal i0 As Integer, ByVal i1 As Integer) As Double
        If i1 < i0 Then Return 0.0
        Dim v As Double = CalcolaVarianza(f, m, i0, i1)
        ' Square root of the n-divided variance, so 1, 2, 3 give about 0.816.
        Return Math.Sqrt(v)
    End Function
    ''' <summary>
    ''' Calcola lo scostamento medio semplice dalla media delle immagini della funzione data f, per argomenti all'interno dell'intervallo chiuso definito dagli intereri dati
    ''' </summary>
    ''' <param name="f">Funzione</param>
    ''' <param name="m">Media</param>
    ''' <param name="i0"></param>
    ''' <param name="i1"></param>
    ''' <returns>Scostamento medio dalla media. Se l'intervallo non è formato corrrattamente restituisce il valore zero</returns>
    Public Function CalcolaScostamentoSempliceDallaMedia(f As Func(Of Integer, Double), m As Double, ByVal i0 As Integer, ByVal i1 As Integer) As Double
        If i1 < i0 Then Return 0.0
        Dim s As Double = 0.0
        ' Mean absolute distance; 1, 2, 6 with m = 3 give (2 + 1 + 3) / 3 = 2.
        For i = i0 To i1
            Dim g As Double = f(i)
            Dim d As Double = Math.Abs(g - m)
            s += d
        Next
        Return s / (i1 - i0 + 1)
    End Function
    ''' <summary>
    ''' Calcola lo scostamento medio semplice dalla mediana delle immagini della funzione data f, per argomenti all'interno dell'intervallo chiuso definito dagli intereri dati
    ''' </summary>
    ''' <param name="f">Funzione</param>
    ''' <param name="md">Mediana</param>
    ''' <param name="i0"></param>
    ''' <param name="i1"></param>
    ''' <returns>Scostamento medio dalla mediana. Se l'intervallo non è formato corrrattamente restituisce il valore zero</returns>
    Public Function CalcolaScostamentoSempliceDallaMediana(f As Func(Of Integer, Double), md As Double, ByVal i0 As Integer, ByVal i1 As Integer) As Double
        If i1 < i0 Then Return 0.0
        Dim s As Double = 0.0
        For i = i0 To i1
            Dim g As Double = f(i)
            Dim d As Double = Math.Abs(g - md)
            s += d
        Next
        Return s / (i1 - i0 + 1)
    End Function
    ''' <summary>
    ''' Calcola l'indice di asimmetria di Fisher delle immagini delle funzioni data f, della media m e deviazione standard s per argomenti all'interno dell'intervallo chiuso definito dagli intereri dati
    ''' </summary>
    ''' <param name="f">Funzione</param>
    ''' <param name="m">Media</param>
    ''' <param name="s">Deviazione standard</param>
    ''' <param name="i0"></param>
    ''' <param name="i1"></param>
    ''' <returns>Indice di asimmetria. Se l'intervallo non è formato corrrattamente restituisce il valore zero</returns>
    Public Function CalcolaIndiceAsimmetriaFisher(f As Func(Of Integer, Double), m As Double, s As Double, ByVal i0 As Integer, ByVal i1 As Integer) As Double
        ' With s = 0, Double division does not throw, and the result is NaN or infinite.
        If i1 < i0 Then Return 0.0
        Dim a As Double = 0.0
        For i = i0 To i1
            Dim g As Double = f(i)
            ' Accumulates cubed standardized deviations; the sum is divided by n.
            Dim k As Double = (g - m) / s
            a += k * k * k
        Next

        Return a / (i1 - i0 + 1)
    End Function
    ''' <summary>
    ''' Calcola l'indice di curtosi di Pearson delle immagini delle funzioni data f, della media m e deviazione standard s per argomenti all'interno dell'intervallo chiuso definito dagli intereri dati
    ''' </summary>
    ''' <param name="f">Funzione</param>
    ''' <param name="m">Media</param>
    ''' <param name="s">Deviazione standard</param>
    ''' <param name="i0"></param>
    ''' <param name="i1"></param>
    ''' <returns>Indice di curtosi. Se l'intervallo non è formato corrrattamente restituisce il valore zero</returns>
    Public Function CalcolaIndiceAsimmetriaPearson(f As Func(Of Integer, Double), m As Double, s As Double, ByVal i0 As Integer, ByVal i1 As Integer) As Double
        If i1 < i0 Then Return 0.0
        Dim a As Double = 0.0
        For i = i0 To i1
            Dim g As Double = f(i)
            Dim k As Double = (g - m) / s
            ' Fourth powers of standardized deviations, averaged with no 3 subtracted, so a
            ' normal sample gives about 3.
            a += k * k * k * k
        Next
        Return a / (i1 - i0 + 1)
    End Function
    Friend Function CreaArray(f As IList(Of Double), ByVal i0 As Integer, ByVal i1 As Integer) As Double()
        ' Copies f(i0)..f(i1) into a zero-based array of i1 - i0 + 1 entries; i0 = 3 and i1 =
        ' 5 give entries 0..2.
        Dim _f(i1 - i0) As Double
        For i = i0 To i1
            _f(i - i0) = f(i)
        Next
        Return _f
    End Function
    Friend Function CreaArray(f As Func(Of Integer, Double), ByVal i0 As Integer, ByVal i1 As Integer) As Double()
        Dim _f(i1 - i0) As Double
        For i = i0 To i1
            _f(i - i0) = f(i)
        Next
        Return _f
    End Function
    Friend Function CreaArray(f As Func(Of Integer, GenCoppiaStr(Of Boolean, Double)), ByVal i0 As Integer, ByVal i1 As Integer) As Double()
        ' Capacity covers the full range. Only pairs whose Ele1 is True contribute Ele2, so
        ' the result may be shorter.
        Dim ff As New List(Of Double)(i1 - i0 + 1)
        For i = i0 To i1
            Dim _f As GenCoppiaStr(Of Boolean, Double) = f(i)
            If _f.Ele1 Then ff.Add(_f.Ele2)
        Next
        Return ff.ToArray
    End Function
    Public Sub RelazioneStatistica(orel As IRelInsElementi, da As StatIndici, um As UMisGrandezza, usp As UMisSistema, cl As String)
        ' Writes the indices already held by da and computes nothing. Any cl other than "en",
        ' compared case-insensitively, gives Italian text.
        Dim ot As UMis.OpzTesto = UMis.OpzTesto.Predefinito
        ' An empty sample writes one paragraph and no tables.
        If da.CampioneOrdinato.Count <= 0 Then
            Dim _e As New RelEParagrafo(orel)
            If String.Compare(cl, "en", True) = 0 Then
                _e.Inserisci("The sample size is zero.")
            Else
                _e.Inserisci("La dimensione del campione è zero.")
            End If
            Return
        End If
        'Crea nuova tabella
        Dim tr As New RelETabella(orel)
        Dim rg As New RelTabRiga(tr)
        Dim cl_ As New RelTabCella(rg)
        cl_.StileCrea()
        cl_.Stile.SfoColore = Drawing.Color.LightGray
        ' The header spans the 8 columns that the sample values are laid out in.
        cl_.IntervalloColonne = 8
        If String.Compare(cl, "en", True) = 0 Then
            cl_.Inserisci("Sample")
        Else
            cl_.Inserisci("Campione")
        End If
        cl_.Inserisci(String.Format(", n={0}, ", da.CampioneOrdinato.Count))
        cl_.Inserisci(um, usp, ot.OpzioniSimbolo)
        ' Fills whole rows of 8, padding with " - "; 10 values give 16 cells, 6 of them
        ' dashes.
        For i = 0 To (da.CampioneOrdinato.Count \ 8 + 1) * 8 - 1
            If i Mod 8 = 0 Then
                rg = New RelTabRiga(tr)
            End If
            cl_ = New RelTabCella(rg)
            If i < da.CampioneOrdinato.Count Then
                cl_.Inserisci(da.CampioneOrdinato(i), um, usp, ot.OpzioniNumero)
            Else
                cl_.Inserisci(" - ")
            End If
        Next
        'Crea nuova tabella
        tr = New RelETabella(orel)
        rg = New RelTabRiga(tr)
        cl_ = New RelTabCella(rg)
        cl_.StileCrea()
        cl_.Stile.SfoColore = Drawing.Color.LightGray
        ' The header spans both columns below it: a shaded label and its value.
        cl_.IntervalloColonne = 2
        If String.Compare(cl, "en", True) = 0 Then
            cl_.Inserisci("Central tendency")
        Else
            cl_.Inserisci("Indici di posizione")
        End If
        rg = New RelTabRiga(tr)
        cl_ = New RelTabCella(rg)
        cl_.StileCrea()
        cl_.Stile.SfoColore = Drawing.Color.LightGray
        If String.Compare(cl, "en", True) = 0 Then
            cl_.Inserisci("Minimum")
        Else
            cl_.Inserisci("Minimo")
        End If
        cl_ = New RelTabCella(rg)
        cl_.Inserisci(da.IndiciPosizione.Minimo, um, usp, ot.OpzioniNumero)
        rg = New RelTabRiga(tr)
        cl_ = New RelTabCella(rg)
        cl_.StileCrea()
        cl_.Stile.SfoColore = Drawing.Color.LightGray
        If String.Compare(cl, "en", True) = 0 Then
            cl_.Inserisci("Maximum")
        Else
            cl_.Inserisci("Massimo")
        End If
        cl_ = New RelTabCella(rg)
        cl_.Inserisci(da.IndiciPosizione.Massimo, um, usp, ot.OpzioniNumero)
        rg = New RelTabRiga(tr)
        cl_ = New RelTabCella(rg)
        cl_.StileCrea()
        cl_.Stile.SfoColore = Drawing.Color.LightGray
        If String.Compare(cl, "en", True) = 0 Then
            cl_.Inserisci("Arithmetic mean")
        Else
            cl_.Inserisci("Media aritmetica")
        End If
        cl_ = New RelTabCella(rg)
        cl_.Inserisci(da.IndiciPosizione.MediaAritmetica, um, usp, ot.OpzioniNumero)
        rg = New RelTabRiga(tr)
        cl_ = New RelTabCella(rg)
        cl_.StileCrea()
        cl_.Stile.SfoColore = Drawing.Color.LightGray
        If String.Compare(cl, "en", True) = 0 Then
            cl_.Inserisci("Mode")
        Else
            cl_.Inserisci("Moda")
        End If
        cl_ = New RelTabCella(rg)
        cl_.Inserisci(da.IndiciPosizione.Moda, um, usp, ot.OpzioniNumero)
        rg = New RelTabRiga(tr)
        cl_ = New RelTabCella(rg)
        cl_.StileCrea()
        cl_.Stile.SfoColore = Drawing.Color.LightGray
        If String.Compare(cl, "en", True) = 0 Then
            cl_.Inserisci("Median")
        Else
            cl_.Inserisci("Mediana")
        End If
        cl_ = New RelTabCella(rg)
        cl_.Inserisci(da.IndiciPosizione.Mediana, um, usp, ot.OpzioniNumero)
        'Crea nuova tabella
        tr = New RelETabella(orel)
        rg = New RelTabRiga(tr)
        cl_ = New RelTabCella(rg)
        cl_.StileCrea()
        cl_.Stile.SfoColore = Drawing.Color.LightGray
        cl_.IntervalloColonne = 2
        If String.Compare(cl, "en", True) = 0 Then
            cl_.Inserisci("Statistical dispersion")
        Else
            cl_.Inserisci("Indici di dispersione")
        End If
        rg = New RelTabRiga(tr)
        cl_ = New RelTabCella(rg)
        cl_.StileCrea()
        cl_.Stile.SfoColore = Drawing.Color.LightGray
        If String.Compare(cl, "en", True) = 0 Then
            cl_.Inserisci("Standard deviation, biased")
        Else
            cl_.Inserisci("Scarto quadratico medio, distorto")
        End If
        cl_ = New RelTabCella(rg)
        cl_.Inserisci(da.IndiciVariabilita.ScartoQuadraticoMedioN, um, usp, ot.OpzioniNumero)
        rg = New RelTabRiga(tr)
        cl_ = New RelTabCella(rg)
        cl_.StileCrea()
        cl_.Stile.SfoColore = Drawing.Color.LightGray
        If String.Compare(cl, "en", True) = 0 Then
            cl_.Inserisci("Standard deviation, unbiased")
        Else
            cl_.Inserisci("Scarto quadratico medio, corretto")
        End If
        cl_ = New RelTabCella(rg)
        cl_.Inserisci(da.IndiciVariabilita.ScartoQuadraticoMedioN1, um, usp, ot.OpzioniNumero)
    End Sub

End Module
