''' <summary>
''' Jobs J9 (statistics over a range) and J10 (sample summary and classes).
''' </summary>
Public Class CoreStatTests

    ''' <summary>
    ''' Sorted, the sample is 2, 4, 4, 4, 5, 5, 7, 9. The mean is 40 / 8 = 5, the median is (4 + 5)
    ''' / 2 = 4.5 and the mode is 4, which occurs three times. The squared deviations from 5 add up
    ''' to 32, so the population deviation is sqrt(32 / 8) = 2.
    ''' </summary>
    Private Shared ReadOnly Dati As Double() = {9, 4, 2, 5, 4, 7, 4, 5}
    ''' <summary>
    ''' F reads Dati by index, and every range passed with it is inclusive: (0, 7) covers all 8
    ''' values and (1, 3) covers 4, 2, 5.
    ''' </summary>
    Private Shared ReadOnly F As Func(Of Integer, Double) = Function(i) Dati(i)

    ' J9
    <Fact>
    Public Sub J9_StatisticheSuIntervallo()
        Assert.Equal(5.0, Stat.CalcolaMediaAritmetica(F, 0, 7), 12)
        Assert.Equal(4.5, Stat.CalcolaMediana(F, 0, 7), 12)
        Assert.Equal(4.0, Stat.CalcolaModa(F, 0, 7))
        Assert.Equal(4.5, Stat.CalcolaPercentile(F, 50, 0, 7), 12)
        ' The range (3, 3) holds only Dati(3) = 5, so the 50th percentile must be that value.
        Assert.Equal(5.0, Stat.CalcolaPercentile(F, 50, 3, 3))               ' un solo valore: leggeva f(1)
        Assert.Equal(2.0, Stat.CalcolaScartoQuadraticoMedio(F, 5.0, 0, 7), 12)
        Assert.Equal(6.0, Stat.CalcolaMediaGeometrica(F, 0, 1), 12)        ' sqrt(9 * 4)
        Assert.Equal(11.0 / 3.0, Stat.CalcolaMediaAritmetica(F, 1, 3), 12)  ' 4, 2, 5
    End Sub

    ' J10
    <Fact>
    Public Sub J10_IndiciEClassi()
        Dim si As New StatIndici()
        si.Calcola(F, 0, 7)
        Assert.Equal(8, si.Numerosita)
        Assert.Equal(2.0, si.IndiciPosizione.Minimo)
        Assert.Equal(9.0, si.IndiciPosizione.Massimo)
        Assert.Equal(5.0, si.IndiciPosizione.MediaAritmetica, 12)
        Assert.Equal(2.0, si.IndiciVariabilita.ScartoQuadraticoMedioN, 12)
        Assert.Equal(2.0, si.Standardizza(F, 0, 7)(0), 12)                 ' (9 - 5) / 2
        Assert.Equal(4.5, si.CalcolaPercentile(50), 12)

        ' Four classes of width 2.5 give the counts 1, 5, 1, 1 only if a value on an upper limit
        ' falls in the lower class: 2 | 4, 4, 4, 5, 5 | 7 | 9.
        Dim cl() As StatClasse = si.Raggruppa(0.0, 10.0, 4)
        Assert.Equal({1, 5, 1, 1}, cl.Select(Function(c) c.FrequenzaAssoluta).ToArray())

        Dim sw As New StringWriter()
        ' Closing the writer flushes it, so sw.ToString() below holds the whole element.
        Using wrt As XmlWriter = XmlWriter.Create(sw)
            si.ConvertiInXml(wrt, "urn:midevan:test")
        End Using
        Dim rdr As XmlReader = XmlReader.Create(New StringReader(sw.ToString()))
        rdr.MoveToContent()
        Dim sx As New StatIndici()
        sx.ConvertiDaXml(rdr, "urn:midevan:test")
        Assert.True(sx.Equals(si))

        Dim ms As New MemoryStream()
        si.ConvertiInBin(New BinaryWriter(ms))
        ' The stream is rewound so the reader starts at the first written byte, not at the end.
        ms.Position = 0
        Dim sb As New StatIndici()
        sb.ConvertiDaBin(New BinaryReader(ms))
        Assert.True(sb.Equals(si))

        ' The copy constructor dropped the sample
        Dim sc As New StatIndici(si)
        ' The copy keeps the sample count and compares equal to the source.
        Assert.Equal(8, sc.Numerosita)
        Assert.True(sc.Equals(si))
    End Sub

End Class
