Option Explicit On
Option Strict On
Option Infer Off

Imports System.Xml
Imports System.Xml.Schema
Imports MdlUtils32

''' <summary>
''' Classe base per tutti gli elementi utilizzabili.
''' </summary>
<Serializable()> _
Public MustInherit Class Fs3Elemento
  Implements System.ICloneable
  Implements IErrAutoDiagnosi, IXmlConvertibile
  ''' <summary>
  ''' Node slots, sized at construction by AssegnaNumeroNodi. A slot stays Nothing until set
  ''' through Nodo, and Controlla reports every empty slot.
  ''' </summary>
  Private m_ndi() As Fs3Nodo
  Private m_n As String
  Private m_id As Integer

  ''' <summary>
  ''' Ritorna True se l'elemento e' caricato.
  ''' </summary>
  Protected Friend MustOverride ReadOnly Property Caricato() As Boolean

  ''' <summary>
  ''' Calcola lla matrice di rigidezza dell'elemento.
  ''' </summary>
  ''' <param name="m">Matrice della rigidezza.</param>
  Protected Friend MustOverride Sub CalcolaRigidezza(m As MatMatrice)

  ''' <summary>
  ''' Calcola le forze nodali risultanti dalle forze distribuite
  ''' sull'elemento.
  ''' </summary>
  ''' <param name="v">Vettore dei carici risultanti.</param>
  Protected Friend MustOverride Sub CalcolaForzeNodali(v As MatVettore)

  ''' <summary>
  ''' Derived classes return their own type; ICloneable.Clone is routed here.
  ''' </summary>
  Public MustOverride Function Clone() As Fs3Elemento
  ''' <summary>
  ''' Crea una nuova istanza dell'elemento.
  ''' </summary>
  ''' <param name="nnd">Il numero di nodi.</param>
  Protected Sub New(nnd As Integer)
    Me.New(nnd, String.Empty)
  End Sub
  ''' <summary>
  ''' Crea una nuova istanza dell'elemento.
  ''' </summary>
  ''' <param name="nnd">Il numero di nodi.</param>
  ''' <param name="n">Il nome dell'elemento</param>
  Protected Sub New(nnd As Integer, n As String)
    m_n = n
    m_id = 0
    AssegnaNumeroNodi(nnd)
  End Sub

  ''' <summary>
  ''' Crea una nuova istanza dell'elemento.
  ''' </summary>
  ''' <param name="e">Elemento d'origine.</param>
  Protected Sub New(e As Fs3Elemento)
    ' Only node references are copied, since Fs3Nodo is a reference type, so the copy shares its
    ' nodes with e. e must not be Nothing.
    ReDim m_ndi(e.m_ndi.Length - 1)
    Array.Copy(e.m_ndi, m_ndi, m_ndi.Length)
    m_n = e.m_n
    m_id = e.m_id
  End Sub

  ''' <summary>
  ''' Ritorna il numero di nodi dell'elemento.
  ''' </summary>
  Public ReadOnly Property NumeroNodi() As Integer
    Get
      Return m_ndi.Length
    End Get
  End Property

  ''' <summary>
  ''' Ritorna il nodo i-esimo.
  ''' </summary>
  ''' <param name="i">Numero del nodo [0..NumeroNodi-1].</param>
  Default Public Property Nodo(i As Integer) As Fs3Nodo
    Get
      ' The index must lie in [0..NumeroNodi-1]; any other index throws
      ' IndexOutOfRangeException.
      Return m_ndi(i)
    End Get
    Set(value As Fs3Nodo)
      m_ndi(i) = value
    End Set
  End Property

  ''' <summary>
  ''' Ritorna o imposta il nome dell'elemento.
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
  ''' Ritorna o assegna l'id dell'elemento.
  ''' </summary>
  ''' <remarks>
  ''' L'id e' intero non negativo.
  ''' </remarks>
  Public Property Id() As Integer
    Get
      Return m_id
    End Get
    Friend Set(value As Integer)
      ' Settable only within the assembly. The non-negative rule in the remarks is not enforced
      ' here.
      m_id = value
    End Set
  End Property

  ''' <summary>
  ''' Ritorna True se l'elemento ha bisogno di analisi non lineare.
  ''' </summary>
  Protected Friend Overridable ReadOnly Property NonLineare() As Boolean
    Get
      Return False
    End Get
  End Property

  ''' <summary>
  ''' Assegna il nuemro di nodi cancellando gli esitenti.
  ''' </summary>
  ''' <param name="nnd">Nuovo numero di nodi.</param>
  Protected Sub AssegnaNumeroNodi(nnd As Integer)
    ' Existing nodes are discarded. nnd = 0 gives an empty array, so the element has no nodes
    ' and Controlla finds nothing to report.
    ReDim m_ndi(nnd - 1)
    For i As Integer = 0 To m_ndi.Length - 1
      m_ndi(i) = Nothing
    Next
  End Sub

  ''' <summary>
  ''' Avvia l'analisi non lineare.
  ''' </summary>
  Protected Friend Overridable Sub NonLineareAvvia()
  End Sub

  ''' <summary>
  ''' Attualizza l'elemento dando che e' stato ottenuto
  ''' l'equilibrio globale con le sollecitazioni precedenti.
  ''' </summary>
  Protected Friend Overridable Sub NonLineareAggiorna()
  End Sub

  ''' <summary>
  ''' Ritorna la percentuale d'errore coinvolta nella modifica dell'elemento
  ''' allo stato corrente in relazione alle sollecitazioni precedenti.
  ''' </summary>
  ''' <returns>La percentuale d'errore [0..1]</returns>
  Protected Friend Overridable Function NonLineareErrore() As Double
    Return 0R
  End Function

  ''' <summary>
  ''' Controlla i dati inseriti nell'elemento.
  ''' </summary>
  ''' <returns>Numero di errori riscontrati.</returns>
  Public Function Controlla() As Integer Implements IErrAutoDiagnosi.Controlla
    Dim aes As New ErrAscoltaEccezione(Nothing, False)
    Return Me.Controlla(aes)
  End Function

  ''' <summary>
  ''' Controlla i dati inseriti nell'elemento.
  ''' </summary>
  ''' <param name="aee">Analizzatore errore.</param>
  ''' <returns>Numero di errori riscontrati.</returns>
  Public Overridable Function Controlla(aee As IErrAscoltatoreEsteso) As Integer _
  Implements IErrAutoDiagnosi.Controlla
    ' Counted as a difference so that errors already held by aee are excluded. Node numbers in
    ' the message are 1-based.
    Dim ne As Integer = aee.NumeroErrori
    For i As Integer = 0 To m_ndi.Length - 1
      If m_ndi(i) Is Nothing Then
        aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"": nodo {2} non assegnato.", m_id, m_n, i + 1),
                   Err.LivelloErrore.Errore)
      End If
    Next
    Return aee.NumeroErrori - ne
  End Function

  ''' <summary>
  ''' Implemntazione del metodo Clone di ICloneable.
  ''' Richiama la funzione Clone.
  ''' </summary>
  ''' <returns>Copia dell'oggetto.</returns>
  Private Function CloneICloneable() As Object Implements System.ICloneable.Clone
    ' The overridable Clone keeps the runtime type of the copy.
    Return Me.Clone()
  End Function

  Public Overrides Function Equals(obj As Object) As Boolean
    If obj Is Nothing Then : Return False : End If
    ' Any Fs3Elemento passes here; the derived Equals methods add their own type check.
    If Not TypeOf (obj) Is Fs3Elemento Then : Return False : End If
    Dim op As Fs3Elemento = DirectCast(obj, Fs3Elemento)
    If m_ndi.Length <> op.m_ndi.Length Then : Return False : End If
    For i As Integer = 0 To m_ndi.Length - 1
      ' Nodes are compared slot by slot with the Fs3Nodo = operator, so node order matters.
      If m_ndi(i) <> op.m_ndi(i) Then : Return False : End If
    Next
    If m_n <> op.m_n Then : Return False : End If
    If m_id <> op.m_id Then : Return False : End If
    Return True
  End Function

  Public Overloads Shared Operator =(a As Fs3Elemento, b As Fs3Elemento) As Boolean
    ' A Nothing left operand equals only a Nothing right operand.
    If a Is Nothing Then : Return b Is Nothing : End If
    Return a.Equals(b)
  End Operator
  Public Overloads Shared Operator <>(a As Fs3Elemento, b As Fs3Elemento) As Boolean
    Return Not (a = b)
  End Operator

  Public Overridable Sub ConvertiInXml(wrt As XmlWriter, ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
    wrt.WriteStartElement("Fs3Elemento", ns_uri)
    wrt.WriteAttributeString("versione", ns_uri, "1.0")
    wrt.WriteAttributeString("n", ns_uri, m_n)
    wrt.WriteAttributeString("id", ns_uri, XmlConvert.ToString(m_id))
    ' The base element is written empty; this method writes no node references.
    wrt.WriteEndElement()
  End Sub
  Public Overridable Sub ConvertiDaXml(rdr As XmlReader, ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
    If rdr.NodeType <> XmlNodeType.Element OrElse
       rdr.LocalName <> "Fs3Elemento" Then
      Throw New ErrXmlConvNomeElementoException("Fs3Elemento", rdr.LocalName)
    End If

    ' Legge gli attributi
    If Not rdr.MoveToFirstAttribute OrElse
       rdr.LocalName <> "versione" Then
      Throw New ErrXmlConvAttributoMancanteException("Fs3Elemento", "versione")
    ElseIf rdr.Value <> "1.0" Then
      Throw New ErrXmlConvVersioneException("Fs3Elemento", rdr.Value)
    End If
    ' After versione, attributes may come in any order. Unknown ones are ignored, and a missing
    ' n or id keeps its current value.
    Do While rdr.MoveToNextAttribute
      Select Case rdr.LocalName
        Case "n"
          m_n = rdr.Value
        Case "id"
          m_id = XmlConvert.ToInt32(rdr.Value)
      End Select
    Loop

    rdr.Skip()
  End Sub
  Public Shared Function NomeElementoXml(ns_prefix As String) As String
    If String.IsNullOrEmpty(ns_prefix) Then
      Return "Fs3Elemento"
    Else
      Return ns_prefix & ":Fs3Elemento"
    End If
  End Function

  Public NotInheritable Class ConfrontaPerIdCrescente
    Implements System.Collections.IComparer, System.Collections.Generic.IComparer(Of Fs3Elemento)

    Public Function Compare(a As Object, b As Object) As Integer Implements System.Collections.IComparer.Compare
      ' Nothing sorts before any element in both comparers.
      If a Is Nothing AndAlso b Is Nothing Then : Return 0 : End If
      If a Is Nothing Then : Return -1 : End If
      If b Is Nothing Then : Return 1 : End If

      Dim na As Fs3Elemento = DirectCast(a, Fs3Elemento)
      Dim nb As Fs3Elemento = DirectCast(b, Fs3Elemento)
      Return Compare(na, nb)
    End Function

    Public Function Compare(a As Fs3Elemento,
                            b As Fs3Elemento) As Integer Implements System.Collections.Generic.IComparer(Of Fs3Elemento).Compare
      ' Both arguments must be non-Nothing, because this overload has no null check. Equal ids
      ' compare as 0.
      If a.Id < b.Id Then : Return -1
      ElseIf a.Id > b.Id Then : Return 1
      Else : Return 0
      End If
    End Function
  End Class

  Public NotInheritable Class ConfrontaPerIdDecrescente
    Implements System.Collections.IComparer, System.Collections.Generic.IComparer(Of Fs3Elemento)

    Public Function Compare(a As Object, b As Object) As Integer Implements System.Collections.IComparer.Compare
      If a Is Nothing AndAlso b Is Nothing Then : Return 0 : End If
      If a Is Nothing Then : Return -1 : End If
      If b Is Nothing Then : Return 1 : End If

      Dim na As Fs3Elemento = DirectCast(a, Fs3Elemento)
      Dim nb As Fs3Elemento = DirectCast(b, Fs3Elemento)
      Return Compare(na, nb)
    End Function

    Public Function Compare(a As Fs3Elemento,
                            b As Fs3Elemento) As Integer Implements System.Collections.Generic.IComparer(Of Fs3Elemento).Compare
      ' Reversed signs give descending ids, but the untyped overload still puts Nothing first.
      If a.Id < b.Id Then : Return 1
      ElseIf a.Id > b.Id Then : Return -1
      Else : Return 0
      End If
    End Function
  End Class

End Class
