''' <summary>
''' Funzioni delle relazioni: stili standard e conversione in HTML.
''' </summary>
Public Module Rel

#Region " Stili standard "

    ''' <summary>
    ''' Assegna alla relazione lo stile standard dei paragrafi.
    ''' </summary>
    ''' <param name="altezza">Altezza del testo, in punti</param>
    Public Sub AssegnaStileParagrafoStandard(ByVal rel As RelRelazione, ByVal altezza As Double, ByVal font As String, ByVal allineamento As G2d.Allineamento, ByVal nome As String)
        rel.StileParagrafo = New RelStileStandard(nome, altezza, font, allineamento)
    End Sub

    ''' <summary>
    ''' Assegna alla relazione lo stile standard delle tabelle.
    ''' </summary>
    ''' <param name="altezza">Altezza del testo, in punti</param>
    Public Sub AssegnaStileTabellaStandard(ByVal rel As RelRelazione, ByVal altezza As Double, ByVal font As String, ByVal allineamento As G2d.Allineamento, ByVal nome As String)
        rel.StileTabella = New RelStileStandard(nome, altezza, font, allineamento)
    End Sub

    ''' <summary>
    ''' Assegna alla relazione lo stile standard delle immagini.
    ''' </summary>
    ''' <param name="altezza">Altezza del testo, in punti</param>
    Public Sub AssegnaStileImmagineStandard(ByVal rel As RelRelazione, ByVal altezza As Double, ByVal font As String, ByVal allineamento As G2d.Allineamento, ByVal nome As String)
        rel.StileImmagine = New RelStileStandard(nome, altezza, font, allineamento)
    End Sub

#End Region

#Region " HTML "

    ''' <summary>
    ''' Documento HTML completo della relazione: gli stili standard diventano regole CSS di p,
    ''' table e img, gli elementi seguono in ordine.
    ''' </summary>
    Friend Function GeneraHtml(ByVal rel As RelRelazione) As String
        Dim sb As New Text.StringBuilder
        sb.AppendLine("<!DOCTYPE html>")
        sb.AppendLine("<html><head><meta charset=""utf-8""><title>Relazione</title>")
        sb.AppendLine("<style>")
        sb.AppendLine("table { border-collapse: collapse; margin: 6pt 0; }")
        sb.AppendLine("td { border: 1px solid #808080; padding: 2pt 4pt; }")
        RegolaCss(sb, "p", rel.StileParagrafo, False)
        RegolaCss(sb, "td", rel.StileTabella, False)
        RegolaCss(sb, "img", rel.StileImmagine, True)
        sb.AppendLine("</style></head><body>")
        For Each e As RelElemento In DirectCast(rel, IRelInsElementi).Elementi
            e.ScriviHtml(sb)
        Next
        sb.AppendLine("</body></html>")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Regola CSS di uno stile standard (niente se lo stile non è assegnato). Per le immagini,
    ''' che sono blocchi, l'allineamento si ottiene con i margini.
    ''' </summary>
    Private Sub RegolaCss(ByVal sb As Text.StringBuilder, ByVal selettore As String, ByVal st As RelStileStandard, ByVal blocco As Boolean)
        If st Is Nothing Then Exit Sub
        Dim al As String = AllineamentoCss(st.Allineamento)
        sb.AppendFormat("/* {0} */ {1} {{ font-family: '{2}'; font-size: {3}pt; ", st.Nome, selettore, st.NomeFont, Xml.XmlConvert.ToString(st.AltezzaTesto))
        If blocco Then
            sb.Append("display: block; ")
            sb.Append(If(al = "left", "margin-right: auto; ", If(al = "right", "margin-left: auto; ", "margin-left: auto; margin-right: auto; ")))
        Else
            sb.AppendFormat("text-align: {0}; ", al)
        End If
        sb.AppendLine("}")
    End Sub

    ''' <summary>
    ''' Allineamento orizzontale CSS del punto di ancoraggio: a sinistra, a destra o al centro.
    ''' </summary>
    Private Function AllineamentoCss(ByVal al As G2d.Allineamento) As String
        Select Case al
            Case G2d.Allineamento.SottoSinistra
                Return "left"
            Case G2d.Allineamento.SopraDestra, G2d.Allineamento.SottoDestra
                Return "right"
            Case Else
                Return "center"
        End Select
    End Function

    ''' <summary>
    ''' Testo con i caratteri speciali HTML codificati e gli a capo come &lt;br&gt;.
    ''' </summary>
    Friend Function TestoHtml(ByVal s As String) As String
        If s Is Nothing Then Return String.Empty
        Dim t As String = Net.WebUtility.HtmlEncode(s)
        Return t.Replace(vbCrLf, "<br>").Replace(vbLf, "<br>")
    End Function

    ''' <summary>
    ''' Colore in notazione #RRGGBB.
    ''' </summary>
    Friend Function ColoreHtml(ByVal c As Color) As String
        Return String.Format("#{0:X2}{1:X2}{2:X2}", c.R, c.G, c.B)
    End Function

#End Region

End Module
