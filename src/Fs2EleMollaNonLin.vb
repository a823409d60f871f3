' Models a spring on a single node whose response in X translation, Y translation and Z rotation
' can each follow a piecewise-linear curve (MatFunLineaSpezzata) instead of only a constant
' stiffness. During a nonlinear solve, NonLineareAvvia resets the per-axis offsets and places a
' cached curve position at zero. Each NonLineareAggiorna then reads the node's movement, moves
' that cached position along the curve and shifts the offset so that stiffness times (movement
' minus offset) matches the curve value. NonLineareErrore measures the gap that remains. The
' stiffnesses m_ktx/m_kty/m_krz and offsets m_dtx/m_dty/m_drz are inherited and shared by all
' these steps, and instances can also be checked, deep-copied, compared and round-tripped through
' XML.
Imports System.Xml

<Serializable()> _
Public NotInheritable Class Fs2EleMollaNonLin
    Inherits Fs2EleMollaBase

    ''' <summary>
    ''' Curves for X translation, Y translation and Z rotation; Nothing means that axis has no curve
    ''' and stays on its plain stiffness.
    ''' </summary>
    Private m_ltx, m_lty, m_lrz As MatFunLineaSpezzata
    ''' <summary>
    ''' Cached positions on the matching curve, rebuilt by the Rigenera methods and advanced by
    ''' NonLineareAggiorna; Nothing whenever the matching curve is Nothing.
    ''' </summary>
    Private m_ptx, m_pty, m_prz As MatFunLineaSpezzata.Posizione


    ''' <summary>
    ''' No curves and zero stiffnesses, so NonLineare is False until a curve is assigned.
    ''' </summary>
    Public Sub New()
        Me.New(Nothing, 0.0#, Nothing, 0.0#, Nothing, 0.0#)
    End Sub
    Friend Sub New(ByVal ltx As MatFunLineaSpezzata, ByVal ktx As Double, _
                   ByVal lty As MatFunLineaSpezzata, ByVal kty As Double, _
                   ByVal lrz As MatFunLineaSpezzata, ByVal krz As Double)
        Me.New(ltx, ktx, lty, kty, lrz, krz, String.Empty)
    End Sub
    Friend Sub New(ByVal ltx As MatFunLineaSpezzata, ByVal ktx As Double, _
                   ByVal lty As MatFunLineaSpezzata, ByVal kty As Double, _
                   ByVal lrz As MatFunLineaSpezzata, ByVal krz As Double, _
                   ByVal n As String)
        Me.New(ltx, ktx, lty, kty, lrz, krz, n, Nothing)
    End Sub
    Friend Sub New(ByVal ltx As MatFunLineaSpezzata, ByVal ktx As Double, _
                   ByVal lty As MatFunLineaSpezzata, ByVal kty As Double, _
                   ByVal lrz As MatFunLineaSpezzata, ByVal krz As Double, _
                   ByVal n As String, ByVal nod As Fs2Nodo)
        MyBase.New(ktx, kty, krz, n, nod)

        m_ltx = ltx
        m_lty = lty
        m_lrz = lrz

        ' A stiffness of zero or less is replaced by the second output (vvmax) of the curve's
        ' CalcolaDySuDxMinMax; a positive stiffness passed in is kept as given, and an axis with
        ' no curve keeps whatever stiffness it received.
        If m_ktx <= 0.0# AndAlso m_ltx IsNot Nothing Then
            Dim vvmax, vvmin As Double
            m_ltx.CalcolaDySuDxMinMax(vvmin, vvmax)
            m_ktx = vvmax
        End If
        If m_kty <= 0.0# AndAlso m_lty IsNot Nothing Then
            Dim vvmax, vvmin As Double
            m_lty.CalcolaDySuDxMinMax(vvmin, vvmax)
            m_kty = vvmax
        End If
        If m_krz <= 0.0# AndAlso m_lrz IsNot Nothing Then
            Dim vvmax, vvmin As Double
            m_lrz.CalcolaDySuDxMinMax(vvmin, vvmax)
            m_krz = vvmax
        End If

        ' Must run after the curves are stored, because it builds each cached position from the
        ' stored curve at abscissa 0.
        RigeneraPosizioni()
    End Sub

    ''' <summary>
    ''' Deep copy: curves and cached positions are cloned, so iterating on the copy does not move
    ''' the original's positions.
    ''' </summary>
    Public Sub New(ByVal m As Fs2EleMollaNonLin)
        MyBase.New(m)
        m_ltx = Nothing
        m_lty = Nothing
        m_lrz = Nothing
        m_ptx = Nothing
        m_pty = Nothing
        m_prz = Nothing
        If m.m_ltx IsNot Nothing Then m_ltx = m.m_ltx.Clone()
        If m.m_lty IsNot Nothing Then m_lty = m.m_lty.Clone()
        If m.m_lrz IsNot Nothing Then m_lrz = m.m_lrz.Clone()
        If m.m_ptx IsNot Nothing Then m_ptx = m.m_ptx.Clone()
        If m.m_pty IsNot Nothing Then m_pty = m.m_pty.Clone()
        If m.m_prz IsNot Nothing Then m_prz = m.m_prz.Clone()
    End Sub
    ''' <summary>
    ''' Assigning a curve rebuilds its cached position at abscissa 0, while assigning Nothing clears
    ''' the position too; the stiffness is not recomputed here, unlike in the constructor.
    ''' </summary>
    Public Property LeggeKtX() As MatFunLineaSpezzata
        Get
            Return m_ltx
        End Get
        Set(ByVal Value As MatFunLineaSpezzata)
            If Value Is Nothing Then
                m_ltx = Nothing
                m_ptx = Nothing
            Else
                m_ltx = Value
                RigeneraPosizioneKtX()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changes only the stiffness; the curve and its cached position are left as they are.
    ''' </summary>
    Public Property RigidezzaKtX() As Double
        Get
            Return m_ktx
        End Get
        Set(ByVal Value As Double)
            m_ktx = Value
        End Set
    End Property
    Public Property LeggeKtY() As MatFunLineaSpezzata
        Get
            Return m_lty
        End Get
        Set(ByVal Value As MatFunLineaSpezzata)
            If Value Is Nothing Then
                m_lty = Nothing
                m_pty = Nothing
            Else
                m_lty = Value
                RigeneraPosizioneKtY()
            End If
        End Set
    End Property

    Public Property RigidezzaKtY() As Double
        Get
            Return m_kty
        End Get
        Set(ByVal Value As Double)
            m_kty = Value
        End Set
    End Property

    Public Property LeggeKrZ() As MatFunLineaSpezzata
        Get
            Return m_lrz
        End Get
        Set(ByVal Value As MatFunLineaSpezzata)
            If Value Is Nothing Then
                m_lrz = Nothing
                m_prz = Nothing
            Else
                m_lrz = Value
                RigeneraPosizioneKrZ()
            End If
        End Set
    End Property

    Public Property RigidezzaKrZ() As Double
        Get
            Return m_krz
        End Get
        Set(ByVal Value As Double)
            m_krz = Value
        End Set
    End Property
    ''' <summary>
    ''' Offset subtracted from the node movement before applying the stiffness; it is zeroed by
    ''' NonLineareAvvia and accumulated by NonLineareAggiorna.
    ''' </summary>
    Public ReadOnly Property SpostImpDtX() As Double
        Get
            Return m_dtx
        End Get
    End Property

    Public ReadOnly Property SpostImpDtY() As Double
        Get
            Return m_dty
        End Get
    End Property

    Public ReadOnly Property SpostImpDrZ() As Double
        Get
            Return m_drz
        End Get
    End Property
    Public Function SpostTotDtX() As Double
        ' Gives 0 unless the element has exactly one node and that node is set.
        If NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0.0#
        Dim st As Double = Me(0).SpostamentoX
        Return st
    End Function
    ''' <summary>
    ''' Elastic part = total minus offset, e.g. node movement 0.02 with offset 0.005 gives 0.015.
    ''' </summary>
    Public Function SpostElaDtX() As Double
        Return SpostTotDtX() - SpostImpDtX
    End Function

    Public Function SpostTotDtY() As Double
        If NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0.0#
        Dim st As Double = Me(0).SpostamentoY
        Return st
    End Function
    Public Function SpostElaDtY() As Double
        Return SpostTotDtY() - SpostImpDtY
    End Function

    Public Function SpostTotDrZ() As Double
        If NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0.0#
        Dim st As Double = Me(0).RotazioneZ
        Return st
    End Function
    Public Function SpostElaDrZ() As Double
        Return SpostTotDrZ() - SpostImpDrZ
    End Function

    ''' <summary>
    ''' Point (movement, force) for the X axis: with no cached position it gives (node movement,
    ''' k·(movement − offset)), or force 0 when k is not positive; with a cached position and k &gt;
    ''' 0 it gives the position's own X and Y.
    ''' </summary>
    Public Function PosizioneKtX() As G2dPunto
        If NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return G2dPunto.Zero
        Dim sta As Double
        ' No cached position means no curve, so the force comes from the linear stiffness and
        ' offset.
        If m_ptx Is Nothing Then
            sta = Me(0).SpostamentoX
            If m_ktx > 0.0# Then
                Return New G2dPunto(sta, m_ktx * (sta - m_dtx))
            End If
            Return New G2dPunto(sta, 0.0#)
        End If

        ' With a non-positive stiffness the cached point is ignored and the force reads as zero at
        ' the node's current movement.
        If m_ktx > 0.0# Then
            Return New G2dPunto(m_ptx.X, m_ptx.Y)
        End If
        sta = Me(0).SpostamentoX
        Return New G2dPunto(sta, 0.0#)
    End Function

    ''' <summary>
    ''' Same rules as PosizioneKtX, applied to Y translation.
    ''' </summary>
    Public Function PosizioneKtY() As G2dPunto
        If NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return G2dPunto.Zero
        Dim sta As Double
        If m_pty Is Nothing Then
            sta = Me(0).SpostamentoY
            If m_kty > 0.0# Then
                Return New G2dPunto(sta, m_kty * (sta - m_dty))
            End If
            Return New G2dPunto(sta, 0.0#)
        End If

        If m_kty > 0.0# Then
            Return New G2dPunto(m_pty.X, m_pty.Y)
        End If
        sta = Me(0).SpostamentoY
        Return New G2dPunto(sta, 0.0#)
    End Function
    ''' <summary>
    ''' Same rules as PosizioneKtX, applied to Z rotation and its offset.
    ''' </summary>
    Public Function PosizioneKrZ() As G2dPunto
        If NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return G2dPunto.Zero
        Dim sta As Double
        If m_prz Is Nothing Then
            sta = Me(0).RotazioneZ
            If m_krz > 0.0# Then
                Return New G2dPunto(sta, m_krz * (sta - m_drz))
            End If
            Return New G2dPunto(sta, 0.0#)
        End If

        If m_krz > 0.0# Then
            Return New G2dPunto(m_prz.X, m_prz.Y)
        End If
        sta = Me(0).RotazioneZ
        Return New G2dPunto(sta, 0.0#)
    End Function
    Private Sub RigeneraPosizioneKtX()
        RigeneraPosizioneKtX(0.0#)
    End Sub
    ''' <summary>
    ''' Clears the position first so it stays Nothing when there is no curve.
    ''' </summary>
    Private Sub RigeneraPosizioneKtX(ByVal stx As Double)
        m_ptx = Nothing
        If m_ltx Is Nothing Then Return
        m_ptx = m_ltx.PosizioneDaX(stx)
    End Sub
    Private Sub RigeneraPosizioneKtY()
        RigeneraPosizioneKtY(0.0#)
    End Sub
    Private Sub RigeneraPosizioneKtY(ByVal sty As Double)
        m_pty = Nothing
        If m_lty Is Nothing Then Return
        m_pty = m_lty.PosizioneDaX(sty)
    End Sub

    Private Sub RigeneraPosizioneKrZ()
        RigeneraPosizioneKrZ(0.0#)
    End Sub
    Private Sub RigeneraPosizioneKrZ(ByVal srz As Double)
        m_prz = Nothing
        If m_lrz Is Nothing Then Return
        m_prz = m_lrz.PosizioneDaX(srz)
    End Sub

    Private Sub RigeneraPosizioni()
        RigeneraPosizioni(0.0#, 0.0#, 0.0#)
    End Sub

    ''' <summary>
    ''' Rebuilds all three cached positions at the given abscissas; an axis without a curve ends
    ''' with Nothing.
    ''' </summary>
    Private Sub RigeneraPosizioni(ByVal stx As Double, ByVal sty As Double, ByVal srz As Double)
        m_ptx = Nothing
        If m_ltx IsNot Nothing Then m_ptx = m_ltx.PosizioneDaX(stx)

        m_pty = Nothing
        If m_lty IsNot Nothing Then m_pty = m_lty.PosizioneDaX(sty)

        m_prz = Nothing
        If m_lrz IsNot Nothing Then m_prz = m_lrz.PosizioneDaX(srz)
    End Sub

    ''' <summary>
    ''' True as soon as any one axis has a curve, whatever the stiffness values.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property NonLineare() As Boolean
        Get
            Return (m_ltx IsNot Nothing OrElse m_lty IsNot Nothing OrElse m_lrz IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Starts a nonlinear solve from zero offsets with each cached position placed back at abscissa
    ''' 0 on its curve.
    ''' </summary>
    Protected Friend Overrides Sub NonLineareAvvia()
        MyBase.NonLineareAvvia()
        m_dtx = 0.0#
        m_dty = 0.0#
        m_drz = 0.0#
        RigeneraPosizioni()
    End Sub

    ''' <summary>
    ''' One correction step per axis that has a curve and positive stiffness; axes failing either
    ''' test, or elements without exactly one node, keep their offsets.
    ''' </summary>
    Protected Friend Overrides Sub NonLineareAggiorna()
        MyBase.NonLineareAggiorna()
        If NumeroNodi = 1 Then
            If Me(0) Is Nothing Then Return
            Dim stx, sty, srz, dx, fx, trx, dy, fy, [try], dz, fz, trz As Double
            Dim tt As Double

            If m_ltx IsNot Nothing AndAlso m_ktx > 0.0# Then
                stx = Me(0).SpostamentoX
                dx = stx - m_dtx
                ' Force the linear spring gives now, using the current offset.
                fx = m_ktx * dx
                ' Moves the cached position by the gap between the node movement and the
                ' position's current X, so that its X follows the node before its Y is read as the
                ' curve force.
                m_ltx.AggiornaPosizioneDaX(m_ptx, stx - m_ptx.X)
                trx = m_ptx.Y
                ' Shifts the offset so k·(movement − offset) equals the curve force: k=100,
                ' movement 0.02, offset 0 gives fx=2; curve force 1.5 gives tt=0.005, and
                ' 100·(0.02−0.005)=1.5.
                tt = (fx - trx) / m_ktx
                m_dtx += tt
            End If

            ' Same correction for Y translation.
            If m_lty IsNot Nothing AndAlso m_kty > 0.0# Then
                sty = Me(0).SpostamentoY
                dy = sty - m_dty
                fy = m_kty * dy
                m_lty.AggiornaPosizioneDaX(m_pty, sty - m_pty.X)
                [try] = m_pty.Y
                tt = (fy - [try]) / m_kty
                m_dty += tt
            End If

            ' Same correction for Z rotation.
            If m_lrz IsNot Nothing AndAlso m_krz > 0.0# Then
                srz = Me(0).RotazioneZ
                dz = srz - m_drz
                fz = m_krz * dz
                m_lrz.AggiornaPosizioneDaX(m_prz, srz - m_prz.X)
                trz = m_prz.Y
                tt = (fz - trz) / m_krz
                m_drz += tt
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the largest mismatch over the active axes, or 0 when none is active or the element
    ''' lacks exactly one set node.
    ''' </summary>
    Protected Friend Overrides Function NonLineareErrore() As Double
        If NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0.0#

        Dim vv, stx, sty, srz, dx, fx, trx, dy, fy, [try], dz, fz, trz As Double
        vv = 0.0#

        If m_ltx IsNot Nothing AndAlso m_ktx > 0.0# Then
            stx = Me(0).SpostamentoX
            dx = stx - m_dtx
            fx = m_ktx * dx
            trx = m_ptx.Y
            ' Relative gap when the linear force is nonzero: fx=2 and curve force 1.5 give 0.25.
            If fx <> 0.0# Then
                vv = Math.Max(vv, Math.Abs((trx - fx) / fx))
            Else
                ' When the linear force is zero a relative value cannot be formed, so the gap is
                ' divided by the stiffness instead, giving a movement-sized value.
                vv = Math.Max(vv, Math.Abs((fx - trx) / m_ktx))
            End If
        End If

        If m_lty IsNot Nothing AndAlso m_kty > 0.0# Then
            sty = Me(0).SpostamentoY
            dy = sty - m_dty
            fy = m_kty * dy
            [try] = m_pty.Y
            If fy <> 0.0# Then
                vv = Math.Max(vv, Math.Abs(([try] - fy) / fy))
            Else
                vv = Math.Max(vv, Math.Abs((fy - [try]) / m_kty))
            End If
        End If

        If m_lrz IsNot Nothing AndAlso m_krz > 0.0# Then
            srz = Me(0).RotazioneZ
            dz = srz - m_drz
            fz = m_krz * dz
            trz = m_prz.Y
            If fz <> 0.0# Then
                vv = Math.Max(vv, Math.Abs((trz - fz) / fz))
            Else
                vv = Math.Max(vv, Math.Abs((fz - trz) / m_krz))
            End If
        End If

        Return vv
    End Function


    ''' <summary>
    ''' Returns how many errors were added during this call, counting those reported by the base
    ''' check as well, because the listener's count is taken before it.
    ''' </summary>
    Public Overrides Function Controlla(ByVal aee As IErrAscoltatoreEsteso) As Integer
        Dim numerr As Integer
        numerr = aee.NumeroErrori

        MyBase.Controlla(aee)

        ' A curve is rejected when it has fewer than two points or its last X does not exceed its
        ' first X.
        If m_ltx IsNot Nothing AndAlso (m_ltx.Numero <= 1 OrElse (m_ltx.PuntoX(m_ltx.Numero - 1) - m_ltx.PuntoX(0)) <= 0.0#) Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": traslazione X, curva non definita o con dominio nullo.", Id, Nome), Err.LivelloErrore.Errore)
        End If
        If m_lty IsNot Nothing AndAlso (m_lty.Numero <= 1 OrElse (m_lty.PuntoX(m_lty.Numero - 1) - m_lty.PuntoX(0)) <= 0.0#) Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": traslazione Y, curva non definita o con dominio nullo.", Id, Nome), Err.LivelloErrore.Errore)
        End If
        If m_lrz IsNot Nothing AndAlso (m_lrz.Numero <= 1 OrElse (m_lrz.PuntoX(m_lrz.Numero - 1) - m_lrz.PuntoX(0)) <= 0.0#) Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": rotazione Z, curva non definita o con dominio nullo.", Id, Nome), Err.LivelloErrore.Errore)
        End If


        ' A curve also needs a finite positive stiffness, since the update and error steps divide
        ' by it.
        If m_ltx IsNot Nothing AndAlso (Double.IsNaN(m_ktx) OrElse Double.IsInfinity(m_ktx) OrElse m_ktx <= 0.0#) Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": traslazione X, curva definita con rigidezza negativa o nulla.", Id, Nome), Err.LivelloErrore.Errore)
        End If
        If m_lty IsNot Nothing AndAlso (Double.IsNaN(m_kty) OrElse Double.IsInfinity(m_kty) OrElse m_kty <= 0.0#) Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": traslazione Y, curva definita con rigidezza negativa o nulla.", Id, Nome), Err.LivelloErrore.Errore)
        End If
        If m_lrz IsNot Nothing AndAlso (Double.IsNaN(m_krz) OrElse Double.IsInfinity(m_krz) OrElse m_krz <= 0.0#) Then
            aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": rotazione Z, curva definita con rigidezza negativa o nulla.", Id, Nome), Err.LivelloErrore.Errore)
        End If


        Return aee.NumeroErrori - numerr
    End Function
    ''' <summary>
    ''' Uses the copy constructor, so curves and positions are deep-copied.
    ''' </summary>
    Public Overrides Function Clone() As Fs2Elemento
        Return New Fs2EleMollaNonLin(Me)
    End Function

    ''' <summary>
    ''' Base fields must match first; then the curves and cached positions are compared with
    ''' Object.Equals, where two Nothing values count as equal.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Not MyBase.Equals(obj) Then Return False
        If obj Is Nothing Then Return False
        If Not TypeOf obj Is Fs2EleMollaNonLin Then Return False

        Dim mg As Fs2EleMollaNonLin
        mg = CType(obj, Fs2EleMollaNonLin)
        If Not Object.Equals(m_ltx, mg.m_ltx) Then Return False
        If Not Object.Equals(m_lty, mg.m_lty) Then Return False
        If Not Object.Equals(m_lrz, mg.m_lrz) Then Return False
        If Not Object.Equals(m_ptx, mg.m_ptx) Then Return False
        If Not Object.Equals(m_pty, mg.m_pty) Then Return False
        If Not Object.Equals(m_prz, mg.m_prz) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' A Nothing on the left equals only a Nothing on the right.
    ''' </summary>
    Public Shared Operator =(ByVal a As Fs2EleMollaNonLin, ByVal b As Fs2EleMollaNonLin) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator

    ''' <summary>
    ''' Defined as the negation of =, so two Nothing operands are not unequal.
    ''' </summary>
    Public Shared Operator <>(ByVal a As Fs2EleMollaNonLin, ByVal b As Fs2EleMollaNonLin) As Boolean
        Return Not (a = b)
    End Operator

    ''' <summary>
    ''' Writes attributes in a fixed order (version, type, six null flags), then the base content,
    ''' then each present curve and each present position as child elements.
    ''' </summary>
    Public Overrides Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String)
        wrt.WriteStartElement("Fs2EleMollaNonLin", ns_uri)
        wrt.WriteAttributeString("versione", ns_uri, "1.0")
        wrt.WriteAttributeString("tipo", ns_uri, Me.GetType().FullName)
        ' Null flags tell the reader which of the six child elements follow, since the children
        ' carry no field name.
        wrt.WriteAttributeString("ltxnull", ns_uri, XmlConvert.ToString(m_ltx Is Nothing))
        wrt.WriteAttributeString("ltynull", ns_uri, XmlConvert.ToString(m_lty Is Nothing))
        wrt.WriteAttributeString("lrznull", ns_uri, XmlConvert.ToString(m_lrz Is Nothing))
        wrt.WriteAttributeString("ptxnull", ns_uri, XmlConvert.ToString(m_ptx Is Nothing))
        wrt.WriteAttributeString("ptynull", ns_uri, XmlConvert.ToString(m_pty Is Nothing))
        wrt.WriteAttributeString("prznull", ns_uri, XmlConvert.ToString(m_prz Is Nothing))

        MyBase.ConvertiInXml(wrt, ns_uri)

        If m_ltx IsNot Nothing Then m_ltx.ConvertiInXml(wrt, ns_uri)
        If m_lty IsNot Nothing Then m_lty.ConvertiInXml(wrt, ns_uri)
        If m_lrz IsNot Nothing Then m_lrz.ConvertiInXml(wrt, ns_uri)
        If m_ptx IsNot Nothing Then m_ptx.ConvertiInXml(wrt, ns_uri)
        If m_pty IsNot Nothing Then m_pty.ConvertiInXml(wrt, ns_uri)
        If m_prz IsNot Nothing Then m_prz.ConvertiInXml(wrt, ns_uri)

        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads what ConvertiInXml writes; the attributes must appear in exactly the written order,
    ''' and any other order throws as a missing attribute.
    ''' </summary>
    Public Overrides Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String)
        If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "Fs2EleMollaNonLin" Then Throw New ErrXmlConvNomeElementoException("Fs2EleMollaNonLin", rdr.LocalName)

        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "versione")
        ' Only version "1.0" is accepted; the type attribute is required but its value is not
        ' checked.
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("Fs2EleMollaNonLin", rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "tipo" Then Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "tipo")

        ' Each flag read here decides whether the matching child element is read below; a field
        ' whose flag is true is not assigned by this method.
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "ltxnull" Then Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "ltxnull")
        Dim ltxnull As Boolean = XmlConvert.ToBoolean(rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "ltynull" Then Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "ltynull")
        Dim ltynull As Boolean = XmlConvert.ToBoolean(rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "lrznull" Then Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "lrznull")
        Dim lrznull As Boolean = XmlConvert.ToBoolean(rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "ptxnull" Then Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "ptxnull")
        Dim ptxnull As Boolean = XmlConvert.ToBoolean(rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "ptynull" Then Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "ptynull")
        Dim ptynull As Boolean = XmlConvert.ToBoolean(rdr.Value)
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> "prznull" Then Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "prznull")
        Dim prznull As Boolean = XmlConvert.ToBoolean(rdr.Value)

        ' Returns to the element so its depth can mark where the children end.
        rdr.MoveToElement()
        Dim d As Integer = rdr.Depth
        rdr.Read()
        ' An element with no children returns here, before the base content is read.
        If rdr.Depth <= d Then Return
        Do
            If rdr.NodeType = XmlNodeType.Element Then
                ' The first child element belongs to the base class and must be read before the
                ' curves and positions, following the order used on writing.
                MyBase.ConvertiDaXml(rdr, ns_uri)

                ' Before each optional child, non-element nodes are skipped; reaching the parent's
                ' depth ends the read early.
                If Not ltxnull Then
                    Do While rdr.NodeType <> XmlNodeType.Element
                        rdr.Read()
                        If rdr.Depth <= d Then Return
                    Loop
                    m_ltx = New MatFunLineaSpezzata() : m_ltx.ConvertiDaXml(rdr, ns_uri)
                End If

                If Not ltynull Then
                    Do While rdr.NodeType <> XmlNodeType.Element
                        rdr.Read()
                        If rdr.Depth <= d Then Return
                    Loop
                    m_lty = New MatFunLineaSpezzata() : m_lty.ConvertiDaXml(rdr, ns_uri)
                End If

                If Not lrznull Then
                    Do While rdr.NodeType <> XmlNodeType.Element
                        rdr.Read()
                        If rdr.Depth <= d Then Return
                    Loop
                    m_lrz = New MatFunLineaSpezzata() : m_lrz.ConvertiDaXml(rdr, ns_uri)
                End If

                If Not ptxnull Then
                    Do While rdr.NodeType <> XmlNodeType.Element
                        rdr.Read()
                        If rdr.Depth <= d Then Return
                    Loop
                    m_ptx = New MatFunLineaSpezzata.Posizione() : m_ptx.ConvertiDaXml(rdr, ns_uri)
                End If

                If Not ptynull Then
                    Do While rdr.NodeType <> XmlNodeType.Element
                        rdr.Read()
                        If rdr.Depth <= d Then Return
                    Loop
                    m_pty = New MatFunLineaSpezzata.Posizione() : m_pty.ConvertiDaXml(rdr, ns_uri)
                End If

                If Not prznull Then
                    Do While rdr.NodeType <> XmlNodeType.Element
                        rdr.Read()
                        If rdr.Depth <= d Then Return
                    Loop
                    m_prz = New MatFunLineaSpezzata.Posizione() : m_prz.ConvertiDaXml(rdr, ns_uri)
                End If

                ' Moves the reader out of this element's subtree before returning.
                XmlConv.XmlEsciDaElemento(rdr, d)
                Return
            End If
            rdr.Read()
        Loop While rdr.Depth > d
    End Sub

    ''' <summary>
    ''' Element name, with the prefix and a colon in front when a prefix is given.
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then Return "Fs2EleMollaNonLin"
        Return ns_prefix & ":Fs2EleMollaNonLin"
    End Function
End Class
