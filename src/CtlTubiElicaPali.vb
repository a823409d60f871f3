Option Strict On
Option Explicit On

Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Xml

<Serializable()> _
Public NotInheritable Class CtlTubiElicaPali
    Inherits CtlCatalogo
    Implements IEnumerable(Of CtlTuboConElicaPalo), ICollection(Of CtlTuboConElicaPalo), _
    IList(Of CtlTuboConElicaPalo), ISerializable

    '****************************
    '*    Catalogo predefinito  *
    '****************************
    Public Shared Function CreaPredefinito() As CtlTubiElicaPali
        Dim o As New CtlTubiElicaPali
        ' The predefined catalogue holds a single tube and has no default selected, so
        ' TcePredefinito stays -1.
        o.TceAggiungi("cod.P.140.6.280.12.560", String.Empty, 56, 12.37, 13.97, 28, 1.2, 0.6, 28, System.Drawing.Color.Blue)
        Return o
    End Function

    '*************
    '*  Campi    *
    '*************

    Private m_tubeli As List(Of CtlTuboConElicaPalo)
    Private m_tubeli_pred As Integer

    '**************************
    '*  Costruttori e clone   *
    '**************************

    Public Sub New()
        m_tubeli = New List(Of CtlTuboConElicaPalo)
        m_tubeli_pred = -1
    End Sub
    Public Sub New(ByVal o As CtlTubiElicaPali)
        MyBase.New(CType(o, CtlCatalogo))
        m_tubeli = New List(Of CtlTuboConElicaPalo)(o.m_tubeli.Count)
        Dim t_tubeli As CtlTuboConElicaPalo
        For Each t_tubeli In o.m_tubeli
            ' Each entry is rebuilt through the CtlTuboConElicaPalo constructor rather than added
            ' by reference. The default index is copied unchanged, which stays in step because the
            ' count is the same.
            m_tubeli.Add(New CtlTuboConElicaPalo(t_tubeli))
        Next
        m_tubeli_pred = o.m_tubeli_pred
    End Sub

    '*************************
    '*  Costruttore per IO   *
    '*************************

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim t_num As Integer

        ' These keys must match those written in GetObjectData: "NumTubEli", then
        ' "TubEli0".."TubEli(n-1)", then "TubEliPred". The count is read first so the list can be
        ' sized and the tubes read by index.
        t_num = info.GetInt32("NumTubEli")
        m_tubeli = New List(Of CtlTuboConElicaPalo)(t_num)
        For t_ind As Integer = 0 To t_num - 1
            m_tubeli.Add(CType(info.GetValue("TubEli" & t_ind.ToString, GetType(CtlTuboConElicaPalo)), _
                               CtlTuboConElicaPalo))
        Next

        m_tubeli_pred = info.GetInt32("TubEliPred")

    End Sub
    Private Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' The count is written before the tubes so the deserializing constructor knows how many
        ' "TubEli" keys to read.
        info.AddValue("NumTubEli", m_tubeli.Count)
        For ind As Integer = 0 To m_tubeli.Count - 1
            info.AddValue("TubEli" & ind.ToString, CType(m_tubeli(ind), Object), GetType(CtlTuboConElicaPalo))
        Next
        info.AddValue("TubEliPred", m_tubeli_pred)
    End Sub

    '*********************************
    '*  Gestione tubeli senza catmin *
    '*********************************

    '** Valori

    Default Public ReadOnly Property TuboConElica(ByVal i As Integer) As CtlTuboConElicaPalo
        Get
            Return m_tubeli(i)
        End Get
    End Property
    Public ReadOnly Property TceNumero() As Integer
        Get
            Return m_tubeli.Count
        End Get
    End Property
    Public Property TcePredefinito() As Integer
        '*************************************************************************
        '* Servono per gestire il catalogo dal punto di vista della presentazione.
        '* Negli elenchi, per ogni catalogo, viene indicata
        '* la selezione, che e` quella che si trova in questa proprieta`.
        '* Se risulta un indice errato l'indicazione nell'elenco deve essere di
        '* assenza di selezione, la proprieta` GET pertanto segnala una selezione
        '* assente con il valore -1.
        '* Il SET della proprieta` e` invece sempre permessa e accetta un indice,
        '* al di fuori del campo di variabilita`, ma non un valore negativo salvo -1
        '* (se accadesse sarebbe interpretato come -1).
        '*************************************************************************
        Get
            Return m_tubeli_pred
        End Get
        Set(ByVal value As Integer)
            ' Anything outside 0..Count-1, including indices past the end, is stored as -1. Only
            ' this setter clamps the value; the other paths that set the field assign it directly.
            If value < 0 OrElse value > m_tubeli.Count - 1 Then
                m_tubeli_pred = -1
            Else
                m_tubeli_pred = value
            End If
        End Set
    End Property

    '** Modifiche

    Public Sub TceAggiungi()
        TceAggiungi(New CtlTuboConElicaPalo)
    End Sub
    Public Sub TceAggiungi(ByVal tr As CtlTuboConElicaPalo)
        ' Appending at the end never moves the default.
        m_tubeli.Add(tr)
    End Sub
    Public Sub TceAggiungi(ByVal nome As String, ByVal note As String, ByVal lf As Double, _
                           ByVal dfi As Double, ByVal dfe As Double, ByVal dee As Double, _
                           ByVal sei As Double, ByVal see As Double, ByVal pe As Double, ByVal cl As Color)
        m_tubeli.Add(New CtlTuboConElicaPalo(nome, note, lf, dfi, dfe, dee, sei, see, pe, cl))
    End Sub

    Public Sub TceInserisci(ByVal ind As Integer, ByVal tr As CtlTuboConElicaPalo)
        m_tubeli.Insert(ind, tr)
        ' Inserting at or before the default pushes that tube down one place, so the index is
        ' raised to keep pointing at it. With no default (-1) the test is never true, because ind
        ' is never below 0.
        If ind <= m_tubeli_pred Then m_tubeli_pred += 1
    End Sub
    Public Sub TceInserisci(ByVal ind As Integer, _
                            ByVal nome As String, ByVal note As String, ByVal lf As Double, _
                            ByVal dfi As Double, ByVal dfe As Double, ByVal dee As Double, _
                            ByVal sei As Double, ByVal see As Double, ByVal pe As Double, ByVal cl As Color)
        m_tubeli.Insert(ind, New CtlTuboConElicaPalo(nome, note, lf, dfi, dfe, dee, sei, see, pe, cl))
        ' The default is shifted here for the same reason as in the other overload.
        If ind <= m_tubeli_pred Then m_tubeli_pred += 1
    End Sub

    Public Sub TceElimina(ByVal ind As Integer)
        m_tubeli.RemoveAt(ind)
        ' Removing the default tube clears the selection. Removing an earlier tube moves the
        ' default up one place, for example default 4 and ind 2 gives 3.
        If ind = m_tubeli_pred Then
            m_tubeli_pred = -1
        ElseIf ind < m_tubeli_pred Then
            m_tubeli_pred -= 1
        End If
    End Sub
    Public Sub TceRimuovi()
        ' The default is cleared before the last entry is removed. On an empty list Count-1 is -1
        ' and RemoveAt throws.
        If m_tubeli_pred = m_tubeli.Count - 1 Then
            m_tubeli_pred = -1
        End If
        m_tubeli.RemoveAt(m_tubeli.Count - 1)
    End Sub
    '*********************************************************************************
    '*  SPOSTAMENTO 
    '*  Questa funzione sposta il tubo di indice ind per ottenere il risultato
    '*  voluto l'indice va scelto come se a fornirlo fosse l'operatore, quindi e`
    '*  compreso tra 1 e Numero compresi inoltre va fatto riferimento al significato
    '*  grafico: uno spostamento verso inizio significa che l'oggetto va verso
    '*  l'inizio della lista, mentre questa va dall'alto verso il basso, il che
    '*  implica uno scambio tra questo oggetto e quello precedente.
    '*********************************************************************************
    Public Function TceSpostaVersoInizio(ByVal ind As Integer) As Boolean
        Dim t_tub As CtlTuboConElicaPalo

        ' Valid ind runs from 1 to Count-1, since the first entry cannot move further toward the
        ' start. Any other value returns False and changes nothing.
        If m_tubeli.Count < 2 OrElse ind < 1 OrElse ind >= m_tubeli.Count Then
            Return False
        End If

        ' Sistema il puntatore
        If m_tubeli_pred = ind Then
            m_tubeli_pred -= 1
        ElseIf m_tubeli_pred = ind - 1 Then
            m_tubeli_pred += 1
        End If

        ' Scambia
        t_tub = m_tubeli(ind)
        m_tubeli(ind) = m_tubeli(ind - 1)
        m_tubeli(ind - 1) = t_tub

        Return True

    End Function
    Public Function TceSpostaVersoFine(ByVal ind As Integer) As Boolean
        Dim t_tub As CtlTuboConElicaPalo

        ' Valid ind runs from 0 to Count-2, since the last entry cannot move further toward the
        ' end. Any other value returns False and changes nothing.
        If m_tubeli.Count < 2 OrElse ind < 0 OrElse ind >= m_tubeli.Count - 1 Then
            Return False
        End If

        ' Sistema il puntatore
        If m_tubeli_pred = ind Then
            m_tubeli_pred += 1
        ElseIf m_tubeli_pred = ind + 1 Then
            m_tubeli_pred -= 1
        End If

        ' Scambia
        t_tub = m_tubeli(ind)
        m_tubeli(ind) = m_tubeli(ind + 1)
        m_tubeli(ind + 1) = t_tub

        Return True

    End Function
    Public Sub TceSvuota()
        m_tubeli.Clear()
        ' With no entries left, no index can be valid.
        m_tubeli_pred = -1
    End Sub

    Public Sub CtlOrdinaPerNomeCres()
        Ordina(New CtlTuboConElicaPalo.ConfrontaPerNomeCres)
    End Sub
    Public Sub CtlOrdinaPerNomeDecr()
        Ordina(New CtlTuboConElicaPalo.ConfrontaPerNomeDecr)
    End Sub

    Public Sub CtlOrdinaPerDiametroEsternoFustoCres()
        Ordina(New CtlTuboConElicaPalo.ConfrontaPerDiametroEsternoFustoCres)
    End Sub
    Public Sub CtlOrdinaPerDiametroEsternoFustoDecr()
        Ordina(New CtlTuboConElicaPalo.ConfrontaPerDiametroEsternoFustoDecr)
    End Sub
    Public Sub CtlOrdinaPerDiametroEsternoElicaCres()
        Ordina(New CtlTuboConElicaPalo.ConfrontaPerDiametroEsternoElicaCres)
    End Sub
    Public Sub CtlOrdinaPerDiametroEsternoElicaDecr()
        Ordina(New CtlTuboConElicaPalo.ConfrontaPerDiametroEsternoElicaDecr)
    End Sub

    Private Sub Ordina(ByVal or_tri As System.Collections.Generic.IComparer(Of CtlTuboConElicaPalo))
        Dim t_t As CtlTuboConElicaPalo

        t_t = Nothing
        ' Sort moves entries around, so the default tube is held by reference here and found again
        ' after sorting. IndexOf matches with Equals, so if two entries compare equal the default
        ' ends up on the first of them.
        If m_tubeli_pred >= 0 Then t_t = m_tubeli(m_tubeli_pred)
        m_tubeli.Sort(or_tri)
        If Not (t_t Is Nothing) Then m_tubeli_pred = m_tubeli.IndexOf(t_t)

    End Sub
    Private Sub Ordina(ByVal or_tri As System.Comparison(Of CtlTuboConElicaPalo))
        Dim t_t As CtlTuboConElicaPalo

        t_t = Nothing
        ' This does the same as the IComparer overload, for the comparisons passed as shared
        ' functions with AddressOf.
        If m_tubeli_pred >= 0 Then t_t = m_tubeli(m_tubeli_pred)
        m_tubeli.Sort(or_tri)
        If Not (t_t Is Nothing) Then m_tubeli_pred = m_tubeli.IndexOf(t_t)

    End Sub

    '***************************************
    '*  Gestione tubeli con catmin fissato *
    '*  Questa parte implementa le funzioni *
    '*  che trattano i catmin corrispondenti*
    '*  ad una tipologia.                   *
    '***************************************

    '** Valori

    Public Overrides ReadOnly Property CtlNomeEleXML() As String
        Get
            Return NomeElementoXml()
        End Get
    End Property
    Public Overrides ReadOnly Property CtlCatNumero() As Integer
        Get
            ' This catalogue exposes a single sub-catalogue, index 0. Other indices give Nothing
            ' for the name and -1 for the default.
            Return 1
        End Get
    End Property
    Public Overrides ReadOnly Property CtlCatNome(ByVal i As Integer) As String
        Get
            Select Case i
                Case 0 : Return "Tubolari con elica per pali"
                Case Else : Return Nothing
            End Select
        End Get
    End Property
    Public Overrides Property CtlCatPredefinito(ByVal i As Integer) As Integer
        '*************************************************************************
        '* Servono per gestire il catalogo dal punto di vista della presentazione.
        '* Negli elenchi, per ogni catalogo, viene indicata
        '* la selezione, che e` quella che si trova in questa proprieta`.
        '* Se risulta un indice errato l'indicazione nell'elenco deve essere di
        '* assenza di selezione, la proprieta` GET pertanto segnala una selezione
        '* assente con il valore -1.
        '* Il SET della proprieta` e` invece sempre permessa e accetta un indice,
        '* al di fuori del campo di variabilita`, ma non un valore negativo salvo -1
        '* (se accadesse sarebbe interpretato come -1).
        '*************************************************************************
        Get
            Select Case i
                Case 0 : Return TcePredefinito
                Case Else : Return -1
            End Select
        End Get
        Set(ByVal value As Integer)
            ' Indices other than 0 are ignored by the setter.
            Select Case i
                Case 0 : TcePredefinito = value
            End Select
        End Set
    End Property

    '** Modifiche

    Public Overrides Sub CtlOrdinaPerNumeroScelteCres()
        Ordina(AddressOf CtlTuboConElicaPalo.ConfrontaPerNumeroScelteCres)
    End Sub
    Public Overrides Sub CtlOrdinaPerNumeroScelteDecr()
        Ordina(AddressOf CtlTuboConElicaPalo.ConfrontaPerNumeroScelteDecr)
    End Sub
    Public Overrides Sub CtlOrdinaPerDataUltimaSceltaCres()
        Ordina(AddressOf CtlTuboConElicaPalo.ConfrontaPerDataUltimaSceltaCres)
    End Sub
    Public Overrides Sub CtlOrdinaPerDataUltimaSceltaDecr()
        Ordina(AddressOf CtlTuboConElicaPalo.ConfrontaPerDataUltimaSceltaDecr)
    End Sub

    '******************
    '*  Metodi Pubblici
    '******************

    Public Overrides Function Clone() As CtlCatalogo
        Return New CtlTubiElicaPali(Me)
    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim t_aux As CtlTubiElicaPali

        ' The base comparison runs first. Equality also requires the same tubes in the same order
        ' and the same default, so a reordered catalogue is not equal.
        If Not MyBase.Equals(obj) Then Return False
        If obj Is Nothing Then Return False
        If Not TypeOf obj Is CtlTubiElicaPali Then Return False

        t_aux = CType(obj, CtlTubiElicaPali)
        If m_tubeli.Count <> t_aux.m_tubeli.Count Then Return False
        For ind As Integer = 0 To m_tubeli.Count - 1
            If Not m_tubeli(ind).Equals(t_aux.m_tubeli(ind)) Then Return False
        Next
        If m_tubeli_pred <> t_aux.m_tubeli_pred Then Return False

        Return True

    End Function
    Public Shared Operator =(ByVal a As CtlTubiElicaPali, ByVal b As CtlTubiElicaPali) As Boolean
        ' When a is Nothing the result is True only if b is Nothing too, so Nothing = Nothing is
        ' True and Nothing <> Nothing is False.
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(CType(b, Object))
    End Operator
    Public Shared Operator <>(ByVal a As CtlTubiElicaPali, ByVal b As CtlTubiElicaPali) As Boolean
        Return Not (a = b)
    End Operator

    '****************
    '*  Metodi XML  *
    '****************

    Public Overrides Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String)

        ' Identificazione
        wrt.WriteStartElement("CtlTubiElicaPali", ns_uri)

        ' Attributi dell'oggetto
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        ' The reader requires versione as the first attribute and nte as the second. pcep is
        ' looked for among any attributes after those.
        wrt.WriteAttributeString("nte", ns_uri, XmlConvert.ToString(m_tubeli.Count))
        wrt.WriteAttributeString("pcep", ns_uri, XmlConvert.ToString(m_tubeli_pred))

        ' Chiama il metodo della classe base in modo tale
        ' da accodare le informazioni di quella essendo il file
        ' gia' aperto non rifa' il comando WriteStartDocument
        MyBase.ConvertiInXml(wrt, ns_uri)

        ' Scrive gli elementi aggiuntivi sequenziando le informazioni
        ' volute.
        ' Nel caso in cui si abbiano oggetti complessi provvedere alla
        ' conversione chiamandoi relativo metodo.
        For ind As Integer = 0 To m_tubeli.Count - 1
            m_tubeli(ind).ConvertiInXml(wrt, ns_uri)
        Next

        ' Chiude la marcatura dell'oggetto
        wrt.WriteEndElement()

    End Sub
    Public Overrides Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String)
        Dim t_prof As Integer
        Dim t_num As Integer
        Dim t_nome, t_ver, t_val As String
        Dim ind As Integer
        Dim t_tubo As CtlTuboConElicaPalo

        ' Controlla se posizionato sull'elemento iniziale
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "CtlTubiElicaPali" Then
            Throw New ErrXmlConvNomeElementoException("CtlTubiElicaPali", rdr.LocalName)
        End If

        ' Mantiene il nome dell'elemento letto
        t_nome = rdr.LocalName

        ' Legge gli attributi che caratterizzano l'oggetto
        ' Versione
        If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("CtlTubiElicaPali", "versione")
        End If
        ' Only version "1.0" is accepted.
        If rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("CtlTubiElicaPali", rdr.Value)
        End If
        t_ver = rdr.Value

        ' Cataloghi
        If Not rdr.MoveToNextAttribute OrElse rdr.LocalName <> "nte" Then
            Throw New ErrXmlConvAttributoMancanteException("CtlTubiElicaPali", "nte")
        End If
        ' XmlConvert.ToInt32 throws if nte is not a valid integer.
        t_num = XmlConvert.ToInt32(rdr.Value)
        ' pcep is optional, and a missing one means no default. The value read is stored without
        ' checking it against nte.
        m_tubeli_pred = -1
        While rdr.MoveToNextAttribute
            t_val = rdr.LocalName
            If t_val = "pcep" Then
                m_tubeli_pred = XmlConvert.ToInt32(rdr.Value)
            End If
        End While
        ' This returns from the attributes to the element, so that Depth is the element's own
        ' depth.
        rdr.MoveToElement()

        ' Annota la profondita` alla quale si trova l'oggetto
        t_prof = rdr.Depth

        ' Passa al livello successivo ed esamina gli elementi contenuti
        ' Se profondita` minore fine dell'oggetto per cui esce
        ' Trova un elemento se profondita` maggiore processa l'elemento (in
        'seguito esce dal ciclo
        ' Continua al prossimo elemento se e` un nodo Element altrimenti
        ' lo scarta properestamente
        rdr.Read()
        ' An element with no children leaves here. The base reader is then not called, and
        ' m_tubeli keeps whatever it held before.
        If rdr.Depth <= t_prof Then Exit Sub

        Do
            ' Verifica se e` un nodo da processare
            If rdr.NodeType <> XmlNodeType.Element Then GoTo NEXT_ELE_XY

            ' Processa gli elementi specifici
            MyBase.ConvertiDaXml(rdr, ns_uri)

            ' The list is replaced and exactly nte tube elements are read. If the object closes
            ' earlier, Exit Sub keeps the tubes read so far and skips the final exit step.
            m_tubeli = New List(Of CtlTuboConElicaPalo)(t_num)
            For ind = 0 To t_num - 1
                ' Vuole un elemento
                Do
                    ' Verifica se e` un nodo da processare
                    If rdr.NodeType <> XmlNodeType.Element Then GoTo NEXT_ELE_XX

                    ' Processa
                    t_tubo = New CtlTuboConElicaPalo
                    t_tubo.ConvertiDaXml(rdr, ns_uri)
                    m_tubeli.Add(t_tubo)
                    Exit Do

                    ' Legge il prossimo
NEXT_ELE_XX:
                    rdr.Read()
                    If rdr.Depth <= t_prof Then Exit Sub
                Loop
            Next
            Exit Do

            ' Legge il prossimo
NEXT_ELE_XY:
            rdr.Read()
            If rdr.Depth <= t_prof Then Exit Sub
        Loop

        XmlConv.XmlEsciDaElemento(rdr, t_prof)

    End Sub
    Public Shared Function NomeElementoXml(Optional ByVal ns_prefix As String = Nothing) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "CtlTubiElicaPali"
        Else
            Return ns_prefix & ":" & "CtlTubiElicaPali"
        End If
    End Function

    '*****************************
    '*  Implementazione Interfacce
    '*****************************

#Region "Implementazione interfaccia: 'IEnumerable'"
    ''' <summary>
    ''' Both enumerators walk the list directly, so changing the catalogue during a For Each makes
    ''' the enumeration throw.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return m_tubeli.GetEnumerator
    End Function
#End Region
#Region "Implementazione interfaccia: 'IEnumerable(Of CtlTuboConElicaPalo)'"
    Private Function IEnumerable_Of_CtlTuboConElicaPalo_GetEnumerator() As System.Collections.Generic.IEnumerator(Of CtlTuboConElicaPalo) Implements System.Collections.Generic.IEnumerable(Of CtlTuboConElicaPalo).GetEnumerator
        Return m_tubeli.GetEnumerator
    End Function
#End Region
#Region "Implementazione interfaccia: 'ICollection(Of CtlTuboConElicaPalo)'"
    Private Sub ICollection_Of_CtlTuboConElicaPalo_Add(ByVal item As CtlTuboConElicaPalo) Implements System.Collections.Generic.ICollection(Of CtlTuboConElicaPalo).Add
        TceAggiungi(item)
    End Sub
    Private Sub ICollection_Of_CtlTuboConElicaPalo_Clear() Implements System.Collections.Generic.ICollection(Of CtlTuboConElicaPalo).Clear
        ' Clearing goes through TceSvuota so the default is reset as well.
        TceSvuota()
    End Sub
    Private Function ICollection_Of_CtlTuboConElicaPalo_Contains(ByVal item As CtlTuboConElicaPalo) As Boolean Implements System.Collections.Generic.ICollection(Of CtlTuboConElicaPalo).Contains
        Return m_tubeli.Contains(item)
    End Function
    Private Sub ICollection_Of_CtlTuboConElicaPalo_CopyTo(ByVal array() As CtlTuboConElicaPalo, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of CtlTuboConElicaPalo).CopyTo
        m_tubeli.CopyTo(array, arrayIndex)
    End Sub
    Private ReadOnly Property ICollection_Of_CtlTuboConElicaPalo_Count() As Integer Implements System.Collections.Generic.ICollection(Of CtlTuboConElicaPalo).Count
        Get
            Return m_tubeli.Count
        End Get
    End Property
    Private ReadOnly Property ICollection_Of_CtlTuboConElicaPalo_IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of CtlTuboConElicaPalo).IsReadOnly
        Get
            Return False
        End Get
    End Property
    Private Function ICollection_Of_CtlTuboConElicaPalo_Remove(ByVal item As CtlTuboConElicaPalo) As Boolean Implements System.Collections.Generic.ICollection(Of CtlTuboConElicaPalo).Remove
        Dim t_ind As Integer

        t_ind = m_tubeli.IndexOf(item)
        If t_ind < 0 Then Return False
        ' Removal goes through TceElimina so the default index stays consistent.
        TceElimina(t_ind)
        Return True

    End Function
#End Region

#Region "Implementazione interfaccia: 'IList(Of CtlTuboConElicaPalo)'"
    Private Function IList_Of_CtlTuboConElicaPalo_IndexOf(ByVal item As CtlTuboConElicaPalo) As Integer Implements System.Collections.Generic.IList(Of CtlTuboConElicaPalo).IndexOf
        Return m_tubeli.IndexOf(item)
    End Function
    Private Sub IList_Of_CtlTuboConElicaPalo_Insert(ByVal index As Integer, ByVal item As CtlTuboConElicaPalo) Implements System.Collections.Generic.IList(Of CtlTuboConElicaPalo).Insert
        ' Insertion goes through TceInserisci so the default index is shifted.
        TceInserisci(index, item)
    End Sub
    Private Property IList_Of_CtlTuboConElicaPalo_Item(ByVal index As Integer) As CtlTuboConElicaPalo Implements System.Collections.Generic.IList(Of CtlTuboConElicaPalo).Item
        Get
            Return m_tubeli(index)
        End Get
        Set(ByVal value As CtlTuboConElicaPalo)
            ' Replacing an entry leaves the default index unchanged, so if the default slot is
            ' replaced the default moves to the new tube.
            m_tubeli(index) = value
        End Set
    End Property
    Private Sub IList_Of_CtlTuboConElicaPalo_RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of CtlTuboConElicaPalo).RemoveAt
        TceElimina(index)
    End Sub
#End Region

End Class
