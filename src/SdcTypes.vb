Imports System.Xml

#Region "SdcTypes"

''' <summary>
''' Area ferro puntuale secondo assi x,y del sistema locale della sezione; valori in mm; diam in mm
''' </summary>
<Serializable()> _
Public NotInheritable Class SdcAreaFerro
    Implements System.ICloneable
    Implements IXmlConvertibile

    ''' <summary>
    ''' Area ferro nell'origine con diametro nullo
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Area ferro nel punto x,y con diametro d
    ''' </summary>
    Public Sub New(ByVal x As Double, ByVal y As Double, ByVal d As Double)
        m_p = New G2dPunto(x, y)
        m_d = d
    End Sub

    ''' <summary>
    ''' Componente x del punto sulla sezione
    ''' </summary>
    Private m_p As G2dPunto = G2dPunto.Zero
    Public Property X() As Double
        Get
            Return m_p.x
        End Get
        Set(ByVal value As Double)
            m_p.x = value
        End Set
    End Property

    ''' <summary>
    ''' Componente y del punto sulla sezione
    ''' </summary>
    Public Property Y() As Double
        Get
            Return m_p.y
        End Get
        Set(ByVal value As Double)
            m_p.y = value
        End Set
    End Property

    ''' <summary>
    ''' Diametro dell'area ferro puntuale
    ''' </summary>
    Private m_d As Double = 0
    Public Property D() As Double
        Get
            Return m_d
        End Get
        Set(ByVal value As Double)
            m_d = value
        End Set
    End Property


    ''' <summary>
    ''' Area totale del ferro puntuale = D*D*PI/4
    ''' </summary>
    Public Property Area() As Double
        Get
            Return 0.25 * m_d * m_d * Math.PI
        End Get
        Set(ByVal value As Double)
            ' Inverse of the getter. Area 314.159 mm2 gives D=20 mm. A negative area makes
            ' Math.Sqrt return NaN.
            m_d = Math.Sqrt(4 * value / Math.PI)
        End Set
    End Property


    ''' <summary>
    ''' Test locazione identica
    ''' </summary>
    Public Function Sovrapposto(ByVal af As SdcAreaFerro) As Boolean
        ' Exact floating-point comparison of position only. Two bars at the same point with
        ' different diameters count as overlapping.
        If Me.m_p.x = af.X AndAlso Me.m_p.y = af.Y Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Trasla l'area ferro me stesso di dx,dy
    ''' </summary>
    Public Sub Trasla(ByVal dx As Double, ByVal dy As Double)
        m_p.Somma(dx, dy)
    End Sub

    Public Sub Trasla(ByVal v As G2dVettore)
        m_p.Somma(v)
    End Sub

    ''' <summary>
    ''' Trasforma l'area ferro per mezzo di T; se richiesto trasforma anche il diam
    ''' </summary>
    Public Sub Trasforma(ByVal tr As G2dTrasf, Optional ByVal anchediam As Boolean = False)
        Me.m_p = tr.Trasforma(Me.m_p)
        If anchediam Then m_d = tr.Trasforma(m_d)
    End Sub


#Region " Interface ICloneable "
    ''' <summary>
    ''' Clone.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' Clone, shallow copy.
    ''' </summary>
    Public Function Clone() As SdcAreaFerro
        Return CType(Me.MemberwiseClone(), SdcAreaFerro)
    End Function
#End Region

#Region " Overrides "

    ''' <summary>
    ''' Test uguaglianza
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Not TypeOf (obj) Is SdcAreaFerro Then Return False
        Dim a As SdcAreaFerro = CType(obj, SdcAreaFerro)
        If m_p <> a.m_p Then Return False
        If m_d <> a.m_d Then Return False
        Return True
    End Function
    Public Shared Operator =(ByVal a As SdcAreaFerro, ByVal b As SdcAreaFerro) As Boolean
        ' A Nothing left operand equals only a Nothing right operand. So Nothing = Nothing is
        ' True and Nothing <> Nothing is False.
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Shared Operator <>(ByVal a As SdcAreaFerro, ByVal b As SdcAreaFerro) As Boolean
        Return Not (a = b)
    End Operator


    ''' <summary>
    ''' Converte un SdcAreaFerro in formato xml
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("SdcAreaFerro", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        ' XmlConvert writes doubles in a culture-independent form, so files read back the same
        ' on any locale.
        wrt.WriteAttributeString("x", ns_uri, XmlConvert.ToString(m_p.x))
        wrt.WriteAttributeString("y", ns_uri, XmlConvert.ToString(m_p.y))
        wrt.WriteAttributeString("d", ns_uri, XmlConvert.ToString(m_d))
        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Inizializza l'oggetto da dati preventivamente scritti in formato xml
    ''' </summary>
    Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "SdcAreaFerro" Then
            Throw New ErrXmlConvNomeElementoException("SdcAreaFerro", rdr.LocalName)
        End If
        ' "versione" must be the first attribute and must be exactly "1.0". Otherwise the read
        ' fails before any value is loaded.
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("SdcAreaFerro", "versione")
        End If
        If rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("SdcAreaFerro", rdr.Value)
        End If
        ' The loop starts on "versione", which no Case matches. Attribute names are matched by
        ' local name only, and unknown attributes are ignored. A missing x, y or d leaves the
        ' current value unchanged rather than resetting it.
        Do
            Select Case rdr.LocalName
                Case "x"
                    m_p.x = XmlConvert.ToDouble(rdr.Value)
                Case "y"
                    m_p.y = XmlConvert.ToDouble(rdr.Value)
                Case "d"
                    m_d = XmlConvert.ToDouble(rdr.Value)
            End Select
        Loop While rdr.MoveToNextAttribute()
        ' Skip leaves the reader past this element, ready for the caller's next node.
        rdr.Skip()
    End Sub
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        ' The element name is fixed. Only the prefix varies, and an empty or Nothing prefix
        ' gives the bare name.
        If String.IsNullOrEmpty(ns_prefix) Then
            NomeElementoXml = "SdcAreaFerro"
        Else
            NomeElementoXml = ns_prefix & ":" & "SdcAreaFerro"
        End If
    End Function
#End Region

End Class


''' <summary>
''' Deformazione piana sulla sezione, lineare: e(x,y)=lamz-mux.y-muy.x
''' </summary>
Public NotInheritable Class SdcDefoPiana
    Implements System.ICloneable
    Implements IXmlConvertibile

    ''' <summary>
    ''' costante su piano
    ''' </summary>
    Private m_lamz As Double = 0
    Public Property LambdaZ() As Double
        Get
            Return m_lamz
        End Get
        Set(ByVal value As Double)
            m_lamz = value
        End Set
    End Property

    ''' <summary>
    ''' rotazione intorno a x (y*tanamux)
    ''' </summary>
    Private m_mux As Double = 0
    Public Property MuX() As Double
        Get
            Return m_mux
        End Get
        Set(ByVal value As Double)
            m_mux = value
        End Set
    End Property

    ''' <summary>
    ''' rotazione intorno a y (x*tanamuy)
    ''' </summary>
    Private m_muy As Double = 0
    Public Property MuY() As Double
        Get
            Return m_muy
        End Get
        Set(ByVal value As Double)
            m_muy = value
        End Set
    End Property


#Region " Costruttori "
    Public Sub New()
    End Sub
    Public Sub New(ByVal lamz As Double, ByVal mux As Double, ByVal muy As Double)
        m_lamz = lamz
        m_mux = mux
        m_muy = muy
    End Sub
#End Region


#Region " Metodi "

    ''' <summary>
    ''' Defo in funzione di x,y
    ''' </summary>
    Public Function Defo(ByVal x As Double, ByVal y As Double) As Double
        ' Example: lamz=0.001, mux=0.00002, muy=0 at y=50 gives 0.001 - 0.001 = 0. Positive
        ' mux lowers the strain at positive y, and MuY multiplies x.
        Return m_lamz - m_mux * y - m_muy * x
    End Function

#End Region


#Region " Interface ICloneable "
    ''' <summary>
    ''' Clone.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function


    ''' <summary>
    ''' Clone, shallow copy.
    ''' </summary>
    Public Function Clone() As SdcDefoPiana
        Return CType(Me.MemberwiseClone(), SdcDefoPiana)
    End Function
#End Region


#Region " Overrides "

    ''' <summary>
    ''' Test uguaglianza
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Not TypeOf (obj) Is SdcDefoPiana Then Return False
        Dim a As SdcDefoPiana = CType(obj, SdcDefoPiana)
        If m_lamz <> a.m_lamz Then Return False
        If m_mux <> a.m_mux Then Return False
        If m_muy <> a.m_muy Then Return False
        Return True
    End Function
    Public Shared Operator =(ByVal a As SdcDefoPiana, ByVal b As SdcDefoPiana) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Shared Operator <>(ByVal a As SdcDefoPiana, ByVal b As SdcDefoPiana) As Boolean
        Return Not (a = b)
    End Operator

    ''' <summary> 
    ''' Converte in formato XML i valori di spostamenti e rotazioni
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("SdcDefoPiana", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("lamz", ns_uri, XmlConvert.ToString(m_lamz))
        wrt.WriteAttributeString("mux", ns_uri, XmlConvert.ToString(m_mux))
        wrt.WriteAttributeString("muy", ns_uri, XmlConvert.ToString(m_muy))
        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Inizializza un SdcDefoPiana da dati in formato XML.
    ''' </summary>
    Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "SdcDefoPiana" Then
            Throw New ErrXmlConvNomeElementoException("SdcDefoPiana", rdr.LocalName)
        End If
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("SdcDefoPiana", "versione")
        End If
        If rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("SdcDefoPiana", rdr.Value)
        End If
        Do
            Select Case rdr.LocalName
                Case "lamz"
                    m_lamz = XmlConvert.ToDouble(rdr.Value)
                Case "mux"
                    m_mux = XmlConvert.ToDouble(rdr.Value)
                Case "muy"
                    m_muy = XmlConvert.ToDouble(rdr.Value)
            End Select
        Loop While rdr.MoveToNextAttribute()
        rdr.Skip()
    End Sub
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            NomeElementoXml = "SdcDefoPiana"
        Else
            NomeElementoXml = ns_prefix & ":" & "SdcDefoPiana"
        End If
    End Function
#End Region


End Class


''' <summary>
''' Metodi di calcolo su tensori di tensione (es MatTensore2, SdcTensoreTens, etc)
''' </summary>
Public Module SdcDefoTens


    ''' <summary>
    ''' Scomposizione tensore sferico/deviatore da tensore tensione
    ''' </summary>
    Public Sub ScomponiSfericoDeviatorico(ByVal ttot As SdcTensoreTens, ByVal tsfe As SdcTensoreTens, ByVal tdev As SdcTensoreTens)
        ' tsfe must not be the same object as ttot, because ttot would be overwritten with the
        ' spherical part before the deviatoric part is read from it. tdev may be ttot, since
        ' it is written last.
        ttot.TensoreSferico(tsfe)
        ttot.TensoreDeviatorico(tdev)
    End Sub


    ''' <summary>
    ''' Cerchio di mohr di uno stato piano di tensione assegnato, di norma le 2 tensioni principali in ingresso come s1 e s2
    ''' </summary>
    ''' <param name="sig">Componente di tensione normale, ingresso teta,s1,s2, uscita</param>
    ''' <param name="tau">Componente di tensione tangenziale, ingresso teta,s1,s2, uscita</param>
    Public Sub CerchioMohrTensione(ByVal s1 As Double, ByVal s2 As Double, ByVal teta As Double, ByRef sig As Double, ByRef tau As Double)

        Dim c As Double = Math.Cos(teta)
        Dim s As Double = Math.Sin(teta)
        ' Rotation of the principal stresses by teta. With s1=10, s2=2 and teta=PI/4 this
        ' gives sig=6 and tau=4. With teta=0 it gives sig=s1 and tau=0.
        sig = s1 * c * c + s2 * s * s
        tau = (s1 - s2) * s * c
    End Sub

    ''' <summary>
    ''' Variante a CerchioMohrTensione, passando come s1 la maggiore tra le tensioni normali;
    ''' se sx>sy l'angolo usato e' teta-pi/2
    ''' </summary>
    Public Sub CerchioMohrTensioneXY(ByVal sx As Double, ByVal sy As Double, ByVal teta As Double, ByRef sig As Double, ByRef tau As Double)
        If sx > sy Then
            ' Both branches give the same result: sig = sy*cos^2(teta) + sx*sin^2(teta) and
            ' tau = (sy-sx)*sin(teta)*cos(teta). The branch only makes the larger stress the
            ' s1 argument. teta=0 always returns sy and teta=PI/2 always returns sx.
            CerchioMohrTensione(sx, sy, teta - Math.PI / 2, sig, tau)
        Else
            CerchioMohrTensione(sy, sx, teta, sig, tau)
        End If
    End Sub


End Module


''' <summary>
''' Classe per rappresentare lo stato tensionale puntuale su sezione.
''' Gli sforzi normali sono positivi per trazione.
''' </summary>
Public NotInheritable Class SdcTensoreTens
    Inherits MatTensore2
#Region " Costruttori "
    Public Sub New()
        Azzera()
    End Sub
    Public Sub New(ByVal sx As Double, ByVal txy As Double, ByVal txz As Double, _
                   ByVal tyx As Double, ByVal sy As Double, ByVal tyz As Double, _
                   ByVal tzx As Double, ByVal tzy As Double, ByVal sz As Double)
        MyBase.New(sx, txy, txz, tyx, sy, tyz, tzx, tzy, sz)
    End Sub
    Public Sub New(ByVal c(,) As Double)
        MyBase.new(c)
    End Sub
    Public Sub New(ByVal t As SdcTensoreTens)
        MyBase.New(t)
    End Sub
#End Region

#Region " Inizializza "

    Public Property Sx() As Double
        Get
            Return Me(0, 0)
        End Get
        Set(ByVal value As Double)
            Me(0, 0) = value
        End Set
    End Property
    Public Property Txy() As Double
        Get
            Return Me(0, 1)
        End Get
        Set(ByVal value As Double)
            Me(0, 1) = value
        End Set
    End Property
    Public Property Txz() As Double
        Get
            Return Me(0, 2)
        End Get
        Set(ByVal value As Double)
            Me(0, 2) = value
        End Set
    End Property
    Public Property Sy() As Double
        Get
            Return Me(1, 1)
        End Get
        Set(ByVal value As Double)
            Me(1, 1) = value
        End Set
    End Property
    Public Property Tyx() As Double
        Get
            Return Me(1, 0)
        End Get
        Set(ByVal value As Double)
            Me(1, 0) = value
        End Set
    End Property
    Public Property Tyz() As Double
        Get
            Return Me(1, 2)
        End Get
        Set(ByVal value As Double)
            Me(1, 2) = value
        End Set
    End Property
    Public Property Sz() As Double
        Get
            Return Me(2, 2)
        End Get
        Set(ByVal value As Double)
            Me(2, 2) = value
        End Set
    End Property
    Public Property Tzx() As Double
        Get
            Return Me(2, 0)
        End Get
        Set(ByVal value As Double)
            Me(2, 0) = value
        End Set
    End Property
    Public Property Tzy() As Double
        Get
            Return Me(2, 1)
        End Get
        Set(ByVal value As Double)
            Me(2, 1) = value
        End Set
    End Property

#End Region

#Region "Scomponi in sferico e deviatore"

    ''' <summary>
    ''' Sole parte sferica del tensore tensione
    ''' </summary>
    Public Function TensoreSferico() As SdcTensoreTens
        Dim sfe As New SdcTensoreTens
        TensoreSferico(sfe)
        Return sfe
    End Function
    Public Sub TensoreSferico(ByVal sfe As SdcTensoreTens)
        ' Mean normal stress. Sx=3, Sy=2, Sz=1 give a spherical diagonal of 2 and a deviatoric
        ' diagonal of 1, 0, -1. Added together, the two parts give back the original tensor.
        Dim s As Double = (Sx + Sy + Sz) / 3.0#
        sfe.Sx = s
        sfe.Sy = s
        sfe.Sz = s
        sfe.Txy = 0.0#
        sfe.Txz = 0.0#
        sfe.Tyx = 0.0#
        sfe.Tyz = 0.0#
        sfe.Tzx = 0.0#
        sfe.Tzy = 0.0#
    End Sub

    ''' <summary>
    ''' Sole parte deviatorica del tensore tensione
    ''' </summary>
    Public Function TensoreDeviatorico() As SdcTensoreTens
        Dim dev As New SdcTensoreTens
        TensoreDeviatorico(dev)
        Return dev
    End Function
    Public Sub TensoreDeviatorico(ByVal dev As SdcTensoreTens)
        ' The mean is taken before any write, so dev may be this same object.
        Dim s As Double = (Sx + Sy + Sz) / 3.0#
        dev.Sx = Sx - s
        dev.Sy = Sy - s
        dev.Sz = Sz - s
        dev.Txy = Txy
        dev.Txz = Txz
        dev.Tyx = Tyx
        dev.Tyz = Tyz
        dev.Tzx = Tzx
        dev.Tzy = Tzy
    End Sub

#End Region

#Region "Tensione normale e tangenziale su piano"

    ''' <summary>
    ''' Tensione sul piano cui versore e' dato in n
    ''' </summary>
    Public Function TensioneSuPiano(ByVal n As G3dVettore) As G3dVettore
        Dim snx As Double, sny As Double, snz As Double
        TensioneSuPiano(n, snx, sny, snz)
        Dim v As New G3dVettore(snx, sny, snz)
        Return v
    End Function
    Public Sub TensioneSuPiano(ByVal n As G3dVettore, ByRef snx As Double, ByRef sny As Double, ByRef snz As Double)
        ' Each traction component is a column of the tensor times n (Sx, Tyx, Tzx for x). n is
        ' not normalised here, so the result scales with its length. n=(1,0,0) returns (Sx,
        ' Txy, Txz).
        snx = Sx * n.u + Tyx * n.v + Tzx * n.w
        sny = Txy * n.u + Sy * n.v + Tzy * n.w
        snz = Txz * n.u + Tyz * n.v + Sz * n.w
    End Sub

#End Region

#Region "Calcolo tensioni e direzioni principali"

    ''' <summary>
    ''' Input su tensione totale stato tensionale
    ''' Tensioni principali, disposte come s1>=s2>=s3; S1 e' detta principale, S2 intermedia
    ''' </summary>
    Public Sub TensioniPrincipali(ByRef s1 As Double, ByRef s2 As Double, ByRef s3 As Double)
        Dim tmp As Double

        'Invarianti e invarianti deviatorici (es pag 110)
        Dim i1 As Double, i2 As Double, i3 As Double
        Dim j1 As Double, j2 As Double, j3 As Double
        Dim As1f As Double  'media tensioni principali e raggio cerchio
        As1f = (Sx + Sy + Sz) / 3
        CalcolaInvarianti(i1, i2, i3)
        CalcolaInvariantiDev(i1, i2, i3, j1, j2, j3)


        'SoluZione equazione cubica
        Dim phi As Double 'angolo zero per p.g. as1f=1/3*I1
        ' Closed-form trigonometric solution of the characteristic cubic. tmp is cos(3*phi),
        ' so phi lies in [0, PI/3]. With that range, cos(phi) >= cos(2*PI/3 - phi) >=
        ' cos(2*PI/3 + phi), which gives the ordering s1 >= s2 >= s3 without any sort.
        ' Example: Sx=3, Sy=2, Sz=1 with no shear gives j2=1 and j3=0, so phi=PI/6,
        ' rap=1.1547, and s1=3, s2=2, s3=1. Rounding can put tmp just outside [-1, 1], so it is
        ' clamped; with j2 = 0 (hydrostatic) rap is 0 and the three equal the mean.
        tmp = Math.Sqrt(27.0#) / 2.0# * (j3 / Math.Pow(j2, 3 / 2))
        If j2 <= 0.0# Then j2 = 0.0# : tmp = 1.0#
        phi = Math.Acos(Math.Max(-1.0#, Math.Min(1.0#, tmp))) / 3.0#
        Dim rap As Double 'raggio cerchio p.g
        rap = 2.0# * Math.Sqrt(j2 / 3.0#)

        'Mohr tensioni principali ==soluzione equazione cubica
        s1 = As1f + rap * Math.Cos(phi)
        ' 2.0943951023931953 equals 2*PI/3 to double precision. The three roots are the same
        ' circle of radius rap sampled at phi and at phi shifted by plus and minus a third of
        ' a turn.
        s2 = As1f + rap * Math.Cos(2.0943951023931953# - phi)
        s3 = As1f + rap * Math.Cos(2.0943951023931953# + phi)

    End Sub


    ''' <summary>
    ''' Direzioni principali per tensione totale stato tensionale
    ''' In output si tenga conto che le direzioni principali sono ridondanti.
    ''' Infatti sono 3 (s1,s2,s3) e la somma dei quadrati di ogni sottoindice
    ''' e' 1 per s1,s2,s3. Le 6 condizioni ridondanti sono: somma piu' piccolo
    ''' e medio =1, somma peggiore e migliore =1 relativamente ad ogni coppia
    ''' di direzioni principali. Questo perche' le direzioni cercate sono im-
    ''' portanti tutte, senza distinzione alcuna, a differenza dei precedenti
    ''' invarianti in cui e' determinante il loro contributo statico col tem-
    ''' po.
    ''' </summary>
    Public Sub DirezioniPrincipali(ByRef n1 As G3dVettore, ByRef n2 As G3dVettore, ByRef n3 As G3dVettore)
        Dim s1 As Double, s2 As Double, s3 As Double
        ' The eigenvalues are computed but discarded by this overload.
        DirezioniPrincipali(s1, s2, s3, n1, n2, n3)
    End Sub
    Public Sub DirezioniPrincipali(ByRef s1 As Double, ByRef s2 As Double, ByRef s3 As Double, ByRef n1 As G3dVettore, ByRef n2 As G3dVettore, ByRef n3 As G3dVettore)
        Dim mat As New MatMatrice(3, 3)
        Dim fat As New MatFattQL(mat)

        'definizione dello stato tensionale (mat tens 2 ordine)            
        mat(0, 0) = Sx
        mat(0, 1) = Txy
        mat(0, 2) = Txz
        mat(1, 0) = Tyx
        mat(1, 1) = Sy
        mat(1, 2) = Tyz
        mat(2, 0) = Tzx
        mat(2, 1) = Tzy
        mat(2, 2) = Sz

        'fattorizzazione QL (non pivotante) con calcolo autovalori
        fat.Fattorizza(False)

        'autovalori
        s1 = fat.Autovalore(0)
        s2 = fat.Autovalore(1)
        s3 = fat.Autovalore(2)

        'autovettori
        n1.u = fat.Autovettore(0, 0)
        n1.v = fat.Autovettore(0, 1)
        n1.w = fat.Autovettore(0, 2)
        n2.u = fat.Autovettore(1, 0)
        n2.v = fat.Autovettore(1, 1)
        n2.w = fat.Autovettore(1, 2)
        n3.u = fat.Autovettore(2, 0)
        n3.v = fat.Autovettore(2, 1)
        n3.w = fat.Autovettore(2, 2)

    End Sub

#End Region

#Region "Invarianti"

    ''' <summary>
    ''' Invarianti di stato tensionale noto tensione totale
    ''' </summary>
    Private Sub CalcolaInvarianti(ByRef i1 As Double, ByRef i2 As Double, ByRef i3 As Double)
        'monomi
        Dim m12 As Double, m13 As Double, m23 As Double
        ' Only Txy, Txz and Tyz are read, and Tyx, Tzx and Tzy are ignored. The invariants,
        ' and so TensioniPrincipali, treat the tensor as symmetric.
        m12 = Txy * Txy
        m13 = Txz * Txz
        m23 = Tyz * Tyz
        ' invarianti
        i1 = Sx + Sy + Sz
        i2 = Sx * Sy + Sx * Sz + Sy * Sz - m12 - m13 - m23
        i3 = Sx * Sy * Sz - Sx * m23 - Sy * m13 - Sz * m12 + 2.0# * Txy * Txz * Tyz
    End Sub

    ''' <summary>
    ''' Invarianti deviatorici di stato tensionale noto tensione totale
    ''' </summary>
    Private Sub CalcolaInvariantiDev(ByVal i1 As Double, ByVal i2 As Double, ByVal i3 As Double, _
                             ByRef j1 As Double, ByRef j2 As Double, ByRef j3 As Double)
        Dim as1f As Double  'media tensioni principali e raggio cerchio
        as1f = (Sx + Sy + Sz) / 3.0#

        j1 = 0.0#
        ' j2 = I1^2/3 - I2 and j3 = I3 - I1*I2/3 + 2*I1^3/27, written with as1f = I1/3. For
        ' Sx=3, Sy=2, Sz=1: i1=6, i2=11, i3=6, so j2=1 and j3=0.
        j2 = i1 * i1 / 3.0# - i2
        j3 = i3 - i2 * as1f + 2.0# * as1f * as1f * as1f

    End Sub

#End Region


#Region " Overrides "
    Public Overrides Function Clone() As MatTensore2
        ' Built through the copy constructor, so it always returns a new SdcTensoreTens.
        Return New SdcTensoreTens(Me)
    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' The type check makes a plain MatTensore2 with equal components unequal when compared
        ' from this side.
        If Not MyBase.Equals(obj) Then Return False
        If obj Is Nothing Then Return False
        If Not TypeOf (obj) Is SdcTensoreTens Then Return False
        Return True
    End Function

    Public Shared Operator =(ByVal a As SdcTensoreTens, ByVal b As SdcTensoreTens) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator

    Public Shared Operator <>(ByVal a As SdcTensoreTens, ByVal b As SdcTensoreTens) As Boolean
        Return Not (a = b)
    End Operator


    ''' <summary>
    ''' Converte un SdcTensoreTens in formato xml
    ''' </summary>
    Public Overrides Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String)
        wrt.WriteStartElement("SdcTensoreTens", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        MyBase.ConvertiInXml(wrt, ns_uri)
        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Inizializza l'oggetto da dati preventivamente scritti in formato xml
    ''' </summary>
    Public Overrides Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String)
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "SdcTensoreTens" Then
            Throw New ErrXmlConvNomeElementoException("SdcTensoreTens", rdr.LocalName)
        End If
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("SdcTensoreTens", "versione")
        End If
        If rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("SdcTensoreTens", rdr.Value)
        End If
        ' Returns to the element node so that Depth and Read work from the element, not from
        ' the attribute.
        rdr.MoveToElement()

        ' ripeto read fino a che esco dall'elemento
        Dim depth As Integer = rdr.Depth
        ' For an empty element, Read already moves to the next node at the same depth, and the
        ' base values are left unchanged.
        rdr.Read()
        If rdr.Depth <= depth Then Exit Sub
        Do
            If rdr.NodeType = XmlNodeType.Element Then
                ' Only the first child element is passed to the base reader.
                MyBase.ConvertiDaXml(rdr, ns_uri)
                XmlEsciDaElemento(rdr, depth)
                Exit Do
            End If
            rdr.Read()
        Loop While rdr.Depth > depth
    End Sub
    Public Shared Shadows Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            NomeElementoXml = "SdcTensoreTens"
        Else
            NomeElementoXml = ns_prefix & ":" & "SdcTensoreTens"
        End If
    End Function
#End Region



End Class


''' <summary>
''' Classe rappresentate il cerchio di mohr di tensione in pochi cenni. Il comportamento generale e' descritto in tens3.
''' Gli sforzi normali sono positivi per trazione.
''' </summary>
Public NotInheritable Class SdcCerchioMohr
    Implements System.ICloneable
    Implements IXmlConvertibile

    ''' <summary>
    ''' Tensioni direzione x,y,xy
    ''' </summary>
    Private m_sx As Double = 0, m_sy As Double = 0, m_txy As Double = 0


#Region " Costruttori "
    Sub New()
    End Sub
    Sub New(ByVal sx As Double, ByVal sy As Double, ByVal txy As Double)
        m_sx = sx
        m_sy = sy
        m_txy = txy
    End Sub
    Sub New(ByVal c As SdcCerchioMohr)
        m_sx = c.m_sx
        m_sy = c.m_sy
        m_txy = c.m_txy
    End Sub
#End Region

#Region " Inizializza "

    'Proprieta
    Public Property Sx() As Double
        Get
            Return m_sx
        End Get
        Set(ByVal value As Double)
            m_sx = value
        End Set
    End Property
    Public Property Sy() As Double
        Get
            Return m_sy
        End Get
        Set(ByVal value As Double)
            m_sy = value
        End Set
    End Property
    Public Property Txy() As Double
        Get
            Return m_txy
        End Get
        Set(ByVal value As Double)
            m_txy = value
        End Set
    End Property
    Public Property Tyx() As Double
        Get
            ' Tyx is not stored separately. It is always the opposite of Txy, so setting Tyx
            ' to v stores -v in m_txy.
            Return -m_txy
        End Get
        Set(ByVal value As Double)
            m_txy = -value
        End Set
    End Property

#End Region

#Region " Mohr tensioni principali "

    ''' <summary>
    ''' Centro del piano di Mohr delle tensioni
    ''' </summary>
    Public Function Centro() As Double
        Return 0.5 * (m_sx + m_sy)
    End Function

    ''' <summary>
    ''' Raggio piano di mohr delle tensioni
    ''' </summary>
    Public Function Raggio() As Double
        ' Example: sx=10, sy=2, txy=3 give centre 6 and radius Sqrt(16+9)=5, so the principal
        ' stresses are 11 and 1.
        Return Math.Sqrt(0.25 * (m_sx - m_sy) * (m_sx - m_sy) + m_txy * m_txy)
    End Function

    ''' <summary>
    ''' Coordinate del polo dei piani Normali
    ''' </summary>
    Public Sub PoloNormali(ByRef sig As Double, ByRef tau As Double)
        sig = m_sy
        tau = m_txy
    End Sub

    ''' <summary>
    ''' Coordinate del polo dei piani
    ''' </summary>
    Public Sub PoloPiani(ByRef sig As Double, ByRef tau As Double)
        sig = m_sx
        tau = -m_txy
    End Sub

    ''' <summary>
    ''' Tensione su piano a teta
    ''' </summary>
    Public Sub TensioneSuPiano(ByVal teta As Double, ByRef sig As Double, ByRef tau As Double)
        Dim s1 As Double, s2 As Double, angp As Double
        TensioniPrincipali(s1, s2)
        angp = 0.5 * Math.Atan2(-2.0# * m_txy, m_sx - m_sy)
        ' teta is shifted by the angle of the s1 plane, so that CerchioMohrTensione receives
        ' an angle measured from that plane. Atan2 gives the s1 plane also when sx < sy
        ' (AngoloPianiPrincipali does so only when sx > sy), and 0 when sx = sy and txy = 0.
        SdcDefoTens.CerchioMohrTensione(s1, s2, teta - angp, sig, tau)
    End Sub

    ''' <summary>
    ''' Tensioni principali
    ''' </summary>
    ''' <param name="s1">Maggiore</param>
    ''' <param name="s2">Minore</param>
    Public Sub TensioniPrincipali(ByRef s1 As Double, ByRef s2 As Double)
        Dim ctr As Double = Centro()
        Dim rag As Double = Raggio()
        ' The radius is never negative, so s1 >= s2 always holds.
        s1 = ctr + rag
        s2 = ctr - rag
    End Sub

    ''' <summary>
    ''' Angolo dei piani principali del mohr cerchio
    ''' </summary>
    ''' <returns>Angolo dei piani principali, in rad,[-pi/4,+pi/4]</returns>
    Public Function AngoloPianiPrincipali() As Double
        Dim ctr As Double = Centro()
        ' Math.Atan returns values in (-PI/2, PI/2), so the angle lies in [-PI/4, PI/4]. When
        ' sx=sy and txy<>0, the double division gives +-Infinity and the angle is +-PI/4.
        ' Example: sx=10, sy=2, txy=3 gives 0.5*Atan(-0.75) = -0.3218 rad.
        Return 0.5 * Math.Atan(-2.0# * m_txy / (m_sx - m_sy))
    End Function

#End Region

#Region " Interface ICloneable "
    ''' <summary>
    ''' Clone.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements System.ICloneable.Clone
        Return Clone()
    End Function
    ''' <summary>
    ''' Clone, shallow copy.
    ''' </summary>
    Public Function Clone() As SdcCerchioMohr
        ' Copies the three stored stresses into a new instance.
        Return New SdcCerchioMohr(Me)
    End Function
#End Region

#Region " Overrides "


    ''' <summary>
    ''' Test uguaglianza
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Not TypeOf (obj) Is SdcCerchioMohr Then Return False
        Dim a As SdcCerchioMohr = CType(obj, SdcCerchioMohr)
        If m_sx <> a.m_sx Then Return False
        If m_sy <> a.m_sy Then Return False
        If m_txy <> a.m_txy Then Return False
        Return True
    End Function
    Public Shared Operator =(ByVal a As SdcCerchioMohr, ByVal b As SdcCerchioMohr) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Shared Operator <>(ByVal a As SdcCerchioMohr, ByVal b As SdcCerchioMohr) As Boolean
        Return Not (a = b)
    End Operator


    ''' <summary>
    ''' Converte un SdcCerchioMohr in formato xml
    ''' </summary>
    Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        wrt.WriteStartElement("SdcCerchioMohr", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("sx", ns_uri, XmlConvert.ToString(m_sx))
        wrt.WriteAttributeString("sy", ns_uri, XmlConvert.ToString(m_sy))
        wrt.WriteAttributeString("txy", ns_uri, XmlConvert.ToString(m_txy))
        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Inizializza l'oggetto da dati preventivamente scritti in formato xml
    ''' </summary>
    Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "SdcCerchioMohr" Then
            Throw New ErrXmlConvNomeElementoException("SdcCerchioMohr", rdr.LocalName)
        End If
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then
            Throw New ErrXmlConvAttributoMancanteException("SdcCerchioMohr", "versione")
        End If
        If rdr.Value <> "1.0" Then
            Throw New ErrXmlConvVersioneException("SdcCerchioMohr", rdr.Value)
        End If
        Do
            Select Case rdr.LocalName
                Case "sx"
                    m_sx = XmlConvert.ToDouble(rdr.Value)
                Case "sy"
                    m_sy = XmlConvert.ToDouble(rdr.Value)
                Case "txy"
                    m_txy = XmlConvert.ToDouble(rdr.Value)
            End Select
        Loop While rdr.MoveToNextAttribute()
        rdr.Skip()
    End Sub
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then
            NomeElementoXml = "SdcCerchioMohr"
        Else
            NomeElementoXml = ns_prefix & ":" & "SdcCerchioMohr"
        End If
    End Function
#End Region


End Class

#End Region
