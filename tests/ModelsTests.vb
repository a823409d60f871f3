''' <summary>J12, J32-J34: relazione statistica, cataloghi, modelli di calcolo e loro funzioni di servizio.</summary>
Public Class ModelsTests

    ''' <summary>
    ''' Serializes the object into memory and deserializes it straight back, which yields a separate
    ''' instance built only from the serialized bytes. The stream must be rewound to 0 before
    ''' Deserialize, because the read starts at the current position, which is the end after
    ''' Serialize. Every type passed here, and everything it references, must carry the Serializable
    ''' attribute.
    ''' </summary>
    Private Shared Function CopiaBinaria(Of T)(o As T) As T
        Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        Using ms As New MemoryStream()
            bf.Serialize(ms, o)
            ms.Position = 0
            Return DirectCast(bf.Deserialize(ms), T)
        End Using
    End Function

    ''' <summary>J32: i tre cataloghi predefiniti, modificati e ordinati, tornano uguali dal file e dalla serializzazione binaria.</summary>
    <Fact>
    Public Sub CataloghiFileEBinario()
        ' The predefined cables catalogue starts with 16 Trf entries and 7 Trc entries, so the
        ' entry added next gets index 16.
        Dim cavi As CtlCaviCap = CtlCaviCap.CreaPredefinito()
        Assert.Equal(16, cavi.TrfNumero)
        Assert.Equal(7, cavi.TrcNumero)
        cavi.TrfAggiungi("0.5""", "prova", 1.3, 0.98, Drawing.Color.Red)
        ' Index 16 is the new entry. Sorting must move the default index along with the entry,
        ' which the name check after the sort confirms.
        cavi.TrfPredefinito = 16
        ' Gives the new entry non-default usage fields before the file and binary round trips.
        cavi.Trefolo(16).CtlNumeroScelte = 3
        cavi.Trefolo(16).CtlDataUltimaScelta = New DateTime(2020, 5, 4, 3, 2, 1)
        cavi.CtlOrdinaPerDiametroNominaleCres()
        Assert.Equal("0.5""", cavi.Trefolo(cavi.TrfPredefinito).Nome)
        Assert.True(cavi.Trefolo(0).DiametroNominale <= cavi.Trefolo(1).DiametroNominale)

        Dim punte As CtlPuntazzePali = CtlPuntazzePali.CreaPredefinito()
        ' The test expects the added tip to sort first by height, so its height has to be below
        ' every predefined one.
        punte.TriAggiungi("50×90×5", String.Empty, 9, 5, 0.5, Drawing.Color.Green)
        punte.CtlOrdinaPerAltezzaCres()
        Assert.Equal("50×90×5", punte(0).Nome)

        Dim tubi As CtlTubiElicaPali = CtlTubiElicaPali.CreaPredefinito()
        ' Worked case for the default index: the default is set to entry 0, and the new "piccolo"
        ' tube is the narrowest. Sorting puts it at 0 and pushes the old entry 0 to 1, so
        ' TcePredefinito must follow it to 1.
        tubi.TceAggiungi("piccolo", "n", 30, 6, 7, 14, 0.8, 0.4, 14, Drawing.Color.Black)
        tubi.TcePredefinito = 0
        tubi.CtlOrdinaPerDiametroEsternoFustoCres()
        Assert.Equal("piccolo", tubi(0).Nome)
        Assert.Equal(1, tubi.TcePredefinito)
        ' Tubo senza elica (diametro esterno elica 0): area lorda del fusto, non 0.
        Assert.Equal(153.28, New CtlTuboConElicaPalo("senza elica", "", 30, 12, 13.97, 0, 1.2, 0.6, 28, Drawing.Color.Black).AreaLorda(), 2)

        ' GetTempFileName creates an empty file, so the first catalogue is written with Scrivi and
        ' the later ones are merged with Sostituisci.
        Dim nf As String = Path.GetTempFileName()
        Ctl.Scrivi(nf, cavi)
        ' Sostituisci aggiunge alla radice i cataloghi che il file non ha, e rimpiazza quelli che ha.
        Ctl.Sostituisci(nf, punte)
        Ctl.Sostituisci(nf, tubi)
        ' A Trc entry is removed after cables are already in the file. Reading back 6 instead of 7
        ' shows that Sostituisci replaced the stored catalogue rather than keeping it.
        cavi.TrcElimina(0)
        Ctl.Sostituisci(nf, cavi)

        ' Reading into fresh empty catalogues makes sure every compared value comes from the file.
        Dim cavi2 As New CtlCaviCap(), punte2 As New CtlPuntazzePali(), tubi2 As New CtlTubiElicaPali()
        Ctl.Leggi(nf, cavi2)
        Ctl.Leggi(nf, punte2)
        Ctl.Leggi(nf, tubi2)
        ' The = operator on the catalogue types is what compares the content after the round trip.
        Assert.True(cavi2 = cavi)
        Assert.Equal(6, cavi2.TrcNumero)
        Assert.True(punte2 = punte)
        Assert.True(tubi2 = tubi)

        Assert.True(CopiaBinaria(cavi) = cavi)
        Assert.True(CopiaBinaria(punte) = punte)
        Assert.True(CopiaBinaria(tubi) = tubi)
        File.Delete(nf)
    End Sub

    ''' <summary>J32: un file senza il catalogo cercato dà l'errore di elemento mancante.</summary>
    <Fact>
    Public Sub CatalogoAssenteNelFile()
        ' The file holds only a tips catalogue, so asking for the tubes catalogue must fail with
        ' the missing-element exception rather than return an empty catalogue.
        Dim nf As String = Path.GetTempFileName()
        Ctl.Scrivi(nf, CtlPuntazzePali.CreaPredefinito())
        Assert.Throws(Of ErrXmlConvElementoMancanteException)(Sub() Ctl.Leggi(nf, New CtlTubiElicaPali()))
        File.Delete(nf)
    End Sub

    ''' <summary>
    ''' RelGeneraHtml is expected to write the report to the fixed name MideVanRelazione.html in the
    ''' temp folder. Every test that uses this helper reads and overwrites that same file.
    ''' </summary>
    Private Shared Function HtmlRelazione(rel As RelRelazione) As String
        App.RelGeneraHtml(rel, False)
        Return File.ReadAllText(Path.Combine(Path.GetTempPath(), "MideVanRelazione.html"))
    End Function

    ''' <summary>J12: la sezione statistica di un campione va in HTML con i valori, gli indici e le intestazioni colorate.</summary>
    <Fact>
    Public Sub RelazioneStatisticaInHtml()
        ' The values are 1 to 10 shuffled, so n = 10 and the mean is 5.5, whatever the order.
        Dim v() As Double = {4, 1, 3, 2, 5, 7, 6, 9, 8, 10}
        Dim da As New StatIndici()
        ' Calcola pulls the values through the index lambda over the inclusive range 0 to 9.
        da.Calcola(Function(i) v(i), 0, v.Length - 1)
        Dim um As New UMisGrandezza("kN", UMis.Dimensione.Forza, UMis.TipoDimensione.Lineare, 1000)
        Dim rel As New RelRelazione()
        Stat.RelazioneStatistica(rel, da, um, New UMisSistema(), "it")

        Dim h As String = HtmlRelazione(rel)
        Assert.Contains("<td colspan=""8"" style=""background-color:#D3D3D3"">Campione, n=10, kN</td>", h)
        ' 10 valori riempiono due righe da 8: 6 celle vuote " - ".
        Assert.Equal(6, (h.Length - h.Replace("<td> - </td>", "").Length) \ "<td> - </td>".Length)
        ' I valori sono in N e la cella li scrive in kN: 1 → 0.001000, media 5.5 → 0.005500 (4 cifre significative).
        Assert.Contains("<td>" & (0.001).ToString("F6") & "</td>", h)
        ' The expected text is formatted with the current culture on both sides, so the decimal
        ' separator matches whatever culture runs the test.
        Assert.Contains(">Media aritmetica</td><td>" & (0.0055).ToString("F6") & "</td>", h)
        Assert.Contains(">Scarto quadratico medio, corretto</td>", h)

        Dim vuota As New RelRelazione()
        ' A StatIndici on which Calcola was never called gives sample size zero. With the language
        ' code "EN" the report then holds only the English sentence and no table.
        Stat.RelazioneStatistica(vuota, New StatIndici(), um, New UMisSistema(), "EN")
        h = HtmlRelazione(vuota)
        Assert.Contains("<p>The sample size is zero.</p>", h)
        Assert.DoesNotContain("<table>", h)
    End Sub

    ''' <summary>J33: il calcolo si ripete solo quando i dati cambiano; disegno, immagine e relazione ne mostrano il risultato.</summary>
    <Fact>
    Public Sub ModelloCalcolaSoloSeNecessario()
        ' The test relies on the setter of L calling SegnalaModifica. That is how a second Calcola
        ' with unchanged data skips EseguiCalcolo (count stays 1), while changing L from 3 to 4
        ' forces a new run (6 becomes 8).
        Dim m As New ModelloProva()
        m.DatiModello.L = 3
        Assert.True(m.Calcola())
        Assert.True(m.Calcola())
        Assert.Equal(1, m.NumeroCalcoli)
        Assert.Equal(6.0, m.Valore)
        m.DatiModello.L = 4
        Assert.True(m.Calcola())
        Assert.Equal(2, m.NumeroCalcoli)
        Assert.Equal(8.0, m.Valore)

        Dim d As New CadDisegno()
        Assert.True(m.Disegna(d, New Model.IndicazioniDisegno()))
        ' The drawing spans L by L/2, which is 4 by 2, so a 200-pixel-wide image keeps the 2:1
        ' ratio and comes out 100 high.
        Using img As Drawing.Image = m.ImmagineModello(New Model.IndicazioniDisegno(), 200)
            Assert.Equal(New Drawing.Size(200, 100), img.Size)
        End Using

        ' The font name and size in these settings are expected to appear in the paragraph style
        ' of the generated HTML.
        Dim ind As New Model.IndicazioniRelazione() With {.StiParNomeFont = "Verdana", .StiParAltezzaTesto = 11}
        Dim h As String = HtmlRelazione(m.CreaRelazione(ind))
        Assert.Contains("<h1>Trave</h1>", h)
        Assert.Contains("<p>Risultato = 8</p>", h)
        Assert.Contains("p { font-family: 'Verdana'; font-size: 11pt; text-align: left; }", h)
        ' Drawing, imaging and reporting must reuse the stored result: the count is still 2.
        Assert.Equal(2, m.NumeroCalcoli)
    End Sub

    ''' <summary>J33: dati non validi: Calcola restituisce False con l'errore, Disegna e CreaRelazione lo mostrano in rosso.</summary>
    <Fact>
    Public Sub ModelloConDatiNonValidi()
        ' With L = -1 the check in Dati posts one error. Calcola returns False before
        ' EseguiCalcolo runs, so NumeroCalcoli stays 0.
        Dim m As New ModelloProva()
        m.DatiModello.L = -1
        Dim e As New ErrAscoltaElenco()
        Assert.False(m.Calcola(e))
        Assert.Equal(1, e.Numero)
        Assert.Equal("Lunghezza non positiva.", e(0).Testo)
        Assert.Equal(0, m.NumeroCalcoli)

        Assert.False(m.Disegna(New CadDisegno(), New Model.IndicazioniDisegno()))
        Dim h As String = HtmlRelazione(m.CreaRelazione(New Model.IndicazioniRelazione()))
        Assert.Contains("<h1>Errori nel calcolo</h1>", h)
        Assert.Contains("<p><span style=""color:#FF0000"">Lunghezza non positiva.</span></p>", h)
    End Sub

    ''' <summary>J34: modello e dati aggiuntivi salvati in un file XML tornano uguali; senza dati aggiuntivi ApriXML dà False.</summary>
    <Fact>
    Public Sub ModelloSalvaEApriXml()
        ' The description contains "<a>", so the round trip also checks that markup characters in
        ' text are escaped and restored.
        Dim m As New ModelloProva() With {.Descrizione = "trave <a>"}
        m.DatiModello.L = 2.5
        Dim du As CtlPuntazzePali = CtlPuntazzePali.CreaPredefinito()
        Dim nf As String = Path.GetTempFileName()
        ' Saves with root name "Prova", version "1.2" and an additional tips catalogue, which
        ' ModelApriXML must be given again to return True.
        AppMod.ModelSalvaXML(m, nf, "Prova", "1.2", New AppSalvaFile.InfoEsploraProgetto(), du)

        Dim m2 As New ModelloProva(), du2 As New CtlPuntazzePali()
        Assert.True(AppMod.ModelApriXML(m2, nf, "Prova", "1.2", du2))
        Assert.Equal("trave <a>", m2.Descrizione)
        Assert.Equal(2.5, m2.DatiModello.L)
        Assert.True(du2 = du)
        ' Asking for no additional data, with an empty version, returns False even though the file
        ' holds the model.
        Assert.False(AppMod.ModelApriXML(New ModelloProva(), nf, "Prova", "", Nothing))

        ' Saved without additional data; asking for a catalogue on open then returns False.
        AppMod.ModelSalvaXML(m, nf, "Prova", "1.2", Nothing, Nothing)
        Assert.False(AppMod.ModelApriXML(New ModelloProva(), nf, "Prova", "1.2", New CtlPuntazzePali()))
        File.Delete(nf)
    End Sub

    ''' <summary>J34: versione più recente, radice sbagliata, radice vuota e modello illeggibile danno ciascuno il suo errore.</summary>
    <Fact>
    Public Sub ModelloApriXmlErrori()
        Dim nf As String = Path.GetTempFileName()
        ' The file claims version 2.0 while the reader accepts 1.0, so opening must throw the
        ' incompatibility message.
        AppMod.ModelSalvaXML(New ModelloProva(), nf, "Prova", "2.0", Nothing, Nothing)
        Assert.Equal("Versione del file non compatibile.", Assert.Throws(Of Exception)(Function() AppMod.ModelApriXML(New ModelloProva(), nf, "Prova", "1.0", Nothing)).Message)
        ' Con la virgola decimale di sistema "1.5" e "1.25" erano letti 15 e 125, e il file passava.
        AppMod.ModelSalvaXML(New ModelloProva(), nf, "Prova", "1.5", Nothing, Nothing)
        ' The file is saved as "1.5" and the reader accepts "1.25". Since 1.5 > 1.25 the file is
        ' newer and must be refused under the helper's culture as well.
        Assert.Equal("Versione del file non compatibile.", Assert.Throws(Of Exception)(Sub() GeometryTests.InItaliano(Function() AppMod.ModelApriXML(New ModelloProva(), nf, "Prova", "1.25", Nothing))).Message)
        ' The root name "Altro" does not match the file's "Prova", so the format is reported as
        ' not recognized; the empty version is never reached.
        Assert.Equal("Formato del file non riconosciuto.", Assert.Throws(Of Exception)(Function() AppMod.ModelApriXML(New ModelloProva(), nf, "Altro", "", Nothing)).Message)

        ' The hand-written files declare the application namespace with the same prefix and URI
        ' constants that the saver uses.
        Dim ns As String = String.Format("xmlns:{0}=""{1}""", App.XmlNsPrefixCalrara, App.XmlNsURICalrara)
        ' The root has a valid version but no children, so the error text must mention missing
        ' data.
        File.WriteAllText(nf, String.Format("<mdv:Prova {0} mdv:versione=""1.0""></mdv:Prova>", ns))
        Assert.Contains("dati mancanti", Assert.Throws(Of Exception)(Function() AppMod.ModelApriXML(New ModelloProva(), nf, "Prova", "1.0", Nothing)).Message)
        ' An unexpected child element must give an error that mentions the line and wraps the same
        ' exception type that ConvertiDerivataDaXml throws on a wrong element name.
        File.WriteAllText(nf, String.Format("<mdv:Prova {0} mdv:versione=""1.0""><mdv:Altro/></mdv:Prova>", ns))
        Dim ex As Exception = Assert.Throws(Of Exception)(Function() AppMod.ModelApriXML(New ModelloProva(), nf, "Prova", "1.0", Nothing))
        Assert.Contains("riga 1", ex.Message)
        Assert.IsType(Of ErrXmlConvNomeElementoException)(ex.InnerException)
        File.Delete(nf)
    End Sub

    ''' <summary>J34: copia negli appunti e recupero di un modello, sotto il suo tipo.</summary>
    <Fact>
    Public Sub ModelloAppunti()
        Dim m As New ModelloProva()
        m.DatiModello.L = 7
        ' The model is stored on the clipboard under its type. It can be queried and recovered
        ' only with that same type; another type gives False and Nothing.
        AppMod.ModelAppuntiCopia(GetType(ModelloProva), m)
        Assert.True(AppMod.ModelAppuntiRecuperabili(GetType(ModelloProva)))
        Assert.False(AppMod.ModelAppuntiRecuperabili(GetType(CtlCaviCap)))
        Dim r As ModelloProva = DirectCast(AppMod.ModelAppuntiRecupera(GetType(ModelloProva)), ModelloProva)
        Assert.Equal(7.0, r.DatiModello.L)
        Assert.Null(AppMod.ModelAppuntiRecupera(GetType(CtlCaviCap)))
    End Sub

    ''' <summary>J34: ModelDisegna riempie e adatta la vista di un CtrMiniCad; la relazione autonoma va al file e si apre.</summary>
    <Fact>
    Public Sub ModelloDisegnaERelazioni()
        Dim m As New ModelloProva()
        m.DatiModello.L = 4
        ' The form is shown before drawing so that the docked control has its real 420x320-based
        ' client size when ModelDisegna fits the view.
        Using f As New Windows.Forms.Form() With {.ClientSize = New Drawing.Size(420, 320)}, mcd As New CtrMiniCad() With {.Dock = Windows.Forms.DockStyle.Fill}
            f.Controls.Add(mcd)
            f.Show()
            AppMod.ModelDisegna(m, mcd, New Model.IndicazioniDisegno(), True)
            Assert.Equal(App.ColoreSfondoCalraraChiaro, mcd.CadColoreSfondo)
            Assert.False(mcd.CadSospendiDisegno)
            ' The beam runs from x = 0 to x = L = 4. Fitting the view must put these ends within
            ' 30 pixels of the left and right edges.
            Dim p0 As Drawing.Point = mcd.CadPuntoFormDaReale(0, 0), p1 As Drawing.Point = mcd.CadPuntoFormDaReale(4, 0)
            Assert.InRange(p0.X, 0, 30)
            Assert.InRange(p1.X, mcd.ClientSize.Width - 30, mcd.ClientSize.Width)
        End Using

        ' Fuori da Windows la relazione si apre con xdg-open: qui uno finto, primo nel PATH, annota il file.
        Dim fn As String = Path.Combine(Path.GetTempPath(), "MideVanRelazione.html")
        ' The report is deleted first, so finding it afterwards proves that this call wrote it.
        File.Delete(fn)
        Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim annotato As String = Path.Combine(dir, "aperto.txt"), path0 As String = Environment.GetEnvironmentVariable("PATH")
        ' The fake opener writes its argument to a ".0" file and then renames it. The annotation
        ' therefore appears whole, and the polling loop never reads a partial file.
        File.WriteAllText(Path.Combine(dir, "xdg-open"), "#!/bin/sh" & vbLf & "printf %s ""$1"" > " & annotato & ".0 && mv " & annotato & ".0 " & annotato & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(dir, "xdg-open")).WaitForExit()
        ' The colon separator makes the fake directory first in a Unix-style PATH. The Finally
        ' block restores the old PATH even if report creation throws.
        Environment.SetEnvironmentVariable("PATH", dir & ":" & path0)
        Try
            AppMod.ModelCreaRelazioneAutonoma(m, New Model.IndicazioniRelazione())
        Finally
            Environment.SetEnvironmentVariable("PATH", path0)
        End Try
        Assert.Contains("<p>Risultato = 8</p>", File.ReadAllText(fn))
        ' The opener runs as a separate process, so the test polls every 20 ms for up to 10
        ' seconds for its annotation.
        Dim t0 As DateTime = DateTime.Now
        While Not File.Exists(annotato) AndAlso (DateTime.Now - t0).TotalSeconds < 10
            Threading.Thread.Sleep(20)
        End While
        ' The opener must have received exactly the report path as its first argument.
        Assert.Equal(fn, File.ReadAllText(annotato))
        Directory.Delete(dir, True)
    End Sub

End Class

''' <summary>Modello di prova di un chiamante: una trave di lunghezza L; il risultato è 2·L.</summary>
<Serializable()>
Public Class ModelloProva
    Inherits ModModello

    ''' <summary>
    ''' Input data of the test model: a single length L, which defaults to 1.
    ''' </summary>
    <Serializable()>
    Public Class Dati
        Inherits ModDati
        Private m_l As Double = 1
        Public Property L As Double
            Get
                Return m_l
            End Get
            Set(v As Double)
                m_l = v
                ' SegnalaModifica runs after every assignment, even when the value is unchanged.
                SegnalaModifica()
            End Set
        End Property
        ''' <summary>
        ''' Zero counts as invalid, as do negative values.
        ''' </summary>
        Protected Overrides Sub EseguiControllo(aee As IErrAscoltatoreEsteso)
            If m_l <= 0 Then aee.Errore("Lunghezza non positiva.", Err.LivelloErrore.Errore)
        End Sub
        ''' <summary>
        ''' Writes a "Dati" element with its version and L as culture-invariant attributes, then the
        ''' base fields nested inside. The reader must consume them in the same order.
        ''' </summary>
        Protected Overrides Sub ConvertiDerivataInXml(wrt As Xml.XmlWriter, ns_uri As String, c As Campi)
            wrt.WriteStartElement("Dati", ns_uri)
            wrt.WriteAttributeString("versione", ns_uri, "1.0")
            wrt.WriteAttributeString("l", ns_uri, Xml.XmlConvert.ToString(m_l))
            c.ConvertiInXml(wrt, ns_uri)
            wrt.WriteEndElement()
        End Sub
        Protected Overrides Sub ConvertiDerivataDaXml(rdr As Xml.XmlReader, ns_uri As String, c As Campi)
            If rdr.LocalName <> "Dati" Then Throw New ErrXmlConvNomeElementoException("Dati", rdr.LocalName)
            ' The attribute has to be read before ReadStartElement, which moves the reader past
            ' the start tag and its attributes.
            m_l = Xml.XmlConvert.ToDouble(rdr.GetAttribute("l", ns_uri))
            ' The depth is recorded so that XmlEsciDaElemento can leave the element at the same
            ' level, whatever the base fields consumed.
            Dim d As Integer = rdr.Depth
            rdr.ReadStartElement()
            rdr.MoveToContent()
            c.ConvertiDaXml(rdr, ns_uri)
            XmlConv.XmlEsciDaElemento(rdr, d)
        End Sub
        ''' <summary>
        ''' MemberwiseClone copies the Double field, so the clone's L is independent of the
        ''' original.
        ''' </summary>
        Public Overrides Function Clone() As ModDati
            Return DirectCast(MemberwiseClone(), Dati)
        End Function
    End Class

    ''' <summary>
    ''' The options carry no state: every override is empty, and Clone copies nothing of its own.
    ''' </summary>
    <Serializable()>
    Public Class Opzioni
        Inherits ModOpzioni
        Protected Overrides Sub EseguiControllo(aee As IErrAscoltatoreEsteso)
        End Sub
        Public Overrides Sub ReimpostaValori()
        End Sub
        Protected Overrides Sub EseguiScritturaValori(prm As PrmParametri, aee As IErrAscoltatoreEsteso)
        End Sub
        Protected Overrides Sub EseguiLetturaValori(prm As PrmParametri, aee As IErrAscoltatoreEsteso)
        End Sub
        Protected Overrides Sub ConvertiDerivataInXml(wrt As Xml.XmlWriter, ns_uri As String, c As Campi)
        End Sub
        Protected Overrides Sub ConvertiDerivataDaXml(rdr As Xml.XmlReader, ns_uri As String, c As Campi)
        End Sub
        Public Overrides Function Clone() As ModOpzioni
            Return DirectCast(MemberwiseClone(), Opzioni)
        End Function
    End Class

    <Serializable()>
    Public Class Risultati
        Inherits ModRisultati
        ''' <summary>
        ''' Back-reference to the owning model. DatiCollegati and OpzioniCollegate hand out that
        ''' model's own data and options instances, so both properties require Modello to be set.
        ''' </summary>
        Public Modello As ModelloProva
        Public Valore As Double
        Protected Overrides ReadOnly Property DatiCollegati As ModDati
            Get
                Return Modello.m_dati
            End Get
        End Property
        Protected Overrides ReadOnly Property OpzioniCollegate As ModOpzioni
            Get
                Return Modello.m_opz
            End Get
        End Property
        Protected Overrides Sub ConvertiDerivataInXml(wrt As Xml.XmlWriter, ns_uri As String, c As Campi)
        End Sub
        Protected Overrides Sub ConvertiDerivataDaXml(rdr As Xml.XmlReader, ns_uri As String, c As Campi)
        End Sub
        ''' <summary>
        ''' The clone keeps the same Modello reference as the original.
        ''' </summary>
        Public Overrides Function Clone() As ModRisultati
            Return DirectCast(MemberwiseClone(), Risultati)
        End Function
    End Class

    Private m_dati As New Dati
    Private m_opz As New Opzioni
    ''' <summary>
    ''' The results are tied to this instance at construction through Modello = Me.
    ''' </summary>
    Private m_ris As New Risultati With {.Modello = Me}
    ''' <summary>
    ''' Counts the runs of EseguiCalcolo; the tests use it to see whether a calculation was
    ''' repeated.
    ''' </summary>
    Public NumeroCalcoli As Integer

    Public ReadOnly Property DatiModello As Dati
        Get
            Return m_dati
        End Get
    End Property
    Public ReadOnly Property Valore As Double
        Get
            Return m_ris.Valore
        End Get
    End Property
    Protected Overrides ReadOnly Property DatiCalcolo As ModDati
        Get
            Return m_dati
        End Get
    End Property
    Protected Overrides ReadOnly Property OpzioniCalcolo As ModOpzioni
        Get
            Return m_opz
        End Get
    End Property
    Protected Overrides ReadOnly Property RisultatiCalcolo As ModRisultati
        Get
            Return m_ris
        End Get
    End Property

    ''' <summary>
    ''' The result is 2·L: for L = 4 it is 8. No validity check happens here, because the tests show
    ''' Calcola stopping on invalid data first.
    ''' </summary>
    Protected Overrides Function EseguiCalcolo(eer As IErrAscoltatoreEsteso) As Boolean
        NumeroCalcoli += 1
        m_ris.Valore = 2 * m_dati.L
        Return True
    End Function
    ''' <summary>
    ''' Draws a horizontal segment of length L and a vertical one of length L/2 from the origin. The
    ''' extents are L by L/2, for example 4 by 2.
    ''' </summary>
    Protected Overrides Sub EseguiDisegno(dis As ICadDisegno, ind As Model.IndicazioniDisegno)
        dis.AggiungiSegmento(New G2dPunto(0, 0), New G2dPunto(m_dati.L, 0), "", Drawing.Color.Black)
        dis.AggiungiSegmento(New G2dPunto(0, 0), New G2dPunto(0, m_dati.L / 2), "", Drawing.Color.Black)
    End Sub
    ''' <summary>
    ''' Title and paragraph are built with rel and never added explicitly; the test finds both in
    ''' the HTML. XmlConvert prints 8 as "8" in any culture.
    ''' </summary>
    Protected Overrides Sub EseguiRelazioneCompleta(rel As RelRelazione, ind As Model.IndicazioniRelazione)
        Dim t As New RelETitolo("Trave", 1, rel)
        Dim p As New RelEParagrafo(rel)
        p.Inserisci(String.Format("Risultato = {0}", Xml.XmlConvert.ToString(m_ris.Valore)))
    End Sub
    ''' <summary>
    ''' The model element wraps the base fields first and then the nested Dati element, and the
    ''' reader below expects that same order.
    ''' </summary>
    Protected Overrides Sub ConvertiDerivataInXml(wrt As Xml.XmlWriter, ns_uri As String, c As Campi)
        wrt.WriteStartElement("ModelloProva", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        c.ConvertiInXml(wrt, ns_uri)
        m_dati.ConvertiInXml(wrt, ns_uri)
        wrt.WriteEndElement()
    End Sub
    Protected Overrides Sub ConvertiDerivataDaXml(rdr As Xml.XmlReader, ns_uri As String, c As Campi)
        If rdr.LocalName <> "ModelloProva" Then Throw New ErrXmlConvNomeElementoException("ModelloProva", rdr.LocalName)
        Dim d As Integer = rdr.Depth
        rdr.ReadStartElement()
        rdr.MoveToContent()
        c.ConvertiDaXml(rdr, ns_uri)
        ' Skips whitespace between the base fields and the Dati element, so that Dati's reader
        ' starts on its own element.
        rdr.MoveToContent()
        m_dati.ConvertiDaXml(rdr, ns_uri)
        XmlConv.XmlEsciDaElemento(rdr, d)
    End Sub
    ''' <summary>
    ''' MemberwiseClone copies references, so the clone shares the Dati, Opzioni and Risultati
    ''' instances with the original.
    ''' </summary>
    Public Overrides Function Clone() As ModModello
        Return DirectCast(MemberwiseClone(), ModelloProva)
    End Function
End Class
