''' <summary>J14-J19: geometria piana, contorni e DXF, fisica del moto, lettori di file ASCII.</summary>
Public Class GeometryTests

    Private Shared Function Poligono(ParamArray xy() As Double) As G2dPoligono
        Dim p As New G2dPoligono()
        For i As Integer = 0 To xy.Length - 1 Step 2
            p.Aggiungi(New G2dPunto(xy(i), xy(i + 1)))
        Next
        Return p
    End Function

    Private Shared Function Area(p As G2dPoligono) As Double
        Dim a As Double = 0
        For i As Integer = 0 To p.NumVertici - 1
            a += p.Vertice(i).x * p.Vertice(i + 1).y - p.Vertice(i + 1).x * p.Vertice(i).y
        Next
        Return a / 2
    End Function

    Private Shared Function InXml(o As IXmlConvertibile) As String
        Dim sw As New StringWriter()
        Using wrt As Xml.XmlWriter = Xml.XmlWriter.Create(sw)
            o.ConvertiInXml(wrt, "urn:midevan")
        End Using
        Return sw.ToString()
    End Function

    Private Shared Sub DaXml(o As IXmlConvertibile, testo As String)
        Using rdr As Xml.XmlReader = Xml.XmlReader.Create(New StringReader(testo))
            rdr.MoveToContent()
            o.ConvertiDaXml(rdr, "urn:midevan")
        End Using
    End Sub

    ''' <summary>J14: un quadrato tagliato da una retta verticale dà due rettangoli; lo stato torna uguale da XML.</summary>
    <Fact>
    Public Sub TagliaQuadratoInDue()
        Dim tp As New G2dTagliaPoligono()
        tp.Taglia(Poligono(0, 0, 2, 0, 2, 2, 0, 2), New G2dPunto(0.5, -1), New G2dVettore(0, 1))

        Assert.Equal(2, tp.NumeroPoligoni)
        Dim aree As New List(Of Double)
        For i As Integer = 0 To 1
            Assert.Equal(4, tp.Poligono(i).NumVertici)
            aree.Add(Math.Abs(Area(tp.Poligono(i))))
        Next
        aree.Sort()
        Assert.Equal(1.0, aree(0), 9)
        Assert.Equal(3.0, aree(1), 9)

        Dim letto As New G2dTagliaPoligono()
        DaXml(letto, InXml(tp))
        Assert.True(letto = tp)
    End Sub

    ''' <summary>J14: una U oraria tagliata fra i bracci dà tre pezzi; una diagonale per due vertici dà due triangoli; una retta sul lato superiore o che tocca solo vertici non taglia.</summary>
    <Fact>
    Public Sub TagliaConcavoEPerVertici()
        Dim tp As New G2dTagliaPoligono()
        tp.Taglia(Poligono(0, 3, 1, 3, 1, 1, 2, 1, 2, 3, 3, 3, 3, 0, 0, 0), New G2dPunto(0, 2), G2dVettore.VersoreIx)
        Assert.Equal(3, tp.NumeroPoligoni)
        Assert.Equal({1.0, 1.0, 5.0}, Enumerable.Range(0, 3).Select(Function(i) Math.Abs(Area(tp.Poligono(i)))).OrderBy(Function(a) a).ToArray())

        Dim quadrato As G2dPoligono = Poligono(0, 0, 2, 0, 2, 2, 0, 2)
        tp.Taglia(quadrato, G2dPunto.Zero, New G2dVettore(1, 1))
        Assert.Equal(2, tp.NumeroPoligoni)
        Assert.Equal(3, tp.Poligono(0).NumVertici)
        Assert.Equal(2.0, Math.Abs(Area(tp.Poligono(0))), 9)

        tp.Taglia(quadrato, New G2dPunto(0, 2), G2dVettore.VersoreIx)
        Assert.Equal(0, tp.NumeroPoligoni)

        ' Un vertice solo toccato contava come attraversamento: y = 0 tocca la W senza tagliarla, y = 2 la taglia in quattro
        Dim w As G2dPoligono = Poligono(0, 0, 1, 2, 2, 0, 3, 2, 4, 0, 4, 4, 0, 4)
        tp.Taglia(w, G2dPunto.Zero, G2dVettore.VersoreIx)
        Assert.Equal(0, tp.NumeroPoligoni)
        tp.Taglia(w, New G2dPunto(0, 2), G2dVettore.VersoreIx)
        Assert.Equal({1.0, 1.0, 2.0, 8.0}, Enumerable.Range(0, tp.NumeroPoligoni).Select(Function(i) Math.Round(Math.Abs(Area(tp.Poligono(i))), 9)).OrderBy(Function(a) a).ToArray())
    End Sub

    ''' <summary>J15: un poligono concavo di n vertici, in entrambi i versi, dà n - 2 triangoli che ne coprono l'area.</summary>
    <Fact>
    Public Sub TriangolaPoligonoConcavo()
        Dim ccw As G2dPoligono = Poligono(0, 0, 4, 0, 4, 3, 2, 1, 0, 3, -1, 1)
        Dim cw As G2dPoligono = Poligono(0, 3, 2, 1, 4, 3, 4, 0, 0, 0, -1, 1)
        For Each pol As G2dPoligono In {ccw, cw}
            Dim tri As New G2dTriPolIndici()
            tri.Suddividi(pol)
            Assert.Equal(pol.NumVertici - 2, tri.NumTriangoli)
            Dim somma As Double = 0
            For i As Integer = 0 To tri.NumTriangoli - 1
                Dim p0, p1, p2 As G2dPunto
                tri.Triangolo(i, p0, p1, p2)
                Dim a As Double = G2d.AreaTriangolo2(p0, p1, p2) / 2
                Assert.True(Math.Sign(a) = Math.Sign(Area(pol)))
                somma += Math.Abs(a)
            Next
            Assert.Equal(Math.Abs(Area(pol)), somma, 9)
        Next
    End Sub

    ''' <summary>J16: contorno attorno a un punto da quattro segmenti sciolti che si incrociano, poi esportazione DXF.</summary>
    <Fact>
    Public Sub ContornoDaSegmentiEDxf()
        Dim tc As New G2dTrovaContorno()
        tc.Aggiungi(New G2dPunto(-1, 0), New G2dPunto(5, 0))
        tc.Aggiungi(New G2dPunto(5, 4), New G2dPunto(-1, 4))
        tc.Aggiungi(New G2dPunto(0, 5), New G2dPunto(0, -1))
        tc.Aggiungi(New G2dPunto(4, -1), New G2dPunto(4, 5))
        tc.PuntoDiCalcolo = New G2dPunto(2, 2)

        Assert.True(tc.Calcola())
        Dim pol As G2dPoligono = tc.PoligonoCalcolato
        Assert.Equal(4, pol.NumVertici)
        Assert.Equal(16.0, Area(pol), 9)
        For i As Integer = 0 To 3
            Assert.Contains(pol.Vertice(i), {New G2dPunto(0, 0), New G2dPunto(4, 0), New G2dPunto(4, 4), New G2dPunto(0, 4)})
        Next

        Dim fn As String = Path.GetTempFileName()
        tc.EsportaDxf(fn)
        Dim righe As String() = File.ReadAllLines(fn).Select(Function(s) s.Trim()).ToArray()
        Assert.Equal(6, righe.Count(Function(s) s = "LINE"))
        Assert.Equal(1, righe.Count(Function(s) s = "POLYLINE"))
        Assert.Equal(4, righe.Count(Function(s) s = "VERTEX"))
        Assert.Contains("Poligono", righe)
        Assert.Equal("EOF", righe.Last())
        File.Delete(fn)
    End Sub

    ''' <summary>J16: un punto senza segmenti alla sua destra non ha contorno; il poligono calcolato resta vuoto.</summary>
    <Fact>
    Public Sub ContornoSenzaSegmentiADestraFallisce()
        Dim tc As New G2dTrovaContorno()
        tc.Aggiungi(New List(Of G2dPunto) From {New G2dPunto(0, 0), New G2dPunto(4, 0), New G2dPunto(4, 4), New G2dPunto(0, 4), New G2dPunto(0, 0)})
        tc.PuntoDiCalcolo = New G2dPunto(6, 2)
        Assert.False(tc.Calcola())
        Assert.Equal(0, tc.PoligonoCalcolato.NumVertici)
    End Sub

    ''' <summary>Esegue la lettura con la cultura di sistema italiana, a virgola decimale.</summary>
    Friend Shared Function InItaliano(leggi As Func(Of Boolean)) As Boolean
        Dim cu As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        Try
            Return leggi()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = cu
        End Try
    End Function

    ''' <summary>Sottoclasse come quella di un chiamante, per leggere i risultati Protected del lettore ASC.</summary>
    Private Class LettoreAsc
        Inherits DtmAscLettore
        Public Esito As Boolean? = Nothing
        Public Function Punto(ir As Integer, ic As Integer) As G3dPunto
            Return LeggiPunto(ir, ic)
        End Function
        Public Function ZMin() As Double
            Return ZMinNoNoData(0.001)
        End Function
        Public Function Angolo() As G2dPunto
            Return New G2dPunto(XllCorner, YllCorner)
        End Function
        Protected Overrides Sub ConclusaLettura(rl As Boolean)
            Esito = rl
        End Sub
    End Class

    ''' <summary>J18: griglia ASCII letta in punti relativi alla griglia; un valore non numerico fa fallire la lettura.</summary>
    <Fact>
    Public Sub LeggeGrigliaAsc()
        Dim fn As String = Path.GetTempFileName()
        File.WriteAllText(fn, "ncols 3" & vbLf & "nrows 2" & vbLf & "xllcorner 100" & vbLf & "yllcorner 200" & vbLf &
                              "cellsize 10" & vbLf & "NODATA_value -9999" & vbLf & "1 2 3" & vbLf & "4 -9999 0.5" & vbLf)
        Dim l As New LettoreAsc()
        Assert.True(l.ApriFileAsc(fn))
        Assert.Equal(New G3dPunto(0, 10, 1), l.Punto(0, 0))
        Assert.Equal(New G3dPunto(20, 0, 0.5), l.Punto(1, 2))
        Assert.Equal(0.5, l.ZMin())

        ' xllcenter è il centro della cella in basso a sinistra: l'angolo dista mezza cella, non mezza griglia
        File.WriteAllText(fn, "ncols 3" & vbLf & "nrows 2" & vbLf & "xllcenter 100" & vbLf & "yllcenter 200" & vbLf &
                              "cellsize 2" & vbLf & "1 2 3" & vbLf & "4 5 6" & vbLf)
        Dim c As New LettoreAsc()
        Assert.True(c.ApriFileAsc(fn))
        Assert.Equal(New G2dPunto(99, 199), c.Angolo())

        ' Senza riga NODATA una sola riga di dati, l'ultima del file, andava persa
        File.WriteAllText(fn, "ncols 3" & vbLf & "nrows 1" & vbLf & "xllcorner 0" & vbLf & "yllcorner 0" & vbLf &
                              "cellsize 10" & vbLf & "1 2 3" & vbLf)
        Dim u As New LettoreAsc()
        Assert.True(u.ApriFileAsc(fn))
        Assert.Equal({1.0, 2.0, 3.0}, Enumerable.Range(0, 3).Select(Function(ic) u.Punto(0, ic).z).ToArray())

        File.WriteAllText(fn, "ncols 2" & vbLf & "nrows 1" & vbLf & "xllcorner 0" & vbLf & "yllcorner 0" & vbLf &
                              "cellsize 1" & vbLf & "NODATA_value -1" & vbLf & "1 x" & vbLf)
        Dim m As New LettoreAsc()
        Assert.False(m.ApriFileAsc(fn))
        Assert.False(m.Esito.Value)

        ' Con la virgola decimale di sistema il punto era letto come separatore delle migliaia
        File.WriteAllText(fn, "ncols 1" & vbLf & "nrows 1" & vbLf & "xllcorner 0.5" & vbLf & "yllcorner 0" & vbLf &
                              "cellsize 1" & vbLf & "12.5" & vbLf)
        Dim d As New LettoreAsc()
        Assert.True(InItaliano(Function() d.ApriFileAsc(fn)))
        Assert.Equal(12.5, d.Punto(0, 0).z)
        Assert.Equal(0.5, d.Angolo().X)
        File.Delete(fn)
    End Sub

    ''' <summary>J17: caduta libera da 10 m: posizione dopo 1 s e istante di arrivo al suolo come da formula chiusa.</summary>
    <Fact>
    Public Sub CadutaLibera()
        Dim p0 As New G3dPunto(1, 2, 10)
        Dim g As New G3dVettore(0, 0, -Fis.gn)
        Dim p As G3dPunto = Fis.MotoUniAccelerato(p0, G3dVettore.Zero, g, 1.0)
        Assert.Equal(10 - Fis.gn / 2, p.z, 12)
        Assert.Equal(1.0, p.x, 12)

        Dim t0, t1 As Double
        Assert.Equal(2, Fis.MotoUniAcceleratoIntersecaPiano(p0, G3dVettore.Zero, g, G3dPunto.Zero, G3dVettore.VersoreKz, t0, t1))
        Assert.Equal(Math.Sqrt(2 * 10 / Fis.gn), Math.Max(t0, t1), 9)
        ' Da 1000 m con attrito viscoso e precisione 1E-15, sotto il passo dei Double attorno all'istante d'arrivo
        Dim mu As New G3dVettore(0.1, 0.1, 0.1), pv As New G3dPunto(0, 0, 1000)
        Assert.Equal(1, Fis.MotoUniAcceleratoVisLinIntersecaPiano(pv, G3dVettore.Zero, g, 1, mu, G3dPunto.Zero, G3dVettore.VersoreKz, t0, t1, 0, 0.000000000000001))
        Assert.Equal(0, Fis.MotoUniAcceleratoVisLin(pv, G3dVettore.Zero, g, 1, mu, t0).z, 9)
    End Sub

    ''' <summary>J17: scorrimento su un piano inclinato 3:4 fino a una retta (con attrito) e fino al bordo di un triangolo (senza).</summary>
    <Fact>
    Public Sub ScorrimentoSuPianoInclinato()
        ' Retta x = 4 raggiunta dopo 5 m lungo la pendenza, accelerazione g (sin - tan(fi) cos)
        Dim t0, t1 As Double
        Dim n As Integer = Fis.MotoScorrimentoIntersecaRetta(G2dPunto.Zero, G2dVettore.Zero, New G2dVettore(0, -Fis.gn),
                                                             G2dPunto.Zero, New G2dPunto(4, -3), New G2dPunto(4, 0), G2dVettore.VersoreJy, 10.0, t0, t1)
        Dim acc As Double = Fis.gn * (0.6 - Math.Tan(10 * Math.PI / 180) * 0.8)
        Assert.Equal(2, n)
        Assert.Equal(Math.Sqrt(2 * 5 / acc), Math.Max(t0, t1), 9)

        ' Triangolo nel piano di normale (0.6, 0, 0.8): dal punto interno il corpo scende di 2.75 m fino all'ipotenusa
        Dim pu As G3dPunto, vu As G3dVettore, wu, tu As Double
        Dim r As Integer = Fis.MotoScorrimento(New G3dPunto(0.8, 1, -0.6), G3dVettore.Zero, 0, New G3dVettore(0, 0, -Fis.gn),
                                               G3dPunto.Zero, New G3dPunto(4, 0, -3), New G3dPunto(0, 4, 0), 0, 0, 0, 0, pu, vu, wu, tu, 0.00000001)
        Assert.True(r >= 3)
        Assert.Equal(3.0, pu.x, 9)
        Assert.Equal(-2.25, pu.z, 9)
        Assert.Equal(Math.Sqrt(2 * 2.75 / (0.6 * Fis.gn)), tu, 9)

        ' Corpo fermo con attrito prevalente: resta fermo (l'attrito lo spingeva in salita), scorrendo e rotolando, in 2D e 3D
        Dim g2 As New G2dVettore(0, -Fis.gn), g3 As New G3dVettore(0, 0, -Fis.gn), vn As New G3dVettore(1, 0, 1)
        vn.Versore()
        Dim p2 As G2dPunto, v2 As G2dVettore, p3 As G3dPunto, v3 As G3dVettore, w As Double
        Fis.MotoScorrimento(G2dPunto.Zero, G2dVettore.Zero, 0, g2, G2dPunto.Zero, New G2dPunto(10, -10), 60.0, 0, 0, 0, 1.0, p2, v2, w, 0.00000001)
        Assert.True(p2 = G2dPunto.Zero AndAlso v2.Modulo = 0)
        Fis.MotoRotolamento(G2dPunto.Zero, G2dVettore.Zero, g2, G2dPunto.Zero, New G2dPunto(10, -10), 1.5, 1, 1, 0.5, 1.0, p2, v2, w, 0.00000001)
        Assert.True(p2 = G2dPunto.Zero AndAlso v2.Modulo = 0)
        Fis.MotoScorrimento(G3dPunto.Zero, G3dVettore.Zero, 0, g3, vn, 60.0, 0, 0, 0, 1.0, p3, v3, w, 0.00000001)
        Assert.True(p3 = G3dPunto.Zero AndAlso v3.Modulo = 0)
        Fis.MotoRotolamento(G3dPunto.Zero, G3dVettore.Zero, g3, vn, 1.5, 1, 1, 0.5, 1.0, p3, v3, w, 0.00000001)
        Assert.True(p3 = G3dPunto.Zero AndAlso v3.Modulo = 0)

        ' Retta dietro il corpo: tempo negativo (la distanza non aveva segno e dava t = +1)
        Assert.Equal(1, Fis.MotoScorrimentoIntersecaRetta(New G2dPunto(5, 0), New G2dVettore(2, 0), g2, G2dPunto.Zero, New G2dPunto(10, 0),
                                                          New G2dPunto(3, 0), G2dVettore.VersoreJy, 0, t0, t1))
        Assert.Equal(-1.0, t0, 9)
        Assert.Equal(1, Fis.MotoRotolamentoIntersecaRetta(New G2dPunto(5, 0), New G2dVettore(2, 0), g2, G2dPunto.Zero, New G2dPunto(10, 0),
                                                          New G2dPunto(3, 0), G2dVettore.VersoreJy, 0, 1, 1, 0.5, t0, t1))
        Assert.Equal(-1.0, t0, 9)
    End Sub

    ''' <summary>Sottoclasse come quella di un chiamante, per leggere i risultati Protected del lettore XYZ.</summary>
    Private Class LettoreXyz
        Inherits XyzAscLettore
        Public Sub New()
            MyBase.New(0.001)
        End Sub
        Public Function Griglia() As Double()()
            Return {PtX, PtY}
        End Function
        Public Function Quota(ir As Integer, ic As Integer, ByRef z As Double) As Boolean
            Dim p As G3dPunto
            Dim ok As Boolean = LeggiPunto(ir, ic, p)
            z = p.z
            Return ok
        End Function
        Public ReadOnly Property QuotaMin As Double
            Get
                Return Zmin
            End Get
        End Property
    End Class

    ''' <summary>J19: punti XYZ ordinati in griglia (ascisse entro la precisione unite, nodo mancante segnalato); una riga di due colonne fa fallire la lettura.</summary>
    <Fact>
    Public Sub LeggePuntiXyz()
        Dim fn As String = Path.GetTempFileName()
        File.WriteAllText(fn, "X;Y;Z" & vbLf & "10;0;2" & vbLf & "0;0;1" & vbLf & "20;0;5" & vbLf &
                              "0;20;3" & vbLf & "10.0004;20;4" & vbLf)
        Dim l As New LettoreXyz()
        Assert.True(l.ApriFileXyz(fn))
        Assert.Equal({0.0, 10.0, 20.0}, l.Griglia()(0))
        Assert.Equal({0.0, 20.0}, l.Griglia()(1))
        Dim z As Double
        Assert.True(l.Quota(1, 1, z))
        Assert.Equal(4.0, z)
        Assert.False(l.Quota(1, 2, z))
        Assert.Equal(1.0, l.QuotaMin)

        ' Una prima riga con coordinata negativa era scartata come intestazione
        File.WriteAllText(fn, "-5,0,1" & vbLf & "5,0,2" & vbLf)
        Dim m As New LettoreXyz()
        Assert.True(m.ApriFileXyz(fn))
        Assert.Equal({-5.0, 5.0}, m.Griglia()(0))
        Assert.Equal(1.0, m.QuotaMin)

        File.WriteAllText(fn, "0 0" & vbLf & "1 1" & vbLf)
        Assert.False(New LettoreXyz().ApriFileXyz(fn))

        File.WriteAllText(fn, "0;0;12.5" & vbLf & "1.5;0;2" & vbLf)
        Dim c As New LettoreXyz()
        Assert.True(InItaliano(Function() c.ApriFileXyz(fn)))
        Assert.Equal({0.0, 1.5}, c.Griglia()(0))
        Assert.True(c.Quota(0, 0, z))
        Assert.Equal(12.5, z)
        File.Delete(fn)
    End Sub

End Class
