''' <summary>
'''  Classe per la definizione degli elementi asta a tre gradi di libertà per nodo.
'''  Classe base
'''  Asta reticolare e asta con rotazioni nodali.
''' </summary>

<Serializable> Public MustInherit Class Fs3EleAstaBase
    Inherits Fs3Elemento

    '  Dati elemento astaBASE
    '   Modulo elastico 
    Protected m_E As Double
    '   Modulo di taglio
    Private m_G As Double
    '   Area della sezione
    Protected m_A As Double
    '   Momento d'inerzia polare
    Private m_Jp As Double

    ''' <summary>
    ''' Spostamento must return the displacement at abscissa x in local axes: u along the bar, v
    ''' along local y and w along local z, as PuntoSuAsta combines it.
    ''' </summary>
    Public MustOverride Function Spostamento(ByVal x As Double) As G3dVettore
    Public MustOverride Function Sollecitazione(ByVal x As Double) As Double

#Region "Costruttori e Duplicatori"

    Public Sub New()
        ' All-zero data fails Controlla, which rejects E and A when they are <= 0.
        MyClass.New(0, 0, 0, 0)
    End Sub
    Public Sub New(ByVal model As Double, ByVal modg As Double, ByVal area As Double, ByVal momjp As Double)
        MyClass.New(model, modg, area, momjp, String.Empty)
    End Sub
    Public Sub New(ByVal model As Double, ByVal modg As Double, ByVal area As Double, ByVal momjp As Double, ByVal n As String)
        MyClass.New(model, modg, area, momjp, n, Nothing, Nothing)
    End Sub
    Public Sub New(ByVal model As Double, ByVal modg As Double, ByVal area As Double, ByVal momjp As Double, ByVal n As String, ByVal n0 As Fs3Nodo, ByVal n1 As Fs3Nodo)
        ' Every bar has exactly two nodes. The geometry methods return zero values when the count
        ' is different or either node is missing.
        MyBase.New(2, n)
        m_E = model
        m_G = modg
        m_A = area
        m_Jp = momjp
        Me(0) = n0
        Me(1) = n1
    End Sub
    Public Sub New(ByVal t As Fs3EleAstaBase)
        MyBase.New(CType(t, Fs3Elemento))
        m_E = t.m_E
        m_G = t.m_G
        m_A = t.m_A
        m_Jp = t.m_Jp
    End Sub

#End Region

#Region "Proprieta' pubbliche"

    ''' <summary>
    ''' Modulo elastico normale
    ''' </summary>
    Public Property ModEl() As Double
        Get
            Return m_E
        End Get
        Set(ByVal value As Double)
            m_E = value
        End Set
    End Property
    ''' <summary>
    ''' Modulo elastico tangenziale.
    ''' </summary>
    Public Property ModG() As Double
        Get
            Return m_G
        End Get
        Set(ByVal value As Double)
            m_G = value
        End Set
    End Property
    ''' <summary>
    ''' Area della sezione.
    ''' </summary>
    Public Property Area() As Double
        Get
            Return m_A
        End Get
        Set(ByVal value As Double)
            m_A = value
        End Set
    End Property
    ''' <summary>
    ''' Momento d'inerzia polare della sezione.
    ''' </summary>
    Public Property MomJp() As Double
        Get
            Return m_Jp
        End Get
        Set(ByVal value As Double)
            m_Jp = value
        End Set
    End Property
    ''' <summary>
    ''' Calcola la lunghezza dell'asta.
    ''' </summary>
    Public Function Lunghezza() As Double
        ' A missing node gives a length of 0, not an exception.
        If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then
            Return 0
        Else
            Return G3d.DistanzaPuntoPunto(Me(0).Coordinate, Me(1).Coordinate)
        End If
    End Function

    '  2006-11-21
    '  Si calcola il versore per definire gli assi locali dell'elemento.
    '  Il primo asse se "reale" è l'x dell'elemento.
    Public Function VersoreAsseX() As G3dVettore
        If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then
            Return G3dVettore.Zero
        Else
            Dim assex As New G3dVettore(Me(0).Coordinate, Me(1).Coordinate)
            assex.Versore()
            Return assex
        End If
    End Function

    '  2006-11-21
    '  Si calcola il versore dell'asse y quando questo è normale all'asse X dell'asta.
    '  x -> asse X, z-> asse Z.
    '  La direzione dell'asse y nelle sezioni in generale è defindo nella classe Fs3Sezione.
    Public Function VersoreAsseZ(ByVal vix As G3dVettore) As G3dVettore
        If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then
            Return G3dVettore.Zero
        End If
        '  A differenza degli elementi triangolari la scelta della normale in vnz
        '  non è vincolante poichè l'asta ha allungamento e rotazione mutuamente indipendenti.
        '  Scelgo che "y" abbia la direzione intermedia tra "x" e "z" globali.
        '  Eccetto quando l'asse x si sovrappone a delle delle y o z globali o l'elemento è parallele a z globali.
        '  Situazioni nelle quali la classica definzione normale gioca male con se stessa.
        If Math.Abs(vix.u) = 0 AndAlso Math.Abs(vix.v) = 0 Then
            ' Only components exactly 0 reach this branch. Here the axis is parallel to global Z,
            ' where the cross product below would be null, so global X is taken as local z. A null
            ' axis returns the zero vector.
            If vix.w = 0 Then Return G3dVettore.Zero
            Return New G3dVettore(1, 0, 0)
        End If
        ' Local z is x crossed with global Z, so it always lies horizontal. For a bar along global
        ' X, (1,0,0) × (0,0,1) gives z = (0,-1,0), and VersoreAsseY then gives y = (0,0,1), which
        ' is global Z.
        Dim vnz As G3dVettore = vix.ProdVett(G3dVettore.VersoreKz)
        vnz.Versore()
        '  Normale all'asse x e "z" e "y" locale.
        Return vnz
    End Function

    '  Si calcola in asse della sezione.
    ' La y normale ad "x" e "z" è quella che completa il sistema a tre assi con eterogiriocità ortogonale.
    Public Function VersoreAsseY(ByVal vix As G3dVettore, ByVal vkz As G3dVettore) As G3dVettore
        If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then
            Return G3dVettore.Zero
        End If
        ' The order of the product matters: z × x gives a right-handed triple with x × y = z,
        ' while x × z would reverse y. Both inputs are unit and orthogonal, so the result already
        ' has unit length. For a vertical bar x = (0,0,1) and z = (1,0,0), this gives y =
        ' (0,-1,0).
        Return vkz.ProdVett(vix)
    End Function

    ''' <summary>
    '''  Punto su asta dato il parametro 0-lunghezza.
    ''' </summary>
    ''' <param name="x">0 <= x <= lunghezza</param>
    ''' <remarks>Se il parametro è maggiore della lunghezza, allora si considera la lunghezza.
    '''  Si può ottenere un punto con coordinate elternogiriochei basta che la coordinata "x" sia negativa.</remarks>
    Public Function PuntoSuAsta(ByVal x As Double) As G3dPunto
        If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then
            Return G3dPunto.Zero
        End If
        ' Out-of-range x is clamped: x <= 0 gives the start node and x >= length gives the end
        ' node.
        Dim lun As Double = Lunghezza()
        '  Se l'asta ha lunghezza nulla allora la coordinata è il punto iniziale.
        If lun <= 0 Then Return Me(0).Coordinate
        '  Se il parametro è inferiore allo 0 allora si assume ancora come coordinata il punto iniziale.
        If x <= 0 Then Return Me(0).Coordinate
        '  Se il parametro è superiore alla lunghezza allora si assume come coordinata il punto finale.
        If x >= lun Then Return Me(1).Coordinate
        '  Si calcola il punto interno per interpolazione lineare.
        Dim lung As G3dPunto
        Dim v_asse As G3dVettore = Me(1).Coordinate - Me(0).Coordinate
        lung = Me(0).Coordinate
        ' For example, with nodes at (0,0,0) and (4,0,0) and x = 1, this gives (0,0,0) + (4,0,0) ·
        ' 0.25 = (1,0,0).
        lung += v_asse * (x / lun)
        Return lung
    End Function

    ''' <summary>
    '''  Punto su asta dato il parametro 0-lunghezza e un coeffciente.
    ''' </summary>
    ''' <param name="x">0 <= x <= lunghezza</param>
    ''' <remarks>Si amplificano gli spostamenti di un coefficiente e ottenedo un punto su una scala locale.</remarks>
    Public Function PuntoSuAsta(ByVal x As Double, ByVal coed As Double) As G3dPunto
        If NumeroNodi <> 2 OrElse Me(0) Is Nothing OrElse Me(1) Is Nothing Then
            Return G3dPunto.Zero
        End If
        Dim pmez As G3dPunto = PuntoSuAsta(x)
        Dim vtx As G3dVettore = VersoreAsseX()
        Dim vtz As G3dVettore = VersoreAsseZ(vtx)
        Dim vty As G3dVettore = VersoreAsseY(vtx, vtz)
        ' coed scales only the displacement, not the point on the bar, so coed = 0 returns the
        ' undeformed point.
        Dim sposta As G3dVettore = Spostamento(x) * coed
        ' Spostamento returns components along the local axes. Combining them with the axis
        ' vectors turns them into a global offset, so these axes must match the ones used for the
        ' stiffness matrix.
        Return pmez + (vtx * sposta.u + vty * sposta.v + vtz * sposta.w)
    End Function

    Protected Sub TerminiRigidezza(ByRef lun As Double, ByRef k_ea_l As Double, ByRef k_gj_l As Double)
        ' The length is 0 when a node is missing, and both stiffness terms are computed from it.
        lun = Lunghezza()
        Fs2.TerminiRigidezzaTraveLon(lun, m_A, m_E, k_ea_l)
        Fs3.TerminiRigidezzaTraveTor(lun, m_Jp, m_G, k_gj_l)
    End Sub

#End Region

    ''' <summary>
    ''' Calcolo della matrice di rigidezza locale dell'elemento per 3 DOF su ogni nodo.
    ''' </summary>
    Private Function MatriceLocale() As MatMatrice
        'calcolo termini fondamentali matrice
        Dim lun As Double, k_ea_l As Double, k_gj_l As Double
        ' Indices 0-5 belong to node 0 and 6-11 to node 1, each as three translations then three
        ' rotations, in the same order as SpostamentiLocali. Only the axial pair (0, 6) and the
        ' torsional pair (3, 9) get terms; every other row and column stays zero.
        TerminiRigidezza(lun, k_ea_l, k_gj_l)
        ' sono impegnati solo 2 termini, KAX e KRZ. Ma scrivo tutta la matrice
        ' con la possibilita' di inserire reticolari anche in strutture a 6DOF
        Dim mr As New MatMatrice(12, 12)
        '  Prima coppia nodale
        mr(0, 0) = k_ea_l : mr(0, 1) = 0 : mr(0, 2) = 0 : mr(0, 3) = 0 : mr(0, 4) = 0 : mr(0, 5) = 0 : mr(0, 6) = -k_ea_l : mr(0, 7) = 0 : mr(0, 8) = 0 : mr(0, 9) = 0 : mr(0, 10) = 0 : mr(0, 11) = 0
        ' Each lower-triangle entry copies the upper one set in an earlier row, so the rows must
        ' be written in this order to keep the matrix symmetric.
        mr(1, 0) = mr(0, 1) : mr(1, 1) = 0 : mr(1, 2) = 0 : mr(1, 3) = 0 : mr(1, 4) = 0 : mr(1, 5) = 0 : mr(1, 6) = 0 : mr(1, 7) = 0 : mr(1, 8) = 0 : mr(1, 9) = 0 : mr(1, 10) = 0 : mr(1, 11) = 0
        mr(2, 0) = mr(0, 2) : mr(2, 1) = mr(1, 2) : mr(2, 2) = 0 : mr(2, 3) = 0 : mr(2, 4) = 0 : mr(2, 5) = 0 : mr(2, 6) = 0 : mr(2, 7) = 0 : mr(2, 8) = 0 : mr(2, 9) = 0 : mr(2, 10) = 0 : mr(2, 11) = 0
        mr(3, 0) = mr(0, 3) : mr(3, 1) = mr(1, 3) : mr(3, 2) = mr(2, 3) : mr(3, 3) = k_gj_l : mr(3, 4) = 0 : mr(3, 5) = 0 : mr(3, 6) = 0 : mr(3, 7) = 0 : mr(3, 8) = 0 : mr(3, 9) = -k_gj_l : mr(3, 10) = 0 : mr(3, 11) = 0
        mr(4, 0) = mr(0, 4) : mr(4, 1) = mr(1, 4) : mr(4, 2) = mr(2, 4) : mr(4, 3) = mr(3, 4) : mr(4, 4) = 0 : mr(4, 5) = 0 : mr(4, 6) = 0 : mr(4, 7) = 0 : mr(4, 8) = 0 : mr(4, 9) = 0 : mr(4, 10) = 0 : mr(4, 11) = 0
        mr(5, 0) = mr(0, 5) : mr(5, 1) = mr(1, 5) : mr(5, 2) = mr(2, 5) : mr(5, 3) = mr(3, 5) : mr(5, 4) = mr(4, 5) : mr(5, 5) = 0 : mr(5, 6) = 0 : mr(5, 7) = 0 : mr(5, 8) = 0 : mr(5, 9) = 0 : mr(5, 10) = 0 : mr(5, 11) = 0
        '  Coppia nodale.
        mr(6, 0) = mr(0, 6) : mr(6, 1) = mr(1, 6) : mr(6, 2) = mr(2, 6) : mr(6, 3) = mr(3, 6) : mr(6, 4) = mr(4, 6) : mr(6, 5) = mr(5, 6) : mr(6, 6) = k_ea_l : mr(6, 7) = 0 : mr(6, 8) = 0 : mr(6, 9) = 0 : mr(6, 10) = 0 : mr(6, 11) = 0
        ' Row 6 has already picked up -k_ea_l from mr(0, 6), set in the first row.
        mr(7, 0) = mr(0, 7) : mr(7, 1) = mr(1, 7) : mr(7, 2) = mr(2, 7) : mr(7, 3) = mr(3, 7) : mr(7, 4) = mr(4, 7) : mr(7, 5) = mr(5, 7) : mr(7, 6) = mr(6, 7) : mr(7, 7) = 0 : mr(7, 8) = 0 : mr(7, 9) = 0 : mr(7, 10) = 0 : mr(7, 11) = 0
        mr(8, 0) = mr(0, 8) : mr(8, 1) = mr(1, 8) : mr(8, 2) = mr(2, 8) : mr(8, 3) = mr(3, 8) : mr(8, 4) = mr(4, 8) : mr(8, 5) = mr(5, 8) : mr(8, 6) = mr(6, 8) : mr(8, 7) = mr(7, 8) : mr(8, 8) = 0 : mr(8, 9) = 0 : mr(8, 10) = 0 : mr(8, 11) = 0
        ' Row 9 picks up -k_gj_l from mr(3, 9), set in row 3.
        mr(9, 0) = mr(0, 9) : mr(9, 1) = mr(1, 9) : mr(9, 2) = mr(2, 9) : mr(9, 3) = mr(3, 9) : mr(9, 4) = mr(4, 9) : mr(9, 5) = mr(5, 9) : mr(9, 6) = mr(6, 9) : mr(9, 7) = mr(7, 9) : mr(9, 8) = mr(8, 9) : mr(9, 9) = k_gj_l : mr(9, 10) = 0 : mr(9, 11) = 0
        mr(10, 0) = mr(0, 10) : mr(10, 1) = mr(1, 10) : mr(10, 2) = mr(2, 10) : mr(10, 3) = mr(3, 10) : mr(10, 4) = mr(4, 10) : mr(10, 5) = mr(5, 10) : mr(10, 6) = mr(6, 10) : mr(10, 7) = mr(7, 10) : mr(10, 8) = mr(8, 10) : mr(10, 9) = mr(9, 10) : mr(10, 10) = 0 : mr(10, 11) = 0
        mr(11, 0) = mr(0, 11) : mr(11, 1) = mr(1, 11) : mr(11, 2) = mr(2, 11) : mr(11, 3) = mr(3, 11) : mr(11, 4) = mr(4, 11) : mr(11, 5) = mr(5, 11) : mr(11, 6) = mr(6, 11) : mr(11, 7) = mr(7, 11) : mr(11, 8) = mr(8, 11) : mr(11, 9) = mr(9, 11) : mr(11, 10) = mr(10, 11) : mr(11, 11) = 0
        Return mr
    End Function

    ''' <summary>
    ''' Calcolo della matrice di trasformazione dal sistema locale a quello globale.
    ''' </summary>
    ''' <param name="dalag">True, calcolo la matrice a partire dal sistema di riferimento globale a quello locale, False nell'altro caso.</param>
    Private Function MatriceTrasformazione(ByVal dalag As Boolean) As MatMatrice
        'calcolo gli assi asta
        Dim tx As G3dVettore = VersoreAsseX()
        Dim tz As G3dVettore = VersoreAsseZ(tx)
        Dim ty As G3dVettore = VersoreAsseY(tx, tz)
        ' The axes are computed in this order because z depends on x, and y depends on both.
        Return Fs3.MatriceTrasformazioneAsta(tx, ty, tz, dalag)
    End Function

    Protected Sub SpostamentiLocali(ByRef sx0 As Double, ByRef sy0 As Double, ByRef sz0 As Double, ByRef rx0 As Double, ByRef ry0 As Double, ByRef rz0 As Double, ByRef sx1 As Double, ByRef sy1 As Double, ByRef sz1 As Double, ByRef rx1 As Double, ByRef ry1 As Double, ByRef rz1 As Double)
        '  Nuova versione.
        'Validate: l'asta deve avere valori definiti per i due nodi!
        Dim tx As G3dVettore = VersoreAsseX()
        Dim tz As G3dVettore = VersoreAsseZ(tx)
        Dim ty As G3dVettore = VersoreAsseY(tx, tz)
        ' Each local component is the dot product of the node's global displacement with a local
        ' axis, and rotations are projected the same way. Both nodes must be set, because they are
        ' not checked for Nothing here.
        sx0 = tx.u * Me(0).SpostamentoX + tx.v * Me(0).SpostamentoY + tx.w * Me(0).SpostamentoZ
        sy0 = ty.u * Me(0).SpostamentoX + ty.v * Me(0).SpostamentoY + ty.w * Me(0).SpostamentoZ
        sz0 = tz.u * Me(0).SpostamentoX + tz.v * Me(0).SpostamentoY + tz.w * Me(0).SpostamentoZ
        rx0 = tx.u * Me(0).RotazioneX + tx.v * Me(0).RotazioneY + tx.w * Me(0).RotazioneZ
        ry0 = ty.u * Me(0).RotazioneX + ty.v * Me(0).RotazioneY + ty.w * Me(0).RotazioneZ
        rz0 = tz.u * Me(0).RotazioneX + tz.v * Me(0).RotazioneY + tz.w * Me(0).RotazioneZ
        ' Punto finale
        sx1 = tx.u * Me(1).SpostamentoX + tx.v * Me(1).SpostamentoY + tx.w * Me(1).SpostamentoZ
        sy1 = ty.u * Me(1).SpostamentoX + ty.v * Me(1).SpostamentoY + ty.w * Me(1).SpostamentoZ
        sz1 = tz.u * Me(1).SpostamentoX + tz.v * Me(1).SpostamentoY + tz.w * Me(1).SpostamentoZ
        rx1 = tx.u * Me(1).RotazioneX + tx.v * Me(1).RotazioneY + tx.w * Me(1).RotazioneZ
        ry1 = ty.u * Me(1).RotazioneX + ty.v * Me(1).RotazioneY + ty.w * Me(1).RotazioneZ
        rz1 = tz.u * Me(1).RotazioneX + tz.v * Me(1).RotazioneY + tz.w * Me(1).RotazioneZ
    End Sub

    Protected Friend Overrides Sub CalcolaRigidezza(ByVal m As MatMatrice)
        '  La matrice aggiunta all'arrivo è la matrice di rigidezza nel riferimento assoluto
        '  come la trasformata della matrice di rigidezza locale
        Dim mt As MatMatrice, mloc As MatMatrice = MatriceLocale()
        ' The transformation uses the same three local axes as SpostamentiLocali and PuntoSuAsta.
        mt = MatriceTrasformazione(True)
        MatMatrici.MoltiplicaMatriciBCBt(m, mt, mloc, False) 'm=m+(mt*mloc)*transpose(mt)
    End Sub

    ''' <summary>
    ''' Controllo dei dati dell'elemento.
    ''' </summary>
    ''' <param name="aee">Classe che gestisce gli errori.</param>
    Public Overrides Function Controlla(ByVal aee As IErrAscoltatoreEsteso) As Integer
        ' The count is taken before the base check, so the result is the number of errors this
        ' element added, base ones included. Only E and A are validated; G and Jp may be zero or
        ' negative.
        Dim nerr As Integer = aee.NumeroErrori
        ' eseguo il controllo sulla classe base
        MyBase.Controlla(aee)

        '  Non definito e negativo.
        If Double.IsNaN(m_E) OrElse Double.IsInfinity(m_E) OrElse m_E <= 0.0# Then aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Asta"": modulo elastico negativo o nullo.", Id, Nome), Err.LivelloErrore.Errore)

        '  Non definito e negativo.
        If Double.IsNaN(m_A) OrElse Double.IsInfinity(m_A) OrElse m_A <= 0.0# Then aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""Asta"": area negativa o nulla.", Id, Nome), Err.LivelloErrore.Errore)

        Return aee.NumeroErrori - nerr
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Base equality is checked first. Only after that are the four material and section values
        ' compared, exactly and with no tolerance.
        If Not MyBase.Equals(obj) Then Return False
        If obj Is Nothing Then Return False
        '  Lo casto lo accetto.
        Dim [elem] As Fs3EleAstaBase = TryCast(obj, Fs3EleAstaBase)
        If [elem] Is Nothing Then Return False
        '  I dati!
        If m_E <> [elem].m_E Then Return False
        If m_G <> [elem].m_G Then Return False
        If m_A <> [elem].m_A Then Return False
        If m_Jp <> [elem].m_Jp Then Return False
        '  OK eguagliamenza!
        Return True
    End Function

    Public Shared Operator =(ByVal a As Fs3EleAstaBase, ByVal b As Fs3EleAstaBase) As Boolean
        ' A Nothing left operand is equal only to a Nothing right operand, so Nothing = Nothing
        ' is True.
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Shared Operator <>(ByVal a As Fs3EleAstaBase, ByVal b As Fs3EleAstaBase) As Boolean
        Return Not (a = b)
    End Operator

    ''' <summary>
    ''' Esportazione dati in XML.
    ''' </summary>
    ''' <param name="wrt">Writer del documento xml.</param>
    ''' <param name="ns_uri">Prefisso da aggiungere al nome dell'elemento xml.</param>
    Public Overrides Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String)
        wrt.WriteStartElement("Fs3EleAstaBase", ns_uri)
        ' versione must be the first attribute and tipo the second, since ConvertiDaXml rejects
        ' any other order.
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("tipo", ns_uri, Me.GetType().FullName)
        wrt.WriteAttributeString("E", ns_uri, System.Xml.XmlConvert.ToString(m_E))
        wrt.WriteAttributeString("G", ns_uri, System.Xml.XmlConvert.ToString(m_G))
        wrt.WriteAttributeString("A", ns_uri, System.Xml.XmlConvert.ToString(m_A))
        wrt.WriteAttributeString("Jp", ns_uri, System.Xml.XmlConvert.ToString(m_Jp))
        ' The base data is written as child content before the closing tag, which is where
        ' ConvertiDaXml looks for it.
        MyBase.ConvertiInXml(wrt, ns_uri)
        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Importazione dati da XML.
    ''' </summary>
    ''' <param name="rdr">Reader del documento XML.</param>
    ''' <param name="ns_uri">Namespace dell'elemento Fs3EleAstaBase.</param>
    Public Overrides Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String)
        'Controllo del tipo di elemento.
        If Not (rdr.NodeType = System.Xml.XmlNodeType.Element AndAlso rdr.LocalName = "Fs3EleAstaBase") Then Throw New ErrXmlConvNomeElementoException("Fs3EleAstaBase", rdr.LocalName)
        '  Lettura degli attributi.
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("Fs3EleAstaBase", "versione")
        '  Controllo della versionema di convertitore.
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("Fs3EleAstaBase", rdr.Value)
        '  Controllo degli altri parametri.
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "tipo" Then
            ' Only the presence of tipo is checked; its value is not used.
            Throw New ErrXmlConvAttributoMancanteException("Fs3EleAstaBase", "tipo")
        End If
        '  Lettura degli altri attributi (se presenti).
        Do While rdr.MoveToNextAttribute()
            Select Case rdr.LocalName
                Case "E"
                    m_E = System.Xml.XmlConvert.ToDouble(rdr.Value)
                Case "G"
                    m_G = System.Xml.XmlConvert.ToDouble(rdr.Value)
                Case "A"
                    m_A = System.Xml.XmlConvert.ToDouble(rdr.Value)
                Case "Jp"
                    m_Jp = System.Xml.XmlConvert.ToDouble(rdr.Value)
            End Select
        Loop
        '  Riporto il reader al livello del nome dell'elemento.
        rdr.MoveToElement()
        '  Tutto l'elemento viene letto, passando ai nuovi nodi figlio ogni volta.
        Dim depth As Integer = rdr.Depth
        '  Lettura di tutto l'elemento!
        rdr.Read()
        ' An empty element ends the read here, so no base data is loaded.
        If rdr.Depth <= depth Then Return
        Do
            Select Case rdr.NodeType
                ' Only the first child element is handed to the base class. Everything after it,
                ' up to the closing tag, is skipped.
                Case System.Xml.XmlNodeType.Element
                    '  Elementi figli
                    MyBase.ConvertiDaXml(rdr, ns_uri)
                    '  Esaurisco l'elemento corrente portando il reader quindi al di là.
                    XmlConv.XmlEsciDaElemento(rdr, depth)
                    Return
            End Select
            '  Passa ad un nuovo nodo
            rdr.Read()
            '  Fino alla chiusura dell'elemento di interesse.
        Loop While rdr.Depth > depth
    End Sub

    ''' <summary>
    ''' Nome associato al formato xml per la sua esportazione e la sua identificazione.
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then Return "Fs3EleAstaBase"
        Return ns_prefix & ":Fs3EleAstaBase"
    End Function

End Class
