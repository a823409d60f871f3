''' <summary>
''' Un disegno piano: livelli, entita' e tabella degli stili. Le dimensioni delle entita' sono in
''' unita' del modello. L'argomento s indica il livello (vuoto = livello attivo), c il colore
''' dell'entita', usato dove lo stile non ha una tinta propria.
''' </summary>
Public Interface ICadDisegno

    ''' <summary>
    ''' Tabella degli stili
    ''' </summary>
    ReadOnly Property Stili As CadStili
    ''' <summary>
    ''' Elimina le entita' del livello attivo
    ''' </summary>
    Sub SvuotaLivelloAttivo()
    ''' <summary>
    ''' Segmento da p0 a p1 con il tratto attivo
    ''' </summary>
    Sub AggiungiSegmento(ByVal p0 As G2dPunto, ByVal p1 As G2dPunto, ByVal s As String, ByVal c As Color)
    ''' <summary>
    ''' Cerchio di centro e diametro d dati, con il tratto e il retino attivi
    ''' </summary>
    Sub AggiungiCerchio(ByVal centro As G2dPunto, ByVal d As Double, ByVal s As String, ByVal c As Color)
    ''' <summary>
    ''' Polilinea aperta con il tratto attivo
    ''' </summary>
    Sub AggiungiPolilinea(ByVal pl As G2dPolilinea, ByVal s As String, ByVal c As Color)
    ''' <summary>
    ''' Poligono chiuso con il tratto e il retino attivi
    ''' </summary>
    Sub AggiungiPoligono(ByVal pg As G2dPoligono, ByVal s As String, ByVal c As Color)
    ''' <summary>
    ''' Poligono chiuso con gli stili di tratto isttr e di retino istre
    ''' </summary>
    Sub AggiungiPoligono(ByVal pg As G2dPoligono, ByVal s As String, ByVal c As Color, ByVal isttr As Integer, ByVal istre As Integer)
    ''' <summary>
    ''' Testo (anche su piu' righe) nel punto p, ruotato di angolo (radianti), posto rispetto a p
    ''' secondo al, con lo stile di testo attivo
    ''' </summary>
    Sub AggiungiTesto(ByVal p As G2dPunto, ByVal testo As String, ByVal angolo As Double, ByVal al As G2d.Allineamento, ByVal s As String, ByVal c As Color)
    ''' <summary>
    ''' Testo con lo stile di testo istte
    ''' </summary>
    Sub AggiungiTesto(ByVal p As G2dPunto, ByVal testo As String, ByVal angolo As Double, ByVal al As G2d.Allineamento, ByVal s As String, ByVal c As Color, ByVal istte As Integer)
    ''' <summary>
    ''' Freccia del vettore v con la punta in p e il modulo scritto, con lo stile di vettore attivo
    ''' </summary>
    Sub AggiungiVettore(ByVal p As G2dPunto, ByVal v As G2dVettore, ByVal b As Boolean, ByVal al As G2d.Allineamento, ByVal s As String, ByVal c As Color)
    ''' <summary>
    ''' Testo in un rettangolo con un vertice in p, di larghezza e altezza date, ruotato di angolo;
    ''' al posiziona il testo nel rettangolo, mr ne riduce i bordi
    ''' </summary>
    Sub AggiungiCasellaTesto(ByVal p As G2dPunto, ByVal larghezza As Double, ByVal altezza As Double, ByVal testo As String, ByVal angolo As Double, ByVal al As G2d.Allineamento, ByVal ad As Cad.MCAdattamento, ByVal mr As G2d.MarginiRett, ByVal s As String, ByVal c As Color, ByVal istte As Integer)
    ''' <summary>
    ''' Lunghezza nel disegno di una dimensione l di uno stile
    ''' </summary>
    Function LunghezzaRealeDaStile(ByVal l As Double, ByVal d As Cad.DimensioniStile) As Double

End Interface
