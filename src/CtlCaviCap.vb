Option Explicit On
Option Strict On
Option Infer Off

Imports System.Xml
Imports System.Drawing

''' <summary>
''' Classe che definisce una collezione di Trefoli e una collezione di Trecce040419.
''' Possiede uno stato che quantifica il loro numero e permette di modificare quali siano predefiniti.
''' Fornisce metodi per l'aggiunta, l'eliminazione (svuotamento) e l'inserimento di nuovi
''' Trefoli e Trecce.
''' Implementa i metodi di CtlCatalogo per esporre la collezione di Trefoli e di Trecce
''' in un modo uniforme a quello delle altre collezioni.
''' </summary>
''' <remarks>
''' I metodi di aggiunta e svuotamento (Aggiungi, Svuota) si testano senza ulteriori informazioni
''' sull'estensione degli indici; quelli di eliminazione e di inserimento mediante indice (Elimina, Inserisci) richiedono
''' la validità dell'indice.<br></br>
''' I nomi possono essere duplicati.<br></br>
''' I valori Trefoli e Trecce predefiniti possono essere validi anche per collezioni vuote: in tal caso, tuttavia, non possono essere
''' indicati indici prima che dei Trefoli e di delle Trecce siano stati inseriti nelle relative collezioni.
''' </remarks>
<Serializable()>
Partial Public NotInheritable Class CtlCaviCap _
	    : Inherits CtlCatalogo _
	    : Implements Generic.IList(Of CtlTrefoloCap), Generic.ICollection(Of CtlTrefoloCap), Generic.IEnumerable(Of CtlTrefoloCap) _
	    , Generic.IList(Of CtlTrecciaCap), Generic.ICollection(Of CtlTrecciaCap), Generic.IEnumerable(Of CtlTrecciaCap), Runtime.Serialization.ISerializable
	''<Summary>
	''Dà un'istanza contenente un catalogo completo e predefinito
	''</Summary>
	Public Shared Function CreaPredefinito() As CtlCaviCap
		' No default is set, so both stay -1. Names may repeat when their notes differ, as for the
		' two pairs of T15 entries. The result holds 16 strands, indices 0 to 15, and 7 braids,
		' indices 0 to 6.
		Dim cat As New CtlCaviCap
		cat.TrfAggiungi("1/4"" S", System.String.Empty, 0.685, 0.282, Color.Blue)
		cat.TrfAggiungi("1/4""", System.String.Empty, 0.63, 0.25, Color.Blue)
		cat.TrfAggiungi("5/16""", System.String.Empty, 0.79, 0.39, Color.Blue)
		cat.TrfAggiungi("3/8""", System.String.Empty, 0.93, 0.52, Color.Blue)
		cat.TrfAggiungi("3/8"" S", System.String.Empty, 0.96, 0.55, Color.Blue)
		cat.TrfAggiungi("7/16""", System.String.Empty, 1.1, 0.75, Color.Blue)
		cat.TrfAggiungi("1/2"" (T13) normale", "norma BS 5896/80", 1.25, 0.93, Color.Blue)
		cat.TrfAggiungi("1/2"" (T13) super", "norma BS 5896/80", 1.29, 1.0, Color.Blue)
		cat.TrfAggiungi("1/2"" (T13) Qualità 270", "norma ASTM A416/98", 1.27, 0.987, Color.Blue)
		cat.TrfAggiungi("6/10"" (T15) normale", "norma BS 5896/80", 1.52, 1.39, Color.Blue)
		cat.TrfAggiungi("6/10"" (T15) super", "norma BS 5896/80", 1.57, 1.5, Color.Blue)
		cat.TrfAggiungi("6/10"" (T15) normale", "Standard francese e pr EN 10138", 1.52, 1.4, Color.Blue)
		cat.TrfAggiungi("6/10"" (T15) super", "Standard francese e pr EN 10138", 1.57, 1.5, Color.Blue)
		cat.TrfAggiungi("6/10"" (T15) Qualità 270", "norma ASTM A416/98", 1.524, 1.4, Color.Blue)
		cat.TrfAggiungi("6/10"" (T15) Compatto", "norma ASTM A779/90", 1.52, 1.65, Color.Blue)
		cat.TrfAggiungi("7/10""", System.String.Empty, 1.82, 2.0, Color.Blue)

		cat.TrcAggiungi("2 x 2", System.String.Empty, 0.4, 0.0628, Color.Blue)
		cat.TrcAggiungi("3 x 2", System.String.Empty, 0.435, 0.0941, Color.Blue)
		cat.TrcAggiungi("2 x 2.25", System.String.Empty, 0.45, 0.0795, Color.Blue)
		cat.TrcAggiungi("3 x 2.25", System.String.Empty, 0.485, 0.119, Color.Blue)
		cat.TrcAggiungi("2 x 2.40", System.String.Empty, 0.48, 0.0906, Color.Blue)
		cat.TrcAggiungi("3 x 2.40", System.String.Empty, 0.52, 0.136, Color.Blue)
		cat.TrcAggiungi("3 x 3", System.String.Empty, 0.65, 0.212, Color.Blue)
		Return cat
	End Function
    ''<Summary>
    ''Costruisce un'istanza senza dati
    ''</Summary>
    Public Sub New()
        MyBase.New()
        m_trefoli = New Generic.List(Of CtlTrefoloCap)
        ' -1 means no default entry.
        m_trefolo_pred = -1
        m_trecce = New Generic.List(Of CtlTrecciaCap)
        m_treccia_pred = -1
    End Sub
    Public Sub New(o As CtlCaviCap)
        MyBase.New(o)
        ' Each entry is copied through its own copy constructor, so edits to the clone's entries
        ' do not reach the source. The default indices are copied unchanged because the order is
        ' preserved.
        m_trefoli = New Generic.List(Of CtlTrefoloCap)(o.m_trefoli.Count)
        For Each trf As CtlTrefoloCap In o.m_trefoli
            m_trefoli.Add(New CtlTrefoloCap(trf))
        Next
        m_trefolo_pred = o.m_trefolo_pred
        m_trecce = New Generic.List(Of CtlTrecciaCap)(o.m_trecce.Count)
        For Each trc As CtlTrecciaCap In o.m_trecce
            m_trecce.Add(New CtlTrecciaCap(trc))
        Next
        m_treccia_pred = o.m_treccia_pred
    End Sub
	 ''<Summary>
	 ''Costruttore protetto per la deserializzazione
	 ''</Summary>
	 Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		  ' Keys must match those written by GetObjectData. The count comes first so the item keys
		  ' Trefolo0 ... Trefolo(n-1) can be enumerated.
		  Dim num As Int32 = info.GetInt32("NumTrefoli")
		  m_trefoli = New Generic.List(Of CtlTrefoloCap)(num)
		  For i As Int32 = 0 To num - 1
			  m_trefoli.Add(DirectCast(info.GetValue("Trefolo" + i.ToString(), GetType(CtlTrefoloCap)), CtlTrefoloCap))
		  Next
		  m_trefolo_pred = info.GetInt32("TrefoloPred")
		  num = info.GetInt32("NumTrecce")
		  m_trecce = New Generic.List(Of CtlTrecciaCap)(num)
		  For i As Int32 = 0 To num - 1
			  m_trecce.Add(DirectCast(info.GetValue("Treccia" + i.ToString(), GetType(CtlTrecciaCap)), CtlTrecciaCap))
		  Next
		  m_treccia_pred = info.GetInt32("TrecciaPred")
	 End Sub
	 ''<Summary>
	 ''serializza l'oggetto
	 ''</Summary>
	 Private Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		  ' Key names and count-first order must mirror the deserialization constructor.
		  info.AddValue("NumTrefoli", m_trefoli.Count)
		  For i As Int32 = 0 To m_trefoli.Count - 1
			  info.AddValue("Trefolo" + i.ToString(), m_trefoli(i), GetType(CtlTrefoloCap))
		  Next
		  info.AddValue("TrefoloPred", m_trefolo_pred)
		  info.AddValue("NumTrecce", m_trecce.Count)
		  For i As Int32 = 0 To m_trecce.Count - 1
			  info.AddValue("Treccia" + i.ToString(), m_trecce(i), GetType(CtlTrecciaCap))
		  Next
		  info.AddValue("TrecciaPred", m_treccia_pred)
	 End Sub
	 ''<Summary>
	 ''Dà il numero di Trefoli presenti
	 ''</Summary>
	 Public ReadOnly Property TrfNumero() As Int32
		  Get
				Return m_trefoli.Count
		  End Get
	 End Property
	 ''<Summary>
	 ''Dà o imposta il Trefolo predefinito, indicandone indice
	 ''</Summary>
	 ''<Remarks>
	 ''Ponendo un valore minore di 0, si annullano.<br></br>
	 ''Se il valore supera il numero di Trefoli o di Trecce, si annullano.
	 ''</Remarks>
	  Public Property TrfPredefinito() As Int32
		  Get
			  Return m_trefolo_pred
		  End Get
		  Set(ByVal value As Int32)
			  ' Any value out of range, including one just past the end, clears the default to -1
			  ' instead of throwing. With the 16 strands of CreaPredefinito, 15 is kept and 16
			  ' becomes -1.
			  If (value < 0 OrElse value > m_trefoli.Count - 1) Then
				  m_trefolo_pred = -1
			  Else
				  m_trefolo_pred = value
			  End If
		  End Set
	 End Property
    ''<Summary>
    ''Dà l'elemento che avere indice i
    ''</Summary>
    Default Public ReadOnly Property Trefolo(ByVal i As Int32) As CtlTrefoloCap
         Get
             Return m_trefoli(i)
         End Get
	 End Property
	 ''<Summary>
	 ''Dà la Treccia che avere indice i
	 ''</Summary>
	 Public ReadOnly Property Treccia(ByVal i As Int32) As CtlTrecciaCap
		  Get
				Return m_trecce(i)
		  End Get
	 End Property
	 ''<Summary>
	 ''Dà il numero di Trecce presenti
	 ''</Summary>
	 Public ReadOnly Property TrcNumero() As Int32
		  Get
				Return m_trecce.Count
		  End Get
	 End Property
	 ''<Summary>
	 ''Dà o imposta la Treccia predefinita, indicandone indice
	 ''</Summary>
	 ''<Remarks>
	 ''Ponendo un valore minore di 0, si annullano.<br></br>
	 ''Se il valore supera il numero di Trefoli o di Trecce, si annullano.
	 ''</Remarks>
	 Public Property TrcPredefinito() As Int32
		  Get
			  Return m_treccia_pred
		  End Get
		  Set(ByVal value As Int32)
			  ' Same rule for braids: with the 7 predefined braids, 6 is kept and 7 becomes -1.
			  If (value < 0 OrElse value > m_trecce.Count - 1) Then
				  m_treccia_pred = -1
			  Else
				  m_treccia_pred = value
			  End If
		  End Set
	 End Property
	 ''<Summary>
	 ''Aggiunge un Trefolo
	 ''</Summary>
	 Public Sub TrfAggiungi()
		  TrfAggiungi(New CtlTrefoloCap())
	 End Sub
	 ''<Summary>
	 ''Aggiunge un Trefolo fornito come argomento
	 ''</Summary>
	 Public Sub TrfAggiungi(ByVal tr As CtlTrefoloCap)
		  m_trefoli.Add(tr)
	 End Sub
	 ''<Summary>
	 ''Aggiunge un Trefolo fornendone i dati fondamentali
	 ''</Summary>
	 Public Sub TrfAggiungi(ByVal nome As String, ByVal note As String, ByVal dn As Double, ByVal an As Double, ByVal cl As Color)
		  m_trefoli.Add(New CtlTrefoloCap(nome, note, dn, an, cl))
	 End Sub
	 ''<Summary>
	 ''Inserisce un Trefolo (fornito come argomento) all'indice indicato
	 ''</Summary>
	 Public Sub TrfInserisci(ByVal ind As Int32, ByVal tr As CtlTrefoloCap)
		  m_trefoli.Insert(ind, tr)
		  ' Insert runs first, so an invalid index throws before the default is touched. An insert
		  ' at or before the default pushes it one place right; for example, default 3 and insert
		  ' at 2 gives default 4. A default of -1 is never shifted, because a valid index is never
		  ' below 0.
		  If (ind <= m_trefolo_pred) Then
				m_trefolo_pred += 1
		  End If
	 End Sub
	 ''<Summary>
	 ''Inserisce un Trefolo (fornendo i dati fondamentali) all'indice indicato
	 ''</Summary>
	 Public Sub TrfInserisci(ByVal ind As Int32, ByVal nome As String, ByVal note As String, ByVal dn As Double, ByVal an As Double, ByVal cl As Color)
		  m_trefoli.Insert(ind, New CtlTrefoloCap(nome, note, dn, an, cl))
		  ' Same shift rule as the other overload: the default moves right only when the new entry
		  ' goes at or before it.
		  If (ind <= m_trefolo_pred) Then
				m_trefolo_pred += 1
		  End If
	 End Sub
	 ''<Summary>
	 ''Elimina il Trefolo che ha indice i
	 ''</Summary>
	 Public Sub TrfElimina(ByVal ind As Int32)
		  ' RemoveAt runs first, so an invalid index throws with the default unchanged. Removing
		  ' the default clears it to -1. Removing an entry before it shifts it left; for example,
		  ' default 5 and removal of 2 gives default 4.
		  m_trefoli.RemoveAt(ind)
		  If (ind = m_trefolo_pred) Then
				m_trefolo_pred = -1
		  ElseIf (ind < m_trefolo_pred) Then
				m_trefolo_pred -= 1
		  End If
	 End Sub
	 ''<Summary>
	 ''Elimina l'ultimo Trefolo
	 ''</Summary>
	 Public Sub TrfRimuovi()
		  ' The check comes before the removal because Count drops afterwards. On an empty list
		  ' Count - 1 is -1, so the default is set to -1 and RemoveAt(-1) then throws
		  ' ArgumentOutOfRangeException.
		  If (m_trefolo_pred = m_trefoli.Count - 1) Then
				m_trefolo_pred = -1
		  End If
		  m_trefoli.RemoveAt(m_trefoli.Count - 1)
	 End Sub
    ''<Summary>
    ''Svuota la collezione di Trefoli
    ''</Summary>
	 Public Sub TrfSvuota()
        m_trefoli.Clear()
        m_trefolo_pred = -1
    End Sub
	 ''<Summary>
	 ''Aggiunge una Treccia
	 ''</Summary>
	 Public Sub TrcAggiungi()
		 TrcAggiungi(New CtlTrecciaCap())
	 End Sub
	 ''<Summary>
	 ''Aggiunge una Treccia fornita come argomento
	 ''</Summary>
	 Public Sub TrcAggiungi(ByVal tr As CtlTrecciaCap)
		  m_trecce.Add(tr)
	 End Sub
	 ''<Summary>
	 ''Aggiunge una Treccia fornendone i dati fondamentali
	 ''</Summary>
	 Public Sub TrcAggiungi(ByVal nome As String, ByVal note As String, ByVal dn As Double, ByVal an As Double, ByVal cl As Color)
		  m_trecce.Add(New CtlTrecciaCap(nome, note, dn, an, cl))
	 End Sub
	 ''<Summary>
	 ''Inserisce una Treccia (fornita come argomento) all'indice indicato
	 ''</Summary>
	 Public Sub TrcInserisci(ByVal ind As Int32, ByVal tr As CtlTrecciaCap)
		  m_trecce.Insert(ind, tr)
		  If (ind <= m_treccia_pred) Then
				m_treccia_pred += 1
		  End If
	 End Sub
	 ''<Summary>
	 ''Inserisce una Treccia (fornendo i dati fondamentali) all'indice indicato
	 ''</Summary>
	 Public Sub TrcInserisci(ByVal ind As Int32, ByVal nome As String, ByVal note As String, ByVal dn As Double, ByVal an As Double, ByVal cl As Color)
		  m_trecce.Insert(ind, New CtlTrecciaCap(nome, note, dn, an, cl))
		  If (ind <= m_treccia_pred) Then
				m_treccia_pred += 1
		  End If
	 End Sub
	 ''<Summary>
	 ''Elimina la Treccia che ha indice i
	 ''</Summary>
	 Public Sub TrcElimina(ByVal ind As Int32)
		  m_trecce.RemoveAt(ind)
		  If (ind = m_treccia_pred) Then
				m_treccia_pred = -1
		  ElseIf (ind < m_treccia_pred) Then
				m_treccia_pred -= 1
		  End If
	 End Sub
	 ''<Summary>
	 ''Elimina l'ultima Treccia
	 ''</Summary>
	 Public Sub TrcRimuovi()
		  ' Same order as TrfRimuovi: the default is tested against the last index before that
		  ' entry goes. An empty list throws at RemoveAt.
		  If (m_treccia_pred = m_trecce.Count - 1) Then
				m_treccia_pred = -1
		  End If
		  m_trecce.RemoveAt(m_trecce.Count - 1)
	 End Sub
    ''<Summary>
    ''Svuota la collezione di Trecce
    ''</Summary>
	 Public Sub TrcSvuota()
		 m_trecce.Clear()
		 m_treccia_pred = -1
	 End Sub
    ''<Summary>
    ''Ordina l'elenco secondo l'ordine crescente dei nomi
    ''</Summary>
	 Public Sub CtlOrdinaPerNomeCres()
		 Ordina(New CtlTrefoloCap.ConfrontaPerNomeCres(), New CtlTrecciaCap.ConfrontaPerNomeCres())
	 End Sub
	 ''<Summary>
	 ''Ordina l'elenco secondo l'ordine decrescente dei nomi
	 ''</Summary>
	 Public Sub CtlOrdinaPerNomeDecr()
		 Ordina(New CtlTrefoloCap.ConfrontaPerNomeDecr(), New CtlTrecciaCap.ConfrontaPerNomeDecr())
	 End Sub
    ''<Summary>
    ''Ordina l'elenco secondo l'ordine numerico crescente del diametro nominale
    ''</Summary>
    Public Sub CtlOrdinaPerDiametroNominaleCres()
		  Ordina(New CtlTrefoloCap.ConfrontaPerDiametroNominaleCres(), New CtlTrecciaCap.ConfrontaPerDiametroNominaleCres())
    End Sub
	 ''<Summary>
	 ''Ordina l'elenco secondo l'ordine numerico decrescente del diametro nominale
	 ''</Summary>
	 Public Sub CtlOrdinaPerDiametroNominaleDecr()
		 Ordina(New CtlTrefoloCap.ConfrontaPerDiametroNominaleDecr(), New CtlTrecciaCap.ConfrontaPerDiametroNominaleDecr())
	 End Sub
    ''<Summary>
    ''Ordina l'elenco secondo l'ordine numerico crescente dell'area nominale
    ''</Summary>
    Public Sub CtlOrdinaPerAreaNominaleCres()
		 Ordina(New CtlTrefoloCap.ConfrontaPerAreaNominaleCres(), New CtlTrecciaCap.ConfrontaPerAreaNominaleCres())
    End Sub
	 ''<Summary>
	 ''Ordina l'elenco secondo l'ordine numerico decrescente dell'area nominale
	 ''</Summary>
	 Public Sub CtlOrdinaPerAreaNominaleDecr()
		 Ordina(New CtlTrefoloCap.ConfrontaPerAreaNominaleDecr(), New CtlTrecciaCap.ConfrontaPerAreaNominaleDecr())
	 End Sub
	 ''<Summary>
	 ''Ordina l'elenco secondo un dato ordine
	 ''</Summary>
	 Private Sub Ordina(ByVal or_trf As Generic.IComparer(Of CtlTrefoloCap), ByVal or_trc As Generic.IComparer(Of CtlTrecciaCap))
		  ' The default entries are held by reference across the sort and located again
		  ' afterwards, because Sort moves elements and the stored index would otherwise point at
		  ' whatever entry lands in that slot. IndexOf matches by Equals, so when two entries
		  ' compare equal the default becomes the first of them.
		  Dim trf As CtlTrefoloCap = Nothing
		  If (m_trefolo_pred >= 0) Then
				trf = m_trefoli(m_trefolo_pred)
		  End If
		  Dim trc As CtlTrecciaCap = Nothing
		  If (m_treccia_pred >= 0) Then
				trc = m_trecce(m_treccia_pred)
		  End If
		  m_trefoli.Sort(or_trf)
		  m_trecce.Sort(or_trc)
		  If (Not trf Is Nothing) Then
				m_trefolo_pred = m_trefoli.IndexOf(trf)
		  End If
		  If (Not trc Is Nothing) Then
				m_treccia_pred = m_trecce.IndexOf(trc)
		  End If
	 End Sub
	 ''<Summary>
	 ''Ordina l'elenco secondo un dato ordine
	 ''</Summary>
	 Private Sub Ordina(ByVal or_trf As Comparison(Of CtlTrefoloCap), ByVal or_trc As Comparison(Of CtlTrecciaCap))
		 ' Same steps as the comparer overload: the defaults are taken before sorting and found
		 ' again after it, so they follow their entries to their new positions.
		 Dim trf As CtlTrefoloCap = Nothing
		 If (m_trefolo_pred >= 0) Then
			 trf = m_trefoli(m_trefolo_pred)
		 End If
		 Dim trc As CtlTrecciaCap = Nothing
		 If (m_treccia_pred >= 0) Then
			 trc = m_trecce(m_treccia_pred)
		 End If
		 m_trefoli.Sort(or_trf)
		 m_trecce.Sort(or_trc)
		 If (Not trf Is Nothing) Then
			 m_trefolo_pred = m_trefoli.IndexOf(trf)
		 End If
		 If (Not trc Is Nothing) Then
			 m_treccia_pred = m_trecce.IndexOf(trc)
		 End If
	 End Sub
	 ''<Summary>
	 ''Restituisce il nome da utilizzare per l'elemento XML associato a questa classe, senza
	 ''alcun prefisso di spazio dei nomi
	 ''</Summary>
	 Public Overrides ReadOnly Property CtlNomeEleXML() As String
		 Get
			 Return CtlCaviCap.NomeElementoXml(Nothing)
		 End Get
	 End Property
	 ''<Summary>
	 ''Restituisce il numero di categorie gestite
	 ''</Summary>
	 Public Overrides ReadOnly Property CtlCatNumero() As Int32
		 Get
			 ' Must agree with the indices handled by CtlCatNome and CtlCatPredefinito: 0 for
			 ' strands and 1 for braids.
			 Return 2
		 End Get
	 End Property
	 ''<Summary>
	 ''Restituisce il nome della categoria di indice i
	 ''</Summary>
	 Public Overrides ReadOnly Property CtlCatNome(ByVal i As Int32) As String
		 Get
			 ' Indices other than 0 and 1 give Nothing.
			 Select Case i
				 Case 0
					 Return "Trefoli"
				 Case 1
					 Return "Trecce"
				 Case Else
					 Return Nothing
			 End Select
		 End Get
	 End Property
	 ''<Summary>
	 ''Restituisce o imposta l'indice dell'elemento predefinito della categoria di indice i
	 ''</Summary>
	 Public Overrides Property CtlCatPredefinito(ByVal i As Int32) As Int32
		  Get
				Select Case i
					Case 0
						Return TrfPredefinito
					Case 1
						Return TrcPredefinito
					Case Else
						Return -1
				End Select
		  End Get
		 Set(ByVal value As Int32)
				' Indices other than 0 and 1 are ignored.
				Select Case i
					Case 0
						TrfPredefinito = value
					Case 1
						TrcPredefinito = value
				End Select
		 End Set
	 End Property
	 ''<Summary>
	 ''Ordina l'elenco secondo l'ordine crescente del numero di scelte
	 ''</Summary>
	 Public Overrides Sub CtlOrdinaPerNumeroScelteCres()
		  Ordina(New Comparison(Of CtlTrefoloCap)(AddressOf CtlTrefoloCap.ConfrontaPerNumeroScelteCres), _
					New Comparison(Of CtlTrecciaCap)(AddressOf CtlTrecciaCap.ConfrontaPerNumeroScelteCres))
	 End Sub
	 ''<Summary>
	 ''Ordina l'elenco secondo l'ordine decrescente del numero di scelte
	 ''</Summary>
	 Public Overrides Sub CtlOrdinaPerNumeroScelteDecr()
		  Ordina(New Comparison(Of CtlTrefoloCap)(AddressOf CtlTrefoloCap.ConfrontaPerNumeroScelteDecr), _
					New Comparison(Of CtlTrecciaCap)(AddressOf CtlTrecciaCap.ConfrontaPerNumeroScelteDecr))
	 End Sub
	 ''<Summary>
	 ''Ordina l'elenco secondo l'ordine crescente del momento dell'ultima scelta
	 ''</Summary>
	 Public Overrides Sub CtlOrdinaPerDataUltimaSceltaCres()
		  Ordina(New Comparison(Of CtlTrefoloCap)(AddressOf CtlTrefoloCap.ConfrontaPerDataUltimaSceltaCres), _
					New Comparison(Of CtlTrecciaCap)(AddressOf CtlTrecciaCap.ConfrontaPerDataUltimaSceltaCres))
	 End Sub
	 ''<Summary>
	 ''Ordina l'elenco secondo l'ordine decrescente del momento dell'ultima scelta
	 ''</Summary>
	 Public Overrides Sub CtlOrdinaPerDataUltimaSceltaDecr()
		  Ordina(New Comparison(Of CtlTrefoloCap)(AddressOf CtlTrefoloCap.ConfrontaPerDataUltimaSceltaDecr), _
					New Comparison(Of CtlTrecciaCap)(AddressOf CtlTrecciaCap.ConfrontaPerDataUltimaSceltaDecr))
	 End Sub
	 ''<Summary>
	 ''Copia profonda (deve essere possibile) e restituzione di un oggetto identico
	 ''</Summary>
	 Public Overrides Function Clone() As CtlCatalogo
		  Return New CtlCaviCap(Me)
	 End Function
	 ''<Summary>
	 ''Confronto "profondo" tra istanze con copie
	 ''</Summary>
	 Public Overrides Function Equals(ByVal obj As Object) As Boolean
		  ' Base state, both lists element by element in order, and both defaults must all match.
		  ' The same entries in a different order compare unequal.
		  If (Not MyBase.Equals(obj)) Then
				Return False
		  End If
		  If (obj Is Nothing) Then
				Return False
		  End If
		  If (Not TypeOf obj Is CtlCaviCap) Then
				Return False
		  End If
		  Dim ccp As CtlCaviCap = DirectCast(obj, CtlCaviCap)
		  If (Not m_trefoli.Count = ccp.m_trefoli.Count) Then
				Return False
		  End If
		  For i As Int32 = 0 To m_trefoli.Count - 1
				If (Not (m_trefoli(i).Equals(ccp.m_trefoli(i)))) Then
					Return False
				End If
		  Next
		  If (Not m_trefolo_pred = ccp.m_trefolo_pred) Then
				Return False
		  End If
		  If (Not m_trecce.Count = ccp.m_trecce.Count) Then
				Return False
		  End If
		  For i As Int32 = 0 To m_trecce.Count - 1
				If (Not (m_trecce(i).Equals(ccp.m_trecce(i)))) Then
					Return False
				End If
		  Next
		  If (Not m_treccia_pred = ccp.m_treccia_pred) Then
				Return False
		  End If
		  Return True
	 End Function
	 ''<Summary>
	 ''Confronto tra istanze con copie
	 ''</Summary>
	 Public Overloads Shared Operator =(ByVal a As CtlCaviCap, ByVal b As CtlCaviCap) As Boolean
		  If (DirectCast(a, Object) Is Nothing) Then
				Return (DirectCast(b, Object) Is Nothing)
		  End If
		  ' Comparison is by content through Equals, not by reference.
		  Return a.Equals(b)
	 End Operator
	 ''<Summary>
	 ''Diverso tra istanze con copie
	 ''</Summary>
	 Public Overloads Shared Operator <>(ByVal a As CtlCaviCap, ByVal b As CtlCaviCap) As Boolean
		  Return Not (a = b)
	 End Operator
    ''<Summary>
    ''Trasforma in sotto-elemento XML, da scrivere sullo stream associato
    ''</Summary>
    Public Overrides Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String)
        ' Attribute order is part of the format, since ConvertiDaXml expects versione, ntf and ntc
        ' first. The counts tell the reader how many child elements belong to each list. Base
        ' content must precede the items.
        wrt.WriteStartElement(NomeElementoXml(Nothing), ns_uri)
        ' This must match the only version accepted by ConvertiDaXml.
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("ntf", ns_uri, System.Xml.XmlConvert.ToString(m_trefoli.Count))
        wrt.WriteAttributeString("ntc", ns_uri, System.Xml.XmlConvert.ToString(m_trecce.Count))
        wrt.WriteAttributeString("trfp", ns_uri, System.Xml.XmlConvert.ToString(m_trefolo_pred))
        wrt.WriteAttributeString("trcp", ns_uri, System.Xml.XmlConvert.ToString(m_treccia_pred))
        MyBase.ConvertiInXml(wrt, ns_uri)
        For i As Int32 = 0 To m_trefoli.Count - 1
            Me.m_trefoli(i).ConvertiInXml(wrt, ns_uri)
        Next
        For i As Int32 = 0 To m_trecce.Count - 1
            Me.m_trecce(i).ConvertiInXml(wrt, ns_uri)
        Next
        wrt.WriteEndElement()
    End Sub
    ''<Summary>
    ''Imposta lo stato decodificando gli attributi del nodo XML
    ''corrente del reader fornito, che deve essere relativo
    ''al tipo corretto e alla versione supportata.<br></br>
    ''Assume che il nodo corrente del reader sia l'elemento iniziale del 
    ''sotto-elemento da considerare e, al ritorno, che il nodo corrente sia l'elemento
    ''finale del sotto-elemento.
    ''</Summary>
    Public Overrides Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String)
        ' The first three attributes must be versione, ntf and ntc, in that order. Any of them
        ' missing or out of order throws. trfp and trcp may follow in either order and are
        ' optional.
        If (Not rdr.NodeType = XmlNodeType.Element) OrElse (Not rdr.LocalName = NomeElementoXml(Nothing)) Then
            Throw New ErrXmlConvNomeElementoException(NomeElementoXml(Nothing), rdr.LocalName)
        End If
        Dim name As String = rdr.LocalName
        If (Not rdr.MoveToFirstAttribute()) OrElse (Not rdr.LocalName = "versione") Then
            Throw New ErrXmlConvAttributoMancanteException(NomeElementoXml(Nothing), "versione")
        End If
        If (Not rdr.Value = "1.0") Then
            Throw New ErrXmlConvVersioneException(NomeElementoXml(Nothing), rdr.Value)
        End If
        Dim vers As String = rdr.Value
        If (Not rdr.MoveToNextAttribute()) OrElse (Not rdr.LocalName = "ntf") Then
            Throw New ErrXmlConvAttributoMancanteException(NomeElementoXml(Nothing), "ntf")
        End If
        Dim ntf As Int32 = XmlConvert.ToInt32(rdr.Value)
        If (Not rdr.MoveToNextAttribute()) OrElse (Not rdr.LocalName = "ntc") Then
            Throw New ErrXmlConvAttributoMancanteException(NomeElementoXml(Nothing), "ntc")
        End If
        Dim ntc As Int32 = XmlConvert.ToInt32(rdr.Value)
        ' Both defaults are reset before the optional attributes are read, so a file without trfp
        ' or trcp leaves -1 rather than the previous value. Values read are stored straight into
        ' the fields, without the range rule of TrfPredefinito.
        m_trefolo_pred = -1
        m_treccia_pred = -1
        While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "trfp"
                    m_trefolo_pred = XmlConvert.ToInt32(rdr.Value)
                Case "trcp"
                    m_treccia_pred = XmlConvert.ToInt32(rdr.Value)
            End Select
        End While
        ' This returns from the attributes to the element, so Depth is the element's own depth.
        ' Any later node at that depth or above means the element has closed. An element with no
        ' children returns here, and both lists keep their previous contents.
        rdr.MoveToElement()
        Dim i As Int32 = rdr.Depth
        rdr.Read()
        If rdr.Depth <= i Then Return
        While True
            While Not rdr.NodeType = XmlNodeType.Element
                rdr.Read()
                If rdr.Depth <= i Then Return
            End While
            ' Children must come in the order ConvertiInXml writes them: base class content, then
            ' ntf strands, then ntc braids. The lists are replaced only from this point on.
            MyBase.ConvertiDaXml(rdr, ns_uri)
            m_trefoli = New Generic.List(Of CtlTrefoloCap)(ntf)
            For j As Int32 = 0 To ntf - 1
                While Not rdr.NodeType = XmlNodeType.Element
                    rdr.Read()
                    ' If child elements run out before ntf strands are read, the method returns
                    ' with the partial list and no braid list rebuilt.
                    If rdr.Depth <= i Then Return
                End While
                Dim trf As CtlTrefoloCap = New CtlTrefoloCap
                trf.ConvertiDaXml(rdr, ns_uri)
                m_trefoli.Add(trf)
            Next
            m_trecce = New Generic.List(Of CtlTrecciaCap)(ntc)
            For j As Int32 = 0 To ntc - 1
                While Not rdr.NodeType = XmlNodeType.Element
                    rdr.Read()
                    ' Same early return for braids: fewer than ntc child elements leaves a partial
                    ' braid list.
                    If rdr.Depth <= i Then Return
                End While
                Dim trc As CtlTrecciaCap = New CtlTrecciaCap
                trc.ConvertiDaXml(rdr, ns_uri)
                m_trecce.Add(trc)
            Next
            ' This leaves the reader on the end of this element, as the summary requires of the
            ' caller's contract.
            XmlConv.XmlEsciDaElemento(rdr, i)
            Return
        End While
    End Sub
    ''<Summary>
    ''Restituisce il nome dell'elemento nel file XML.
    ''</Summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "CtlCaviCap"
        End If
        Return ns_prefix + ":CtlCaviCap"
    End Function
    ''<Summary>
    ''Valore fittizio dell'enumeratore della collezione
    ''</Summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Nothing
    End Function
    Private Function TrfGetEnumerator() As Generic.IEnumerator(Of CtlTrefoloCap) Implements Generic.IEnumerable(Of CtlTrefoloCap).GetEnumerator
        Return m_trefoli.GetEnumerator()
    End Function
    Private Sub TrfAdd(ByVal item As CtlTrefoloCap) Implements Generic.ICollection(Of CtlTrefoloCap).Add
        TrfAggiungi(item)
    End Sub
    Private Sub TrfClear() Implements Generic.ICollection(Of CtlTrefoloCap).Clear
        TrfSvuota()
    End Sub
    Private Function TrfContains(ByVal item As CtlTrefoloCap) As Boolean Implements Generic.ICollection(Of CtlTrefoloCap).Contains
        Return m_trefoli.Contains(item)
    End Function
    Private Sub TrfCopyTo(ByVal array() As CtlTrefoloCap, ByVal arrayIndex As Int32) Implements Generic.ICollection(Of CtlTrefoloCap).CopyTo
        m_trefoli.CopyTo(array, arrayIndex)
    End Sub
    Private ReadOnly Property TrfCount() As Int32 Implements Generic.ICollection(Of CtlTrefoloCap).Count
        Get
            Return m_trefoli.Count
        End Get
    End Property
    Private ReadOnly Property TrfIsReadOnly() As Boolean Implements Generic.ICollection(Of CtlTrefoloCap).IsReadOnly
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' The first entry equal to item is removed. Removal goes through TrfElimina so the default is
    ''' adjusted.
    ''' </summary>
    Private Function TrfRemove(ByVal item As CtlTrefoloCap) As Boolean Implements Generic.ICollection(Of CtlTrefoloCap).Remove
        Dim ind As Int32 = m_trefoli.IndexOf(item)
        If (ind < 0) Then
            Return False
        End If
        TrfElimina(ind)
        Return True
    End Function
    Private Function TrfIndexOf(ByVal item As CtlTrefoloCap) As Int32 Implements Generic.IList(Of CtlTrefoloCap).IndexOf
        Return m_trefoli.IndexOf(item)
    End Function
    Private Sub TrfInsert(ByVal index As Int32, ByVal item As CtlTrefoloCap) Implements Generic.IList(Of CtlTrefoloCap).Insert
        TrfInserisci(index, item)
    End Sub
    Private Property TrfItem(ByVal index As Int32) As CtlTrefoloCap Implements Generic.IList(Of CtlTrefoloCap).Item
        Get
            Return m_trefoli(index)
        End Get
        Set(ByVal value As CtlTrefoloCap)
            ' Replacing an element leaves the default index as it is, so the default now refers to
            ' the new entry in that slot.
            m_trefoli(index) = value
        End Set
    End Property
    Private Sub TrfRemoveAt(ByVal index As Int32) Implements Generic.IList(Of CtlTrefoloCap).RemoveAt
        TrfElimina(index)
    End Sub
    Private Function TrcGetEnumerator() As Generic.IEnumerator(Of CtlTrecciaCap) Implements Generic.IEnumerable(Of CtlTrecciaCap).GetEnumerator
        Return m_trecce.GetEnumerator()
    End Function
    Private Sub TrcAdd(ByVal item As CtlTrecciaCap) Implements Generic.ICollection(Of CtlTrecciaCap).Add
        TrcAggiungi(item)
    End Sub
    Private Sub TrcClear() Implements Generic.ICollection(Of CtlTrecciaCap).Clear
        TrcSvuota()
    End Sub
    Private Function TrcContains(ByVal item As CtlTrecciaCap) As Boolean Implements Generic.ICollection(Of CtlTrecciaCap).Contains
        Return m_trecce.Contains(item)
    End Function
    Private Sub TrcCopyTo(ByVal array() As CtlTrecciaCap, ByVal arrayIndex As Int32) Implements Generic.ICollection(Of CtlTrecciaCap).CopyTo
        m_trecce.CopyTo(array, arrayIndex)
    End Sub
    Private ReadOnly Property TrcCount() As Int32 Implements Generic.ICollection(Of CtlTrecciaCap).Count
        Get
            Return m_trecce.Count
        End Get
    End Property
    Private ReadOnly Property TrcIsReadOnly() As Boolean Implements Generic.ICollection(Of CtlTrecciaCap).IsReadOnly
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Same as TrfRemove: the first equal braid is removed and the default is adjusted through
    ''' TrcElimina.
    ''' </summary>
    Private Function TrcRemove(ByVal item As CtlTrecciaCap) As Boolean Implements Generic.ICollection(Of CtlTrecciaCap).Remove
        Dim ind As Int32 = m_trecce.IndexOf(item)
        If (ind < 0) Then
            Return False
        End If
        TrcElimina(ind)
        Return True
    End Function
    Private Function TrcIndexOf(ByVal item As CtlTrecciaCap) As Int32 Implements Generic.IList(Of CtlTrecciaCap).IndexOf
        Return m_trecce.IndexOf(item)
    End Function
    Private Sub TrcInsert(ByVal index As Int32, ByVal item As CtlTrecciaCap) Implements Generic.IList(Of CtlTrecciaCap).Insert
        TrcInserisci(index, item)
    End Sub
    Private Property TrcItem(ByVal index As Int32) As CtlTrecciaCap Implements Generic.IList(Of CtlTrecciaCap).Item
        Get
            Return m_trecce(index)
        End Get
        Set(ByVal value As CtlTrecciaCap)
            m_trecce(index) = value
        End Set
    End Property
    Private Sub TrcRemoveAt(ByVal index As Int32) Implements Generic.IList(Of CtlTrecciaCap).RemoveAt
        TrcElimina(index)
    End Sub
End Class
