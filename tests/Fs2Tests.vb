''' <summary>J21, J22, J23: modello piano, soluzione lineare e iterazione non lineare.</summary>
Public Class Fs2Tests

    Private Const NS As String = "urn:midevan:fs2"
    Private Const E As Double = 200000000.0, A As Double = 0.01, J As Double = 0.0001 ' E·J = 20000, E·A = 2000000

    Private Shared Function InXml(m As Fs2Modello) As Xml.XmlDocument
        Dim sb As New Text.StringBuilder
        Using w As Xml.XmlWriter = Xml.XmlWriter.Create(sb)
            m.ConvertiInXml(w, NS)
        End Using
        Dim doc As New Xml.XmlDocument
        doc.LoadXml(sb.ToString())
        Return doc
    End Function

    Private Shared Function DaXml(doc As Xml.XmlDocument) As Fs2Modello
        Dim m As New Fs2Modello
        Using r As Xml.XmlReader = Xml.XmlReader.Create(New StringReader(doc.OuterXml))
            r.MoveToContent()
            m.ConvertiDaXml(r, NS)
        End Using
        Return m
    End Function

    ''' <summary>
    ''' I carichi distribuiti delle travi arrivano solo dal file: li aggiunge all'XML del modello
    ''' (terzo figlio dell'elemento trave = carichi Y, secondo = carichi X) e lo rilegge.
    ''' </summary>
    Private Shared Function ConCarico(m As Fs2Modello, nomeTrave As String, car As IXmlConvertibile) As Fs2Modello
        Dim doc As Xml.XmlDocument = InXml(m)
        For Each el As Xml.XmlElement In doc.GetElementsByTagName("Fs2Elemento", NS)
            If el.GetAttribute("n", NS) <> nomeTrave Then Continue For
            Dim indice As Integer = If(TypeOf car Is Fs2CarAstaTrapezioXLoc, 1, 2)
            Dim lista As Xml.XmlNode = el.ParentNode.ChildNodes(indice)
            Using w As Xml.XmlWriter = lista.CreateNavigator().AppendChild()
                car.ConvertiInXml(w, NS)
            End Using
        Next
        Return DaXml(doc)
    End Function

    Private Shared Function Curva(ParamArray xy() As Double) As MatFunLineaSpezzata
        Dim c As New MatFunLineaSpezzata()
        For i As Integer = 0 To xy.Length - 1 Step 2
            c.PuntoAggiungi(xy(i), xy(i + 1))
        Next
        Return c
    End Function

    Private Shared Sub Incastra(n As Fs2Nodo)
        n.VincolatoTx = True : n.VincolatoTy = True : n.VincolatoRz = True
    End Sub

#Region "J21"
    <Fact>
    Public Sub ModelloConTuttiGliElementiControllaCopiaEXml()
        Dim m As New Fs2Modello
        Dim n0 = m.AggiungiNodo(0, 0), n1 = m.AggiungiNodo(4, 0), n2 = m.AggiungiNodo(8, 0), n3 = m.AggiungiNodo(4, -3)
        Incastra(n0)
        m.AggiungiEleTrave(E, A, J, "T1", n0, n1)
        m.AggiungiEleTraveWinkler(E, A, J, 1000, 5000, "W1", n1, n2)
        m.AggiungiEleAsta(E, A, "A1", n1, n3)
        m.AggiungiEleAstaNonLin(Curva(-1, -20000, 0, 0, 0.001, 2000, 1, 2000), E, A, "AN1", n2, n3)
        m.AggiungiEleMolla(0, 3000, 0, "M1", n3)
        m.AggiungiEleMollaNonLin(Curva(-1, -1000, 0, 0, 0.01, 100, 1, 100), 10000, Nothing, 0, Nothing, 0, "MN1", n2)
        n1.AggiungiForze(5, -20, 3)
        n2.AggiungiForze(0, -10, 0)
        Assert.Equal(0, m.Controlla())

        ' Copia e XML (con un carico sulla trave): uguali, e risolti danno gli stessi risultati
        Dim mc As Fs2Modello = ConCarico(m, "T1", New Fs2CarAstaTrapezioYLoc(-2, -4))
        Dim c As Fs2Modello = mc.Clone()
        Dim x As Fs2Modello = DaXml(InXml(mc))
        Assert.True(c = mc)
        Assert.True(x = mc)
        Dim s As New Fs2Solutore
        For Each r As Fs2Modello In {c, x, mc}
            s.Calcola(r)
        Next
        Assert.NotEqual(0.0, mc(2).SpostamentoY)
        For Each r As Fs2Modello In {c, x}
            Assert.Equal(0, r.Controlla())
            For i As Integer = 0 To mc.NumeroNodi - 1
                Assert.Equal(mc(i).SpostamentoX, r(i).SpostamentoX, 12)
                Assert.Equal(mc(i).SpostamentoY, r(i).SpostamentoY, 12)
                Assert.Equal(mc(i).RotazioneZ, r(i).RotazioneZ, 12)
            Next
            Assert.Equal(mc.EleTrave(0).Sollecitazioni(2).Mom, r.EleTrave(0).Sollecitazioni(2).Mom, 9)
        Next

        ' Un difetto: trave senza momento d'inerzia
        m.AggiungiEleTrave(E, A, 0, "T2", n2, n3)
        Assert.Equal(1, m.Controlla())
    End Sub

    <Fact>
    Public Sub ControllaSegnalaOgniDatoErrato()
        Dim m As New Fs2Modello
        Dim n0 = m.AggiungiNodo(0, 0), n1 = m.AggiungiNodo(1, 0)
        m.AggiungiEleMolla(0, 0, 0, "nulla", n0)                            ' rigidezze tutte nulle
        m.AggiungiEleMolla(-5, 1, 0, "negativa", n0)                        ' rigidezza negativa
        m.AggiungiEleTraveWinkler(E, A, J, 0, 100, "suolo", n0, n1)          ' modulo di suolo nullo
        m.AggiungiEleAstaNonLin(Curva(0, 0), E, A, "curva", n0, n1)         ' curva di un punto
        m.AggiungiEleTrave()                                                ' due nodi, E, A, J mancanti
        Assert.Equal(9, m.Controlla())
    End Sub

    <Fact>
    Public Sub XmlConVersioneSconosciutaRifiutato()
        Dim m As New Fs2Modello
        m.AggiungiEleTraveWinkler(E, A, J, 1, 1, "W", m.AggiungiNodo(0, 0), m.AggiungiNodo(1, 0))
        Dim doc As Xml.XmlDocument = InXml(m)
        Dim el As Xml.XmlElement = CType(doc.GetElementsByTagName("Fs2EleTraveWinkler", NS)(0), Xml.XmlElement)
        el.SetAttribute("versione", NS, "2.0")
        Assert.Throws(Of ErrXmlConvVersioneException)(Sub() DaXml(doc))
    End Sub
#End Region

#Region "J22"
    <Fact>
    Public Sub MensolaConCaricoInPunta()
        ' Orizzontale e verticale: freccia P·L³/(3EJ), reazioni P e P·L, momento all'incastro
        For Each verticale As Boolean In {False, True}
            Dim m As New Fs2Modello
            Dim n0 = m.AggiungiNodo(0, 0)
            Dim n1 = If(verticale, m.AggiungiNodo(0, 3), m.AggiungiNodo(3, 0))
            Incastra(n0)
            Dim t As Fs2EleTrave = m.AggiungiEleTrave(E, A, J, "T", n0, n1)
            ' carico trasversale di 10 verso il basso (orizzontale) o verso destra (verticale)
            If verticale Then n1.AggiungiForze(10, 0, 0) Else n1.AggiungiForze(0, -10, 0)
            Dim s As New Fs2Solutore
            s.Calcola(m)

            Dim freccia As Double = 10 * 27 / (3 * E * J)
            If verticale Then
                Assert.Equal(freccia, n1.SpostamentoX, 10)
                Assert.Equal(-10.0, n0.ReazioneFx, 8)
                Assert.Equal(30.0, n0.ReazioneCz, 8)
            Else
                Assert.Equal(-freccia, n1.SpostamentoY, 10)
                Assert.Equal(10.0, n0.ReazioneFy, 8)
                Assert.Equal(30.0, n0.ReazioneCz, 8)
            End If
            Assert.Equal(-30.0, t.Sollecitazioni(0).Mom, 6)
            Assert.Equal(0.0, t.Sollecitazioni(3).Mom, 6)
            Assert.Equal(0.0, t.Sollecitazioni(1.5).Nor, 6)
            ' punto deformato: la freccia a meta' e' 5/16 di quella in punta
            Dim p As G2dPunto = t.PuntoSuTrave(1.5, 1)
            If verticale Then Assert.Equal(freccia * 5 / 16, p.x, 10) Else Assert.Equal(-freccia * 5 / 16, p.y, 10)
            ' ricalcolo per rigidezze cambiate (qui le stesse): la freccia resta quella
            s.Calcola(m, False, True, False, False)
            Assert.Equal(freccia, If(verticale, n1.SpostamentoX, -n1.SpostamentoY), 10)
        Next
    End Sub

    <Fact>
    Public Sub TraveAppoggiataConCaricoUniforme()
        ' q = -5 su L = 4: freccia 5qL⁴/(384EJ), reazioni qL/2, momento in mezzeria qL²/8
        Dim m As New Fs2Modello
        Dim n0 = m.AggiungiNodo(0, 0), n1 = m.AggiungiNodo(4, 0)
        n0.VincolatoTx = True : n0.VincolatoTy = True
        n1.VincolatoTy = True
        m.AggiungiEleTrave(E, A, J, "T", n0, n1)
        m = ConCarico(m, "T", New Fs2CarAstaTrapezioYLoc(-5, -5))
        m = ConCarico(m, "T", New Fs2CarAstaTrapezioXLoc(3, 3))
        Dim s As New Fs2Solutore
        s.Calcola(m)

        Dim t As Fs2EleTrave = m.EleTrave(0)
        Assert.Equal(1, t.NumeroCarichiTrapeziY)
        Assert.Equal(10.0, m(0).ReazioneFy, 8)
        Assert.Equal(10.0, m(1).ReazioneFy, 8)
        Assert.Equal(-5 * 5 * 256 / (384 * E * J), t.PuntoSuTrave(2, 1).y, 10)
        Assert.Equal(10.0, t.Sollecitazioni(2).Mom, 6)
        Assert.Equal(0.0, t.Sollecitazioni(0).Mom, 6)
        Assert.Equal(0.0, t.Sollecitazioni(4).Mom, 6)
        Assert.Equal(10.0, t.Sollecitazioni(0).Tag, 6)
        ' carico assiale p = 3 verso il carrello: N = p·(L - x), u = p·(L·x - x²/2)/EA
        Assert.Equal(-12.0, m(0).ReazioneFx, 8)
        Assert.Equal(12.0, t.Sollecitazioni(0).Nor, 8)
        Assert.Equal(6.0, t.Sollecitazioni(2).Nor, 8)
        Assert.Equal(3 * 16 / (2 * E * A), m(1).SpostamentoX, 12)
        Assert.Equal(2 + 3 * 6 / (E * A), t.PuntoSuTrave(2, 1).x, 12)
    End Sub

    <Fact>
    Public Sub MollaConSpostamentoImpresso()
        ' Due molle uguali sullo stesso nodo, una con spostamento a vuoto d0: il nodo va a d0/2
        Dim m As New Fs2Modello
        Dim n = m.AggiungiNodo(0, 0)
        Dim m1 = m.AggiungiEleMolla(400, 400, 400, "imposta", n)
        Dim m2 = m.AggiungiEleMolla(400, 400, 400, "fissa", n)
        m1.SpostImpDtX = 0.01 : m1.SpostImpDrZ = -0.02
        Dim s As New Fs2Solutore
        s.Calcola(m)
        Assert.Equal(0.005, n.SpostamentoX, 12)
        Assert.Equal(-0.01, n.RotazioneZ, 12)
        Assert.Equal(0.0, n.SpostamentoY, 12)
        Assert.Equal(2.0, m1.ReazioneFx(), 10)
        Assert.Equal(-2.0, m2.ReazioneFx(), 10)
        Assert.Equal(4.0, m2.ReazioneCz(), 10)
    End Sub

    <Fact>
    Public Sub TralicciaDiAsteSuMolla()
        ' Triangolo: appoggio fisso a sinistra, molla verticale a destra, carico P in sommita'
        Dim m As New Fs2Modello
        Dim n0 = m.AggiungiNodo(0, 0), n1 = m.AggiungiNodo(4, 0), n2 = m.AggiungiNodo(2, 1.5)
        n0.VincolatoTx = True : n0.VincolatoTy = True
        For Each n In {n0, n1, n2}
            n.VincolatoRz = True
        Next
        Dim a01 = m.AggiungiEleAsta(E, A, "inf", n0, n1)
        Dim a02 = m.AggiungiEleAsta(E, A, "sx", n0, n2)
        Dim a12 = m.AggiungiEleAsta(E, A, "dx", n1, n2)
        Dim k As Double = 50000
        Dim molla = m.AggiungiEleMolla(0, k, 0, "appoggio", n1)
        n2.AggiungiForze(0, -12, 0)
        Dim s As New Fs2Solutore
        s.Calcola(m)

        ' Sforzi per equilibrio: diagonali -5P/6, corrente +2P/3; reazioni P/2
        Assert.Equal(-10.0, a02.Sollecitazione(1), 8)
        Assert.Equal(-10.0, a12.Sollecitazione(1), 8)
        Assert.Equal(8.0, a01.Sollecitazione(1), 8)
        Assert.Equal(6.0, n0.ReazioneFy, 8)
        Assert.Equal(6.0, molla.ReazioneFy(), 8)
        Assert.Equal(-6 / k, n1.SpostamentoY, 12)
        ' allungamento del corrente inferiore: N·L/(EA)
        Assert.Equal(8.0 * 4 / (E * A), n1.SpostamentoX, 12)
    End Sub

    <Fact>
    Public Sub TraveSuSuoloWinkler()
        ' Trave lunga (beta·L = 10): la forza trasversale in testa da' lo spostamento della trave
        ' semi-infinita 2·P·beta/ky; la forza assiale quello della trave finita a testa libera
        Dim ky As Double = 50000, kx As Double = 20000
        Dim beta As Double = (ky / (4 * E * J)) ^ 0.25
        Dim L As Double = 10 / beta
        Dim m As New Fs2Modello
        Dim n0 = m.AggiungiNodo(0, 0), n1 = m.AggiungiNodo(L, 0)
        Dim w = m.AggiungiEleTraveWinkler(E, A, J, kx, ky, "W", n0, n1)
        n0.AggiungiForze(-3, -10, 0)
        Dim s As New Fs2Solutore
        s.Calcola(m)
        Assert.Equal(-2 * 10 * beta / ky, n0.SpostamentoY, 6)
        Assert.Equal(2 * 10 * beta * beta / ky, n0.RotazioneZ, 6)
        ' assiale: la trave non e' lunga (delta·L = 1.125), testa libera
        Assert.Equal(-3 / (Math.Sqrt(E * A * kx) * Math.Tanh(Math.Sqrt(kx / (E * A)) * L)), n0.SpostamentoX, 10)
        Assert.Equal(0.0, w.Sollecitazioni(0).Mom, 6)
        ' massimo momento della trave semi-infinita: -P/beta·e^(-pi/4)·sin(pi/4) a x = pi/(4·beta)
        Dim x As Double = Math.PI / (4 * beta)
        Assert.Equal(-10 / beta * Math.Exp(-Math.PI / 4) * Math.Sin(Math.PI / 4), w.Sollecitazioni(x).Mom, 4)
        Assert.Equal(3.0, w.Sollecitazioni(0).Nor, 6)
        Assert.Equal(-2 * 10 * beta / ky, w.PuntoSuTrave(0, 1).y, 6)

        ' Trave libera con carico uniforme: si abbassa di q/ky senza flettersi
        Dim mq As New Fs2Modello
        Dim p0 = mq.AggiungiNodo(0, 0), p1 = mq.AggiungiNodo(3, 0)
        mq.AggiungiEleTraveWinkler(E, A, J, kx, ky, "W", p0, p1)
        mq = ConCarico(mq, "W", New Fs2CarAstaTrapezioYLoc(-500, -500))
        mq = ConCarico(mq, "W", New Fs2CarAstaTrapezioXLoc(200, 200))
        s.Calcola(mq)
        Assert.Equal(-0.01, mq(0).SpostamentoY, 9)
        Assert.Equal(-0.01, mq.EleTraveWinkler(0).PuntoSuTrave(1.5, 1).y, 9)
        Assert.Equal(0.0, mq.EleTraveWinkler(0).Sollecitazioni(1.5).Mom, 6)
        Assert.Equal(0.01, mq(1).SpostamentoX, 9)
        Assert.Equal(0.0, mq.EleTraveWinkler(0).Sollecitazioni(1).Nor, 6)
    End Sub
#End Region

#Region "J23"
    Private Shared Function Itera(m As Fs2Modello) As Integer
        Dim s As New Fs2Solutore
        s.NonLineareAvvia(m)
        For it As Integer = 1 To 200
            If s.NonLineareItera(m) < 0.000000001 Then Return it
        Next
        Return -1
    End Function

    <Fact>
    Public Sub MollaNonLineareSnervaFinoAConvergenza()
        ' Molla elasto-plastica (k1 = 1000, Fy = 10) in parallelo con una lineare (k2 = 1000):
        ' con F = 30 la prima resta a Fy e la seconda porta il resto, u = (F - Fy) / k2
        Dim m As New Fs2Modello
        Dim n = m.AggiungiNodo(0, 0)
        n.VincolatoTy = True : n.VincolatoRz = True
        Dim mnl = m.AggiungiEleMollaNonLin(Curva(-1, -10, -0.01, -10, 0, 0, 0.01, 10, 1, 10), 0, Nothing, 0, Nothing, 0, "NL", n)
        m.AggiungiEleMolla(1000, 0, 0, "L", n)
        n.AggiungiForze(30, 0, 0)
        Assert.True(Itera(m) > 1)
        Assert.Equal(0.02, n.SpostamentoX, 6)
        Assert.Equal(10.0, mnl.PosizioneKtX().y, 5)
        Assert.Equal(-30.0, mnl.ReazioneFx() + m.EleMolla(0).ReazioneFx(), 5)
    End Sub

    <Fact>
    Public Sub AstaNonLineareSnervaFinoAConvergenza()
        ' Due aste fra gli stessi nodi: una elasto-plastica (EA = 2e6, N snervamento 1000),
        ' una elastica; con F = 3000 la prima resta a 1000, u = 2000·L / EA
        Dim m As New Fs2Modello
        Dim n0 = m.AggiungiNodo(0, 0), n1 = m.AggiungiNodo(0, 2)
        Incastra(n0)
        n1.VincolatoTx = True : n1.VincolatoRz = True
        Dim anl = m.AggiungiEleAstaNonLin(Curva(-1, -1000, -0.0005, -1000, 0, 0, 0.0005, 1000, 1, 1000), E, A, "NL", n0, n1)
        Dim al = m.AggiungiEleAsta(E, A, "L", n0, n1)
        n1.AggiungiForze(0, 3000, 0)
        Assert.True(Itera(m) > 1)
        Assert.Equal(2000 * 2 / (E * A), n1.SpostamentoY, 9)
        Assert.Equal(1000.0, anl.Sollecitazione(1), 4)
        Assert.Equal(2000.0, al.Sollecitazione(1), 4)
        Assert.Equal(-3000.0, n0.ReazioneFy, 4)
        Assert.Equal(2000 * 2 / (E * A), anl.PuntoSuAsta(2, 1).y - 2, 9)
    End Sub
#End Region

End Class
