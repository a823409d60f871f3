''' <summary>
''' Represents a two-node member whose nodal forces and span loads are always zero. Its Spostamento
''' interpolates displacements along the member: axially through Sdc.DeformazioneAssialeTrave and
''' transversally in a straight line. Sollecitazione derives the axial force from the base class's
''' stiffness term. Construction, equality and XML storage wrap Fs3EleAstaBase, adding an outer
''' Fs3EleAsta element with "versione" and "tipo" attributes.
''' </summary>
<Serializable()> _
Public NotInheritable Class Fs3EleAsta
    Inherits Fs3EleAstaBase

    ''' <summary>
    ''' Creates a member with all four properties set to zero, an empty name and no nodes.
    ''' </summary>
    Public Sub New()
        MyClass.New(0, 0, 0, 0)
    End Sub
    Public Sub New(ByVal model As Double, ByVal modg As Double, ByVal area As Double, ByVal momjp As Double)
        MyClass.New(model, modg, area, momjp, String.Empty)
    End Sub
    Public Sub New(ByVal model As Double, ByVal modg As Double, ByVal area As Double, ByVal momjp As Double, ByVal n As String)
        MyClass.New(model, modg, area, momjp, n, Nothing, Nothing)
    End Sub
    Public Sub New(ByVal model As Double, ByVal modg As Double, ByVal area As Double, ByVal momjp As Double, ByVal n As String, ByVal n0 As Fs3Nodo, ByVal n1 As Fs3Nodo)
        MyBase.New(model, modg, area, momjp, n, n0, n1)
    End Sub
    Public Sub New(ByVal t As Fs3EleAsta)
        MyBase.New(t)
    End Sub
    ''' <summary>
    ''' Returns the zero vector unless the member has exactly two non-Nothing nodes. A length of
    ''' zero or less returns node 0's local translations. The transverse components vary linearly
    ''' with x; for example, L = 2, v0 = 0, v1 = 4 and x = 0.5 give v = 1.
    ''' </summary>
    Public Overrides Function Spostamento(ByVal x As Double) As G3dVettore
        Dim u0 As Double
        Dim v0 As Double
        Dim w0 As Double
        Dim rx0 As Double
        Dim ry0 As Double
        Dim rz0 As Double
        Dim u1 As Double
        Dim v1 As Double
        Dim w1 As Double
        Dim rx1 As Double
        Dim ry1 As Double
        Dim rz1 As Double

        If MyBase.NumeroNodi <> 2 Then Return G3dVettore.Zero
        If MyBase.Nodo(0) Is Nothing OrElse MyBase.Nodo(1) Is Nothing Then Return G3dVettore.Zero
        MyBase.SpostamentiLocali(u0, v0, w0, rx0, ry0, rz0, u1, v1, w1, rx1, ry1, rz1)

        ' lunghezza dell'elemento
        Dim L As Double = MyBase.Lunghezza
        If L <= 0 Then Return New G3dVettore(u0, v0, w0)

        ' The two load intensities stay zero because this element never carries span loads, as
        ' Caricato shows.
        Dim q0 As Double = 0
        Dim q1 As Double = 0
        Dim u As Double = Sdc.DeformazioneAssialeTrave(L, MyBase.m_A, MyBase.m_E, u0, u1, q0, q1, x)

        ' Per quanto riguarda v e w, li considero semplicemente lineari in quanto le azioni
        ' sono nodali -> :
        Dim v As Double = v0 + x * (v1 - v0) / L
        Dim w As Double = w0 + x * (w1 - w0) / L

        Return New G3dVettore(u, v, w)
    End Function
    ''' <summary>
    ''' The result equals k_ea_l·(u1 - u0) and does not depend on x. It is positive when node 1
    ''' moves further along the axis than node 0. For example, k_ea_l = 1000, u0 = 0 and u1 = 0.002
    ''' give 2.
    ''' </summary>
    Public Overrides Function Sollecitazione(ByVal x As Double) As Double
        Dim u0 As Double
        Dim v0 As Double
        Dim w0 As Double
        Dim rx0 As Double
        Dim ry0 As Double
        Dim rz0 As Double
        Dim u1 As Double
        Dim v1 As Double
        Dim w1 As Double
        Dim rx1 As Double
        Dim ry1 As Double
        Dim rz1 As Double
        Dim dl As Double
        Dim k_ea_l As Double
        Dim k_gj_l As Double
        Dim mr As Double
        Dim nn As Double

        If MyBase.NumeroNodi <> 2 Then Return 0
        If MyBase.Nodo(0) Is Nothing OrElse MyBase.Nodo(1) Is Nothing Then Return 0

        MyBase.SpostamentiLocali(u0, v0, w0, rx0, ry0, rz0, u1, v1, w1, rx1, ry1, rz1)

        MyBase.TerminiRigidezza(dl, k_ea_l, k_gj_l)

        nn = k_ea_l * u0 - k_ea_l * u1
        mr = k_gj_l * rx0 - k_gj_l * rx1

        Return -nn
    End Function
    Protected Friend Overrides ReadOnly Property Caricato() As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Clears all twelve entries, so v must have at least twelve.
    ''' </summary>
    Protected Friend Overrides Sub CalcolaForzeNodali(ByVal v As MatVettore)
        v(0) = 0 : v(1) = 0 : v(2) = 0 : v(3) = 0 : v(4) = 0 : v(5) = 0 : v(6) = 0 : v(7) = 0 : v(8) = 0 : v(9) = 0 : v(10) = 0 : v(11) = 0
    End Sub
    Public Overrides Function Clone() As Fs3Elemento
        Return New Fs3EleAsta(Me)
    End Function
    '-------------------------------------------------
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' The base comparison runs first. The type test then ensures that an object of another
        ' Fs3EleAstaBase subclass with the same data is not equal.
        If Not MyBase.Equals(obj) Then Return False

        If obj Is Nothing OrElse Not (TypeOf (obj) Is Fs3EleAsta) Then Return False

        Return True
    End Function
    ''' <summary>
    ''' A Nothing left operand equals only a Nothing right operand.
    ''' </summary>
    Public Shared Operator =(ByVal a As Fs3EleAsta, ByVal b As Fs3EleAsta) As Boolean
        If a Is Nothing Then
            Return b Is Nothing
        Else
            Return a.Equals(b)
        End If
    End Operator
    Public Shared Operator <>(ByVal a As Fs3EleAsta, ByVal b As Fs3EleAsta) As Boolean
        Return Not (a = b)
    End Operator
    '-------------------------------------------------
#If 1 Then
    Public Overrides Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String)
        wrt.WriteStartElement("Fs3EleAsta", ns_uri)

        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        ' Because the class is NotInheritable, this always records the full name of Fs3EleAsta.
        ' ConvertiDaXml checks only that the attribute is present.
        wrt.WriteAttributeString("tipo", ns_uri, MyClass.GetType.FullName)

        MyBase.ConvertiInXml(wrt, ns_uri)

        wrt.WriteEndElement()
    End Sub
    Public Overrides Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String)

        If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "Fs3EleAsta" Then
            Throw New ErrXmlConvNomeElementoException("Fs3EleAsta", rdr.LocalName)
        End If

        ' attributo "versione" [obbligatorio]
        If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("Fs3EleAsta", "versione")
        ElseIf rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("Fs3EleAsta", rdr.Value)
        End If

        ' "tipo" must come immediately after "versione".
        If Not rdr.MoveToNextAttribute OrElse rdr.LocalName <> "tipo" Then
            Throw New ErrXmlConvAttributoMancanteException("Fs3EleAsta", "tipo")
        End If

        rdr.MoveToElement()
        Dim dp As Integer = rdr.Depth

        ' legge il prossimo elemento
        rdr.Read()

        ' legge gli elementi figli dell'elemento <Fs3EleAsta>
        If rdr.Depth > dp Then
            ' The first child element is handed to the base class's reader. An Fs3EleAsta element
            ' with no children leaves the base data unchanged.
            Do
                Select Case rdr.NodeType
                    Case Xml.XmlNodeType.Element

                        MyBase.ConvertiDaXml(rdr, ns_uri)

                        XmlConv.XmlEsciDaElemento(rdr, dp)
                        Exit Do

                End Select

                rdr.Read()
            Loop While rdr.Depth > dp
        End If
    End Sub
    ''' <summary>
    ''' A Nothing or empty prefix gives "Fs3EleAsta", and the prefix "fs" gives "fs:Fs3EleAsta".
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            Return "Fs3EleAsta"
        Else
            Return ns_prefix & ":" & "Fs3EleAsta"
        End If
    End Function
#End If
End Class
