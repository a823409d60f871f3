''' <summary>
''' Classe <c>Fs3Modello</c>: schematizzazione di un modello strutturale spaziale ad elementi discreti (FEM),
''' contenente gli elenchi dei nodi e degli elementi, suddivisi per tipologia.
''' Gli elenchi sono privati: nodi ed elementi si aggiungono tramite i metodi pubblici <c>Aggiungi...</c>,
''' che assegnano gli Id in modo univoco.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public NotInheritable Class Fs3Modello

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
        m_nodi = New List(Of Fs3Nodo)
        m_ele_molla = New List(Of Fs3EleMolla)
        m_ele_asta = New List(Of Fs3EleAsta)
        m_ele_molla_nl = New List(Of Fs3EleMollaNonLin)
        m_ele_asta_nl = New List(Of Fs3EleAstaNonLin)
        m_ele = New List(Of Fs3Elemento)
        ' Both counters start at 0, so the first node and the first element each get Id 1.
        m_idnod = 0
        m_idele = 0
    End Sub
#End Region

#Region "Proprietà generali"
    ''' <summary>
    ''' Every element sits in one typed list and also in m_ele. m_ele is kept in ascending Id
    ''' order, since each new element gets the highest Id and is appended. m_idnod and m_idele
    ''' hold the last Id handed out.
    ''' </summary>
    Private m_nodi As List(Of Fs3Nodo)                  'Elenco dei nodi
    Private m_ele_molla As List(Of Fs3EleMolla)         'Elenco degli elementi molla
    Private m_ele_asta As List(Of Fs3EleAsta)           'Elenco degli elementi asta
    Private m_ele_molla_nl As List(Of Fs3EleMollaNonLin)'Elenco degli elementi molla non lineare
    Private m_ele_asta_nl As List(Of Fs3EleAstaNonLin)  'Elenco degli elementi asta non lineare
    Private m_idnod As Integer                          'Contatore degli Id dei nodi utilizzati in modo univoco
    Private m_idele As Integer                          'Contatore degli Id degli elementi utilizzati in modo univoco
    Private m_ele As List(Of Fs3Elemento)               'Elenco globale di tutti gli elementi

    ''' <summary>
    ''' Restituisce uno dei nodi del modello strutturale.
    ''' </summary>
    ''' <param name="ind">Indice del nodo richiesto.</param>
    ''' <value>L'istanza del nodo richiesto.</value>
    ''' <remarks></remarks>
    Default Public ReadOnly Property Nodo(ByVal ind As Integer) As Fs3Nodo
        Get
            Nodo = m_nodi.Item(ind)
        End Get
    End Property
    ''' <summary>
    ''' Restituisce il numero di nodi del modello strutturale.
    ''' </summary>
    ''' <value>Il valore intero del numero di nodi del modello strutturale.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property NumeroNodi() As Integer
        Get
            NumeroNodi = m_nodi.Count
        End Get
    End Property
    ''' <summary>
    ''' Restituisce uno degli elementi del modello strutturale, dall'elenco globale.
    ''' </summary>
    ''' <param name="ind">Indice dell'elemento richiesto.</param>
    ''' <value>L'istanza dell'elemento richiesto.</value>
    ''' <remarks></remarks>
    Friend ReadOnly Property Elemento(ByVal ind As Integer) As Fs3Elemento
        Get
            Elemento = m_ele.Item(ind)
        End Get
    End Property
    ''' <summary>
    ''' Numero di elementi complessivamente (molle, aste, molle non lineari, aste non lineari).
    ''' </summary>
    ''' <value>Il numero di elementi aggregati del modello FEM.</value>
    ''' <remarks></remarks>
    Friend ReadOnly Property NumeroElementi() As Integer
        Get
            NumeroElementi = m_ele_molla.Count + m_ele_asta.Count + _
                             m_ele_molla_nl.Count + m_ele_asta_nl.Count
        End Get
    End Property
#End Region

#Region "metodi di gestione generali"
    ''' <summary>
    ''' Aggiunge un nodo al modello, fornendo le coordinate geometriche.
    ''' </summary>
    ''' <param name="x">Coordinata x del nodo.</param>
    ''' <param name="y">Coordinata y del nodo.</param>
    ''' <param name="z">Coordinata z del nodo.</param>
    ''' <returns>Il riferimento all'oggetto nodo aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiNodo(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Fs3Nodo
        Return AggiungiNodo(x, y, z, String.Empty)
    End Function
    ''' <summary>
    ''' Aggiunge un nodo al modello, fornendo le coordinate geometriche ed il nome del nodo.
    ''' </summary>
    ''' <param name="x">Coordinata x del nodo.</param>
    ''' <param name="y">Coordinata y del nodo.</param>
    ''' <param name="z">Coordinata z del nodo.</param>
    ''' <param name="n">Nome del nodo.</param>
    ''' <returns>Il riferimento all'oggetto nodo aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiNodo(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal n As String) As Fs3Nodo
        Dim fdsnod As New Fs3Nodo(New G3dPunto(x, y, z), n)
        m_nodi.Add(fdsnod)      'Aggiunge l'elemento.
        m_idnod = m_idnod + 1
        fdsnod.Id = m_idnod
        AggiungiNodo = fdsnod
    End Function
    ''' <summary>
    ''' Verifica se il nodo indicato dall'indice fornito, sia utilizzato da almeno un elemento
    ''' del modello strutturale.
    ''' </summary>
    ''' <param name="ind">Indice del nodo di cui verificare l'utilizzo.</param>
    ''' <returns>Il valore logico <c>True</c> se il nodo è utilizzato, <c>False</c> altrimenti.</returns>
    ''' <remarks></remarks>
    Public Function NodoUtilizzato(ByVal ind As Integer) As Boolean
        For i As Integer = 0 To m_ele.Count - 1
            For j As Integer = 0 To m_ele(i).NumeroNodi - 1
                If m_ele(i)(j) Is m_nodi(ind) Then Return True
            Next
        Next
        Return False
    End Function
#End Region

#Region "Metodi di gestione Elementi"
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla al modello strutturale,
    ''' assegnando la rigidezza ed il nome.
    ''' </summary>
    ''' <param name="ktx">Rigidezza traslazionale x della molla.</param>
    ''' <param name="kty">Rigidezza traslazionale y della molla.</param>
    ''' <param name="ktz">Rigidezza traslazionale z della molla.</param>
    ''' <param name="krx">Rigidezza rotazionale x della molla.</param>
    ''' <param name="kry">Rigidezza rotazionale y della molla.</param>
    ''' <param name="krz">Rigidezza rotazionale z della molla.</param>
    ''' <param name="n">Nome dell'elemento da aggiungere.</param>
    ''' <param name="nod">Nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMolla(ByVal ktx As Double, ByVal kty As Double, ByVal ktz As Double, _
        ByVal krx As Double, ByVal kry As Double, ByVal krz As Double, _
        ByVal n As String, ByVal nod As Fs3Nodo) As Fs3EleMolla
        Dim fdsmol As New Fs3EleMolla(ktx, kty, ktz, krx, kry, krz, n, nod)
        m_ele_molla.Add(fdsmol)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsmol.Id = m_idele
        m_ele.Add(fdsmol)
        AggiungiEleMolla = fdsmol
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento asta al modello strutturale,
    ''' assegnando le caratteristiche, il nome ed i nodi.
    ''' </summary>
    ''' <param name="model">Modulo di elasticità longitudinale.</param>
    ''' <param name="modg">Modulo elastico di taglio.</param>
    ''' <param name="area">Area della sezione trasversale dell'elemento asta.</param>
    ''' <param name="momjp">Momento polare di inerzia rispetto all'asse longitudinale.</param>
    ''' <param name="n">Nome dell'elemento asta.</param>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAsta(ByVal model As Double, ByVal modg As Double, ByVal area As Double, ByVal momjp As Double, _
        ByVal n As String, ByVal nod0 As Fs3Nodo, ByVal nod1 As Fs3Nodo) As Fs3EleAsta
        Dim fdsele As New Fs3EleAsta(model, modg, area, momjp, n, nod0, nod1)
        m_ele_asta.Add(fdsele)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsele.Id = m_idele
        m_ele.Add(fdsele)
        AggiungiEleAsta = fdsele
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento molla non lineare al modello strutturale,
    ''' assegnando i legami costitutivi, le rigidezze, il nome ed il nodo.
    ''' </summary>
    ''' <param name="ltx">Legame costitutivo traslazionale x della molla.</param>
    ''' <param name="ktx">Rigidezza traslazionale x della molla.</param>
    ''' <param name="lty">Legame costitutivo traslazionale y della molla.</param>
    ''' <param name="kty">Rigidezza traslazionale y della molla.</param>
    ''' <param name="ltz">Legame costitutivo traslazionale z della molla.</param>
    ''' <param name="ktz">Rigidezza traslazionale z della molla.</param>
    ''' <param name="lrx">Legame costitutivo rotazionale x della molla.</param>
    ''' <param name="krx">Rigidezza rotazionale x della molla.</param>
    ''' <param name="lry">Legame costitutivo rotazionale y della molla.</param>
    ''' <param name="kry">Rigidezza rotazionale y della molla.</param>
    ''' <param name="lrz">Legame costitutivo rotazionale z della molla.</param>
    ''' <param name="krz">Rigidezza rotazionale z della molla.</param>
    ''' <param name="n">Nome dell'elemento da aggiungere.</param>
    ''' <param name="nod">Nodo da assegnare all'elemento molla.</param>
    ''' <returns>Il riferimento all'istanza della molla aggiunta.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleMollaNonLin(ByVal ltx As MatFunLineaSpezzata, ByVal ktx As Double,
                                           ByVal lty As MatFunLineaSpezzata, ByVal kty As Double,
                                           ByVal ltz As MatFunLineaSpezzata, ByVal ktz As Double,
                                           ByVal lrx As MatFunLineaSpezzata, ByVal krx As Double,
                                           ByVal lry As MatFunLineaSpezzata, ByVal kry As Double,
                                           ByVal lrz As MatFunLineaSpezzata, ByVal krz As Double,
                                           ByVal n As String, ByVal nod As Fs3Nodo) As Fs3EleMollaNonLin
        Dim fdsmol As New Fs3EleMollaNonLin(ltx, ktx, lty, kty, ltz, ktz, lrx, krx, lry, kry, lrz, krz, n, nod)
        m_ele_molla_nl.Add(fdsmol)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsmol.Id = m_idele
        m_ele.Add(fdsmol)
        Return fdsmol
    End Function
    ''' <summary>
    ''' Aggiunge, in termine di lista, un elemento asta non lineare al modello strutturale,
    ''' assegnando il legame, le caratteristiche, il nome ed i nodi.
    ''' </summary>
    ''' <param name="len">Funzione della deformazione assiale rispetto allo sforzo normale.</param>
    ''' <param name="model">Modulo di elasticità longitudinale.</param>
    ''' <param name="modg">Modulo elastico di taglio.</param>
    ''' <param name="area">Area della sezione trasversale.</param>
    ''' <param name="momjp">Momento polare di inerzia rispetto all'asse longitudinale.</param>
    ''' <param name="n">Nome dell'elemento.</param>
    ''' <param name="nod0">Nodo iniziale dell'elemento.</param>
    ''' <param name="nod1">Nodo finale dell'elemento.</param>
    ''' <returns>Il riferimento all'istanza dell'elemento asta aggiunto.</returns>
    ''' <remarks></remarks>
    Public Function AggiungiEleAstaNonLin(ByVal len As MatFunLineaSpezzata, ByVal model As Double, ByVal modg As Double, _
        ByVal area As Double, ByVal momjp As Double, _
        ByVal n As String, ByVal nod0 As Fs3Nodo, ByVal nod1 As Fs3Nodo) As Fs3EleAstaNonLin
        Dim fdsele As New Fs3EleAstaNonLin(len, model, modg, area, momjp, n, nod0, nod1)
        m_ele_asta_nl.Add(fdsele)     'Aggiunge l'elemento.
        m_idele = m_idele + 1
        fdsele.Id = m_idele
        m_ele.Add(fdsele)
        AggiungiEleAstaNonLin = fdsele
    End Function
#End Region

End Class
