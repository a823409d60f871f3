' Draws statistical charts into a CAD drawing: a chart of density curves with sample dots and
' markers for characteristic values, and a relative-frequency histogram by class. Both public
' routines follow the same path. They create or refresh named styles in the drawing, copy size and
' title settings from OpzioniGrafico into a chart-settings object and work out an x range. They
' then sample that range into NumeroPunti points, build the series and dot lists while tracking
' the tallest y, and pass everything to CadDisegniStandard.DisegnaGrafico. When the range
' collapses to a single value they draw a framed message through DisegnaErroreValori instead.
Imports MideVan.GCad

Public Module StatDisegnoCad
    ''' <summary>
    ''' Options shared by both chart routines. CoefValoriX scales x values for display. Plotted y
    ''' values are multiplied by CoefValoriY and, for densities, also divided by CoefValoriX, so
    ''' curves and dots keep consistent areas in displayed units.
    ''' </summary>
    Public Class OpzioniGrafico
        ''' <summary>
        ''' Compared case-insensitively with "en". Any other code selects the Italian titles, series
        ''' names and messages.
        ''' </summary>
        Public Property CodiceLingua As String = Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName
        ''' <summary>
        ''' When set, MinValoriX and MaxValoriX replace the computed range. In
        ''' DisegnaFrequenzaRelativa they also add an unlabelled vertical marker at each given end.
        ''' </summary>
        Public Property MinValoriX As Nullable(Of Double)
        Public Property MaxValoriX As Nullable(Of Double)
        Public Property CoefValoriX As Double = 1
        Public Property CoefValoriY As Double = 1
        Public Property NumeroDecimaliX As Integer = 1
        Public Property NumeroDecimaliY As Integer = 2
        ''' <summary>
        ''' The x range is split into NumeroPunti - 1 equal steps with both ends included. The
        ''' default of 81 gives 80 intervals.
        ''' </summary>
        Public Property NumeroPunti As Integer = 81
        ''' <summary>
        ''' At zero, DisegnaValoriCaratteristici builds one dot per distinct sample value.
        ''' DisegnaFrequenzaRelativa draws nothing unless this is positive.
        ''' </summary>
        Public Property NumeroClassi As Integer = 0
        Public Property Prefisso As String = "Stat"
        Public Property Origine As G2dPunto = G2dPunto.Zero
        Public Property Larghezza As Double = 16
        Public Property Altezza As Double = 12
        Public Property CoefficienteTesti As Double = 1
        Public Property CoefficienteLinee As Double = 1
        Public Property TitoloDiagramma As String
        Public Property TitoloAsseX As String
        Public Property TitoloAsseY As String
        Public Property ColoreDatiCampione As Color
        Public Property ColoreGraficoPopolazione As Color
        Public Property ColoreGraficoMedia As Color
        ''' <summary>
        ''' Titles are chosen from CodiceLingua only here, so changing CodiceLingua later keeps
        ''' these titles. Series names and the error message read CodiceLingua again at drawing
        ''' time.
        ''' </summary>
        Public Sub New()
            If String.Compare(CodiceLingua, "en", True) = 0 Then
                TitoloDiagramma = "Chart"
                TitoloAsseX = "X axis"
                TitoloAsseY = "Y axis"
            Else
                TitoloDiagramma = "Diagramma"
                TitoloAsseX = "Asse X"
                TitoloAsseY = "Asse Y"
            End If
            ColoreDatiCampione = Color.Blue
            ColoreGraficoPopolazione = Color.Green
            ColoreGraficoMedia = Color.Red
        End Sub
        ''' <summary>
        ''' Text heights scale with Altezza. The default height of 12 gives 12 / 20 = 0.6 before
        ''' CoefficienteTesti is applied.
        ''' </summary>
        Public Function AltezzaTestoGrafico() As Double
            Dim alt = Me.Altezza / 20
            Return alt * Me.CoefficienteTesti
        End Function
        Public Function SpessoreLineaGrafico() As Double
            ' Line widths scale with the mean of width and height. With the defaults this mean is
            ' 14, giving 14 / 150 ≈ 0.093 here, ≈ 0.047 for Linea0, 0.035 for LineaI and 0.07 for
            ' the background.
            Dim sp = 0.5 * (Me.Larghezza + Me.Altezza) / 150
            Return sp * Me.CoefficienteLinee
        End Function
        Public Function SpessoreLinea0() As Double
            Dim sp = 0.5 * (Me.Larghezza + Me.Altezza) / 300
            Return sp * Me.CoefficienteLinee
        End Function
        Public Function SpessoreLineaI() As Double
            Dim sp = 0.5 * (Me.Larghezza + Me.Altezza) / 400
            Return sp * Me.CoefficienteLinee
        End Function
        Public Function SpessoreLineaSfondo() As Double
            Dim sp = 0.5 * (Me.Larghezza + Me.Altezza) / 200
            Return sp * Me.CoefficienteLinee
        End Function
        ''' <summary>
        ''' The largest text, 12 / 15 = 0.8 with the defaults. It is used for the chart title and
        ''' for the error message box.
        ''' </summary>
        Public Function AltezzaTesto1() As Double
            Dim alt = Me.Altezza / 15
            Return alt * Me.CoefficienteTesti
        End Function
        Public Function AltezzaTesto2() As Double
            Dim alt = Me.Altezza / 20
            Return alt * Me.CoefficienteTesti
        End Function
        Public Function AltezzaTesto3() As Double
            Dim alt = Me.Altezza / 20
            Return alt * Me.CoefficienteTesti
        End Function
    End Class
    ''' <summary>
    ''' si supplies position and spread indices, the ordered sample and class grouping. A Nothing
    ''' distribution skips its curve. Each characteristic value that is given widens the range and
    ''' adds a labelled vertical marker.
    ''' </summary>
    Public Sub DisegnaValoriCaratteristici(
            ByVal si As StatIndici,
            ByVal dmed As IStatDistribuzione,
            ByVal dpop As IStatDistribuzione,
            ByVal xk05 As Nullable(Of Double),
            ByVal xmed As Nullable(Of Double),
            ByVal xk95 As Nullable(Of Double),
            ByVal dis As ICadDisegno,
            ByVal opz As OpzioniGrafico)
        'Creazione stili
        Dim isttr_gr = CreaStTrGrafico(dis, opz.Prefisso & "_Grafico", opz)
        ' Each helper reuses the style with this name if the drawing already has one, and
        ' overwrites its settings either way. Repeated calls with the same Prefisso therefore
        ' share styles that reflect the latest options.
        Dim istre_gr = CreaStTeGrafico(dis, opz.Prefisso & "_Grafico", opz)
        Dim isttr_l0 = CreaStTrLinea0(dis, opz.Prefisso & "_Linea0", opz)
        Dim isttr_li = CreaStTrLineaI(dis, opz.Prefisso & "_LineaI", opz)
        Dim istte_ti1 = CreaStTeTitolo1(dis, opz.Prefisso & "_Titoli1", opz)
        Dim istte_ti2 = CreaStTeTitolo2(dis, opz.Prefisso & "_Titoli2", opz)
        Dim istte_ti3 = CreaStTeTitolo3(dis, opz.Prefisso & "_Titoli3", opz)
        Dim isttr_sf = CreaStTrSfondo(dis, opz.Prefisso & "_Sfondo", opz)
        Dim istre_sf = CreaStReSfondo(dis, opz.Prefisso & "_Sfondo", opz)
        'Impostazioni grafico
        Dim dgr = New CadDisegniStandard.DatiGrafico
        ' The axes are the unit x and y vectors stretched to Larghezza and Altezza, so the chart
        ' occupies a rectangle anchored at Origine.
        dgr.Origine = opz.Origine
        dgr.AsseX = G2dVettore.VersoreIx * opz.Larghezza
        dgr.AsseY = G2dVettore.VersoreJy * opz.Altezza
        dgr.NumeroDecimaliX = opz.NumeroDecimaliX
        dgr.ValoriIntermediX = False
        dgr.NumeroDecimaliY = opz.NumeroDecimaliY
        dgr.ValoriIntermediY = False
        dgr.Titolo = opz.TitoloDiagramma
        dgr.TitoloX = opz.TitoloAsseX
        dgr.TitoloY = opz.TitoloAsseY
        'Determinazione dei valori delle serie
        Dim minx = 0.0
        If opz.MinValoriX.HasValue Then
            minx = opz.MinValoriX.Value
        Else
            ' Default lower bound is the smaller of the sample minimum and the mean minus twice
            ' ScartoQuadraticoMedioN, then lowered to include xk05 and xmed. For example, minimum
            ' 10, mean 20 and spread 4 give min(10, 12) = 10, and xk05 = 8 lowers it to 8.
            minx = Math.Min(si.IndiciPosizione.Minimo, si.IndiciPosizione.MediaAritmetica - 2 * si.IndiciVariabilita.ScartoQuadraticoMedioN)
            If xk05.HasValue Then
                minx = Math.Min(minx, xk05.Value)
            End If
            If xmed.HasValue Then
                minx = Math.Min(minx, xmed.Value)
            End If
        End If
        Dim maxx = 0.0
        If opz.MaxValoriX.HasValue Then
            maxx = opz.MaxValoriX.Value
        Else
            maxx = Math.Max(si.IndiciPosizione.Massimo, si.IndiciPosizione.MediaAritmetica + 2 * si.IndiciVariabilita.ScartoQuadraticoMedioN)
            If xmed.HasValue Then
                maxx = Math.Max(maxx, xmed.Value)
            End If
            If xk95.HasValue Then
                maxx = Math.Max(maxx, xk95.Value)
            End If
        End If
        ' This happens when the given limits coincide, or when the sample has no spread and no
        ' characteristic value lies outside it. The stepped series would then be flat, so a
        ' message showing the scaled value, rounded to NumeroDecimaliX, is drawn instead.
        If maxx = minx Then
            DisegnaErroreValori(dis, opz, dgr.Titolo, dgr.TitoloX, String.Format("{0}", Math.Round(minx * opz.CoefValoriX, dgr.NumeroDecimaliX)), isttr_sf, istre_sf, istte_ti1, istte_ti2)
            Exit Sub
        End If
        ' With minx 8, maxx 32 and 81 points, the step is 24 / 80 = 0.3. serie_x stores values
        ' already multiplied by CoefValoriX.
        Dim stepx = (maxx - minx) / (opz.NumeroPunti - 1)
        Dim serie_x(0 To opz.NumeroPunti - 1) As Double
        For i = 0 To opz.NumeroPunti - 1
            serie_x(i) = (minx + stepx * i) * opz.CoefValoriX
        Next
        Dim maxy = 0.0

        Dim sdat = New List(Of CadDisegniStandard.DatiSerie)
        'Serie dpop
        If Not dpop Is Nothing Then
            Dim serie_dp(0 To opz.NumeroPunti - 1) As Double
            For i = 0 To opz.NumeroPunti - 1
                ' The density is evaluated at the unscaled x, recovered by dividing by
                ' CoefValoriX, and then divided by CoefValoriX. This keeps the area under the
                ' displayed curve equal to CoefValoriY times the original area.
                serie_dp(i) = dpop.Densita(serie_x(i) / opz.CoefValoriX) * opz.CoefValoriY / opz.CoefValoriX
                ' maxy collects the tallest y over every curve and data dot. The marker dots added
                ' later take it as their height, so they must be added after all data.
                maxy = Math.Max(maxy, serie_dp(i))
            Next
            Dim nome1 = "Distribuzione Normale Campione"
            If String.Compare(opz.CodiceLingua, "en", True) = 0 Then
                nome1 = "Normal Sample Distribution"
            End If
            ' Both curves share the same serie_x array, and each uses one colour for both of its
            ' colour arguments.
            sdat.Add(New CadDisegniStandard.DatiSerie(serie_x, serie_dp, opz.ColoreGraficoPopolazione, opz.ColoreGraficoPopolazione, nome1, dgr.NumeroDecimaliY))
        End If
        'Serie dmed
        If Not dmed Is Nothing Then
            Dim serie_dm(0 To opz.NumeroPunti - 1) As Double
            For i = 0 To opz.NumeroPunti - 1
                serie_dm(i) = dmed.Densita(serie_x(i) / opz.CoefValoriX) * opz.CoefValoriY / opz.CoefValoriX
                maxy = Math.Max(maxy, serie_dm(i))
            Next
            Dim nome1 = "Distribuzione Student Media"
            If String.Compare(opz.CodiceLingua, "en", True) = 0 Then
                nome1 = "Student distribution of mean value"
            End If
            sdat.Add(New CadDisegniStandard.DatiSerie(serie_x, serie_dm, opz.ColoreGraficoMedia, opz.ColoreGraficoMedia, nome1, dgr.NumeroDecimaliY))
        End If
        'Pallini
        Dim pal As List(Of CadDisegniStandard.DatiPallino)
        If opz.NumeroClassi > 0 Then
            ' The class width turns relative frequency into a density comparable with the curves.
            ' For example, range 8 to 32 in 6 classes gives a width of 4, and a frequency of 0.25
            ' plots as 0.0625.
            Dim stepc = (maxx - minx) / opz.NumeroClassi
            Dim clas = si.Raggruppa(minx, maxx, opz.NumeroClassi)
            ' The capacity is only an initial size. Up to three markers may be appended below, and
            ' the list grows as needed.
            pal = New List(Of CadDisegniStandard.DatiPallino)(clas.Length + 2)
            For i = 0 To clas.Length - 1
                pal.Add(New CadDisegniStandard.DatiPallino)
                pal(pal.Count - 1).Colore = opz.ColoreDatiCampione
                pal(pal.Count - 1).X = clas(i).ValoreCentrale * opz.CoefValoriX
                pal(pal.Count - 1).Y = (clas(i).FrequenzaRelativa / stepc) * opz.CoefValoriY / opz.CoefValoriX
                pal(pal.Count - 1).LineaX = False
                pal(pal.Count - 1).LineaY = False
                pal(pal.Count - 1).Testo = String.Empty
                ' The area width of each dot is one class width in displayed units, so height
                ' times width gives the class's scaled frequency.
                pal(pal.Count - 1).LarghezzaAreaSottesaY = stepc * opz.CoefValoriX
                maxy = Math.Max(maxy, pal(pal.Count - 1).Y)
            Next
        Else
            pal = New List(Of CadDisegniStandard.DatiPallino)(si.CampioneOrdinato.Count + 2)
            For i = 0 To si.CampioneOrdinato.Count - 1
                ' Grouping relies on CampioneOrdinato being sorted. A new dot starts for the
                ' first value or when the scaled value differs from the last dot's X. Otherwise the
                ' value's share is added to that dot.
                If pal.Count <= 0 OrElse si.CampioneOrdinato(i) * opz.CoefValoriX <> pal(pal.Count - 1).X Then
                    pal.Add(New CadDisegniStandard.DatiPallino)
                    pal(pal.Count - 1).LineaX = False
                    pal(pal.Count - 1).LineaY = False
                    pal(pal.Count - 1).Testo = String.Empty
                    pal(pal.Count - 1).Colore = opz.ColoreDatiCampione
                    pal(pal.Count - 1).X = si.CampioneOrdinato(i) * opz.CoefValoriX
                    pal(pal.Count - 1).Y = 0.0#
                End If
                pal(pal.Count - 1).Y += (1 / si.CampioneOrdinato.Count) * opz.CoefValoriY / opz.CoefValoriX
            Next
            ' fest is the count of distinct dots divided by the sample range. It turns each dot's
            ' share into a bar height whose width is range / count. For the sample 10, 12, 12, 15,
            ' 20 there are 4 dots over a range of 10, so fest = 0.4. The 0.4 share at 12 becomes
            ' 0.16 with width 2.5, and the area is 0.4.
            Dim fest = pal.Count / (si.IndiciPosizione.Massimo - si.IndiciPosizione.Minimo)
            For i = 0 To pal.Count - 1
                pal(i).Y = pal(i).Y * fest
                ' The width is stored in displayed units. CoefValoriX / fest equals the scaled
                ' range divided by the dot count.
                pal(i).LarghezzaAreaSottesaY = opz.CoefValoriX / fest
                maxy = Math.Max(maxy, pal(i).Y)
            Next
        End If
        'xk,05
        If xk05.HasValue Then
            pal.Add(New CadDisegniStandard.DatiPallino)
            pal(pal.Count - 1).LineaX = False
            pal(pal.Count - 1).LineaY = True
            pal(pal.Count - 1).Testo = String.Format("Xk,05{1}{0:N1}", xk05.Value * opz.CoefValoriX, Environment.NewLine)
            pal(pal.Count - 1).Colore = Color.Black
            pal(pal.Count - 1).X = xk05.Value * opz.CoefValoriX
            pal(pal.Count - 1).Y = maxy
        End If
        'xmed
        If xmed.HasValue Then
            pal.Add(New CadDisegniStandard.DatiPallino)
            pal(pal.Count - 1).LineaX = False
            pal(pal.Count - 1).LineaY = True
            pal(pal.Count - 1).Testo = String.Format("Xmed{1}{0:N1}", xmed.Value * opz.CoefValoriX, Environment.NewLine)
            pal(pal.Count - 1).Colore = Color.Black
            pal(pal.Count - 1).X = xmed.Value * opz.CoefValoriX
            pal(pal.Count - 1).Y = maxy
        End If
        'xk,95
        If xk95.HasValue Then
            pal.Add(New CadDisegniStandard.DatiPallino)
            pal(pal.Count - 1).LineaX = False
            pal(pal.Count - 1).LineaY = True
            pal(pal.Count - 1).Testo = String.Format("Xk,95{1}{0:N1}", xk95.Value * opz.CoefValoriX, Environment.NewLine)
            pal(pal.Count - 1).Colore = Color.Black
            pal(pal.Count - 1).X = xk95.Value * opz.CoefValoriX
            pal(pal.Count - 1).Y = maxy
        End If
        'Disegno del grafico
        CadDisegniStandard.DisegnaGrafico(dgr, sdat.ToArray, pal.ToArray, dis, isttr_gr, istre_gr, isttr_l0, istre_gr, istte_ti1, istte_ti2, istte_ti3, isttr_l0, isttr_li, isttr_sf, istre_sf)
    End Sub
    ''' <summary>
    ''' Draws one dot per class at its centre, with height equal to the class's relative frequency,
    ''' and no curves. It returns before creating any style when NumeroClassi is not positive.
    ''' </summary>
    Public Sub DisegnaFrequenzaRelativa(
            ByVal si As StatIndici,
            ByVal dis As ICadDisegno,
            ByVal opz As OpzioniGrafico)
        If opz.NumeroClassi <= 0 Then
            Exit Sub
        End If
        'Creazione stili
        Dim isttr_gr = CreaStTrGrafico(dis, opz.Prefisso & "_Grafico", opz)
        Dim istre_gr = CreaStTeGrafico(dis, opz.Prefisso & "_Grafico", opz)
        Dim isttr_l0 = CreaStTrLinea0(dis, opz.Prefisso & "_Linea0", opz)
        Dim isttr_li = CreaStTrLineaI(dis, opz.Prefisso & "_LineaI", opz)
        Dim istte_ti1 = CreaStTeTitolo1(dis, opz.Prefisso & "_Titoli1", opz)
        Dim istte_ti2 = CreaStTeTitolo2(dis, opz.Prefisso & "_Titoli2", opz)
        Dim istte_ti3 = CreaStTeTitolo3(dis, opz.Prefisso & "_Titoli3", opz)
        Dim isttr_sf = CreaStTrSfondo(dis, opz.Prefisso & "_Sfondo", opz)
        Dim istre_sf = CreaStReSfondo(dis, opz.Prefisso & "_Sfondo", opz)
        'Impostazioni grafico
        Dim dgr = New CadDisegniStandard.DatiGrafico
        dgr.Origine = opz.Origine
        dgr.AsseX = G2dVettore.VersoreIx * opz.Larghezza
        dgr.AsseY = G2dVettore.VersoreJy * opz.Altezza
        dgr.NumeroDecimaliX = opz.NumeroDecimaliX
        dgr.ValoriIntermediX = False
        dgr.NumeroDecimaliY = opz.NumeroDecimaliY
        dgr.ValoriIntermediY = False
        dgr.Titolo = opz.TitoloDiagramma
        dgr.TitoloX = opz.TitoloAsseX
        dgr.TitoloY = opz.TitoloAsseY
        'Determinazione dei valori delle serie
        Dim minx = If(opz.MinValoriX.HasValue, opz.MinValoriX.Value, Math.Min(si.IndiciPosizione.Minimo, si.IndiciPosizione.MediaAritmetica - 2 * si.IndiciVariabilita.ScartoQuadraticoMedioN))
        Dim maxx = If(opz.MaxValoriX.HasValue, opz.MaxValoriX.Value, Math.Max(si.IndiciPosizione.Massimo, si.IndiciPosizione.MediaAritmetica + 2 * si.IndiciVariabilita.ScartoQuadraticoMedioN))
        If maxx = minx Then
            DisegnaErroreValori(dis, opz, dgr.Titolo, dgr.TitoloX, String.Format("{0}", Math.Round(minx * opz.CoefValoriX, dgr.NumeroDecimaliX)), isttr_sf, istre_sf, istte_ti1, istte_ti2)
            Exit Sub
        End If
        Dim stepx = (maxx - minx) / (opz.NumeroPunti - 1)
        Dim serie_x(0 To opz.NumeroPunti - 1) As Double
        For i = 0 To opz.NumeroPunti - 1
            serie_x(i) = (minx + stepx * i) * opz.CoefValoriX
        Next
        Dim maxy = 0.0
        Dim sdat = New List(Of CadDisegniStandard.DatiSerie)
        'Pallini
        Dim stepc = (maxx - minx) / opz.NumeroClassi
        Dim clas = si.Raggruppa(minx, maxx, opz.NumeroClassi)
        Dim pal As New List(Of CadDisegniStandard.DatiPallino)(clas.Length + 2)
        For i = 0 To clas.Length - 1
            pal.Add(New CadDisegniStandard.DatiPallino)
            pal(pal.Count - 1).Colore = opz.ColoreDatiCampione
            pal(pal.Count - 1).X = clas(i).ValoreCentrale * opz.CoefValoriX
            ' The height is the raw relative frequency times CoefValoriY, without dividing by the
            ' class width. A frequency of 0.25 with CoefValoriY 100 plots at 25 and is labelled
            ' "25.0" in N1 format.
            pal(pal.Count - 1).Y = clas(i).FrequenzaRelativa * opz.CoefValoriY
            pal(pal.Count - 1).LineaX = False
            pal(pal.Count - 1).LineaY = False
            pal(pal.Count - 1).Testo = String.Format("{0:N1}", clas(i).FrequenzaRelativa * opz.CoefValoriY)
            pal(pal.Count - 1).LarghezzaAreaSottesaY = stepc * opz.CoefValoriX
            maxy = Math.Max(maxy, pal(pal.Count - 1).Y)
        Next
        ' Only explicitly given limits get markers. They are placed after all classes so that maxy
        ' is final.
        If opz.MinValoriX.HasValue Then
            pal.Add(New CadDisegniStandard.DatiPallino)
            pal(pal.Count - 1).LineaX = False
            pal(pal.Count - 1).LineaY = True
            pal(pal.Count - 1).Testo = String.Empty
            pal(pal.Count - 1).Colore = Color.Black
            pal(pal.Count - 1).X = minx * opz.CoefValoriX
            pal(pal.Count - 1).Y = maxy
        End If
        If opz.MaxValoriX.HasValue Then
            pal.Add(New CadDisegniStandard.DatiPallino)
            pal(pal.Count - 1).LineaX = False
            pal(pal.Count - 1).LineaY = True
            pal(pal.Count - 1).Testo = String.Empty
            pal(pal.Count - 1).Colore = Color.Black
            pal(pal.Count - 1).X = maxx * opz.CoefValoriX
            pal(pal.Count - 1).Y = maxy
        End If
        'Disegno del grafico
        CadDisegniStandard.DisegnaGrafico(dgr, sdat.ToArray, pal.ToArray, dis, isttr_gr, istre_gr, isttr_l0, istre_gr, istte_ti1, istte_ti2, istte_ti3, isttr_l0, isttr_li, isttr_sf, istre_sf)
    End Sub
    ''' <summary>
    ''' Replaces the chart when the x range has zero width. It draws a background rectangle of chart
    ''' size, the optional title above the top edge, the optional x-axis title below the bottom
    ''' edge, and a text box filling the rectangle with the explanation.
    ''' </summary>
    Private Sub DisegnaErroreValori(ByVal dis As ICadDisegno, ByVal opz As OpzioniGrafico, ByVal tit As String, ByVal titx As String, ByVal valx As String, ByVal isttr_sf As Integer, ByVal istre_sf As Integer, ByVal istte_ti1 As Integer, ByVal istte_ti2 As Integer)
        Dim vx = G2dVettore.VersoreIx * opz.Larghezza
        Dim vy = G2dVettore.VersoreJy * opz.Altezza
        ' The vertices run counter-clockwise from Origine: bottom-left, bottom-right, top-right,
        ' top-left. The text box below reads its width and height from vertices 0, 1 and 3.
        Dim ps = New G2dPoligono(4)
        ps.Vertice(0) = opz.Origine
        ps.Vertice(1) = opz.Origine + vx
        ps.Vertice(2) = opz.Origine + vx + vy
        ps.Vertice(3) = opz.Origine + vy
        dis.AggiungiPoligono(ps, String.Empty, Color.Black, isttr_sf, istre_sf)
        If Not String.IsNullOrEmpty(tit) Then
            Dim ptt = opz.Origine + vy + (0.5 * vx)
            Dim rtt = G2d.Angolo(opz.Origine + vy + G2dVettore.VersoreIx, ptt, opz.Origine + vy)
            dis.AggiungiTesto(ptt, tit, rtt, G2d.Allineamento.SopraCentro, String.Empty, Color.Black, istte_ti1)
        End If
        If Not String.IsNullOrEmpty(titx) Then
            Dim ptt = opz.Origine + (0.5 * vx)
            Dim std = dis.Stili.StileTesto(istte_ti2)
            ' The style height is converted to a drawing length with LunghezzaRealeDaStile. The
            ' anchor is then moved that distance opposite vy, so the x title sits one text height
            ' below the bottom edge.
            Dim ltt = std.Testo.Altezza
            ltt = dis.LunghezzaRealeDaStile(ltt, std.DimensioniStile)
            Dim vv = -1.0# * vy
            vv.Versore()
            ptt += ltt * vv
            Dim rtt = G2d.Angolo(opz.Origine + G2dVettore.VersoreIx, opz.Origine + vx, opz.Origine)
            dis.AggiungiTesto(ptt, titx, rtt, G2d.Allineamento.SottoCentro, String.Empty, Color.Black, istte_ti2)
        End If
        ' The English and Italian messages differ in line order. In the Italian version the value
        ' ends the text without a trailing line break.
        Dim txt As New Text.StringBuilder
        If String.Compare(opz.CodiceLingua, "en", True) = 0 Then
            txt.AppendLine("The results are not significant")
            txt.AppendLine("the variable")
            If Not String.IsNullOrEmpty(titx) Then
                txt.AppendLine(titx)
            End If
            txt.AppendLine("assumes the value ")
            txt.Append(valx)
            txt.AppendLine(" everywhere")
        Else
            txt.AppendLine("Analisi non significativa")
            txt.AppendLine("il parametro")
            If Not String.IsNullOrEmpty(titx) Then
                txt.AppendLine(titx)
            End If
            txt.AppendLine("assume ovunque")
            txt.AppendLine("il valore ")
            txt.Append(valx)
        End If
        ' The text box is as large as the background rectangle and centred, so the message is
        ' centred within the chart area.
        dis.AggiungiCasellaTesto(ps.Vertice(0), ps.Vertice(1).x - ps.Vertice(0).x, ps.Vertice(3).y - ps.Vertice(0).y, txt.ToString, 0.0#, G2d.Allineamento.Centrato, Cad.MCAdattamento.Zero, G2d.MarginiRett.Zero, String.Empty, Color.Black, istte_ti1)
    End Sub
    ''' <summary>
    ''' Every style helper follows the same pattern. It looks the style up by name, creates it with
    ''' size 1 if it is missing, then sets every property it uses. Sizes are clamped to at least
    ''' 0.001 after conversion to Single, so zero or negative coefficients still give a positive
    ''' width or height.
    ''' </summary>
    Private Function CreaStTrGrafico(ByVal dis As ICadDisegno, ByVal nomest As String, ByVal opz As OpzioniGrafico) As Integer
        Dim st As CadStileTratto = Nothing
        If Not dis.Stili.ContieneStileTratto(nomest) Then
            st = dis.Stili.AggiungiStileTratto(nomest, 1.0!, False)
        Else
            st = dis.Stili.StileTratto(nomest)
        End If
        Dim sp = Math.Max(Convert.ToSingle(opz.SpessoreLineaGrafico), 0.001!)
        st.Tratto.Spessore = sp
        ' All styles use DimensioniStile.Testo. DisegnaErroreValori depends on this when it
        ' converts a text style height with LunghezzaRealeDaStile.
        st.DimensioniStile = Cad.DimensioniStile.Testo
        st.UsaRiempimento = False
        Return st.Indice
    End Function
    Private Function CreaStTeGrafico(ByVal dis As ICadDisegno, ByVal nomest As String, ByVal opz As OpzioniGrafico) As Integer
        Dim st As CadStileTesto = Nothing
        If Not dis.Stili.ContieneStileTesto(nomest) Then
            st = dis.Stili.AggiungiStileTesto(nomest, 1.0!, "Arial", False)
        Else
            st = dis.Stili.StileTesto(nomest)
        End If
        Dim at = Math.Max(Convert.ToSingle(opz.AltezzaTestoGrafico), 0.001!)
        st.DimensioniStile = Cad.DimensioniStile.Testo
        st.Testo.Altezza = at
        st.RiempimentoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        st.RiempimentoTesto.Colore = Color.Black
        Return st.Indice
    End Function
    Private Function CreaStTrLinea0(ByVal dis As ICadDisegno, ByVal nomest As String, ByVal opz As OpzioniGrafico) As Integer
        Dim st As CadStileTratto = Nothing
        If Not dis.Stili.ContieneStileTratto(nomest) Then
            st = dis.Stili.AggiungiStileTratto(nomest, 1.0!, False)
        Else
            st = dis.Stili.StileTratto(nomest)
        End If
        Dim sp = Math.Max(Convert.ToSingle(opz.SpessoreLinea0), 0.001!)
        st.Tratto.Spessore = sp
        ' The dash pattern scales with the line width: a dash of 5 widths, then a gap of 2.5
        ' widths. With the default Linea0 width of ≈ 0.047, that is about 0.233 and 0.117.
        st.Tratto.Tratteggio = New Single() {sp * 5, sp * 2.5!}
        st.DimensioniStile = Cad.DimensioniStile.Testo
        st.UsaRiempimento = False
        Return st.Indice
    End Function
    Private Function CreaStTrLineaI(ByVal dis As ICadDisegno, ByVal nomest As String, ByVal opz As OpzioniGrafico) As Integer
        Dim st As CadStileTratto = Nothing
        If Not dis.Stili.ContieneStileTratto(nomest) Then
            st = dis.Stili.AggiungiStileTratto(nomest, 1.0!, False)
        Else
            st = dis.Stili.StileTratto(nomest)
        End If
        Dim sp = Math.Max(Convert.ToSingle(opz.SpessoreLineaI), 0.001!)
        st.Tratto.Spessore = sp
        st.Tratto.Tratteggio = New Single() {sp * 5, sp * 2.5!}
        st.DimensioniStile = Cad.DimensioniStile.Testo
        st.UsaRiempimento = False
        Return st.Indice
    End Function
    Private Function CreaStTeTitolo1(ByVal dis As ICadDisegno, ByVal nomest As String, ByVal opz As OpzioniGrafico) As Integer
        Dim st As CadStileTesto = Nothing
        If Not dis.Stili.ContieneStileTesto(nomest) Then
            st = dis.Stili.AggiungiStileTesto(nomest, 1.0!, "Arial", False)
        Else
            st = dis.Stili.StileTesto(nomest)
        End If
        Dim at = Math.Max(Convert.ToSingle(opz.AltezzaTesto1), 0.001!)
        st.DimensioniStile = Cad.DimensioniStile.Testo
        st.Testo.Altezza = at
        st.RiempimentoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        st.RiempimentoTesto.Colore = Color.Black
        Return st.Indice
    End Function
    Private Function CreaStTeTitolo2(ByVal dis As ICadDisegno, ByVal nomest As String, ByVal opz As OpzioniGrafico) As Integer
        Dim st As CadStileTesto = Nothing
        If Not dis.Stili.ContieneStileTesto(nomest) Then
            st = dis.Stili.AggiungiStileTesto(nomest, 1.0!, "Arial", False)
        Else
            st = dis.Stili.StileTesto(nomest)
        End If
        Dim at = Math.Max(Convert.ToSingle(opz.AltezzaTesto2), 0.001!)
        st.DimensioniStile = Cad.DimensioniStile.Testo
        st.Testo.Altezza = at
        st.RiempimentoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        st.RiempimentoTesto.Colore = Color.Black
        Return st.Indice
    End Function
    Private Function CreaStTeTitolo3(ByVal dis As ICadDisegno, ByVal nomest As String, ByVal opz As OpzioniGrafico) As Integer
        Dim st As CadStileTesto = Nothing
        If Not dis.Stili.ContieneStileTesto(nomest) Then
            st = dis.Stili.AggiungiStileTesto(nomest, 1.0!, "Arial", False)
        Else
            st = dis.Stili.StileTesto(nomest)
        End If
        Dim at = Math.Max(Convert.ToSingle(opz.AltezzaTesto3), 0.001!)
        st.DimensioniStile = Cad.DimensioniStile.Testo
        st.Testo.Altezza = at
        st.RiempimentoTesto.Tipo = CadDatiTinta.TipoRetino.Solido
        st.RiempimentoTesto.Colore = Color.Black
        Return st.Indice
    End Function
    Private Function CreaStTrSfondo(ByVal dis As ICadDisegno, ByVal nomest As String, ByVal opz As OpzioniGrafico) As Integer
        Dim st As CadStileTratto = Nothing
        If Not dis.Stili.ContieneStileTratto(nomest) Then
            st = dis.Stili.AggiungiStileTratto(nomest, 1.0!, False)
        Else
            st = dis.Stili.StileTratto(nomest)
        End If
        Dim sp = Math.Max(Convert.ToSingle(opz.SpessoreLineaSfondo), 0.001!)
        st.Tratto.Spessore = sp
        st.DimensioniStile = Cad.DimensioniStile.Testo
        ' The background stroke style has a solid black fill, while the matching hatch style below
        ' fills with WhiteSmoke. Both are passed to AggiungiPoligono and DisegnaGrafico.
        st.UsaRiempimento = True
        st.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        st.Riempimento.Colore = Color.Black
        Return st.Indice
    End Function
    ''' <summary>
    ''' The hatch style is created without a size argument. Like the other styles, its fill settings
    ''' are overwritten on every call.
    ''' </summary>
    Private Function CreaStReSfondo(ByVal dis As ICadDisegno, ByVal nomest As String, ByVal opz As OpzioniGrafico) As Integer
        Dim st As CadStileRetino = Nothing
        If Not dis.Stili.ContieneStileRetino(nomest) Then
            st = dis.Stili.AggiungiStileRetino(nomest, False)
        Else
            st = dis.Stili.StileRetino(nomest)
        End If
        st.DimensioniStile = Cad.DimensioniStile.Testo
        st.UsaRiempimento = True
        st.Riempimento.Tipo = CadDatiTinta.TipoRetino.Solido
        st.Riempimento.Colore = Color.WhiteSmoke
        Return st.Indice
    End Function
End Module
