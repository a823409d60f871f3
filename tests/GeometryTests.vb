Imports System.Xml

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
        Using wrt As XmlWriter = XmlWriter.Create(sw)
            o.ConvertiInXml(wrt, "urn:midevan")
        End Using
        Return sw.ToString()
    End Function

    Private Shared Sub DaXml(o As IXmlConvertibile, xml As String)
        Using rdr As XmlReader = XmlReader.Create(New StringReader(xml))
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

        File.WriteAllText(fn, "ncols 2" & vbLf & "nrows 1" & vbLf & "xllcorner 0" & vbLf & "yllcorner 0" & vbLf &
                              "cellsize 1" & vbLf & "NODATA_value -1" & vbLf & "1 x" & vbLf)
        Dim m As New LettoreAsc()
        Assert.False(m.ApriFileAsc(fn))
        Assert.False(m.Esito.Value)
        File.Delete(fn)
    End Sub

End Class
