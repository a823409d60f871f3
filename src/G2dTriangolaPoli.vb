''' <summary>
''' Classe astratta base per la suddivisione di poligoni semplici o 
''' non semplici in poligoni convessi disgiunti di area non nulla.
''' </summary>
''' <remarks></remarks>
Public MustInherit Class G2dTriangolaPoli

  ''' <summary>
  ''' Classe interna privata di incapsulamento dei dati di un
  ''' sottopoligono della triangolazione progressiva
  ''' </summary>
  ''' <remarks></remarks>
  Private Class SottoPol

    ''' <summary>
    ''' Lista degli indici della collezione dei vertici del sotto poligono
    ''' </summary>
    ''' <remarks></remarks>
    Private m_lv As List(Of Integer)

    ''' <summary>
    ''' Costruttore interno di default
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New()
      m_lv = New List(Of Integer)
    End Sub

    ''' <summary>
    ''' Costruttore interno con capacità iniziale della lista
    ''' </summary>
    ''' <param name="c">
    ''' Capacità della lista
    ''' </param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal c As Integer)
      m_lv = New List(Of Integer)(c)
    End Sub

    ''' <summary>
    ''' Proprietà pubblica numero di vertici del sotto poligono
    ''' </summary>
    ''' <value>
    ''' Numero di vertici
    ''' </value>
    ''' <remarks></remarks>
    Friend ReadOnly Property Numero() As Integer
      Get
        Return m_lv.Count
      End Get
    End Property

    ''' <summary>
    ''' Funzione pubblica di accesso all'indice di un vertice del sotto poligono
    ''' </summary>
    ''' <param name="i">
    ''' Indice del vertice del sotto poligono
    ''' </param>
    ''' <value>
    ''' Indice del vertice della collezione
    ''' </value>
    ''' <remarks></remarks>
    Default Friend Property Indice(ByVal i As Integer) As Integer
      Get
        Return m_lv(i)
      End Get
      Set(ByVal value As Integer)
        m_lv(i) = value
      End Set
    End Property

    ''' <summary>
    ''' Procedura di aggiunta di un indice nella lista
    ''' </summary>
    ''' <param name="i">
    ''' Indice da aggiungere in lista
    ''' </param>
    ''' <remarks></remarks>
    Friend Sub Aggiungi(ByVal i As Integer)
      m_lv.Add(i)
    End Sub

    ''' <summary>
    ''' Procedura di rimozione di un indice dalla lista
    ''' </summary>
    ''' <param name="i">
    ''' Indice da rimuovere dalla lista
    ''' </param>
    ''' <remarks></remarks>
    Friend Sub RimuoviA(ByVal i As Integer)
      m_lv.RemoveAt(i)
    End Sub

    ''' <summary>
    ''' Funzione interna di accesso ad un vertice nella collezione
    ''' attraverso l'indice locale al sotto poligono
    ''' </summary>
    ''' <param name="pol">
    ''' Collezione dei vertici
    ''' </param>
    ''' <param name="i">
    ''' Indice locale del vertice riferito alla collezione del sotto poligono
    ''' </param>
    ''' <returns>
    ''' Vertice del sotto poligono
    ''' </returns>
    ''' <remarks></remarks>
    Friend Function Vertice(ByVal pol As IList(Of G2dPunto), _
                            ByVal i As Integer) As G2dPunto

      ' i is a position in this sub-polygon; m_lv maps it to an index in pol.
      Return pol(m_lv(i))

    End Function

    ''' <summary>
    ''' Funzione di estrazione dei vertici di un triangolo della collezione locale
    ''' </summary>
    ''' <param name="pol">
    ''' Collezione dei vertici del poligono padre
    ''' </param>
    ''' <param name="i">
    ''' Indice del vertice secondario
    ''' </param>
    ''' <param name="iv0">
    ''' Indice del vertice precedente a quello indicato riferito alla collezione
    ''' </param>
    ''' <param name="iv1">
    ''' Indice del vertice in esame riferito alla collezione
    ''' </param>
    ''' <param name="iv2">
    ''' Indice del vertice successivo a quello indicato riferito alla collezione
    ''' </param>
    ''' <remarks></remarks>
    Friend Sub Triangolo(ByVal pol As IList(Of G2dPunto), _
                         ByVal i As Integer, _
                         ByRef iv0 As Integer, _
                         ByRef iv1 As Integer, _
                         ByRef iv2 As Integer)

      ' Positions wrap around. With 5 vertices, i = 0 gives positions 4, 0, 1, and i = 4 gives
      ' 3, 4, 0.
      If i = 0 Then
        iv0 = m_lv(m_lv.Count - 1)
      Else
        iv0 = m_lv(i - 1)
      End If

      iv1 = m_lv(i)

      If i = m_lv.Count - 1 Then
        iv2 = m_lv(0)
      Else
        iv2 = m_lv(i + 1)
      End If

    End Sub

    ''' <summary>
    ''' Funzione di estrazione dell'orientamento dell'i-esimo triangolo della
    ''' collezione locale
    ''' </summary>
    ''' <param name="pol">
    ''' Collezione dei vertici del poligono padre
    ''' </param>
    ''' <param name="i">
    ''' Indice locale del vertice medio
    ''' </param>
    ''' <returns>
    ''' Orientamento del triangolo: 0 se è piatto, +1 se è
    ''' antiorario, -1 se orario
    ''' </returns>
    ''' <remarks></remarks>
    Friend Function OrientamentoTriangolo(ByVal pol As IList(Of G2dPunto), _
                                          ByVal i As Integer) As Integer

      Dim iv0, iv1, iv2 As Integer

      Triangolo(pol, i, iv0, iv1, iv2)

      ' The sign is compared with the polygon's orientation in CercaTriangolo to tell convex
      ' vertices from reflex ones.
      Return G2d.PosizionePuntoRetta(pol(iv0), pol(iv1), pol(iv2))

    End Function

    ''' <summary>
    ''' Funzione interna di verifica dell'esistenza di una
    ''' diagonale interna al sotto poligono
    ''' </summary>
    ''' <param name="pol">
    ''' Collezione dei vertici del poligono padre
    ''' </param>
    ''' <param name="it">
    ''' Indice del triangolo ausiliare di ricerca di una diagonale interna
    ''' </param>
    ''' <returns>
    ''' Valore negativo se non esiste, altrimenti indice della collezione
    ''' dei vertici del poligono padre del punto P cercato
    ''' </returns>
    ''' <remarks></remarks>
    Friend Function VerificaDiagonale(ByVal pol As IList(Of G2dPunto), _
                                      ByVal it As Integer) As Integer

      ' Works on local positions: it and the returned value index m_lv, not pol, since
      ' ProcessaSottoPoligono passes them straight to SottoPoligonoPre/Suc.
      Dim icp, icu As Integer
      Dim i As Integer
      Dim pipr, pisu As Integer
      Dim c1, c2 As G2dPunto

      ' Indici dei vertici del triangolo ausiliare
      icp = IndiceSuccessivo(it)
      ' The auxiliary triangle is icu, it, icp, the ear at it.
      icu = IndicePrecedente(it)

      ' Cerca un punto interno nel senso orario
      pisu = -1
      ' The forward search starts at the vertex after icp. It first tests that vertex for lying
      ' inside the triangle. Otherwise it looks for the first edge crossing the segment icp-icu,
      ' stopping before the edge that ends at icu.
      i = IndiceSuccessivo(icp)
      If G2d.PuntoInTriangolo(Vertice(pol, icp), _
                              Vertice(pol, it), _
                              Vertice(pol, icu), _
                              Vertice(pol, i)) Then
        pisu = i
      Else
        While IndiceSuccessivo(i) <> icu
          If G2d.IntersecaSegmenti(Vertice(pol, icp), _
                                   Vertice(pol, icu), _
                                   Vertice(pol, i), _
                                   Vertice(pol, IndiceSuccessivo(i)), _
                                   c1, c2) <> 0 Then
            pisu = i
            Exit While
          End If
          i = IndiceSuccessivo(i)
        End While
      End If

      ' Se non c'è un punto P su senso orario, non esistono diagonali di interne di qualità
      If pisu = -1 Then
        ' No vertex intrudes, so -1 tells the caller to clip the ear at it.
        Return -1
      End If

      ' Cerca un punto interno nel senso antiorario
      pipr = -1
      ' This mirrors the forward search, starting at the vertex before icu and stopping before
      ' icp.
      i = IndicePrecedente(icu)
      If G2d.PuntoInTriangolo(Vertice(pol, icp), _
                              Vertice(pol, it), _
                              Vertice(pol, icu), _
                              Vertice(pol, i)) Then
        pipr = i
      Else
        While IndicePrecedente(i) <> icp
          If G2d.IntersecaSegmenti(Vertice(pol, icp), _
                                   Vertice(pol, icu), _
                                   Vertice(pol, i), _
                                   Vertice(pol, IndicePrecedente(i)), _
                                   c1, c2) <> 0 Then
            pipr = i
            Exit While
          End If
          i = IndicePrecedente(i)
        End While
      End If

      ' Se non c'è un punto P su senso antiorario, non esistono diagonali interne di qualità
      If pipr = -1 Then
        Return -1
      End If

      'Esiste una diagonale interna, va ricercata con il criterio di Toussaint
      Return PuntoDiagonale(pol, it, pipr, pisu)

    End Function

    ''' <summary>
    ''' Funzione pubblica di restituzione di un sotto poligono da un sottogruppo
    ''' di vertici del poligono principale procedenti nello stesso senso
    ''' </summary>
    ''' <param name="it">
    ''' Indice del vertice iniziale del sottogruppo
    ''' </param>
    ''' <param name="id">
    ''' Indice del vertice finale del sottogruppo
    ''' </param>
    ''' <returns>
    ''' Sottopoligono creato dall'operazione
    ''' </returns>
    ''' <remarks></remarks>
    Friend Function SottoPoligonoSuc(ByVal it As Integer, _
                                     ByVal id As Integer) As SottoPol

      ' Collects from it forward to id, both included.
      Dim spol As New SottoPol()

      While it <> id
        spol.Aggiungi(m_lv(it))
        it = IndiceSuccessivo(it)
      End While
      spol.Aggiungi(m_lv(id))

      Return spol

    End Function

    ''' <summary>
    ''' Funzione pubblica di restituzione di un sotto poligono da un sottogruppo
    ''' di vertici del poligono principale procedenti in senso opposto
    ''' </summary>
    ''' <param name="it">
    ''' Indice del vertice iniziale del sottogruppo
    ''' </param>
    ''' <param name="id">
    ''' Indice del vertice finale del sottogruppo
    ''' </param>
    ''' <returns>
    ''' Sottopoligono creato dall'operazione
    ''' </returns>
    ''' <remarks></remarks>
    Friend Function SottoPoligonoPre(ByVal it As Integer, _
                                     ByVal id As Integer) As SottoPol

      Dim spol As New SottoPol()

      ' This is the complementary chain, from id forward around to it. With 6 vertices, it = 1
      ' and id = 4, Suc gives 1,2,3,4 and Pre gives 4,5,0,1. Both keep it and id, so they share
      ' the diagonal.
      While id <> it
        spol.Aggiungi(m_lv(id))
        id = IndiceSuccessivo(id)
      End While
      spol.Aggiungi(m_lv(it))

      Return spol

    End Function

    ''' <summary>
    ''' Funzione privata di calcolo dell'indice locale predente
    ''' </summary>
    ''' <param name="i">
    ''' Indice locale attuale
    ''' </param>
    ''' <returns>
    ''' Indice locale precedente
    ''' </returns>
    ''' <remarks></remarks>
    Private Function IndicePrecedente(ByVal i As Integer) As Integer

      If i = 0 Then
        Return m_lv.Count - 1
      End If

      Return i - 1

    End Function

    ''' <summary>
    ''' Funzione privata di calcolo dell'indice locale successivo
    ''' </summary>
    ''' <param name="i">
    ''' Indice locale attuale
    ''' </param>
    ''' <returns>
    ''' Indice locale successivo
    ''' </returns>
    ''' <remarks></remarks>
    Private Function IndiceSuccessivo(ByVal i As Integer) As Integer

      If i = m_lv.Count - 1 Then
        Return 0
      End If

      Return i + 1

    End Function

    ''' <summary>
    ''' Funzione interna di calcolo del miglior punto P di inserimento 
    ''' della diagonale interna orientata lungo PT
    ''' </summary>
    ''' <param name="pol">
    ''' Collezione dei vertici del poligono padre
    ''' </param>
    ''' <param name="it">
    ''' Indice del vertice T del triangolo ausiliare
    ''' </param>
    ''' <param name="pipr">
    ''' Indice del primo punto P da considerare del triangolo ausiliare, trovato con 
    ''' percorso antiorario
    ''' </param>
    ''' <param name="pisu">
    ''' Indice del primo punto P da considerare del triangolo ausiliare, trovato con 
    ''' percorso orario
    ''' </param>
    ''' <returns>
    ''' Indice del miglior punto P della coppia PT
    ''' </returns>
    ''' <remarks></remarks>
    Private Function PuntoDiagonale(ByVal pol As IList(Of G2dPunto), _
                                    ByVal it As Integer, _
                                    ByVal pipr As Integer, _
                                    ByVal pisu As Integer) As Integer

      Dim icu, icp As Integer ' Vertici utili
      Dim i As Integer ' Indice iterante
      Dim ions As Integer ' Indice della coppia
      Dim dis, v As Double

      ' Identificazione dei vertici normali utili
      icp = IndiceSuccessivo(it)
      icu = IndicePrecedente(it)

      ' Ricerca del punto P migliore
      ions = -1
      dis = Double.PositiveInfinity
      ' Scans from pisu forward up to pipr, both included.
      i = pisu
      While i <> IndiceSuccessivo(pipr)

        ' Il punto i-esimo è interno ai tre lati U,C,P
        If G2d.PuntoInTriangolo(Vertice(pol, icp), _
                                Vertice(pol, it), _
                                Vertice(pol, icu), _
                                Vertice(pol, i)) Then

          v = G2d.DistanzaPuntoSegmento2(Vertice(pol, i), _
                                         Vertice(pol, icp), _
                                         Vertice(pol, icu))

          ' The first candidate found inside the triangle is always taken; after that, the one
          ' with the largest DistanzaPuntoSegmento2 from icp-icu. If none lies inside, -1 comes
          ' back and the ear at it is clipped.
          If ions = -1 OrElse v > dis Then
            dis = v
            ions = i
          End If

        End If

        ' Passaggio al punto successivo
        i = IndiceSuccessivo(i)

      End While

      Return ions

    End Function

  End Class

#Region "Protocollo classe virtuale G2dTriangolaPoli"

  ''' <summary>
  ''' Funzione di avvio della suddivisione del poligono
  ''' </summary>
  ''' <param name="pol">
  ''' Lista di vertici di un poligono da archiviare
  ''' </param>
  ''' <param name="n">
  ''' Numero dei vertici da considerare
  ''' </param>
  ''' <remarks></remarks>
  Protected MustOverride Sub TriangolazioneAvviata(ByVal pol As IList(Of G2dPunto), _
                                                   ByVal n As Integer)

  ''' <summary>
  ''' Funzione di archiviazione del triangolo ottenuto
  ''' </summary>
  ''' <param name="pol">
  ''' Lista di vertici da considerare come origine dell'i-esimo triangolo
  ''' della triangolazione
  ''' </param>
  ''' <param name="i0">
  ''' Indice del primo vertice del triangolo
  ''' </param>
  ''' <param name="i1">
  ''' Indice del secondo vertice del triangolo
  ''' </param>
  ''' <param name="i2">
  ''' Indice del terzo vertice del triangolo
  ''' </param>
  ''' <remarks></remarks>
  Protected MustOverride Sub TrovatoTriangolo(ByVal pol As IList(Of G2dPunto), _
                                              ByVal i0 As Integer, _
                                              ByVal i1 As Integer, _
                                              ByVal i2 As Integer)

  ''' <summary>
  ''' Funzione di chiusura delle operazioni di triangolazione
  ''' </summary>
  ''' <remarks></remarks>
  Protected MustOverride Sub TriangolazioneConclusa()

#End Region

  ''' <summary>
  ''' Funzione pubblica di calcolo della suddivisione del poligono fornito
  ''' </summary>
  ''' <param name="pol">
  ''' Poligono da triangolarizzare
  ''' </param>
  ''' <remarks></remarks>
  Public Sub Suddividi(ByVal pol As G2dPoligono)

    Dim v() As G2dPunto
    Dim i As Integer

    ' An empty polygon gives a zero-length array, which the n < 3 branch handles.
    ReDim v(pol.NumVertici - 1)
    For i = 0 To pol.NumVertici - 1
      v(i) = pol.Vertice(i)
    Next i

    Suddividi(v, v.Length)

  End Sub

  ''' <summary>
  ''' Funzione privata di suddivisione del poligono di cui sappiamo che i vertici
  ''' sono già stati resi unici nella collezione e che i vertici sono tutti distinti
  ''' </summary>
  ''' <param name="pol">
  ''' Collezione utilizzabile dei vertici del poligono
  ''' </param>
  ''' <param name="n">
  ''' Numero di vertici da considerare
  ''' </param>
  ''' <remarks></remarks>
  Private Sub Suddividi(ByVal pol As IList(Of G2dPunto), _
                        ByVal n As Integer)

    ' TriangolazioneAvviata is always called first, and TriangolazioneConclusa exactly once on
    ' every exit path.
    TriangolazioneAvviata(pol, n)

    If n < 3 Then
      TriangolazioneConclusa()
      Exit Sub
    End If

    ' Three vertices are emitted as they are, without an orientation check.
    If n = 3 Then
      TrovatoTriangolo(pol, 0, 1, 2)
      TriangolazioneConclusa()
      Exit Sub
    End If


    If n = 4 Then
      ' Controllo preliminare per rendere migliore la suddivisione del
      ' quadrilatero convesso
      Dim o1, o2, o3, o4 As Integer

      o1 = G2d.PosizionePuntoRetta(pol(0), pol(1), pol(2))
      o2 = G2d.PosizionePuntoRetta(pol(1), pol(2), pol(3))
      o3 = G2d.PosizionePuntoRetta(pol(2), pol(3), pol(0))
      o4 = G2d.PosizionePuntoRetta(pol(3), pol(0), pol(1))
      ' Equal turns at all four corners mean a convex quadrilateral. It is split along the
      ' shorter diagonal. For example, with 0-2 giving 8 and 1-3 giving 5, the triangles are
      ' 0,1,3 and 1,2,3.
      If o1 = o2 AndAlso o1 = o3 AndAlso o1 = o4 Then
        Dim d02, d13 As Double
        d02 = G2d.DistanzaPuntoPunto2(pol(0), pol(2))
        d13 = G2d.DistanzaPuntoPunto2(pol(1), pol(3))
        If d02 > d13 Then
          TrovatoTriangolo(pol, 0, 1, 3)
          TrovatoTriangolo(pol, 1, 2, 3)
        Else
          TrovatoTriangolo(pol, 0, 1, 2)
          TrovatoTriangolo(pol, 0, 2, 3)
        End If
        TriangolazioneConclusa()
        Exit Sub
      End If
    End If

    'Determinazione dell'orientamento del poligono
    Dim op As Integer
    op = G2d.OrientamentoPoli(pol, n)
    ' With no orientation no triangles are emitted; only the end callback runs.
    If op = 0 Then
      'Poligono senza area, evitare la triangolazione
      TriangolazioneConclusa()
      Exit Sub
    End If

    ' Lista dei sotto poligoni da considerare
    Dim lpol As New List(Of SottoPol)()
    Dim spol As New SottoPol(pol.Count)

    ' Inserimento di tutti i vertici originali
    For i As Integer = 0 To n - 1
      spol.Aggiungi(i)
    Next i
    lpol.Add(spol)

    'Processa i sotto poligoni finchè non terminano
    While lpol.Count > 0
      ' Each call either drops lv(0), removes one vertex from it, or replaces it with two
      ' smaller pieces, so the list empties.
      ProcessaSottoPoligono(pol, lpol, op)
    End While

    'Chiusura della triangolazione
    TriangolazioneConclusa()

  End Sub

  ''' <summary>
  ''' Funzione privata di processazione di un sotto poligono
  ''' </summary>
  ''' <param name="pol">
  ''' Coordinate originali del poligono
  ''' </param>
  ''' <param name="lv">
  ''' Lista dei sotto poligoni da contemplare con chiave nella
  ''' collezione delle coordinate originali del poligono
  ''' </param>
  ''' <param name="op">
  ''' Orientamento globale del poligono da triangolare
  ''' </param>
  ''' <remarks></remarks>
  Private Sub ProcessaSottoPoligono(ByVal pol As IList(Of G2dPunto), _
                                    ByVal lv As List(Of SottoPol), _
                                    ByVal op As Integer)

    Dim spol As SottoPol
    Dim it As Integer
    Dim id As Integer

    'Lettura del sotto poligono primario
    spol = lv(0)
    ' Pieces under 3 vertices yield no triangle and are dropped.
    If spol.Numero < 3 Then
      lv.RemoveAt(0)
      Exit Sub
    End If

    'Triangolazione diretta per poligoni di tre soli lati
    If spol.Numero = 3 Then
      Dim iv0, iv1, iv2 As Integer

      spol.Triangolo(pol, 0, iv0, iv1, iv2)
      TrovatoTriangolo(pol, iv0, iv1, iv2)
      lv.RemoveAt(0)

      Exit Sub
    End If

    'Ricerca del triangolo utile interno al poligono senza
    'che esso intersechi l'esterno del poligono stesso
    it = CercaTriangolo(pol, spol, op, False)
    ' With no vertex turning like the polygon, the piece is dropped without triangles.
    If it = -1 Then
      lv.RemoveAt(0)
      Exit Sub
    End If

    ' Ricerca di una diagonale
    id = spol.VerificaDiagonale(pol, it)
    If id = -1 Then

      Dim iv0 As Integer, iv1 As Integer, iv2 As Integer

      ' Non esiste una diagonale aggiuntiva, suddivisa al triangolo
      spol.Triangolo(pol, it, iv0, iv1, iv2)
      TrovatoTriangolo(pol, iv0, iv1, iv2)
      ' spol stays at lv(0) with one vertex fewer and is processed again on the next call.
      spol.RimuoviA(it)

    Else
      'Suddivisione del poligono secondo la diagonale trovata
      lv.Add(spol.SottoPoligonoPre(it, id))
      lv.Add(spol.SottoPoligonoSuc(it, id))
      ' The original piece is removed only after both halves are queued at the end of the list.
      lv.RemoveAt(0)
    End If

  End Sub

  ''' <summary>
  ''' Funzione privata di cerca in un sotto poligono di triangoli validi
  ''' </summary>
  ''' <param name="pol">
  ''' Collezione delle coordinate originali del poligono
  ''' </param>
  ''' <param name="sp">
  ''' Sottopoligono delle coordinate da considerare
  ''' </param>
  ''' <param name="op">
  ''' Orientamento globale che deve assumere il triangolo buono
  ''' </param>
  ''' <param name="vel">
  ''' Indica se rispondere alla prima richiesta, oppure guardare ad
  ''' un approccio migliore
  ''' </param>
  ''' <returns>
  ''' Indice locale del migliore punto secondario del triangolo
  ''' da triangolare
  ''' </returns>
  ''' <remarks></remarks>
  Private Function CercaTriangolo(ByVal pol As IList(Of G2dPunto), _
                                  ByVal sp As SottoPol, _
                                  ByVal op As Integer, _
                                  ByVal vel As Boolean) As Integer

    ' Sarà 0 se il triangolo è degenere, +1 se sarà antiorario, -1 se orario
    Dim ii, oi As Integer
    ' Parte ottimizzando anche la triangolazione
    Dim it As Integer = -1, ot0, ot1, ot2 As Integer
    Dim vt As Double = 0
    Dim d01, d12, d20, dmx, vc As Double

    ' With vel set, the first convex vertex is returned. The shown caller passes False.
    If vel Then

      For ii = 0 To sp.Numero - 1
        oi = sp.OrientamentoTriangolo(pol, ii)
        If oi = op Then
          Return ii
        End If
      Next ii

      Return -1

    End If

    ' In ordine
    For ii = 0 To sp.Numero - 1
      oi = sp.OrientamentoTriangolo(pol, ii)
      ' oi = op means the turn at ii follows the polygon. Since op is never 0 here, flat
      ' triangles are excluded and dmx is never 0.
      If oi = op Then

        ' Estrae il triangolo
        sp.Triangolo(pol, ii, ot0, ot1, ot2)

        ' Calcola le distanze
        d01 = G2d.DistanzaPuntoPunto2(pol(ot0), pol(ot1))
        d12 = G2d.DistanzaPuntoPunto2(pol(ot1), pol(ot2))
        d20 = G2d.DistanzaPuntoPunto2(pol(ot2), pol(ot0))
        dmx = Math.Max(Math.Max(d01, d12), d20)
        ' The quality is the product of each side value over the largest. Equal values give 1,
        ' while values 1, 1 and 2 give 0.5 * 0.5 * 1 = 0.25, and slivers approach 0.
        vc = (d01 / dmx) * (d12 / dmx) * (d20 / dmx)
        If it = -1 OrElse vt < vc Then
          it = ii
          vt = vc
        End If

      End If
    Next ii

    ' Returns -1 when no vertex qualifies.
    Return it

  End Function

End Class
