Option Strict On
Option Explicit On
Imports System.Xml

''' <summary>
''' Classe <c>Fs2Modello</c>: schematizzazione di un modello strutturale piano ad elementi discreti (FEM), 
''' in grado di contenere e gestire listati di proprietà dei nodi e degli elementi. 
''' Definisce inoltre i metodi e gli strumenti di verifica della congruità geometrica e topologica del modello strutturale.
''' Il modello contiene gli elenchi dei nodi e degli elementi, suddivisi per tipologia;
''' nello spirito dell'incapsulamento dei dati gli elementi interni alla classe hanno visibilità privata.
''' Le modifiche agli elenchi (aggiunta e rimozione di elementi) devono essere eseguite tramite gli opportuni metodi pubblici.
''' La gestione dei valori determinanti la geometria deformabile e le proprietà meccaniche degli oggetti è interamente 
''' demandata ai metodi presenti nelle classi <c>Fs2Nodo</c>, <c>Fs2EleAsta</c>, <c>Fs2EleTrave</c> e simili, 
''' a seconda della tipologia.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public NotInheritable Class Fs2Modello
    Implements ICloneable, IErrAutoDiagnosi, IXmlConvertibile

#Region "Costruttori"
    ''' <summary>
    ''' Costruttore privo di parametri: inizializza un modello vuoto:
    ''' <list type="bullet">
    ''' <item>crea le liste vuote;</item>
    ''' <item>resetta i contatori Ids;</item>
    ''' </list>
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        AsmControl.AsmStatusCheck(Me.GetType, Me, True)
        m_nodi = New List(Of Fs2Nodo)
        m_ele_molla = New List(Of Fs2EleMolla)
        m_ele_asta = New List(Of Fs2EleAsta)
        m_ele_trave = New List(Of Fs2EleTrave)
        m_ele_trwnk = New List(Of Fs2EleTraveWinkler)
        m_ele_molla_nl = New List(Of Fs2EleMollaNonLin)
        m_ele_asta_nl = New List(Of Fs2EleAstaNonLin)
        m_ele = New List(Of Fs2Elemento)
        ' Both counters start at 0, so the first node and the first element each get Id 1.
        m_idnod = 0
        m_idele = 0
    End Sub
    ''' <summary>
    ''' Costruttore di copia.
    ''' </summary>
    ''' <param name="m">Oggetto <c>Fs2Modello</c> sorgente.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal m As Fs2Modello)

        'Duplica il contenuto
        m_nodi = New List(Of Fs2Nodo)(m.m_nodi.Count)
        ' Nodes are cloned and elements copied through their own copy constructors. Each list is
        ' presized to the source count.
        For i As Integer = 0 To m.m_nodi.Count - 1
            m_nodi.Add(m.m_nodi(i).Clone())
        Next
        m_ele_molla = New List(Of Fs2EleMolla)(m.m_ele_molla.Count)
        For i As Integer = 0 To m.m_ele_molla.Count - 1
            m_ele_molla.Add(New Fs2EleMolla(m.m_ele_molla(i)))
        Next
        m_ele_asta = New List(Of Fs2EleAsta)(m.m_ele_asta.Count)
        For i As Integer = 0 To m.m_ele_asta.Count - 1
            m_ele_asta.Add(New Fs2EleAsta(m.m_ele_asta(i)))
        Next
        m_ele_trave = New List(Of Fs2EleTrave)(m.m_ele_trave.Count)
        For i As Integer = 0 To m.m_ele_trave.Count - 1
            m_ele_trave.Add(New Fs2EleTrave(m.m_ele_trave(i)))
        Next
        m_ele_trwnk = New List(Of Fs2EleTraveWinkler)(m.m_ele_trwnk.Count)
        For i As Integer = 0 To m.m_ele_trwnk.Count - 1
            m_ele_trwnk.Add(New Fs2EleTraveWinkler(m.m_ele_trwnk(i)))
        Next
        m_ele_molla_nl = New List(Of Fs2EleMollaNonLin)(m.m_ele_molla_nl.Count)
        For i As Integer = 0 To m.m_ele_molla_nl.Count - 1
            m_ele_molla_nl.Add(New Fs2EleMollaNonLin(m.m_ele_molla_nl(i)))
        Next
        m_ele_asta_nl = New List(Of Fs2EleAstaNonLin)(m.m_ele_asta_nl.Count)
        For i As Integer = 0 To m.m_ele_asta_nl.Count - 1
            m_ele_asta_nl.Add(New Fs2EleAstaNonLin(m.m_ele_asta_nl(i)))
        Next
        ' The counters are copied so the copy keeps numbering where the source stopped.
        m_idnod = m.m_idnod
        m_idele = m.m_idele

        'Ricostruisce l'elenco elementi
        m_ele = Nothing
        ' Built from the copied typed lists and sorted by Id rather than taken from m.m_ele, so it
        ' refers to the new element objects.
        Me.RicostruisciElencoGlobale()
        Me.AssegnaIndiciNodiElementi(m.LeggiIndiciNodiElementi())

    End Sub

#End Region

#Region "Proprietà generali"
    ''' <summary>
    ''' Every element sits in one typed list and also in m_ele, and each add, insert, remove and
    ''' clear here updates both. m_ele is kept in ascending Id order. m_idnod and m_idele hold the
    ''' last Id handed out. Nodes and elements have separate counters, so a node and an element can
    ''' carry the same Id.
    ''' </summary>
    Private m_nodi As List(Of Fs2Nodo)                  'Elenco dei nodi
    Private m_ele_molla As List(Of Fs2EleMolla)         'Elenco degli elementi molla
    Private m_ele_asta As List(Of Fs2EleAsta)           'Elenco degli elementi asta (bielle)
    Private m_ele_trave As List(Of Fs2EleTrave)         'Elenco degli elementi trave
    Private m_ele_trwnk As List(Of Fs2EleTraveWinkler)  'Elenco degli elementi trave su suolo alla Winkler
    Private m_ele_molla_nl As List(Of Fs2EleMollaNonLin)'Elenco degli elementi molla non lineare
    Private m_ele_asta_nl As List(Of Fs2EleAstaNonLin)  'Elenco degli elementi asta non lineare
    Private m_idnod As Integer                          'Contatore degli Id dei nodi utilizzati in modo univoco
    Private m_idele As Integer                          'Contatore degli Id degli elementi utilizzati in modo univoco
    ''' <summary>
    ''' Derived from the six typed lists: it is neither saved nor compared, only rebuilt or kept in
    ''' step with them.
    ''' </summary>
    Private m_ele As List(Of Fs2Elemento)               'Elenco globale di tutti gli elementi

    ''' <summary>
    ''' Restituisce uno dei nodi del modello strutturale.
    ''' </summary>
    ''' <param name="ind">Indice del nodo richiesto.</param>
    ''' <value>L'istanza del nodo richiesto.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public ReadOnly Property Nodo(ByVal ind As Integer) As Fs2Nodo
        Get
            ' An index outside 0 to NumeroNodi - 1 throws ArgumentOutOfRangeException from List.
            Nodo = m_nodi.Item(ind)
        End Get
    End Property
    ''' <summary>
    ''' Restituisce il numero di nodi del modello strutturale.
    ''' </summary>
    ''' <value>Il valore intero del numero di nodi del modello strutturale.</value>
    ''' <returns>Il valore intero del numero di nodi presenti.</returns>
    ''' <remarks>Utile: nella gestione di matrici di carico e di spostamento; 
    ''' nella stampa di risultati o nella visualizzazione schematica.</remarks>
    Public ReadOnly Property NumeroNodi() As Integer
        Get
            NumeroNodi = m_nodi.Count
        End Get
    End Property

    ''' <summary>
    ''' Restituisce uno degli elementi molla del modello strutturale.
    ''' </summary>
    ''' <param name="ind">Indice del elemento molla richiesto.</param>
    ''' <value>L'istanza dell'elemento molla richiesto.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EleMolla(ByVal ind As Integer) As Fs2EleMolla
        Get
            EleMolla = m_ele_molla.Item(ind)
        End Get
    End Property
    ''' <summary>
    ''' Restituisce il numero di elementi molla del modello strutturale.
    ''' </summary>
    ''' <value>Il numero di elementi molla presenti.</value>
    ''' <returns>Il valore intero del numero di elementi molla presenti.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NumeroEleMolla() As Integer
        Get
            NumeroEleMolla = m_ele_molla.Count
        End Get
    End Property

    ''' <summary>
    ''' Restituisce uno degli elementi asta del modello strutturale.
    ''' </summary>
    ''' <param name="ind">Indice dell'elemento asta richiesto.</param>
    ''' <value>L'istanza dell'elemento asta richiesto.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EleAsta(ByVal ind As Integer) As Fs2EleAsta
        Get
            EleAsta = m_ele_asta.Item(ind)
        End Get
    End Property
    ''' <summary>
    ''' Restituisce il numero di elementi asta (biella) del modello strutturale.
    ''' </summary>
    ''' <value>Intero nonnegativo: numero di elementi asta presenti.</value>
    ''' <returns>Il valore intero del numero di elementi asta presenti.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NumeroEleAsta() As Integer
        Get
            NumeroEleAsta = m_ele_asta.Count
        End Get
    End Property

    ''' <summary>
    ''' Restituisce uno degli elementi trave del modello strutturale.
    ''' </summary>
    ''' <param name="ind">Indice dell'elemento trave richiesto.</param>
    ''' <value>L'istanza dell'elemento trave richiesto.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EleTrave(ByVal ind As Integer) As Fs2EleTrave
        Get
            EleTrave = m_ele_trave.Item(ind)
        End Get
    End Property
    ''' <summary>
    ''' Restituisce il numero di elementi trave del modello strutturale.
    ''' </summary>
    ''' <value>Intero nonnegativo: numero di elementi trave presenti.</value>
    ''' <returns>Il valore intero del numero di elementi trave presenti.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NumeroEleTrave() As Integer
        Get
            NumeroEleTrave = m_ele_trave.Count
        End Get
    End Property

    ''' <summary>
    ''' Restituisce uno degli elementi trave su suolo alla Winkler del modello strutturale.
    ''' </summary>
    ''' <param name="ind">Indice dell'elemento trave richiesto.</param>
    ''' <value>L'istanza dell'elemento trave su suolo alla Winkler richiesto.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EleTraveWinkler(ByVal ind As Integer) As Fs2EleTraveWinkler
        Get
            EleTraveWinkler = m_ele_trwnk.Item(ind)
        End Get
    End Property
    ''' <summary>
    ''' Restituisce il numero di elementi trave su suolo alla Winkler del modello strutturale.
    ''' </summary>
    ''' <value>Intero nonnegativo: numero di elementi trave su suolo alla Winkler presenti.</value>
    ''' <returns>Il valore intero del numero di elementi trave su suolo alla Winkler presenti.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NumeroEleTraveWinkler() As Integer
        Get
            NumeroEleTraveWinkler = m_ele_trwnk.Count
        End Get
    End Property

    ''' <summary>
    ''' Restituisce uno degli elementi molla non lineari del modello strutturale.
    ''' </summary>
    ''' <param name="ind">Indice dell'elemento molla non lineare richiesto.</param>
    ''' <value>L'istanza dell'elemento molla non lineare richiesto.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EleMollaNonLin(ByVal ind As Integer) As Fs2EleMollaNonLin
        Get
            EleMollaNonLin = m_ele_molla_nl.Item(ind)
        End Get
    End Property
    ''' <summary>
    ''' Restituisce il numero di elementi molla non lineari del modello strutturale.
    ''' </summary>
    ''' <value>Intero nonnegativo: numero di elementi molla non lineari presenti.</value>
    ''' <returns>Il valore intero del numero di elementi molla non lineari presenti.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NumeroEleMollaNonLin() As Integer
        Get
            NumeroEleMollaNonLin = m_ele_molla_nl.Count
        End Get
    End Property

    ''' <summary>
    ''' Restituisce uno degli elementi asta non lineari del modello strutturale.
    ''' </summary>
    ''' <param name="ind">Indice dell'elemento asta non lineare richiesto.</param>
    ''' <value>L'istanza dell'elemento asta non lineare richiesto.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EleAstaNonLin(ByVal ind As Integer) As Fs2EleAstaNonLin
        Get
            EleAstaNonLin = m_ele_asta_nl.Item(ind)
        End Get
    End Property
    ''' <summary>
    ''' Restituisce il numero di elementi biella non lineari del modello strutturale.
    ''' </summary>
    ''' <value>Intero nonnegativo: numero di elementi biella non lineari presenti.</value>
    ''' <returns>Il valore intero del numero di elementi biella non lineari presenti.</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NumeroEleAstaNonLin() As Integer
        Get
            NumeroEleAstaNonLin = m_ele_asta_nl.Count
        End Get
    End Property

    ''' <summary>
    ''' Restituisce uno degli elementi del modello strutturale, dall'elenco globale.
    ''' </summary>
    ''' <param name="ind">Indice dell'elemento richiesto.</param>
    ''' <value>L'istanza dell'elemento richiesto.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property Elemento(ByVal ind As Integer) As Fs2Elemento
        Get
            ' Indexes the global list, ordered by ascending Id across all types, not any typed
            ' list.
            Elemento = m_ele.Item(ind)
        End Get
    End Property
    ''' <summary>
    ''' Numero di elementi complessivamente (interni): 
    ''' <list type="bullet">
    ''' <item>molle;</item>
    ''' <item>aste;</item>
    ''' <item>travi;</item>
    ''' <item>travi winkler;</item>
    ''' <item>molle non lineari;</item>
    ''' <item>aste non lineari.</item>
    ''' </list>
    ''' </summary>
    ''' <value>Il numero di elementi aggregati del modello FEM.</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property NumeroElementi() As Integer
        Get
            ' Sums the typed lists instead of using m_ele.Count; the two agree while m_ele is kept
            ' in step.
            NumeroElementi = m_ele_molla.Count + m_ele_asta.Count + m_ele_trave.Count + m_ele_trwnk.Count + _
                             m_ele_molla_nl.Count + m_ele_asta_nl.Count
        End Get
    End Property

#End Region

#Region "metodi di gestione generali"
    ''' <summary>
    ''' Aggiunge un nodo al modello, nell'origine delle coordinate.
    ''' </summary>
    ''' <returns>Il riferimento all'oggetto nodo aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiNodo() As Fs2Nodo
        Return AggiungiNodo(G2dPunto.Zero)
    End Function
    ''' <summary>
    ''' Aggiunge un nodo al modello, fornendo le coordinate geometriche.
    ''' </summary>
    ''' <param name="x">Ascissa adimensionale del nodo.</param>
    ''' <param name="y">Ordinata adimensionale del nodo.</param>
    ''' <returns>Il riferimento all'oggetto nodo aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiNodo(ByVal x As Double, ByVal y As Double) As Fs2Nodo
        Return AggiungiNodo(New G2dPunto(x, y))
    End Function
    ''' <summary>
    ''' Aggiunge un nodo al modello, fornendo le coordinate geometriche.
    ''' </summary>
    ''' <param name="p">Coordinate del nodo.</param>
    ''' <returns>Il riferimento all'oggetto nodo aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiNodo(ByVal p As G2dPunto) As Fs2Nodo
        Return AggiungiNodo(p, String.Empty)
    End Function
    ''' <summary>
    ''' Aggiunge un nodo al modello, fornendo le coordinate geometriche ed il nome del nodo.
    ''' </summary>
    ''' <param name="x">Ascissa adimensionale del nodo.</param>
    ''' <param name="y">Ordinata adimensionale del nodo.</param>
    ''' <param name="n">Nome del nodo.</param>
    ''' <returns>Il riferimento all'oggetto nodo aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiNodo(ByVal x As Double, ByVal y As Double, ByVal n As String) As Fs2Nodo
        Return AggiungiNodo(New G2dPunto(x, y), n)
    End Function
    ''' <summary>
    ''' Aggiunge un nodo al modello, fornendo le coordinate geometriche ed il nome del nodo.
    ''' </summary>
    ''' <param name="p">Coordinate del nodo.</param>
    ''' <param name="n">Nome del nodo.</param>
    ''' <returns>Il riferimento all'oggetto nodo aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiNodo(ByVal p As G2dPunto, ByVal n As String) As Fs2Nodo
        Dim fdsnod As New Fs2Nodo(p, n)
        m_nodi.Add(fdsnod)      'Aggiunge l'elemento.
        ' The counter is raised before use, so the first node in an empty model gets Id 1.
        ' Removing nodes does not lower it. Only SvuotaNodi and RiassegnaIdNodi do that, so a
        ' removed node's Id is not handed out again otherwise.
        m_idnod = m_idnod + 1
        fdsnod.Id = m_idnod
        AggiungiNodo = fdsnod
    End Function
    ''' <summary>
    ''' Inserisce un nodo al modello, fornendo le coordinate geometriche.
    ''' </summary>
    ''' <param name="ind">Indice del nodo.</param>
    ''' <returns>Il riferimento all'oggetto nodo inserito.</returns>
    ''' <remarks></remarks>
    Public Function InserisciNodo(ByVal ind As Integer) As Fs2Nodo
        Return InserisciNodo(G2dPunto.Zero, ind)
    End Function
    ''' <summary>
    ''' Inserisce un nodo al modello, fornendo le coordinate geometriche.
    ''' </summary>
    ''' <param name="x">Ascissa adimensionale del nodo.</param>
    ''' <param name="y">Ordinata adimensionale del nodo.</param>
    ''' <param name="ind">Indice del nodo.</param>
    ''' <returns>Il riferimento all'oggetto nodo inserito.</returns>
    ''' <remarks></remarks>
    Public Function InserisciNodo(ByVal x As Double, ByVal y As Double, ByVal ind As Integer) As Fs2Nodo
        Return InserisciNodo(New G2dPunto(x, y), ind)
    End Function
    ''' <summary>
    ''' Inserisce un nodo al modello, fornendo le coordinate geometriche.
    ''' </summary>
    ''' <param name="p">Coordinate del nodo.</param>
    ''' <param name="ind">Indice del nodo.</param>
    ''' <returns>Il riferimento all'oggetto nodo inserito.</returns>
    ''' <remarks></remarks>
    Public Function InserisciNodo(ByVal p As G2dPunto, ByVal ind As Integer) As Fs2Nodo
        Return InserisciNodo(p, String.Empty, ind)
    End Function
    ''' <summary>
    ''' Inserisce un nodo al modello, fornendo le coordinate geometriche ed il nome del nodo.
    ''' </summary>
    ''' <param name="x">Ascissa adimensionale del nodo.</param>
    ''' <param name="y">Ordinata adimensionale del nodo.</param>
    ''' <param name="n">Nome del nodo.</param>
    ''' <param name="ind">Indice del nodo.</param>
    ''' <returns>Il riferimento all'oggetto nodo inserito.</returns>
    ''' <remarks></remarks>
    Public Function InserisciNodo(ByVal x As Double, ByVal y As Double, ByVal n As String, ByVal ind As Integer) As Fs2Nodo
        Return InserisciNodo(New G2dPunto(x, y), n, ind)
    End Function
    ''' <summary>
    ''' Inserisce un nodo al modello, fornendo le coordinate geometriche ed assegnando il nome del nodo.
    ''' </summary>
    ''' <param name="p">Coordinate del nodo.</param>
    ''' <param name="n">Nome del nodo.</param>
    ''' <param name="ind">Indice del nodo.</param>
    ''' <returns>Il riferimento all'oggetto nodo inserito.</returns>
    ''' <remarks></remarks>
    Public Function InserisciNodo(ByVal p As G2dPunto, ByVal n As String, ByVal ind As Integer) As Fs2Nodo
        Dim filsnod As New Fs2Nodo(p, n)
        ' ind runs from 0 to Count; Count appends. Later nodes move up one position, so node
        ' indices held by callers, and those passed to the index-based overloads, then point to a
        ' different node. The Id does not depend on position.
        m_nodi.Insert(ind, filsnod)     'Aggiunge l'elemento.
        m_idnod = m_idnod + 1
        filsnod.Id = m_idnod
        InserisciNodo = filsnod
    End Function
    ''' <summary>
    ''' Rimuove l'ultimo nodo inserito nel modello strutturale.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RimuoviNodo()
        ' Every element slot holding the last node is emptied before the node goes, so no element
        ' keeps pointing at a node outside the model. The elements themselves stay. With no nodes,
        ' m_nodi(-1) or RemoveAt(-1) throws ArgumentOutOfRangeException.
        For i As Integer = 0 To m_ele.Count - 1
            For j As Integer = 0 To m_ele(i).NumeroNodi - 1
                If m_ele(i)(j) Is m_nodi(m_nodi.Count - 1) Then m_ele(i)(j) = Nothing
            Next
        Next
        m_nodi.RemoveAt(m_nodi.Count - 1)
    End Sub
    ''' <summary>
    ''' Rimuove il nodo assegnato all'indice dato. 
    ''' </summary>
    ''' <param name="ind">Indice del nodo da eliminare.</param>
    ''' <remarks></remarks>
    Public Sub EliminaNodo(ByVal ind As Integer)
        ' Slots are compared by reference (Is), so only this node object is detached, not another
        ' node at the same coordinates. Nodes after ind move down one index.
        For i As Integer = 0 To m_ele.Count - 1
            For j As Integer = 0 To m_ele(i).NumeroNodi - 1
                If m_ele(i)(j) Is m_nodi(ind) Then m_ele(i)(j) = Nothing
            Next
        Next
        m_nodi.RemoveAt(ind)
    End Sub
    ''' <summary>
    ''' Svuota l'elenco dei nodi e sconnette gli elementi già collegati.
    ''' </summary>
    ''' <remarks>Azzera il contatore degli id dei nodi.</remarks>
    Public Sub SvuotaNodi()
        ' Every slot of every element is emptied. The elements stay in the model but lose their
        ' connections.
        For i As Integer = 0 To m_ele.Count - 1
            For j As Integer = 0 To m_ele(i).NumeroNodi - 1
                m_ele(i)(j) = Nothing
            Next
        Next
        m_nodi.Clear()
        ' Reset, so the next node added gets Id 1 again.
        m_idnod = 0
    End Sub
    ''' <summary>
    ''' Cerca, tra quelli presenti, il nodo avente coordinate uguali a quelle date. 
    ''' </summary>
    ''' <param name="p">Le coordinate del punto cercato.</param>
    ''' <returns>Se esiste, il nodo richiesto.</returns>
    ''' <remarks>Confronta le coordinate date con quelle dei nodi del modello.</remarks>
    Public Function TrovaNodo(ByVal p As G2dPunto) As Fs2Nodo
        ' Returns the first node in list order whose coordinates equal p under G2dPunto's =
        ' operator, or Nothing when none does.
        For i As Integer = 0 To m_nodi.Count - 1
            If m_nodi(i).Coordinate = p Then
                Return m_nodi(i)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Cerca, tra quelli presenti, il nodo avente Id uguale a quello assegnato. 
    ''' </summary>
    ''' <param name="id">Id del nodo cercato.</param>
    ''' <returns>Se esiste, il nodo richiesto o <c>Nothing</c>, se non è stato trovato.</returns>
    ''' <remarks></remarks>
    Public Function TrovaNodo(ByVal id As Integer) As Fs2Nodo
        For i As Integer = 0 To m_nodi.Count - 1
            If m_nodi(i).Id = id Then Return m_nodi(i)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Cerca, tra quelli presenti, il nodo avente come nome quello fornito. 
    ''' </summary>
    ''' <param name="n">Nome del nodo cercato.</param>
    ''' <param name="ug">Se vero ricerca i nodi aventi nome uguale a quella data; 
    ''' se falsa ricerca i nodi il cui nome contiene quella data.</param>
    ''' <returns>Se esiste il nodo richiesto, oppure <c>Nothing</c> se non è stato trovato.</returns>
    ''' <remarks></remarks>
    Public Function TrovaNodo(ByVal n As String, ByVal ug As Boolean) As Fs2Nodo
        ' When ug is True, names are compared with the VB = operator. When ug is False,
        ' String.Contains is used, which is ordinal and case-sensitive. Either way the first match
        ' in list order is returned.
        If ug Then
            For i As Integer = 0 To m_nodi.Count - 1
                If m_nodi(i).Nome = n Then Return m_nodi(i)
            Next
        Else
            For i As Integer = 0 To m_nodi.Count - 1
                If m_nodi(i).Nome.Contains(n) Then Return m_nodi(i)
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Verifica se il nodo indicato dall'indice fornito, sia utilizzato da almeno un elemento 
    ''' del modello strutturale. 
    ''' </summary>
    ''' <param name="ind">Indice del nodo di cui verificare l'utilizzo.</param>
    ''' <returns>Il valore logico <c>True</c> se il nodo è utilizzato, <c>False</c> altrimenti.</returns>
    ''' <remarks></remarks>
    Public Function NodoUtilizzato(ByVal ind As Integer) As Boolean
        ' Reference comparison: only slots holding this node object count. Cost grows with the
        ' number of elements times their nodes.
        For i As Integer = 0 To m_ele.Count - 1
            For j As Integer = 0 To m_ele(i).NumeroNodi - 1
                If m_ele(i)(j) Is m_nodi(ind) Then Return True
            Next
        Next
        Return False
    End Function

#End Region

#Region "Metodi di gestione Elementi molla"
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla al modello strutturale.
    ''' </summary>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMolla() As Fs2EleMolla
        Dim fdsmol As New Fs2EleMolla()
        m_ele_molla.Add(fdsmol)     'Aggiunge l'elemento.
        ' Element Ids come from one counter shared by all six element types, so two elements added
        ' here never get the same Id. TrovaEleMolla by Id still searches springs only.
        m_idele = m_idele + 1
        fdsmol.Id = m_idele
        ' The element is also added to the global list. Removing it must go through the Rimuovi,
        ' Elimina or Svuota methods, so that both lists stay in step.
        m_ele.Add(fdsmol)
        AggiungiEleMolla = fdsmol
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla al modello strutturale, 
    ''' assegnando il nodo indicato dall'indice.
    ''' </summary>
    ''' <param name="inod">Indice del nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMolla(ByVal inod As Integer) As Fs2EleMolla
        ' m_nodi(inod) is evaluated before any element is created. A bad index throws
        ' ArgumentOutOfRangeException, and nothing is added or counted.
        Return AggiungiEleMolla(0.0R, 0.0R, 0.0R, String.Empty, m_nodi(inod))
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla al modello strutturale.
    ''' </summary>
    ''' <param name="nod">Nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMolla(ByVal nod As Fs2Nodo) As Fs2EleMolla
        Return AggiungiEleMolla(0.0R, 0.0R, 0.0R, String.Empty, nod)
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla al modello strutturale, 
    ''' assegnando la rigidezza.
    ''' </summary>
    ''' <param name="ktx">Rigidezza traslazionale x della molla.</param>
    ''' <param name="kty">Rigidezza traslazionale y della molla.</param>
    ''' <param name="krz">Rigidezza rotazionale z della molla.</param>
    ''' <param name="inod">Indice del nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMolla(ByVal ktx As Double, ByVal kty As Double, _
        ByVal krz As Double, ByVal inod As Integer) As Fs2EleMolla
        Return AggiungiEleMolla(ktx, kty, krz, String.Empty, m_nodi(inod))
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla al modello strutturale, 
    ''' assegnando la rigidezza.
    ''' </summary>
    ''' <param name="ktx">Rigidezza traslazionale x della molla.</param>
    ''' <param name="kty">Rigidezza traslazionale y della molla.</param>
    ''' <param name="krz">Rigidezza rotazionale z della molla.</param>
    ''' <param name="nod">Nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMolla(ByVal ktx As Double, ByVal kty As Double, _
        ByVal krz As Double, ByVal nod As Fs2Nodo) As Fs2EleMolla
        Return AggiungiEleMolla(ktx, kty, krz, String.Empty, nod)
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla al modello strutturale, 
    ''' assegnando la rigidezza ed il nome.
    ''' </summary>
    ''' <param name="ktx">Rigidezza traslazionale x della molla.</param>
    ''' <param name="kty">Rigidezza traslazionale y della molla.</param>
    ''' <param name="krz">Rigidezza rotazionale z della molla.</param>
    ''' <param name="n">Nome dell'elemento da aggiungere.</param>
    ''' <param name="inod">Indice del nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMolla(ByVal ktx As Double, ByVal kty As Double, _
        ByVal krz As Double, ByVal n As String, ByVal inod As Integer) As Fs2EleMolla
        Return AggiungiEleMolla(ktx, kty, krz, n, m_nodi(inod))
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla al modello strutturale, 
    ''' assegnando la rigidezza ed il nome.
    ''' </summary>
    ''' <param name="ktx">Rigidezza traslazionale x della molla.</param>
    ''' <param name="kty">Rigidezza traslazionale y della molla.</param>
    ''' <param name="krz">Rigidezza rotazionale z della molla.</param>
    ''' <param name="n">Nome dell'elemento da aggiungere.</param>
    ''' <param name="nod">Nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMolla(ByVal ktx As Double, ByVal kty As Double, _
        ByVal krz As Double, ByVal n As String, ByVal nod As Fs2Nodo) As Fs2EleMolla
        Dim fdsmol As New Fs2EleMolla(ktx, kty, krz, n, nod)
        m_ele_molla.Add(fdsmol)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsmol.Id = m_idele
        m_ele.Add(fdsmol)
        AggiungiEleMolla = fdsmol
    End Function
    ''' <summary>
    ''' Inserisce, a partire da una posizione fornita, un elemento molla al modello strutturale.
    ''' </summary>
    ''' <param name="ind">Posizione nell'elencno.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function InserisciEleMolla(ByVal ind As Integer) As Fs2EleMolla
        Return InserisciEleMolla(Nothing, ind)
    End Function
    ''' <summary>
    ''' Inserisce, a partire da una posizione fornita, un elemento molla al modello strutturale,
    ''' assegnando il nodo.
    ''' </summary>
    ''' <param name="nod">Nodo da assegnare all'elemento molla.</param>
    ''' <param name="ind">Posizione nell'elencno.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function InserisciEleMolla(ByVal nod As Fs2Nodo, ByVal ind As Integer) As Fs2EleMolla
        Dim filsmol As New Fs2EleMolla()
        ' Slot 0 is set directly. Nothing is accepted and leaves the spring unconnected, which is
        ' what InserisciEleMolla(ind) does.
        filsmol(0) = nod
        ' ind runs from 0 to Count; Count appends. Springs after ind move up one position.
        m_ele_molla.Insert(ind, filsmol)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        filsmol.Id = m_idele
        ' This is appended rather than inserted at ind. The new Id is above every Id the counter
        ' has issued before, so appending keeps m_ele in ascending Id order, the same order a
        ' rebuild produces. ind applies only to the typed list.
        m_ele.Add(filsmol)
        InserisciEleMolla = filsmol
    End Function
    ''' <summary>
    ''' Elimina l'ultimo elemento molla inserito nel modello strutturale.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RimuoviEleMolla()
        ' This takes the last spring by list position, which after an Inserisci call need not be
        ' the one created most recently. It is read before removal so the same object leaves
        ' m_ele. An empty list throws ArgumentOutOfRangeException.
        Dim ele As Fs2EleMolla = m_ele_molla(m_ele_molla.Count - 1)
        m_ele.Remove(ele)
        m_ele_molla.RemoveAt(m_ele_molla.Count - 1)
    End Sub
    ''' <summary>
    ''' Elimina l'elemento molla assegnato all'indice dato. 
    ''' </summary>
    ''' <param name="ind">Indice dell'elemento da eliminare.</param>
    ''' <remarks></remarks>
    Public Sub EliminaEleMolla(ByVal ind As Integer)
        ' Fetched first so the global list loses the same object. The Id counter is not lowered,
        ' so this Id is not handed out again.
        Dim ele As Fs2EleMolla = m_ele_molla(ind)
        m_ele.Remove(ele)
        m_ele_molla.RemoveAt(ind)
    End Sub
    ''' <summary>
    ''' Svuota l'elenco degli elementi molla.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SvuotaEleMolla()
        m_ele_molla.Clear()
        ' The rebuild drops the cleared springs from the global list and leaves other types in it.
        Me.RicostruisciElencoGlobale()
        ' The counter is reset only when no element of any type is left. Otherwise new Ids keep
        ' rising, so they stay distinct from those of the remaining elements.
        If Me.NumeroElementi <= 0 Then m_idele = 0
    End Sub

    ''' <summary>
    ''' Cerca, tra quelli presenti, l'elemento molla avente Id uguale a quello assegnato. 
    ''' </summary>
    ''' <param name="id">Id dell'elemento molla cercato.</param>
    ''' <returns>Se esiste, l'elemento molla richiesto.</returns>
    ''' <remarks></remarks>
    Public Function TrovaEleMolla(ByVal id As Integer) As Fs2EleMolla
        ' Searches springs only; an Id belonging to another type gives Nothing.
        For i As Integer = 0 To m_ele_molla.Count - 1
            If m_ele_molla(i).Id = id Then Return m_ele_molla(i)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Cerca, tra quelli presenti, l'elemento molla avente nome uguale a quello fornito. 
    ''' </summary>
    ''' <param name="n">Nome dell'elemento molla cercato.</param>
    ''' <param name="ug">Se vero ricerca gli elementi molla aventi nome uguale a quella data; 
    ''' se falsa ricerca gli elementi molla il cui nome contiene quella data.</param>
    ''' <returns>Se esiste, il l'elemento molla richiesto.</returns>
    ''' <remarks></remarks>
    Public Function TrovaEleMolla(ByVal n As String, ByVal ug As Boolean) As Fs2EleMolla
        If ug Then
            For i As Integer = 0 To m_ele_molla.Count - 1
                ' Returns the first match in list order, or Nothing when none matches.
                If m_ele_molla(i).Nome = n Then
                    Return m_ele_molla(i)
                End If
            Next
        Else
            For i As Integer = 0 To m_ele_molla.Count - 1
                ' String.Contains is ordinal and case-sensitive. The first spring whose name
                ' contains n is returned.
                If m_ele_molla(i).Nome.Contains(n) Then
                    Return m_ele_molla(i)
                End If
            Next
        End If
        Return Nothing
    End Function

#End Region

#Region "Metodi gestione elementi asta"
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento asta al modello strutturale.
    ''' </summary>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAsta() As Fs2EleAsta
        Dim fdsmol As New Fs2EleAsta()
        m_ele_asta.Add(fdsmol)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsmol.Id = m_idele
        m_ele.Add(fdsmol)
        AggiungiEleAsta = fdsmol
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento asta al modello strutturale, 
    ''' assegnando i nodi.
    ''' </summary>
    ''' <param name="inod0">Indice del nodo iniziale (terminale 0).</param>
    ''' <param name="inod1">Indice del nodo finale (terminale 1).</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAsta(ByVal inod0 As Integer, ByVal inod1 As Integer) As Fs2EleAsta
        ' Both node indices are evaluated before the bar is created, so a bad index adds nothing.
        Return AggiungiEleAsta(0.0R, 0.0R, String.Empty, m_nodi(inod0), m_nodi(inod1))
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento asta al modello strutturale, 
    ''' assegnando i nodi.
    ''' </summary>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAsta(ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo) As Fs2EleAsta
        Return AggiungiEleAsta(0.0R, 0.0R, String.Empty, nod0, nod1)
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento asta al modello strutturale, 
    ''' assegnando i nodi e le caratteristiche proprie del materiale.
    ''' </summary>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento asta.</param>
    ''' <param name="inod0">Indice del nodo iniziale (terminale 0).</param>
    ''' <param name="inod1">Indice del nodo finale (terminale 1).</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAsta(ByVal model As Double, ByVal area As Double, ByVal inod0 As Integer, ByVal inod1 As Integer) As Fs2EleAsta
        Return AggiungiEleAsta(model, area, String.Empty, m_nodi(inod0), m_nodi(inod1))
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento asta al modello strutturale, 
    ''' assegnando i nodi e le caratteristiche proprie del materiale.
    ''' </summary>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento asta.</param>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAsta(ByVal model As Double, ByVal area As Double, ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo) As Fs2EleAsta
        Return AggiungiEleAsta(model, area, String.Empty, nod0, nod1)
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento asta al modello strutturale, 
    ''' assegnando i nodi e le caratteristiche proprie del materiale.
    ''' </summary>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento asta.</param>
    ''' <param name="n">Nome dell'elemento asta.</param>
    ''' <param name="inod0">Indice del nodo iniziale (terminale 0).</param>
    ''' <param name="inod1">Indice del nodo finale (terminale 1).</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAsta(ByVal model As Double, ByVal area As Double, ByVal n As String, ByVal inod0 As Integer, ByVal inod1 As Integer) As Fs2EleAsta
        Return AggiungiEleAsta(model, area, n, m_nodi(inod0), m_nodi(inod1))
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento asta al modello strutturale, 
    ''' assegnando i nodi e le caratteristiche proprie del materiale.
    ''' </summary>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento asta.</param>
    ''' <param name="n">Nome dell'elemento asta.</param>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAsta(ByVal model As Double, ByVal area As Double, ByVal n As String, ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo) As Fs2EleAsta
        Dim fdsmol As New Fs2EleAsta(model, area, n, nod0, nod1)
        m_ele_asta.Add(fdsmol)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsmol.Id = m_idele
        m_ele.Add(fdsmol)
        AggiungiEleAsta = fdsmol
    End Function
    ''' <summary>
    ''' Inserisce, a partire da una posizione fornita, un elemento asta al modello strutturale.
    ''' </summary>
    ''' <param name="ind">Posizione nell'elencno.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function InserisciEleAsta(ByVal ind As Integer) As Fs2EleAsta
        Return InserisciEleAsta(Nothing, Nothing, ind)
    End Function
    ''' <summary>
    ''' Inserisce, a partire da una posizione fornita, un elemento asta al modello strutturale,
    ''' assegnando i nodi.
    ''' </summary>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <param name="ind">Posizione nell'elencno.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function InserisciEleAsta(ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo, ByVal ind As Integer) As Fs2EleAsta
        Dim filsmol As New Fs2EleAsta()
        ' Nodes are set directly, and Nothing is accepted for either end.
        filsmol(0) = nod0
        filsmol(1) = nod1
        m_ele_asta.Insert(ind, filsmol)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        filsmol.Id = m_idele
        ' Appended for the same reason as the springs: the new Id is the highest, so m_ele stays
        ' in Id order.
        m_ele.Add(filsmol)
        InserisciEleAsta = filsmol
    End Function
    ''' <summary>
    ''' Elimina l'ultimo elemento asta inserito nel modello strutturale.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RimuoviEleAsta()
        ' The last bar by list position; an empty list throws.
        Dim ele As Fs2EleAsta = m_ele_asta(m_ele_asta.Count - 1)
        m_ele.Remove(ele)
        m_ele_asta.RemoveAt(m_ele_asta.Count - 1)
    End Sub
    ''' <summary>
    ''' Elimina l'elemento asta assegnato all'indice dato.
    ''' </summary>
    ''' <param name="ind">Indice dell'elemento da eliminare.</param>
    ''' <remarks></remarks>
    Public Sub EliminaEleAsta(ByVal ind As Integer)
        Dim ele As Fs2EleAsta = m_ele_asta(ind)
        m_ele.Remove(ele)
        m_ele_asta.RemoveAt(ind)
    End Sub
    ''' <summary>
    ''' Svuota l'elenco degli elementi asta.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SvuotaEleAsta()
        m_ele_asta.Clear()
        Me.RicostruisciElencoGlobale()
        ' Reset only when every element list is empty, as for springs.
        If Me.NumeroElementi <= 0 Then m_idele = 0
    End Sub

    ''' <summary>
    ''' Cerca, tra quelli presenti, l'elemento asta avente Id uguale a quello assegnato. 
    ''' </summary>
    ''' <param name="id">Id dell'elemento asta cercato.</param>
    ''' <returns>Se esiste, l'elemento asta richiesto.</returns>
    ''' <remarks></remarks>
    Public Function TrovaEleAsta(ByVal id As Integer) As Fs2EleAsta
        For i As Integer = 0 To m_ele_asta.Count - 1
            If m_ele_asta(i).Id = id Then Return m_ele_asta(i)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Cerca, tra quelli presenti, l'elemento asta avente nome uguale a quello fornito. 
    ''' </summary>
    ''' <param name="n">Nome dell'elemento asta cercato.</param>
    ''' <param name="ug">Se vero ricerca gli elementi asta aventi nome uguale a quella data; 
    ''' se falsa ricerca gli elementi asta il cui nome contiene quella data.</param>
    ''' <returns>Se esiste, il l'elemento asta richiesto.</returns>
    ''' <remarks></remarks>
    Public Function TrovaEleAsta(ByVal n As String, ByVal ug As Boolean) As Fs2EleAsta
        If ug Then
            For i As Integer = 0 To m_ele_asta.Count - 1
                If m_ele_asta(i).Nome = n Then
                    Return m_ele_asta(i)
                End If
            Next
        Else
            For i As Integer = 0 To m_ele_asta.Count - 1
                If m_ele_asta(i).Nome.Contains(n) Then
                    Return m_ele_asta(i)
                End If
            Next
        End If
        Return Nothing
    End Function

#End Region

#Region "Metodi gestione elementi trave"
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento trave al modello strutturale.
    ''' </summary>
    ''' <returns>Il riferimento all'istanza dell'elemento trave aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTrave() As Fs2EleTrave
        Dim fdsele As New Fs2EleTrave
        m_ele_trave.Add(fdsele)      'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsele.Id = m_idele
        m_ele.Add(fdsele)
        Return fdsele
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento trave al modello strutturale, 
    ''' assegnando i nodi.
    ''' </summary>
    ''' <param name="inod0">Indice del nodo iniziale (terminale 0).</param>
    ''' <param name="inod1">Indice del nodo finale (terminale 1).</param>
    ''' <returns>Il riferimento all'istanza dell'elemento trave aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTrave(ByVal inod0 As Integer, ByVal inod1 As Integer) As Fs2EleTrave
        ' A bad index throws before any beam exists.
        Return AggiungiEleTrave(0.0R, 0.0R, 0.0R, String.Empty, m_nodi(inod0), m_nodi(inod1))
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento trave al modello strutturale, 
    ''' assegnando i nodi.
    ''' </summary>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento trave aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTrave(ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo) As Fs2EleTrave
        Return AggiungiEleTrave(0.0R, 0.0R, 0.0R, String.Empty, nod0, nod1)
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento trave al modello strutturale, 
    ''' assegnando i nodi e le caratteristiche proprie del materiale.
    ''' </summary>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento trave.</param>
    ''' <param name="momj">Momento di inerzia della sezione dell'elemento trave.</param>
    ''' <param name="inod0">Indice del nodo iniziale (terminale 0).</param>
    ''' <param name="inod1">Indice del nodo finale (terminale 1).</param>
    ''' <returns>Il riferimento all'istanza dell'elemento trave aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTrave(ByVal model As Double, ByVal area As Double, ByVal momj As Double, _
        ByVal inod0 As Integer, ByVal inod1 As Integer) As Fs2EleTrave
        Return AggiungiEleTrave(model, area, momj, String.Empty, m_nodi(inod0), m_nodi(inod1))
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento trave al modello strutturale, 
    ''' assegnando i nodi e le caratteristiche proprie del materiale.
    ''' </summary>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento trave.</param>
    ''' <param name="momj">Momento di inerzia della sezione dell'elemento trave.</param>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento trave aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTrave(ByVal model As Double, ByVal area As Double, ByVal momj As Double, _
        ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo) As Fs2EleTrave
        Return AggiungiEleTrave(model, area, momj, String.Empty, nod0, nod1)
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento trave al modello strutturale, 
    ''' assegnando i nodi e le caratteristiche proprie del materiale.
    ''' </summary>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento trave.</param>
    ''' <param name="momj">Momento di inerzia della sezione dell'elemento trave.</param>
    ''' <param name="n">Nome dell'elemento trave.</param>
    ''' <param name="inod0">Indice del nodo iniziale (terminale 0).</param>
    ''' <param name="inod1">Indice del nodo finale (terminale 1).</param>
    ''' <returns>Il riferimento all'istanza dell'elemento trave aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTrave(ByVal model As Double, ByVal area As Double, ByVal momj As Double, _
        ByVal n As String, ByVal inod0 As Integer, ByVal inod1 As Integer) As Fs2EleTrave
        Return AggiungiEleTrave(model, area, momj, n, m_nodi(inod0), m_nodi(inod1))
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento trave al modello strutturale, 
    ''' assegnando i nodi e le caratteristiche proprie del materiale.
    ''' </summary>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento trave.</param>
    ''' <param name="momj">Momento di inerzia della sezione dell'elemento trave.</param>
    ''' <param name="n">Nome dell'elemento trave.</param>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento trave aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTrave(ByVal model As Double, ByVal area As Double, ByVal momj As Double, _
        ByVal n As String, ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo) As Fs2EleTrave
        Dim fdsele As New Fs2EleTrave(model, area, momj, n, nod0, nod1)
        m_ele_trave.Add(fdsele)      'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsele.Id = m_idele
        m_ele.Add(fdsele)
        Return fdsele
    End Function
    ''' <summary>
    ''' Inserisce, a partire da una posizione fornita, un elemento trave al modello strutturale.
    ''' </summary>
    ''' <param name="ind">Posizione nell'elencno.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento trave aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function InserisciEleTrave(ByVal ind As Integer) As Fs2EleTrave
        Return InserisciEleTrave(Nothing, Nothing, ind)
    End Function
    ''' <summary>
    ''' Inserisce, a partire da una posizione fornita, un elemento trave al modello strutturale,
    ''' assegnando i nodi.
    ''' </summary>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <param name="ind">Posizione nell'elencno.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento trave aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function InserisciEleTrave(ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo, ByVal ind As Integer) As Fs2EleTrave
        Dim filsele As New Fs2EleTrave()
        filsele(0) = nod0
        filsele(1) = nod1
        ' ind runs from 0 to Count; later beams move up one position.
        m_ele_trave.Insert(ind, filsele)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        filsele.Id = m_idele
        ' Appended: the highest Id keeps m_ele sorted.
        m_ele.Add(filsele)
        InserisciEleTrave = filsele
    End Function
    ''' <summary>
    ''' Elimina l'ultimo elemento trave inserito nel modello strutturale.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RimuoviEleTrave()
        Dim ele As Fs2EleTrave = m_ele_trave(m_ele_trave.Count - 1)
        m_ele.Remove(ele)
        m_ele_trave.RemoveAt(m_ele_trave.Count - 1)
    End Sub
    ''' <summary>
    ''' Elimina l'elemento trave assegnato all'indice dato.
    ''' </summary>
    ''' <param name="ind">Indice dell'elemento da eliminare.</param>
    ''' <remarks></remarks>
    Public Sub EliminaEleTrave(ByVal ind As Integer)
        Dim ele As Fs2EleTrave = m_ele_trave(ind)
        m_ele.Remove(ele)
        m_ele_trave.RemoveAt(ind)
    End Sub
    ''' <summary>
    ''' Svuota l'elenco degli elementi trave.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SvuotaEleTrave()
        m_ele_trave.Clear()
        Me.RicostruisciElencoGlobale()
        ' Reset only when no element of any type remains.
        If Me.NumeroElementi <= 0 Then m_idele = 0
    End Sub
    ''' <summary>
    ''' Cerca, tra quelli presenti, l'elemento trave avente Id uguale a quello assegnato. 
    ''' </summary>
    ''' <param name="id">Id dell'elemento trave cercato.</param>
    ''' <returns>Il riferimento all'elemento trave trovato; <c>Nothing</c> se non è stato trovato alcun elemento con <c>id</c> richiesto.</returns>
    ''' <remarks></remarks>
    Public Function TrovaEleTrave(ByVal id As Integer) As Fs2EleTrave
        For i As Integer = 0 To m_ele_trave.Count - 1
            If m_ele_trave(i).Id = id Then Return m_ele_trave(i)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Cerca, tra quelli presenti, l'elemento trave avente nome uguale a quello fornito. 
    ''' </summary>
    ''' <param name="n">Nome dell'elemento trave cercato.</param>
    ''' <param name="ug">Se vero ricerca gli elementi trave aventi nome uguale a quella data; 
    ''' se falsa ricerca gli elementi trave il cui nome contiene quella data.</param>
    ''' <returns>Il riferimento all'elemento trave trovato; <c>Nothing</c> se non è stato trovato alcun elemento con il nome richiesto.</returns>
    ''' <remarks></remarks>
    Public Function TrovaEleTrave(ByVal n As String, ByVal ug As Boolean) As Fs2EleTrave
        If ug Then
            For i As Integer = 0 To m_ele_trave.Count - 1
                If m_ele_trave(i).Nome = n Then
                    Return m_ele_trave(i)
                End If
            Next
        Else
            For i As Integer = 0 To m_ele_trave.Count - 1
                If m_ele_trave(i).Nome.Contains(n) Then
                    Return m_ele_trave(i)
                End If
            Next
        End If
        Return Nothing
    End Function


#End Region

#Region "Metodi gestione elementi trave winkler"
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento trave Winkler al modello strutturale.
    ''' </summary>
    ''' <returns>Il riferimento all'istanza dell'elemento aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTraveWinkler() As Fs2EleTraveWinkler
        Dim fdsele As New Fs2EleTraveWinkler
        m_ele_trwnk.Add(fdsele)      'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsele.Id = m_idele
        m_ele.Add(fdsele)
        Return fdsele
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento trave Winkler al modello strutturale, 
    ''' assegnando i nodi.
    ''' </summary>
    ''' <param name="inod0">Indice del nodo iniziale (terminale 0).</param>
    ''' <param name="inod1">Indice del nodo finale (terminale 1).</param>
    ''' <returns>Il riferimento all'istanza dell'elemento aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTraveWinkler(ByVal inod0 As Integer, ByVal inod1 As Integer) As Fs2EleTraveWinkler
        Return Me.AggiungiEleTraveWinkler(0.0R, 0.0R, 0.0R, 0.0R, 0.0R, String.Empty, m_nodi(inod0), m_nodi(inod1))
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento trave Winkler al modello strutturale, 
    ''' assegnando i nodi.
    ''' </summary>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTraveWinkler(ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo) As Fs2EleTraveWinkler
        Return AggiungiEleTraveWinkler(0.0R, 0.0R, 0.0R, 0.0R, 0.0R, String.Empty, nod0, nod1)
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento trave Winkler al modello strutturale, 
    ''' assegnando i nodi e le caratteristiche proprie del materiale.
    ''' </summary>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento.</param>
    ''' <param name="momj">Momento di inerzia della sezione dell'elemento.</param>
    ''' <param name="mkx">Costante elastica nella direzione x del suolo.</param>
    ''' <param name="mky">Costante elastica nella direzione y del suolo.</param>
    ''' <param name="inod0">Indice del nodo iniziale (terminale 0).</param>
    ''' <param name="inod1">Indice del nodo finale (terminale 1).</param>
    ''' <returns>Il riferimento all'istanza dell'elemento aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTraveWinkler(ByVal model As Double, ByVal area As Double, ByVal momj As Double, _
                                      ByVal mkx As Double, ByVal mky As Double, _
                                      ByVal inod0 As Integer, ByVal inod1 As Integer) As Fs2EleTraveWinkler
        Return Me.AggiungiEleTraveWinkler(model, area, momj, mkx, mky, String.Empty, m_nodi(inod0), m_nodi(inod1))
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento trave Winkler al modello strutturale, 
    ''' assegnando i nodi e le caratteristiche proprie del materiale.
    ''' </summary>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento.</param>
    ''' <param name="momj">Momento di inerzia della sezione dell'elemento.</param>
    ''' <param name="mkx">Costante elastica nella direzione x del suolo.</param>
    ''' <param name="mky">Costante elastica nella direzione y del suolo.</param>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTraveWinkler(ByVal model As Double, ByVal area As Double, ByVal momj As Double, _
                                      ByVal mkx As Double, ByVal mky As Double, _
                                      ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo) As Fs2EleTraveWinkler
        Return Me.AggiungiEleTraveWinkler(model, area, momj, mkx, mky, String.Empty, nod0, nod1)
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento trave Winkler al modello strutturale, 
    ''' assegnando i nodi e le caratteristiche proprie del materiale.
    ''' </summary>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento.</param>
    ''' <param name="momj">Momento di inerzia della sezione dell'elemento.</param>
    ''' <param name="mkx">Costante elastica nella direzione x del suolo.</param>
    ''' <param name="mky">Costante elastica nella direzione y del suolo.</param>
    ''' <param name="n">Nome dell'elemento.</param>
    ''' <param name="inod0">Indice del nodo iniziale (terminale 0).</param>
    ''' <param name="inod1">Indice del nodo finale (terminale 1).</param>
    ''' <returns>Il riferimento all'istanza dell'elemento aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTraveWinkler(ByVal model As Double, ByVal area As Double, ByVal momj As Double, _
                                      ByVal mkx As Double, ByVal mky As Double, ByVal n As String, _
                                      ByVal inod0 As Integer, ByVal inod1 As Integer) As Fs2EleTraveWinkler
        Return Me.AggiungiEleTraveWinkler(model, area, momj, mkx, mky, n, m_nodi(inod0), m_nodi(inod1))
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento trave Winkler al modello strutturale, 
    ''' assegnando i nodi e le caratteristiche proprie del materiale.
    ''' </summary>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento.</param>
    ''' <param name="momj">Momento di inerzia della sezione dell'elemento.</param>
    ''' <param name="mkx">Costante elastica nella direzione x del suolo.</param>
    ''' <param name="mky">Costante elastica nella direzione y del suolo.</param>
    ''' <param name="n">Nome dell'elemento.</param>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleTraveWinkler(ByVal model As Double, ByVal area As Double, ByVal momj As Double, _
                                      ByVal mkx As Double, ByVal mky As Double, ByVal n As String, _
                                      ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo) As Fs2EleTraveWinkler
        Dim fdsele As New Fs2EleTraveWinkler(model, area, momj, mkx, mky, n, nod0, nod1)
        m_ele_trwnk.Add(fdsele)      'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsele.Id = m_idele
        m_ele.Add(fdsele)
        Return fdsele
    End Function
    ''' <summary>
    ''' Inserisce, a partire da una posizione fornita, un elemento trave Winkler al modello strutturale.
    ''' </summary>
    ''' <param name="ind">Posizione nell'elencno.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function InserisciEleTraveWinkler(ByVal ind As Integer) As Fs2EleTraveWinkler
        Return InserisciEleTraveWinkler(Nothing, Nothing, ind)
    End Function
    ''' <summary>
    ''' Inserisce, a partire da una posizione fornita, un elemento trave Winkler al modello strutturale,
    ''' assegnando i nodi.
    ''' </summary>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <param name="ind">Posizione nell'elencno.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function InserisciEleTraveWinkler(ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo, ByVal ind As Integer) As Fs2EleTraveWinkler
        Dim filsele As New Fs2EleTraveWinkler
        filsele(0) = nod0
        filsele(1) = nod1
        ' Insert position applies to the Winkler list only.
        m_ele_trwnk.Insert(ind, filsele)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        filsele.Id = m_idele
        ' Appended: the highest Id keeps m_ele sorted.
        m_ele.Add(filsele)
        InserisciEleTraveWinkler = filsele
    End Function
    ''' <summary>
    ''' Elimina l'ultimo elemento trave Winkler inserito nel modello strutturale.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RimuoviEleTraveWinkler()
        Dim ele As Fs2EleTraveWinkler = m_ele_trwnk(m_ele_trwnk.Count - 1)
        m_ele.Remove(ele)
        m_ele_trwnk.RemoveAt(m_ele_trwnk.Count - 1)
    End Sub
    ''' <summary>
    ''' Elimina l'elemento trave Winkler assegnato all'indice dato.
    ''' </summary>
    ''' <param name="ind">Indice dell'elemento da eliminare.</param>
    ''' <remarks></remarks>
    Public Sub EliminaEleTraveWinkler(ByVal ind As Integer)
        Dim ele As Fs2EleTraveWinkler = m_ele_trwnk(ind)
        m_ele.Remove(ele)
        m_ele_trwnk.RemoveAt(ind)
    End Sub
    ''' <summary>
    ''' Svuota l'elenco degli elementi trave Winkler.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SvuotaEleTraveWinkler()
        m_ele_trwnk.Clear()
        Me.RicostruisciElencoGlobale()
        ' Reset only when no element of any type remains.
        If Me.NumeroElementi <= 0 Then m_idele = 0
    End Sub
    ''' <summary>
    ''' Cerca, tra quelli presenti, l'elemento trave Winkler avente Id uguale a quello assegnato. 
    ''' </summary>
    ''' <param name="id">Id dell'elemento cercato.</param>
    ''' <returns>Il riferimento all'elemento trovato; <c>Nothing</c> se non è stato trovato alcun elemento con <c>id</c> richiesto.</returns>
    ''' <remarks></remarks>
    Public Function TrovaEleTraveWinkler(ByVal id As Integer) As Fs2EleTraveWinkler
        For i As Integer = 0 To m_ele_trwnk.Count - 1
            If m_ele_trwnk(i).Id = id Then Return m_ele_trwnk(i)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Cerca, tra quelli presenti, l'elemento trave Winkler avente nome uguale a quello fornito. 
    ''' </summary>
    ''' <param name="n">Nome dell'elemento cercato.</param>
    ''' <param name="ug">Se vero ricerca gli elementi aventi nome uguale a quella data; 
    ''' se falsa ricerca gli elementi il cui nome contiene quella data.</param>
    ''' <returns>Il riferimento all'elemento trovato; <c>Nothing</c> se non è stato trovato alcun elemento con il nome richiesto.</returns>
    ''' <remarks></remarks>
    Public Function TrovaEleTraveWinkler(ByVal n As String, ByVal ug As Boolean) As Fs2EleTraveWinkler
        If ug Then
            For i As Integer = 0 To m_ele_trwnk.Count - 1
                If m_ele_trwnk(i).Nome = n Then
                    Return m_ele_trwnk(i)
                End If
            Next
        Else
            For i As Integer = 0 To m_ele_trwnk.Count - 1
                If m_ele_trwnk(i).Nome.Contains(n) Then
                    Return m_ele_trwnk(i)
                End If
            Next
        End If
        Return Nothing
    End Function


#End Region

#Region "Metodi gestione elementi molla non lineare"
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla non lineare al modello strutturale.
    ''' </summary>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMollaNonLin() As Fs2EleMollaNonLin
        Dim fdsmol As New Fs2EleMollaNonLin()
        m_ele_molla_nl.Add(fdsmol)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsmol.Id = m_idele
        m_ele.Add(fdsmol)
        Return fdsmol
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla non lineare al modello strutturale, 
    ''' assegnando il nodo indicato dall'indice.
    ''' </summary>
    ''' <param name="inod">Indice del nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMollaNonLin(ByVal inod As Integer) As Fs2EleMollaNonLin
        ' The node index is evaluated first, so a bad index adds nothing.
        Return AggiungiEleMollaNonLin(Nothing, 0.0R, Nothing, 0.0R, Nothing, 0.0R, String.Empty, m_nodi(inod))
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla non lineare al modello strutturale.
    ''' </summary>
    ''' <param name="nod">Nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMollaNonLin(ByVal nod As Fs2Nodo) As Fs2EleMollaNonLin
        Return AggiungiEleMollaNonLin(Nothing, 0.0R, Nothing, 0.0R, Nothing, 0.0R, String.Empty, nod)
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla non lineare al modello strutturale, 
    ''' assegnando la legge della rigidezza e la rigidezza.
    ''' </summary>
    ''' <param name="ltx">Legge il legame costitutivo traslazionale x della molla.</param>
    ''' <param name="ktx">Rigidezza traslazionale x della molla.</param>
    ''' <param name="lty">Legge il legame costitutivo traslazionale y della molla.</param>
    ''' <param name="kty">Rigidezza traslazionale y della molla.</param>
    ''' <param name="lrz">Legge il legame costitutivo rotazionale z della molla.</param>
    ''' <param name="krz">Rigidezza rotazionale z della molla.</param>
    ''' <param name="inod">Indice del nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMollaNonLin(ByVal ltx As MatFunLineaSpezzata, ByVal ktx As Double,
                                           ByVal lty As MatFunLineaSpezzata, ByVal kty As Double,
                                           ByVal lrz As MatFunLineaSpezzata, ByVal krz As Double, ByVal inod As Integer) As Fs2EleMollaNonLin
        Return AggiungiEleMollaNonLin(ltx, ktx, lty, kty, lrz, krz, String.Empty, m_nodi(inod))
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla non lineare al modello strutturale, 
    ''' assegnando la legge della rigidezza e la rigidezza.
    ''' </summary>
    ''' <param name="ltx">Legge il legame costitutivo traslazionale x della molla.</param>
    ''' <param name="ktx">Rigidezza traslazionale x della molla.</param>
    ''' <param name="lty">Legge il legame costitutivo traslazionale y della molla.</param>
    ''' <param name="kty">Rigidezza traslazionale y della molla.</param>
    ''' <param name="lrz">Legge il legame costitutivo rotazionale z della molla.</param>
    ''' <param name="krz">Rigidezza rotazionale z della molla.</param>
    ''' <param name="nod">Nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMollaNonLin(ByVal ltx As MatFunLineaSpezzata, ByVal ktx As Double,
                                           ByVal lty As MatFunLineaSpezzata, ByVal kty As Double,
                                           ByVal lrz As MatFunLineaSpezzata, ByVal krz As Double, ByVal nod As Fs2Nodo) As Fs2EleMollaNonLin
        Return AggiungiEleMollaNonLin(ltx, ktx, lty, kty, lrz, krz, String.Empty, nod)
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla non lineare al modello strutturale, 
    ''' assegnando la legge della rigidezza e la rigidezza e il nome.
    ''' </summary>
    ''' <param name="ltx">Legge il legame costitutivo traslazionale x della molla.</param>
    ''' <param name="ktx">Rigidezza traslazionale x della molla.</param>
    ''' <param name="lty">Legge il legame costitutivo traslazionale y della molla.</param>
    ''' <param name="kty">Rigidezza traslazionale y della molla.</param>
    ''' <param name="lrz">Legge il legame costitutivo rotazionale z della molla.</param>
    ''' <param name="krz">Rigidezza rotazionale z della molla.</param>
    ''' <param name="n">Nome dell'elemento da aggiungere.</param>
    ''' <param name="inod">Indice del nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMollaNonLin(ByVal ltx As MatFunLineaSpezzata, ByVal ktx As Double,
                                           ByVal lty As MatFunLineaSpezzata, ByVal kty As Double,
                                           ByVal lrz As MatFunLineaSpezzata, ByVal krz As Double,
                                           ByVal n As String, ByVal inod As Integer) As Fs2EleMollaNonLin
        Return AggiungiEleMollaNonLin(ltx, ktx, lty, kty, lrz, krz, n, m_nodi(inod))
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla non lineare al modello strutturale, 
    ''' assegnando la legge della rigidezza e la rigidezza e il nome.
    ''' </summary>
    ''' <param name="ltx">Legge il legame costitutivo traslazionale x della molla.</param>
    ''' <param name="ktx">Rigidezza traslazionale x della molla.</param>
    ''' <param name="lty">Legge il legame costitutivo traslazionale y della molla.</param>
    ''' <param name="kty">Rigidezza traslazionale y della molla.</param>
    ''' <param name="lrz">Legge il legame costitutivo rotazionale z della molla.</param>
    ''' <param name="krz">Rigidezza rotazionale z della molla.</param>
    ''' <param name="n">Nome dell'elemento da aggiungere.</param>
    ''' <param name="nod">Nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMollaNonLin(ByVal ltx As MatFunLineaSpezzata, ByVal ktx As Double,
                                           ByVal lty As MatFunLineaSpezzata, ByVal kty As Double,
                                           ByVal lrz As MatFunLineaSpezzata, ByVal krz As Double,
                                           ByVal n As String, ByVal nod As Fs2Nodo) As Fs2EleMollaNonLin
        Dim fdsmol As New Fs2EleMollaNonLin(ltx, ktx, lty, kty, lrz, krz, n, nod)
        m_ele_molla_nl.Add(fdsmol)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsmol.Id = m_idele
        m_ele.Add(fdsmol)
        Return fdsmol
    End Function
    ''' <summary>
    ''' Inserisce, a partire da una posizione fornita, un elemento molla non lineare al modello strutturale.
    ''' </summary>
    ''' <param name="ind">Posizione nell'elencno.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function InserisciEleMollaNonLin(ByVal ind As Integer) As Fs2EleMollaNonLin
        Return InserisciEleMollaNonLin(Nothing, ind)
    End Function
    ''' <summary>
    ''' Inserisce, a partire da una posizione fornita, un elemento molla non lineare al modello strutturale,
    ''' assegnando il nodo.
    ''' </summary>
    ''' <param name="nod">Nodo da assegnare all'elemento molla.</param>
    ''' <param name="ind">Posizione nell'elencno.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function InserisciEleMollaNonLin(ByVal nod As Fs2Nodo, ByVal ind As Integer) As Fs2EleMollaNonLin
        Dim filsmol As New Fs2EleMollaNonLin()
        filsmol(0) = nod
        m_ele_molla_nl.Insert(ind, filsmol)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        filsmol.Id = m_idele
        ' Appended: the highest Id keeps m_ele sorted.
        m_ele.Add(filsmol)
        Return filsmol
    End Function
    ''' <summary>
    ''' Elimina l'ultimo elemento molla non lineare inserito nel modello strutturale.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RimuoviEleMollaNonLin()
        Dim ele As Fs2EleMollaNonLin = m_ele_molla_nl(m_ele_molla_nl.Count - 1)
        m_ele.Remove(ele)
        m_ele_molla_nl.RemoveAt(m_ele_molla_nl.Count - 1)
    End Sub
    ''' <summary>
    ''' Elimina l'elemento molla non lineare assegnato all'indice dato. 
    ''' </summary>
    ''' <param name="ind">Indice dell'elemento da eliminare.</param>
    ''' <remarks></remarks>
    Public Sub EliminaEleMollaNonLin(ByVal ind As Integer)
        Dim ele As Fs2EleMollaNonLin = m_ele_molla_nl(ind)
        m_ele.Remove(ele)
        m_ele_molla_nl.RemoveAt(ind)
    End Sub
    ''' <summary>
    ''' Svuota l'elenco degli elementi molla non lineari.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SvuotaEleMollaNonLin()
        m_ele_molla_nl.Clear()
        Me.RicostruisciElencoGlobale()
        ' Reset only when no element of any type remains.
        If Me.NumeroElementi <= 0 Then m_idele = 0
    End Sub
    ''' <summary>
    ''' Cerca, tra quelli presenti, l'elemento molla non lineare avente Id uguale a quello assegnato. 
    ''' </summary>
    ''' <param name="id">Id dell'elemento molla non lineare cercato.</param>
    ''' <returns>Se esiste, l'elemento molla non lineare richiesto.</returns>
    ''' <remarks></remarks>
    Public Function TrovaEleMollaNonLin(ByVal id As Integer) As Fs2EleMollaNonLin
        For i As Integer = 0 To m_ele_molla_nl.Count - 1
            If m_ele_molla_nl(i).Id = id Then Return m_ele_molla_nl(i)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Cerca, tra quelli presenti, l'elemento molla non lineare avente nome uguale a quello fornito. 
    ''' </summary>
    ''' <param name="n">Nome dell'elemento molla non lineare cercato.</param>
    ''' <param name="ug">Se vero ricerca gli elementi molla non lineari aventi nome uguale a quella data; 
    ''' se falsa ricerca gli elementi molla non lineare il cui nome contiene quella data.</param>
    ''' <returns>Se esiste, il l'elemento molla non lineare richiesto.</returns>
    ''' <remarks></remarks>
    Public Function TrovaEleMollaNonLin(ByVal n As String, ByVal ug As Boolean) As Fs2EleMollaNonLin
        If ug Then
            For i As Integer = 0 To m_ele_molla_nl.Count - 1
                If m_ele_molla_nl(i).Nome = n Then
                    Return m_ele_molla_nl(i)
                End If
            Next
        Else
            For i As Integer = 0 To m_ele_molla_nl.Count - 1
                If m_ele_molla_nl(i).Nome.Contains(n) Then
                    Return m_ele_molla_nl(i)
                End If
            Next
        End If
        Return Nothing
    End Function

#End Region

#Region "Metodi gestione elementi biella non lineare"
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento asta non lineare al modello strutturale.
    ''' </summary>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAstaNonLin() As Fs2EleAstaNonLin
        Dim fdsele As New Fs2EleAstaNonLin()
        m_ele_asta_nl.Add(fdsele)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsele.Id = m_idele
        m_ele.Add(fdsele)
        AggiungiEleAstaNonLin = fdsele
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento asta non lineare al modello strutturale, 
    ''' assegnando i nodi.
    ''' </summary>
    ''' <param name="inod0">Indice del nodo iniziale (terminale 0).</param>
    ''' <param name="inod1">Indice del nodo finale (terminale 1).</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAstaNonLin(ByVal inod0 As Integer, ByVal inod1 As Integer) As Fs2EleAstaNonLin
        Return AggiungiEleAstaNonLin(Nothing, 0.0R, 0.0R, String.Empty, m_nodi(inod0), m_nodi(inod1))
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento asta non lineare al modello strutturale, 
    ''' assegnando i nodi.
    ''' </summary>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAstaNonLin(ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo) As Fs2EleAstaNonLin
        Return AggiungiEleAstaNonLin(Nothing, 0.0R, 0.0R, String.Empty, nod0, nod1)
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento asta non lineare al modello strutturale, 
    ''' assegnando la legge del modulo e del materiale.
    ''' </summary>
    ''' <param name="len">Legge il legame costitutivo dell'elemento asta non lineare.</param>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento asta.</param>
    ''' <param name="inod0">Indice del nodo iniziale (terminale 0).</param>
    ''' <param name="inod1">Indice del nodo finale (terminale 1).</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAstaNonLin(ByVal len As MatFunLineaSpezzata, ByVal model As Double, ByVal area As Double, ByVal inod0 As Integer, ByVal inod1 As Integer) As Fs2EleAstaNonLin
        Return AggiungiEleAstaNonLin(len, model, area, String.Empty, m_nodi(inod0), m_nodi(inod1))
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento asta non lineare al modello strutturale, 
    ''' assegnando la legge del modulo e del materiale.
    ''' </summary>
    ''' <param name="len">Legge il legame costitutivo dell'elemento asta non lineare.</param>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento asta.</param>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAstaNonLin(ByVal len As MatFunLineaSpezzata, ByVal model As Double, ByVal area As Double, ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo) As Fs2EleAstaNonLin
        Return AggiungiEleAstaNonLin(len, model, area, String.Empty, nod0, nod1)
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento asta non lineare al modello strutturale, 
    ''' assegnando la legge del modulo e del materiale.
    ''' </summary>
    ''' <param name="len">Legge il legame costitutivo dell'elemento asta non lineare.</param>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento asta.</param>
    ''' <param name="n">Nome dell'elemento asta.</param>
    ''' <param name="inod0">Indice del nodo iniziale (terminale 0).</param>
    ''' <param name="inod1">Indice del nodo finale (terminale 1).</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAstaNonLin(ByVal len As MatFunLineaSpezzata, ByVal model As Double, ByVal area As Double, ByVal n As String, ByVal inod0 As Integer, ByVal inod1 As Integer) As Fs2EleAstaNonLin
        Return AggiungiEleAstaNonLin(len, model, area, n, m_nodi(inod0), m_nodi(inod1))
    End Function
    ''' <summary>
    ''' Aggiunge, in termini di lista, un elemento asta non lineare al modello strutturale, 
    ''' assegnando la legge del modulo e del materiale.
    ''' </summary>
    ''' <param name="len">Legge il legame costitutivo dell'elemento asta non lineare.</param>
    ''' <param name="model">Costante elastica del materiale.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento asta.</param>
    ''' <param name="n">Nome dell'elemento asta.</param>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAstaNonLin(ByVal len As MatFunLineaSpezzata, ByVal model As Double, ByVal area As Double, ByVal n As String, ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo) As Fs2EleAstaNonLin
        Dim fdsele As New Fs2EleAstaNonLin(len, model, area, n, nod0, nod1)
        m_ele_asta_nl.Add(fdsele)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsele.Id = m_idele
        m_ele.Add(fdsele)
        AggiungiEleAstaNonLin = fdsele
    End Function
    ''' <summary>
    ''' Inserisce, a partire da una posizione fornita, un elemento asta non lineare al modello strutturale.
    ''' </summary>
    ''' <param name="ind">Posizione nell'elencno.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function InserisciEleAstaNonLin(ByVal ind As Integer) As Fs2EleAstaNonLin
        Return InserisciEleAstaNonLin(Nothing, Nothing, ind)
    End Function
    ''' <summary>
    ''' Inserisce, a partire da una posizione fornita, un elemento asta non lineare al modello strutturale,
    ''' assegnando i nodi.
    ''' </summary>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <param name="ind">Posizione nell'elencno.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function InserisciEleAstaNonLin(ByVal nod0 As Fs2Nodo, ByVal nod1 As Fs2Nodo, ByVal ind As Integer) As Fs2EleAstaNonLin
        Dim filsele As New Fs2EleAstaNonLin()
        filsele(0) = nod0
        filsele(1) = nod1
        m_ele_asta_nl.Insert(ind, filsele)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        filsele.Id = m_idele
        ' Appended: the highest Id keeps m_ele sorted.
        m_ele.Add(filsele)
        InserisciEleAstaNonLin = filsele
    End Function
    ''' <summary>
    ''' Elimina l'ultimo elemento asta non lineare inserito nel modello strutturale.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RimuoviEleAstaNonLin()
        Dim ele As Fs2EleAstaNonLin = m_ele_asta_nl(m_ele_asta_nl.Count - 1)
        m_ele.Remove(ele)
        m_ele_asta_nl.RemoveAt(m_ele_asta_nl.Count - 1)
    End Sub
    ''' <summary>
    ''' Elimina l'elemento asta non lineare assegnato all'indice dato.
    ''' </summary>
    ''' <param name="ind">Indice dell'elemento da eliminare.</param>
    ''' <remarks></remarks>
    Public Sub EliminaEleAstaNonLin(ByVal ind As Integer)
        Dim ele As Fs2EleAstaNonLin = m_ele_asta_nl(ind)
        m_ele.Remove(ele)
        m_ele_asta_nl.RemoveAt(ind)
    End Sub
    ''' <summary>
    ''' Svuota l'elenco degli elementi asta non lineari.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SvuotaEleAstaNonLin()
        m_ele_asta_nl.Clear()
        Me.RicostruisciElencoGlobale()
        ' Reset only when no element of any type remains.
        If Me.NumeroElementi <= 0 Then m_idele = 0
    End Sub
    ''' <summary>
    ''' Cerca, tra quelli presenti, l'elemento asta non lineare avente Id uguale a quello assegnato. 
    ''' </summary>
    ''' <param name="id">Id dell'elemento asta non lineare cercato.</param>
    ''' <returns>Se esiste, l'elemento asta non lineare richiesto.</returns>
    ''' <remarks></remarks>
    Public Function TrovaEleAstaNonLin(ByVal id As Integer) As Fs2EleAstaNonLin
        For i As Integer = 0 To m_ele_asta_nl.Count - 1
            If m_ele_asta_nl(i).Id = id Then Return m_ele_asta_nl(i)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Cerca, tra quelli presenti, l'elemento asta non lineare avente nome uguale a quello fornito. 
    ''' </summary>
    ''' <param name="n">Nome dell'elemento asta non lineare cercato.</param>
    ''' <param name="ug">Se vero ricerca gli elementi asta non lineari aventi nome uguale a quella data; 
    ''' se falsa ricerca gli elementi asta non lineare il cui nome contiene quella data.</param>
    ''' <returns>Se esiste, il l'elemento asta non lineare richiesto.</returns>
    ''' <remarks></remarks>
    Public Function TrovaEleAstaNonLin(ByVal n As String, ByVal ug As Boolean) As Fs2EleAstaNonLin
        If ug Then
            For i As Integer = 0 To m_ele_asta_nl.Count - 1
                If m_ele_asta_nl(i).Nome = n Then
                    Return m_ele_asta_nl(i)
                End If
            Next
        Else
            For i As Integer = 0 To m_ele_asta_nl.Count - 1
                If m_ele_asta_nl(i).Nome.Contains(n) Then
                    Return m_ele_asta_nl(i)
                End If
            Next
        End If
        Return Nothing
    End Function

#End Region

#Region "Metodi di gestione speciali"
    ''' <summary>
    ''' Svuota completamente il modello strutturale: nodi ed elementi.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Svuota()
        ' New lists replace the old ones. Element node slots are not emptied as in SvuotaNodi,
        ' since the elements are dropped too. Both counters return to 0.
        m_nodi = New List(Of Fs2Nodo)
        m_ele_molla = New List(Of Fs2EleMolla)
        m_ele_asta = New List(Of Fs2EleAsta)
        m_ele_trave = New List(Of Fs2EleTrave)
        m_ele_trwnk = New List(Of Fs2EleTraveWinkler)
        m_ele_molla_nl = New List(Of Fs2EleMollaNonLin)
        m_ele_asta_nl = New List(Of Fs2EleAstaNonLin)
        m_ele = New List(Of Fs2Elemento)
        m_idnod = 0
        m_idele = 0
    End Sub
    ''' <summary>
    ''' Svuota le azioni applicate al modello FEM (oggetto <c>Fs2Modello</c>).
    ''' </summary>
    ''' <param name="anapp">Se vero svuota le azioni nodali applicate (forze nodali).</param>
    ''' <param name="cnapp">Se vero svuota i cedimenti nodali applicati.</param>
    ''' <param name="feapp">Se vero svuota le forze equivalenti applicate (carichi di piano).</param>
    ''' <param name="diapp">Se vero svuota gli spostamenti intrinseci della molle applicati.</param>
    ''' <remarks></remarks>
    Public Sub SvuotaAzioni(ByVal anapp As Boolean, ByVal cnapp As Boolean, ByVal feapp As Boolean, ByVal diapp As Boolean)
        ' The four flags act independently; a False flag leaves that kind of action untouched.
        If anapp Then  'Svuota le azioni nodali
            For i As Integer = 0 To m_nodi.Count - 1
                m_nodi(i).SvuotaForze()
            Next
        End If
        If cnapp Then  'Svuota i cedimenti nodali
            For i As Integer = 0 To m_nodi.Count - 1
                m_nodi(i).CedimentoImpostoTx = 0.0R
                m_nodi(i).CedimentoImpostoTy = 0.0R
                m_nodi(i).RotazioneImpostaRz = 0.0R
            Next
        End If
        ' Covers beam and Winkler beam distributed loads only; no other element type is touched by
        ' this flag.
        If feapp Then  'Svuota i carichi distribuiti di piano sugli elementi trave.
            For i As Integer = 0 To m_ele_trave.Count - 1
                m_ele_trave(i).SvuotaCarichiTrapeziX()
                m_ele_trave(i).SvuotaCarichiTrapeziY()
            Next
            For i As Integer = 0 To m_ele_trwnk.Count - 1
                m_ele_trwnk(i).SvuotaCarichiTrapeziX()
                m_ele_trwnk(i).SvuotaCarichiTrapeziY()
            Next
        End If
        ' Linear springs get their imposed displacements set to zero. Non-linear springs and bars
        ' get a NonLineareAvvia call instead. Linear bars and beams are not touched.
        If diapp Then  'Svuota gli spostamenti intrinseci della molle applicati.
            'molle lineari
            For i As Integer = 0 To m_ele_molla.Count - 1
                m_ele_molla(i).SpostImpDtX = 0.0R
                m_ele_molla(i).SpostImpDtY = 0.0R
                m_ele_molla(i).SpostImpDrZ = 0.0R
            Next
            'molle non lineari
            For i As Integer = 0 To m_ele_molla_nl.Count - 1
                m_ele_molla_nl(i).NonLineareAvvia()
            Next
            'bielle non lineari
            For i As Integer = 0 To m_ele_asta_nl.Count - 1
                m_ele_asta_nl(i).NonLineareAvvia()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Ridistribuisce numericamente gli Id dei nodi, 
    ''' iniziando dall'Id unitario.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RiassegnaIdNodi()
        RiassegnaIdNodi(1)
    End Sub
    ''' <summary>
    ''' Ridistribuisce numericamente gli Id dei nodi, iniziando dall'Id fornito.
    ''' </summary>
    ''' <param name="id0">Primo Id della sequenza.</param>
    ''' <remarks></remarks>
    Public Sub RiassegnaIdNodi(ByVal id0 As Integer)
        For i As Integer = 0 To m_nodi.Count - 1
            ' Node Ids follow list position. With id0 = 1, the node at position 0 gets 1 and the
            ' node at position 3 gets 4.
            m_nodi(i).Id = i + id0
        Next
        ' Example: id0 = 10 with 4 nodes gives 13. With no nodes it gives 9, so the next node
        ' added gets 10.
        m_idnod = id0 + m_nodi.Count - 1
    End Sub
    ''' <summary>
    ''' Ridistribuisce numericamente gli Id degli elementi, 
    ''' iniziando dall'Id unitario.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RiassegnaIdElementi()
        RiassegnaIdElementi(1)
    End Sub
    ''' <summary>
    ''' Ridistribuisce numericamente gli Id degli elementi, 
    ''' iniziando dall'Id fornito.
    ''' </summary>
    ''' <param name="id0">Primo Id della sequenza.</param>
    ''' <remarks></remarks>
    Public Sub RiassegnaIdElementi(ByVal id0 As Integer)
        ' Ids follow m_ele order, which is ascending Id across all types, not position in a typed
        ' list. Example: springs with Ids 1, 2, 3, then InserisciEleMolla(0) gives Id 4 at
        ' position 0. Renumbering from 1 keeps that spring at 4, since it is still last in m_ele.
        For i As Integer = 0 To m_ele.Count - 1
            m_ele(i).Id = i + id0
        Next
        ' The counter becomes the last Id handed out. Example: id0 = 1 with 6 elements gives 6.
        ' With no elements it becomes id0 - 1, so the next element added gets id0.
        m_idele = id0 + m_ele.Count - 1
    End Sub
    ''' <summary>
    ''' Legge gli indici dei nodi assegnati a ciascuno degli elementi
    ''' e li ritorna sotto forma di vettore di strutture <c>IndiciNodiElemento</c>.
    ''' </summary>
    ''' <returns>Il vettore degli indici.</returns>
    ''' <remarks></remarks>
    Private Function LeggiIndiciNodiElementi() As IList(Of Fs2.IndiciNodiElemento)
        Dim res As New List(Of Fs2.IndiciNodiElemento)
        ' This reads m_ele, not the typed lists, so record order is ascending element Id across
        ' all types. That is the order AssegnaIndiciNodiElementi expects after a rebuild.
        For i As Integer = 0 To m_ele.Count - 1
            res.Add(New Fs2.IndiciNodiElemento(m_ele(i), m_nodi))
        Next
        Return res
    End Function
    ''' <summary>
    ''' Assegna gli indici dei nodi a ciascuno degli elementi.
    ''' </summary>
    ''' <param name="ie">Il vettore degli indici, espressi sotto forma di strutture <c>IndiciNodiElemento</c>.</param>
    ''' <remarks></remarks>
    Private Sub AssegnaIndiciNodiElementi(ByVal ie As IList(Of Fs2.IndiciNodiElemento))
        ' Record i is paired with element i of the global list. When the counts differ, the extra
        ' records or elements are ignored, and elements past the end keep the node slots they
        ' already had. Example: 5 elements and 4 records give n = 3, so only elements 0 to 3 are
        ' set.
        Dim n As Integer = Math.Min(m_ele.Count - 1, ie.Count - 1)
        For i As Integer = 0 To n
            ' For each element, only the slots both sides have are set. A record with more indices
            ' than the element has nodes loses the extra ones.
            Dim m As Integer = Math.Min(m_ele(i).NumeroNodi - 1, ie(i).NumeroIndici - 1)
            For j As Integer = 0 To m
                ' An index outside 0 to Count - 1 leaves the slot empty instead of throwing. With
                ' 3 nodes, indices -1 and 3 both give Nothing.
                If ie(i)(j) >= 0 AndAlso ie(i)(j) < m_nodi.Count Then
                    m_ele(i)(j) = m_nodi(ie(i)(j))
                Else
                    m_ele(i)(j) = Nothing
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Ricostruisce l'elenco globale degli elementi, 
    ''' aggregando: molle, aste, travi, travi winkler, molle non lineari, aste non lineari.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RicostruisciElencoGlobale()
        ' Capacity is preset to the total count. A new list object replaces the old one rather
        ' than clearing it.
        m_ele = New List(Of Fs2Elemento)(m_ele_molla.Count + m_ele_asta.Count + _
                                              m_ele_trave.Count + m_ele_trwnk.Count + _
                                              m_ele_molla_nl.Count + m_ele_asta_nl.Count)
        For i As Integer = 0 To m_ele_molla.Count - 1 : m_ele.Add(m_ele_molla(i)) : Next
        For i As Integer = 0 To m_ele_asta.Count - 1 : m_ele.Add(m_ele_asta(i)) : Next
        For i As Integer = 0 To m_ele_trave.Count - 1 : m_ele.Add(m_ele_trave(i)) : Next
        For i As Integer = 0 To m_ele_trwnk.Count - 1 : m_ele.Add(m_ele_trwnk(i)) : Next
        For i As Integer = 0 To m_ele_molla_nl.Count - 1 : m_ele.Add(m_ele_molla_nl(i)) : Next
        For i As Integer = 0 To m_ele_asta_nl.Count - 1 : m_ele.Add(m_ele_asta_nl(i)) : Next
        ' The typed lists are concatenated type by type above. The sort then interleaves them by
        ' Id, so the result does not depend on which list an element came from.
        m_ele.Sort(New Fs2Elemento.ConfrontaPerIdCrescente())
    End Sub

#End Region

#Region "IErrAutoDiagnosi"
    ''' <summary>
    ''' Effettua tutti i controlli logici e geometrici del modello e
    ''' riporta gli eventuali errori riscontrati ad un ascoltatore <c>ErrAscoltaEccezione</c>.
    ''' </summary>
    ''' <returns>Il numero degli errori notificati.</returns>
    ''' <remarks></remarks>
    Public Function Controlla() As Integer Implements IErrAutoDiagnosi.Controlla
        ' A new listener is used each time, so the result counts only this call's errors.
        Dim aee As New ErrAscoltaEccezione(Nothing, False)
        Return Me.Controlla(aee)
    End Function
    ''' <summary>
    ''' Effettua tutti i controlli logici e geometrici del modello e
    ''' riporta all'aschotatore fornito gli eventuali errori riscontrati.
    ''' </summary>
    ''' <param name="aee">Ascoltatore degli errori da notificare.</param>
    ''' <returns>Il numero degli errori notificati.</returns>
    ''' <remarks></remarks>
    Public Function Controlla(ByVal aee As IErrAscoltatoreEsteso) As Integer Implements IErrAutoDiagnosi.Controlla
        ' The count is taken first, so the result is only the errors added by this call. Example:
        ' 2 errors already in the listener and 5 after the checks give 3.
        Dim ne As Integer = aee.NumeroErrori
        ' - Verifica che tutti i nodi siano utilizzati dagli elementi
        For i As Integer = 0 To m_nodi.Count - 1
            ' Each unused node is reported on its own, at level Serio.
            If Not Me.NodoUtilizzato(i) Then
                aee.Errore(String.Format("Nodo Id ""{0}"", Nome ""{1}"": nodo non utilizzato da alcun elemento.", m_nodi(i).Id, m_nodi(i).Nome), MideVan.Err.LivelloErrore.Serio)
            End If
        Next
        ' - Verifica che tutti i nodi abbiano coordinate diverse
        For i As Integer = 0 To m_nodi.Count - 2
            ' Each pair is checked once because j starts after i. Three nodes at one point give
            ' pairs (0,1), (0,2), (1,2), hence three reports. With fewer than two nodes the outer
            ' loop does not run. Cost is quadratic in the node count.
            For j As Integer = i + 1 To m_nodi.Count - 1
                If m_nodi(i).Coordinate = m_nodi(j).Coordinate Then
                    aee.Errore(String.Format("Nodo Id ""{0}"", Nome ""{1}"" e Nodo Id ""{2}"", Nome ""{3}"": coordinate coincidenti.", m_nodi(i).Id, m_nodi(i).Nome, m_nodi(j).Id, m_nodi(j).Nome), MideVan.Err.LivelloErrore.Serio)
                End If
            Next
        Next
        ' - Controlla ciascuno degli elementi
        For i As Integer = 0 To m_ele.Count - 1
            ' Element checks run in m_ele order, ascending Id, and report to the same listener.
            m_ele(i).Controlla(aee)
        Next
        Return aee.NumeroErrori - ne
    End Function
#End Region

#Region "Overrides Shadows"
    ''' <summary>
    ''' Uguaglianza generale.
    ''' </summary>
    ''' <param name="obj">Riferimento generico.</param>
    ''' <returns>True se sono uguali.</returns>
    ''' <remarks></remarks>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        'Controlla il tipo
        If obj Is Nothing Then Return False
        ' Only an Fs2Modello matches. The class is NotInheritable, so no subclass can pass this
        ' test.
        If Not (TypeOf obj Is Fs2Modello) Then Return False
        Dim x As Fs2Modello = CType(obj, Fs2Modello)

        'Controlla i contenuti
        If m_nodi.Count <> x.m_nodi.Count Then Return False
        ' Lists are compared position by position with the Shared Object.Equals, which handles
        ' Nothing before calling the item's own Equals. The same items in a different order
        ' compare unequal.
        For i As Integer = 0 To m_nodi.Count - 1
            If Not Equals(m_nodi(i), x.m_nodi(i)) Then Return False
        Next
        If m_ele_molla.Count <> x.m_ele_molla.Count Then Return False
        For i As Integer = 0 To m_ele_molla.Count - 1
            If Not Equals(m_ele_molla(i), x.m_ele_molla(i)) Then Return False
        Next
        If m_ele_asta.Count <> x.m_ele_asta.Count Then Return False
        For i As Integer = 0 To m_ele_asta.Count - 1
            If Not Equals(m_ele_asta(i), x.m_ele_asta(i)) Then Return False
        Next
        If m_ele_trave.Count <> x.m_ele_trave.Count Then Return False
        For i As Integer = 0 To m_ele_trave.Count - 1
            If Not Equals(m_ele_trave(i), x.m_ele_trave(i)) Then Return False
        Next
        If m_ele_trwnk.Count <> x.m_ele_trwnk.Count Then Return False
        For i As Integer = 0 To m_ele_trwnk.Count - 1
            If Not Equals(m_ele_trwnk(i), x.m_ele_trwnk(i)) Then Return False
        Next
        If m_ele_molla_nl.Count <> x.m_ele_molla_nl.Count Then Return False
        For i As Integer = 0 To m_ele_molla_nl.Count - 1
            If Not Equals(m_ele_molla_nl(i), x.m_ele_molla_nl(i)) Then Return False
        Next
        If m_ele_asta_nl.Count <> x.m_ele_asta_nl.Count Then Return False
        For i As Integer = 0 To m_ele_asta_nl.Count - 1
            If Not Equals(m_ele_asta_nl(i), x.m_ele_asta_nl(i)) Then Return False
        Next
        ' Counters are compared too: two models with identical nodes and elements but different
        ' last Ids are unequal. m_ele is not compared, being derived from the typed lists.
        If m_idnod <> x.m_idnod Then Return False
        If m_idele <> x.m_idele Then Return False
        Return True

    End Function

    ''' <summary>
    ''' Uguaglianza particolare.
    ''' </summary>
    ''' <param name="a">Riferimento generico.</param>
    ''' <param name="b">Riferimento generico.</param>
    ''' <returns>True se sono uguali.</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Operator =(ByVal a As Fs2Modello, ByVal b As Fs2Modello) As Boolean

        'Un riferimento nullo è uguale solo a un altro riferimento nullo
        If a Is Nothing Then Return b Is Nothing

        'Procede con il test di uguaglianza
        Return a.Equals(b)

    End Operator

    ''' <summary>
    ''' Disuguaglianza particolare.
    ''' </summary>
    ''' <param name="a">Riferimento generico.</param>
    ''' <param name="b">Riferimento generico.</param>
    ''' <returns>True se sono diversi.</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Operator <>(ByVal a As Fs2Modello, ByVal b As Fs2Modello) As Boolean

        ' Defined through =, so it shares that operator's handling of Nothing.
        Return Not (a = b)

    End Operator

#End Region

#Region "ICloneable"
    ''' <summary>
    ''' Implementazione di <c>ICloneable.Clone</c>, richiama <c>Me.Clone</c>.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CloneObject() As Object Implements ICloneable.Clone
        ' Reached only through ICloneable; it returns the same kind of copy as Clone.
        Return Me.Clone()
    End Function
    ''' <summary>
    ''' Clonazione polimorfica, ritorna un <c>Fs2Modello</c>.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As Fs2Modello
        ' A new model built by the copy constructor, so the lists and nodes are not shared with
        ' Me.
        Return New Fs2Modello(Me)
    End Function
#End Region

#Region "IXmlConvertibile"

    ''' <summary>
    ''' Version del namespace.
    ''' </summary>
    ''' <remarks></remarks>
    Private Const XML_VERSION As String = "1.0"

    ''' <summary>
    ''' Converte un Fs2Modello in xml.
    ''' </summary>
    ''' <param name="wrt">Direttore dell'output.</param>
    ''' <param name="ns_uri">Namespace uri.</param>
    ''' <remarks></remarks>
    Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml

        wrt.WriteStartElement("Fs2Modello", ns_uri)
        ' This must stay the first attribute: ConvertiDaXml reads versione with
        ' MoveToFirstAttribute and rejects the input otherwise.
        wrt.WriteAttributeString("versione", ns_uri, XML_VERSION)

        'Id contatori
        wrt.WriteAttributeString("idnod", ns_uri, XmlConvert.ToString(m_idnod))  'ultimo id utilizzato nei nodi
        ' The counters are saved as they stand, not recomputed from the Ids. After a load, new Ids
        ' therefore stay above every Id already issued, even when the highest-numbered items were
        ' removed before saving.
        wrt.WriteAttributeString("idele", ns_uri, XmlConvert.ToString(m_idele))  'ultimo id utilizzato negli elementi

        'Nodi
        XmlConv.XmlTCollectionSalva(wrt, ns_uri, m_nodi)

        'Elementi molla
        XmlConv.XmlTCollectionSalva(wrt, ns_uri, m_ele_molla)

        'Elementi asta
        XmlConv.XmlTCollectionSalva(wrt, ns_uri, m_ele_asta)

        'Elementi trave
        XmlConv.XmlTCollectionSalva(wrt, ns_uri, m_ele_trave)

        'Elementi trave su suolo Winkler
        XmlConv.XmlTCollectionSalva(wrt, ns_uri, m_ele_trwnk)

        'Elementi molla non lineare
        XmlConv.XmlTCollectionSalva(wrt, ns_uri, m_ele_molla_nl)

        'Elementi asta non lineare
        XmlConv.XmlTCollectionSalva(wrt, ns_uri, m_ele_asta_nl)

        'Indici dei nodi assegnati a ciascuno degli elementi
        Dim ies As IList(Of Fs2.IndiciNodiElemento) = Me.LeggiIndiciNodiElementi()
        ' The index records go last because turning them back into references needs every node and
        ' every element already loaded. They hold positions in m_nodi, so the node order at save
        ' time defines them. For example, an element joining the first and third node is stored as
        ' 0 and 2.
        XmlConv.XmlTCollectionSalva(wrt, ns_uri, ies)

        ' Closes Fs2Modello. The reader detects this end tag through Depth.
        wrt.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Carica lo stato da xml.
    ''' </summary>
    ''' <param name="rdr">Lettore degli attributi.</param>
    ''' <param name="ns_uri">Namespace.</param>
    ''' <remarks></remarks>
    Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml

        'Controlla che il tipo di elemento richiesto sia corretto per questa classe
        If (rdr.NodeType <> XmlNodeType.Element) OrElse (rdr.LocalName <> "Fs2Modello") Then
            Throw New ErrXmlConvNomeElementoException("Fs2Modello", rdr.LocalName)
        End If

        'Controlla che la versione sia compatibile con il formato di codifica
        If Not rdr.MoveToFirstAttribute() OrElse (rdr.LocalName <> "versione") Then
            ' Thrown when the element has no attributes or its first attribute is not versione.
            ' ConvertiInXml makes versione the first attribute by writing it right after the start
            ' tag.
            Throw New ErrXmlConvAttributoMancanteException("Fs2Modello", "versione")
        End If
        If Not rdr.Value = XML_VERSION Then
            ' Only the exact string XML_VERSION is accepted. Any other value is rejected before
            ' any list is touched.
            Throw New ErrXmlConvVersioneException("Fs2Modello", rdr.Value)
        End If

        'Legge e carica gli attributi
        While rdr.MoveToNextAttribute()
            ' Unknown attributes are skipped, and a missing idnod or idele leaves that counter at
            ' its current value. XmlConvert.ToInt32 throws on a value that is not an integer or
            ' does not fit in Int32.
            Select Case rdr.LocalName

                'Id contatori
                Case "idnod" : m_idnod = XmlConvert.ToInt32(rdr.Value)  'ultimo id utilizzato nei nodi
                Case "idele" : m_idele = XmlConvert.ToInt32(rdr.Value)  'ultimo id utilizzato negli elementi

            End Select
        End While
        ' This moves back from the attributes to the element. An attribute reports a Depth one
        ' greater than its element, so taking dep while still on an attribute would shift the end
        ' test below by one level.
        rdr.MoveToElement()
        ' dep is the depth of the Fs2Modello element. Its children report a greater Depth, so a
        ' Depth of dep or less means the reader has reached its end tag or gone past it.
        Dim dep As Integer = rdr.Depth
        rdr.Read()
        ' An empty Fs2Modello element ends the load here, with every list left as it was.
        If rdr.Depth <= dep Then Return

        'Nodi
        While rdr.NodeType <> XmlNodeType.Element
            ' Skips whitespace, comments and other non-element nodes between collections. Reaching
            ' the end of Fs2Modello stops the load, leaving this list and every later one with its
            ' previous contents.
            rdr.Read()
            If rdr.Depth <= dep Then Return
        End While
        ' Each list is cleared only after its child element has been found. A collection absent
        ' from the end of the input therefore does not empty the list.
        m_nodi.Clear()
        ' Collections are read by position, not by element name, in the same order ConvertiInXml
        ' writes them: nodes, springs, bars, beams, Winkler beams, non-linear springs, non-linear
        ' bars, then node indices. Changing one order without the other loads data into the wrong
        ' list.
        XmlConv.XmlTCollectionLeggi(rdr, ns_uri, m_nodi)

        'Elementi molla
        While rdr.NodeType <> XmlNodeType.Element
            rdr.Read()
            If rdr.Depth <= dep Then Return
        End While
        m_ele_molla.Clear()
        XmlConv.XmlTCollectionLeggi(rdr, ns_uri, m_ele_molla)

        'Elementi asta
        While rdr.NodeType <> XmlNodeType.Element
            rdr.Read()
            If rdr.Depth <= dep Then Return
        End While
        m_ele_asta.Clear()
        XmlConv.XmlTCollectionLeggi(rdr, ns_uri, m_ele_asta)

        'Elementi trave
        While rdr.NodeType <> XmlNodeType.Element
            rdr.Read()
            If rdr.Depth <= dep Then Return
        End While
        m_ele_trave.Clear()
        XmlConv.XmlTCollectionLeggi(rdr, ns_uri, m_ele_trave)

        'Elementi trave su suolo Winkler
        While rdr.NodeType <> XmlNodeType.Element
            rdr.Read()
            If rdr.Depth <= dep Then Return
        End While
        m_ele_trwnk.Clear()
        XmlConv.XmlTCollectionLeggi(rdr, ns_uri, m_ele_trwnk)

        'Elementi molla non lineare
        While rdr.NodeType <> XmlNodeType.Element
            rdr.Read()
            If rdr.Depth <= dep Then Return
        End While
        m_ele_molla_nl.Clear()
        XmlConv.XmlTCollectionLeggi(rdr, ns_uri, m_ele_molla_nl)

        'Elementi asta non lineare
        While rdr.NodeType <> XmlNodeType.Element
            rdr.Read()
            If rdr.Depth <= dep Then Return
        End While
        m_ele_asta_nl.Clear()
        XmlConv.XmlTCollectionLeggi(rdr, ns_uri, m_ele_asta_nl)

        'Ricostruisce l'elenco elementi: necessario per assegnare gli indici
        m_ele = Nothing
        ' The index records were written in m_ele order, which is ascending Id. Rebuilding and
        ' sorting by Id here puts the loaded elements back in that order, so index record i below
        ' reaches the element it was taken from. Without this step m_ele would still hold the
        ' elements from before the load, and the records would be applied to the wrong objects.
        Me.RicostruisciElencoGlobale()

        'Indici dei nodi assegnati a ciascuno degli elementi
        While rdr.NodeType <> XmlNodeType.Element
            rdr.Read()
            If rdr.Depth <= dep Then Return
        End While
        Dim ie As New List(Of Fs2.IndiciNodiElemento)()
        XmlConv.XmlTCollectionLeggi(rdr, ns_uri, ie)
        ' Node references are restored only now, once both the nodes and the global element list
        ' exist. Each record holds positions in m_nodi, not node objects or Ids.
        AssegnaIndiciNodiElementi(ie)

        XmlConv.XmlEsciDaElemento(rdr, dep)

    End Sub

    ''' <summary>
    ''' Nome completo dell'elemento: namespace prefix + nome.
    ''' </summary>
    ''' <param name="ns_prefix">Namespace prefix.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        ' Example: prefix "om" gives "om:Fs2Modello"; Nothing gives the bare name.
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "Fs2Modello"
        Else
            Return ns_prefix & ":" & "Fs2Modello"
        End If
    End Function

#End Region

End Class
