''' <summary>J27-J31: verifiche di sezione (Sez), formule del modulo Sdc, tensori e insiemi di barre.</summary>
Public Class SectionsTests

    ' Rettangolo 0.3 x 0.5 m, unità kN e m; barre Ø20 a y = ±0.2 m.
    Private Const B As Double = 0.3
    Private Const H As Double = 0.5

    Private Shared Function Barre(sopra As Integer, sotto As Integer) As SdcInsAreeFerri
        Dim af As New SdcInsAreeFerri()
        For i As Integer = 1 To sopra
            af.Aggiungi(0.1 * i - 0.15, 0.2, 0.02)
        Next
        For i As Integer = 1 To sotto
            af.Aggiungi(0.1 * i - 0.15, -0.2, 0.02)
        Next
        Return af
    End Function

    Private Shared Sub Vicino(atteso As Double, valore As Double, Optional relativo As Double = 0.0001)
        Assert.True(Math.Abs(valore - atteso) <= relativo * Math.Max(1.0, Math.Abs(atteso)),
                    String.Format("atteso {0}, ottenuto {1}", atteso, valore))
    End Sub

    <Fact>
    Public Sub J27_SezioneInteramenteCompressaTensioniAmmissibili()
        ' Sezione omogeneizzata (n = 15): A = 0.168850, J = 0.0038790; N = -1000 kN, M = 50 kNm.
        ' lambda = N/(E A) = -1.97414E-4, mu = M/(E J) = 4.29666E-4.
        Dim cls As New SezMatClsTA("C25", 10000, 30000000.0, 25)
        Dim acc As New SezMatBarreTA("B450", 255000, 15, 210000000.0, 78.5)
        Dim ris As New SezInsRisVerMNTA()
        Assert.True(Sez.CalcolaDefoSezRettaTA(B, H, Barre(2, 2), cls, acc, -1000, 50, ris))

        Vicino(-0.000197414, ris.DefoSezione.LambdaZ)
        Vicino(0.000429666, ris.DefoSezione.MuX)
        Dim rc As SezRisVerMNTA = ris("C25")
        Vicino(-9144.93, rc.TensioneMinima)
        Vicino(-2699.94, rc.TensioneMassima)
        Vicino(-0.000304831, rc.DefoMinima)
        Assert.True(rc.TensAmmRispettata())
        Dim ra As SezRisVerMNTA = ris("B450")
        Vicino(-127506.4, ra.TensioneMinima)
        Assert.Equal(0.0, ra.TensioneMassima)
        Assert.True(ra.TensAmmRispettata())
        ' Clone copiava i risultati ma non il piano di deformazione.
        Assert.True(ris.Clone().DefoSezione = ris.DefoSezione)
        ' L'XML non scriveva il piano di deformazione: riletto, era nullo.
        Dim letto As New SezInsRisVerMNTA()
        AndataRitornoXml({ris}, {letto})
        Assert.True(letto.DefoSezione = ris.DefoSezione)
        Vicino(rc.TensioneMinima, letto("C25").TensioneMinima)
    End Sub

    <Fact>
    Public Sub J27_SezioneFessurataCalcestruzzoTesoEscluso()
        ' Flessione semplice M = 80 kNm, 2 Ø20 per lato: asse neutro a x = 0.125221 dal lembo
        ' compresso, J fessurata = 0.00124382; sigma cls = M x / J, sigma barre = n M (d - x) / J.
        Dim cls As New SezMatClsTA("C25", 10000, 30000000.0, 25)
        Dim acc As New SezMatBarreTA("B450", 255000, 15, 210000000.0, 78.5)
        Dim ris As New SezInsRisVerMNTA()
        Assert.True(Sez.CalcolaDefoSezRettaTA(B, H, Barre(2, 2), cls, acc, 0, 80, ris))

        Dim rc As SezRisVerMNTA = ris("C25")
        Vicino(-8053.97, rc.TensioneMinima, 0.001)
        Assert.Equal(0.0, rc.TensioneMassima)
        Assert.True(rc.DefoMassima > 0)
        Assert.True(rc.TensAmmRispettata())
        Dim ra As SezRisVerMNTA = ris("B450")
        Vicino(313338.2, ra.TensioneMassima, 0.001)
        Vicino(-72570.9, ra.TensioneMinima, 0.001)
        Assert.False(ra.TensAmmRispettata())

        ' Momento negativo: stato speculare, stesse tensioni estreme.
        Dim ris2 As New SezInsRisVerMNTA()
        Assert.True(Sez.CalcolaDefoSezRettaTA(B, H, Barre(2, 2), cls, acc, 0, -80, ris2))
        Vicino(-ris.DefoSezione.MuX, ris2.DefoSezione.MuX, 0.001)
        Vicino(-8053.97, ris2("C25").TensioneMinima, 0.001)
        Vicino(313338.2, ris2("B450").TensioneMassima, 0.001)
    End Sub

    <Fact>
    Public Sub J28_CompressioneCentrataStatoLimiteUltimo()
        ' Deformazione uniforme -0.001: cls 0.75 fcd = 10625 kN/m2 (parabola), barre 0.001 Es =
        ' 210000 kN/m2; N = -(10625 * 0.15 + 210000 * 4 * 3.14159E-4) = -1857.64 kN.
        Dim cls As New SezMatClsSLU("C25", 0.002, 0.0035, 14166.667, 2, 30000000.0, 25)
        Dim acc As New SezMatBarreSLU("B450", 391304.0 / 210000000.0, 391304.0, 0.01, 391304.0, 210000000.0, 78.5)
        Dim ris As New SezInsRisVerMNSLU()
        Assert.True(Sez.CalcolaDefoSezRettaSLU(B, H, Barre(2, 2), cls, acc, -1857.64, 0, ris))

        Vicino(-0.001, ris.DefoSezione.LambdaZ, 0.000001)
        Dim rc As SezRisVerMNSLU = ris("C25")
        Vicino(-10625.0, rc.TensioneMinima, 0.001)
        Vicino(-10625.0, rc.TensioneMassima, 0.001)
        Assert.True(rc.DefoLimInfRispettata())
        Assert.True(rc.DefoLimSupRispettata())
        Dim ra As SezRisVerMNSLU = ris("B450")
        Vicino(-210000.0, ra.TensioneMinima, 0.001)
        Assert.True(ra.DefoLimInfRispettata())
        Assert.True(ra.DefoLimSupRispettata())

        ' Con un momento le curvature per M e -M sono opposte.
        Dim rp As New SezInsRisVerMNSLU(), rn As New SezInsRisVerMNSLU()
        Assert.True(Sez.CalcolaDefoSezRettaSLU(B, H, Barre(2, 2), cls, acc, -1857.64, 60, rp))
        Assert.True(Sez.CalcolaDefoSezRettaSLU(B, H, Barre(2, 2), cls, acc, -1857.64, -60, rn))
        Assert.True(rp.DefoSezione.MuX > 0)
        Vicino(-rp.DefoSezione.MuX, rn.DefoSezione.MuX, 0.001)
        Vicino(rp.DefoSezione.LambdaZ, rn.DefoSezione.LambdaZ, 0.001)
        ' Clone copiava i risultati ma non il piano di deformazione.
        Assert.True(rp.Clone().DefoSezione = rp.DefoSezione)
        Dim lp As New SezInsRisVerMNSLU(), ln As New SezInsRisVerMNSLU()
        AndataRitornoXml({rp, rn}, {lp, ln})
        Assert.True(lp.DefoSezione = rp.DefoSezione AndAlso ln.DefoSezione = rn.DefoSezione)
        ' Momento confrontato con 1e-6 fisso invece di Dfi: 2 Ø16 sopra e 3 Ø20 sotto a y = ±0.21,
        ' barre incrudenti, M = 149.8 (barre appena snervate) non convergeva. M = 150.7 non converge
        ' ancora in 500 passi.
        Dim afp As New SdcInsAreeFerri()
        afp.Aggiungi(-0.1, 0.21, 0.016) : afp.Aggiungi(0.1, 0.21, 0.016)
        afp.Aggiungi(-0.1, -0.21, 0.02) : afp.Aggiungi(0, -0.21, 0.02) : afp.Aggiungi(0.1, -0.21, 0.02)
        Dim accp As New SezMatBarreSLU("B450", 391304.0 / 210000000.0, 391304.0, 0.01, 420000.0, 210000000.0, 78.5)
        Dim rq As New SezInsRisVerMNSLU()
        Assert.True(Sez.CalcolaDefoSezRettaSLU(B, H, afp, cls, accp, 0, 149.8, rq))
        Assert.True(rq("B450").DefoMassima > 391304.0 / 210000000.0)

        ' Oltre la resistenza (fcd b h + fyd As = 2616.7 kN) non c'e' equilibrio: False, ris invariato.
        Dim ris2 As New SezInsRisVerMNSLU()
        Assert.False(Sez.CalcolaDefoSezRettaSLU(B, H, Barre(2, 2), cls, acc, -3000, 0, ris2))
        Assert.Equal(0, ris2.Numero)
    End Sub

    <Fact>
    Public Sub J29_FormuleChiuse()
        ' Omogeneizzazione: rettangolo 0.3 x 0.5 con 2 Ø20 a y = -0.2, n = 15, rispetto all'origine.
        Dim ao, sxo, jxo As Double
        Sdc.OmogenizzaSezRettaX(G2dPunto.Zero, B, H, Barre(0, 2), 15, G2dPunto.Zero, ao, sxo, jxo)
        Vicino(0.1594248, ao, 0.000001)
        Vicino(-0.00188496, sxo, 0.000001)
        Vicino(0.00350199, jxo, 0.000001)

        ' Sezione circolare d = 0.4: al centro sigma = N/A e tau = 4/3 T/A; al bordo y = 0.2 si
        ' aggiunge -y M / J.
        Dim sig, tau As Double
        Sdc.CalcolaTauSigSezCircolare(0.4, 0, 0, -100, 0, 0, 0, 50, 0, sig, tau)
        Vicino(-795.775, sig)
        Vicino(530.516, tau)
        Sdc.CalcolaTauSigSezCircolare(0.4, 0, 0.2, -100, 10, 0, 0, 0, 0, sig, tau)
        Vicino(-2387.324, sig)

        ' Mensola con carico uniforme q = 10, L = 2, EJ = 2100: estremo libero qL^4/8EJ, qL^3/6EJ;
        ' in mezzeria 17 q L^4 / (384 EJ); momento all'incastro q L^2 / 2.
        Dim yl As Double = 160.0 / 16800.0, rl As Double = 80.0 / 12600.0
        Vicino(170.0 / 50400.0, Sdc.LineaElasticaTrave(2, 0.00001, 210000000.0, 0, 0, rl, yl, 10, 10, 1))
        Vicino(20.0, Sdc.MomentoFlettenteTrave(2, 0.00001, 210000000.0, 0, 0, rl, yl, 10, 10, 0))
        ' Distorsione variabile (ei0 = 0, ei1 = 0.004): l'estremo finale resta in sx1 = 0 (era 0.008).
        Vicino(0.0, Sdc.DeformazioneAssialeTrave(2, 1, 1, 0, 0, 0, 0, 0, 0.004, 2))

        ' Trave infinita alla Winkler, k = 30000, EJ = 93750, P = 100: beta = (k/4EJ)^0.25,
        ' abbassamento P beta / (2k) e momento -P / (4 beta) sotto il carico.
        Dim beta As Double = Sdc.WinklerBeta(30000000.0, 0.003125, 30000)
        Vicino(0.531829, beta)
        Vicino(100 * beta / 60000, Sdc.WinklerInfCarConSpoY(30000000.0, 0.003125, 30000, 100, 0))
        Vicino(-100 / (4 * beta), Sdc.WinklerInfCarConMom(30000000.0, 0.003125, 30000, 100, 0))
    End Sub

    <Fact>
    Public Sub J29_SezioneParzializzataELegami()
        ' Eccentricita' 0.2 > H/6 su H = 0.6: triangolo compresso di altezza 3 (0.3 - 0.2) = 0.3,
        ' picco 2 N / (3 B (H/2 - a)).
        Dim yinf, sinf, ysup, ssup As Double
        Assert.True(Sdc.CalcolaSigmaSezRettaParz(0.3, 0.6, -100000, 20000, yinf, sinf, ysup, ssup))
        Vicino(-2222222.2, ssup)
        Assert.Equal(0.0, sinf)
        Vicino(0.0, yinf)
        ' Risultante fuori dalla sezione: nessun equilibrio.
        Assert.False(Sdc.CalcolaSigmaSezRettaParz(0.3, 0.6, -100000, 40000, yinf, sinf, ysup, ssup))

        ' Parabola-rettangolo (compressione positiva) e bilineare incrudente.
        Vicino(0.75, Sdc.CsdParaRettSigma(0.001, 0.002, 0.0035, 1, 2, True))
        Assert.Equal(1.0, Sdc.CsdParaRettSigma(0.003, 0.002, 0.0035, 1, 2, True))
        Assert.Equal(0.0, Sdc.CsdParaRettSigma(0.004, 0.002, 0.0035, 1, 2, True))
        Assert.Equal(0.0, Sdc.CsdParaRettSigma(-0.001, 0.002, 0.0035, 1, 2, False))
        Vicino(-425000000.0, Sdc.CsdBilatInclSigma(-0.006, 0.002, 0.01, 400000000.0, 450000000.0, True))
        Assert.Equal(0.0, Sdc.CsdBilatInclSigma(0.02, 0.002, 0.01, 400000000.0, 450000000.0, True))
    End Sub

    <Fact>
    Public Sub J30_TensioniPrincipaliECerchioDiMohr()
        ' Stato piano sx = 10, sy = 2, txy = 3: centro 6, raggio 5, principali 11 e 1 (e 0 in z).
        Dim t As New SdcTensoreTens(10, 3, 0, 3, 2, 0, 0, 0, 0)
        Dim s1, s2, s3 As Double
        t.TensioniPrincipali(s1, s2, s3)
        Vicino(11, s1) : Vicino(1, s2) : Vicino(0, s3)

        Dim n1, n2, n3 As G3dVettore
        Dim a1, a2, a3 As Double
        t.DirezioniPrincipali(a1, a2, a3, n1, n2, n3)
        Dim autoval As Double() = {a1, a2, a3}
        Dim autovet As G3dVettore() = {n1, n2, n3}
        Array.Sort(autoval.ToArray(), autovet)
        Array.Sort(autoval)
        Vicino(0, autoval(0)) : Vicino(1, autoval(1)) : Vicino(11, autoval(2))
        For i As Integer = 0 To 2
            Dim tn As G3dVettore = t.TensioneSuPiano(autovet(i))
            Vicino(autoval(i) * autovet(i).u, tn.u)
            Vicino(autoval(i) * autovet(i).v, tn.v)
            Vicino(autoval(i) * autovet(i).w, tn.w)
        Next
        ' Direzione di s1: tan(2 teta) = 2 txy / (sx - sy) = 0.75.
        Vicino(Math.Abs(Math.Cos(0.5 * Math.Atan(0.75))), Math.Abs(autovet(2).u))

        Dim c As New SdcCerchioMohr(10, 2, 3)
        Vicino(6, c.Centro()) : Vicino(5, c.Raggio())
        c.TensioniPrincipali(s1, s2)
        Vicino(11, s1) : Vicino(1, s2)
        Dim sig, tau As Double
        c.TensioneSuPiano(0, sig, tau)
        Vicino(10, sig) : Vicino(3, tau)
        c.TensioneSuPiano(c.AngoloPianiPrincipali(), sig, tau)
        Vicino(11, sig) : Vicino(0, tau)

        ' Monoassiale e idrostatico davano NaN (cos 3phi appena oltre 1; j2 = 0).
        Call New SdcTensoreTens(7, 0, 0, 0, 0, 0, 0, 0, 0).TensioniPrincipali(s1, s2, s3)
        Vicino(7, s1) : Vicino(0, s2) : Vicino(0, s3)
        Call New SdcTensoreTens(-20, 0, 0, 0, -20, 0, 0, 0, -20).TensioniPrincipali(s1, s2, s3)
        Vicino(-20, s1) : Vicino(-20, s2) : Vicino(-20, s3)
        ' Con sx < sy teta = 0 dava la tensione sul piano y; sx = sy, txy = 0 dava NaN.
        Call New SdcCerchioMohr(-40, 20, -25).TensioneSuPiano(0, sig, tau)
        Vicino(-40, sig) : Vicino(-25, tau)
        Call New SdcCerchioMohr(2, 10, 3).TensioneSuPiano(0, sig, tau)
        Vicino(2, sig) : Vicino(3, tau)
        Call New SdcCerchioMohr(5, 5, 0).TensioneSuPiano(0, sig, tau)
        Vicino(5, sig) : Vicino(0, tau)
    End Sub

    <Fact>
    Public Sub J31_BarreSollecitazioniEXml()
        ' Barre: traslazione di (1, 2) e rotazione di 90° attorno all'origine.
        Dim af As New SdcInsAreeFerri()
        af.Aggiungi(1, 0, 0.02)
        af.Aggiungi(0, 0, 0.02)
        af.Trasla(1, 2)
        af.Ruota(Math.PI / 2, 0, 0)
        Vicino(-2, af(0).X) : Vicino(2, af(0).Y)
        Vicino(-2, af(1).X) : Vicino(1, af(1).Y)
        Dim a, sx, sy, jx, jy, jxy As Double
        af.MomentiTot(G2dPunto.Zero, a, sx, sy, jx, jy, jxy)
        Dim ab As Double = Math.PI * 0.0001
        Vicino(2 * ab, a) : Vicino(3 * ab, sx) : Vicino(-4 * ab, sy)
        Vicino(5 * ab, jx) : Vicino(8 * ab, jy) : Vicino(-6 * ab, jxy)

        ' Forza (0, 0, 10) applicata in (0, 2, 0): momento rispetto all'origine (20, 0, 0).
        Dim s As New SdcSestettoSol(0, 0, 10, 0, 0, 0)
        Dim p As New G3dPunto(0, 2, 0)
        Vicino(20, s.RisultanteMomenti(p, G3dPunto.Zero).u)
        Dim st As SdcSestettoSol = s.Trasportato(p, G3dPunto.Zero)
        Vicino(20, st.MomX) : Assert.Equal(0.0, s.MomX)
        Dim r As SdcSestettoSol = New SdcSestettoSol(1, 0, 0, 0, 0, 0).RuotatoK(Math.PI / 2)
        Vicino(0, r.NorX) : Vicino(-1, r.NorY)
        ' Forza (0, 0, 5) in pas = 0, momento rispetto a p = (0, 1, 0): (pas - p) x f, Mx = -5 (era +5).
        Dim sm As New SdcSestettoSol()
        sm.Somma(G3dPunto.Zero, New G3dVettore(0, 0, 5), New G3dPunto(0, 1, 0))
        Vicino(-5, sm.MomX) : Vicino(5, sm.NorZ)

        ' Andata e ritorno XML di tutti i record in un unico documento.
        Dim originali As IXmlConvertibile() = {af, st, New SdcTernaSpo(1.5, -2, 0.25),
                                               New SdcSestettoSpo(1, 2, 3, 4, 5, 6), New SdcTernaSol(7, 8, 9)}
        Dim letti As IXmlConvertibile() = {New SdcInsAreeFerri(), New SdcSestettoSol(), New SdcTernaSpo(),
                                           New SdcSestettoSpo(), New SdcTernaSol()}
        AndataRitornoXml(originali, letti)
        For i As Integer = 0 To originali.Length - 1
            Assert.True(originali(i).Equals(letti(i)), originali(i).GetType().Name)
        Next
        ' Un insieme vuoto letto in uno che ha barre lo lascia vuoto.
        Using rdr As System.Xml.XmlReader = System.Xml.XmlReader.Create(New StringReader("<SdcInsAreeFerri versione=""1.0"" n=""0"" xmlns=""urn:t""/>"))
            rdr.MoveToContent()
            af.ConvertiDaXml(rdr, "urn:t")
        End Using
        Assert.Equal(0, af.Numero)
        ' Due riferimenti mancanti sono uguali.
        Dim nessuno As SdcInsAreeFerri = Nothing
        Assert.True(nessuno = Nothing) : Assert.False(nessuno <> Nothing)
    End Sub

    <Fact>
    Public Sub J31_XmlConVersioneErrataRespinto()
        Dim xml As String = "<SdcInsAreeFerri versione=""2.0"" n=""0"" xmlns=""urn:t""/>"
        Using rdr As System.Xml.XmlReader = System.Xml.XmlReader.Create(New StringReader(xml))
            rdr.MoveToContent()
            Dim af As New SdcInsAreeFerri()
            Assert.Throws(Of ErrXmlConvVersioneException)(Sub() af.ConvertiDaXml(rdr, "urn:t"))
        End Using
    End Sub

    Private Shared Sub AndataRitornoXml(originali As IXmlConvertibile(), letti As IXmlConvertibile())
        Const ns As String = "urn:midevan-test"
        Dim sw As New StringWriter()
        Using wrt As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sw)
            wrt.WriteStartElement("radice", ns)
            For Each o As IXmlConvertibile In originali
                o.ConvertiInXml(wrt, ns)
            Next
            wrt.WriteEndElement()
        End Using
        Using rdr As System.Xml.XmlReader = System.Xml.XmlReader.Create(New StringReader(sw.ToString()))
            rdr.MoveToContent()
            rdr.Read()
            For Each l As IXmlConvertibile In letti
                While rdr.NodeType <> System.Xml.XmlNodeType.Element
                    rdr.Read()
                End While
                l.ConvertiDaXml(rdr, ns)
            Next
        End Using
    End Sub

End Class
