Imports sysG = System.Globalization
Imports sysX = System.Xml

''' <summary>
''' Rappresenta un nodo del modello ad elementi finiti 3D.
''' </summary>
<Serializable()> _
Public NotInheritable Class Fs3Nodo
  Implements ICloneable
  Implements IXmlConvertibile

#Region "Dati nodo"
  ' Costruttore
  ''' <summary>
  ''' Crea un nuovo nodo senza vincoli.
  ''' </summary>
  Public Sub New()
    ' Each degree of freedom gets its own DatiGdl instance, so constraining one axis never affects
    ' another.
    Me.New(G3dPunto.Zero, _
      New Fs3.DatiGdl(Fs3.TipoGdl.TraslazioneX), _
      New Fs3.DatiGdl(Fs3.TipoGdl.TraslazioneY), _
      New Fs3.DatiGdl(Fs3.TipoGdl.TraslazioneZ), _
      New Fs3.DatiGdl(Fs3.TipoGdl.RotazioneX), _
      New Fs3.DatiGdl(Fs3.TipoGdl.RotazioneY), _
      New Fs3.DatiGdl(Fs3.TipoGdl.RotazioneZ), _
      String.Empty)
  End Sub

  ''' <summary>
  ''' Crea un nuovo nodo senza vincoli.
  ''' </summary>
  ''' <param name="p">Coordinate del nodo.</param>
  Friend Sub New(ByVal p As G3dPunto)
    Me.New(p, _
      New Fs3.DatiGdl(Fs3.TipoGdl.TraslazioneX), _
      New Fs3.DatiGdl(Fs3.TipoGdl.TraslazioneY), _
      New Fs3.DatiGdl(Fs3.TipoGdl.TraslazioneZ), _
      New Fs3.DatiGdl(Fs3.TipoGdl.RotazioneX), _
      New Fs3.DatiGdl(Fs3.TipoGdl.RotazioneY), _
      New Fs3.DatiGdl(Fs3.TipoGdl.RotazioneZ), _
      String.Empty)
  End Sub

  ''' <summary>
  ''' Crea un nuovo nodo senza vincoli.
  ''' </summary>
  ''' <param name="p">Coordinate del nodo.</param>
  ''' <param name="n">Nome testuale opzionale.</param>
  Friend Sub New(ByVal p As G3dPunto, ByVal n As String)
    Me.New(p, _
      New Fs3.DatiGdl(Fs3.TipoGdl.TraslazioneX), _
      New Fs3.DatiGdl(Fs3.TipoGdl.TraslazioneY), _
      New Fs3.DatiGdl(Fs3.TipoGdl.TraslazioneZ), _
      New Fs3.DatiGdl(Fs3.TipoGdl.RotazioneX), _
      New Fs3.DatiGdl(Fs3.TipoGdl.RotazioneY), _
      New Fs3.DatiGdl(Fs3.TipoGdl.RotazioneZ), _
      n)
  End Sub

  ''' <summary>
  ''' Crea un nuovo nodo con valori impostati dall'utente.
  ''' </summary>
  ''' <param name="p">Coordinate del nodo.</param>
  ''' <param name="dgtx">Dati del Gdl di traslazione in X.</param>
  ''' <param name="dgty">Dati del Gdl di traslazione in Y.</param>
  ''' <param name="dgtz">Dati del Gdl di traslazione in Z.</param>
  ''' <param name="dgrx">Dati del Gdl di rotazione in X.</param>
  ''' <param name="dgry">Dati del Gdl di rotazione in Y.</param>
  ''' <param name="dgrz">Dati del Gdl di rotazione in Z.</param>
  ''' <param name="n">Nome testuale opzionale.</param>
  Friend Sub New( _
      ByVal p As G3dPunto, _
      ByVal dgtx As Fs3.DatiGdl, _
      ByVal dgty As Fs3.DatiGdl, _
      ByVal dgtz As Fs3.DatiGdl, _
      ByVal dgrx As Fs3.DatiGdl, _
      ByVal dgry As Fs3.DatiGdl, _
      ByVal dgrz As Fs3.DatiGdl, _
      ByVal n As String)

    m_p = p
    ' Slots 0 to 2 hold translations along X, Y and Z, and slots 3 to 5 hold rotations about X, Y
    ' and Z. Every property, the DatiGdl indexer and RisultanteForze index by this order.
    m_dg(0) = dgtx
    m_dg(1) = dgty
    m_dg(2) = dgtz
    m_dg(3) = dgrx
    m_dg(4) = dgry
    m_dg(5) = dgrz
    m_n = n
    m_id = 0
    ' The force list always starts empty and is never Nothing.
    m_fn = New System.Collections.Generic.List(Of ForzeNodali)
  End Sub

  ''' <summary>
  ''' Crea un nuovo nodo mediante copia.
  ''' </summary>
  ''' <param name="n">Nodo da copiare.</param>
  Friend Sub New(n As Fs3Nodo)
    ' The six degree-of-freedom entries are cloned, so constraints and results set on the copy
    ' stay separate from the source.
    Me.New(n.m_p, _
      n.m_dg(0).Clone, n.m_dg(1).Clone, n.m_dg(2).Clone, _
      n.m_dg(3).Clone, n.m_dg(4).Clone, n.m_dg(5).Clone, _
      n.m_n)

    ' The chained constructor resets m_id to 0, so the id must be copied after that call.
    Me.m_id = n.m_id

    ' Each force is cloned, so edits to the copy's forces never reach the original node.
    Me.m_fn = New System.Collections.Generic.List(Of ForzeNodali)(n.m_fn.Count)
    For i As Int32 = 0 To n.m_fn.Count - 1
      Me.m_fn.Add(n.m_fn(i).Clone)
    Next
  End Sub

  Private m_p As G3dPunto
  ''' <summary>
  ''' The upper bound is 5, so the array holds six entries, one per degree of freedom.
  ''' </summary>
  Private m_dg(5) As Fs3.DatiGdl
  Private m_n As String
  Private m_id As Int32

  ''' <summary>
  ''' Restituisce o imposta le coordinate del nodo.
  ''' </summary>
  Public Property Coordinate() As G3dPunto
    Get
      Return m_p
    End Get
    Set(value As G3dPunto)
      m_p = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce o imposta lo stato del vincolo sullo spostamento in X.
  ''' </summary>
  Public Property VincolatoTx() As Boolean
    Get
      Return m_dg(0).Vincolato
    End Get
    Set(value As Boolean)
      m_dg(0).Vincolato = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce o imposta lo stato del vincolo sullo spostamento in Y.
  ''' </summary>
  Public Property VincolatoTy() As Boolean
    Get
      Return m_dg(1).Vincolato
    End Get
    Set(value As Boolean)
      m_dg(1).Vincolato = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce o imposta lo stato del vincolo sullo spostamento in Z.
  ''' </summary>
  Public Property VincolatoTz() As Boolean
    Get
      Return m_dg(2).Vincolato
    End Get
    Set(value As Boolean)
      m_dg(2).Vincolato = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce o imposta lo stato del vincolo sulla rotazione intorno all'asse X.
  ''' </summary>
  Public Property VincolatoRx() As Boolean
    Get
      Return m_dg(3).Vincolato
    End Get
    Set(value As Boolean)
      m_dg(3).Vincolato = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce o imposta lo stato del vincolo sulla rotazione intorno all'asse Y.
  ''' </summary>
  Public Property VincolatoRy() As Boolean
    Get
      Return m_dg(4).Vincolato
    End Get
    Set(value As Boolean)
      m_dg(4).Vincolato = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce o imposta lo stato del vincolo sulla rotazione intorno all'asse Z.
  ''' </summary>
  Public Property VincolatoRz() As Boolean
    Get
      Return m_dg(5).Vincolato
    End Get
    Set(value As Boolean)
      m_dg(5).Vincolato = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce il numero di vincoli applicato sul nodo.
  ''' </summary>
  Public ReadOnly Property NumeroVincoli() As Integer
    Get
      Dim nv As Int32 = 0
      Dim i As Int32 = 0
      ' The loop body runs exactly six times, for i from 0 to 5, counting constrained degrees of
      ' freedom. A fully fixed node gives 6.
      Do
        If m_dg(i).Vincolato Then nv += 1
        i += 1
      Loop While (i <= 5)
      Return nv
    End Get
  End Property

  ''' <summary>
  ''' Restituisce o imposta il valore imposto del cedimento sull'asse X.
  ''' </summary>
  Public Property CedimentoImpostoTx() As Double
    Get
      Return m_dg(0).Cedimento
    End Get
    Set(value As Double)
      m_dg(0).Cedimento = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce o imposta il valore imposto del cedimento sull'asse Y.
  ''' </summary>
  Public Property CedimentoImpostoTy() As Double
    Get
      Return m_dg(1).Cedimento
    End Get
    Set(value As Double)
      m_dg(1).Cedimento = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce o imposta il valore imposto del cedimento sull'asse Z.
  ''' </summary>
  Public Property CedimentoImpostoTz() As Double
    Get
      Return m_dg(2).Cedimento
    End Get
    Set(value As Double)
      m_dg(2).Cedimento = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce o imposta l'angolo imposto del vincolo intorno all'asse X.
  ''' </summary>
  Public Property [RotazioneImpostaRx]() As Double
    Get
      Return m_dg(3).Cedimento
    End Get
    Set(value As Double)
      m_dg(3).Cedimento = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce o imposta l'angolo imposto del vincolo intorno all'asse Y.
  ''' </summary>
  Public Property [RotazioneImpostaRy]() As Double
    Get
      Return m_dg(4).Cedimento
    End Get
    Set(value As Double)
      m_dg(4).Cedimento = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce o imposta l'angolo imposto del vincolo intorno all'asse Z.
  ''' </summary>
  Public Property [RotazioneImpostaRz]() As Double
    Get
      Return m_dg(5).Cedimento
    End Get
    Set(value As Double)
      m_dg(5).Cedimento = value
    End Set
  End Property

  Private m_fn As System.Collections.Generic.List(Of ForzeNodali)

  ''' <summary>
  ''' Restituisce o imposta l'indice indicato della forza nodale da aggiungere 
  ''' al nodo.
  ''' </summary>
  ''' <param name="ind">Indice della forza nodale al nodo.</param>
  Default Public Property Forze(ind As Int32) As ForzeNodali
    Get
      ' An index outside 0 to NumeroForze - 1 throws ArgumentOutOfRangeException.
      Return m_fn(ind)
    End Get
    Set(value As ForzeNodali)
      m_fn(ind) = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce il numero di forze nodali agenti nel nodo.
  ''' </summary>
  Public ReadOnly Property NumeroForze() As Int32
    Get
      Return m_fn.Count
    End Get
  End Property

  ''' <summary>
  ''' Restituisce lo spostamento risultante da un analsisi sul nodo.
  ''' </summary>
  Public Property [SpostamentoX]() As Double
    Get
      Return m_dg(0).Spostamento
    End Get
    Friend Set(value As Double)
      m_dg(0).Spostamento = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce lo spostamento risultante da un analsisi sul nodo.
  ''' </summary>
  Public Property [SpostamentoY]() As Double
    Get
      Return m_dg(1).Spostamento
    End Get
    Friend Set(value As Double)
      m_dg(1).Spostamento = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce lo spostamento risultante da un analsisi sul nodo.
  ''' </summary>
  Public Property [SpostamentoZ]() As Double
    Get
      Return m_dg(2).Spostamento
    End Get
    Friend Set(value As Double)
      m_dg(2).Spostamento = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce la rotazione intorno alla'asse X, risultante da un analsisi 
  ''' sul nodo. Valore positivo in senso antiorario.
  ''' </summary>
  Public Property [RotazioneX]() As Double
    Get
      Return m_dg(3).Spostamento
    End Get
    Friend Set(value As Double)
      m_dg(3).Spostamento = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce la rotazione intorno alla'asse Y, risultante da un analsisi 
  ''' sul nodo. Valore positivo in senso orario.
  ''' </summary>
  Public Property [RotazioneY]() As Double
    Get
      Return m_dg(4).Spostamento
    End Get
    Friend Set(value As Double)
      m_dg(4).Spostamento = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce la rotazione intorno alla'asse Z, risultante da un analsisi 
  ''' sul nodo. Valore positivo in senso antiorario.
  ''' </summary>
  Public Property [RotazioneZ]() As Double
    Get
      Return m_dg(5).Spostamento
    End Get
    Friend Set(value As Double)
      m_dg(5).Spostamento = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce la forza risultante lungo l'asse X, conseguente dalle forze 
  ''' applicate sul nodo.
  ''' </summary>
  Public Property ReazioneFx() As Double
    Get
      Return m_dg(0).Reazione
    End Get
    Friend Set(value As Double)
      m_dg(0).Reazione = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce la forza risultante lungo l'asse Y, conseguente dalle forze 
  ''' applicate sul nodo.
  ''' </summary>
  Public Property ReazioneFy() As Double
    Get
      Return m_dg(1).Reazione
    End Get
    Friend Set(value As Double)
      m_dg(1).Reazione = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce la forza risultante lungo l'asse Z, conseguente dalle forze 
  ''' applicate sul nodo.
  ''' </summary>
  Public Property ReazioneFz() As Double
    Get
      Return m_dg(2).Reazione
    End Get
    Friend Set(value As Double)
      m_dg(2).Reazione = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce la coppia risultante intorno all'asse X, conseguente dalle 
  ''' forze applicate sul nodo.
  ''' </summary>
  Public Property ReazioneCx() As Double
    Get
      Return m_dg(3).Reazione
    End Get
    Friend Set(value As Double)
      m_dg(3).Reazione = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce la coppia risultante intorno all'asse Y, conseguente dalle 
  ''' forze applicate sul nodo.
  ''' </summary>
  Public Property ReazioneCy() As Double
    Get
      Return m_dg(4).Reazione
    End Get
    Friend Set(value As Double)
      m_dg(4).Reazione = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce la coppia risultante intorno all'asse Z, conseguente dalle 
  ''' forze applicate sul nodo.
  ''' </summary>
  Public Property ReazioneCz() As Double
    Get
      Return m_dg(5).Reazione
    End Get
    Friend Set(value As Double)
      m_dg(5).Reazione = value
    End Set
  End Property

  ''' <summary>
  ''' This gives direct access to one degree-of-freedom entry by the m_dg index order. Assigning
  ''' replaces the whole entry, not just its fields.
  ''' </summary>
  Friend Property [DatiGdl](ind As Int32) As Fs3.DatiGdl
    Get
      Return m_dg(ind)
    End Get
    Set(value As Fs3.DatiGdl)
      m_dg(ind) = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce o imposta l'identificativo testuale del nodo.
  ''' </summary>
  Public Property Nome() As String
    Get
      Return m_n
    End Get
    Set(value As String)
      m_n = value
    End Set
  End Property

  ''' <summary>
  ''' Restituisce l'identificativo numerico del nodo.
  ''' </summary>
  Public Property Id() As Int32
    Get
      Return m_id
    End Get
    Friend Set(value As Int32)
      m_id = value
    End Set
  End Property
#End Region

#Region "Gestione forze nodali"
  ''' <summary>
  ''' Aggiunge una forza nodale al nodo.
  ''' </summary>
  ''' <param name="fx">Forza lungo l'asse X.</param>
  ''' <param name="fy">Forza lungo l'asse Y.</param>
  ''' <param name="fz">Forza lungo l'asse Z.</param>
  ''' <param name="cx">Coppia intorno all'asse X.</param>
  ''' <param name="cy">Coppia intorno all'asse Y.</param>
  ''' <param name="cz">Coppia intorno all'asse Z.</param>
  Public Sub AggiungiForze( _
    fx As Double, fy As Double, fz As Double, _
    cx As Double, cy As Double, cz As Double)
    AggiungiForze(New ForzeNodali(fx, fy, fz, cx, cy, cz))
  End Sub

  ''' <summary>
  ''' Aggiunge una forza nodale al nodo.
  ''' </summary>
  ''' <param name="fn">Forze da aggiungere.</param>
  Public Sub AggiungiForze(fn As ForzeNodali)
    m_fn.Add(fn)
  End Sub

  ''' <summary>
  ''' Inserisce una forza nodale ad indice indicato del nodo.
  ''' </summary>
  ''' <param name="fx">Forza lungo l'asse X.</param>
  ''' <param name="fy">Forza lungo l'asse Y.</param>
  ''' <param name="fz">Forza lungo l'asse Z.</param>
  ''' <param name="cx">Coppia intorno all'asse X.</param>
  ''' <param name="cy">Coppia intorno all'asse Y.</param>
  ''' <param name="cz">Coppia intorno all'asse Z.</param>
  ''' <param name="ind">Indice prima del quale deve essere inserito 
  ''' l'elemento.</param>
  Public Sub InserisciForze( _
    fx As Double, fy As Double, fz As Double, _
    cx As Double, cy As Double, cz As Double, _
    ind As Int32)
    InserisciForze(New ForzeNodali(fx, fy, fz, cx, cy, cz), ind)
  End Sub

  ''' <summary>
  ''' Inserisce una forza nodale ad indice indicato del nodo.
  ''' </summary>
  ''' <param name="fn">Forze da inserire.</param>
  ''' <param name="ind">Indice prima del quale deve essere inserito 
  ''' l'elemento.</param>
  Public Sub InserisciForze(fn As ForzeNodali, ind As Int32)
    ' ind may equal NumeroForze to append. Any value below 0 or above the count throws
    ' ArgumentOutOfRangeException.
    m_fn.Insert(ind, fn)
  End Sub

  ''' <summary>
  ''' Rimuove l'ultima forza inserita.
  ''' </summary>
  Public Sub RimuoviForze()
    ' This always removes the last force. On an empty list RemoveAt(-1) throws
    ' ArgumentOutOfRangeException.
    m_fn.RemoveAt(m_fn.Count - 1)
  End Sub

  ''' <summary>
  ''' Rimuove la forza nodale ad indice indicato.
  ''' </summary>
  ''' <param name="ind">Indice della forza da eliminare.</param>
  Public Sub EliminaForze(ind As Int32)
    m_fn.RemoveAt(ind)
  End Sub

  ''' <summary>
  ''' Rimuove tutte le forze nodali.
  ''' </summary>
  Public Sub SvuotaForze()
    m_fn.Clear()
  End Sub

  ''' <summary>
  ''' Calcola la risultante delle forze nodali lungo l'asse X.
  ''' </summary>
  ''' <returns>Valore scalare delle forze nodali.</returns>
  Public Function RisultanteForzeX() As Double
    ' With no forces the sum is 0. For example, forces with ForzaX 10 and -4 give 6.
    Dim rx As Double = 0
    For i As Int32 = 0 To m_fn.Count - 1
      rx += m_fn(i).ForzaX
    Next
    Return rx
  End Function

  ''' <summary>
  ''' Calcola la risultante delle forze nodali lungo l'asse Y.
  ''' </summary>
  ''' <returns>Valore scalare delle forze nodali.</returns>
  Public Function RisultanteForzeY() As Double
    Dim ry As Double = 0
    For i As Int32 = 0 To m_fn.Count - 1
      ry += m_fn(i).ForzaY
    Next
    Return ry
  End Function

  ''' <summary>
  ''' Calcola la risultante delle forze nodali lungo l'asse Z.
  ''' </summary>
  ''' <returns>Valore scalare delle forze nodali.</returns>
  Public Function RisultanteForzeZ() As Double
    Dim rz As Double = 0
    For i As Int32 = 0 To m_fn.Count - 1
      rz += m_fn(i).ForzaZ
    Next
    Return rz
  End Function

  ''' <summary>
  ''' Calcola la risultante delle coppie nodali intorno all'asse X.
  ''' </summary>
  ''' <returns>Valore scalare delle coppie nodali.</returns>
  Public Function RisultanteCoppieX() As Double
    Dim rx As Double = 0
    For i As Int32 = 0 To m_fn.Count - 1
      rx += m_fn(i).CoppiaX
    Next
    Return rx
  End Function

  ''' <summary>
  ''' Calcola la risultante delle coppie nodali intorno all'asse Y.
  ''' </summary>
  ''' <returns>Valore scalare delle coppie nodali.</returns>
  Public Function RisultanteCoppieY() As Double
    Dim ry As Double = 0
    For i As Int32 = 0 To m_fn.Count - 1
      ry += m_fn(i).CoppiaY
    Next
    Return ry
  End Function

  ''' <summary>
  ''' Calcola la risultante delle coppie nodali intorno all'asse Z.
  ''' </summary>
  ''' <returns>Valore scalare delle coppie nodali.</returns>
  Public Function RisultanteCoppieZ() As Double
    Dim rz As Double = 0
    For i As Int32 = 0 To m_fn.Count - 1
      rz += m_fn(i).CoppiaZ
    Next
    Return rz
  End Function

  Friend Function RisultanteForze(ind As Int32) As Double
    ' The index follows the m_dg order: 0 to 2 are forces along X, Y and Z, and 3 to 5 are couples
    ' about X, Y and Z. An index outside 0 to 5 returns 0 instead of throwing.
    Select Case ind
      Case 0
        Return RisultanteForzeX()
      Case 1
        Return RisultanteForzeY()
      Case 2
        Return RisultanteForzeZ()
      Case 3
        Return RisultanteCoppieX()
      Case 4
        Return RisultanteCoppieY()
      Case 5
        Return RisultanteCoppieZ()
      Case Else
        Return 0
    End Select
  End Function
#End Region

#Region "ICloneable"
  Private Function ICloneable_Clone() As Object _
    Implements System.ICloneable.Clone
    Return Me.Clone()
  End Function

  Friend Function Clone() As Fs3Nodo
    ' This is a deep copy built by the copy constructor.
    Return New Fs3Nodo(Me)
  End Function

  ' Uguaglianza
  Public Overrides Function Equals(ByVal obj As Object) As Boolean
    If obj Is Nothing Then Return False
    If Not TypeOf (obj) Is Fs3Nodo Then Return False
    Dim fn As Fs3Nodo = CType(obj, Fs3Nodo)

    If Not m_p.Equals(fn.m_p) Then Return False

    For i As Int32 = 0 To 5
      ' Object.Equals is used so that a Nothing entry on either side compares without throwing.
      If Not Object.Equals(m_dg(i), fn.m_dg(i)) Then Return False
    Next

    ' The VB string operator treats Nothing and an empty string as equal, so an unnamed node
    ' matches a node whose name is empty.
    If m_n <> fn.m_n Then Return False
    ' Equality includes the numeric id. Two nodes with the same point, constraints and forces but
    ' different ids are not equal.
    If m_id <> fn.m_id Then Return False

    ' Forces are compared one by one in list order, so the same loads held in a different order
    ' make the nodes unequal.
    If Me.m_fn.Count <> fn.m_fn.Count Then Return False
    For i As Int32 = 0 To Me.m_fn.Count - 1
      If Not Object.Equals(Me.m_fn(i), fn.m_fn(i)) Then Return False
    Next

    Return True
  End Function
  Public Shared Operator =(ByVal a As Fs3Nodo, ByVal b As Fs3Nodo) As Boolean
    If a Is Nothing Then Return b Is Nothing
    Return a.Equals(b)
  End Operator
  Public Shared Operator <>(ByVal a As Fs3Nodo, ByVal b As Fs3Nodo) As Boolean
    Return Not a = b
  End Operator

#End Region

#Region "Xml.Conv"
  Private Const NOME_ELE As String = "Fs3Nodo"
  Private Const NOME_VER As String = "1.0"

  ''' <summary>
  ''' Converte l'oggetto in un insieme di dati da trascrivere in un documento 
  ''' XML.
  ''' </summary>
  ''' <param name="wrt">Oggetto <see cref="System.Xml.XmlWriter">XmlWriter
  ''' </see> per la scrittura dei dati.</param>
  ''' <param name="ns_uri">Namespace dell'elemento radice.</param>
  Public Sub ConvertiInXml(wrt As System.Xml.XmlWriter, ns_uri As String) _
    Implements IXmlConvertibile.ConvertiInXml

    wrt.WriteStartElement(NOME_ELE, ns_uri)
    ' The version is written first because ConvertiDaXml accepts it only as the first attribute.
    wrt.WriteAttributeString("versione", ns_uri, NOME_VER)

    wrt.WriteAttributeString("n", ns_uri, m_n)
    wrt.WriteAttributeString("id", ns_uri, sysX.XmlConvert.ToString(m_id))
    m_p.ConvertiInXml(wrt, ns_uri)
    ' The six degrees of freedom are written in index order. The reader depends on this order to
    ' restore each one to the right slot.
    m_dg(0).ConvertiInXml(wrt, ns_uri)
    m_dg(1).ConvertiInXml(wrt, ns_uri)
    m_dg(2).ConvertiInXml(wrt, ns_uri)
    m_dg(3).ConvertiInXml(wrt, ns_uri)
    m_dg(4).ConvertiInXml(wrt, ns_uri)
    m_dg(5).ConvertiInXml(wrt, ns_uri)

    XmlConv.XmlTCollectionSalva(wrt, ns_uri, CType(m_fn, System.Collections.Generic.ICollection(Of ForzeNodali)))

    wrt.WriteEndElement()
  End Sub

  ''' <summary>
  ''' Ripristina i dati precedentemente scritti in un documento XML.
  ''' </summary>
  ''' <param name="rdr">Oggetto <see cref="System.Xml.XmlReader">XmlReader
  ''' </see> da cui leggere i dati.</param>
  ''' <param name="ns_uri">Namepsace degli elementi da leggere.</param>
  Public Sub ConvertiDaXml(rdr As System.Xml.XmlReader, ns_uri As String) _
    Implements IXmlConvertibile.ConvertiDaXml

    ' Only the local name is checked here. The element's namespace is not compared with ns_uri.
    If rdr.NodeType <> Xml.XmlNodeType.Element OrElse _
      rdr.LocalName <> NOME_ELE Then _
      Throw New ErrXmlConvNomeElementoException(NOME_ELE, rdr.LocalName)

    ' The version must be the first attribute. If it appears later, or not at all, it is reported
    ' as missing.
    If Not rdr.MoveToFirstAttribute() OrElse _
          rdr.LocalName <> "versione" Then _
            Throw New ErrXmlConvAttributoMancanteException( _
              NOME_ELE, "versione")
    If rdr.Value <> NOME_VER Then _
      Throw New ErrXmlConvVersioneException(NOME_ELE, rdr.Value)
    ' The remaining attributes may come in any order, and unknown names are ignored. If n or id is
    ' absent, the field keeps its current value.
    Do While rdr.MoveToNextAttribute()
      Select Case rdr.LocalName
        Case "n" : m_n = rdr.Value
        ' XmlConvert.ToInt32 throws on text that is not an integer or does not fit in Int32.
        Case "id" : m_id = sysX.XmlConvert.ToInt32(rdr.Value)
      End Select
    Loop
    ' This returns the reader from the attributes to the element, so the depth read next is the
    ' element's own depth.
    rdr.MoveToElement()

    Dim rdr_level As Int32 = rdr.Depth

    ' Salta tutti i nodi finchè non trova un elemento oppure raggiunge 
    ' la fine-elemento
    rdr.Read()
    ' An empty element, or one with no child elements, ends the read here. Coordinates, degrees of
    ' freedom and forces then keep their previous values.
    If rdr.Depth <= rdr_level Then Return

    ' Il ciclo esce se legge un elemento o se incontra la fine-elemento
    Do While rdr.NodeType <> Xml.XmlNodeType.Element
      rdr.Read()
      If rdr.Depth <= rdr_level Then Return
    Loop

    ' Child elements are read by position, not by name. They must arrive in the order
    ' ConvertiInXml writes them: point, then Tx, Ty, Tz, Rx, Ry, Rz, then the force collection.
    m_p.ConvertiDaXml(rdr, ns_uri)
    Do While rdr.NodeType <> Xml.XmlNodeType.Element
      rdr.Read()
      ' Each of these loops skips whitespace and other non-element nodes. If the parent's end is
      ' reached first, the read stops and every later part keeps its old value.
      If rdr.Depth <= rdr_level Then Return
    Loop

    m_dg(0).ConvertiDaXml(rdr, ns_uri)
    Do While rdr.NodeType <> Xml.XmlNodeType.Element
      rdr.Read()
      If rdr.Depth <= rdr_level Then Return
    Loop

    m_dg(1).ConvertiDaXml(rdr, ns_uri)
    Do While rdr.NodeType <> Xml.XmlNodeType.Element
      rdr.Read()
      If rdr.Depth <= rdr_level Then Return
    Loop

    m_dg(2).ConvertiDaXml(rdr, ns_uri)
    Do While rdr.NodeType <> Xml.XmlNodeType.Element
      rdr.Read()
      If rdr.Depth <= rdr_level Then Return
    Loop

    m_dg(3).ConvertiDaXml(rdr, ns_uri)
    Do While rdr.NodeType <> Xml.XmlNodeType.Element
      rdr.Read()
      If rdr.Depth <= rdr_level Then Return
    Loop

    m_dg(4).ConvertiDaXml(rdr, ns_uri)
    Do While rdr.NodeType <> Xml.XmlNodeType.Element
      rdr.Read()
      If rdr.Depth <= rdr_level Then Return
    Loop

    m_dg(5).ConvertiDaXml(rdr, ns_uri)
    Do While rdr.NodeType <> Xml.XmlNodeType.Element
      rdr.Read()
      If rdr.Depth <= rdr_level Then Return
    Loop

    ' The forces are cleared only once every earlier child has been read, so any early return
    ' leaves the existing force list unchanged.
    m_fn.Clear()
    XmlConv.XmlTCollectionLeggi(rdr, ns_uri, _
      CType(m_fn, System.Collections.Generic.ICollection(Of ForzeNodali)))

    ' rdr_level is this element's own depth, passed to the helper so it can find where the element
    ' ends.
    XmlConv.XmlEsciDaElemento(rdr, rdr_level)
  End Sub

  ''' <summary>
  ''' Restituisce il nome dell'elemento xml associato a questo tipo di oggetto.
  ''' </summary>
  Public Shared Function NomeElementoXml( _
      ByVal ns_prefix As String _
    ) As String
    ' A null or empty prefix gives the bare element name. Prefix "a" gives "a:Fs3Nodo".
    If String.IsNullOrEmpty(ns_prefix) Then Return NOME_ELE
    Return ns_prefix & ":" & NOME_ELE
  End Function
#End Region

#Region "Classe ForzeNodali"
  ''' <summary>
  ''' Rappresenta una forza nodale concentrata applicata sul nodo.
  ''' </summary>
  <Serializable()> _
  Public NotInheritable Class ForzeNodali
    Implements ICloneable
    Implements IXmlConvertibile

    ''' <summary>
    ''' Crea una forza nulla.
    ''' </summary>
    Public Sub New()
      Me.New(0, 0, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Crea una forza concentrata applicata sul nodo.
    ''' </summary>
    ''' <param name="fx">Forza lungo l'asse X.</param>
    ''' <param name="fy">Forza lungo l'asse Y.</param>
    ''' <param name="fz">Forza lungo l'asse Z.</param>
    ''' <param name="cx">Coppia intorno all'asse X.</param>
    ''' <param name="cy">Coppia intorno all'asse Y.</param>
    ''' <param name="cz">Coppia intorno all'asse Z.</param>
    Public Sub New(fx As Double, fy As Double, fz As Double, _
                   cx As Double, cy As Double, cz As Double)
      m_fx = fx : m_fy = fy : m_fz = fz
      m_cx = cx : m_cy = cy : m_cz = cz
    End Sub

    ''' <summary>
    ''' Crea una forza concentrata, mediante copia.
    ''' </summary>
    ''' <param name="f">Forza da copiare.</param>
    Public Sub New(f As ForzeNodali)
      m_fx = f.m_fx : m_fy = f.m_fy : m_fz = f.m_fz
      m_cx = f.m_cx : m_cy = f.m_cy : m_cz = f.m_cz
    End Sub

#Region "Dati"
    Private m_fx As Double
    Private m_fy As Double
    Private m_fz As Double
    Private m_cx As Double
    Private m_cy As Double
    Private m_cz As Double

    ''' <summary>
    ''' Restituisce o imposta la forza nodale lungo l'asse X.
    ''' </summary>
    Public Property [ForzaX]() As Double
      Get
        Return m_fx
      End Get
      Set(value As Double)
        m_fx = value
      End Set
    End Property

    ''' <summary>
    ''' Restituisce o imposta la forza nodale lungo l'asse Y.
    ''' </summary>
    Public Property [ForzaY]() As Double
      Get
        Return m_fy
      End Get
      Set(value As Double)
        m_fy = value
      End Set
    End Property

    ''' <summary>
    ''' Restituisce o imposta la forza nodale lungo l'asse Z.
    ''' </summary>
    Public Property [ForzaZ]() As Double
      Get
        Return m_fz
      End Get
      Set(value As Double)
        m_fz = value
      End Set
    End Property

    ''' <summary>
    ''' Restituisce o imposta la coppia intorno all'asse X.
    ''' </summary>
    Public Property [CoppiaX]() As Double
      Get
        Return m_cx
      End Get
      Set(value As Double)
        m_cx = value
      End Set
    End Property

    ''' <summary>
    ''' Restituisce o imposta la coppia intorno all'asse Y.
    ''' </summary>
    Public Property [CoppiaY]() As Double
      Get
        Return m_cy
      End Get
      Set(value As Double)
        m_cy = value
      End Set
    End Property

    ''' <summary>
    ''' Restituisce o imposta la coppia intorno all'asse Z.
    ''' </summary>
    Public Property [CoppiaZ]() As Double
      Get
        Return m_cz
      End Get
      Set(value As Double)
        m_cz = value
      End Set
    End Property
#End Region

#Region "ICloneable"
    Private Function ICloneable_Clone() As Object _
      Implements System.ICloneable.Clone
      Return Me.Clone()
    End Function

    Public Function Clone() As ForzeNodali
      ' All six components are doubles, so this copy is fully independent of the source.
      Return New ForzeNodali(m_fx, m_fy, m_fz, m_cx, m_cy, m_cz)
    End Function

    ' Uguaglianza
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      If obj Is Nothing Then Return False
      If Not TypeOf (obj) Is ForzeNodali Then Return False
      Dim fn As ForzeNodali = CType(obj, ForzeNodali)
      ' Components are compared exactly, with no tolerance, so values that differ only by rounding
      ' are unequal.
      If m_fx <> fn.m_fx Then Return False
      If m_fy <> fn.m_fy Then Return False
      If m_fz <> fn.m_fz Then Return False
      If m_cx <> fn.m_cx Then Return False
      If m_cy <> fn.m_cy Then Return False
      If m_cz <> fn.m_cz Then Return False
      Return True
    End Function
    Public Shared Operator =(ByVal a As ForzeNodali, ByVal b As ForzeNodali) As Boolean
      If a Is Nothing Then Return b Is Nothing
      Return a.Equals(b)
    End Operator
    Public Shared Operator <>(ByVal a As ForzeNodali, ByVal b As ForzeNodali) As Boolean
      Return Not a = b
    End Operator
#End Region

#Region "Xml.Conv"
    Private Const NOME_ELE As String = "Fs3Nodo_ForzeNodali"
    Private Const NOME_VER As String = "1.0"

    ''' <summary>
    ''' Converte l'oggetto in un insieme di dati da trascrivere in un documento 
    ''' XML.
    ''' </summary>
    ''' <param name="wrt">Oggetto <see cref="System.Xml.XmlWriter">XmlWriter
    ''' </see> per la scrittura dei dati.</param>
    ''' <param name="ns_uri">Namespace dell'elemento radice.</param>
    Public Sub ConvertiInXml(wrt As System.Xml.XmlWriter, ns_uri As String) _
      Implements IXmlConvertibile.ConvertiInXml

      wrt.WriteStartElement(NOME_ELE, ns_uri)
      wrt.WriteAttributeString("versione", ns_uri, NOME_VER)

      ' XmlConvert.ToString writes doubles in a culture-independent form, so the file reads back
      ' the same under any regional settings.
      wrt.WriteAttributeString("fx", ns_uri, sysX.XmlConvert.ToString(m_fx))
      wrt.WriteAttributeString("fy", ns_uri, sysX.XmlConvert.ToString(m_fy))
      wrt.WriteAttributeString("fz", ns_uri, sysX.XmlConvert.ToString(m_fz))
      wrt.WriteAttributeString("cx", ns_uri, sysX.XmlConvert.ToString(m_cx))
      wrt.WriteAttributeString("cy", ns_uri, sysX.XmlConvert.ToString(m_cy))
      wrt.WriteAttributeString("cz", ns_uri, sysX.XmlConvert.ToString(m_cz))

      wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Ripristina i dati precedentemente scritti in un documento XML.
    ''' </summary>
    ''' <param name="rdr">Oggetto <see cref="System.Xml.XmlReader">XmlReader
    ''' </see> da cui leggere i dati.</param>
    ''' <param name="ns_uri">Namepsace degli elementi da leggere.</param>
    Public Sub ConvertiDaXml(rdr As System.Xml.XmlReader, ns_uri As String) _
      Implements IXmlConvertibile.ConvertiDaXml

      If rdr.NodeType <> Xml.XmlNodeType.Element OrElse _
        rdr.LocalName <> NOME_ELE Then _
        Throw New ErrXmlConvNomeElementoException(NOME_ELE, rdr.LocalName)

      If Not rdr.MoveToFirstAttribute() OrElse _
            rdr.LocalName <> "versione" Then _
              Throw New ErrXmlConvAttributoMancanteException( _
                NOME_ELE, "versione")
      If rdr.Value <> NOME_VER Then _
        Throw New ErrXmlConvVersioneException(NOME_ELE, rdr.Value)
      Do While rdr.MoveToNextAttribute()
        Select Case rdr.LocalName
          Case "fx" : m_fx = sysX.XmlConvert.ToDouble(rdr.Value)
          Case "fy" : m_fy = sysX.XmlConvert.ToDouble(rdr.Value)
          Case "fz" : m_fz = sysX.XmlConvert.ToDouble(rdr.Value)
          Case "cx" : m_cx = sysX.XmlConvert.ToDouble(rdr.Value)
          Case "cy" : m_cy = sysX.XmlConvert.ToDouble(rdr.Value)
          Case "cz" : m_cz = sysX.XmlConvert.ToDouble(rdr.Value)
        End Select
      Loop

      ' After the attribute loop the reader is still on the last attribute. Skip moves to the
      ' owning element and past its whole subtree, so the reader ends up on the node that follows
      ' this element.
      rdr.Skip()
    End Sub

    ''' <summary>
    ''' Restituisce il nome dell'elemento xml associato a questo tipo di oggetto.
    ''' </summary>
    Public Shared Function NomeElementoXml( _
        ByVal ns_prefix As String _
      ) As String
      If String.IsNullOrEmpty(ns_prefix) Then Return NOME_ELE
      Return ns_prefix & ":" & NOME_ELE
    End Function
#End Region

  End Class
#End Region

End Class
