''' <summary>J35: comandi digitati e del mouse su CtrMiniCad, con AppCodaComandi, CtrTestoComandi e
''' CtrCodaComandi collegati come li collega un programma ospite.</summary>
Public Class CommandsTests

    ''' <summary>Il programma ospite: il controllo di disegno, la riga di comando, il registro
    ''' della coda e la coda stessa, collegati.</summary>
    Private Class Ospite
        Implements IDisposable
        Public Frm As New Form()
        Public Cad As New CtrMiniCad()
        Public Riga As New CtrTestoComandi()
        Public Registro As New CtrCodaComandi()
        Public Coda As New AppCodaComandi()

        Public Sub New()
            Frm.ClientSize = New Size(400, 400)
            Cad.SetBounds(0, 0, 400, 300)
            Riga.SetBounds(0, 300, 250, 100)
            Registro.SetBounds(250, 300, 150, 100)
            Frm.Controls.AddRange(New Control() {Cad, Riga, Registro})
            Riga.CmdCoda = Coda
            Registro.CmdCoda = Coda
            AddHandler Cad.ISCadMouseClick, AddressOf Coda.DatiCadMouseClick
            AddHandler Cad.ISCadMouseMove, AddressOf Coda.DatiCadMouseMove
            AddHandler Cad.ISCadDoubleClick, AddressOf Coda.DatiCadDoubleClick
            AddHandler Riga.ISCmdTestoEscape, AddressOf Coda.DatiCmdTestoEscape
            AddHandler Riga.ISCmdTestoInvio, Sub(s As Object, e As CtrTestoComandi.ISCtrComandiEventArgs) Coda.DatiKeyDown(s, New KeyEventArgs(Keys.Enter), e.Testo)
            ' Due segmenti: uno in basso, uno in alto
            Cad.AggiungiSegmento(New G2dPunto(0, 0), New G2dPunto(100, 0), String.Empty, Color.Black)
            Cad.AggiungiSegmento(New G2dPunto(0, 100), New G2dPunto(100, 100), String.Empty, Color.Black)
            Frm.Show()
            Cad.CadVistaOttimizza(20)
        End Sub

        ''' <summary>Clic del mouse sul punto (x, y) del modello.</summary>
        Public Sub Clic(x As Double, y As Double)
            Dim p As Point = Cad.CadPuntoFormDaReale(x, y)
            Invoca(Cad, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
        End Sub

        ''' <summary>Testo scritto nella riga di comando e confermato con Invio (o Esc).</summary>
        Public Sub Scrivi(testo As String, Optional tasto As Char = ChrW(13))
            Dim tb As TextBox = Riga.Controls.Find("c_text", True).OfType(Of TextBox)().First()
            tb.Text = testo
            Invoca(tb, "OnKeyPress", New KeyPressEventArgs(tasto))
        End Sub

        Public ReadOnly Property Log As String()
            Get
                Return Registro.Controls.Find("c_lm", True).OfType(Of ListBox)().First().Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
            End Get
        End Property

        ''' <summary>Vero se attorno al punto (x, y) del modello c'e' un pixel diverso dallo sfondo bianco.</summary>
        Public Function Dipinto(x As Double, y As Double) As Boolean
            Dim p As Point = Cad.CadPuntoFormDaReale(x, y)
            Using bmp As New Bitmap(Cad.Width, Cad.Height)
                Cad.DrawToBitmap(bmp, New Rectangle(0, 0, Cad.Width, Cad.Height))
                For i As Integer = Math.Max(0, p.X - 1) To Math.Min(bmp.Width - 1, p.X + 1)
                    For j As Integer = Math.Max(0, p.Y - 1) To Math.Min(bmp.Height - 1, p.Y + 1)
                        Dim c As Color = bmp.GetPixel(i, j)
                        If c.R < 200 OrElse c.G < 200 OrElse c.B < 200 Then Return True
                    Next
                Next
            End Using
            Return False
        End Function

        Private Shared Sub Invoca(c As Control, metodo As String, e As EventArgs)
            GetType(Control).GetMethod(metodo, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Type() {e.GetType()}, Nothing).Invoke(c, New Object() {e})
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Frm.Dispose()
        End Sub
    End Class

    ''' <summary>Zoom finestra a clic; selezione a finestra e spostamento per coordinate digitate,
    ''' rotazione ed eliminazione della selezione: agiscono solo sulle entita' selezionate.</summary>
    <Fact>
    Public Sub ZoomSelezioneSpostaRuotaElimina()
        Using h As New Ospite()
            ' Zoom finestra sul segmento basso: il punto (50, 0) va al centro della vista
            Assert.True(h.Coda.Avvia(New AppComandiStandard.CadZoomIn(h.Cad)))
            h.Clic(-10, -10)
            h.Clic(110, 10)
            Assert.Equal(0, h.Coda.Numero)
            Dim c As Point = h.Cad.CadPuntoFormDaReale(50, 0)
            Assert.InRange(c.X, 190, 210)
            Assert.InRange(c.Y, 140, 160)
            Assert.Contains(h.Log, Function(s) s.Contains("Eseguito"))

            h.Cad.CadVistaOttimizza(20)
            ' Selezione a finestra del solo segmento alto, poi spostamento da (0, 100) a (0, 150)
            Assert.True(h.Coda.Avvia(New AppComandiStandard.CadSelezionaFinestra(h.Cad, Cad.MCSelezione.Sostituisci)))
            h.Scrivi("-10 90")
            h.Scrivi("110 110")
            Assert.True(h.Coda.Avvia(New AppComandiStandard.CadSelezioneTrasla(h.Cad, False)))
            h.Scrivi("0 100")
            h.Scrivi("0 150")
            h.Cad.CadVistaOttimizza(20)
            Assert.True(h.Dipinto(50, 150))
            Assert.False(h.Dipinto(50, 100))
            Assert.True(h.Dipinto(50, 0))

            ' Rotazione a clic: centro (0, 150), riferimento (100, 150), obiettivo (0, 250): un quarto
            ' di giro, il segmento va in verticale sopra (0, 150)
            Assert.True(h.Coda.Avvia(New AppComandiStandard.CmdSelezioneRuota(h.Cad, False)))
            h.Clic(0, 150)
            h.Clic(100, 150)
            h.Clic(0, 250)
            h.Cad.CadVistaOttimizza(20)
            Assert.True(h.Dipinto(0, 200))
            Assert.False(h.Dipinto(50, 150))

            ' Eliminazione: resta solo il segmento basso
            Assert.True(h.Coda.Avvia(New AppComandiStandard.CadSelezioneElimina(h.Cad, True)))
            h.Cad.CadVistaOttimizza(20)
            Assert.False(h.Dipinto(0, 200))
            Assert.True(h.Dipinto(50, 0))

            ' Livelli "0 L2": si selezionano le entita' di entrambi, non solo dell'ultimo
            h.Cad.AggiungiSegmento(New G2dPunto(0, 50), New G2dPunto(100, 50), "L2", Color.Black)
            Assert.True(h.Coda.Avvia(New AppComandiStandard.CadSelezionaLivelli(h.Cad, Cad.MCSelezione.Sostituisci)))
            h.Scrivi("0 L2")
            Assert.True(h.Coda.Avvia(New AppComandiStandard.CadSelezioneElimina(h.Cad, True)))
            Assert.False(h.Dipinto(50, 0))
            Assert.False(h.Dipinto(50, 50))
        End Using
    End Sub

    ''' <summary>Esc annulla l'ultimo passo, poi il comando; un comando che non puo' sospendere
    ''' quello in corso e' rifiutato; un punto digitato illeggibile non fa avanzare il comando.</summary>
    <Fact>
    Public Sub EscRifiutoEPuntoIllegibile()
        Using h As New Ospite()
            Assert.True(h.Coda.Avvia(New AppComandiStandard.CadSelezionaFinestra(h.Cad, Cad.MCSelezione.Sostituisci)))
            h.Scrivi("-10 90")
            Assert.Equal(1, h.Coda.Passo)
            ' Un secondo comando che non puo' sospendere il primo e' rifiutato
            Assert.False(h.Coda.Avvia(New AppComandiStandard.CadSelezioneTrasla(h.Cad, False)))
            Assert.Equal(1, h.Coda.Numero)
            ' Punto illeggibile: rifiutato, il passo resta
            h.Scrivi("dieci 90")
            Assert.Equal(1, h.Coda.Passo)
            ' Esc: annulla il primo vertice, poi il comando
            h.Scrivi("", ChrW(27))
            Assert.Equal(0, h.Coda.Passo)
            Assert.Equal(1, h.Coda.Numero)
            h.Scrivi("", ChrW(27))
            Assert.Equal(0, h.Coda.Numero)
            Assert.Contains(h.Log, Function(s) s.Contains("Annullato"))
        End Using
    End Sub

End Class
