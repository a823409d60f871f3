Imports System.Runtime.Serialization
Imports System.Xml

''' <summary>
''' Collezione di punte triangolari per pali metallici.
''' </summary>
''' <remarks>
''' "Tr" = "TriangularSharp". Torna così, visto che sono praticamente la stessa cosa...
''' </remarks>
<Serializable()> _
Public NotInheritable Class CtlPuntazzePali
  Inherits CtlCatalogo
  Implements IEnumerable(Of CtlPuntaTriangolarePalo)
  Implements ICollection(Of CtlPuntaTriangolarePalo)
  Implements IList(Of CtlPuntaTriangolarePalo)
  Implements ISerializable

#Region " Metodi statici "

  ''' <summary>
  ''' Crea una collezione di punte triangolari predefinita.
  ''' </summary>
  Public Shared Function CreaPredefinito() As CtlPuntazzePali
    ' Each name is la, al and sp multiplied by ten: "104×200×15" has la 10.4, al 20 and sp 1.5.
    ' No default is set, so TriPredefinito stays -1.
    Dim tr As New CtlPuntazzePali
    '
    tr.TriAggiungi("60×100×6", String.Empty, 10, 6, 0.6, Drawing.Color.Blue)
    tr.TriAggiungi("80×120×10", String.Empty, 12, 8, 1, Drawing.Color.Blue)
    tr.TriAggiungi("100×150×10", String.Empty, 15, 10, 1, Drawing.Color.Blue)
    tr.TriAggiungi("120×170×10", String.Empty, 17, 12, 1, Drawing.Color.Blue)
    '
    tr.TriAggiungi("104×200×15", String.Empty, 20, 10.4, 1.5, Drawing.Color.Blue)
    tr.TriAggiungi("132×240×20", String.Empty, 24, 13.2, 2.0, Drawing.Color.Blue)
    tr.TriAggiungi("164×270×25", String.Empty, 27, 16.4, 2.5, Drawing.Color.Blue)
    tr.TriAggiungi("200×310×25", String.Empty, 31, 20.0, 2.5, Drawing.Color.Blue)
    tr.TriAggiungi("250×360×25", String.Empty, 36, 25.0, 2.5, Drawing.Color.Blue)
    tr.TriAggiungi("320×400×30", String.Empty, 40, 32.0, 3.0, Drawing.Color.Blue)
    '
    Return tr
  End Function

#End Region

#Region " Costruttori "

  ''' <summary>
  ''' Inizializza.
  ''' </summary>
  Public Sub New()
    m_puntri = New List(Of CtlPuntaTriangolarePalo)
    m_puntri_pred = -1
  End Sub

  Public Sub New(ByVal o As CtlPuntazzePali)
    MyBase.New(o)
    ' The list is new, and each entry is a new CtlPuntaTriangolarePalo built from the source
    ' one. The copy therefore holds none of the source's instances, and editing one catalogue
    ' leaves the other as it was.
    m_puntri = New List(Of CtlPuntaTriangolarePalo)(o.m_puntri.Count)
    For Each tr As CtlPuntaTriangolarePalo In o.m_puntri
      m_puntri.Add(New CtlPuntaTriangolarePalo(tr))
    Next
    m_puntri_pred = o.m_puntri_pred
  End Sub

  ''' <summary>
  ''' Serializza.
  ''' </summary>
  Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    '
    Dim p As Int32 = info.GetInt32("NumPuntri")
    ' Tips are read from keys "PuntaTri0" to "PuntaTri" & (NumPuntri - 1). These keys must stay
    ' in step with GetObjectData.
    m_puntri = New List(Of CtlPuntaTriangolarePalo)(p)
    For i As Int32 = 0 To p - 1
      m_puntri.Add(CType(info.GetValue("PuntaTri" & i.ToString, GetType(CtlPuntaTriangolarePalo)), CtlPuntaTriangolarePalo))
    Next
    '
    m_puntri_pred = info.GetInt32("PuntaTriPred")
    '
  End Sub

  ''' <summary>
  ''' Serializzazione dati.
  ''' </summary>
  Private Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
    '
    info.AddValue("NumPuntri", m_puntri.Count)
    ' Each tip gets its own numbered key, because SerializationInfo takes each name only once.
    For i As Int32 = 0 To m_puntri.Count - 1
      info.AddValue("PuntaTri" & i.ToString, m_puntri.Item(i), GetType(CtlPuntaTriangolarePalo))
    Next
    '
    info.AddValue("PuntaTriPred", m_puntri_pred)
    '
  End Sub

#End Region

#Region " Proprietà "

  ''' <summary>
  ''' Ritorna la scelta i-esima.
  ''' </summary>
  <System.Runtime.CompilerServices.IndexerName("PuntaTri")> _
  Default Public ReadOnly Property Item(ByVal i As Int32) As CtlPuntaTriangolarePalo
    Get
      ' List indexing raises ArgumentOutOfRangeException for i outside 0 to Count - 1.
      Return m_puntri.Item(i)
    End Get
  End Property

  ''' <summary>
  ''' Ritorna il numero di scelte.
  ''' </summary>
  Public ReadOnly Property TriNumero() As Int32
    Get
      Return m_puntri.Count
    End Get
  End Property

  ''' <summary>
  ''' Legge o imposta l'indice della scelta predefinita.
  ''' </summary>
  ''' <remarks>
  ''' Assegnando un valore fuori range vale <c>-1</c>, ovvero
  ''' nessuna scelta predefinita.
  ''' </remarks>
  Public Property TriPredefinito() As Int32
    Get
      Return m_puntri_pred
    End Get
    Set(ByVal value As Int32)
      ' Any index outside 0 to Count - 1 stores -1. On an empty list every value gives -1.
      If value < 0 OrElse value > m_puntri.Count - 1 Then
        m_puntri_pred = -1
      Else
        m_puntri_pred = value
      End If
    End Set
  End Property

#End Region

#Region " Gestione scelte "

  ''' <summary>
  ''' Aggiunge una nuova scelta vuota in fondo alla collezione.
  ''' </summary>
  Public Overloads Sub TriAggiungi()
    TriAggiungi(New CtlPuntaTriangolarePalo)
  End Sub

  ''' <summary>
  ''' Aggiunge una nuova scelta in fondo alla collezione.
  ''' </summary>
  ''' <param name="tr">Nuova scelta da aggiungere.</param>
  Public Overloads Sub TriAggiungi(ByVal tr As CtlPuntaTriangolarePalo)
    m_puntri.Add(tr)
  End Sub

  ''' <summary>
  ''' Aggiunge una nuova scelta in fondo alla collezione.
  ''' </summary>
  ''' <inheritdocs cref="CtlPuntaTriangolarePalo.New"></inheritdocs>
  Public Overloads Sub TriAggiungi(ByVal nome As String, ByVal note As String, _
                                   ByVal al As Double, ByVal la As Double, _
                                   ByVal sp As Double, ByVal cl As Drawing.Color)
    m_puntri.Add(New CtlPuntaTriangolarePalo(nome, note, al, la, sp, cl))
  End Sub

  ''' <summary>
  ''' Inserisce una nuova scelta nella posizione specificata, 
  ''' spostando quelle a destra di un elemento.
  ''' </summary>
  ''' <param name="ind">Posizione alla quale la scelta va inserita.</param>
  ''' <param name="tr">Nuova scelta da inserire.</param>
  Public Overloads Sub TriInserisci(ByVal ind As Int32, ByVal tr As CtlPuntaTriangolarePalo)
    m_puntri.Insert(ind, tr)
    ' Inserting at or before the default pushes it one place right so it keeps pointing at the
    ' same tip. With the default at 2, inserting at 2 moves it to 3. When there is no default
    ' (-1), the test is false for any valid index.
    If ind <= m_puntri_pred Then m_puntri_pred += 1
  End Sub

  ''' <summary>
  ''' Inserisce una nuova scelta nella posizione specificata, 
  ''' spostando quelle a destra di un elemento.
  ''' </summary>
  ''' <param name="ind">Posizione alla quale la scelta va inserita.</param>
  ''' <inheritdocs cref="CtlPuntaTriangolarePalo.New"></inheritdocs>
  Public Overloads Sub TriInserisci(ByVal ind As Int32, ByVal nome As String, ByVal note As String, _
                                    ByVal al As Double, ByVal la As Double, _
                                    ByVal sp As Double, ByVal cl As Drawing.Color)
    m_puntri.Insert(ind, New CtlPuntaTriangolarePalo(nome, note, al, la, sp, cl))
    ' Keeps the default on the same tip, with the same rule as the other overload.
    If ind <= m_puntri_pred Then m_puntri_pred += 1
  End Sub

  ''' <summary>
  ''' Rimuove la scelta nella posizione specificata.
  ''' </summary>
  ''' <param name="ind">Indice della scelta da rimuovere.</param>
  Public Sub TriElimina(ByVal ind As Int32)
    m_puntri.RemoveAt(ind)
    ' If the removed tip was the default, there is no default any more. If the removed tip was
    ' before it, the default index drops by one (default 4, remove 1 → 3).
    If ind = m_puntri_pred Then
      m_puntri_pred = -1
    ElseIf ind < m_puntri_pred Then
      m_puntri_pred -= 1
    End If
  End Sub

  ''' <summary>
  ''' Rimuove l'ultima scelta dell'elenco.
  ''' </summary>
  Public Sub TriRimuovi()
    ' This check must come before RemoveAt, because Count shrinks afterwards. On an empty list
    ' Count - 1 is -1, so RemoveAt(-1) raises ArgumentOutOfRangeException.
    If m_puntri_pred = m_puntri.Count - 1 Then m_puntri_pred = -1
    m_puntri.RemoveAt(m_puntri.Count - 1)
  End Sub

  ''' <summary>
  ''' Sposta verso l'inizio la scelta di un posto, scambiandola con quella 
  ''' precedentemente in quella posizione.
  ''' </summary>
  ''' <param name="ind">Indice della scelta da spostare.</param>
  ''' <returns>False se lo spostamento non può essere eseguito, ad esempio
  ''' perchè l'indice è già all'inizio dell'elenco.</returns>
  Public Function TriSpostaVersoInizio(ByVal ind As Int32) As Boolean
    ' Valid only for ind from 1 to Count - 1, since index 0 has nothing before it.
    If m_puntri.Count < 2 OrElse ind < 1 OrElse ind >= m_puntri.Count Then Return False
    '
    If m_puntri_pred = ind Then
      m_puntri_pred -= 1
    ElseIf m_puntri_pred = ind - 1 Then
      m_puntri_pred += 1
    End If
    '
    Dim a As CtlPuntaTriangolarePalo = m_puntri(ind)
    m_puntri(ind) = m_puntri(ind - 1)
    m_puntri(ind - 1) = a
    '
    Return True
    '
  End Function

  ''' <summary>
  ''' Sposta verso la fine la scelta di un posto, scambiandola con quella 
  ''' precedentemente in quella posizione.
  ''' </summary>
  ''' <param name="ind">Indice della scelta da spostare.</param>
  ''' <returns>False se lo spostamento non può essere eseguito, ad esempio
  ''' perchè l'indice è già alla fine dell'elenco.</returns>
  Public Function TriSpostaVersoFine(ByVal ind As Int32) As Boolean
    ' Valid only for ind from 0 to Count - 2, since the last tip has nothing after it.
    If m_puntri.Count < 2 OrElse ind < 0 OrElse ind >= m_puntri.Count - 1 Then Return False
    '
    If m_puntri_pred = ind Then
      m_puntri_pred += 1
    ElseIf m_puntri_pred = ind + 1 Then
      m_puntri_pred -= 1
    End If
    '
    Dim a As CtlPuntaTriangolarePalo = m_puntri(ind)
    m_puntri(ind) = m_puntri(ind + 1)
    m_puntri(ind + 1) = a
    '
    Return True
    '
  End Function

  ''' <summary>
  ''' Svuota la collezione.
  ''' </summary>
  Public Sub TriSvuota()
    m_puntri.Clear()
    m_puntri_pred = -1
  End Sub

  ''' <summary>
  ''' Ordina l'elenco per nome CRESCENTE.
  ''' </summary>
  Public Sub CtlOrdinaPerNomeCres()
    Ordina(New CtlPuntaTriangolarePalo.ConfrontaPerNomeCres)
  End Sub

  ''' <summary>
  ''' Ordina l'elenco per nome DEcrescente.
  ''' </summary>
  Public Sub CtlOrdinaPerNomeDecr()
    Ordina(New CtlPuntaTriangolarePalo.ConfrontaPerNomeDecr)
  End Sub

  ''' <summary>
  ''' Ordina l'elenco per altezza CRESCENTE.
  ''' </summary>
  Public Sub CtlOrdinaPerAltezzaCres()
    Ordina(New CtlPuntaTriangolarePalo.ConfrontaPerAltezzaCres)
  End Sub

  ''' <summary>
  ''' Ordina l'elenco per altezza DEcrescente.
  ''' </summary>
  Public Sub CtlOrdinaPerAltezzaDecr()
    Ordina(New CtlPuntaTriangolarePalo.ConfrontaPerAltezzaDecr)
  End Sub

  ''' <summary>
  ''' Ordina l'elenco per larghezza CRESCENTE.
  ''' </summary>
  Public Sub CtlOrdinaPerLarghezzaCres()
    Ordina(New CtlPuntaTriangolarePalo.ConfrontaPerLarghezzaCres)
  End Sub

  ''' <summary>
  ''' Ordina l'elenco per larghezza DEcrescente.
  ''' </summary>
  Public Sub CtlOrdinaPerLarghezzaDecr()
    Ordina(New CtlPuntaTriangolarePalo.ConfrontaPerLarghezzaDecr)
  End Sub

  Private Sub Ordina(ByVal or_tri As IComparer(Of CtlPuntaTriangolarePalo))
    '
    Dim pred As CtlPuntaTriangolarePalo = Nothing
    ' The default tip object is taken before sorting, because Sort reorders the list and the old
    ' index would then point elsewhere. IndexOf afterwards finds its new position.
    If m_puntri_pred >= 0 Then pred = m_puntri.Item(m_puntri_pred)
    m_puntri.Sort(or_tri)
    If pred IsNot Nothing Then
      m_puntri_pred = m_puntri.IndexOf(pred)
    End If
    '
  End Sub
  Private Sub Ordina(ByVal or_tri As Comparison(Of CtlPuntaTriangolarePalo))
    '
    Dim pred As CtlPuntaTriangolarePalo = Nothing
    ' Same default-preserving steps as the IComparer overload, for sorts given as a Comparison
    ' delegate.
    If m_puntri_pred >= 0 Then pred = m_puntri.Item(m_puntri_pred)
    m_puntri.Sort(or_tri)
    If pred IsNot Nothing Then
      m_puntri_pred = m_puntri.IndexOf(pred)
    End If
    '
  End Sub

#End Region

#Region " CtlCatalogo "

  ''' <inheritdoc />
  Public Overrides ReadOnly Property CtlNomeEleXML() As String
    Get
      ' With no prefix, NomeElementoXml gives the plain "CtlPuntazzePali".
      Return NomeElementoXml(Nothing)
    End Get
  End Property

  ''' <inheritdoc />
  Public Overrides ReadOnly Property CtlCatNumero() As Int32
    Get
      ' This catalogue has a single category, index 0, the triangular tips.
      Return 1
    End Get
  End Property
  ''' <inheritdoc />
  Public Overrides ReadOnly Property CtlCatNome(ByVal i As Int32) As String
    Get
      Select Case i
        Case 0 : Return "Punte Triangolari"
      End Select
      ' For any index other than 0 the name is Nothing.
      Return Nothing
    End Get
  End Property
  ''' <inheritdoc />
  Public Overrides Property CtlCatPredefinito(ByVal i As Int32) As Int32
    Get
      Select Case i
        Case 0 : Return TriPredefinito
      End Select
      ' For any index other than 0 the default reads as -1. The setter ignores those indices.
      Return -1
    End Get
    Set(ByVal value As Int32)
      Select Case i
        ' This goes through TriPredefinito, so out-of-range values become -1.
        Case 0 : TriPredefinito = value
      End Select
    End Set
  End Property
  ''' <inheritdoc />
  Public Overrides Sub CtlOrdinaPerNumeroScelteCres()
    Ordina(AddressOf CtlPuntaTriangolarePalo.ConfrontaPerNumeroScelteCres)
  End Sub
  ''' <inheritdoc />
  Public Overrides Sub CtlOrdinaPerNumeroScelteDecr()
    Ordina(AddressOf CtlPuntaTriangolarePalo.ConfrontaPerNumeroScelteDecr)
  End Sub
  ''' <inheritdoc />
  Public Overrides Sub CtlOrdinaPerDataUltimaSceltaCres()
    Ordina(AddressOf CtlPuntaTriangolarePalo.ConfrontaPerDataUltimaSceltaCres)
  End Sub
  ''' <inheritdoc />
  Public Overrides Sub CtlOrdinaPerDataUltimaSceltaDecr()
    Ordina(AddressOf CtlPuntaTriangolarePalo.ConfrontaPerDataUltimaSceltaDecr)
  End Sub

#End Region

#Region " Conversione da/per XML "

  ''' <inheritdoc />
  Public Overrides Function Clone() As CtlCatalogo
    Return New CtlPuntazzePali(Me)
  End Function

  Public Overrides Function Equals(ByVal obj As Object) As Boolean
    '
    If Not MyBase.Equals(obj) Then Return False
    '
    If obj Is Nothing Then Return False
    If Not TypeOf (obj) Is CtlPuntazzePali Then Return False
    Dim o As CtlPuntazzePali = DirectCast(obj, CtlPuntazzePali)
    ' Equality needs the same count and equal tips in the same order. The same tips sorted
    ' differently compare unequal.
    If Me.m_puntri.Count <> o.m_puntri.Count Then Return False
    For i As Int32 = 0 To m_puntri.Count - 1
      If Me.m_puntri(i).Equals(o.m_puntri(i)) = False Then Return False
    Next
    ' Two catalogues with identical tips but different defaults are unequal.
    If Me.m_puntri_pred <> o.m_puntri_pred Then Return False
    '
    Return True
    '
  End Function

  Public Overloads Shared Operator =(ByVal a As CtlPuntazzePali, ByVal b As CtlPuntazzePali) As Boolean
    If a Is Nothing Then Return b Is Nothing
    Return a.Equals(b)
  End Operator

  Public Overloads Shared Operator <>(ByVal a As CtlPuntazzePali, ByVal b As CtlPuntazzePali) As Boolean
    Return Not (a = b)
  End Operator

  ''' <inheritdoc />
  Public Overrides Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String)
    '
    wrt.WriteStartElement("CtlPuntazzePali", ns_uri)
    ' The reader requires "versione" as the first attribute and "ntf" as the second. "trip" may
    ' follow in any later position.
    wrt.WriteAttributeString("versione", ns_uri, "1.0")
    wrt.WriteAttributeString("ntf", ns_uri, XmlConvert.ToString(m_puntri.Count))
    wrt.WriteAttributeString("trip", ns_uri, XmlConvert.ToString(m_puntri_pred))
    ' Base-class content goes before the tips. ConvertiDaXml calls MyBase at the first child
    ' element and only then reads ntf tips.
    MyBase.ConvertiInXml(wrt, ns_uri)
    For i As Int32 = 0 To m_puntri.Count - 1
      m_puntri(i).ConvertiInXml(wrt, ns_uri)
    Next
    wrt.WriteEndElement()
    '
  End Sub

  ''' <inheritdoc />
  Public Overrides Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String)
    '
    If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "CtlPuntazzePali" Then Throw New ErrXmlConvNomeElementoException("CtlPuntazzePali", rdr.LocalName)
    '
    Dim nomeEle As String = rdr.LocalName
    ' Only version "1.0" is accepted. Any other value raises ErrXmlConvVersioneException.
    If rdr.MoveToFirstAttribute() = False OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("CtlPuntazzePali", "versione")
    If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("CtlPuntazzePali", rdr.Value)
    Dim versione As String = rdr.Value
    If rdr.MoveToNextAttribute = False OrElse rdr.LocalName <> "ntf" Then Throw New ErrXmlConvAttributoMancanteException("CtlPuntazzePali", "ntf")
    ' ntf is the number of tip elements the reader will try to read.
    Dim ntf As Int32 = XmlConvert.ToInt32(rdr.Value)
    ' "trip" is optional. If it is absent, the catalogue has no default.
    m_puntri_pred = -1
    Do While rdr.MoveToNextAttribute
      Dim name As String = rdr.LocalName
      Select Case name
        Case "trip" : m_puntri_pred = XmlConvert.ToInt32(rdr.Value)
      End Select
    Loop
    ' The attribute loop leaves the reader on an attribute, so it is moved back to the element
    ' before its depth is taken.
    rdr.MoveToElement()
    Dim depth As Int32 = rdr.Depth
    rdr.Read()
    ' Whenever the reader returns to the starting depth or higher, the element is over, and
    ' reading stops.
    If rdr.Depth <= depth Then Exit Sub
    Do
      If rdr.NodeType = XmlNodeType.Element Then
        MyBase.ConvertiDaXml(rdr, ns_uri)
        '
        m_puntri = New List(Of CtlPuntaTriangolarePalo)(ntf)
        For i As Int32 = 0 To ntf - 1
          ' Whitespace and comments between tips are skipped. If the element closes first,
          ' reading stops with fewer than ntf tips.
          Do While rdr.NodeType <> XmlNodeType.Element
            rdr.Read()
            If rdr.Depth <= depth Then Exit Sub
          Loop
          Dim tr As New CtlPuntaTriangolarePalo
          tr.ConvertiDaXml(rdr, ns_uri)
          m_puntri.Add(tr)
        Next
        '
        XmlConv.XmlEsciDaElemento(rdr, depth)
        Exit Do
      End If
      rdr.Read()
      If rdr.Depth <= depth Then Exit Sub
    Loop
    '
  End Sub

  Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
    If String.IsNullOrEmpty(ns_prefix) Then
      Return "CtlPuntazzePali"
    Else
      Return ns_prefix & ":" & "CtlPuntazzePali"
    End If
  End Function

#End Region

#Region " IEnumerable (Of CtlPuntaTriangolarePalo) "

  ''' <inheritdoc />
  Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
    Return m_puntri.GetEnumerator
  End Function
  ''' <inheritdoc />
  Private Function System_Collections_Generic_IEnumerable_GetEnumerator() As IEnumerator(Of CtlPuntaTriangolarePalo) Implements IEnumerable(Of CtlPuntaTriangolarePalo).GetEnumerator
    Return m_puntri.GetEnumerator
  End Function

#End Region

#Region " ICollection (Of CtlPuntaTriangolarePalo) "

  ''' <inheritdoc />
  Private Sub System_Collections_Generic_ICollection_Add(ByVal item As CtlPuntaTriangolarePalo) Implements ICollection(Of CtlPuntaTriangolarePalo).Add
    ' This goes through TriAggiungi so the interface and the class's own methods add tips the
    ' same way.
    TriAggiungi(item)
  End Sub
  ''' <inheritdoc />
  Private Sub System_Collections_Generic_ICollection_Clear() Implements ICollection(Of CtlPuntaTriangolarePalo).Clear
    ' TriSvuota also clears the default. m_puntri.Clear() alone would leave it pointing at a
    ' missing tip.
    TriSvuota()
  End Sub
  ''' <inheritdoc />
  Private Function System_Collections_Generic_ICollection_Contains(ByVal item As CtlPuntaTriangolarePalo) As Boolean Implements ICollection(Of CtlPuntaTriangolarePalo).Contains
    Return m_puntri.Contains(item)
  End Function
  ''' <inheritdoc />
  Private Sub System_Collections_Generic_ICollection_CopyTo(ByVal array() As CtlPuntaTriangolarePalo, ByVal arrayIndex As Int32) Implements ICollection(Of CtlPuntaTriangolarePalo).CopyTo
    m_puntri.CopyTo(array, arrayIndex)
  End Sub
  ''' <inheritdoc />
  Private ReadOnly Property System_Collections_Generic_ICollection_Count() As Int32 Implements ICollection(Of CtlPuntaTriangolarePalo).Count
    Get
      Return m_puntri.Count
    End Get
  End Property
  ''' <inheritdoc />
  Private ReadOnly Property System_Collections_Generic_ICollection_IsReadOnly() As Boolean Implements ICollection(Of CtlPuntaTriangolarePalo).IsReadOnly
    Get
      Return False
    End Get
  End Property
  ''' <inheritdoc />
  Private Function System_Collections_Generic_ICollection_Remove(ByVal item As CtlPuntaTriangolarePalo) As Boolean Implements ICollection(Of CtlPuntaTriangolarePalo).Remove
    Dim i As Int32 = m_puntri.IndexOf(item)
    If i < 0 Then Return False
    ' TriElimina keeps the default index in step with the removal. IndexOf gives the first
    ' matching position.
    Me.TriElimina(i)
    Return True
  End Function

#End Region

#Region " IList (Of CtlPuntaTriangolarePalo) "

  ''' <inheritdoc />
  Private Function System_Collections_Generic_IList_IndexOf(ByVal item As CtlPuntaTriangolarePalo) As Int32 Implements IList(Of CtlPuntaTriangolarePalo).IndexOf
    Return m_puntri.IndexOf(item)
  End Function
  ''' <inheritdoc />
  Private Sub System_Collections_Generic_IList_Insert(ByVal index As Int32, ByVal item As CtlPuntaTriangolarePalo) Implements IList(Of CtlPuntaTriangolarePalo).Insert
    ' TriInserisci shifts the default index when needed.
    TriInserisci(index, item)
  End Sub
  ''' <inheritdoc />
  Private Property System_Collections_Generic_IList_Item(ByVal index As Int32) As CtlPuntaTriangolarePalo Implements IList(Of CtlPuntaTriangolarePalo).Item
    Get
      Return m_puntri(index)
    End Get
    Set(ByVal value As CtlPuntaTriangolarePalo)
      m_puntri(index) = value
    End Set
  End Property
  ''' <inheritdoc />
  Private Sub System_Collections_Generic_IList_RemoveAt(ByVal index As Int32) Implements IList(Of CtlPuntaTriangolarePalo).RemoveAt
    ' This goes through TriElimina so the default is cleared or shifted.
    Me.TriElimina(index)
  End Sub

#End Region

#Region " Dati privati "

  ''' <summary>
  ''' The methods here keep this list paired with m_puntri_pred.
  ''' </summary>
  Private m_puntri As List(Of CtlPuntaTriangolarePalo) ' Lista dei scelte
  ''' <summary>
  ''' This is either -1, meaning no default, or an index into m_puntri. Insert, remove, move and
  ''' sort adjust it.
  ''' </summary>
  Private m_puntri_pred As Int32 ' Indice della scelta predefinita

#End Region

End Class
