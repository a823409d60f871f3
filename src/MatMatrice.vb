''' <summary>
''' Matrix of Double built on SDaMatDouble. Adds transposed access, in-place and operator arithmetic
''' delegated to MatMatrici, and its own binary and XML wrapping.
''' </summary>
Public NotInheritable Class MatMatrice
    Inherits SDaMatDouble

#Region "Costruttore"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal nrig As Integer, ByVal ncol As Integer)
        MyBase.New(nrig, ncol)
    End Sub

    Public Sub New(ByVal m As Double(,), ByVal irig As Integer, ByVal icol As Integer, ByVal nrig As Integer, ByVal ncol As Integer)
        MyBase.New(m, irig, icol, nrig, ncol)
    End Sub

    Public Sub New(ByVal m As SDaMatDouble, ByVal irig As Integer, ByVal icol As Integer, ByVal nrig As Integer, ByVal ncol As Integer)
        MyBase.New(m, irig, icol, nrig, ncol)
    End Sub

    ''' <summary>
    ''' Costruttore copia della matrice.
    ''' </summary>
    ''' <param name="m">Oggetto MatMatrice da cui copiare gli elementi.</param>
    Public Sub New(ByVal m As SDaMatDouble)
        ' Copies the whole of m as the submatrix starting at (0,0). m must not be Nothing, because
        ' its size is read first.
        Me.New(m, 0, 0, m.NumRig, m.NumCol)
    End Sub

#End Region

#Region " Proprietà "

    ''' <summary>
    ''' Accede all'elemento di riga i e colonna j della matrice.
    ''' </summary>
    ''' <value>Nuovo valore da assegnare all'elemento.</value>
    ''' <returns>Riferimento all'elemento.</returns>
    Default Public Property Ele(ByVal i As Integer, ByVal j As Integer) As Double
        Get
            Return Elemento(i, j)
        End Get
        Set(ByVal Value As Double)
            Elemento(i, j) = Value
        End Set
    End Property

    ''' <summary>
    ''' Accede all'elemento di riga i e colonna j della matrice trasposta.
    ''' </summary>
    ''' <value>Nuovo valore da assegnare all'elemento.</value>
    ''' <returns>Riferimento all'elemento.</returns>
    Public Property TraspEle(ByVal i As Integer, ByVal j As Integer) As Double
        Get
            ' Swapping the indices gives a transposed view without building a copy; the setter
            ' writes element (j,i) of this matrix.
            Return Elemento(j, i)
        End Get
        Set(ByVal Value As Double)
            Elemento(j, i) = Value
        End Set
    End Property

    ''' <summary>
    ''' Restituisce il numero di righe della matrice traposta.
    ''' E' equivalente a MatMatrice.NumCol.
    ''' </summary>
    Public ReadOnly Property TraspNumRig() As Integer
        Get
            Return NumCol
        End Get
    End Property

    ''' <summary>
    ''' Restituisce il numero di colonne della matrice traposta.
    ''' E' equivalente a MatMatrice.NumRig.
    ''' </summary>
    Public ReadOnly Property TraspNumCol() As Integer
        Get
            Return NumRig
        End Get
    End Property

#End Region

#Region " Metodi "

    ''' <summary>
    ''' Restituisce vero se la matrice è quadrata, falso se non lo è.
    ''' </summary>
    Public Function Quadrata() As Boolean

        If (NumRig = NumCol) Then Return True
        Return False

    End Function

    ''' <summary>
    ''' Assegna alla matrice corrente i valori per la
    ''' matrice zero.
    ''' </summary>
    Public Sub MatZero()

        Dim i As Integer
        Dim j As Integer

        For i = 0 To NumRig - 1
            For j = 0 To NumCol - 1
                Elemento(i, j) = 0
            Next
        Next
    End Sub

    ''' <summary>
    ''' Assegna alla matrice corrente i valori per la 
    ''' matrice identità.
    ''' </summary>
    Public Sub MatIdentita()

        Dim i As Integer
        Dim j As Integer

        ' On a non-square matrix the ones fill the leading diagonal up to min(NumRig, NumCol): a
        ' 2x3 matrix gets 1 at (0,0) and (1,1).
        For i = 0 To NumRig - 1
            For j = 0 To NumCol - 1
                If (i = j) Then
                    Elemento(i, j) = 1
                Else
                    Elemento(i, j) = 0
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Restituisce la matrice trasposta 
    ''' della matrice.
    ''' </summary>
    Public Function Trasposta() As MatMatrice

        Dim res As MatMatrice
        Dim i As Integer
        Dim j As Integer

        If Vuota Then
            Return (New MatMatrice)
        End If


        ' The result is NumCol x NumRig: for a 2x3 matrix, res is 3x2 and res(2,1) takes element
        ' (1,2).
        res = New MatMatrice(NumCol, NumRig)
        For i = 0 To NumRig - 1
            For j = 0 To NumCol - 1
                res.Elemento(j, i) = Elemento(i, j)
            Next
        Next
        Return res
    End Function


    ''' <summary>
    ''' Somma fra la matrice corrente e la matrice "m" 
    ''' abbreviato.<br/><br/>
    ''' All'oggetto corrente viene sommato l'oggetto "m".<br/>
    ''' NOTA BENE: Questo metodo non è commutativo.<br/><br/>
    ''' Le matrici devono avere la stessa dimensione,
    ''' se così non fosse verrà lanciata una eccezione.<br/><br/>
    ''' </summary>
    ''' <param name="m">Oggetto MatMatrice da sommare a questo</param>
    Public Sub Somma(ByVal m As MatMatrice)
        ' The sum is stored in this matrix, so its previous contents are lost; the + operator
        ' returns a new matrix instead.
        MatMatrici.SommaMatrici(Me, m)
    End Sub

    ''' <summary>
    ''' Sottrazione fra la matrice corrente e la matrice 
    ''' "m" abbreviato.<br/><br/>
    ''' All'oggetto corrente viene sottratto l'oggetto "m".<br/><br/>
    ''' Le matrici devono avere la stessa dimensione,
    ''' se così non fosse verrà lanciata una eccezione.<br/><br/>
    ''' </summary>
    ''' <param name="m">Oggetto MatMatrice da sottrarre a questo</param>
    Public Sub Sottrai(ByVal m As MatMatrice)
        MatMatrici.SottraiMatrici(Me, m)
    End Sub

    ''' <summary>
    ''' Moltiplica la matrice corrente per uno scalare.
    ''' </summary>
    ''' <param name="c">Coefficiente moltiplicativo,
    ''' può anche essere negativo.</param>
    Public Sub Moltiplica(ByVal c As Double)
        MatMatrici.MoltiplicaMatriceScalare(Me, c)
    End Sub

    ''' <summary>
    ''' Eguaglianza fra oggetti MatMatrice.<br/><br/>
    ''' Controlla che le matrici siano uguali.<br/><br/>
    ''' Se le matrici hanno dimensione diverse, ritorna falso.
    ''' </summary>
    ''' <param name="obj">Altra matrice a cui paragonare la corrente.</param>
    ''' <returns>True se le matrici sono uguali; false se sono diverse oppure hanno dimensione diversa.</returns>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' The base comparison runs first. The type check then rejects any obj that is not a
        ' MatMatrice, even when its contents match.
        If Not (MyBase.Equals(obj)) Then Return False

        If obj Is Nothing Then Return False
        If Not (TypeOf (obj) Is MatMatrice) Then Return False

        Return True
    End Function

#End Region

#Region " Operatori "

    ''' <summary>
    ''' Inverte il segno degli elementi 
    ''' che formano la matrice.
    ''' </summary>
    ''' <param name="a">Matrice che deve essere
    ''' trasformata nel suo opposto.</param>
    Public Overloads Shared Operator -(ByVal a As MatMatrice) As MatMatrice

        Dim res As New MatMatrice(a.NumRig, a.NumCol)
        MatMatrici.MoltiplicaMatriceScalare(res, a, -1.0)
        Return res
    End Operator

    ''' <summary>
    ''' Somma fra due matrici. 
    ''' E' commutativo: se A + B = C, allora anche B + A = C.<br/><br/>
    ''' Le matrici devono avere la stessa dimensione,
    ''' se così non fosse verrà lanciata una eccezione.<br/><br/>
    ''' </summary>
    ''' <param name="a">Matrice A.</param>
    ''' <param name="b">Matrice B.</param>
    Public Overloads Shared Operator +(ByVal a As MatMatrice, ByVal b As MatMatrice) As MatMatrice

        ' The result is sized from a alone; any size mismatch with b is left to
        ' MatMatrici.SommaMatrici.
        Dim res As New MatMatrice(a.NumRig, a.NumCol)
        MatMatrici.SommaMatrici(res, a, b)
        Return res

    End Operator

    ''' <summary>
    ''' Sottrazione fra due matrici.<br/><br/>
    ''' Le matrici devono avere la stessa dimensione,
    ''' se così non fosse verrà lanciata una eccezione.<br/><br/>
    ''' </summary>
    ''' <param name="a">Matrice A.</param>
    ''' <param name="b">Matrice B.</param>
    Public Overloads Shared Operator -(ByVal a As MatMatrice, ByVal b As MatMatrice) As MatMatrice

        Dim res As New MatMatrice(a.NumRig, a.NumCol)
        MatMatrici.SottraiMatrici(res, a, b)
        Return res

    End Operator

    ''' <summary>
    ''' Moltiplicazione fra due matrici. 
    ''' </summary>
    ''' <param name="a">Matrice A.</param>
    ''' <param name="b">Matrice B.</param>
    Public Overloads Shared Operator *(ByVal a As MatMatrice, ByVal b As MatMatrice) As MatMatrice

        ' The result has a's rows and b's columns: 2x3 times 3x4 gives 2x4.
        Dim res As New MatMatrice(a.NumRig, b.NumCol)
        MatMatrici.MoltiplicaMatrici(res, a, b, False)
        Return res

    End Operator

    ''' <summary>
    ''' Moltiplicazione di un reale 
    ''' con una matrice.
    ''' </summary>
    ''' <param name="r">Scalare moltiplicativo.</param>
    ''' <param name="m">Matrice.</param>
    Public Overloads Shared Operator *(ByVal r As Double, ByVal m As MatMatrice) As MatMatrice

        Dim res As New MatMatrice(m.NumRig, m.NumCol)
        MatMatrici.MoltiplicaMatriceScalare(res, m, r)
        Return res

    End Operator

    ''' <summary>
    ''' Moltiplicazione di un reale 
    ''' con una matrice.
    ''' </summary>
    ''' <param name="m">Matrice.</param>
    ''' <param name="r">Scalare moltiplicativo.</param>
    Public Overloads Shared Operator *(ByVal m As MatMatrice, ByVal r As Double) As MatMatrice

        Dim res As New MatMatrice(m.NumRig, m.NumCol)
        MatMatrici.MoltiplicaMatriceScalare(res, m, r)
        Return res

    End Operator

    ''' <summary>
    ''' Divisione della matrice m per uno 
    ''' scalare.
    ''' </summary>
    ''' <param name="m">Matrice da dividere.</param>
    ''' <param name="r">Scalare divisore.</param>
    Public Overloads Shared Operator /(ByVal m As MatMatrice, ByVal r As Double) As MatMatrice

        Dim res As New MatMatrice(m.NumRig, m.NumCol)
        ' Multiplies by 1/r. r = 0 gives an Infinity factor, so elements become Infinity or NaN
        ' instead of raising an exception.
        MatMatrici.MoltiplicaMatriceScalare(res, m, 1 / r)
        Return res

    End Operator

#End Region

#Region "Metodi per clonazione e ICloneable"

    ''' <summary>
    ''' Routes cloning requested through the base type to Clone, which builds a MatMatrice via the
    ''' copy constructor.
    ''' </summary>
    Protected Overrides Function CloneMe() As Object
        Return Clone()
    End Function

    ''' <summary>
    ''' Clona l'oggetto.
    ''' </summary>
    ''' <returns>Un nuovo oggetto MatMatrice che è un clone di quello corrente.</returns>
    Public Shadows Function Clone() As MatMatrice
        Return (New MatMatrice(Me))
    End Function

#End Region

#Region " IBinConvertibile "

    Public Overrides Sub ConvertiInBin(ByVal wrt As System.IO.BinaryWriter)
        MyBase.ConvertiInBin(wrt)
        ' The version is written after the base data, so a reader must read the base part before
        ' it can check the version.
        wrt.Write(1S)                   ' Versione = 1.0:short
    End Sub

    Public Overrides Sub ConvertiDaBin(ByVal rdr As System.IO.BinaryReader)
        Dim v As Short

        ' The order mirrors ConvertiInBin. On a version mismatch the base data has already been
        ' consumed from the stream.
        MyBase.ConvertiDaBin(rdr)
        v = rdr.ReadInt16()             ' Versione = 1.0:short
        If (v <> 1S) Then Throw New ErrBinConvVersioneException(v)
    End Sub

#End Region

#Region " IXMLConvertibile "

    Public Overrides Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String)
        ' Wraps the base element in a MatMatrice element carrying versione; ConvertiDaXml expects
        ' exactly this nesting.
        wrt.WriteStartElement("MatMatrice", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        MyBase.ConvertiInXml(wrt, ns_uri)
        wrt.WriteEndElement()
    End Sub

    Public Overrides Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String)
        Dim d As Integer

        ' Only the local name is compared; ns_uri is not checked on reading.
        If (rdr.NodeType <> Xml.XmlNodeType.Element) OrElse (rdr.LocalName <> "MatMatrice") Then
            Throw New ErrXmlConvNomeElementoException("MatMatrice", rdr.LocalName)
        End If

        ' versione must be the first attribute; any other attribute placed before it fails this
        ' check.
        If (Not (rdr.MoveToFirstAttribute()) OrElse (rdr.LocalName <> "versione")) Then
            Throw New ErrXmlConvAttributoMancanteException("MatMatrice", "versione")
        End If
        If (rdr.Value <> "1.0") Then Throw New ErrXmlConvVersioneException("MatMatrice", rdr.Value)

        rdr.MoveToElement()
        ' Depth of the wrapper element. Reaching a node at this depth or above means the wrapper
        ' had no content left, so nothing is loaded.
        d = rdr.Depth
        rdr.Read()
        If (rdr.Depth <= d) Then Return
        Do
            ' Passes over whitespace, comments and other non-element nodes; only the first child
            ' element is handed to the base reader.
            If (rdr.NodeType = Xml.XmlNodeType.Element) Then
                MyBase.ConvertiDaXml(rdr, ns_uri)
                Exit Do
            End If
            rdr.Read()
            If (rdr.Depth <= d) Then Return
        Loop
        XmlConv.XmlEsciDaElemento(rdr, d)
    End Sub

    ''' <summary>
    ''' Shadows the base method; a call made through SDaMatDouble returns the base name.
    ''' </summary>
    Public Shared Shadows Function NomeElementoXml(ByVal ns_prefix As String) As String
        If (String.IsNullOrEmpty(ns_prefix)) Then
            Return "MatMatrice"
        Else
            Return ns_prefix & ":" & "MatMatrice"
        End If
    End Function

#End Region


End Class
