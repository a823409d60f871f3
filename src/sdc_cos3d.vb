Option Explicit On
Option Strict On

Imports System.Xml

#Region "Sestetto di spostamenti 3D"
''' <summary>
''' Sestetto di spostamenti (3d: traslazioni e rotazioni) con valori assegnabili.
''' </summary>
<Serializable()> _
Public NotInheritable Class SdcSestettoSpo
    Implements ICloneable, IXmlConvertibile

#Region "Sestetto spostamenti nullo"
    ''' <summary>
    ''' Every read of Nullo returns a copy of this instance, so a change made through a returned
    ''' reference is not seen by later callers.
    ''' </summary>
    Private Shared m_ses_nullo As New SdcSestettoSpo(0.0R, 0.0R, 0.0R, _
                                                     0.0R, 0.0R, 0.0R)

    ''' <summary>
    ''' Sestetto spostamenti nullo
    ''' </summary>
    Public Shared ReadOnly Property Nullo() As SdcSestettoSpo
        Get
            Return m_ses_nullo.Clone()
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Confronto tra due sestetti spostamenti, utilizzabile 
    ''' nell'implementazione dell'interfaccia IComparer.
    ''' </summary>
    ''' <param name="x">primo oggetto nel confronto</param>
    ''' <param name="y">secondo oggetto nel confronto</param>
    ''' <param name="sol">la componente 3d su cui eseguire il confronto
    ''' (traslazione o rotazione su X, Y o Z)</param>
    ''' <param name="neg">esegue il confronto con i valori cambiati di segno</param>
    ''' <returns>0 indifferenti, -1 se x&lt;y, +1 se x&gt;y</returns>
    ''' <remarks>I valori null sono considerati inferiori 
    ''' a qualunque oggetto</remarks>
    Public Shared Function Confronta(ByVal x As SdcSestettoSpo, _
                                     ByVal y As SdcSestettoSpo, _
                                     ByVal sol As Sdc.CarSol3d, _
                                     ByVal neg As Boolean) As Integer
        ' Nothing sorts before any instance and two Nothings are equal. These early returns come
        ' before neg is applied, so a Nothing still sorts first when neg is True.
        If x Is Nothing AndAlso y Is Nothing Then Return 0
        If x Is Nothing Then Return -1
        If y Is Nothing Then Return +1       ' x è sicuramente non-nullo
        Dim lx, ly As SdcSestettoSpo
        lx = x
        ly = y
        Dim ris As Integer = 0            ' valore restituito

        ' The Nor cases compare translations (SpoX, SpoY, SpoZ) and the Mom cases compare
        ' rotations (RotX, RotY, RotZ). Any other value of sol leaves ris at 0, so every pair
        ' compares equal. A comparison with a NaN is false both ways, so a NaN component also
        ' gives 0.
        Select Case sol
            Case Sdc.CarSol3d.NorX
                If lx.m_Sx < ly.m_Sx Then
                    ris = -1
                ElseIf lx.m_Sx > ly.m_Sx Then
                    ris = +1
                End If
            Case Sdc.CarSol3d.NorY
                If lx.m_Sy < ly.m_Sy Then
                    ris = -1
                ElseIf lx.m_Sy > ly.m_Sy Then
                    ris = +1
                End If
            Case Sdc.CarSol3d.NorZ
                If lx.m_Sz < ly.m_Sz Then
                    ris = -1
                ElseIf lx.m_Sz > ly.m_Sz Then
                    ris = +1
                End If
            Case Sdc.CarSol3d.MomX
                If lx.m_Rx < ly.m_Rx Then
                    ris = -1
                ElseIf lx.m_Rx > ly.m_Rx Then
                    ris = +1
                End If
            Case Sdc.CarSol3d.MomY
                If lx.m_Ry < ly.m_Ry Then
                    ris = -1
                ElseIf lx.m_Ry > ly.m_Ry Then
                    ris = +1
                End If
            Case Sdc.CarSol3d.MomZ
                If lx.m_Rz < ly.m_Rz Then
                    ris = -1
                ElseIf lx.m_Rz > ly.m_Rz Then
                    ris = +1
                End If
        End Select
        ' Example: SpoX 1 against 2 with sol NorX gives -1. With neg = True it gives +1, which
        ' sorts by SpoX descending. Equal values give 0 either way.
        If neg = True Then
            Return +1 * -ris
        Else
            Return ris
        End If
    End Function

    ''' <summary>
    ''' Costruttore: sestetto spostamenti nulli 
    ''' </summary>
    Public Sub New()
        Me.Azzera()
    End Sub


    ''' <summary>
    ''' Costruttore: inizializzato con parametri 
    ''' </summary>
    Public Sub New(ByVal Spox As Double, _
                   ByVal Spoy As Double, _
                   ByVal Spoz As Double, _
                   ByVal Rotx As Double, _
                   ByVal Roty As Double, _
                   ByVal Rotz As Double)
        m_Sx = Spox
        m_Sy = Spoy
        m_Sz = Spoz
        m_Rx = Rotx
        m_Ry = Roty
        m_Rz = Rotz
    End Sub


#Region "Campi e proprieta' varie"
    Private m_Sx As Double   ' spostamento nella direzione X
    ''' <summary>
    ''' Spostamento nella direzione X 
    ''' </summary>
    ''' <value>Valore in numero reale</value>
    Public Property SpoX() As Double
        Get
            Return m_Sx
        End Get
        Set(ByVal value As Double)
            m_Sx = value
        End Set
    End Property

    Private m_Sy As Double   ' spostamento nella direzione Y
    ''' <summary>
    ''' Spostamento nella direzione Y 
    ''' </summary>
    ''' <value>Valore in numero reale</value>
    Public Property SpoY() As Double
        Get
            Return m_Sy
        End Get
        Set(ByVal value As Double)
            m_Sy = value
        End Set
    End Property

    Private m_Sz As Double   ' spostamento nella direzione Z 
    ''' <summary>
    ''' Spostamento nella direzione Z 
    ''' </summary>
    ''' <value>Valore in numero reale</value>
    Public Property SpoZ() As Double
        Get
            Return m_Sz
        End Get
        Set(ByVal value As Double)
            m_Sz = value
        End Set
    End Property


    Private m_Rx As Double
    ''' <summary>
    ''' Rotazione attorno all'asse X 
    ''' </summary>
    Public Property RotX() As Double
        Get
            Return m_Rx
        End Get
        Set(ByVal value As Double)
            m_Rx = value
        End Set
    End Property


    Private m_Ry As Double
    ''' <summary>
    ''' Rotazione attorno all'asse Y 
    ''' </summary>
    Public Property RotY() As Double
        Get
            Return m_Ry
        End Get
        Set(ByVal value As Double)
            m_Ry = value
        End Set
    End Property


    Private m_Rz As Double
    ''' <summary>
    ''' Rotazione attorno all'asse Z 
    ''' </summary>
    Public Property RotZ() As Double
        Get
            Return m_Rz
        End Get
        Set(ByVal Value As Double)
            m_Rz = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Nullifica tutti gli spostamenti
    ''' </summary>
    Public Sub Azzera()
        m_Sx = 0.0R
        m_Sy = 0.0R
        m_Sz = 0.0R
        m_Rx = 0.0R
        m_Ry = 0.0R
        m_Rz = 0.0R
    End Sub

#Region "Realizza II. ICloneable"
    ''' <summary>
    ''' Crea un nuovo oggetto Clone, uguale a questo.
    ''' </summary>
    ''' <returns>Copia indipendente di questa istanza</returns>
    Private Function ClonaOggetto() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
    ''' <summary>
    ''' Crea un nuovo oggetto Clone, uguale a questo, ma chi 
    ''' chiama non deve fare il casting a SdcSestettoSpo.
    ''' </summary>
    ''' <returns>Copia indipendente di questa istanza</returns>
    Public Function Clone() As SdcSestettoSpo
        ' MemberwiseClone gives a full copy here because every field is a Double value, so
        ' changing the copy never changes the original.
        Return CType(Me.MemberwiseClone(), SdcSestettoSpo)
    End Function
#End Region

#Region "Realizza Equals"
    ''' <summary>
    ''' Confronta con un altro oggetto (anche null). Due sestetti sono = se hanno 
    ''' tutte e 6 lo stesso valore.
    ''' </summary>
    ''' <returns>True se sono uguali</returns>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Each component is compared with <> on Double. So 0.0 and -0.0 count as equal, while a
        ' NaN component makes an instance unequal even to itself.
        If obj Is Nothing Then Return False     ' se non c'è secondo argomento 
        If Not TypeOf obj Is SdcSestettoSpo Then Return False ' se il secondo arg. è di tipo sbagliato
        Dim v2 As SdcSestettoSpo = DirectCast(obj, SdcSestettoSpo)
        If Me.m_Sx <> v2.m_Sx Then Return False
        If Me.m_Sy <> v2.m_Sy Then Return False
        If Me.m_Sz <> v2.m_Sz Then Return False
        If Me.m_Rx <> v2.m_Rx Then Return False
        If Me.m_Ry <> v2.m_Ry Then Return False
        If Me.m_Rz <> v2.m_Rz Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Guarda se sono uguali
    ''' </summary>
    ''' <param name="a">primo sestetto (o nothing)</param>
    ''' <param name="b">secondo sestetto (o nothing)</param>
    ''' <returns>True se sono uguali</returns>
    ''' <remarks>Se a è Nothing il risultato è True solo se anche b è Nothing</remarks>
    Public Shared Operator =(ByVal a As SdcSestettoSpo, _
                             ByVal b As SdcSestettoSpo) As Boolean
        ' A Nothing left operand equals only a Nothing right operand, so Nothing = Nothing is
        ' True and Nothing <> Nothing is False. A Nothing right operand with a non-Nothing left
        ' one reaches Equals, which returns False.
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator

    ''' <summary>
    ''' Guarda se sono diversi
    ''' </summary>
    ''' <param name="a">primo sestetto (o nothing)</param>
    ''' <param name="b">secondo sestetto (o nothing)</param>
    ''' <returns>True se sono diversi</returns>
    ''' <remarks>Se a è Nothing il risultato è True</remarks>
    Public Shared Operator <>(ByVal a As SdcSestettoSpo, _
                               ByVal b As SdcSestettoSpo) As Boolean
        Return Not (a = b)
    End Operator

#End Region

#Region "Realizza IXmlConvertibile"
    ''' <summary>
    ''' Codifica in XML di questo oggetto
    ''' </summary>
    ''' <param name="wrt">destinazione</param>
    ''' <param name="ns_uri">namespace URI</param>
    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) _
        Implements IXmlConvertibile.ConvertiInXml

        ' Every attribute, "versione" included, is written in ns_uri. "versione" must be written
        ' first because ConvertiDaXml rejects an element whose first attribute is anything else.
        ' XmlConvert writes the doubles independently of the current culture, e.g. 0.5 as "0.5"
        ' even where the decimal separator is a comma.
        wrt.WriteStartElement("SdcSestettoSpo", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("Sx", ns_uri, XmlConvert.ToString(m_Sx))
        wrt.WriteAttributeString("Sy", ns_uri, XmlConvert.ToString(m_Sy))
        wrt.WriteAttributeString("Sz", ns_uri, XmlConvert.ToString(m_Sz))
        wrt.WriteAttributeString("Rx", ns_uri, XmlConvert.ToString(m_Rx))
        wrt.WriteAttributeString("Ry", ns_uri, XmlConvert.ToString(m_Ry))
        wrt.WriteAttributeString("Rz", ns_uri, XmlConvert.ToString(m_Rz))
        wrt.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Lettura da XML di questo oggetto
    ''' </summary>
    ''' <param name="rdr">sorgente</param>
    ''' <param name="ns_uri">namespace URI</param>
    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) _
        Implements IXmlConvertibile.ConvertiDaXml

        ' The reader must be on the start of an SdcSestettoSpo element. The name is checked by
        ' local name only, so ns_uri is never used while reading and any prefix or namespace is
        ' accepted. "versione" must be the first attribute and its value exactly "1.0"; any other
        ' order or value throws before a field is touched.
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "SdcSestettoSpo" _
        Then
            Throw New ErrXmlConvNomeElementoException("SdcSestettoSpo", rdr.LocalName)
        End If
        ' --- Legge gli attributi --- 
        If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" _
        Then
            ' manca l'attributo 'versione': errore
            Throw New ErrXmlConvAttributoMancanteException("SdcSestettoSpo", "versione")
        ElseIf rdr.Value <> "1.0" Then  ' legge la versione (su 'rdr.Value')
            ' vede se la versione è ammessa 
            Throw New ErrXmlConvVersioneException("SdcSestettoSpo", rdr.Value)
        Else
            ' acquisizione degli altri attributi in un ciclo
            Do
                ' The loop starts on the "versione" attribute itself, which matches no case and is
                ' passed over. Attributes with other names are ignored. A missing attribute leaves
                ' its field with the value it had before the call, so reading into a reused
                ' instance can mix old and new components.
                Select Case rdr.LocalName
                    Case "Sx" : m_Sx = XmlConvert.ToDouble(rdr.Value)
                    Case "Sy" : m_Sy = XmlConvert.ToDouble(rdr.Value)
                    Case "Sz" : m_Sz = XmlConvert.ToDouble(rdr.Value)
                    Case "Rx" : m_Rx = XmlConvert.ToDouble(rdr.Value)
                    Case "Ry" : m_Ry = XmlConvert.ToDouble(rdr.Value)
                    Case "Rz" : m_Rz = XmlConvert.ToDouble(rdr.Value)
                End Select
            Loop Until Not rdr.MoveToNextAttribute
        End If
        ' Skip moves the reader past the whole element, so the caller resumes at the next node
        ' after it.
        rdr.Skip()
    End Sub

    ''' <summary>
    ''' Il nome del tag XML che rappresenta questa classe 
    ''' </summary>
    ''' <param name="ns_prefix">prefisso del namespace (o stringa vuota)</param>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        ' Example: prefix "p" gives "p:SdcSestettoSpo"; Nothing and "" both give the bare name.
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "SdcSestettoSpo"
        Else
            Return ns_prefix & ":SdcSestettoSpo"
        End If
    End Function
#End Region

#Region "Classi annidate: comparatori tra oggetti"
    ''' <summary>
    ''' Comparatore (Crescente per SpoX) tra oggetti <see cref="SdcSestettoSpo">sestetti</see>
    ''' </summary>
    Public Class ConfrontaPerSxCres
        Implements IComparer, IComparer(Of SdcSestettoSpo)
        ''' <summary>
        ''' Only this object overload handles Nothing, placing it first. An argument of another type
        ''' makes CType throw InvalidCastException.
        ''' </summary>
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) _
                         As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return +1    ' x è sicuramente non-nullo
            Dim lx, ly As SdcSestettoSpo
            lx = CType(x, SdcSestettoSpo)     ' perchè IComparer lavora con object
            ly = CType(y, SdcSestettoSpo)
            Return Compare(lx, ly)
        End Function
        ''' <summary>
        ''' x and y must not be Nothing, since both are dereferenced. Only SpoX is looked at, so
        ''' sestetti with equal SpoX compare 0 whatever their other components.
        ''' </summary>
        Public Function Compare(ByVal x As SdcSestettoSpo, _
                                ByVal y As SdcSestettoSpo) _
                         As Integer Implements IComparer(Of SdcSestettoSpo).Compare
            If x.m_Sx < y.m_Sx Then Return -1       ' crescente
            If x.m_Sx > y.m_Sx Then Return +1
            Return 0
        End Function
    End Class


    ''' <summary>
    ''' Comparatore (Crescente per SpoY) tra oggetti <see cref="SdcSestettoSpo">sestetti</see>
    ''' </summary>
    Public Class ConfrontaPerSyCres
        Implements IComparer, IComparer(Of SdcSestettoSpo)
        ''' <summary>
        ''' Same Nothing handling as ConfrontaPerSxCres: Nothing first, the typed overload needs
        ''' non-Nothing arguments.
        ''' </summary>
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) _
                         As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return +1    ' x è sicuramente non-nullo
            Dim lx, ly As SdcSestettoSpo
            lx = CType(x, SdcSestettoSpo)     ' perchè IComparer lavora con object
            ly = CType(y, SdcSestettoSpo)
            Return Compare(lx, ly)
        End Function
        Public Function Compare(ByVal x As SdcSestettoSpo, _
                                ByVal y As SdcSestettoSpo) _
                         As Integer Implements IComparer(Of SdcSestettoSpo).Compare
            If x.m_Sy < y.m_Sy Then Return -1       ' crescente
            If x.m_Sy > y.m_Sy Then Return +1
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Comparatore (Crescente per SpoZ) tra oggetti <see cref="SdcSestettoSpo">sestetti</see>
    ''' </summary>
    Public Class ConfrontaPerSzCres
        Implements IComparer, IComparer(Of SdcSestettoSpo)
        ''' <summary>
        ''' Same Nothing handling as ConfrontaPerSxCres.
        ''' </summary>
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) _
                         As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return +1    ' x è sicuramente non-nullo
            Dim lx, ly As SdcSestettoSpo
            lx = CType(x, SdcSestettoSpo)     ' perchè IComparer lavora con object
            ly = CType(y, SdcSestettoSpo)
            Return Compare(lx, ly)
        End Function
        Public Function Compare(ByVal x As SdcSestettoSpo, _
                                ByVal y As SdcSestettoSpo) _
                         As Integer Implements IComparer(Of SdcSestettoSpo).Compare
            If x.m_Sz < y.m_Sz Then Return -1       ' crescente
            If x.m_Sz > y.m_Sz Then Return +1
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Comparatore (Crescente per RotX) tra oggetti <see cref="SdcSestettoSpo">sestetti</see>
    ''' </summary>
    Public Class ConfrontaPerRxCres
        Implements IComparer, IComparer(Of SdcSestettoSpo)
        ''' <summary>
        ''' Same Nothing handling as ConfrontaPerSxCres.
        ''' </summary>
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) _
                         As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return +1   ' x è sicuramente non-nullo
            Dim lx, ly As SdcSestettoSpo
            lx = CType(x, SdcSestettoSpo)     ' perchè IComparer lavora con object
            ly = CType(y, SdcSestettoSpo)
            Return Compare(lx, ly)
        End Function
        Public Function Compare(ByVal x As SdcSestettoSpo, _
                                ByVal y As SdcSestettoSpo) _
                         As Integer Implements IComparer(Of SdcSestettoSpo).Compare
            If x.m_Rx < y.m_Rx Then Return -1       ' crescente
            If x.m_Rx > y.m_Rx Then Return +1
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Comparatore (Crescente per RotY) tra oggetti <see cref="SdcSestettoSpo">sestetti</see>
    ''' </summary>
    Public Class ConfrontaPerRyCres
        Implements IComparer, IComparer(Of SdcSestettoSpo)
        ''' <summary>
        ''' Same Nothing handling as ConfrontaPerSxCres.
        ''' </summary>
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) _
                         As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return +1   ' x è sicuramente non-nullo
            Dim lx, ly As SdcSestettoSpo
            lx = CType(x, SdcSestettoSpo)     ' perchè IComparer lavora con object
            ly = CType(y, SdcSestettoSpo)
            Return Compare(lx, ly)
        End Function
        Public Function Compare(ByVal x As SdcSestettoSpo, _
                                ByVal y As SdcSestettoSpo) _
                         As Integer Implements IComparer(Of SdcSestettoSpo).Compare
            If x.m_Ry < y.m_Ry Then Return -1       ' crescente
            If x.m_Ry > y.m_Ry Then Return +1
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Comparatore (Crescente per RotZ) tra oggetti <see cref="SdcSestettoSpo">sestetti</see>
    ''' </summary>
    Public Class ConfrontaPerRzCres
        Implements IComparer, IComparer(Of SdcSestettoSpo)
        ''' <summary>
        ''' Same Nothing handling as ConfrontaPerSxCres.
        ''' </summary>
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) _
                         As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return +1   ' x è sicuramente non-nullo
            Dim lx, ly As SdcSestettoSpo
            lx = CType(x, SdcSestettoSpo)     ' perchè IComparer lavora con object
            ly = CType(y, SdcSestettoSpo)
            Return Compare(lx, ly)
        End Function
        Public Function Compare(ByVal x As SdcSestettoSpo, _
                                ByVal y As SdcSestettoSpo) _
                         As Integer Implements IComparer(Of SdcSestettoSpo).Compare
            If x.m_Rz < y.m_Rz Then Return -1       ' crescente
            If x.m_Rz > y.m_Rz Then Return +1
            Return 0
        End Function
    End Class

#End Region

End Class
#End Region

#Region "Terna di grandezze statiche 2D"
''' <summary>
''' Terna di grandezze statiche sollecitanti con valori iniziali assegnabili.
''' </summary>
<Serializable()> _
Public NotInheritable Class SdcTernaSol
    Implements ICloneable, IXmlConvertibile

#Region "terna nulla e metodi shared"
    ''' <summary>
    ''' Every read of Nulla returns a copy of this instance, so Somma, Azzera and the setters on a
    ''' returned reference do not change it for later callers.
    ''' </summary>
    Private Shared m_ter_nulla As New SdcTernaSol(0.0R, 0.0R, 0.0R)

    ''' <summary>
    ''' Terna di grandezze statiche sollecitanti nulla 
    ''' </summary>
    Public Shared ReadOnly Property Nulla() As SdcTernaSol
        Get
            Return m_ter_nulla.Clone()
        End Get
    End Property

    ''' <summary>
    ''' Same rules as SdcSestettoSpo.Confronta: Nothing sorts first whatever neg is, and an unlisted
    ''' sol gives 0. NorX compares Nor, TagY compares Tag and MomZ compares Mom.
    ''' </summary>
    Public Shared Function Confronta(ByVal x As SdcTernaSol, _
                                     ByVal y As SdcTernaSol, _
                                     ByVal sol As Sdc.CarSol2d, _
                                     ByVal neg As Boolean) As Integer
        If x Is Nothing AndAlso y Is Nothing Then Return 0
        If x Is Nothing Then Return -1
        If y Is Nothing Then Return +1   ' x è sicuramente non-nullo
        Dim lx, ly As SdcTernaSol
        lx = x
        ly = y
        Dim ris As Integer = 0

        Select Case sol
            Case Sdc.CarSol2d.NorX
                If lx.m_N < ly.m_N Then
                    ris = -1
                ElseIf lx.m_N > ly.m_N Then
                    ris = 1
                End If
            Case Sdc.CarSol2d.TagY
                If lx.m_T < ly.m_T Then
                    ris = -1
                ElseIf lx.m_T > ly.m_T Then
                    ris = 1
                End If
            Case Sdc.CarSol2d.MomZ
                If lx.m_M < ly.m_M Then
                    ris = -1
                ElseIf lx.m_M > ly.m_M Then
                    ris = 1
                End If
        End Select
        ' Example: Mom 3 against -2 with sol MomZ gives +1, and neg = True turns it into -1.
        If neg Then Return -1 * ris Else Return ris
    End Function

#End Region

#Region "costruttori"
    ''' <summary>
    ''' Costruttore di una terna nulla 
    ''' </summary>
    Public Sub New()
        Me.Azzera()
    End Sub

    ''' <summary>
    ''' Costruttore di una nuova istanza: inizializza i tre valori
    ''' </summary>
    Public Sub New(ByVal N As Double, ByVal T As Double, ByVal M As Double)
        m_N = N
        m_T = T
        m_M = M
    End Sub


    ''' <summary>
    ''' Costruttore di una nuova istanza con i valori di un'altra
    ''' terna.
    ''' </summary>
    Public Sub New(ByVal t As SdcTernaSol)
        ' t must not be Nothing. The three values are copied, so later changes to t do not reach
        ' the new instance.
        Me.New(t.Nor, t.Tag, t.Mom)
    End Sub

#End Region


#Region "campi e proprietà varie"
    Private m_N As Double
    ''' <summary>
    ''' Sollecitazione normale (assegnabile)
    ''' </summary>
    Public Property Nor() As Double
        Get
            Return m_N
        End Get
        Set(ByVal value As Double)
            m_N = value
        End Set
    End Property

    Private m_T As Double
    ''' <summary>
    ''' Sollecitazione tagliante (assegnabile)
    ''' </summary>
    Public Property Tag() As Double
        Get
            Return m_T
        End Get
        Set(ByVal value As Double)
            m_T = value
        End Set
    End Property

    Private m_M As Double
    ''' <summary>
    ''' Sollecitazione momento flettente (assegnabile)
    ''' </summary>
    Public Property Mom() As Double
        Get
            Return m_M
        End Get
        Set(ByVal value As Double)
            m_M = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Nullifica tutti e tre i valori 
    ''' </summary>
    Public Sub Azzera()
        m_N = 0.0R
        m_T = 0.0R
        m_M = 0.0R
    End Sub

    ''' <summary>
    ''' Incrementa i tre valori.
    ''' </summary>
    Public Sub Somma(ByVal N As Double, ByVal T As Double, ByVal M As Double)
        ' Changes this instance in place, unlike + and -, which leave both operands unchanged and
        ' return a new terna.
        m_N += N
        m_T += T
        m_M += M
    End Sub

    ''' <summary>
    ''' Incrementa i tre valori.
    ''' </summary>
    Public Sub Somma(ByVal t As SdcTernaSol)
        ' t must not be Nothing. Passing Me doubles every value, e.g. (1, 2, 3) becomes (2, 4, 6).
        Me.Somma(t.Nor, t.Tag, t.Mom)
    End Sub

#Region "operatori matematici come funzioni"
    ''' <summary>
    ''' Somma di due terne
    ''' </summary>
    Public Shared Operator +(ByVal a As SdcTernaSol, _
                                  ByVal b As SdcTernaSol) _
                                  As SdcTernaSol
        ' Component-wise: (1, 2, 3) + (4, 5, 6) = (5, 7, 9). A Nothing operand raises
        ' NullReferenceException.
        Return New SdcTernaSol(a.Nor + b.Nor, _
                               a.Tag + b.Tag, _
                               a.Mom + b.Mom)
    End Operator

    ''' <summary>
    ''' Differenza di due terne
    ''' </summary>
    Public Shared Operator -(ByVal a As SdcTernaSol, _
                                  ByVal b As SdcTernaSol) _
                                  As SdcTernaSol
        ' Example: (4, 5, 6) - (1, 2, 3) = (3, 3, 3). Operand order matters, since b is subtracted
        ' from a.
        Return New SdcTernaSol(a.Nor - b.Nor, _
                               a.Tag - b.Tag, _
                               a.Mom - b.Mom)
    End Operator
#End Region


#Region "realizza Icloneable e i metodi Equals"

    ''' <summary>
    ''' Crea un nuovo oggetto Clone, uguale a questo
    ''' </summary>
    ''' <returns>Copia di questo oggetto</returns>
    Private Function ClonaOggetto() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
    ''' <summary>
    ''' Crea un nuovo oggetto Clone, uguale a questo, ma chi 
    ''' chiama non deve fare il casting a SdcTernaSol.
    ''' </summary>
    ''' <returns>Copia indipendente di questa istanza</returns>
    Public Function Clone() As SdcTernaSol
        ' A full copy, because the three fields are Double values.
        Return CType(Me.MemberwiseClone(), SdcTernaSol)
    End Function

    ''' <summary>
    ''' Confronta con un altro oggetto (anche null). Due terne sono uguali se 
    ''' hanno tutti e tre i valori uguali
    ''' </summary>
    ''' <returns>True se sono uguali</returns>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False     ' se non c'è secondo argomento 
        If Not TypeOf obj Is SdcTernaSol Then Return False ' se il secondo arg. è di tipo sbagliato
        Dim v2 As SdcTernaSol = DirectCast(obj, SdcTernaSol)
        ' As in SdcSestettoSpo, 0.0 equals -0.0 and a NaN component makes an instance unequal to
        ' itself.
        If Me.m_N <> v2.m_N Then Return False
        If Me.m_T <> v2.m_T Then Return False
        If Me.m_M <> v2.m_M Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Guarda se sono uguali
    ''' </summary>
    ''' <param name="a">primo oggetto (o nothing)</param>
    ''' <param name="b">secondo oggetto (o nothing)</param>
    ''' <returns>True se sono uguali</returns>
    ''' <remarks>Se a è Nothing il risultato è True solo se anche b è Nothing</remarks>
    Public Shared Operator =(ByVal a As SdcTernaSol, _
                             ByVal b As SdcTernaSol) _
                             As Boolean
        ' Nothing = Nothing is True and Nothing <> Nothing is False, because a Nothing left
        ' operand returns whether b is Nothing too.
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator


    ''' <summary>
    ''' Guarda se sono diversi
    ''' </summary>
    ''' <param name="a">primo oggetto (o nothing)</param>
    ''' <param name="b">secondo oggetto (o nothing)</param>
    ''' <returns>True se sono diversi</returns>
    ''' <remarks>Se a è Nothing il risultato è True</remarks>
    Public Shared Operator <>(ByVal a As SdcTernaSol, _
                               ByVal b As SdcTernaSol) _
                               As Boolean
        Return Not (a = b)
    End Operator


#End Region

#Region "Realizza IXmlConvertibile"
    ''' <summary>
    ''' Codifica in XML questo oggetto
    ''' </summary>
    ''' <param name="wrt">destinazione</param>
    ''' <param name="ns_uri">namespace URI</param>
    Public Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String) _
        Implements IXmlConvertibile.ConvertiInXml

        ' "versione" is written first because ConvertiDaXml requires it as the first attribute.
        ' All attributes go in ns_uri, which reading ignores.
        wrt.WriteStartElement("SdcTernaSol", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("Nor", ns_uri, XmlConvert.ToString(m_N))
        wrt.WriteAttributeString("Tag", ns_uri, XmlConvert.ToString(m_T))
        wrt.WriteAttributeString("Mom", ns_uri, XmlConvert.ToString(m_M))
        wrt.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Lettura da XML di questo oggetto
    ''' </summary>
    ''' <param name="rdr">sorgente</param>
    ''' <param name="ns_uri">namespace URI</param>
    Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) _
        Implements IXmlConvertibile.ConvertiDaXml

        ' Same reading rules as SdcSestettoSpo: matched by local name only, "versione" first and
        ' equal to "1.0", otherwise it throws.
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "SdcTernaSol" _
        Then
            Throw New ErrXmlConvNomeElementoException("SdcTernaSol", rdr.LocalName)
        End If
        ' --- Legge gli attributi --- 
        If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" _
        Then
            ' manca l'attributo 'versione': errore
            Throw New ErrXmlConvAttributoMancanteException("SdcTernaSol", "versione")
        ElseIf rdr.Value <> "1.0" Then  ' legge la versione (su 'rdr.Value')
            ' vede se la versione è ammessa 
            Throw New ErrXmlConvVersioneException("SdcTernaSol", rdr.Value)
        Else
            ' acquisizione degli altri attributi in un ciclo
            Do
                ' The first pass sees "versione" and matches nothing. Unknown attributes are
                ' ignored, and missing ones leave the field unchanged.
                Select Case rdr.LocalName
                    ' A bad double throws FormatException after earlier attributes have already
                    ' been stored.
                    Case "Nor" : m_N = XmlConvert.ToDouble(rdr.Value)
                    Case "Tag" : m_T = XmlConvert.ToDouble(rdr.Value)
                    Case "Mom" : m_M = XmlConvert.ToDouble(rdr.Value)
                End Select
            Loop Until Not rdr.MoveToNextAttribute
        End If
        ' Moves past the whole element so the caller continues after it.
        rdr.Skip()
    End Sub

    ''' <summary>
    ''' Il nome del tag XML che rappresenta questa classe 
    ''' </summary>
    ''' <param name="ns_prefix">prefisso del namespace (o stringa vuota)</param>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        ' Example: prefix "p" gives "p:SdcTernaSol"; Nothing and "" both give the bare name.
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "SdcTernaSol"
        Else
            Return ns_prefix & ":SdcTernaSol"
        End If
    End Function
#End Region

#Region "Comparatori"

    ''' <summary>
    ''' Comparatore in crescente su valore Nor
    ''' </summary>
    Public Class ConfrontaPerNCres
        Implements IComparer, IComparer(Of SdcTernaSol)
        ''' <summary>
        ''' Only this object overload accepts Nothing, ordering it first. A non-SdcTernaSol argument
        ''' throws InvalidCastException.
        ''' </summary>
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) _
                         As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return +1   ' x è sicuramente non-nullo
            Dim lx, ly As SdcTernaSol
            lx = CType(x, SdcTernaSol)     ' perchè IComparer lavora con object
            ly = CType(y, SdcTernaSol)
            Return Compare(lx, ly)
        End Function
        ''' <summary>
        ''' x and y must not be Nothing. Only Nor is compared, so equal Nor gives 0 whatever Tag and
        ''' Mom are.
        ''' </summary>
        Public Function Compare(ByVal x As SdcTernaSol, _
                                ByVal y As SdcTernaSol) _
                         As Integer Implements IComparer(Of SdcTernaSol).Compare
            If x.m_N < y.m_N Then Return -1       ' crescente
            If x.m_N > y.m_N Then Return +1
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Comparatore in decrescente su valore Nor
    ''' </summary>
    Public Class ConfrontaPerNDecr
        Implements IComparer, IComparer(Of SdcTernaSol)
        ''' <summary>
        ''' Nothing still sorts first in this descending comparer, because the null checks are not
        ''' reversed along with the order.
        ''' </summary>
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) _
                         As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return +1   ' x è sicuramente non-nullo
            Dim lx, ly As SdcTernaSol
            lx = CType(x, SdcTernaSol)     ' perchè IComparer lavora con object
            ly = CType(y, SdcTernaSol)
            Return Compare(lx, ly)
        End Function
        ''' <summary>
        ''' Example: Nor 5 against 2 returns -1, so larger Nor values come first. x and y must not
        ''' be Nothing.
        ''' </summary>
        Public Function Compare(ByVal x As SdcTernaSol, _
                                ByVal y As SdcTernaSol) _
                         As Integer Implements IComparer(Of SdcTernaSol).Compare
            If x.m_N < y.m_N Then Return 1       ' decrescente
            If x.m_N > y.m_N Then Return -1
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Comparatore in crescente su valore Tag
    ''' </summary>
    Public Class ConfrontaPerTCres
        Implements IComparer, IComparer(Of SdcTernaSol)
        ''' <summary>
        ''' Same Nothing handling as ConfrontaPerNCres.
        ''' </summary>
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) _
                         As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return +1   ' x è sicuramente non-nullo
            Dim lx, ly As SdcTernaSol
            lx = CType(x, SdcTernaSol)     ' perchè IComparer lavora con object
            ly = CType(y, SdcTernaSol)
            Return Compare(lx, ly)
        End Function
        Public Function Compare(ByVal x As SdcTernaSol, _
                                ByVal y As SdcTernaSol) _
                         As Integer Implements IComparer(Of SdcTernaSol).Compare
            If x.m_T < y.m_T Then Return -1       ' crescente
            If x.m_T > y.m_T Then Return +1
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Comparatore in decrescente su valore Tag
    ''' </summary>
    Public Class ConfrontaPerTDecr
        Implements IComparer, IComparer(Of SdcTernaSol)
        ''' <summary>
        ''' As in ConfrontaPerNDecr, Nothing still sorts first although the order is descending.
        ''' </summary>
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) _
                         As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return +1   ' x è sicuramente non-nullo
            Dim lx, ly As SdcTernaSol
            lx = CType(x, SdcTernaSol)     ' perchè IComparer lavora con object
            ly = CType(y, SdcTernaSol)
            Return Compare(lx, ly)
        End Function
        ''' <summary>
        ''' Example: Tag 5 against 2 returns -1, so larger Tag values come first.
        ''' </summary>
        Public Function Compare(ByVal x As SdcTernaSol, _
                                ByVal y As SdcTernaSol) _
                         As Integer Implements IComparer(Of SdcTernaSol).Compare
            If x.m_T < y.m_T Then Return 1       ' decrescente
            If x.m_T > y.m_T Then Return -1
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Comparatore in crescente su valore Mom
    ''' </summary>
    Public Class ConfrontaPerMCres
        Implements IComparer, IComparer(Of SdcTernaSol)
        ''' <summary>
        ''' Same Nothing handling as ConfrontaPerNCres.
        ''' </summary>
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) _
                         As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return +1   ' x è sicuramente non-nullo
            Dim lx, ly As SdcTernaSol
            lx = CType(x, SdcTernaSol)     ' perchè IComparer lavora con object
            ly = CType(y, SdcTernaSol)
            Return Compare(lx, ly)
        End Function
        Public Function Compare(ByVal x As SdcTernaSol, _
                                ByVal y As SdcTernaSol) _
                         As Integer Implements IComparer(Of SdcTernaSol).Compare
            If x.m_M < y.m_M Then Return -1       ' crescente
            If x.m_M > y.m_M Then Return +1
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Comparatore in decrescente su valore Mom
    ''' </summary>
    Public Class ConfrontaPerMDecr
        Implements IComparer, IComparer(Of SdcTernaSol)
        ''' <summary>
        ''' As in ConfrontaPerNDecr, Nothing still sorts first although the order is descending.
        ''' </summary>
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) _
                         As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return +1   ' x è sicuramente non-nullo
            Dim lx, ly As SdcTernaSol
            lx = CType(x, SdcTernaSol)     ' perchè IComparer lavora con object
            ly = CType(y, SdcTernaSol)
            Return Compare(lx, ly)
        End Function
        ''' <summary>
        ''' Example: Mom 5 against 2 returns -1, so larger Mom values come first.
        ''' </summary>
        Public Function Compare(ByVal x As SdcTernaSol, _
                                ByVal y As SdcTernaSol) _
                         As Integer Implements IComparer(Of SdcTernaSol).Compare
            If x.m_M < y.m_M Then Return 1       ' decrescente
            If x.m_M > y.m_M Then Return -1
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Comparatore in crescente per tutt' e tre i parametri (priorità a nor)
    ''' </summary>
    Public Class ConfrontaPerNMT
        Implements IComparer, IComparer(Of SdcTernaSol)

        ''' <summary>
        ''' Nothing sorts first, and two Nothings are equal.
        ''' </summary>
        Public Function Compare(ByVal x As Object, _
                                ByVal y As Object) _
                         As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return +1   ' x è sicuramente non-nullo
            Dim lx, ly As SdcTernaSol
            lx = CType(x, SdcTernaSol)     ' perchè IComparer lavora con object
            ly = CType(y, SdcTernaSol)
            Return Compare(lx, ly)
        End Function

        ''' <summary>
        ''' Priority is Nor, then Mom, then Tag, not the field order N, T, M. Example: (N=1, T=5,
        ''' M=2) against (N=1, T=3, M=4) gives -1, because Nor ties and Mom 2 &lt; 4 decides even
        ''' though Tag is larger. The result is 0 only when all three match.
        ''' </summary>
        Public Function Compare(ByVal x As SdcTernaSol, _
                                ByVal y As SdcTernaSol) _
                         As Integer Implements IComparer(Of SdcTernaSol).Compare
            ' prima in confronto il valore Nor
            If x.m_N < y.m_N Then Return -1 Else If x.m_N > y.m_N Then Return +1
            ' valore uguale: confronto il valore Mom
            If x.m_M < y.m_M Then Return -1 Else If x.m_M > y.m_M Then Return +1
            ' valore uguale: confronto il valore Tag
            If x.m_T < y.m_T Then Return -1 Else If x.m_T > y.m_T Then Return +1
            ' uguali
            Return 0
        End Function
    End Class
#End Region

End Class
#End Region
