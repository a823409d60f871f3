Option Strict On
Option Explicit On
Option Infer Off


Imports System.Xml

'TERNA SPO (spostamento/sollecitazione piano e rotazione)
<Serializable()>
Public NotInheritable Class SdcTernaSpo
    Implements ICloneable
    Implements IXmlConvertibile

#Region "Campi"
    ''' <summary>
    ''' Nulla hands a copy of this instance to each caller, so a change made through a returned
    ''' reference is not seen by later users of Nulla.
    ''' </summary>
    Private Shared m_ter_nulla As New SdcTernaSpo(0.0R, 0.0R, 0.0R)
    Private m_U As Double
    Private m_V As Double
    Private m_R As Double
#End Region

#Region "Costanti"
    Private Const Nome_Elemento As String = "SdcTernaSpo"
    Private Const Att_Versione As String = "versione"
    Private Const Att_Spou As String = "Spou"
    Private Const Att_Spov As String = "Spov"
    Private Const Att_Rot As String = "Rot"
#End Region

#Region "Proprietà"
    ''' <summary> Terna nulla Statica </summary>
    Public Shared ReadOnly Property Nulla() As SdcTernaSpo
        Get
            Return m_ter_nulla.Clone()
        End Get
    End Property

#End Region

#Region "Metodi Statici"
    ''' <summary>Confronta 2 TerneSpo ritornando -1, 0, +1 in funzione se il valore di x è minore, uguale o maggiore del valore di y. Si deve indicare la componente di sollecitazione da considerare
    ''' </summary>
    Public Shared Function Confronta(ByVal x As SdcTernaSpo, ByVal y As SdcTernaSpo, ByVal sol As Sdc.CarSol2d, ByVal neg As Boolean) As Integer
        ' Nothing orders before any terna, and two Nothing values compare equal. These early
        ' returns come before the neg flip, so Nothing stays first even when neg is True.
        If x Is Nothing AndAlso y Is Nothing Then Return 0
        If x Is Nothing Then Return -1
        If y Is Nothing Then Return 1
        Dim terX As SdcTernaSpo = x
        Dim terY As SdcTernaSpo = y

        Dim esito As Integer = 0
        ' NorX compares SpoU, TagY compares SpoV and MomZ compares Rot, all by exact Double
        ' comparison. Any other component leaves esito at 0, so every pair counts as equal.
        Select Case sol
            Case Sdc.CarSol2d.NorX
                If terX.m_U < terY.m_U Then
                    esito = -1
                ElseIf terX.m_U > terY.m_U Then
                    esito = +1
                End If
            Case Sdc.CarSol2d.TagY
                If terX.m_V < terY.m_V Then
                    esito = -1
                ElseIf terX.m_V > terY.m_V Then
                    esito = +1
                End If
            Case Sdc.CarSol2d.MomZ
                If terX.m_R < terY.m_R Then
                    esito = -1
                ElseIf terX.m_R > terY.m_R Then
                    esito = +1
                End If
        End Select
        ' neg flips the sign for descending order. For example, SpoU 1 against 2 with NorX gives
        ' -1, or +1 when neg is True; a tie stays 0.
        If neg Then Return (-1 * esito)
        Return esito

    End Function
#End Region

#Region "Costruttori"
    ''' <summary>Inizializza terna sollecitazione a 0 </summary>
    Public Sub New()
        Azzera()
    End Sub


    ''' <summary>Inizializza terna con i valori indicati</summary>
    Public Sub New(ByVal U As Double, ByVal V As Double, ByVal R As Double)
        m_U = U
        m_V = V
        m_R = R
    End Sub

#End Region

#Region "Metodi Pubblici"

    ''' <summary> Valore componente U. </summary>
    Public Property SpoU() As Double
        Get
            Return m_U
        End Get
        Set(ByVal value As Double)
            m_U = value
        End Set
    End Property


    ''' <summary> Valore componente V. </summary>
    Public Property SpoV() As Double
        Get
            Return m_V
        End Get
        Set(ByVal value As Double)
            m_V = value
        End Set
    End Property


    ''' <summary> Valore componente Rotazione. </summary>
    Public Property Rot() As Double
        Get
            Return m_R
        End Get
        Set(ByVal value As Double)
            m_R = value
        End Set
    End Property


    ''' <summary>Imposta i valori della terna a 0</summary>
    Public Sub Azzera()
        m_U = 0
        m_V = 0
        m_R = 0
    End Sub

    ''' <summary>Implementazione IClonabile. Ritorna una copia della Terna </summary>
    Public Function Clone() As SdcTernaSpo
        ' The three fields are Doubles, so the memberwise copy shares nothing with the source and
        ' can be changed freely.
        Return DirectCast(Me.MemberwiseClone, SdcTernaSpo)
    End Function
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Me.Clone
    End Function

    ''' <summary>ridefinizione metodo di confronto</summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If (Not TypeOf obj Is SdcTernaSpo) Then Return False
        Dim ter As SdcTernaSpo = DirectCast(obj, SdcTernaSpo)
        ' Components are compared exactly, with no tolerance. 0.1+0.2 against 0.3 is unequal, and
        ' a NaN component makes a terna unequal even to itself.
        If m_U <> ter.m_U Then Return False
        If m_V <> ter.m_V Then Return False
        If m_R <> ter.m_R Then Return False
        Return True
    End Function
    ''' <summary> overload operatore di confronto</summary>
    Public Shared Operator =(ByVal a As SdcTernaSpo, ByVal b As SdcTernaSpo) As Boolean
        ' A Nothing left operand equals only a Nothing right operand, so Nothing = Nothing is
        ' True.
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    ''' <summary> overload operatore di confronto</summary>
    Public Shared Operator <>(ByVal a As SdcTernaSpo, ByVal b As SdcTernaSpo) As Boolean
        Return Not (a = b)
    End Operator

#End Region

#Region "Metodi Piubblici IXmlconvertibile"

    ''' <summary> Scrive su Stream i dati nel formato Xml</summary>
    ''' <param name="wrt">Stream di scrittura Xml</param>
    '''<param name="ns_uri">Namespace Uri</param>
    Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        ' The version attribute must be written first, because ConvertiDaXml reads it with
        ' MoveToFirstAttribute and rejects the element otherwise.
        wrt.WriteStartElement(Nome_Elemento, ns_uri)
        wrt.WriteAttributeString(Att_Versione, ns_uri, "1.0")
        wrt.WriteAttributeString(Att_Spou, ns_uri, XmlConvert.ToString(m_U))
        wrt.WriteAttributeString(Att_Spov, ns_uri, XmlConvert.ToString(m_V))
        wrt.WriteAttributeString(Att_Rot, ns_uri, XmlConvert.ToString(m_R))
        wrt.WriteEndElement()
    End Sub

    ''' <summary> Legge da Stream i dati nel formato Xml, deve essere posizionato sull'elemento iniziale</summary>
    ''' <param name="ns_uri">Namespace Uri</param>
    ''' <param name="rdr">Stream di lettura Xml</param>
    Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        ' The reader must sit on the SdcTernaSpo start element. Only LocalName is checked, so the
        ' prefix is not compared.
        If (rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> Nome_Elemento) Then Throw New ErrXmlConvNomeElementoException(Nome_Elemento, rdr.LocalName)
        If (rdr.MoveToFirstAttribute = False OrElse rdr.LocalName <> Att_Versione) Then Throw New ErrXmlConvAttributoMancanteException(Nome_Elemento, Att_Versione)
        If rdr.Value = "1.0" Then
            ' Attributes after the version may come in any order, and unknown names are ignored. A
            ' missing component keeps its current value; it is not reset to 0.
            Do While rdr.MoveToNextAttribute
                Select Case rdr.LocalName
                    Case Att_Spou
                        m_U = XmlConvert.ToDouble(rdr.Value)
                    Case Att_Spov
                        m_V = XmlConvert.ToDouble(rdr.Value)
                    Case Att_Rot
                        m_R = XmlConvert.ToDouble(rdr.Value)
                End Select
            Loop
        Else
            Throw New ErrXmlConvVersioneException(Nome_Elemento, rdr.Value)
        End If
        ' Skip moves past this element and its content, so the caller resumes at the following
        ' node.
        rdr.Skip()
    End Sub

#Region "Metodi Pubblici statici"

    ''' <summary> Ritorna il nome dell'elemento XML</summary>
    ''' <param name="ns_prefix">Il prefisso da anteporre al nome dell'elemento stesso</param>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        ' An empty or Nothing prefix gives the bare name; the prefix "om" gives "om:SdcTernaSpo".
        If String.IsNullOrEmpty(ns_prefix) Then Return Nome_Elemento
        Return ns_prefix & ":" & Nome_Elemento
    End Function

#End Region

#End Region

#Region "Classi di confronto"
    ''' <summary>ritorna +1 se x maggiore di y, -1 se minore, 0 se uguali. Per i double di SpoU, non applica nessuna tolleranza
    ''' </summary>
    Public Class ConfrontaPerSpouCres
        Implements System.Collections.IComparer, IComparer(Of SdcTernaSpo)

        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' nulli minori di non nulli, 2 nulli uguali
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            ' In the Object overload of every comparer here, Nothing sorts before any terna. A
            ' non-SdcTernaSpo argument makes DirectCast throw InvalidCastException.
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            Dim terX As SdcTernaSpo = DirectCast(x, SdcTernaSpo)
            Dim terY As SdcTernaSpo = DirectCast(y, SdcTernaSpo)
            Return Compare(terX, terY)
        End Function
        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As SdcTernaSpo, ByVal y As SdcTernaSpo) As Integer Implements System.Collections.Generic.IComparer(Of SdcTernaSpo).Compare
            ' The typed overload reads the fields directly, so both arguments must be non-Nothing.
            ' Only the Object overload orders Nothing.
            If x.m_U < y.m_U Then Return -1
            If x.m_U > y.m_U Then Return +1
            Return 0
        End Function

    End Class
    ''' <summary>ritorna +1 se x maggiore di y, -1 se minore, 0 se uguali. Per i double di SpoU, non applica nessuna tolleranza
    ''' </summary>
    Public Class ConfrontaPerSpouDecr
        Implements System.Collections.IComparer, IComparer(Of SdcTernaSpo)

        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' nulli minori di non nulli, 2 nulli uguali
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            ' Nothing still sorts first here; only non-null pairs are reversed.
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            Dim terX As SdcTernaSpo = DirectCast(x, SdcTernaSpo)
            Dim terY As SdcTernaSpo = DirectCast(y, SdcTernaSpo)
            Return Compare(terX, terY)
        End Function
        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As SdcTernaSpo, ByVal y As SdcTernaSpo) As Integer Implements System.Collections.Generic.IComparer(Of SdcTernaSpo).Compare
            ' The signs are swapped so a larger SpoU comes first, e.g. SpoU 3 before SpoU 1.
            If x.m_U < y.m_U Then Return +1
            If x.m_U > y.m_U Then Return -1
            Return 0
        End Function

    End Class

    ''' <summary>ritorna +1 se x maggiore di y, -1 se minore, 0 se uguali. Per i double di SpoV, non applica nessuna tolleranza
    ''' </summary>
    Public Class ConfrontaPerSpovCres
        Implements System.Collections.IComparer, IComparer(Of SdcTernaSpo)

        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' nulli minori di non nulli, 2 nulli uguali
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            Dim terX As SdcTernaSpo = DirectCast(x, SdcTernaSpo)
            Dim terY As SdcTernaSpo = DirectCast(y, SdcTernaSpo)
            Return Compare(terX, terY)
        End Function
        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As SdcTernaSpo, ByVal y As SdcTernaSpo) As Integer Implements System.Collections.Generic.IComparer(Of SdcTernaSpo).Compare
            If x.m_V < y.m_V Then Return -1
            If x.m_V > y.m_V Then Return +1
            Return 0
        End Function

    End Class
    ''' <summary>ritorna +1 se x maggiore di y, -1 se minore, 0 se uguali. Per i double di SpoV, non applica nessuna tolleranza
    ''' </summary>
    Public Class ConfrontaPerSpovDecr
        Implements System.Collections.IComparer, IComparer(Of SdcTernaSpo)

        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' nulli minori di non nulli, 2 nulli uguali
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            Dim terX As SdcTernaSpo = DirectCast(x, SdcTernaSpo)
            Dim terY As SdcTernaSpo = DirectCast(y, SdcTernaSpo)
            Return Compare(terX, terY)
        End Function
        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As SdcTernaSpo, ByVal y As SdcTernaSpo) As Integer Implements System.Collections.Generic.IComparer(Of SdcTernaSpo).Compare
            ' A larger SpoV comes first; Nothing is still placed first by the Object overload.
            If x.m_V < y.m_V Then Return +1
            If x.m_V > y.m_V Then Return -1
            Return 0
        End Function

    End Class

    ''' <summary>ritorna +1 se x maggiore di y, -1 se minore, 0 se uguali. Per i double di Rot, non applica nessuna tolleranza
    ''' </summary>
    Public Class ConfrontaPerRotCres
        Implements System.Collections.IComparer, IComparer(Of SdcTernaSpo)

        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' nulli minori di non nulli, 2 nulli uguali
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            Dim terX As SdcTernaSpo = DirectCast(x, SdcTernaSpo)
            Dim terY As SdcTernaSpo = DirectCast(y, SdcTernaSpo)
            Return Compare(terX, terY)
        End Function
        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As SdcTernaSpo, ByVal y As SdcTernaSpo) As Integer Implements System.Collections.Generic.IComparer(Of SdcTernaSpo).Compare
            If x.m_R < y.m_R Then Return -1
            If x.m_R > y.m_R Then Return +1
            Return 0
        End Function


    End Class
    ''' <summary>ritorna +1 se x maggiore di y, -1 se minore, 0 se uguali. Per i double di Rot, non applica nessuna tolleranza
    ''' </summary>
    Public Class ConfrontaPerRotDecr
        Implements System.Collections.IComparer, IComparer(Of SdcTernaSpo)

        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' nulli minori di non nulli, 2 nulli uguali
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            Dim terX As SdcTernaSpo = DirectCast(x, SdcTernaSpo)
            Dim terY As SdcTernaSpo = DirectCast(y, SdcTernaSpo)
            Return Compare(terX, terY)
        End Function
        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As SdcTernaSpo, ByVal y As SdcTernaSpo) As Integer Implements System.Collections.Generic.IComparer(Of SdcTernaSpo).Compare
            ' A larger Rot comes first; Nothing is still placed first by the Object overload.
            If x.m_R < y.m_R Then Return +1
            If x.m_R > y.m_R Then Return -1
            Return 0
        End Function

    End Class

    ''' <summary>ritorna +1 se x maggiore di y, -1 se minore, 0 se uguali. Ordinati per SpoU,Rot,SpoV senza tolleranza
    ''' </summary>
    Public Class ConfrontaPerSpouSpovRot
        Implements System.Collections.IComparer, IComparer(Of SdcTernaSpo)

        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' nulli minori di non nulli, 2 nulli uguali
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            Dim terX As SdcTernaSpo = DirectCast(x, SdcTernaSpo)
            Dim terY As SdcTernaSpo = DirectCast(y, SdcTernaSpo)
            Return Compare(terX, terY)
        End Function
        ''' <summary>Confronto </summary>
        Public Function Compare(ByVal x As SdcTernaSpo, ByVal y As SdcTernaSpo) As Integer Implements System.Collections.Generic.IComparer(Of SdcTernaSpo).Compare
            ' Keys are taken in the order SpoU, then Rot, then SpoV. For example, (U 1, V 5, R 2)
            ' sorts before (U 1, V 0, R 3) because Rot decides before SpoV is looked at.
            If x.m_U < y.m_U Then Return -1
            If x.m_U > y.m_U Then Return +1
            If x.m_R < y.m_R Then Return -1
            If x.m_R > y.m_R Then Return +1
            If x.m_V < y.m_V Then Return -1
            If x.m_V > y.m_V Then Return +1
            Return 0
        End Function

    End Class
#End Region

End Class
