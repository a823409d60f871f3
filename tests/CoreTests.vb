''' <summary>
''' Jobs J1-J11 (functions, integration, piecewise-linear law, matrices, eigen-decomposition,
''' tensor, limit coordinates, Gaussian numbers, statistics, distributions) and the error paths
''' they rest on.
''' </summary>
Public Class CoreTests

    Private Const NS As String = "urn:midevan:test"

    ''' <summary>Writes the objects inside one root element and returns the XML text.</summary>
    Private Shared Function ScriviXml(ParamArray oggetti() As IXmlConvertibile) As String
        Dim sw As New StringWriter()
        Using wrt As XmlWriter = XmlWriter.Create(sw, New XmlWriterSettings With {.Indent = True})
            wrt.WriteStartElement("mv", "Radice", NS)
            For Each o As IXmlConvertibile In oggetti
                o.ConvertiInXml(wrt, NS)
            Next
            wrt.WriteEndElement()
        End Using
        Return sw.ToString()
    End Function

    ''' <summary>Opens the XML text and places the reader on the first element inside the root.</summary>
    Private Shared Function ApriXml(xml As String) As XmlReader
        Dim rdr As XmlReader = XmlReader.Create(New StringReader(xml))
        rdr.MoveToContent()
        rdr.Read()
        rdr.MoveToContent()
        Return rdr
    End Function

    ''' <summary>Binary round trip through the object's own writer and reader.</summary>
    Private Shared Sub CopiaBin(da As IBinConvertibile, a As IBinConvertibile)
        Dim ms As New MemoryStream()
        da.ConvertiInBin(New BinaryWriter(ms))
        ms.Position = 0
        a.ConvertiDaBin(New BinaryReader(ms))
    End Sub

    ' J1
    <Fact>
    Public Sub J1_FunzioniECombinazioni()
        Dim x2 As New MatFunPotenza(2)
        Dim xPiu1 As New MatFunBinomio(1)
        Dim doppio As New MatFunDelegato(Function(x) 2 * x)
        Assert.Equal(16.0, (x2 + xPiu1 * doppio).Valore(2.0), 12)      ' 4 + 3*4
        Assert.Equal(16.0, New MatFunOpComponi(xPiu1, x2).Valore(3.0), 12)  ' (3+1)^2
        Assert.Equal(7.0, New MatFunCostante(7).Valore(100.0))
    End Sub

    ' Slip mended in MatFunzione's - and /: the left operand comes first.
    <Fact>
    Public Sub J1_SottrazioneEDivisioneNellOrdineDegliOperandi()
        Dim a As New MatFunCostante(5)
        Dim b As New MatFunCostante(2)
        Assert.Equal(3.0, (a - b).Valore(0.0))
        Assert.Equal(2.5, (a / b).Valore(0.0))
    End Sub

    ' J2
    <Fact>
    Public Sub J2_IntegrazioneNumerica()
        Dim f As New MatFunPotenza(2)        ' integral from 0 to 3 of x^2 = 9
        Assert.Equal(9.0, New MatFunIntSimpson().Integra(0, 3, f), 6)
        Assert.Equal(9.0, New MatFunIntTrapezi().Integra(0, 3, f), 4)
        Assert.Equal(9.0, New MatFunIntClassico(MatFunIntClassico.TipoFormula.Simpson3, 10, 1.0, False).Integra(0, 3, f), 9)
        Assert.Equal(9.0, New MatFunIntSomma(1000, 10.0, 0.0).Integra(0, 3, f), 4)
        ' SimpsonN with the default EsteseNumero 10 ran on an even point count; Simpson is exact for x^2.
        Dim sn As New MatFunIntClassico() With {.Formula = MatFunIntClassico.TipoFormula.SimpsonN}
        Assert.Equal(9.0, sn.Integra(0, 9, New MatFunCostante(1)), 9)
        Assert.Equal(243.0, sn.Integra(0, 9, f), 9)
        ' The interval count was rounded to nearest: 25 / max 10 must give 3 intervals, 3.5 / min 1
        ' must give 3 (midpoint rule on n intervals: exact - span * h^2 / 12).
        Assert.Equal(25.0 ^ 3 / 3 - 25 * (25.0 / 3) ^ 2 / 12, New MatFunIntSomma(1, 10, 1).Integra(0, 25, f), 9)
        Assert.Equal(3.5 ^ 3 / 3 - 3.5 * (3.5 / 3) ^ 2 / 12, New MatFunIntSomma(10, 10, 1).Integra(0, 3.5, f), 9)
    End Sub

    ' J3
    <Fact>
    Public Sub J3_LineaSpezzata()
        Dim l As New MatFunLineaSpezzata()
        l.PuntoAggiungi(0, 0)
        l.PuntoAggiungi(10, 20)
        l.PuntoAggiungi(20, 20)
        Assert.Equal(10.0, l.Valore(5.0), 12)
        Assert.Equal(5.0, l.CalcolaX(10.0), 12)
        Dim p As MatFunLineaSpezzata.Posizione = l.PosizioneDaX(5.0)
        Assert.True(l.AggiornaPosizioneDaX(p, 10.0))
        Assert.Equal(15.0, p.X, 12)
        Assert.Equal(20.0, p.Y, 12)
        l.MoltiplicaY(2)
        Assert.Equal(20.0, l.Valore(5.0), 12)

        Dim letta As New MatFunLineaSpezzata()
        letta.ConvertiDaXml(ApriXml(ScriviXml(l)), NS)
        Assert.True(letta = l)
        Assert.Equal(40.0, letta.Valore(15.0), 12)

        ' At a repeated abscissa the upper point's value applies, whatever the list length.
        Dim v As New MatFunLineaSpezzata()
        v.PuntoAggiungi(0, 0) : v.PuntoAggiungi(5, 10) : v.PuntoAggiungi(5, 20) : v.PuntoAggiungi(10, 20)
        Assert.Equal(20.0, v.Valore(5.0))
        ' The same from a start point: the segment ending at 5 was taken directly.
        Assert.Equal(20.0, v.Valore(5.0, 0, True))
        Assert.Equal(20.0, v.Valore(5.0, 1, False))
        Assert.Equal(20.0, v.Valore(5.0, 0, False))
        Dim pv As MatFunLineaSpezzata.Posizione = v.PosizioneDaX(4.0)
        Assert.True(v.AggiornaPosizioneDaX(pv, 1.0))
        Assert.Equal(20.0, pv.Y)
        pv = v.PosizioneDaX(7.0)
        Assert.True(v.AggiornaPosizioneDaX(pv, -2.0))
        Assert.Equal(20.0, pv.Y)
        v.PuntoAggiungi(12, 20) : v.PuntoAggiungi(14, 20)
        Assert.Equal(20.0, v.Valore(5.0))
        Dim w As New MatFunLineaSpezzata()
        w.PuntoAggiungi(5, 2) : w.PuntoAggiungi(5, 8) : w.PuntoAggiungi(10, 8) : w.PuntoAggiungi(15, 0)
        Assert.Equal(8.0, w.Valore(5.0))
        w.PuntoInserisci(0, 0, 0)
        Assert.Equal(8.0, w.Valore(5.0))
        ' Three points share the last abscissa: the search hit the first of them, a vertical segment took the mean.
        Dim t As New MatFunLineaSpezzata()
        t.PuntoAggiungi(0, 0) : t.PuntoAggiungi(1, 0) : t.PuntoAggiungi(2, 0) : t.PuntoAggiungi(5, 1) : t.PuntoAggiungi(5, 2) : t.PuntoAggiungi(5, 3)
        Assert.Equal(3.0, t.Valore(5.0))
        Assert.Equal(3.0, t.Valore(5.0, 3, False))

        ' CalcolaX(y) gave NaN past Parallelo ends instead of prolonging them.
        Dim par As New MatFunLineaSpezzata()
        par.PuntoAggiungi(0, 0) : par.PuntoAggiungi(10, 10)
        par.OpzEstremoInferiore = MatFunLineaSpezzata.OpzioniEstremo.Parallelo
        par.OpzEstremoSuperiore = MatFunLineaSpezzata.OpzioniEstremo.Parallelo
        Assert.Equal(15.0, par.CalcolaX(15.0), 12)
        Assert.Equal(-5.0, par.CalcolaX(-5.0), 12)
    End Sub

    ' J4
    <Fact>
    Public Sub J4_MatriciVettoriERisoluzioneLU()
        ' 2x + y + z = 5, x + 3y + 2z = 8, x + 0y + 0z = 1  ->  (1, 1, 2)
        Dim a As New MatMatrice(3, 3)
        Dim righe = {New Double() {2, 1, 1}, New Double() {1, 3, 2}, New Double() {1, 0, 0}}
        For i = 0 To 2
            For j = 0 To 2
                a(i, j) = righe(i)(j)
            Next
        Next
        Dim copia As MatMatrice = a.Clone()
        Dim b As New MatVettore(New Double() {5, 8, 1}, 0, 3)
        Dim lu As New MatFattLU(a)
        lu.Fattorizza()
        lu.Risolvi(b)
        Assert.Equal(1.0, b(0), 12)
        Assert.Equal(1.0, b(1), 12)
        Assert.Equal(2.0, b(2), 12)

        ' Clones are independent of their source.
        Dim bc As MatVettore = b.Clone()
        bc(0) = 99
        Assert.Equal(1.0, b(0))

        ' Binary round trip of the matrix; XML round trip of vector and matrix read one after the other.
        Dim mb As New MatMatrice()
        CopiaBin(copia, mb)
        Assert.Equal(copia, mb)
        Dim rdr As XmlReader = ApriXml(ScriviXml(b, copia))
        Dim vx As New MatVettore()
        Dim mx As New MatMatrice()
        vx.ConvertiDaXml(rdr, NS)
        rdr.MoveToContent()
        mx.ConvertiDaXml(rdr, NS)
        Assert.Equal(b, vx)
        Assert.Equal(copia, mx)
        Assert.Equal(XmlNodeType.EndElement, rdr.MoveToContent())
        Assert.Equal("Radice", rdr.LocalName)
    End Sub

    ' J4 error paths: a singular and a non-square matrix.
    <Fact>
    Public Sub J4_MatriceSingolareONonQuadrata()
        Dim s As New MatMatrice(2, 2)
        s(0, 0) = 1 : s(0, 1) = 2
        Assert.Throws(Of Mat.ErrMatriceSingolareException)(Sub() Call New MatFattLU(s).Fattorizza())
        Assert.Throws(Of Mat.ErrMatriceInadattaException)(Sub() Call New MatFattLU(New MatMatrice(2, 3)).Fattorizza())
        Assert.Throws(Of Mat.ErrMatriceInadattaException)(Sub() Call New MatFattQL(New MatMatrice(3, 2)).Fattorizza(True))
    End Sub

    ' XML error paths: element of the wrong name, unknown version.
    <Fact>
    Public Sub XmlElementoDiNomeOVersioneErrati()
        Dim xml As String = ScriviXml(New MatVettore(2))
        Assert.Throws(Of ErrXmlConvNomeElementoException)(Sub() Call New MatMatrice().ConvertiDaXml(ApriXml(xml), NS))
        Dim xml2 As String = xml.Replace("versione=""1.0""", "versione=""9.9""")
        Assert.Throws(Of ErrXmlConvVersioneException)(Sub() Call New MatVettore().ConvertiDaXml(ApriXml(xml2), NS))
    End Sub

    ' J5
    <Fact>
    Public Sub J5_AutovaloriMatriceSimmetrica()
        Dim a As New MatMatrice(2, 2)
        a(0, 0) = 2 : a(0, 1) = 1
        a(1, 0) = 1 : a(1, 1) = 2
        Dim ql As New MatFattQL(a)
        ql.Fattorizza(True)
        Dim valori = {ql.Autovalore(0), ql.Autovalore(1)}
        Array.Sort(valori)
        Assert.Equal(1.0, valori(0), 12)
        Assert.Equal(3.0, valori(1), 12)
        Dim i3 As Integer = If(Math.Abs(ql.Autovalore(0) - 3) < 0.000001, 0, 1)
        Assert.Equal(Math.Abs(ql.Autovettore(i3, 0)), Math.Abs(ql.Autovettore(i3, 1)), 12)
        Assert.Equal(1 / Math.Sqrt(2), Math.Abs(ql.Autovettore(i3, 0)), 12)
        ' 1x1: QlTridiag exited before setting d(0) and a(0,0)
        Dim a1 As New MatMatrice(1, 1)
        a1(0, 0) = 5
        Dim ql1 As New MatFattQL(a1)
        ql1.Fattorizza(True)
        Assert.Equal(5.0, ql1.Autovalore(0))
        Assert.Equal(1.0, ql1.Autovettore(0, 0))
    End Sub

    ' J6
    <Fact>
    Public Sub J6_Tensore()
        Dim t As New MatTensore2(1, 2, 3, 4, 5, 6, 7, 8, 9)
        Dim c As MatTensore2 = t.Clone()
        Assert.True(c = t)
        c(1, 2) = -6
        Assert.Equal(6.0, t(1, 2))
        Assert.False(c = t)

        Dim b As New MatTensore2()
        CopiaBin(t, b)
        Assert.True(b = t)
        Dim x As New MatTensore2()
        x.ConvertiDaXml(ApriXml(ScriviXml(t)), NS)
        Assert.True(x = t)
        x.Azzera()
        Assert.True(x = New MatTensore2())
    End Sub

    ' J7
    <Fact>
    Public Sub J7_CoordinateLimite()
        Dim a As New MatCoordLim(2.0, MatCoordLim.TipoPosizione.LimiteSup)
        Dim b As New MatCoordLim(2.0)
        Assert.True(b < a)
        Assert.Equal(MatCoordLim.TipoPosizione.LimiteInf, (-a).Posizione)
        Dim s As MatCoordLim = a + New MatCoordLim(1.0, MatCoordLim.TipoPosizione.LimiteSup)
        Assert.Equal(3.0, s.Coordinata)
        Assert.Equal(MatCoordLim.TipoPosizione.LimiteSup, s.Posizione)
        Dim l As New List(Of MatCoordLim) From {a, New MatCoordLim(-1.0), b}
        l.Sort(New MatCoordLim.ConfrontaDecr())
        Assert.Equal(a, l(0))
        Assert.Equal(b, l(1))

        Dim x As New MatCoordLim()
        x.ConvertiDaXml(ApriXml(ScriviXml(a)), NS)
        Assert.Equal(a, x)

        ' Positions add as pa + pb and subtract as pa - pb, not weighted by the coordinate's sign
        Dim lInf As MatCoordLim.TipoPosizione = MatCoordLim.TipoPosizione.LimiteInf
        Dim lSup As MatCoordLim.TipoPosizione = MatCoordLim.TipoPosizione.LimiteSup
        Assert.Equal(New MatCoordLim(1.0, lInf), New MatCoordLim(-2.0, lInf) + New MatCoordLim(3.0))
        Assert.Equal(New MatCoordLim(5.0, lSup), New MatCoordLim(0.0, lSup) + New MatCoordLim(5.0))
        Assert.Equal(New MatCoordLim(1.0, lSup), New MatCoordLim(3.0, lSup) + New MatCoordLim(-2.0, lSup))
        Assert.Equal(New MatCoordLim(8.0, lSup), New MatCoordLim(5.0) - New MatCoordLim(-3.0, lInf))
    End Sub

    ' J8
    <Fact>
    Public Sub J8_CasualiGaussiani()
        Dim v() As Double = New MatCasualeGaussiano(10.0, 2.0, 12345).GeneraValori(20000)
        Dim media As Double = v.Average()
        Dim sqm As Double = Math.Sqrt(v.Select(Function(x) (x - media) ^ 2).Sum() / v.Length)
        Assert.InRange(media, 9.95, 10.05)
        Assert.InRange(sqm, 1.95, 2.05)
    End Sub

    ' J11
    <Fact>
    Public Sub J11_DistribuzioniNotevoli()
        Dim n As New StatDistribuzioneNormale(10.0, 2.0)
        Assert.Equal(10.0 + 1.959964 * 2.0, n.DistribuzioneCumulativaInversa(0.975), 4)
        Assert.Equal(0.5, n.DistribuzioneCumulativa(10.0), 9)
        Assert.Equal(0.3989423 / 2.0, n.Densita(10.0), 6)
        Dim ln As New StatDistribuzioneLogNormale(0.0, 1.0)
        Assert.Equal(Math.Exp(1.959964), ln.DistribuzioneCumulativaInversa(0.975), 3)
        Dim t As New StatDistribuzioneStudentT(0.0, 1.0, 10.0)
        Assert.Equal(2.228139, t.DistribuzioneCumulativaInversa(0.975), 4)
        Assert.Equal(0.975, t.DistribuzioneCumulativa(2.228139), 5)

        Dim x As New StatDistribuzioneStudentT()
        x.ConvertiDaXml(ApriXml(ScriviXml(t)), NS)
        Assert.True(x.Equals(t))
    End Sub

End Class
