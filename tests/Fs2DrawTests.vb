''' <summary>J24: un modello piano risolto disegnato in un CtrMiniCad, e le sue opzioni modificate
''' in CtrFs2DisegnoCad.</summary>
Public Class Fs2DrawTests

    Private Const NS As String = "urn:midevan:fs2"

    ''' <summary>Telaio risolto: trave incastrata con carico trapezio, asta e molla in fondo, forza e
    ''' coppia sul nodo d'angolo.</summary>
    Private Shared Function Telaio() As Fs2Modello
        Dim m As New Fs2Modello
        Dim n0 = m.AggiungiNodo(0, 0), n1 = m.AggiungiNodo(400, 0), n2 = m.AggiungiNodo(400, -300)
        n0.VincolatoTx = True : n0.VincolatoTy = True : n0.VincolatoRz = True
        m.AggiungiEleTrave(21000, 100, 1000000, "T", n0, n1)
        m.AggiungiEleAsta(21000, 10, "A", n1, n2)
        m.AggiungiEleMolla(1000, 1000, 0, "M", n2)
        n1.AggiungiForze(5, -10, 300)
        ' il carico distribuito arriva solo dal file (terzo figlio della trave = carichi Y)
        Dim sb As New System.Text.StringBuilder
        Using w As Xml.XmlWriter = Xml.XmlWriter.Create(sb)
            m.ConvertiInXml(w, NS)
        End Using
        Dim doc As New Xml.XmlDocument
        doc.LoadXml(sb.ToString())
        For Each el As Xml.XmlElement In doc.GetElementsByTagName("Fs2Elemento", NS)
            If el.GetAttribute("n", NS) <> "T" Then Continue For
            Using w As Xml.XmlWriter = el.ParentNode.ChildNodes(2).CreateNavigator().AppendChild()
                Call New Fs2CarAstaTrapezioYLoc(-0.02, -0.04).ConvertiInXml(w, NS)
            End Using
        Next
        m = New Fs2Modello
        Using r As Xml.XmlReader = Xml.XmlReader.Create(New StringReader(doc.OuterXml))
            r.MoveToContent()
            m.ConvertiDaXml(r, NS)
        End Using
        Call New Fs2Solutore().Calcola(m)
        Return m
    End Function

    ''' <summary>Pixel del disegno vicini al colore c.</summary>
    Private Shared Function Pixel(cad As CtrMiniCad, c As Color) As List(Of Point)
        Dim l As New List(Of Point)
        Using bmp As New Bitmap(cad.Width, cad.Height)
            cad.DrawToBitmap(bmp, New Rectangle(0, 0, cad.Width, cad.Height))
            For x As Integer = 0 To bmp.Width - 1
                For y As Integer = 0 To bmp.Height - 1
                    Dim p As Color = bmp.GetPixel(x, y)
                    If Math.Abs(CInt(p.R) - c.R) + Math.Abs(CInt(p.G) - c.G) + Math.Abs(CInt(p.B) - c.B) < 40 Then l.Add(New Point(x, y))
                Next
            Next
        End Using
        Return l
    End Function

    Private Shared Function Disegna(m As Fs2Modello, fdc As Fs2DisegnoCad) As CtrMiniCad
        Dim cad As New CtrMiniCad()
        cad.Size = New Size(800, 640)
        cad.CadColoreSfondo = Color.White
        fdc.Disegna(m, cad)
        cad.CadVistaOttimizza(10)
        Return cad
    End Function

    <Fact>
    Public Sub TelaioRisoltoDisegnatoConTuttiGliStratiEUnoNascosto()
        Dim m As Fs2Modello = Telaio()
        Dim fdc As New Fs2DisegnoCad
        fdc.CoefficienteDeformata = 100
        fdc.SollecitazioniColoreN = Color.DarkViolet
        fdc.SollecitazioniColoreT = Color.DarkCyan
        fdc.SollecitazioniColoreM = Color.Crimson
        fdc.SollecitazioniColoreDefo = Color.Lime
        Using cad As CtrMiniCad = Disegna(m, fdc)
            Dim st As CadStili = cad.Stili
            ' nodi, elementi, azioni (forze, coppie, carichi distribuiti), deformata, N/T/M, reazioni
            For Each nome As String In {"Fs2OpzNodo", "Fs2EleTrave", "Fs2EleAsta", "Fs2EleMolla", "Fs2AzioniCoppie", _
                                        "Fs2SollecitazioniDefo", "Fs2SollecitazioniN", "Fs2SollecitazioniT", "Fs2SollecitazioniM"}
                Assert.True(st.StileTratto(nome) IsNot Nothing, nome)
            Next
            Assert.NotNull(st.StileVettore("Fs2AzioniForze"))
            Assert.NotNull(st.StileRetino("Fs2AzioniDistribuiti"))
            Assert.NotNull(st.StileVettore("Fs2ReazioniForze"))
            ' i diagrammi e la deformata sono dipinti
            For Each c As Color In {Color.DarkViolet, Color.DarkCyan, Color.Crimson, Color.Lime}
                Assert.True(Pixel(cad, c).Count > 50, c.Name)
            Next
        End Using

        ' Nascondere le sollecitazioni toglie i diagrammi e lascia il resto
        fdc.NascondiSollecitazioni = True
        Using cad As CtrMiniCad = Disegna(m, fdc)
            Assert.Null(cad.Stili.StileTratto("Fs2SollecitazioniN"))
            Assert.Null(cad.Stili.StileTratto("Fs2SollecitazioniM"))
            Assert.NotNull(cad.Stili.StileTratto("Fs2SollecitazioniDefo"))
            Assert.Empty(Pixel(cad, Color.DarkViolet))
            Assert.Empty(Pixel(cad, Color.Crimson))
            Assert.True(Pixel(cad, Color.Lime).Count > 50)
        End Using
    End Sub

    ''' <summary>Il diagramma del momento della trave sta nella sua fascia (da 0.1 a 1.1 volte
    ''' DimensioniDiagrammiSollecitazione sopra la trave) e la riempie: il momento d'incastro in alto,
    ''' l'estremo opposto sul fondo; sia in proporzione fra gli elementi sia adattato alla trave.</summary>
    <Fact>
    Public Sub DiagrammaDelMomentoRiempieLaSuaFascia()
        Dim m As Fs2Modello = Telaio()
        For Each proporzione As Boolean In {True, False}
            Dim fdc As New Fs2DisegnoCad
            fdc.MantieniProporzioneSollecitazioni = proporzione
            fdc.SollecitazioniColoreM = Color.Crimson
            Using cad As CtrMiniCad = Disegna(m, fdc)
                Dim alto As Integer = cad.CadPuntoFormDaReale(0, 44).Y, fondo As Integer = cad.CadPuntoFormDaReale(0, 4).Y
                Dim pts As List(Of Point) = Pixel(cad, Color.Crimson)
                Assert.All(pts, Sub(p) Assert.InRange(p.Y, alto - 1, fondo + 1))
                Assert.InRange(pts.Min(Function(p) p.Y), alto - 1, alto + (fondo - alto) \ 4)
                Assert.InRange(pts.Max(Function(p) p.Y), fondo - 2, fondo + 1)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub OpzioniMostrateEModificateNelControllo()
        Dim fdc As New Fs2DisegnoCad
        fdc.NascondiDeformata = True
        fdc.AzioniTrattoSpessore = 0.01
        fdc.AzioniTestoAltezza = 0.12
        Using f As New Form(), ctr As New CtrFs2DisegnoCad()
            f.Controls.Add(ctr)
            ctr.Fs2Dati = fdc
            ' le opzioni Single si leggono come scritte, senza il rumore del Double (0.00999999977648258)
            Dim testo = Function(n As String) ctr.Controls.Find(n, True)(0).Controls.OfType(Of TextBox)().First().Text
            Assert.Equal((0.01).ToString(), testo("c_car_trs"))
            Assert.Equal((0.12).ToString(), testo("c_car_tal"))
            Dim nod As CtrNumero = DirectCast(ctr.Controls.Find("c_dim_nod", True)(0), CtrNumero)
            Dim nde As CheckBox = DirectCast(ctr.Controls.Find("c_dis_nde", True)(0), CheckBox)
            Assert.Equal(10.0, nod.NumValore)
            Assert.False(nde.Checked)
            Dim cambi As Integer = 0
            AddHandler ctr.ISDatoCambiato, Sub(s, e) cambi += 1
            f.Show()

            ' l'utente scrive 2,5 (nella cultura corrente) e conferma
            Dim tb As TextBox = nod.Controls.OfType(Of TextBox)().First()
            tb.Text = (2.5).ToString()
            f.ValidateChildren()
            Assert.Equal(2.5, fdc.DimensioniNodi)
            Assert.Equal(1, cambi)

            ' zero rifiutato, testo non numerico ignorato: il valore e il testo restano
            For Each t As String In {"0", "abc"}
                tb.Text = t
                f.ValidateChildren()
                Assert.Equal(2.5, fdc.DimensioniNodi)
                Assert.Equal((2.5).ToString(), tb.Text)
            Next
            Assert.Equal(1, cambi)
        End Using
    End Sub

End Class
