' Models a single-node spring with six degrees of freedom, three translations and three rotations,
' where each degree can follow a piecewise-linear force curve instead of its plain stiffness. Each
' degree keeps a curve, a stiffness, a current position on that curve and an accumulated imposed
' displacement (m_dtx and its siblings). The iteration runs NonLineareAvvia once, then alternates
' NonLineareAggiorna and NonLineareErrore. Aggiorna moves each curve position to the node's
' current displacement and shifts the imposed displacement so that the linear spring reproduces
' the curve value. Errore measures how far the linear force has drifted from the curve. Copying,
' equality and XML persistence all carry the curves and positions along.
Imports System.Xml

<Serializable()> _
Public NotInheritable Class Fs3EleMollaNonLin
 Inherits Fs3EleMollaBase

#Region "Costruttori e distruttori"

 Public Sub New()
  ' All curves are Nothing and all stiffnesses are 0, so no degree is nonlinear and the fallback
  ' stiffness lookup in the full constructor is skipped for every axis.
  Me.New(Nothing, 0, Nothing, 0, Nothing, 0, Nothing, 0, Nothing, 0, Nothing, 0)
 End Sub

 Friend Sub New(ByVal ltx As MatFunLineaSpezzata, ByVal ktx As Double, ByVal lty As MatFunLineaSpezzata, ByVal kty As Double, ByVal ltz As MatFunLineaSpezzata, _
   ByVal ktz As Double, ByVal lrx As MatFunLineaSpezzata, ByVal krx As Double, ByVal lry As MatFunLineaSpezzata, ByVal kry As Double, ByVal lrz As MatFunLineaSpezzata, _
   ByVal krz As Double)
  ' Chains to the named overload with an empty name, which in turn passes Nothing as the node.
  Me.New(ltx, ktx, lty, kty, ltz, ktz, lrx, krx, lry, kry, lrz, krz, String.Empty)
 End Sub

 Friend Sub New(ByVal ltx As MatFunLineaSpezzata, ByVal ktx As Double, ByVal lty As MatFunLineaSpezzata, ByVal kty As Double, ByVal ltz As MatFunLineaSpezzata, _
   ByVal ktz As Double, ByVal lrx As MatFunLineaSpezzata, ByVal krx As Double, ByVal lry As MatFunLineaSpezzata, ByVal kry As Double, ByVal lrz As MatFunLineaSpezzata, _
   ByVal krz As Double, ByVal n As String)
  ' Passes Nothing as the node; the base receives it unchanged together with the name.
  Me.New(ltx, ktx, lty, kty, ltz, ktz, lrx, krx, lry, kry, lrz, krz, n, Nothing)
 End Sub

 Friend Sub New(ByVal ltx As MatFunLineaSpezzata, ByVal ktx As Double, ByVal lty As MatFunLineaSpezzata, ByVal kty As Double, ByVal ltz As MatFunLineaSpezzata, _
   ByVal ktz As Double, ByVal lrx As MatFunLineaSpezzata, ByVal krx As Double, ByVal lry As MatFunLineaSpezzata, ByVal kry As Double, ByVal lrz As MatFunLineaSpezzata, _
   ByVal krz As Double, ByVal n As String, ByVal nod As Fs3Nodo)

  ' The base stores the six stiffnesses first, so m_ktx and its siblings already hold the caller's
  ' values when the checks below read them.
  MyBase.New(ktx, kty, ktz, krx, kry, krz, n, nod)

  'Inizializza i dati
  m_ltx = ltx
  m_lty = lty
  m_ltz = ltz
  m_lrx = lrx
  m_lry = lry
  m_lrz = lrz

  'Controlla i dati
  Dim ktx2, kty2, ktz2, krx2, kry2, krz2 As Double
  ' A stiffness of zero or less is replaced by the second value returned by the curve's
  ' CalcolaDySuDxMinMax.
  If m_ktx <= 0 AndAlso m_ltx IsNot Nothing Then
   ' Only the value written into the second argument is kept as the stiffness. Variables passed as
   ' the first argument are not read again after that call.
   m_ltx.CalcolaDySuDxMinMax(kty2, ktx2)
   m_ktx = ktx2
  End If
  If m_kty <= 0 AndAlso m_lty IsNot Nothing Then
   m_lty.CalcolaDySuDxMinMax(ktx2, kty2)
   m_kty = kty2
  End If
  If m_ktz <= 0 AndAlso m_ltz IsNot Nothing Then
   m_ltz.CalcolaDySuDxMinMax(ktx2, ktz2)
   m_ktz = ktz2
  End If
  If m_krx <= 0 AndAlso m_lrx IsNot Nothing Then
   m_lrx.CalcolaDySuDxMinMax(kry2, krx2)
   m_krx = krx2
  End If
  If m_kry <= 0 AndAlso m_lry IsNot Nothing Then
   m_lry.CalcolaDySuDxMinMax(krx2, kry2)
   m_kry = kry2
  End If
  If m_krz <= 0 AndAlso m_lrz IsNot Nothing Then
   m_lrz.CalcolaDySuDxMinMax(krx2, krz2)
   m_krz = krz2
  End If
  ' Runs after the stiffness substitution, so each defined curve gets a position at X = 0. Axes
  ' without a curve keep a Nothing position.
  RigeneraPosizioni()

 End Sub

 ''' <summary>
 ''' The copy gets its own curve and position objects from Clone, so iterating on the copy does not
 ''' move the source's positions. The remaining state comes through the base copy constructor.
 ''' </summary>
 Public Sub New(ByVal m As Fs3EleMollaNonLin)

  MyBase.New(CType(m, Fs3EleMollaBase))

  'Inizializza i dati
  m_ltx = Nothing
  m_lty = Nothing
  m_ltz = Nothing
  m_lrx = Nothing
  m_lry = Nothing
  m_lrz = Nothing
  m_ptx = Nothing
  m_pty = Nothing
  m_ptz = Nothing
  m_prx = Nothing
  m_pry = Nothing
  m_prz = Nothing

  If m.m_ltx IsNot Nothing Then m_ltx = m.m_ltx.Clone()
  If m.m_lty IsNot Nothing Then m_lty = m.m_lty.Clone()
  If m.m_ltz IsNot Nothing Then m_ltz = m.m_ltz.Clone()
  If m.m_lrx IsNot Nothing Then m_lrx = m.m_lrx.Clone()
  If m.m_lry IsNot Nothing Then m_lry = m.m_lry.Clone()
  If m.m_lrz IsNot Nothing Then m_lrz = m.m_lrz.Clone()
  If m.m_ptx IsNot Nothing Then m_ptx = m.m_ptx.Clone()
  If m.m_pty IsNot Nothing Then m_pty = m.m_pty.Clone()
  If m.m_ptz IsNot Nothing Then m_ptz = m.m_ptz.Clone()
  If m.m_prx IsNot Nothing Then m_prx = m.m_prx.Clone()
  If m.m_pry IsNot Nothing Then m_pry = m.m_pry.Clone()
  If m.m_prz IsNot Nothing Then m_prz = m.m_prz.Clone()

 End Sub

#End Region

#Region "Dati"

 ''' <summary>
 ''' The curve for X translation. Assigning Nothing drops both the curve and its position, which
 ''' keeps the pair consistent. Any other value is stored and its position is reset to X = 0. Unlike
 ''' the constructor, this setter never replaces a non-positive stiffness with one taken from the
 ''' curve.
 ''' </summary>
 Public Property LeggeKtX() As MatFunLineaSpezzata
  Get
   Return m_ltx
  End Get
  Set(ByVal value As MatFunLineaSpezzata)
   If value Is Nothing Then
    'Toglie la definzione della curva
    m_ltx = Nothing
    m_ptx = Nothing
   Else
    'Definisce la curva
    m_ltx = value
    RigeneraPosizioneKtX()
   End If
  End Set
 End Property

 ''' <summary>
 ''' No validation is done here; Controlla reports a NaN, infinite or non-positive value only when a
 ''' curve is defined on this axis.
 ''' </summary>
 Public Property RigidezzaKtX() As Double
  Get
   Return m_ktx
  End Get
  Set(ByVal value As Double)
   m_ktx = value
  End Set
 End Property

 ''' <summary>
 ''' Same pairing rule as LeggeKtX, applied to the Y translation curve and m_pty.
 ''' </summary>
 Public Property LeggeKtY() As MatFunLineaSpezzata
  Get
   Return m_lty
  End Get
  Set(ByVal value As MatFunLineaSpezzata)
   If value Is Nothing Then
    'Toglie la definzione della curva
    m_lty = Nothing
    m_pty = Nothing
   Else
    'Definisce la curva
    m_lty = value
    RigeneraPosizioneKtY()
   End If
  End Set
 End Property

 ''' <summary>
 ''' Unchecked here, exactly like RigidezzaKtX; NonLineareAggiorna divides by this value only when
 ''' it is positive.
 ''' </summary>
 Public Property RigidezzaKtY() As Double
  Get
   Return m_kty
  End Get
  Set(ByVal value As Double)
   m_kty = value
  End Set
 End Property

 ''' <summary>
 ''' Same pairing rule as LeggeKtX, applied to the Z translation curve and m_ptz.
 ''' </summary>
 Public Property LeggeKtZ() As MatFunLineaSpezzata
  Get
   Return m_ltz
  End Get
  Set(ByVal value As MatFunLineaSpezzata)
   If value Is Nothing Then
    'Toglie la definzione della curva
    m_ltz = Nothing
    m_ptz = Nothing
   Else
    'Definisce la curva
    m_ltz = value
    RigeneraPosizioneKtZ()
   End If
  End Set
 End Property

 ''' <summary>
 ''' Unchecked stiffness for Z translation; a value of zero or less disables the nonlinear update on
 ''' this axis.
 ''' </summary>
 Public Property RigidezzaKtZ() As Double
  Get
   Return m_ktz
  End Get
  Set(ByVal value As Double)
   m_ktz = value
  End Set
 End Property


 ''' <summary>
 ''' Same pairing rule as LeggeKtX, applied to the rotation about X and m_prx.
 ''' </summary>
 Public Property LeggeKrX() As MatFunLineaSpezzata
  Get
   Return m_lrx
  End Get
  Set(ByVal value As MatFunLineaSpezzata)
   If value Is Nothing Then
    'Toglie la definzione della curva
    m_lrx = Nothing
    m_prx = Nothing
   Else
    'Definisce la curva
    m_lrx = value
    RigeneraPosizioneKrX()
   End If
  End Set
 End Property

 ''' <summary>
 ''' Unchecked rotational stiffness about X; Controlla flags bad values only if LeggeKrX is set.
 ''' </summary>
 Public Property RigidezzaKrX() As Double
  Get
   Return m_krx
  End Get
  Set(ByVal value As Double)
   m_krx = value
  End Set
 End Property

 ''' <summary>
 ''' Same pairing rule as LeggeKtX, applied to the rotation about Y and m_pry.
 ''' </summary>
 Public Property LeggeKrY() As MatFunLineaSpezzata
  Get
   Return m_lry
  End Get
  Set(ByVal value As MatFunLineaSpezzata)
   If value Is Nothing Then
    'Toglie la definzione della curva
    m_lry = Nothing
    m_pry = Nothing
   Else
    'Definisce la curva
    m_lry = value
    RigeneraPosizioneKrY()
   End If
  End Set
 End Property

 ''' <summary>
 ''' Unchecked rotational stiffness about Y, used as divisor in NonLineareAggiorna only when
 ''' positive.
 ''' </summary>
 Public Property RigidezzaKrY() As Double
  Get
   Return m_kry
  End Get
  Set(ByVal value As Double)
   m_kry = value
  End Set
 End Property

 ''' <summary>
 ''' Same pairing rule as LeggeKtX, applied to the rotation about Z and m_prz.
 ''' </summary>
 Public Property LeggeKrZ() As MatFunLineaSpezzata
  Get
   Return m_lrz
  End Get
  Set(ByVal value As MatFunLineaSpezzata)
   If value Is Nothing Then
    'Toglie la definzione della curva
    m_lrz = Nothing
    m_prz = Nothing
   Else
    'Definisce la curva
    m_lrz = value
    RigeneraPosizioneKrZ()
   End If
  End Set
 End Property

 ''' <summary>
 ''' Unchecked rotational stiffness about Z, treated like the others.
 ''' </summary>
 Public Property RigidezzaKrZ() As Double
  Get
   Return m_krz
  End Get
  Set(ByVal value As Double)
   m_krz = value
  End Set
 End Property


 ''' <summary>
 ''' The imposed displacement built up by NonLineareAggiorna for X translation; NonLineareAvvia
 ''' resets it to 0.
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

 Public ReadOnly Property SpostImpDtZ() As Double
  Get
   Return m_dtz
  End Get
 End Property

 Public ReadOnly Property SpostImpDrX() As Double
  Get
   Return m_drx
  End Get
 End Property

 Public ReadOnly Property SpostImpDrY() As Double
  Get
   Return m_dry
  End Get
 End Property

 Public ReadOnly Property SpostImpDrZ() As Double
  Get
   Return m_drz
  End Get
 End Property


 ''' <summary>
 ''' Total X displacement of the spring's only node, read from Me(0). It returns 0 when the element
 ''' does not have exactly one node or that node is Nothing.
 ''' </summary>
 Public Function SpostTotDtX() As Double
  If Me.NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0
  Return Me(0).SpostamentoX
 End Function

 ''' <summary>
 ''' Elastic part is total minus imposed; for example a total of 0.02 and an imposed 0.005 give
 ''' 0.015, the stretch that the linear stiffness acts on.
 ''' </summary>
 Public Function SpostElaDtX() As Double
  Return SpostTotDtX() - SpostImpDtX
 End Function


 ''' <summary>
 ''' Same single-node guard as SpostTotDtX, reading the Y displacement.
 ''' </summary>
 Public Function SpostTotDtY() As Double
  If Me.NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0
  Return Me(0).SpostamentoY
 End Function

 ''' <summary>
 ''' Y elastic part, total minus the imposed offset built by the iteration.
 ''' </summary>
 Public Function SpostElaDtY() As Double
  Return SpostTotDtY() - SpostImpDtY
 End Function


 ''' <summary>
 ''' Same single-node guard, reading the Z displacement.
 ''' </summary>
 Public Function SpostTotDtZ() As Double
  If Me.NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0
  Return Me(0).SpostamentoZ
 End Function

 ''' <summary>
 ''' Z elastic part, total minus imposed.
 ''' </summary>
 Public Function SpostElaDtZ() As Double
  Return SpostTotDtZ() - SpostImpDtZ
 End Function


 ''' <summary>
 ''' Same single-node guard, reading the rotation about X.
 ''' </summary>
 Public Function SpostTotDrX() As Double
  If Me.NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0
  Return Me(0).RotazioneX
 End Function

 ''' <summary>
 ''' Elastic rotation about X, total minus the imposed rotation.
 ''' </summary>
 Public Function SpostElaDrX() As Double
  Return SpostTotDrX() - SpostImpDrX
 End Function


 ''' <summary>
 ''' Same single-node guard, reading the rotation about Y.
 ''' </summary>
 Public Function SpostTotDrY() As Double
  If Me.NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0
  Return Me(0).RotazioneY
 End Function

 ''' <summary>
 ''' Elastic rotation about Y, total minus imposed.
 ''' </summary>
 Public Function SpostElaDrY() As Double
  Return SpostTotDrY() - SpostImpDrY
 End Function


 ''' <summary>
 ''' Same single-node guard, reading the rotation about Z.
 ''' </summary>
 Public Function SpostTotDrZ() As Double
  If Me.NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0
  Return Me(0).RotazioneZ
 End Function

 ''' <summary>
 ''' Elastic rotation about Z, total minus imposed.
 ''' </summary>
 Public Function SpostElaDrZ() As Double
  Return SpostTotDrZ() - SpostImpDrZ
 End Function


 ''' <summary>
 ''' Returns a point (displacement, force) for X translation. Without a stored curve position the
 ''' force is linear, for example ktx = 1000, displacement 0.02 and imposed 0.005 give (0.02, 15).
 ''' With a stored position it returns a new point with the position's X and Y. A non-positive
 ''' stiffness always gives zero force at the current displacement.
 ''' </summary>
 Public Function PosizioneKtX() As G2dPunto
  If Me.NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return G2dPunto.Zero
  If m_ptx Is Nothing Then
   'Posizione lineare
   Dim stx As Double = Me(0).SpostamentoX
   If m_ktx > 0 Then
    Return New G2dPunto(stx, m_ktx * (stx - m_dtx))
   Else
    Return New G2dPunto(stx, 0)
   End If
  Else
   'Leggi posizione salvata
   If m_ktx > 0 Then
    Return New G2dPunto(m_ptx.X, m_ptx.Y)
   Else
    Dim stx As Double = Me(0).SpostamentoX
    Return New G2dPunto(stx, 0)
   End If
  End If
 End Function

 ''' <summary>
 ''' Same three cases as PosizioneKtX for Y translation, using m_pty, m_kty and m_dty.
 ''' </summary>
 Public Function PosizioneKtY() As G2dPunto
  If Me.NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return G2dPunto.Zero
  If m_pty Is Nothing Then
   'Posizione lineare
   Dim sty As Double = Me(0).SpostamentoY
   If m_kty > 0 Then
    Return New G2dPunto(sty, m_kty * (sty - m_dty))
   Else
    Return New G2dPunto(sty, 0)
   End If
  Else
   'Leggi posizione salvata
   If m_kty > 0 Then
    Return New G2dPunto(m_pty.X, m_pty.Y)
   Else
    Dim sty As Double = Me(0).SpostamentoY
    Return New G2dPunto(sty, 0)
   End If
  End If
 End Function

 ''' <summary>
 ''' Same three cases as PosizioneKtX for Z translation, using m_ptz, m_ktz and m_dtz.
 ''' </summary>
 Public Function PosizioneKtZ() As G2dPunto
  If Me.NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return G2dPunto.Zero
  If m_ptz Is Nothing Then
   'Posizione lineare
   Dim stz As Double = Me(0).SpostamentoZ
   If m_ktz > 0 Then
    Return New G2dPunto(stz, m_ktz * (stz - m_dtz))
   Else
    Return New G2dPunto(stz, 0)
   End If
  Else
   'Leggi posizione salvata
   If m_ktz > 0 Then
    Return New G2dPunto(m_ptz.X, m_ptz.Y)
   Else
    Dim stz As Double = Me(0).SpostamentoZ
    Return New G2dPunto(stz, 0)
   End If
  End If
 End Function

 ''' <summary>
 ''' Same three cases as PosizioneKtX for the rotation about X, with the rotation as abscissa and
 ''' m_krx times the elastic rotation as linear value.
 ''' </summary>
 Public Function PosizioneKrX() As G2dPunto
  If Me.NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return G2dPunto.Zero
  If m_prx Is Nothing Then
   'Posizione lineare
   Dim srx As Double = Me(0).RotazioneX
   If m_krx > 0 Then
    Return New G2dPunto(srx, m_krx * (srx - m_drx))
   Else
    Return New G2dPunto(srx, 0)
   End If
  Else
   'Leggi posizione salvata
   If m_krx > 0 Then
    Return New G2dPunto(m_prx.X, m_prx.Y)
   Else
    Dim srx As Double = Me(0).RotazioneX
    Return New G2dPunto(srx, 0)
   End If
  End If
 End Function

 ''' <summary>
 ''' Same three cases for the rotation about Y, using m_pry, m_kry and m_dry.
 ''' </summary>
 Public Function PosizioneKrY() As G2dPunto
  If Me.NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return G2dPunto.Zero
  If m_pry Is Nothing Then
   'Posizione lineare
   Dim sry As Double = Me(0).RotazioneY
   If m_kry > 0 Then
    Return New G2dPunto(sry, m_kry * (sry - m_dry))
   Else
    Return New G2dPunto(sry, 0)
   End If
  Else
   'Leggi posizione salvata
   If m_kry > 0 Then
    Return New G2dPunto(m_pry.X, m_pry.Y)
   Else
    Dim sry As Double = Me(0).RotazioneY
    Return New G2dPunto(sry, 0)
   End If
  End If
 End Function

 ''' <summary>
 ''' Same three cases for the rotation about Z, using m_prz, m_krz and m_drz.
 ''' </summary>
 Public Function PosizioneKrZ() As G2dPunto
  If Me.NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return G2dPunto.Zero
  If m_prz Is Nothing Then
   'Posizione lineare
   Dim srz As Double = Me(0).RotazioneZ
   If m_krz > 0 Then
    Return New G2dPunto(srz, m_krz * (srz - m_drz))
   Else
    Return New G2dPunto(srz, 0)
   End If
  Else
   'Leggi posizione salvata
   If m_krz > 0 Then
    Return New G2dPunto(m_prz.X, m_prz.Y)
   Else
    Dim srz As Double = Me(0).RotazioneZ
    Return New G2dPunto(srz, 0)
   End If
  End If
 End Function

#End Region

#Region "Funzioni di gestione"

 ''' <summary>
 ''' Places the X curve position at abscissa 0, the starting point used by the setters.
 ''' </summary>
 Private Sub RigeneraPosizioneKtX()
  RigeneraPosizioneKtX(0)
 End Sub

 ''' <summary>
 ''' The old position is dropped before the lookup, so the field ends up Nothing whenever the curve
 ''' is Nothing.
 ''' </summary>
 Private Sub RigeneraPosizioneKtX(ByVal stx As Double)
  'Cancella 
  m_ptx = Nothing
  If m_ltx IsNot Nothing Then
   m_ptx = m_ltx.PosizioneDaX(stx)
  End If
 End Sub

 ''' <summary>
 ''' Resets the Y curve position to abscissa 0.
 ''' </summary>
 Private Sub RigeneraPosizioneKtY()
  RigeneraPosizioneKtY(0)
 End Sub

 ''' <summary>
 ''' Same as the X version: clear, then ask the Y curve for the position at the given abscissa.
 ''' </summary>
 Private Sub RigeneraPosizioneKtY(ByVal sty As Double)
  'Cancella 
  m_pty = Nothing
  If m_lty IsNot Nothing Then
   m_pty = m_lty.PosizioneDaX(sty)
  End If
 End Sub

 ''' <summary>
 ''' Resets the Z curve position to abscissa 0.
 ''' </summary>
 Private Sub RigeneraPosizioneKtZ()
  RigeneraPosizioneKtZ(0)
 End Sub

 ''' <summary>
 ''' Clear, then ask the Z curve for the position at the given abscissa.
 ''' </summary>
 Private Sub RigeneraPosizioneKtZ(ByVal stz As Double)
  'Cancella 
  m_ptz = Nothing
  If m_ltz IsNot Nothing Then
   m_ptz = m_ltz.PosizioneDaX(stz)
  End If
 End Sub

 ''' <summary>
 ''' Resets the X rotation curve position to abscissa 0.
 ''' </summary>
 Private Sub RigeneraPosizioneKrX()
  RigeneraPosizioneKrX(0)
 End Sub

 ''' <summary>
 ''' Clear, then ask the X rotation curve for the position at the given rotation.
 ''' </summary>
 Private Sub RigeneraPosizioneKrX(ByVal srx As Double)
  'Cancella 
  m_prx = Nothing
  If m_lrx IsNot Nothing Then
   m_prx = m_lrx.PosizioneDaX(srx)
  End If
 End Sub

 ''' <summary>
 ''' Resets the Y rotation curve position to abscissa 0.
 ''' </summary>
 Private Sub RigeneraPosizioneKrY()
  RigeneraPosizioneKrY(0)
 End Sub

 ''' <summary>
 ''' Clear, then ask the Y rotation curve for the position at the given rotation.
 ''' </summary>
 Private Sub RigeneraPosizioneKrY(ByVal sry As Double)
  'Cancella 
  m_pry = Nothing
  If m_lry IsNot Nothing Then
   m_pry = m_lry.PosizioneDaX(sry)
  End If
 End Sub

 ''' <summary>
 ''' Resets the Z rotation curve position to abscissa 0.
 ''' </summary>
 Private Sub RigeneraPosizioneKrZ()
  RigeneraPosizioneKrZ(0)
 End Sub

 ''' <summary>
 ''' Clear, then ask the Z rotation curve for the position at the given rotation.
 ''' </summary>
 Private Sub RigeneraPosizioneKrZ(ByVal srz As Double)
  'Cancella 
  m_prz = Nothing
  If m_lrz IsNot Nothing Then
   m_prz = m_lrz.PosizioneDaX(srz)
  End If
 End Sub


 ''' <summary>
 ''' Places all six positions at abscissa 0; used by the full constructor and by NonLineareAvvia.
 ''' </summary>
 Private Sub RigeneraPosizioni()
  RigeneraPosizioni(0, 0, 0, 0, 0, 0)
 End Sub

 ''' <summary>
 ''' Does the work of the six single-axis regenerators in one pass. Each position is Nothing exactly
 ''' when its curve is Nothing.
 ''' </summary>
 Private Sub RigeneraPosizioni(ByVal stx As Double, ByVal sty As Double, ByVal stz As Double, ByVal srx As Double, ByVal sry As Double, ByVal srz As Double)

  m_ptx = Nothing
  If m_ltx IsNot Nothing Then
   m_ptx = m_ltx.PosizioneDaX(stx)
  End If
  m_pty = Nothing
  If m_lty IsNot Nothing Then
   m_pty = m_lty.PosizioneDaX(sty)
  End If
  m_ptz = Nothing
  If m_ltz IsNot Nothing Then
   m_ptz = m_ltz.PosizioneDaX(stz)
  End If
  m_prx = Nothing
  If m_lrx IsNot Nothing Then
   m_prx = m_lrx.PosizioneDaX(srx)
  End If
  m_pry = Nothing
  If m_lry IsNot Nothing Then
   m_pry = m_lry.PosizioneDaX(sry)
  End If
  m_prz = Nothing
  If m_lrz IsNot Nothing Then
   m_prz = m_lrz.PosizioneDaX(srz)
  End If

 End Sub

#End Region

#Region "Funzioni di calcolo non lineare"

 ''' <summary>
 ''' True as soon as any curve is set, even if that axis has a non-positive stiffness that the
 ''' update and error loops will skip.
 ''' </summary>
 Protected Friend Overrides ReadOnly Property NonLineare() As Boolean
  Get
   Return m_ltx IsNot Nothing OrElse m_lty IsNot Nothing OrElse m_ltz IsNot Nothing OrElse m_lrx IsNot Nothing OrElse m_lry IsNot Nothing OrElse m_lrz IsNot Nothing
  End Get
 End Property

 ''' <summary>
 ''' Must run before NonLineareAggiorna, because the update reads m_ptx.X and its siblings and
 ''' accumulates into the offsets reset here.
 ''' </summary>
 Protected Friend Overrides Sub NonLineareAvvia()
  MyBase.NonLineareAvvia()

  'Valori iniziali
  m_dtx = 0
  m_dty = 0
  m_dtz = 0
  m_drx = 0
  m_dry = 0
  m_drz = 0

  'Rigenera le posizioni della rigidezza
  RigeneraPosizioni()

 End Sub

 ''' <summary>
 ''' One iteration step. Each axis with a curve and positive stiffness moves its curve position to
 ''' the node's current value. The axis then shifts its imposed displacement so that stiffness times
 ''' (total minus imposed) equals the curve's Y. Nothing happens unless there is exactly one
 ''' non-Nothing node.
 ''' </summary>
 Protected Friend Overrides Sub NonLineareAggiorna()
  MyBase.NonLineareAggiorna()

  If NumeroNodi = 1 Then
   If Me(0) Is Nothing Then
    Return
   End If

   ' ------ T X ------

   If m_ltx IsNot Nothing AndAlso m_ktx > 0 Then
    Dim dx As Double ' correzione effettuata ai vincoli
    Dim ftx As Double ' spostamento verticale elastico corrispondente al departure precedente
    Dim ttx As Double ' differenza tra totalex (spostamento totale) e dx
    Dim ktx_old As Double ' memorizza ultimo dato K
    Dim totalex As Double ' spostamento totale del nodo iniziale

    ' ftx is the force the linear spring gives with the offset from the previous step.
    totalex = Me(0).SpostamentoX
    ttx = totalex - m_dtx
    ftx = m_ktx * ttx

    'Trova la proiezione della posizione corrispondente a totalex che corrisponde ad uno spostamento
    'verticale soggetto a non-linearita
    m_ltx.AggiornaPosizioneDaX(m_ptx, totalex - m_ptx.X)
    ktx_old = m_ptx.Y
    ' With k = 1000, total 0.02, offset 0 and curve Y = 12, ftx = 20 and dx = 0.008. The new
    ' offset 0.008 gives 1000 × (0.02 − 0.008) = 12, matching the curve.
    dx = (ftx - ktx_old) / m_ktx

    'Aggiorna le posizioni e velocita' dei vincoli con la correzione fatta
    m_dtx = m_dtx + dx
   End If

   ' ----- T Y -------

   If m_lty IsNot Nothing AndAlso m_kty > 0 Then
    Dim dy As Double ' correzione effettuata ai vincoli
    Dim fty As Double ' spostamento verticale elastico corrispondente al departure precedente
    Dim tty As Double ' differenza tra totaley(=v) e dy
    Dim kty_old As Double ' memorizza ultimo dato K
    Dim totaley As Double ' spostamento totale del nodo sup

    ' Same correction as for X: linear force with the old offset, advance the Y curve position,
    ' then shift m_dty by the mismatch divided by the stiffness.
    totaley = Me(0).SpostamentoY
    tty = totaley - m_dty
    fty = m_kty * tty

    'Trova la proiezione della posizione corrispondente a totaley che corrisponde ad uno spostamento
    'verticale soggetto a non-linearita
    m_lty.AggiornaPosizioneDaX(m_pty, totaley - m_pty.X)
    kty_old = m_pty.Y
    dy = (fty - kty_old) / m_kty

    'Aggiorna le posizioni e velocita' dei vincoli con la correzione fatta
    m_dty = m_dty + dy
   End If

   ' ----- T Z -------

   If m_ltz IsNot Nothing AndAlso m_ktz > 0 Then
    Dim dz As Double ' correzione effettuata ai vincoli
    Dim ftz As Double ' spostamento verticale elastico corrispondente al departure precedente
    Dim ttz As Double ' differenza tra totalew (spostamento totale) e dy
    Dim ktz_old As Double ' memorizza ultimo dato K
    Dim totalew As Double ' spostamento totale del nodo sup

    ' Same correction for Z translation, accumulating into m_dtz.
    totalew = Me(0).SpostamentoZ
    ttz = totalew - m_dtz
    ftz = m_ktz * ttz

    'Trova la proiezione della posizione corrispondente a totaley che corrisponde ad uno spostamento
    'verticale soggetto a non-linearita
    m_ltz.AggiornaPosizioneDaX(m_ptz, totalew - m_ptz.X)
    ktz_old = m_ptz.Y
    dz = (ftz - ktz_old) / m_ktz

    'Aggiorna le posizioni e velocita' dei vincoli con la correzione fatta
    m_dtz = m_dtz + dz
   End If

   ' ----- R X ------

   If m_lrx IsNot Nothing AndAlso m_krx > 0 Then
    Dim drx As Double
    Dim frx As Double
    Dim trx As Double
    Dim totalethx As Double
    Dim krx_old As Double

    ' Rotation about X uses the same scheme, with rotations in place of displacements.
    totalethx = Me(0).RotazioneX
    trx = totalethx - m_drx
    frx = m_krx * trx
    m_lrx.AggiornaPosizioneDaX(m_prx, totalethx - m_prx.X)
    krx_old = m_prx.Y
    drx = (frx - krx_old) / m_krx
    m_drx = m_drx + drx
   End If

   ' ----- R Y ------

   If m_lry IsNot Nothing AndAlso m_kry > 0 Then
    Dim dry As Double
    Dim fry As Double
    Dim tty As Double
    Dim totalethy As Double
    Dim kry_old As Double

    ' Rotation about Y, same scheme accumulating into m_dry; the local name tty only lives inside
    ' this block.
    totalethy = Me(0).RotazioneY
    tty = totalethy - m_dry
    fry = m_kry * tty
    m_lry.AggiornaPosizioneDaX(m_pry, totalethy - m_pry.X)
    kry_old = m_pry.Y
    dry = (fry - kry_old) / m_kry
    m_dry = m_dry + dry
   End If

   ' ----- R Z ------

   If m_lrz IsNot Nothing AndAlso m_krz > 0 Then
    Dim drz As Double
    Dim frz As Double
    Dim trz As Double
    Dim totalethz As Double
    Dim krz_old As Double

    ' Rotation about Z, same scheme accumulating into m_drz.
    totalethz = Me(0).RotazioneZ
    trz = totalethz - m_drz
    frz = m_krz * trz
    m_lrz.AggiornaPosizioneDaX(m_prz, totalethz - m_prz.X)
    krz_old = m_prz.Y
    drz = (frz - krz_old) / m_krz
    m_drz = m_drz + drz
   End If
  End If

 End Sub

 ''' <summary>
 ''' Returns the largest mismatch over the active axes between the linear force k × (total −
 ''' imposed) and the stored curve Y. Right after NonLineareAggiorna with unchanged node values
 ''' every term is 0. The error grows once the solver moves the node again. It returns 0 when the
 ''' element does not have exactly one non-Nothing node.
 ''' </summary>
 Protected Friend Overrides Function NonLineareErrore() As Double
  If Me.NumeroNodi <> 1 OrElse Me(0) Is Nothing Then Return 0

  Dim err_max = 0.0

  'Controlli su X
  If m_ltx IsNot Nothing AndAlso m_ktx > 0 Then
   Dim ttx As Double
   Dim fx As Double
   Dim vx As Double
   Dim totalex As Double

   totalex = Me(0).SpostamentoX
   ttx = totalex - m_dtx
   fx = m_ktx * ttx
   vx = m_ptx.Y
   ' Relative error when the linear force is non-zero, for example f = 20 and curve Y = 12 give
   ' 0.4.
   If fx <> 0 Then
    err_max = Math.Max(err_max, Math.Abs((vx - fx) / fx))   'errore relativo
   Else
    ' With zero linear force a relative error would divide by zero, so the curve value is divided
    ' by the stiffness instead; Y = 3 with k = 1000 gives 0.003.
    err_max = Math.Max(err_max, Math.Abs((fx - vx) / m_ktx))   'errore assoluto
   End If
  End If

  'Controlli su Y
  If m_lty IsNot Nothing AndAlso m_kty > 0 Then
   Dim tty As Double
   Dim fy As Double
   Dim vy As Double
   Dim totaley As Double

   ' Same relative/absolute choice for Y translation.
   totaley = Me(0).SpostamentoY
   tty = totaley - m_dty
   fy = m_kty * tty
   vy = m_pty.Y
   If fy <> 0 Then
    err_max = Math.Max(err_max, Math.Abs((vy - fy) / fy))   'errore relativo
   Else
    err_max = Math.Max(err_max, Math.Abs((fy - vy) / m_kty))   'errore assoluto
   End If
  End If

  'Controlli su Z
  If m_ltz IsNot Nothing AndAlso m_ktz > 0 Then
   Dim ttz As Double
   Dim fz As Double
   Dim vz As Double
   Dim totalez As Double

   ' Same relative/absolute choice for Z translation.
   totalez = Me(0).SpostamentoZ
   ttz = totalez - m_dtz
   fz = m_ktz * ttz
   vz = m_ptz.Y
   If fz <> 0 Then
    err_max = Math.Max(err_max, Math.Abs((vz - fz) / fz))   'errore relativo
   Else
    err_max = Math.Max(err_max, Math.Abs((fz - vz) / m_ktz))   'errore assoluto
   End If
  End If

  'Controlli su RX
  If m_lrx IsNot Nothing AndAlso m_krx > 0 Then
   Dim trx As Double
   Dim frx As Double
   Dim vrx As Double
   Dim totalerx As Double

   ' Same relative/absolute choice for the rotation about X.
   totalerx = Me(0).RotazioneX
   trx = totalerx - m_drx
   frx = m_krx * trx
   vrx = m_prx.Y
   If frx <> 0 Then
    err_max = Math.Max(err_max, Math.Abs((vrx - frx) / frx))   'errore relativo
   Else
    err_max = Math.Max(err_max, Math.Abs((frx - vrx) / m_krx))   'errore assoluto
   End If
  End If

  'Controlli su RY
  If m_lry IsNot Nothing AndAlso m_kry > 0 Then
   Dim try_ As Double
   Dim fry As Double
   Dim vry As Double
   Dim totalery As Double

   ' Same relative/absolute choice for the rotation about Y; the local is named try_ because Try
   ' is a keyword.
   totalery = Me(0).RotazioneY
   try_ = totalery - m_dry
   fry = m_kry * try_
   vry = m_pry.Y
   If fry <> 0 Then
    err_max = Math.Max(err_max, Math.Abs((vry - fry) / fry))   'errore relativo
   Else
    err_max = Math.Max(err_max, Math.Abs((fry - vry) / m_kry))   'errore assoluto
   End If
  End If

  'Controlli su RZ
  If m_lrz IsNot Nothing AndAlso m_krz > 0 Then
   Dim trz As Double
   Dim frz As Double
   Dim vrz As Double
   Dim totalerz As Double

   ' Same relative/absolute choice for the rotation about Z.
   totalerz = Me(0).RotazioneZ
   trz = totalerz - m_drz
   frz = m_krz * trz
   vrz = m_prz.Y
   If frz <> 0 Then
    err_max = Math.Max(err_max, Math.Abs((vrz - frz) / frz))   'errore relativo
   Else
    err_max = Math.Max(err_max, Math.Abs((frz - vrz) / m_krz))   'errore assoluto
   End If
  End If

  'Restituisce il risultato
  Return err_max

 End Function

#End Region

#Region "Dati"

 ''' <summary>
 ''' One curve per translation (X, Y, Z), Nothing when that degree is linear.
 ''' </summary>
 Dim m_ltx, m_lty, m_ltz As MatFunLineaSpezzata
 Dim m_lrx, m_lry, m_lrz As MatFunLineaSpezzata
 ''' <summary>
 ''' Current position on each curve. The setters and regenerators keep each one Nothing exactly when
 ''' its curve is Nothing, and NonLineareAggiorna advances them.
 ''' </summary>
 Dim m_ptx, m_pty, m_ptz As MatFunLineaSpezzata.Posizione
 Dim m_prx, m_pry, m_prz As MatFunLineaSpezzata.Posizione

#End Region

#Region "IErrAscoltatore ed Err.Segnalatore"

 ''' <summary>
 ''' Returns only the errors added by this call, counted as the listener's total afterwards minus
 ''' the total before the base checks.
 ''' </summary>
 Public Overrides Function Controlla(aee As IErrAscoltatoreEsteso) As Integer

  'Controlli precedenti
  Dim n_err = aee.NumeroErrori
  MyBase.Controlla(aee)

  'Controlli specifici sulle curve
  If m_ltx IsNot Nothing Then
   ' A curve needs at least two points, and its last abscissa must be greater than its first,
   ' checked in that order so PuntoX is not read on a curve with at most one point.
   If m_ltx.Numero <= 1 OrElse m_ltx.PuntoX(m_ltx.Numero - 1) - m_ltx.PuntoX(0) <= 0 Then
    aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": traslazione X, curva non definita o con dominio nullo.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
   End If
  End If
  If m_lty IsNot Nothing Then
   If m_lty.Numero <= 1 OrElse m_lty.PuntoX(m_lty.Numero - 1) - m_lty.PuntoX(0) <= 0 Then
    aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": traslazione Y, curva non definita o con dominio nullo.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
   End If
  End If
  If m_ltz IsNot Nothing Then
   If m_ltz.Numero <= 1 OrElse m_ltz.PuntoX(m_ltz.Numero - 1) - m_ltz.PuntoX(0) <= 0 Then
    aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": traslazione Z, curva non definita o con dominio nullo.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
   End If
  End If
  If m_lrx IsNot Nothing Then
   If m_lrx.Numero <= 1 OrElse m_lrx.PuntoX(m_lrx.Numero - 1) - m_lrx.PuntoX(0) <= 0 Then
    aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": rotazione X, curva non definita o con dominio nullo.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
   End If
  End If
  If m_lry IsNot Nothing Then
   If m_lry.Numero <= 1 OrElse m_lry.PuntoX(m_lry.Numero - 1) - m_lry.PuntoX(0) <= 0 Then
    aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": rotazione Y, curva non definita o con dominio nullo.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
   End If
  End If
  If m_lrz IsNot Nothing Then
   If m_lrz.Numero <= 1 OrElse m_lrz.PuntoX(m_lrz.Numero - 1) - m_lrz.PuntoX(0) <= 0 Then
    aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": rotazione Z, curva non definita o con dominio nullo.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
   End If
  End If

  'Controlli specifici sulla rigidezza
  If m_ltx IsNot Nothing Then
   ' Stiffness is checked only on axes with a curve, since there it is the divisor in the update
   ' and error calculations.
   If Double.IsNaN(m_ktx) OrElse Double.IsInfinity(m_ktx) OrElse m_ktx <= 0 Then
    aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": traslazione X, curva definita con rigidezza negativa o nulla.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
   End If
  End If
  If m_lty IsNot Nothing Then
   If Double.IsNaN(m_kty) OrElse Double.IsInfinity(m_kty) OrElse m_kty <= 0 Then
    aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": traslazione Y, curva definita con rigidezza negativa o nulla.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
   End If
  End If
  If m_ltz IsNot Nothing Then
   If Double.IsNaN(m_ktz) OrElse Double.IsInfinity(m_ktz) OrElse m_ktz <= 0 Then
    aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": traslazione Z, curva definita con rigidezza negativa o nulla.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
   End If
  End If
  If m_lrx IsNot Nothing Then
   If Double.IsNaN(m_krx) OrElse Double.IsInfinity(m_krx) OrElse m_krx <= 0 Then
    aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": rotazione X, curva definita con rigidezza negativa o nulla.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
   End If
  End If
  If m_lry IsNot Nothing Then
   If Double.IsNaN(m_kry) OrElse Double.IsInfinity(m_kry) OrElse m_kry <= 0 Then
    aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": rotazione Y, curva definita con rigidezza negativa o nulla.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
   End If
  End If
  If m_lrz IsNot Nothing Then
   If Double.IsNaN(m_krz) OrElse Double.IsInfinity(m_krz) OrElse m_krz <= 0 Then
    aee.Errore(String.Format("Elemento Id ""{0}"", Nome ""{1}"", Tipo ""MollaNonLineare"": rotazione Z, curva definita con rigidezza negativa o nulla.", Me.Id, Me.Nome), Err.LivelloErrore.Errore)
   End If
  End If

  'Restituisce il numero di errori rilevati
  Return aee.NumeroErrori - n_err

 End Function

#End Region

#Region "Elemento"

 ''' <summary>
 ''' Goes through the copy constructor, so the clone owns its own curves and positions.
 ''' </summary>
 Public Overrides Function Clone() As Fs3Elemento
  Return New Fs3EleMollaNonLin(Me)
 End Function

#End Region

#Region "Funzioni di Object"

 ''' <summary>
 ''' After the base comparison, it adds the six curves and six positions using Object.Equals, so two
 ''' Nothing fields count as equal. The positions are compared too, so the same spring at different
 ''' points of the iteration is not equal.
 ''' </summary>
 Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean

  If Not MyBase.Equals(obj) Then Return False
  If obj Is Nothing Then Return False
  If Not TypeOf obj Is Fs3EleMollaNonLin Then Return False
  Dim o As Fs3EleMollaNonLin = CType(obj, Fs3EleMollaNonLin)

  If Not Object.Equals(m_ltx, o.m_ltx) Then Return False
  If Not Object.Equals(m_lty, o.m_lty) Then Return False
  If Not Object.Equals(m_ltz, o.m_ltz) Then Return False
  If Not Object.Equals(m_lrx, o.m_lrx) Then Return False
  If Not Object.Equals(m_lry, o.m_lry) Then Return False
  If Not Object.Equals(m_lrz, o.m_lrz) Then Return False
  If Not Object.Equals(m_ptx, o.m_ptx) Then Return False
  If Not Object.Equals(m_pty, o.m_pty) Then Return False
  If Not Object.Equals(m_ptz, o.m_ptz) Then Return False
  If Not Object.Equals(m_prx, o.m_prx) Then Return False
  If Not Object.Equals(m_pry, o.m_pry) Then Return False
  If Not Object.Equals(m_prz, o.m_prz) Then Return False

  Return True

 End Function

 ''' <summary>
 ''' A Nothing left operand equals only a Nothing right operand, and so Nothing &lt;&gt;
 ''' Nothing gives False.
 ''' </summary>
 Public Shared Operator =(ByVal a As Fs3EleMollaNonLin, ByVal b As Fs3EleMollaNonLin) As Boolean
  If a Is Nothing Then Return b Is Nothing
  Return a.Equals(b)
 End Operator

 ''' <summary>
 ''' Defined through =, so it inherits the Nothing handling described there.
 ''' </summary>
 Public Shared Operator <>(ByVal a As Fs3EleMollaNonLin, ByVal b As Fs3EleMollaNonLin) As Boolean
  Return Not a = b
 End Operator

#End Region

#Region "Conversione in/da xml"

 ''' <summary>
 ''' Writes the null flags as attributes, then the base content, then the non-Nothing curves and
 ''' positions as child elements. ConvertiDaXml reads attributes and children strictly in this
 ''' order, so any change here must be made there too.
 ''' </summary>
 Public Overrides Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String)

  'Header
  wrt.WriteStartElement("Fs3EleMollaNonLin", ns_uri)
  wrt.WriteAttributeString("versione", ns_uri, "1.0")
  wrt.WriteAttributeString("tipo", ns_uri, Me.GetType.FullName)
  wrt.WriteAttributeString("ltxnull", ns_uri, XmlConvert.ToString(m_ltx Is Nothing))
  wrt.WriteAttributeString("ltynull", ns_uri, XmlConvert.ToString(m_lty Is Nothing))
  wrt.WriteAttributeString("ltznull", ns_uri, XmlConvert.ToString(m_ltz Is Nothing))
  wrt.WriteAttributeString("lrxnull", ns_uri, XmlConvert.ToString(m_lrx Is Nothing))
  wrt.WriteAttributeString("lrynull", ns_uri, XmlConvert.ToString(m_lry Is Nothing))
  wrt.WriteAttributeString("lrznull", ns_uri, XmlConvert.ToString(m_lrz Is Nothing))
  wrt.WriteAttributeString("ptxnull", ns_uri, XmlConvert.ToString(m_ptx Is Nothing))
  wrt.WriteAttributeString("ptynull", ns_uri, XmlConvert.ToString(m_pty Is Nothing))
  wrt.WriteAttributeString("ptznull", ns_uri, XmlConvert.ToString(m_ptz Is Nothing))
  wrt.WriteAttributeString("prxnull", ns_uri, XmlConvert.ToString(m_prx Is Nothing))
  wrt.WriteAttributeString("prynull", ns_uri, XmlConvert.ToString(m_pry Is Nothing))
  wrt.WriteAttributeString("prznull", ns_uri, XmlConvert.ToString(m_prz Is Nothing))

  'Dati della classe base
  MyBase.ConvertiInXml(wrt, ns_uri)

  'Dati propri
  If m_ltx IsNot Nothing Then m_ltx.ConvertiInXml(wrt, ns_uri)
  If m_lty IsNot Nothing Then m_lty.ConvertiInXml(wrt, ns_uri)
  If m_ltz IsNot Nothing Then m_ltz.ConvertiInXml(wrt, ns_uri)
  If m_lrx IsNot Nothing Then m_lrx.ConvertiInXml(wrt, ns_uri)
  If m_lry IsNot Nothing Then m_lry.ConvertiInXml(wrt, ns_uri)
  If m_lrz IsNot Nothing Then m_lrz.ConvertiInXml(wrt, ns_uri)
  If m_ptx IsNot Nothing Then m_ptx.ConvertiInXml(wrt, ns_uri)
  If m_pty IsNot Nothing Then m_pty.ConvertiInXml(wrt, ns_uri)
  If m_ptz IsNot Nothing Then m_ptz.ConvertiInXml(wrt, ns_uri)
  If m_prx IsNot Nothing Then m_prx.ConvertiInXml(wrt, ns_uri)
  If m_pry IsNot Nothing Then m_pry.ConvertiInXml(wrt, ns_uri)
  If m_prz IsNot Nothing Then m_prz.ConvertiInXml(wrt, ns_uri)

  'Footer
  wrt.WriteEndElement()

 End Sub

 ''' <summary>
 ''' Reads what ConvertiInXml writes. It requires the element name and version "1.0", then every
 ''' attribute in the written order; the value of "tipo" is checked for presence but not used. The
 ''' positions are restored as saved and not regenerated from the curves.
 ''' </summary>
 Public Overrides Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String)

  If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "Fs3EleMollaNonLin" Then
   Throw New ErrXmlConvNomeElementoException("Fs3EleMollaNonLin", rdr.LocalName)
  End If

  'Legge gli attributi
  If Not (rdr.MoveToFirstAttribute AndAlso rdr.LocalName = "versione") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs3EleMollaNonLin", "versione")
  End If
  If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("Fs3EleMollaNonLin", rdr.Value)

  If Not (rdr.MoveToNextAttribute AndAlso rdr.LocalName = "tipo") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs3EleMollaNonLin", "tipo")
  End If

  If Not (rdr.MoveToNextAttribute AndAlso rdr.LocalName = "ltxnull") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "ltxnull")
  End If
  Dim ltxnull As Boolean = XmlConvert.ToBoolean(rdr.Value)
  If Not (rdr.MoveToNextAttribute AndAlso rdr.LocalName = "ltynull") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "ltynull")
  End If
  Dim ltynull As Boolean = XmlConvert.ToBoolean(rdr.Value)
  If Not (rdr.MoveToNextAttribute AndAlso rdr.LocalName = "ltznull") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "ltznull")
  End If
  Dim ltznull As Boolean = XmlConvert.ToBoolean(rdr.Value)
  If Not (rdr.MoveToNextAttribute AndAlso rdr.LocalName = "lrxnull") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "lrxnull")
  End If
  Dim lrxnull As Boolean = XmlConvert.ToBoolean(rdr.Value)
  If Not (rdr.MoveToNextAttribute AndAlso rdr.LocalName = "lrynull") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "lrynull")
  End If
  Dim lrynull As Boolean = XmlConvert.ToBoolean(rdr.Value)
  If Not (rdr.MoveToNextAttribute AndAlso rdr.LocalName = "lrznull") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "lrznull")
  End If
  Dim lrznull As Boolean = XmlConvert.ToBoolean(rdr.Value)

  If Not (rdr.MoveToNextAttribute AndAlso rdr.LocalName = "ptxnull") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "ptxnull")
  End If
  Dim ptxnull As Boolean = XmlConvert.ToBoolean(rdr.Value)
  If Not (rdr.MoveToNextAttribute AndAlso rdr.LocalName = "ptynull") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "ptynull")
  End If
  Dim ptynull As Boolean = XmlConvert.ToBoolean(rdr.Value)
  If Not (rdr.MoveToNextAttribute AndAlso rdr.LocalName = "ptznull") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "ptznull")
  End If
  Dim ptznull As Boolean = XmlConvert.ToBoolean(rdr.Value)

  If Not (rdr.MoveToNextAttribute AndAlso rdr.LocalName = "prxnull") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "prxnull")
  End If
  Dim prxnull As Boolean = XmlConvert.ToBoolean(rdr.Value)
  If Not (rdr.MoveToNextAttribute AndAlso rdr.LocalName = "prynull") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "prynull")
  End If
  Dim prynull As Boolean = XmlConvert.ToBoolean(rdr.Value)
  If Not (rdr.MoveToNextAttribute AndAlso rdr.LocalName = "prznull") Then
   Throw New ErrXmlConvAttributoMancanteException("Fs2EleMollaNonLin", "prznull")
  End If
  Dim prznull As Boolean = XmlConvert.ToBoolean(rdr.Value)

  ' Returns the reader from the last attribute to the element node so that Depth refers to the
  ' element itself.
  rdr.MoveToElement()

  'Legge fino alla fine dell'elemento
  Dim depth As Integer = rdr.Depth
  rdr.Read()
  ' An empty element leaves every field as it was before the call.
  If rdr.Depth <= depth Then Exit Sub
  ' Skips non-element nodes up to the first child. The loop then runs its body only once, ending
  ' with Exit Do.
  Do
   'Rilassa la condizione sul conteggio
   If rdr.NodeType <> XmlNodeType.Element Then
    rdr.Read()
    If rdr.Depth <= depth Then Exit Sub
    Continue Do
   End If

   'Legge i dati della classe base
   MyBase.ConvertiDaXml(rdr, ns_uri)

   'Legge i dati propri
   If Not ltxnull Then
    Do While rdr.NodeType <> XmlNodeType.Element
     rdr.Read()
     If rdr.Depth <= depth Then Exit Sub
    Loop
    m_ltx = New MatFunLineaSpezzata() : m_ltx.ConvertiDaXml(rdr, ns_uri)
   End If
   If Not ltynull Then
    Do While rdr.NodeType <> XmlNodeType.Element
     rdr.Read()
     If rdr.Depth <= depth Then Exit Sub
    Loop
    m_lty = New MatFunLineaSpezzata() : m_lty.ConvertiDaXml(rdr, ns_uri)
   End If
   If Not ltznull Then
    Do While rdr.NodeType <> XmlNodeType.Element
     rdr.Read()
     If rdr.Depth <= depth Then Exit Sub
    Loop
    m_ltz = New MatFunLineaSpezzata() : m_ltz.ConvertiDaXml(rdr, ns_uri)
   End If
   If Not lrxnull Then
    Do While rdr.NodeType <> XmlNodeType.Element
     rdr.Read()
     If rdr.Depth <= depth Then Exit Sub
    Loop
    m_lrx = New MatFunLineaSpezzata() : m_lrx.ConvertiDaXml(rdr, ns_uri)
   End If
   If Not lrynull Then
    Do While rdr.NodeType <> XmlNodeType.Element
     rdr.Read()
     If rdr.Depth <= depth Then Exit Sub
    Loop
    m_lry = New MatFunLineaSpezzata() : m_lry.ConvertiDaXml(rdr, ns_uri)
   End If
   If Not lrznull Then
    Do While rdr.NodeType <> XmlNodeType.Element
     rdr.Read()
     If rdr.Depth <= depth Then Exit Sub
    Loop
    m_lrz = New MatFunLineaSpezzata() : m_lrz.ConvertiDaXml(rdr, ns_uri)
   End If
   If Not ptxnull Then
    Do While rdr.NodeType <> XmlNodeType.Element
     rdr.Read()
     If rdr.Depth <= depth Then Exit Sub
    Loop
    m_ptx = New MatFunLineaSpezzata.Posizione() : m_ptx.ConvertiDaXml(rdr, ns_uri)
   End If
   If Not ptynull Then
    Do While rdr.NodeType <> XmlNodeType.Element
     rdr.Read()
     If rdr.Depth <= depth Then Exit Sub
    Loop
    m_pty = New MatFunLineaSpezzata.Posizione() : m_pty.ConvertiDaXml(rdr, ns_uri)
   End If
   If Not ptznull Then
    Do While rdr.NodeType <> XmlNodeType.Element
     rdr.Read()
     If rdr.Depth <= depth Then Exit Sub
    Loop
    m_ptz = New MatFunLineaSpezzata.Posizione() : m_ptz.ConvertiDaXml(rdr, ns_uri)
   End If
   If Not prxnull Then
    Do While rdr.NodeType <> XmlNodeType.Element
     rdr.Read()
     If rdr.Depth <= depth Then Exit Sub
    Loop
    m_prx = New MatFunLineaSpezzata.Posizione() : m_prx.ConvertiDaXml(rdr, ns_uri)
   End If
   If Not prynull Then
    Do While rdr.NodeType <> XmlNodeType.Element
     rdr.Read()
     If rdr.Depth <= depth Then Exit Sub
    Loop
    m_pry = New MatFunLineaSpezzata.Posizione() : m_pry.ConvertiDaXml(rdr, ns_uri)
   End If
   If Not prznull Then
    Do While rdr.NodeType <> XmlNodeType.Element
     rdr.Read()
     If rdr.Depth <= depth Then Exit Sub
    Loop
    m_prz = New MatFunLineaSpezzata.Posizione() : m_prz.ConvertiDaXml(rdr, ns_uri)
   End If

   'Legge fino alla fine dell'elemento
   XmlConv.XmlEsciDaElemento(rdr, depth)
   Exit Do

  Loop

 End Sub

 ''' <summary>
 ''' Element name as written by ConvertiInXml, with the prefix and a colon added when a non-empty
 ''' prefix is given.
 ''' </summary>
 Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
  If String.IsNullOrEmpty(ns_prefix) Then
   Return "Fs3EleMollaNonLin"
  Else
   Return ns_prefix & ":Fs3EleMollaNonLin"
  End If
 End Function

#End Region

End Class
