Option Strict On
Option Explicit On

Imports System.Xml

'''**********************************************************************************
''' <summary>
''' Funzione matematica che ha come grafico una linea spezzata
''' I punti sono supposti essere tutti in ordine di ascissa crescente, ad eccetto
''' gli estremi possono essere sovrapposti, l'ordinale che ha come argomento
''' un'ascissa in prossimita' dell'estremo risulta quello dell'estremo superiore.
''' Gli estremi possono avere due comportamenti: float (il valore e' lo stesso
''' del punto estremo) e parallel (l'estremo ha pendenza uguale al segmento adiacente)
''' </summary>
''' <remarks></remarks>
<Serializable> _
Public NotInheritable Class MatFunLineaSpezzata
    Inherits MatFunzione
    Implements IEnumerable(Of GenCoppiaStr(Of Double, Double))
    Implements ICollection(Of GenCoppiaStr(Of Double, Double))
    Implements IList(Of GenCoppiaStr(Of Double, Double))
    Implements ICloneable
    Implements IXmlConvertibile

    '' Opzione di gestione della funzione fuori dal range tra il primo punto e l'ultimo della
    '' polinea che individua la funzione
    Public Enum OpzioniEstremo As Integer

        '' Tronca la funzione
        Tronca

        '' Valore costante (bassa reggia)
        Costante

        '' Valore parallelo (la pendenza all'estremo viene lasciata costante)
        Parallelo

    End Enum ' fine Enum OpzioniEstremo

    ''' <summary>
    ''' Crea una M.F. a partire da 5 punti che individuano una zona bilatera.
    ''' Gli argomenti con nome p sono riferiti alla parte con valori positivi di x,
    ''' gli altri sono riferiti alla parte negativa
    ''' </summary>
    ''' <param name="x0"></param>
    ''' <param name="y0"></param>
    ''' <param name="x0p"></param>
    ''' <param name="y0p"></param>
    ''' <param name="x1p"></param>
    ''' <param name="y1p"></param>
    ''' <param name="x0n"></param>
    ''' <param name="y0n"></param>
    ''' <param name="x1n"></param>
    ''' <param name="y1n"></param>
    ''' <param name="oep"></param>
    ''' <param name="oen"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function BilateraDaPunti(ByVal x0 As Double, ByVal y0 As Double, _
                                           ByVal x0p As Double, ByVal y0p As Double, ByVal x1p As Double, ByVal y1p As Double, _
                                           ByVal x0n As Double, ByVal y0n As Double, ByVal x1n As Double, ByVal y1n As Double, _
                                           ByVal oep As OpzioniEstremo, ByVal oen As OpzioniEstremo) As MatFunLineaSpezzata
        ' Five points are placed from the far negative end to the far positive end. The
        ' arguments must satisfy x1n <= x0n <= x0 <= x0p <= x1p for the line to be ordered.
        Dim mf As MatFunLineaSpezzata = New MatFunLineaSpezzata(5)
        mf(0) = New GenCoppiaStr(Of Double, Double)(x1n, y1n)
        mf(1) = New GenCoppiaStr(Of Double, Double)(x0n, y0n)
        mf(2) = New GenCoppiaStr(Of Double, Double)(x0, y0)
        mf(3) = New GenCoppiaStr(Of Double, Double)(x0p, y0p)
        mf(4) = New GenCoppiaStr(Of Double, Double)(x1p, y1p)
        mf.OpzEstremoInferiore = oen
        If oen = OpzioniEstremo.Parallelo Then
            ' For a Parallelo end, an extra point is added 0.1 to the left and 1 below. This
            ' gives the outer segment a slope of 1 / 0.1 = 10, which Parallelo then prolongs.
            ' Inserting at 0 shifts the five points, so it must come after they are set.
            mf.PuntoInserisci(0, x1n - 0.1, y1n - 1)
        End If
        mf.OpzEstremoSuperiore = oep
        If oep = OpzioniEstremo.Parallelo Then
            ' The positive side works the same way: 0.1 to the right and 1 above, giving slope
            ' 10. It is appended after the lower insert, so the two never shift each other.
            mf.PuntoAggiungi(x1p + 0.1, y1p + 1)
        End If
        Return mf
    End Function

    ''' <summary>
    ''' Crea una M.F. a partire da 5 punti e relative pendenze che individuano una zona bilatera.
    ''' Gli argomenti con nome p sono riferiti alla parte con valori positivi di x,
    ''' gli altri sono riferiti alla parte negativa
    ''' </summary>
    ''' <param name="x0"></param>
    ''' <param name="y0"></param>
    ''' <param name="x0p"></param>
    ''' <param name="dydx0p"></param>
    ''' <param name="x1p"></param>
    ''' <param name="dydx1p"></param>
    ''' <param name="x0n"></param>
    ''' <param name="dydx0n"></param>
    ''' <param name="x1n"></param>
    ''' <param name="dydx1n"></param>
    ''' <param name="oep"></param>
    ''' <param name="oen"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function BilateraDaRapporti(ByVal x0 As Double, ByVal y0 As Double, _
                                              ByVal x0p As Double, ByVal dydx0p As Double, ByVal x1p As Double, ByVal dydx1p As Double, _
                                              ByVal x0n As Double, ByVal dydx0n As Double, ByVal x1n As Double, ByVal dydx1n As Double, _
                                              ByVal oep As OpzioniEstremo, ByVal oen As OpzioniEstremo) As MatFunLineaSpezzata
        ' Each ordinate is built from the point before it. dydx0p is the slope from x0 to x0p,
        ' and dydx1p the slope from x0p to x1p. With x0 = 0, y0 = 0, x0p = 2, dydx0p = 3, x1p
        ' = 5 and dydx1p = 1, y0p = 6 and y1p = 9.
        Dim y0p As Double = y0 + (x0p - x0) * dydx0p
        Dim y1p As Double = y0p + (x1p - x0p) * dydx1p
        ' The negative side works the same way, leftwards from x0: x0n = -2 with dydx0n = 3
        ' gives y0n = -6.
        Dim y0n As Double = y0 + (x0n - x0) * dydx0n
        Dim y1n As Double = y0n + (x1n - x0n) * dydx1n
        Return BilateraDaPunti(x0, y0, x0p, y0p, x1p, y1p, x0n, y0n, x1n, y1n, oep, oen)
    End Function

    ''' <summary>
    ''' Struttura che definisce una posizione sulla linea spezzata
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable> _
    Public NotInheritable Class Posizione
        Implements ICloneable
        Implements IXmlConvertibile

        '*******************************************************************
        '*******************************   Dati   **************************
        '*******************************************************************

        Private m_ip0 As Integer
        ''' <summary>
        ''' Together with m_ip0 these hold the abscissa and the function value there. m_ip0 is a
        ''' segment start index, -2 past the last point, -3 before the first, or -1 for none.
        ''' Storing the segment lets later moves along the line resume the search from it.
        ''' </summary>
        Private m_x As Double
        Private m_y As Double


        'Costruttori ed eredita
        '*******************************************************************
        '*****************************   Costruttori   *********************
        '*******************************************************************

        ''' <summary>
        ''' Costruttore di default
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' -1 marks a position not yet placed on any line; AggiornaPosizioneDaX returns
            ' False for it.
            Me.New(-1, 0, 0)
        End Sub

        ''' <summary>
        ''' Costruttore
        ''' </summary>
        ''' <param name="ip0"></param>
        ''' <param name="xx"></param>
        ''' <param name="yy"></param>
        ''' <remarks></remarks>
        Friend Sub New(ByVal ip0 As Integer, ByVal xx As Double, ByVal yy As Double)
            m_ip0 = ip0
            m_x = xx
            m_y = yy
        End Sub

        ''' <summary>
        ''' Costruttore di copia
        ''' </summary>
        ''' <param name="p"></param>
        ''' <remarks></remarks>
        Friend Sub New(ByVal p As Posizione)
            Me.New(p.m_ip0, p.m_x, p.m_y)
        End Sub

        '*******************************************************************
        '*******************************   Proprieta   *********************
        '*******************************************************************

        Public Property X() As Double
            Get
                Return m_x
            End Get
            Friend Set(ByVal value As Double)
                m_x = value
            End Set
        End Property

        Public Property Y() As Double
            Get
                Return m_y
            End Get
            Friend Set(ByVal value As Double)
                m_y = value
            End Set
        End Property

        Friend Property Indice() As Integer
            Get
                Return m_ip0
            End Get
            Set(ByVal value As Integer)
                m_ip0 = value
            End Set
        End Property

        '*******************************************************************
        '*******************************   Metodi   ************************
        '*******************************************************************

        ''' <summary>
        ''' Clone()
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function TIClone() As Object Implements ICloneable.Clone
            Return Me.Clone()
        End Function

        ''' <summary>
        ''' Clone()
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function Clone() As Posizione
            Return New Posizione(Me)
        End Function

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If obj Is Nothing Then
                Return False
            End If
            If Not (TypeOf obj Is Posizione) Then
                Return False
            End If
            Dim posiz As Posizione = CType(obj, Posizione)
            ' Doubles are compared exactly, as is the index. A NaN in X or Y makes a position
            ' unequal even to itself.
            If Not Me.m_ip0 = posiz.m_ip0 Then
                Return False
            End If
            If Not Me.m_x = posiz.m_x Then
                Return False
            End If
            If Not Me.m_y = posiz.m_y Then
                Return False
            End If
            Return True
        End Function

        Public Overloads Shared Operator =(ByVal a As Posizione, ByVal b As Posizione) As Boolean
            ' A Nothing on the left equals only a Nothing on the right, and <> then gives False.
            If a Is Nothing Then
                Return b Is Nothing
            End If
            Return a.Equals(b)
        End Operator

        Public Overloads Shared Operator <>(ByVal a As Posizione, ByVal b As Posizione) As Boolean
            Return Not a = b
        End Operator

        Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
            wrt.WriteStartElement("MatFunLineaSpezzata_Posizione", ns_uri)
            wrt.WriteAttributeString("versione", ns_uri, "1.0")
            ' These attribute names must match the ones read back in ConvertiDaXml.
            wrt.WriteAttributeString("ip0", ns_uri, XmlConvert.ToString(m_ip0))
            wrt.WriteAttributeString("x", ns_uri, XmlConvert.ToString(m_x))
            wrt.WriteAttributeString("y", ns_uri, XmlConvert.ToString(m_y))
            wrt.WriteEndElement() ' "MatFunLineaSpezzata_Posizione"
        End Sub

        Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
            If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "MatFunLineaSpezzata_Posizione" Then
                Throw New ErrXmlConvNomeElementoException("MatFunLineaSpezzata_Posizione", rdr.LocalName)
            End If
            ' versione must be the first attribute. If it is missing, or another attribute
            ' comes first, the element is rejected.
            If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
                Throw New ErrXmlConvAttributoMancanteException("MatFunLineaSpezzata_Posizione", "versione")
            End If
            If rdr.Value <> "1.0" Then
                Throw New ErrXmlConvVersioneException("MatFunLineaSpezzata_Posizione", rdr.Value)
            End If
            ' The remaining attributes may come in any order, and unknown ones are ignored. A
            ' missing ip0, x or y keeps the value the object already had.
            While rdr.MoveToNextAttribute()
                Select Case rdr.LocalName
                    Case "ip0"
                        m_ip0 = XmlConvert.ToInt32(rdr.Value)
                    Case "x"
                        m_x = XmlConvert.ToDouble(rdr.Value)
                    Case "y"
                        m_y = XmlConvert.ToDouble(rdr.Value)
                End Select
            End While
            rdr.Skip()
        End Sub

        Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
            If String.IsNullOrEmpty(ns_prefix) Then
                Return "MatFunLineaSpezzata_Posizione"
            Else
                Return ns_prefix & ":MatFunLineaSpezzata_Posizione"
            End If
        End Function

    End Class ' fine Class Posizione

    '*******************************************************************
    '*******************************   Dati   **************************
    '*******************************************************************

    Private m_p As List(Of GenCoppiaStr(Of Double, Double))
    ''' <summary>
    ''' m_p holds the points in ascending abscissa order, which the binary search in
    ''' TrovaIntervalloDaX needs. m_oes and m_oei say how the function continues past the last
    ''' point and before the first.
    ''' </summary>
    Private m_oes As OpzioniEstremo
    Private m_oei As OpzioniEstremo

    '*******************************************************************
    '*****************************   Costruttori   *********************
    '*******************************************************************

    ''' <summary>
    ''' Costruttore di default
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        m_p = New List(Of GenCoppiaStr(Of Double, Double))
        m_oes = OpzioniEstremo.Tronca
        m_oei = OpzioniEstremo.Tronca
    End Sub

    ''' <summary>
    ''' Costruttore
    ''' </summary>
    ''' <param name="npt">numero di punti allocati</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal npt As Integer)
        Me.New(npt, OpzioniEstremo.Tronca, OpzioniEstremo.Tronca)
    End Sub

    ''' <summary>
    ''' Costruttore
    ''' </summary>
    ''' <param name="npt">numero di punti allocati</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal npt As Integer, ByVal oes As OpzioniEstremo, ByVal oei As OpzioniEstremo)
        ' Points at (0, 0) are actually added, not just capacity reserved, so indices 0..npt-1
        ' can be assigned at once, as BilateraDaPunti does.
        m_p = New List(Of GenCoppiaStr(Of Double, Double))(npt)
        For i As Integer = 0 To npt - 1
            m_p.Add(New GenCoppiaStr(Of Double, Double)(0, 0))
        Next
        m_oes = oes
        m_oei = oei
    End Sub

    Private Sub New(ByVal p As List(Of GenCoppiaStr(Of Double, Double)), ByVal oes As OpzioniEstremo, ByVal oei As OpzioniEstremo)
        ' The list is taken as given, not copied. Only the Moltiplicata methods call this, and
        ' they pass freshly built lists.
        m_p = p
        m_oes = oes
        m_oei = oei
    End Sub

    ''' <summary>
    ''' Costruttore di copia
    ''' </summary>
    ''' <param name="o">Oggetto da copiare</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal o As MatFunLineaSpezzata)
        MyBase.New(o)
        ' The clone gets its own list, so adding or removing points on one object does not
        ' change the other's point count or order.
        m_p = New List(Of GenCoppiaStr(Of Double, Double))(o.m_p.Count)
        Dim p As GenCoppiaStr(Of Double, Double)
        For Each p In o.m_p
            m_p.Add(New GenCoppiaStr(Of Double, Double)(p))
        Next
        m_oes = o.m_oes
        m_oei = o.m_oei
    End Sub

    '*******************************************************************
    '*******************************   Proprieta   *********************
    '*******************************************************************

    ''' <summary>
    ''' Indicizzatore: Punto(ind) restituisce il punto i-mo.
    ''' La lista di punti e' indicizzata dallo 0
    ''' </summary>
    ''' <param name="i">indice del punto</param>
    ''' <value>Punto(ind) imposta il valore del punto</value>
    ''' <returns>Punto(ind) restituisce il punto i-mo</returns>
    ''' <remarks></remarks>
    Public Default Property Punto(ByVal i As Integer) As GenCoppiaStr(Of Double, Double)
        Get
            Return m_p(i)
        End Get
        Set(ByVal value As GenCoppiaStr(Of Double, Double))
            ' There is no order check. A point set out of abscissa order breaks the searches.
            m_p(i) = value
        End Set
    End Property

    ''' <summary>
    ''' Ascissa dell'i-mo punto, la lista di punti e' indicizzata dallo 0
    ''' </summary>
    ''' <param name="i">indice del punto</param>
    ''' <value>Ascissa dell'i-mo punto</value>
    ''' <remarks></remarks>
    Public Property PuntoX(ByVal i As Integer) As Double
        Get
            Return m_p(i).Ele1
        End Get
        Set(ByVal value As Double)
            ' Only the abscissa changes. The new value must stay between the neighbouring
            ' abscissas.
            m_p(i) = New GenCoppiaStr(Of Double, Double)(value, m_p(i).Ele2)
        End Set
    End Property

    ''' <summary>
    ''' Ordinata dell'i-mo punto, la lista di punti e' indicizzata dallo 0
    ''' </summary>
    ''' <param name="i">indice del punto</param>
    ''' <value>Ordinata dell'i-mo punto</value>
    ''' <remarks></remarks>
    Public Property PuntoY(ByVal i As Integer) As Double
        Get
            Return m_p(i).Ele2
        End Get
        Set(ByVal value As Double)
            m_p(i) = New GenCoppiaStr(Of Double, Double)(m_p(i).Ele1, value)
        End Set
    End Property

    ''' <summary>
    ''' Numero dei punti
    ''' </summary>
    ''' <value>numero dei punti</value>
    ''' <returns>numero dei punti</returns>
    ''' <remarks></remarks>
    Public Property Numero() As Integer
        Get
            Return m_p.Count
        End Get
        Set(ByVal value As Integer)
            If m_p.Count <> value Then
                If m_p.Count > value Then
                    ' Shrinking drops points from the end.
                    m_p.RemoveRange(value, m_p.Count - value)
                Else
                    While m_p.Count <> value
                        ' Growing appends default points. They must be given abscissas at or
                        ' beyond the last one before the function is evaluated.
                        m_p.Add(New GenCoppiaStr(Of Double, Double)())
                    End While
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Opzione per gli estremi superiori
    ''' </summary>
    ''' <value>Opzione per gli estremi superiori</value>
    ''' <returns>Opzione per gli estremi superiori</returns>
    ''' <remarks></remarks>
    Public Property OpzEstremoSuperiore() As OpzioniEstremo
        Get
            Return m_oes
        End Get
        Set(ByVal value As OpzioniEstremo)
            m_oes = value
        End Set
    End Property

    ''' <summary>
    ''' Opzione per gli estremi inferiori
    ''' </summary>
    ''' <value>Opzione per gli estremi inferiori</value>
    ''' <returns>Opzione per gli estremi inferiori</returns>
    ''' <remarks></remarks>
    Public Property OpzEstremoInferiore() As OpzioniEstremo
        Get
            Return m_oei
        End Get
        Set(ByVal value As OpzioniEstremo)
            m_oei = value
        End Set
    End Property

    '*******************************************************************
    '*******************************   Metodi   ************************
    '*******************************************************************

    ''' <summary>
    ''' Aggiunge un punto dopo l'ultimo della linea spezzata
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub PuntoAggiungi()
        PuntoAggiungi(New GenCoppiaStr(Of Double, Double))
    End Sub

    ''' <summary>
    ''' Aggiunge un punto dopo l'ultimo della linea spezzata
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub PuntoAggiungi(ByVal x As Double, ByVal y As Double)
        PuntoAggiungi(New GenCoppiaStr(Of Double, Double)(x, y))
    End Sub

    ''' <summary>
    ''' Aggiunge il punto p come ultimo della linea spezzata
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub PuntoAggiungi(ByVal p As GenCoppiaStr(Of Double, Double))
        ' There is no order check; the new point must not lie left of the current last point.
        m_p.Add(p)
    End Sub

    ''' <summary>
    ''' Inserisce un punto nell'ind-mo elemento della lista di punti
    ''' </summary>
    ''' <param name="ind">indice che deve avere il punto nella lista</param>
    ''' <param name="x">ascissa del punto</param>
    ''' <param name="y">ordinata del punto</param>
    ''' <remarks></remarks>
    Public Overloads Sub PuntoInserisci(ByVal ind As Integer, ByVal x As Double, ByVal y As Double)
        PuntoInserisci(ind, New GenCoppiaStr(Of Double, Double)(x, y))
    End Sub

    ''' <summary>
    ''' Inserisce il punto p nell'ind-mo elemento della lista di punti
    ''' </summary>
    ''' <param name="ind">indice che deve avere il punto nella lista</param>
    ''' <param name="p">punto</param>
    ''' <remarks></remarks>
    Public Overloads Sub PuntoInserisci(ByVal ind As Integer, ByVal p As GenCoppiaStr(Of Double, Double))
        ' There is no order check; the point must fit between its neighbours' abscissas.
        m_p.Insert(ind, p)
    End Sub

    ''' <summary>
    ''' Elimina l'ind-mo punto della lista di punti
    ''' </summary>
    ''' <param name="ind">indice del punto</param>
    ''' <remarks></remarks>
    Public Sub PuntoElimina(ByVal ind As Integer)
        m_p.RemoveAt(ind)
    End Sub

    ''' <summary>
    ''' Elimina l'ultimo punto dalla lista
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PuntoRimuovi()
        ' On an empty list, RemoveAt(-1) throws ArgumentOutOfRangeException.
        m_p.RemoveAt(m_p.Count - 1)
    End Sub

    ''' <summary>
    ''' Svuota la lista di punti
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Svuota()
        m_p.Clear()
    End Sub

    ''' <summary>
    ''' Array delle ascisse
    ''' </summary>
    ''' <returns>array delle ascisse</returns>
    ''' <remarks></remarks>
    Public Function Ascisse() As Double()
        ' With no points, this is a zero-length array.
        Dim a(0 To m_p.Count - 1) As Double
        For i As Integer = 0 To m_p.Count - 1
            a(i) = m_p(i).Ele1
        Next i
        Return a
    End Function

    ''' <summary>
    ''' Array delle ordinate
    ''' </summary>
    ''' <returns>array delle ordinate</returns>
    ''' <remarks></remarks>
    Public Function Ordinate() As Double()
        Dim a(0 To m_p.Count - 1) As Double
        For i As Integer = 0 To m_p.Count - 1
            a(i) = m_p(i).Ele2
        Next i
        Return a
    End Function

    ''' <summary>
    ''' Imposta i punti in base alle ascisse ed ordinate
    ''' </summary>
    ''' <param name="x">ascisse</param>
    ''' <param name="y">ordinate</param>
    ''' <remarks></remarks>
    Public Sub ImpostaDaAscisseEOrdinate(ByVal x As IList(Of Double), ByVal y As IList(Of Double))
        ' The shorter list sets the count: 5 abscissas and 3 ordinates give 3 points. The end
        ' options are kept.
        Dim npunti As Integer = Math.Min(x.Count, y.Count)
        ' A new list replaces the old one.
        m_p = New List(Of GenCoppiaStr(Of Double, Double))(npunti)
        For i As Integer = 0 To npunti - 1
            m_p.Add(New GenCoppiaStr(Of Double, Double)(x(i), y(i)))
        Next i
    End Sub

    ''' <summary>
    ''' Moltiplica la ascisse per il coefficiente
    ''' </summary>
    ''' <param name="cm">coefficiente</param>
    ''' <remarks></remarks>
    Public Sub MoltiplicaX(ByVal cm As Double)
        ' cm must be positive to keep the abscissas ascending. A negative cm reverses their
        ' order, and zero makes them all equal.
        For i As Integer = 0 To m_p.Count - 1
            m_p(i) = New GenCoppiaStr(Of Double, Double)(m_p(i).Ele1 * cm, m_p(i).Ele2)
        Next i
    End Sub

    ''' <summary>
    ''' Moltiplica le ordinate per il coefficiente
    ''' </summary>
    ''' <param name="cm">coefficiente</param>
    ''' <remarks></remarks>
    Public Sub MoltiplicaY(ByVal cm As Double)
        For i As Integer = 0 To m_p.Count - 1
            m_p(i) = New GenCoppiaStr(Of Double, Double)(m_p(i).Ele1, m_p(i).Ele2 * cm)
        Next i
    End Sub

    ''' <summary>
    ''' Moltiplica le ascisse e le ordinate per i coefficienti
    ''' </summary>
    ''' <param name="cmx">coefficiente per le ascisse</param>
    ''' <param name="cmy">coefficiente per le ordinate</param>
    ''' <remarks></remarks>
    Public Sub MoltiplicaXY(ByVal cmx As Double, ByVal cmy As Double)
        For i As Integer = 0 To m_p.Count - 1
            m_p(i) = New GenCoppiaStr(Of Double, Double)(m_p(i).Ele1 * cmx, m_p(i).Ele2 * cmy)
        Next i
    End Sub

    ''' <summary>
    ''' Restituisce una copia della funzione con ascisse moltiplicate per 
    ''' il coefficiente
    ''' </summary>
    ''' <param name="cm">coefficiente</param>
    ''' <returns>funzione moltiplicata</returns>
    ''' <remarks></remarks>
    Public Function MoltiplicataX(ByVal cm As Double) As MatFunLineaSpezzata
        ' This works as MoltiplicaX but on a new object. This object is left unchanged, and
        ' the end options carry over.
        Dim lst As List(Of GenCoppiaStr(Of Double, Double)) = New List(Of GenCoppiaStr(Of Double, Double))(m_p.Count)
        For i As Integer = 0 To m_p.Count - 1
            lst.Add(New GenCoppiaStr(Of Double, Double)(m_p(i).Ele1 * cm, m_p(i).Ele2))
        Next i
        Return New MatFunLineaSpezzata(lst, m_oes, m_oei)
    End Function

    ''' <summary>
    ''' Restituisce una copia della funzione con ordinate moltiplicate per 
    ''' il coefficiente
    ''' </summary>
    ''' <param name="cm">coefficiente</param>
    ''' <returns>funzione moltiplicata</returns>
    ''' <remarks></remarks>
    Public Function MoltiplicataY(ByVal cm As Double) As MatFunLineaSpezzata
        Dim lst As List(Of GenCoppiaStr(Of Double, Double)) = New List(Of GenCoppiaStr(Of Double, Double))(m_p.Count)
        For i As Integer = 0 To m_p.Count - 1
            lst.Add(New GenCoppiaStr(Of Double, Double)(m_p(i).Ele1, m_p(i).Ele2 * cm))
        Next i
        Return New MatFunLineaSpezzata(lst, m_oes, m_oei)
    End Function

    ''' <summary>
    ''' Restituisce una copia della funzione con ascisse ed ordinate moltiplicate per 
    ''' i coefficienti
    ''' </summary>
    ''' <param name="cmx">coefficiente per le ascisse</param>
    ''' <param name="cmy">coefficiente per le ordinate</param>
    ''' <returns>funzione moltiplicata</returns>
    ''' <remarks></remarks>
    Public Function MoltiplicataXY(ByVal cmx As Double, ByVal cmy As Double) As MatFunLineaSpezzata
        Dim lst As List(Of GenCoppiaStr(Of Double, Double)) = New List(Of GenCoppiaStr(Of Double, Double))(m_p.Count)
        For i As Integer = 0 To m_p.Count - 1
            lst.Add(New GenCoppiaStr(Of Double, Double)(m_p(i).Ele1 * cmx, m_p(i).Ele2 * cmy))
        Next i
        Return New MatFunLineaSpezzata(lst, m_oes, m_oei)
    End Function

    ''' <summary>
    ''' Valore della funzione nel punto x. Se x e' fuori dall'intervallo restituisce 
    ''' NaN a meno che lo v. di default degli estremi sia quello costante oppure parallelo
    ''' </summary>
    ''' <param name="x">Ascissa</param>
    ''' <param name="ip0">Punto da cui comincia a cercare l'intervallo</param>
    ''' <param name="dxpos">se true parte da ip0 andando verso l'estremo superiore
    ''' altrimenti verso quello inferiore</param>
    ''' <returns>valore della funzione</returns>
    ''' <remarks></remarks>
    Public Overloads Function Valore(ByVal x As Double, ByVal ip0 As Integer, ByVal dxpos As Boolean) As Double
        ' This works as Valore(x) but starts the search from ip0, which must be in 0..Count-1
        ' when x lies on the line.
        Dim js As Integer = TrovaIntervalloDaX(x, ip0, dxpos)
        Select Case js
            Case -1   '' quando m_p.Count e' zero
                Return Double.NaN
            Case -2   '' estremo superiore
                Select Case m_oes
                    Case OpzioniEstremo.Costante
                        Return m_p(m_p.Count - 1).Ele2
                    Case OpzioniEstremo.Parallelo
                        If m_p.Count < 2 Then
                            Return m_p(m_p.Count - 1).Ele2
                        Else
                            ' m_p ha almeno due elementi
                            Dim d1, d2 As Double
                            ' This uses the same extrapolation as Valore(x); the two must be
                            ' kept in step.
                            d1 = m_p(m_p.Count - 1).Ele1 - m_p(m_p.Count - 2).Ele1
                            If d1 = 0 Then
                                Return m_p(m_p.Count - 1).Ele2
                            Else
                                d2 = m_p(m_p.Count - 1).Ele2 - m_p(m_p.Count - 2).Ele2
                                Return m_p(m_p.Count - 2).Ele2 + (x - m_p(m_p.Count - 2).Ele1) * d2 / d1
                            End If
                        End If
                    Case Else
                        Return Double.NaN
                End Select
            ' The lower end mirrors the upper one, using the first two points.
            Case -3   '' estremo inferiore
                Select Case m_oei
                    Case OpzioniEstremo.Costante
                        Return m_p(0).Ele2
                    Case OpzioniEstremo.Parallelo
                        If m_p.Count < 2 Then
                            Return m_p(0).Ele2
                        Else
                            Dim d1 As Double = m_p(0).Ele1 - m_p(1).Ele1
                            If d1 = 0 Then
                                Return m_p(0).Ele2
                            Else
                                Dim d2 As Double = m_p(0).Ele2 - m_p(1).Ele2
                                Return m_p(1).Ele2 + (x - m_p(1).Ele1) * d2 / d1
                            End If
                        End If
                    Case Else
                        Return Double.NaN
                End Select
            Case Else
                If m_p.Count = 1 Then
                    Return m_p(0).Ele2
                Else
                    Return ValoreIntervalloDaX(x, js)
                End If
        End Select
    End Function

    ''' <summary>
    ''' X corrispondente ad un certo valore di Y del grafico. Se la Y e' fuori dall'intervallo
    ''' di valori verticali viene restituito NaN oppure un valore fuori
    ''' asse se gli estremi sono paralleli
    ''' </summary>
    ''' <param name="y">ordinata</param>
    ''' <returns>ascissa corrispondente; ma se valore della funzione e' prossimo ad un estremo
    ''' viene restituito l'ordinale dell'estremo</returns>
    ''' <remarks></remarks>
    Public Overloads Function CalcolaX(ByVal y As Double) As Double
        ' The search always runs forward from the first point. On a line that is not monotonic
        ' in y, the crossing with the smallest index is returned. A y outside the line is sought
        ' past a Parallelo end as the overloads that take ip0 do, the lower end first.
        Dim js As Integer = TrovaIntervalloDaY(y)
        If js < 0 Then
            Dim x As Double = CalcolaX(y, m_p.Count - 1, False)
            Return If(Double.IsNaN(x), CalcolaX(y, 0, True), x)
        Else
            ' A single point was only matched if y equals its ordinate exactly.
            If m_p.Count = 1 Then
                Return m_p(0).Ele1
            Else
                Return ValoreIntervalloDaY(y, js)
            End If
        End If
    End Function

    ''' <summary>
    ''' X corrispondente ad un certo valore di Y del grafico a partire dall'i-mo punto
    ''' specificato. Se la Y e' fuori dall'intervallo
    ''' di valori verticali viene restituito NaN oppure un valore fuori
    ''' asse se gli estremi sono paralleli
    ''' </summary>
    ''' <param name="y">ordinata</param>
    ''' <param name="ip0">Indice di inizio ricerca: deve corrispondere ad un valore di
    ''' x non a destra del corrispondente punto 1</param>
    ''' <param name="dxpos"></param>
    ''' <returns>ascissa corrispondente; ma se valore della funzione e' prossimo ad un estremo
    ''' viene restituito l'ordinale dell'estremo</returns>
    ''' <remarks></remarks>
    Public Overloads Function CalcolaX(ByVal y As Double, ByVal ip0 As Integer, ByVal dxpos As Boolean) As Double
        ' ip0 is the start of the scan and must be 0 or more.
        Dim js As Integer = TrovaIntervalloDaY(y, ip0, dxpos)
        If js < 0 Then
            '' esiste una parte dell'asintoto obliquo destro al di la' della linea spezzata
            '' riconducibile ad un certo valore della y?
            If dxpos AndAlso m_oes = OpzioniEstremo.Parallelo AndAlso m_p.Count > 1 Then
                Dim dx As Double = m_p(m_p.Count - 1).Ele1 - m_p(m_p.Count - 2).Ele1
                Dim dy As Double = m_p(m_p.Count - 1).Ele2 - m_p(m_p.Count - 2).Ele2
                ' A vertical end (dx = 0) or a horizontal end (dy = 0) gives no single x for
                ' y.
                If dx = 0 OrElse dy = 0 Then
                    Return Double.NaN  '' non ci sono intervalli su questa parte e nemmeno pendenza
                Else
                    Dim x1 As Double = m_p(m_p.Count - 1).Ele1 + (y - m_p(m_p.Count - 1).Ele2) * dx / dy
                    ' An x1 left of the last point would lie on the prolongation behind the
                    ' line, which is not part of the function.
                    If x1 < m_p(m_p.Count - 1).Ele1 Then
                        Return Double.NaN    '' solo l'estremo e' consentito
                    Else
                        Return x1
                    End If
                End If
            ElseIf Not dxpos AndAlso m_oei = OpzioniEstremo.Parallelo AndAlso m_p.Count > 1 Then
                '' esiste una parte dell'asintoto obliquo sinistro
                Dim dx As Double = m_p(0).Ele1 - m_p(1).Ele1
                Dim dy As Double = m_p(0).Ele2 - m_p(1).Ele2
                If dx = 0 OrElse dy = 0 Then
                    Return Double.NaN  '' non ci sono intervalli su questa parte e nemmeno pendenza
                Else
                    ' With first points (0, 1) and (2, 5), dx = -2 and dy = -4. So y = -1
                    ' gives x1 = 0 + (-2) * (-2) / (-4) = -1, which is left of the first point
                    ' and is accepted.
                    Dim x1 As Double = m_p(0).Ele1 + (y - m_p(0).Ele2) * dx / dy
                    ' An x1 right of the first point lies behind the line, on the
                    ' prolongation.
                    If x1 > m_p(0).Ele1 Then
                        Return Double.NaN    '' solo l'estremo e' consentito
                    Else
                        Return x1
                    End If
                End If
            Else
                Return Double.NaN
            End If
        Else
            If m_p.Count = 1 Then
                Return m_p(0).Ele1
            Else
                Return ValoreIntervalloDaY(y, js)
            End If
        End If
    End Function

    ''' <summary>
    ''' X corrispondente ad un certo valore di Y prossimo a partire da un punto di
    ''' ascissa corrispondente ad un certo valore
    ''' specificato. Se la Y e' fuori dall'intervallo
    ''' di valori verticali viene restituito NaN oppure un valore fuori
    ''' asse se gli estremi sono paralleli
    ''' </summary>
    ''' <param name="y">ordinata</param>
    ''' <param name="x0">x0 della ricerca; se NaN viene calcolata al momento</param>
    ''' <param name="ip0">Indice di inizio ricerca: va impostato solo se il relativo x0 e'
    ''' gia' noto, altrimenti il programma lo calcola a parte.
    ''' Deve corrispondere ad un valore di
    ''' x non a destra del corrispondente punto 1</param>
    ''' <param name="dxpos"></param>
    ''' <returns>ascissa corrispondente; ma se valore della funzione e' prossimo ad un estremo
    ''' viene restituito l'ordinale dell'estremo</returns>
    ''' <remarks></remarks>
    Public Overloads Function CalcolaX(ByVal y As Double, ByVal x0 As Double, ByVal ip0 As Integer, ByVal dxpos As Boolean) As Double
        ' An ip0 below 0 means the start is unknown, so it is taken from x0. The search below
        ' uses the result as its starting index, so x0 must then lie on the line.
        If ip0 < 0 Then
            ip0 = TrovaIntervalloDaX(x0)
        End If
        Dim js As Integer = TrovaIntervalloDaY(y, ip0, dxpos)
        If js < 0 Then
            '' esiste una parte dell'asintoto obliquo destro al di la' della linea spezzata
            '' riconducibile ad un certo valore della y?
            If dxpos AndAlso m_oes = OpzioniEstremo.Parallelo AndAlso m_p.Count > 1 Then
                Dim dx As Double = m_p(m_p.Count - 1).Ele1 - m_p(m_p.Count - 2).Ele1
                Dim dy As Double = m_p(m_p.Count - 1).Ele2 - m_p(m_p.Count - 2).Ele2
                If dx = 0 OrElse dy = 0 Then
                    Return Double.NaN  '' non ci sono intervalli su questa parte e nemmeno pendenza
                Else
                    Dim x1 As Double = m_p(m_p.Count - 1).Ele1 + (y - m_p(m_p.Count - 1).Ele2) * dx / dy
                    ' Here x1 is checked against x0 rather than the end point, so the result
                    ' must lie in the search direction from the start. If x0 is NaN, both
                    ' comparisons are False and x1 is returned unchecked.
                    If x1 < x0 Then
                        Return Double.NaN    '' solo l'estremo e' consentito
                    Else
                        Return x1
                    End If
                End If
            ElseIf Not dxpos AndAlso m_oei = OpzioniEstremo.Parallelo AndAlso m_p.Count > 1 Then
                '' esiste una parte dell'asintoto obliquo sinistro
                Dim dx As Double = m_p(0).Ele1 - m_p(1).Ele1
                Dim dy As Double = m_p(0).Ele2 - m_p(1).Ele2
                If dx = 0 OrElse dy = 0 Then
                    Return Double.NaN  '' non ci sono intervalli su questa parte e nemmeno pendenza
                Else
                    Dim x1 As Double = m_p(0).Ele1 + (y - m_p(0).Ele2) * dx / dy
                    ' This mirrors the upper check: the solution must not lie to the right of
                    ' x0.
                    If x1 > x0 Then
                        Return Double.NaN    '' solo l'estremo e' consentito
                    Else
                        Return x1
                    End If
                End If
            Else
                Return Double.NaN
            End If
        Else
            If m_p.Count = 1 Then
                Return m_p(0).Ele1
            Else
                Return ValoreIntervalloDaY(y, js)
            End If
        End If
    End Function

    ''' <summary>
    ''' Data l'ascissa crea la posizione corrispondente
    ''' </summary>
    ''' <param name="x">ascissa</param>
    ''' <returns>ascissa e indice</returns>
    ''' <remarks></remarks>
    Public Function PosizioneDaX(ByVal x As Double) As Posizione
        ' This follows Valore(x) case by case. The returned index records the side (-2 or -3)
        ' or the segment, so AggiornaPosizioneDaX can continue from it. Nothing is returned
        ' for an empty line or for an x beyond a Tronca end.
        Dim js As Integer = TrovaIntervalloDaX(x)
        Select Case js
            Case -1   '' quando m_p.Count e' zero
                Return Nothing
            Case -2   '' estremo superiore
                Select Case m_oes
                    Case OpzioniEstremo.Costante
                        Return New Posizione(-2, x, m_p(m_p.Count - 1).Ele2)
                    Case OpzioniEstremo.Parallelo
                        If m_p.Count < 2 Then
                            Return New Posizione(-2, x, m_p(m_p.Count - 1).Ele2)
                        Else
                            ' m_p ha almeno due elementi
                            Dim d1, d2 As Double
                            d1 = m_p(m_p.Count - 1).Ele1 - m_p(m_p.Count - 2).Ele1
                            If d1 = 0 Then
                                Return New Posizione(-2, x, m_p(m_p.Count - 1).Ele2)
                            Else
                                d2 = m_p(m_p.Count - 1).Ele2 - m_p(m_p.Count - 2).Ele2
                                Return New Posizione(-2, x, m_p(m_p.Count - 2).Ele2 + (x - m_p(m_p.Count - 2).Ele1) * d2 / d1)
                            End If
                        End If
                    Case Else
                        Return Nothing
                End Select
            Case -3   '' estremo inferiore
                Select Case m_oei
                    Case OpzioniEstremo.Costante
                        Return New Posizione(-3, x, m_p(0).Ele2)
                    Case OpzioniEstremo.Parallelo
                        If m_p.Count < 2 Then
                            Return New Posizione(-3, x, m_p(0).Ele2)
                        Else
                            Dim d1 As Double = m_p(0).Ele1 - m_p(1).Ele1
                            If d1 = 0 Then
                                Return New Posizione(-3, x, m_p(0).Ele2)
                            Else
                                Dim d2 As Double = m_p(0).Ele2 - m_p(1).Ele2
                                Return New Posizione(-3, x, m_p(1).Ele2 + (x - m_p(1).Ele1) * d2 / d1)
                            End If
                        End If
                    Case Else
                        Return Nothing
                End Select
            Case Else
                If m_p.Count = 1 Then
                    Return New Posizione(0, x, m_p(0).Ele2)
                Else
                    Return New Posizione(js, x, ValoreIntervalloDaX(x, js))
                End If
        End Select
    End Function

    ''' <summary>
    ''' Aggiorna la posizione quando x subisce un incremento
    ''' </summary>
    ''' <param name="p">posizione</param>
    ''' <param name="deltax">incremento della x</param>
    ''' <returns>True se ha avuto successo</returns>
    ''' <remarks></remarks>
    Public Function AggiornaPosizioneDaX(ByVal p As Posizione, ByVal deltax As Double) As Boolean
        ' A zero step returns True without checking p against the current points.
        If deltax = 0 Then
            Return True
        End If
        ' js stays -1 for any index not matched below, such as the default Posizione (-1) or
        ' an index no longer in 0..Count-2 after points were removed. The method then returns
        ' False and leaves p unchanged.
        Dim js As Integer = -1  '' indice dell'intervallo di x+deltax
        If p.Indice = -3 Then
            '' estremo inferiore
            If m_p.Count > 0 AndAlso p.X + deltax >= m_p(0).Ele1 Then
                js = TrovaIntervalloDaX(p.X + deltax, 0, True)
            Else
                js = -3
            End If
        ElseIf p.Indice = -2 Then
            ' From past the last point, the search runs backward from the last index.
            If m_p.Count > 0 AndAlso p.X + deltax <= m_p(m_p.Count - 1).Ele1 Then
                js = TrovaIntervalloDaX(p.X + deltax, m_p.Count - 1, False)
            Else
                js = -2
            End If
        ElseIf p.Indice >= 0 AndAlso p.Indice < m_p.Count - 1 Then
            ' Moving back, the backward search treats its start as a segment end, hence the
            ' index plus 1.
            If deltax < 0 Then
                js = TrovaIntervalloDaX(p.X + deltax, p.Indice + 1, False)
            Else
                js = TrovaIntervalloDaX(p.X + deltax, p.Indice, True)
            End If
        End If

        Select Case js
            Case -1   '' quando m_p.Count e' zero
                Return False
            Case -2   '' estremo superiore
                Select Case m_oes
                    Case OpzioniEstremo.Costante
                        p.Indice = -2
                        p.X += deltax
                        p.Y = m_p(m_p.Count - 1).Ele2
                        Return True
                    Case OpzioniEstremo.Parallelo
                        If m_p.Count < 2 Then
                            p.Indice = -2
                            p.X += deltax
                            p.Y = m_p(m_p.Count - 1).Ele2
                            Return True
                        Else
                            ' m_p ha almeno due elementi
                            Dim d1 As Double = m_p(m_p.Count - 1).Ele1 - m_p(m_p.Count - 2).Ele1
                            If d1 = 0 Then
                                p.Indice = -2
                                p.X += deltax
                                p.Y = m_p(m_p.Count - 1).Ele2
                                Return True
                            Else
                                Dim d2 As Double = m_p(m_p.Count - 1).Ele2 - m_p(m_p.Count - 2).Ele2
                                p.Indice = -2
                                ' p.X is advanced before Y is computed, because the slope
                                ' formula on the next line reads the new p.X.
                                p.X += deltax
                                p.Y = m_p(m_p.Count - 2).Ele2 + (p.X - m_p(m_p.Count - 2).Ele1) * d2 / d1
                                Return True
                            End If
                        End If
                    Case Else
                        Return False
                End Select
            Case -3   '' estremo inferiore
                Select Case m_oei
                    Case OpzioniEstremo.Costante
                        p.Indice = -3
                        p.X += deltax
                        p.Y = m_p(0).Ele2
                        Return True
                    Case OpzioniEstremo.Parallelo
                        If m_p.Count < 2 Then
                            p.Indice = -3
                            p.X += deltax
                            p.Y = m_p(0).Ele2
                            Return True
                        Else
                            Dim d1 As Double = m_p(0).Ele1 - m_p(1).Ele1
                            If d1 = 0 Then
                                p.Indice = -3
                                p.X += deltax
                                p.Y = m_p(0).Ele2
                                Return True
                            Else
                                Dim d2 As Double = m_p(0).Ele2 - m_p(1).Ele2
                                p.Indice = -3
                                ' X is moved first for the same reason: Y is computed from the
                                ' new p.X.
                                p.X += deltax
                                p.Y = m_p(1).Ele2 + (p.X - m_p(1).Ele1) * d2 / d1
                                Return True
                            End If
                        End If
                    Case Else
                        Return False
                End Select
            Case Else
                If m_p.Count = 1 Then
                    p.Indice = 0
                    p.X += deltax
                    p.Y = m_p(0).Ele2
                    Return True
                Else
                    p.Indice = js
                    p.X += deltax
                    ' ValoreIntervalloDaX reads the updated p.X, so the order of these
                    ' assignments matters.
                    p.Y = ValoreIntervalloDaX(p.X, js)
                    Return True
                End If
        End Select
    End Function

    ''' <summary>
    ''' Range delle pendenze, rapporti dy/dx. Nei punti in cui il rapporto non puo'
    ''' esistere la pendenza viene esclusa dal range. restituisce False nel caso
    ''' in cui questi siano tutti
    ''' </summary>
    ''' <param name="rmin">minimo</param>
    ''' <param name="rmax">massimo</param>
    ''' <returns>cfr. pre. remarks</returns>
    ''' <remarks></remarks>
    Public Function CalcolaDySuDxMinMax(ByRef rmin As Double, ByRef rmax As Double) As Boolean
        ' Segments with dx of 0 or less are skipped. For (0, 0), (2, 4), (2, 6), (5, 3) the
        ' slopes used are 2 and -1, so rmin = -1 and rmax = 2. If no segment is left, both
        ' stay 0 and False is returned.
        rmin = 0
        rmax = 0
        Dim passati As Boolean = False
        For i As Integer = 0 To m_p.Count - 2
            Dim d1 As Double = m_p(i + 1).Ele1 - m_p(i).Ele1
            If d1 > 0 Then
                Dim d2 As Double = m_p(i + 1).Ele2 - m_p(i).Ele2
                Dim pend As Double = d2 / d1
                If passati Then
                    rmin = Math.Min(pend, rmin)
                    rmax = Math.Max(pend, rmax)
                Else
                    rmin = pend
                    rmax = pend
                    passati = True
                End If
            End If
        Next i
        Return passati
    End Function

    ''' <summary>
    ''' Range dei rapporti dx/dy. Nei punti in cui il rapporto non puo'
    ''' esistere la pendenza viene esclusa dal range. Restituisce False nel caso
    ''' in cui questi siano tutti
    ''' </summary>
    ''' <param name="rmin">minimo</param>
    ''' <param name="rmax">massimo</param>
    ''' <returns>cfr. pre. remarks</returns>
    ''' <remarks></remarks>
    Public Function CalcolaDxSuDyMinMax(ByRef rmin As Double, ByRef rmax As Double) As Boolean
        rmin = 0
        rmax = 0
        Dim passati As Boolean = False
        For i As Integer = 0 To m_p.Count - 2
            Dim d1 As Double = m_p(i + 1).Ele2 - m_p(i).Ele2
            ' Only horizontal segments are skipped here; a negative dx still counts. For (0,
            ' 0), (2, 4), (5, 4), (4, 6) the ratios used are 0.5 and -0.5.
            If d1 <> 0 Then
                Dim d2 As Double = m_p(i + 1).Ele1 - m_p(i).Ele1
                Dim pend As Double = d2 / d1
                If passati Then
                    rmin = Math.Min(pend, rmin)
                    rmax = Math.Max(pend, rmax)
                Else
                    rmin = pend
                    rmax = pend
                    passati = True
                End If
            End If
        Next i
        Return passati
    End Function

    ''' <summary>
    ''' Trova l'indice che ha come argomento
    ''' l'ascissa in prossimita' di un punto lungo la polinea
    ''' </summary>
    ''' <param name="x">ascissa</param>
    ''' <returns>indice piu' vicino (estremo inferiore(-3) se l'ascissa e' minore del primo estremo
    ''' della polinea, superiore(-2) se x e' maggiore dell'ultimo estremo, -1 se la 
    ''' lista di punti e' vuota)</returns>
    ''' <remarks></remarks>
    Private Function TrovaIntervalloDaX(ByVal x As Double) As Integer
        If m_p.Count <= 0 Then
            Return -1
        End If
        ' The empty check comes first so the end points are never read from an empty list.
        ' With a single point, any x other than its own falls outside and gets -3 or -2.
        If x < m_p(0).Ele1 Then
            Return -3
        End If
        If x > m_p(m_p.Count - 1).Ele1 Then
            Return -2
        End If
        ' A single point has no segment. Callers test Count = 1 before calling
        ' ValoreIntervalloDaX, which would read a second point.
        If m_p.Count = 1 Then
            Return 0
        End If
        ' The binary search needs the abscissas in ascending order. Nothing here sorts or
        ' checks them, so every editing method leaves that order to the caller.
        Dim jret As Integer = Sda.VetRicercaBinaria(m_p, 0, m_p.Count - 1, m_p.Count \ 2, _
                                                    New GenCoppiaStr(Of Double, Double)(x, 0), _
                                                    New GenCoppiaStr(Of Double, Double).ConfrontaPerEle1Cres())
        ' A negative result from the binary search is read as the note below says: -jret-1 is
        ' the first point past x, so -jret-2 is the start of the segment that holds x. With
        ' abscissas 0, 10, 20 and x = 15, a result of -3 names point 2, and segment 1 is
        ' returned.
        If jret < 0 Then
            '' l'ascissa non e' nell'elenco; e' il primo punto dopo la x(-jret-1),
            '' a meno che non sia l'ultimo della lista
            Return -jret - 2
        ElseIf jret = m_p.Count - 1 Then
            ' An exact hit on the last point is moved back by one. Every result must be a
            ' segment start in 0..Count-2, because ValoreIntervalloDaX reads point i+1. With
            ' abscissas 0, 10, 20, x = 20 gives 1.
            Return m_p.Count - 2
        Else
            Return jret
        End If
    End Function

    ''' <summary>
    ''' Trova l'indice che ha come argomento
    ''' l'ascissa certamente vicina ad un estremo e con una certa direzione.
    ''' Tale indice a differenza della chiamata preced. ritornano l'indice dell'ultimo
    ''' punto prima dell'estremo, quindi net caso di x negativi essi saranno a sinistra del
    ''' primo punto della polinea; pertanto non e' utilizzabile se l'estremo
    ''' inferiore e' parallelo
    ''' </summary>
    ''' <param name="x">ascissa</param>
    ''' <param name="ip0">ultimo punto su cui e' avvenuta la ricerca precedente</param>
    ''' <param name="dxpos">indica se la ricerca deve avvenire nella direzione
    ''' crescente o in quella opposta</param>
    ''' <returns>indice piu' vicino (estremo inferiore(-3) se l'ascissa e' fuori del
    ''' capo dell'origine, superiore(-2) se x e' oltre l'altro estremo, 
    ''' -1 se la lista di punti e' vuota)</returns>
    ''' <remarks></remarks>
    Private Function TrovaIntervalloDaX(ByVal x As Double, ByVal ip0 As Integer, ByVal dxpos As Boolean) As Integer
        If m_p.Count <= 0 Then
            Return -1
        End If
        ' The range checks come before ip0 is used, so ip0 is only read when x lies on the
        ' line.
        If x < m_p(0).Ele1 Then
            Return -3
        End If
        If x > m_p(m_p.Count - 1).Ele1 Then
            Return -2
        End If
        If m_p.Count = 1 Then
            Return 0
        End If
        ' The segment at ip0 is tried directly before any search. A position moving in small
        ' steps is then found in constant time. ip0 must be in 0..Count-1.
        If dxpos Then
            '' direzione crescente
            If ip0 = m_p.Count - 1 Then
                ' No segment starts at the last point, so the segment that ends there is tried
                ' instead.
                If m_p(ip0 - 1).Ele1 <= x AndAlso m_p(ip0).Ele1 >= x Then
                    Return ip0 - 1
                End If
            Else
                ' A segment ending at x is taken only when the next point does not share x;
                ' otherwise the search gives the last of the equal points.
                If m_p(ip0).Ele1 <= x AndAlso m_p(ip0 + 1).Ele1 >= x AndAlso (ip0 + 2 = m_p.Count OrElse m_p(ip0 + 2).Ele1 <> x) Then
                    Return ip0
                End If
            End If
            ' The search covers only ip0..Count-1, so x is expected at or beyond
            ' m_p(ip0).Ele1. The first guess is the middle of that range.
            Dim jret As Integer = Sda.VetRicercaBinaria(m_p, ip0, m_p.Count - 1, (ip0 + m_p.Count) \ 2, _
                                                        New GenCoppiaStr(Of Double, Double)(x, 0), _
                                                        New GenCoppiaStr(Of Double, Double).ConfrontaPerEle1Cres())
            If jret < 0 Then
                '' l'ascissa non e' nell'elenco; e' il primo punto dopo la x(-jret-1),
                '' a meno che non sia l'ultimo della lista
                Return -jret - 2
            ElseIf jret = m_p.Count - 1 Then
                Return m_p.Count - 2
            Else
                Return jret
            End If
        Else
            '' direzione decrescente
            If ip0 = 0 Then
                ' No segment ends at the first point, so the forward search from it runs
                ' instead.
                Return TrovaIntervalloDaX(x, 0, True)
            Else
                ' Searching backward, ip0 is the end of the candidate segment, so segment
                ' ip0-1 is tried first. Where the next point shares x, the forward search from
                ' ip0 gives the last of the equal points.
                If m_p(ip0 - 1).Ele1 <= x AndAlso m_p(ip0).Ele1 >= x Then
                    Return If(ip0 + 1 < m_p.Count AndAlso m_p(ip0 + 1).Ele1 = x, TrovaIntervalloDaX(x, ip0, True), ip0 - 1)
                End If
            End If
            ' The search covers only 0..ip0, so x is expected at or before m_p(ip0).Ele1.
            Dim jret As Integer = Sda.VetRicercaBinaria(m_p, 0, ip0, ip0 \ 2, _
                                                        New GenCoppiaStr(Of Double, Double)(x, 0), _
                                                        New GenCoppiaStr(Of Double, Double).ConfrontaPerEle1Cres())
            If jret < 0 Then
                '' l'ascissa non e' nell'elenco; e' il primo punto dopo la x(-jret-1),
                '' a meno che non sia l'ultimo della lista
                Return -jret - 2
            ElseIf jret = m_p.Count - 1 Then
                ' An exact hit on the last point is only possible when ip0 is the last index.
                ' It is moved back to Count-2 for the same reason as in the forward branch.
                Return m_p.Count - 2
            Else
                Return jret
            End If
        End If
    End Function

    Private Function ValoreIntervalloDaX(ByVal x As Double, ByVal i As Integer) As Double
        ' On a vertical segment the upper point's value applies. For (5, 2) and (5, 8) that is 8.
        If m_p(i + 1).Ele1 = m_p(i).Ele1 Then
            Return m_p(i + 1).Ele2
        Else
            ' Linear interpolation. For (0, 1) and (4, 9) at x = 1 the value is 1 + 1 * 8 / 4
            ' = 3.
            Return m_p(i).Ele2 + (x - m_p(i).Ele1) * (m_p(i + 1).Ele2 - m_p(i).Ele2) / (m_p(i + 1).Ele1 - m_p(i).Ele1)
        End If
    End Function

    Private Function TrovaIntervalloDaY(ByVal y As Double) As Integer
        Return TrovaIntervalloDaY(y, 0, True)
    End Function

    ''' <summary>
    ''' Trova l'indice che ha in prossimita' l'ordinata y
    ''' </summary>
    ''' <param name="y">ordinata</param>
    ''' <param name="ip0">indice di inizio ricerca</param>
    ''' <param name="dxpos">true se la ricerca va in direzione crescente, false altrimenti</param>
    ''' <returns>indice. Restituisce -1 se la lista di punti e' vuota oppure se la y
    ''' non rientra nell'intervallo delle ordinate dei valori della linea spezzata </returns>
    ''' <remarks></remarks>
    Private Function TrovaIntervalloDaY(ByVal y As Double, ByVal ip0 As Integer, ByVal dxpos As Boolean) As Integer
        If m_p.Count <= 0 Then
            Return -1
        End If
        ' With a single point, only an exactly equal y counts as found.
        If m_p.Count = 1 Then
            If m_p(0).Ele2 = y Then
                Return 0
            Else
                Return -1
            End If
        End If
        If dxpos Then
            ' A linear scan is used because the ordinates are not assumed to be ordered. The
            ' first segment reached from ip0 that contains y wins. Both ends are inclusive, so
            ' a y equal to a shared point matches the segment met first. ip0 must be 0 or
            ' more.
            For i As Integer = ip0 To m_p.Count - 2
                If (m_p(i).Ele2 <= y AndAlso m_p(i + 1).Ele2 >= y) OrElse _
                   (m_p(i).Ele2 >= y AndAlso m_p(i + 1).Ele2 <= y) Then
                    Return i
                End If
            Next i
        Else
            ' Scanning backward, point i is paired with point i-1 and i-1 is returned. The
            ' result is therefore always the start index of a segment, whichever the
            ' direction.
            For i As Integer = ip0 To 1 Step -1
                If (m_p(i).Ele2 <= y AndAlso m_p(i - 1).Ele2 >= y) OrElse _
                   (m_p(i).Ele2 >= y AndAlso m_p(i - 1).Ele2 <= y) Then
                    Return i - 1
                End If
            Next i
        End If
        ' Unlike the x search, this never gives -2 or -3. Any y outside every scanned segment
        ' gives -1, and the callers decide whether to extrapolate.
        Return -1
    End Function

    Private Function ValoreIntervalloDaY(ByVal y As Double, ByVal i As Integer) As Double
        ' A horizontal segment matches y along its whole length, so the midpoint abscissa is
        ' returned. For (2, 5) and (6, 5) that is 4.
        If m_p(i + 1).Ele2 = m_p(i).Ele2 Then
            Return 0.5 * (m_p(i + 1).Ele1 + m_p(i).Ele1)
        Else
            ' For (0, 1) and (4, 9) at y = 5 the result is 0 + 4 * 4 / 8 = 2.
            Return m_p(i).Ele1 + (y - m_p(i).Ele2) * (m_p(i + 1).Ele1 - m_p(i).Ele1) / (m_p(i + 1).Ele2 - m_p(i).Ele2)
        End If
    End Function

    ''' <summary>
    ''' Minimo valore di x per il quale la funzione e' definita. Restituisce 0 se
    ''' la lista di punti dell'oggetto e' vuota
    ''' </summary>
    ''' <value>minimo valore di x</value>
    ''' <returns>minimo valore di x</returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property XMin() As Double
        Get
            ' 0 is returned for an empty list, which cannot be told apart from a real point at
            ' x = 0. Check Numero first.
            If m_p.Count <= 0 Then Return 0
            Return m_p(0).Ele1
        End Get
    End Property

    ''' <summary>
    ''' Massimo valore di x per il quale la funzione e' definita. Restituisce 0 se
    ''' la lista di punti dell'oggetto e' vuota
    ''' </summary>
    ''' <value>massimo valore di x</value>
    ''' <returns>massimo valore di x</returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property XMax() As Double
        Get
            ' As with XMin, 0 on an empty list is not a real bound.
            If m_p.Count <= 0 Then Return 0
            Return m_p(m_p.Count - 1).Ele1
        End Get
    End Property

    ''' <summary>
    ''' Valore della funzione nel punto Ascissa.
    ''' se l'ascissa non rentra nel range del dominio restituisce il valore costante
    ''' oppure NaN, in base alle modalita' di estrapolazione impostate (Costante, Parallelo)
    ''' </summary>
    ''' <param name="x">Ascissa</param>
    ''' <returns>valore della funzione</returns>
    ''' <remarks></remarks>
    Public Overrides Function Valore(ByVal x As Double) As Double
        ' js is a segment start in 0..Count-2, or 0 for a single point. Otherwise it is -1 for
        ' an empty list, -2 past the last point, or -3 before the first.
        Dim js As Integer = TrovaIntervalloDaX(x)
        Select Case js
            Case -1   '' quando m_p.Count e' zero
                Return Double.NaN
            Case -2   '' estremo superiore
                Select Case m_oes
                    Case OpzioniEstremo.Costante
                        Return m_p(m_p.Count - 1).Ele2
                    Case OpzioniEstremo.Parallelo
                        ' With one point there is no slope, and Parallelo behaves like
                        ' Costante.
                        If m_p.Count < 2 Then
                            Return m_p(m_p.Count - 1).Ele2
                        Else
                            ' m_p ha almeno due elementi
                            Dim d1, d2 As Double
                            ' Parallelo prolongs the last segment. With last points (8, 4) and
                            ' (10, 6) the slope is 2 / 2 = 1, so x = 13 gives 4 + 5 * 1 = 9.
                            d1 = m_p(m_p.Count - 1).Ele1 - m_p(m_p.Count - 2).Ele1
                            ' A vertical last segment has no slope to prolong, so the end
                            ' value is held constant.
                            If d1 = 0 Then
                                Return m_p(m_p.Count - 1).Ele2
                            Else
                                d2 = m_p(m_p.Count - 1).Ele2 - m_p(m_p.Count - 2).Ele2
                                Return m_p(m_p.Count - 2).Ele2 + (x - m_p(m_p.Count - 2).Ele1) * d2 / d1
                            End If
                        End If
                    ' Tronca gives NaN anywhere outside the line.
                    Case Else
                        Return Double.NaN
                End Select
            Case -3   '' estremo inferiore
                Select Case m_oei
                    Case OpzioniEstremo.Costante
                        Return m_p(0).Ele2
                    Case OpzioniEstremo.Parallelo
                        If m_p.Count < 2 Then
                            Return m_p(0).Ele2
                        Else
                            ' Both differences run from point 0 towards point 1, and their
                            ' ratio is the same slope either way. With (0, 1) and (2, 5), d1 =
                            ' -2 and d2 = -4, so x = -1 gives 5 + (-3) * 2 = -1.
                            Dim d1 As Double = m_p(0).Ele1 - m_p(1).Ele1
                            If d1 = 0 Then
                                Return m_p(0).Ele2
                            Else
                                Dim d2 As Double = m_p(0).Ele2 - m_p(1).Ele2
                                Return m_p(1).Ele2 + (x - m_p(1).Ele1) * d2 / d1
                            End If
                        End If
                    Case Else
                        Return Double.NaN
                End Select
            Case Else
                ' A single point is defined only at its own abscissa. Any other x has already
                ' been sent to -2 or -3.
                If m_p.Count = 1 Then
                    Return m_p(0).Ele2
                Else
                    Return ValoreIntervalloDaX(x, js)
                End If
        End Select
    End Function

    '*******************************************************************
    '*******************************   Operatori   *********************
    '*******************************************************************

    ''' <summary>
    ''' Clone()
    ''' </summary>
    ''' <returns>clone dell'oggetto</returns>
    ''' <remarks></remarks>
    Private Function TIClone() As Object Implements ICloneable.Clone
        Return Me.Clone()
    End Function

    ''' <summary>
    ''' Clone()
    ''' </summary>
    ''' <returns>clone dell'oggetto</returns>
    ''' <remarks></remarks>
    Public Function Clone() As MatFunLineaSpezzata
        Return New MatFunLineaSpezzata(Me)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Points are compared in order using their own Equals. The end options do not take
        ' part, so lines differing only in m_oes or m_oei compare equal.
        If obj Is Nothing Then
            Return False
        End If
        If Not (TypeOf obj Is MatFunLineaSpezzata) Then
            Return False
        End If
        Dim funlin As MatFunLineaSpezzata = CType(obj, MatFunLineaSpezzata)
        If Not Me.m_p.Count = funlin.m_p.Count Then
            Return False
        End If
        For i As Integer = 0 To m_p.Count - 1
            If Not Me.m_p(i).Equals(funlin.m_p(i)) Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Overloads Shared Operator =(ByVal a As MatFunLineaSpezzata, ByVal b As MatFunLineaSpezzata) As Boolean
        If a Is Nothing Then
            Return b Is Nothing
        End If
        Return a.Equals(b)
    End Operator

    Public Overloads Shared Operator <>(ByVal a As MatFunLineaSpezzata, ByVal b As MatFunLineaSpezzata) As Boolean
        Return Not a = b
    End Operator

    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        ' This element name must match NomeElementoXml and the check in ConvertiDaXml.
        wrt.WriteStartElement("MatFunLineaSpezzata", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        ' The end options are not written, so a line read back keeps whatever options the
        ' reading object already has. Abscissas are written first, then ordinates, and
        ' ConvertiDaXml reads them in that order.
        Dim x() As Double = Ascisse()
        Dim y() As Double = Ordinate()
        XmlConv.XmlArrayDoubleSalva(wrt, ns_uri, x)
        XmlConv.XmlArrayDoubleSalva(wrt, ns_uri, y)
        wrt.WriteEndElement() ' "MatFunLineaSpezzata"
    End Sub

    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "MatFunLineaSpezzata" Then
            Throw New ErrXmlConvNomeElementoException("MatFunLineaSpezzata", rdr.LocalName)
        End If
        ' versione must be the first attribute of the element.
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("MatFunLineaSpezzata", "versione")
        End If
        If rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("MatFunLineaSpezzata", rdr.Value)
        End If
        ' The reader returns to the element so that Depth is the element's own. It is then
        ' used to stop at the element's end.
        rdr.MoveToElement()
        Dim x() As Double
        Dim idepth As Integer = rdr.Depth
        rdr.Read()
        ' An element without children leaves the points unchanged.
        If rdr.Depth <= idepth Then Exit Sub
        While rdr.NodeType <> XmlNodeType.Element
            rdr.Read()
            If rdr.Depth <= idepth Then Exit Sub
        End While
        x = XmlConv.XmlArrayDoubleLeggi(rdr, ns_uri)
        ' After the abscissas, the reader may already be on the next element. Otherwise nodes
        ' are skipped until one is found or the element ends.
        While rdr.NodeType <> XmlNodeType.Element
            rdr.Read()
            If rdr.Depth <= idepth Then Exit Sub ' la y non e' stata trovata
        End While
        Dim y() As Double = XmlConv.XmlArrayDoubleLeggi(rdr, ns_uri)
        ' Arrays of different length are cut to the shorter one.
        ImpostaDaAscisseEOrdinate(x, y)
        XmlConv.XmlEsciDaElemento(rdr, idepth)
    End Sub

    ''' <summary>
    ''' Nome dell'elemento XML associato all'oggetto
    ''' </summary>
    ''' <param name="ns_prefix">Prefisso del namespace</param>
    ''' <returns>Nome dell'elemento XML</returns>
    ''' <remarks></remarks>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "MatFunLineaSpezzata"
        Else
            Return ns_prefix & ":MatFunLineaSpezzata"
        End If
    End Function

#Region "Implementazione IEnumerable"

    ''' <summary>
    ''' Iteratore per enumerare i punti della linea spezzata
    ''' </summary>
    ''' <returns>iteratore</returns>
    ''' <remarks></remarks>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' This enumerates the internal list directly. Changing the points during a For Each,
        ' even through the indexer, makes the enumerator throw InvalidOperationException.
        Return m_p.GetEnumerator()
    End Function

    ''' <summary>
    ''' Iteratore tipizzato per enumerare i punti della linea spezzata
    ''' </summary>
    ''' <returns>iteratore</returns>
    ''' <remarks></remarks>
    Private Function IEGetEnumerator() As IEnumerator(Of GenCoppiaStr(Of Double, Double)) Implements IEnumerable(Of GenCoppiaStr(Of Double, Double)).GetEnumerator
        Return m_p.GetEnumerator()
    End Function

#End Region '' implementazione IEnumerable

#Region "Implementazione ICollection"

    ''' <summary>
    ''' Aggiunge un punto
    ''' </summary>
    ''' <param name="item">nuovo punto</param>
    ''' <remarks></remarks>
    Private Sub ICAdd(ByVal item As GenCoppiaStr(Of Double, Double)) Implements ICollection(Of GenCoppiaStr(Of Double, Double)).Add
        Me.PuntoAggiungi(item)
    End Sub

    ''' <summary>
    ''' Svuota l'elenco dei punti
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ICClear() Implements ICollection(Of GenCoppiaStr(Of Double, Double)).Clear
        Me.Svuota()
    End Sub

    ''' <summary>
    ''' True se l'elenco dei punti contiene lo specificato punto
    ''' </summary>
    ''' <param name="item">Specificato punto</param>
    ''' <returns>True se l'elenco dei punti contiene lo specificato punto</returns>
    ''' <remarks></remarks>
    Private Function ICContains(ByVal item As GenCoppiaStr(Of Double, Double)) As Boolean Implements ICollection(Of GenCoppiaStr(Of Double, Double)).Contains
        ' This uses the pair's own equality. Remove and IndexOf also take the first match.
        Return m_p.Contains(item)
    End Function

    ''' <summary>
    ''' Copia l'elenco dei punti nell'array indicato a partite dall'indice dato
    ''' </summary>
    ''' <param name="array">array</param>
    ''' <param name="arrayIndex">Indice</param>
    ''' <remarks></remarks>
    Private Sub ICCopyTo(ByVal array() As GenCoppiaStr(Of Double, Double), ByVal arrayIndex As Integer) Implements ICollection(Of GenCoppiaStr(Of Double, Double)).CopyTo
        m_p.CopyTo(array, arrayIndex)
    End Sub

    ''' <summary>
    ''' Numero di punti dell'elenco
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property ICCount() As Integer Implements ICollection(Of GenCoppiaStr(Of Double, Double)).Count
        Get
            Return m_p.Count
        End Get
    End Property

    ''' <summary>
    ''' Sempre False
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property ICIsReadOnly() As Boolean Implements ICollection(Of GenCoppiaStr(Of Double, Double)).IsReadOnly
        Get
            ' Always False: points can be added and removed through ICollection.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Rimuove item
    ''' </summary>
    ''' <param name="item">Punto rimovibile</param>
    ''' <returns>False se item non fa parte dell'elenco</returns>
    ''' <remarks></remarks>
    Private Function ICRemove(ByVal item As GenCoppiaStr(Of Double, Double)) As Boolean Implements ICollection(Of GenCoppiaStr(Of Double, Double)).Remove
        ' Only the first equal point is removed.
        Dim ind As Integer = m_p.IndexOf(item)
        If ind < 0 Then
            Return False
        End If
        PuntoElimina(ind)
        Return True
    End Function

#End Region '' implementazione ICollection

#Region "Implementazione Ilist"

    ''' <summary>
    ''' Indice di elemento in elenco
    ''' </summary>
    ''' <param name="item">Elemento</param>
    ''' <returns>Indice di item</returns>
    ''' <remarks></remarks>
    Private Function ILIndexOf(ByVal item As GenCoppiaStr(Of Double, Double)) As Integer Implements IList(Of GenCoppiaStr(Of Double, Double)).IndexOf
        Return m_p.IndexOf(item)
    End Function

    ''' <summary>
    ''' Inserisce item all'indice specificato
    ''' </summary>
    ''' <param name="index">indice</param>
    ''' <param name="item">Nuovo punto</param>
    ''' <remarks></remarks>
    Private Sub ILInsert(ByVal index As Integer, ByVal item As GenCoppiaStr(Of Double, Double)) Implements IList(Of GenCoppiaStr(Of Double, Double)).Insert
        ' There is no order check, as with PuntoInserisci.
        PuntoInserisci(index, item)
    End Sub

    ''' <summary>
    ''' Indicizzatore; funzionalmente equivale a <code><see cref="Punto">Punto</see></code>
    ''' </summary>
    ''' <param name="index">Indice</param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property ILItem(ByVal index As Integer) As GenCoppiaStr(Of Double, Double) Implements IList(Of GenCoppiaStr(Of Double, Double)).Item
        Get
            Return m_p(index)
        End Get
        Set(ByVal value As GenCoppiaStr(Of Double, Double))
            m_p(index) = value
        End Set
    End Property

    ''' <summary>
    ''' Rimuove l'elemento indicizzato
    ''' </summary>
    ''' <param name="index">Indice</param>
    ''' <remarks></remarks>
    Private Sub ILRemoveAt(ByVal index As Integer) Implements IList(Of GenCoppiaStr(Of Double, Double)).RemoveAt
        PuntoElimina(index)
    End Sub

#End Region '' implementazione IList

End Class ' fine Class MatFunLineaSpezzata
