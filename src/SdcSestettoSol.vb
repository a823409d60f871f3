Option Explicit On
Option Strict On

Imports System.Math
Imports System.Xml

''' <summary>
''' Classe che rappresenta le sei componenti della risultante delle
''' forze esterne e dei momenti rispetto ad un punto in uno spazio tridimensionale.<br />
''' Le prime tre componenti, N, rappresentano proprio la risultante delle
''' forze, le altre tre componenti, M, sono i momenti associati rispetto ad un certo punto.
''' </summary>
''' <remarks>
''' Le tre componenti N sono 
''' <list>
''' <item><b>m_Nx</b></item>
''' <item><b>m_Ny</b></item>
''' <item><b>m_Nz</b></item>
''' </list>
''' mentre queli di momento sono
''' <list>
''' <item><b>m_Mx</b></item>
''' <item><b>m_My</b></item>
''' <item><b>m_Mz</b></item>
''' </list>
''' </remarks>
<Serializable()> Public NotInheritable Class SdcSestettoSol
	Implements ICloneable
	Implements IXmlConvertibile

	Private Shared m_ses_nullo As SdcSestettoSol
	''' <summary>
	''' Runs once before the first use of the class, so Nullo is never Nothing.
	''' </summary>
	Shared Sub New()
		m_ses_nullo = New SdcSestettoSol(0, 0, 0, 0, 0, 0)
	End Sub

	''' <summary>
	''' Every read of Nullo returns a copy of this shared instance, so a change made to it through
	''' a caller is not seen by later callers.
	''' </summary>
	Public Shared ReadOnly Property Nullo As SdcSestettoSol
		Get
			Return m_ses_nullo.Clone()
		End Get
	End Property

	''' <summary>
	''' Confronta due <see cref="SdcSestettoSol">SdcSestettoSol</see> a seconda del 
	''' valore di uno dei 6 parametri di sollecitazione
	''' </summary>
	''' <param name="x"></param>
	''' <param name="y"></param>
	''' <param name="sol">Indica il carattere di sollecitazione da valutare</param>
	''' <param name="neg">Se <b>True</b> nel confronto il segno è invertito</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function Confronta(ByVal x As SdcSestettoSol, ByVal y As SdcSestettoSol, ByVal sol As Sdc.CarSol3d, ByVal neg As Boolean) As Integer
		' Nothing sorts before any instance, and two Nothing values tie. The neg flag does not
		' reverse these three early results.
		If x Is Nothing AndAlso y Is Nothing Then Return 0
		If x Is Nothing Then Return -1
		If y Is Nothing Then Return 1
		'sono entrambi diversi da Nothing
		Dim xx As SdcSestettoSol = x
		Dim yy As SdcSestettoSol = y
		Dim kk As Integer = 0
		' A sol value outside the six cases leaves kk at 0, so the pair counts as equal. A NaN
		' component also gives 0, because both comparisons are false.
		Select Case sol
			Case Sdc.CarSol3d.NorX
				If xx.m_Nx < yy.m_Nx Then
					kk = -1
				ElseIf xx.m_Nx > yy.m_Nx Then
					kk = +1
				End If
			Case Sdc.CarSol3d.NorY
				If xx.m_Ny < yy.m_Ny Then
					kk = -1
				ElseIf xx.m_Ny > yy.m_Ny Then
					kk = +1
				End If
			Case Sdc.CarSol3d.NorZ
				If xx.m_Nz < yy.m_Nz Then
					kk = -1
				ElseIf xx.m_Nz > yy.m_Nz Then
					kk = +1
				End If
			Case Sdc.CarSol3d.MomX
				If xx.m_Mx < yy.m_Mx Then
					kk = -1
				ElseIf xx.m_Mx > yy.m_Mx Then
					kk = +1
				End If
			Case Sdc.CarSol3d.MomY
				If xx.m_My < yy.m_My Then
					kk = -1
				ElseIf xx.m_My > yy.m_My Then
					kk = +1
				End If
			Case Sdc.CarSol3d.MomZ
				If xx.m_Mz < yy.m_Mz Then
					kk = -1
				ElseIf xx.m_Mz > yy.m_Mz Then
					kk = +1
				End If
		End Select
		' Negating only swaps -1 and +1; equal values still return 0.
		If neg Then Return -kk

		Return kk
	End Function

	''' <summary>
	''' Restituisce una nuova istanza di <see cref="SdcSestettoSol">SdcSestettoSol</see> associato a
	''' valori nulli delle componenti delle forze e dei momenti
	''' </summary>
	''' <remarks></remarks>
	Public Sub New()
		Azzera()
	End Sub
	''' <summary>
	''' Restituisce una nuova istanza di <see cref="SdcSestettoSol">SdcSestettoSol</see>
	''' </summary>
	''' <param name="Norx">Componente delle forze secondo x</param>
	''' <param name="Nory">Componente delle forze secondo y</param>
	''' <param name="Norz">Componente delle forze secondo z</param>
	''' <param name="Momx">Componente dei momenti secondo x</param>
	''' <param name="Momy">Componente dei momenti secondo y</param>
	''' <param name="Momz">Componente dei momenti secondo z</param>
	''' <remarks></remarks>
	Public Sub New(ByVal Norx As Double, ByVal Nory As Double, ByVal Norz As Double, ByVal Momx As Double, ByVal Momy As Double, ByVal Momz As Double)
		m_Nx = Norx
		m_Ny = Nory
		m_Nz = Norz
		m_Mx = Momx
		m_My = Momy
		m_Mz = Momz
	End Sub
	''' <summary>
	''' Costruttore di copia
	''' </summary>
	''' <param name="s">Un'altra istanza di <see cref="SdcSestettoSol">SdcSestettoSol</see></param>
	''' <remarks></remarks>
	Public Sub New(ByVal s As SdcSestettoSol)
		' s must not be Nothing. The six values are copied, so later changes to s do not reach
		' this instance.
		Me.New(s.NorX, s.NorY, s.NorZ, s.MomX, s.MomY, s.MomZ)
	End Sub

	Public Property NorX As Double
		Get
			Return m_Nx
		End Get
		Set(ByVal value As Double)
			m_Nx = value
		End Set
	End Property
	Public Property NorY As Double
		Get
			Return m_Ny
		End Get
		Set(ByVal value As Double)
			m_Ny = value
		End Set
	End Property
	Public Property NorZ As Double
		Get
			Return m_Nz
		End Get
		Set(ByVal value As Double)
			m_Nz = value
		End Set
	End Property

	Public Property MomX As Double
		Get
			Return m_Mx
		End Get
		Set(ByVal value As Double)
			m_Mx = value
		End Set
	End Property
	Public Property MomY As Double
		Get
			Return m_My
		End Get
		Set(ByVal value As Double)
			m_My = value
		End Set
	End Property
	Public Property MomZ As Double
		Get
			Return m_Mz
		End Get
		Set(ByVal value As Double)
			m_Mz = value
		End Set
	End Property

	''' <summary>
	''' Azzera tutte le componenti delle forze e dei momenti
	''' </summary>
	''' <remarks></remarks>
	Public Sub Azzera()
		'tutto a zero
		m_Nx = 0
		m_Ny = 0
		m_Nz = 0
		m_Mx = 0
		m_My = 0
		m_Mz = 0
	End Sub

	''' <summary>
	''' Aggiunge le sei componenti ad i valori attualmente presenti in questo <see cref="SdcSestettoSol">SdcSestettoSol</see>
	''' </summary>
	''' <param name="Norx">Componente delle forze secondo x</param>
	''' <param name="Nory">Componente delle forze secondo y</param>
	''' <param name="Norz">Componente delle forze secondo z</param>
	''' <param name="Momx">Componente dei momenti secondo x</param>
	''' <param name="Momy">Componente dei momenti secondo y</param>
	''' <param name="Momz">Componente dei momenti secondo z</param>
	''' <remarks></remarks>
	Public Sub Somma(ByVal Norx As Double, ByVal Nory As Double, ByVal Norz As Double, ByVal Momx As Double, ByVal Momy As Double, ByVal Momz As Double)
		'somma delle sei componenti
		m_Nx = m_Nx + Norx
		m_Ny = m_Ny + Nory
		m_Nz = m_Nz + Norz
		m_Mx = m_Mx + Momx
		m_My = m_My + Momy
		m_Mz = m_Mz + Momz
	End Sub

	''' <summary>
	''' Aggiunge la risultante delle forze contenuta in un'altro <see cref="SdcSestettoSol">SdcSestettoSol</see>
	''' a quello attuale
	''' </summary>
	''' <param name="s">Un'altra istanza di <see cref="SdcSestettoSol">SdcSestettoSol</see></param>
	''' <remarks>Lo spostamento dei momenti non è effettuato</remarks>
	Public Sub Somma(ByVal s As SdcSestettoSol)
		'somma delle sei componenti
		Call Somma(s.NorX, s.NorY, s.NorZ, s.MomX, s.MomY, s.MomZ)
	End Sub

	''' <summary>
	''' Aggiunge il contributo di una forza applicata in un punto ai momenti in un punto di riferimento
	''' </summary>
	''' <param name="pas">Punto di applicazione</param>
	''' <param name="f">Forza</param>
	''' <param name="p">Punto in cui si considerano i momenti</param>
	''' <remarks></remarks>
	Public Sub Somma(ByVal pas As G3dPunto, ByVal f As G3dVettore, ByVal p As G3dPunto)
		' The arm runs from p to pas, so the added moment is (pas - p) × f, as in Trasporta.
		' Example: pas = (0,0,0), p = (0,1,0) and f = (0,0,5) give dy = -1 and Mx += -5.
		Dim dx As Double = pas.x - p.x
		Dim dy As Double = pas.y - p.y
		Dim dz As Double = pas.z - p.z
		m_Mx += dy * f.w - dz * f.v
		m_My += dz * f.u - dx * f.w
		m_Mz += dx * f.v - dy * f.u
		' The force is added as it is. Repeated calls therefore accumulate the resultant of
		' several forces together with their moments about the same p.
		m_Nx += f.u
		m_Ny += f.v
		m_Nz += f.w
	End Sub

	''' <summary>
	''' Restituisce la risultante delle forze e quella dei momenti trasportando
	''' anche i momenti associati alle forze da un punto ad un'altro
	''' </summary>
	''' <param name="da">Punto di partenza di <paramref name="a"></paramref></param>
	''' <param name="a">Punto di arrivo cui vengono trasportati i momenti a partire da <paramref name="da"></paramref></param>
	''' <remarks></remarks>
	Public Sub Trasporta(ByVal da As G3dPunto, ByVal a As G3dPunto)
		' Moves the moments from da to a as M(a) = M(da) + (da - a) × N, and N is unchanged.
		' Example: N = (0,0,10), da = (0,2,0) and a = (0,0,0) give ddy = 2 and Mx += 20.
		Dim ddx As Double = da.x - a.x
		Dim ddy As Double = da.y - a.y
		Dim ddz As Double = da.z - a.z
		m_Mx += ddy * m_Nz - ddz * m_Ny
		m_My += ddz * m_Nx - ddx * m_Nz
		m_Mz += ddx * m_Ny - ddy * m_Nx
	End Sub


	''' <summary>
	''' Restituisce un nuova istanza di <see cref="SdcSestettoSol">SdcSestettoSol</see> ottenuto trasportando
	''' anche i momenti associati alle forze da un punto ad un'altro
	''' </summary>
	''' <param name="da">Punto di partenza di <paramref name="a"></paramref></param>
	''' <param name="a">Punto di arrivo cui vengono trasportati i momenti a partire da <paramref name="da"></paramref></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function Trasportato(ByVal da As G3dPunto, ByVal a As G3dPunto) As SdcSestettoSol
		' Works on a copy, so this instance keeps the moments about the original point.
		Dim s As New SdcSestettoSol(Me)
		s.Trasporta(da, a)
		Return s
	End Function

	''' <summary>
	''' Ruota forze e momenti di un angolo uguale attorno all'asse delle Z
	''' Questa funzione serve ad esempio per convertire le componenti della sollecitazione
	''' quando si ruota di un angolo teta il sistema di riferimento attorno all'asse Z
	''' </summary>
	''' <param name="teta">Angolo in radianti</param>
	''' <remarks></remarks>
	Public Sub RuotaK(ByVal teta As Double)
		' The frame turns by teta about Z, so Nz and Mz are left untouched; only the X and Y
		' components of both vectors change.
		Dim c As Double = Cos(teta)
		Dim s As Double = Sin(teta)

		' All new components are computed before any field is written, because writing m_Nx first
		' would feed the rotated value into nny. Example: teta = π/2 and Nx = 1, Ny = 0 give Nx ≈
		' 0 and Ny = -1.
		Dim nnx As Double = m_Nx * c + m_Ny * s
		Dim nny As Double = -m_Nx * s + m_Ny * c
		Dim nmx As Double
		Dim nmy As Double

		nmx = m_Mx * c + m_My * s
		nmy = -m_Mx * s + m_My * c

		m_Nx = nnx
		m_Ny = nny
		m_Mx = nmx
		m_My = nmy
	End Sub
	''' <summary>
	''' Restituisce una copia della <see cref="SdcSestettoSol">SdcSestettoSol</see> relativa
	''' alla rotazione di vettore forza e momento  di un angolo uguale attorno all'asse delle Z
	''' Questa funzione serve ad esempio per convertire le componenti della sollecitazione
	''' quando si ruota di un angolo teta il sistema di riferimento attorno all'asse Z
	''' </summary>
	''' <param name="teta">Angolo in radianti</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function RuotatoK(ByVal teta As Double) As SdcSestettoSol
		Dim s As New SdcSestettoSol(Me)
		s.RuotaK(teta)
		Return s
	End Function

	''' <summary>
	''' Restituisce la risultante delle forze
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function RisultanteForze() As G3dVettore

		Return New G3dVettore(m_Nx, m_Ny, m_Nz)

	End Function

	''' <summary>
	''' Risultante dei momenti
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function RisultanteMomenti() As G3dVettore

		Return New G3dVettore(m_Mx, m_My, m_Mz)

	End Function

	''' <summary>
	''' Restituisce i momenti in un punto dovuti alla presenza di
	''' forze applicate in altri punti dello spazio
	''' </summary>
	''' <param name="papp">Punto di applicazione delle forze</param>
	''' <param name="psol">Punto rispetto cui calcolare i momenti</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function RisultanteMomenti(ByVal papp As G3dPunto, ByVal psol As G3dPunto) As G3dVettore

		' Unlike Trasporta, this leaves the stored moments untouched and returns M + (papp - psol)
		' × N.
		Dim dx As Double = papp.x - psol.x
		Dim dy As Double = papp.y - psol.y
		Dim dz As Double = papp.z - psol.z

		'dalla risultante delle forze
		Dim mmx As Double = m_Mx + dy * m_Nz - dz * m_Ny
		Dim mmy As Double = m_My + dz * m_Nx - dx * m_Nz
		Dim mmz As Double = m_Mz + dx * m_Ny - dy * m_Nx

		Dim vv1 As New G3dVettore(mmx, mmy, mmz)

		Return vv1
	End Function

	''' <summary>
	''' Restituisce i momenti in un punto dovuti alla presenza di
	''' forze applicate in altri punti dello spazio filtrati per segno
	''' </summary>
	''' <param name="papp">Punto di applicazione delle forze</param>
	''' <param name="psol">Punto rispetto cui calcolare i momenti</param>
	''' <param name="segnneg">Se questo parametro è a false si considerano SOLO le componenti POSITIVE dei momenti
	''' altriementi dei momenti di segno NEGATIVO</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function RisultanteMomenti(ByVal papp As G3dPunto, ByVal psol As G3dPunto, ByVal segnneg As Boolean) As G3dVettore
		'calcolo del momento relativo al nuovo punto
		Dim dx As Double = papp.x - psol.x
		Dim dy As Double = papp.y - psol.y
		Dim dz As Double = papp.z - psol.z

		' Each stored moment and each cross-product term is kept or dropped by its own sign, so
		' the two filtered results add up to the unfiltered moment. Example: Mx = 3, dy·Nz = -5
		' and dz·Ny = 0 give 3 for positives, -5 for negatives, and -2 from the unfiltered
		' overload.
		Dim snx As Double = 0
		Dim sny As Double = 0
		Dim snz As Double = 0

		If segnneg Then
			If m_Mx < 0 Then snx += m_Mx
			If dy * m_Nz < 0 Then snx += dy * m_Nz
			' The dz·Ny term enters with a minus sign, so its contribution is negative when the
			' product is positive. The same holds for the third term of each component.
			If dz * m_Ny > 0 Then snx -= dz * m_Ny

			If m_My < 0 Then sny += m_My
			If dz * m_Nx < 0 Then sny += dz * m_Nx
			If dx * m_Nz > 0 Then sny -= dx * m_Nz

			If m_Mz < 0 Then snz += m_Mz
			If dx * m_Ny < 0 Then snz += dx * m_Ny
			If dy * m_Nx > 0 Then snz -= dy * m_Nx
		Else
			If m_Mx > 0 Then snx += m_Mx
			If dy * m_Nz > 0 Then snx += dy * m_Nz
			If dz * m_Ny < 0 Then snx -= dz * m_Ny

			If m_My > 0 Then sny += m_My
			If dz * m_Nx > 0 Then sny += dz * m_Nx
			If dx * m_Nz < 0 Then sny -= dx * m_Nz

			If m_Mz > 0 Then snz += m_Mz
			If dx * m_Ny > 0 Then snz += dx * m_Ny
			If dy * m_Nx < 0 Then snz -= dy * m_Nx
		End If

		Dim vv1 As New G3dVettore(snx, sny, snz)

		Return vv1
	End Function

	''' <summary>
	''' Restituisce la componente delle forze secondo una <paramref name="dir">direzione</paramref>
	''' prestabilita
	''' </summary>
	''' <param name="dir">Versore direzione</param>
	''' <remarks></remarks>
	Public Function ComponenteForze(ByVal dir As G3dVettore) As Double
		Return dir * RisultanteForze()
	End Function

	''' <summary>
	''' Restituisce la componente dei momenti secondo una <paramref name="dir">direzione</paramref>
	''' prestabilita
	''' </summary>
	''' <param name="dir">Versore direzione</param>
	''' <remarks></remarks>
	Public Function ComponenteMomenti(ByVal dir As G3dVettore) As Double
		Return dir * RisultanteMomenti()
	End Function


	''' <summary>
	''' Restituisce la componente dei momenti in due punti dello spazio secondo una <paramref name="dir">direzione</paramref>
	''' prestabilita
	''' </summary>
	''' <param name="dir">Versore direzione</param>
	''' <param name="papp">Punto di applicazione delel forze</param>
	''' <param name="psol">Punto rispetto cui calcolare i momenti</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function ComponenteMomenti(ByVal dir As G3dVettore, ByVal papp As G3dPunto, ByVal psol As G3dPunto) As Double
		Return dir * RisultanteMomenti(papp, psol)
	End Function

	''' <summary>
	''' Restituisce la componente dei momenti in due punti dello spazio secondo una <paramref name="dir">direzione</paramref>
	''' prestabilita escludendo solo i momenti di segno PISTIVI o NEGATIVI
	''' </summary>
	''' <param name="dir">Versore direzione</param>
	''' <param name="papp">Punto di applicazione delel forze</param>
	''' <param name="psol">Punto rispetto cui calcolare i momenti</param>
	''' <param name="segnneg">Se questo parametro è a false si considerano SOLO le componenti POSITIVE dei momenti
	''' altriementi dei momenti di segno NEGATIVO</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function ComponenteMomenti(ByVal dir As G3dVettore, ByVal papp As G3dPunto, ByVal psol As G3dPunto, ByVal segnneg As Boolean) As Double
		' Each part is filtered separately: first the stored moment along dir, then the arm term
		' of each force component on its own.
		Dim rml As Double = ComponenteMomenti(dir)
		' Here the empty branches mark the unwanted sign and fall through to the reset. Any other
		' value, including zero, jumps over the reset and is kept.
		If segnneg AndAlso rml > 0 Then
			'si scartano i positivi
		ElseIf Not segnneg AndAlso rml < 0 Then
			'si scartano i negativi
		Else
			GoTo esrml
		End If
		rml = 0
esrml:

		Dim d As New G3dVettore(psol, papp)

		Dim qx As Double
		' Each force component is crossed with the arm on its own, so a positive term from Nx and
		' a negative term from Ny cannot cancel before filtering.
		Dim vx As G3dVettore = New G3dVettore(m_Nx, 0, 0)
		qx = d.ProdVett(vx) * dir
		' In this block and the two below, the empty branches mark the wanted sign and fall
		' through to the add. Any other value, including zero, jumps past it.
		If segnneg AndAlso qx < 0 Then
			'rimangono i nagativi
		ElseIf Not segnneg AndAlso qx > 0 Then
			'rimangono i positivi
		Else
			GoTo esqx
		End If
		rml += qx
esqx:

		Dim qy As Double
		Dim vy As G3dVettore = New G3dVettore(0, m_Ny, 0)
		qy = d.ProdVett(vy) * dir
		If segnneg AndAlso qy < 0 Then
			'rimangono i nagativi
		ElseIf Not segnneg AndAlso qy > 0 Then
			'rimangono i positivi
		Else
			GoTo esqy
		End If
		rml += qy
esqy:

		Dim qz As Double
		Dim vz As G3dVettore = New G3dVettore(0, 0, m_Nz)
		qz = d.ProdVett(vz) * dir
		If segnneg AndAlso qz < 0 Then
			'rimangono i nagativi
		ElseIf Not segnneg AndAlso qz > 0 Then
			'rimangono i positivi
		Else
			GoTo esqz
		End If
		rml += qz

esqz:

		Return rml
	End Function

	''' <summary>
	''' Somma
	''' </summary>
	''' <param name="a"></param>
	''' <param name="b"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Operator +(ByVal a As SdcSestettoSol, ByVal b As SdcSestettoSol) As SdcSestettoSol
		' Both operands must refer to the same point, because the moments are added without
		' transport. A Nothing operand throws NullReferenceException.
		Return New SdcSestettoSol(a.NorX + b.NorX, a.NorY + b.NorY, a.NorZ + b.NorZ, a.MomX + b.MomX, a.MomY + b.MomY, a.MomZ + b.MomZ)
	End Operator

	''' <summary>
	''' Differenza
	''' </summary>
	''' <param name="a"></param>
	''' <param name="b"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Operator -(ByVal a As SdcSestettoSol, ByVal b As SdcSestettoSol) As SdcSestettoSol
		' Same rule as the sum: both operands must refer to the same point, and the moments are
		' not transported.
		Return New SdcSestettoSol(a.NorX - b.NorX, a.NorY - b.NorY, a.NorZ - b.NorZ, a.MomX - b.MomX, a.MomY - b.MomY, a.MomZ - b.MomZ)
	End Operator

	' copia
	Private Function CloneObj() As Object Implements ICloneable.Clone
		Return Clone()
	End Function

	''' <summary>
	''' Restituisce una copia di questo <see cref="SdcSestettoSol">SdcSestettoSol</see>
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function Clone() As SdcSestettoSol
		' A shallow copy is a full copy here, because every field is a Double.
		Return DirectCast(MemberwiseClone(), SdcSestettoSol)
	End Function
	''' <summary>
	''' Esegue il confronto tra due istanze di questa classe
	''' </summary>
	''' <param name="obj"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function Equals(ByVal obj As Object) As Boolean
		'se il tipo non è questo ==> errore
		If obj Is Nothing Then Return False
		If Not TypeOf (obj) Is SdcSestettoSol Then Return False

		Dim o As SdcSestettoSol = DirectCast(obj, SdcSestettoSol)

		' Components are compared exactly, with no tolerance. A NaN component makes an instance
		' unequal even to itself.
		If m_Nx <> o.m_Nx Then Return False
		If m_Ny <> o.m_Ny Then Return False
		If m_Nz <> o.m_Nz Then Return False
		If m_Mx <> o.m_Mx Then Return False
		If m_My <> o.m_My Then Return False
		If m_Mz <> o.m_Mz Then Return False

		Return True

	End Function

	''' <summary>
	''' Confronta due istanze
	''' </summary>
	''' <param name="a"></param>
	''' <param name="b"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Operator =(ByVal a As SdcSestettoSol, ByVal b As SdcSestettoSol) As Boolean
		' A Nothing left operand equals only a Nothing right operand, and <> then gives False.
		If a Is Nothing Then Return b Is Nothing

		Return a.Equals(b)
	End Operator
	''' <summary>
	''' Confronta due istanze
	''' </summary>
	''' <param name="a"></param>
	''' <param name="b"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Operator <>(ByVal a As SdcSestettoSol, ByVal b As SdcSestettoSol) As Boolean
		Return Not (a = b)
	End Operator

	''' <summary>
	''' Trasforma in XML
	''' </summary>
	''' <remarks></remarks>
	Public Sub ConvertiInXml(ByVal wrt As Xml.XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml

		' XmlConvert writes culture-independent text, so the output does not depend on regional
		' settings.
		wrt.WriteStartElement("SdcSestettoSol", ns_uri)
		' ConvertiDaXml expects versione as the first attribute, so it must stay written before
		' the components.
		wrt.WriteAttributeString("versione", ns_uri, "1.0")
		wrt.WriteAttributeString("Nx", ns_uri, XmlConvert.ToString(m_Nx))
		wrt.WriteAttributeString("Ny", ns_uri, XmlConvert.ToString(m_Ny))
		wrt.WriteAttributeString("Nz", ns_uri, XmlConvert.ToString(m_Nz))
		wrt.WriteAttributeString("Mx", ns_uri, XmlConvert.ToString(m_Mx))
		wrt.WriteAttributeString("My", ns_uri, XmlConvert.ToString(m_My))
		wrt.WriteAttributeString("Mz", ns_uri, XmlConvert.ToString(m_Mz))


		wrt.WriteEndElement()
	End Sub
	''' <summary>
	''' Legge da XML
	''' </summary>
	''' <param name="rdr"></param>
	''' <remarks></remarks>
	Public Sub ConvertiDaXml(ByVal rdr As Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml

		If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> "SdcSestettoSol" Then Throw New ErrXmlConvNomeElementoException("SdcSestettoSol", rdr.LocalName)
		If rdr.MoveToFirstAttribute = False OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("SdcSestettoSol", "versione")
		If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("SdcSestettoSol", rdr.Value)

		' Components may come in any order. Unknown attributes are ignored, and a missing one
		' keeps the value this instance already had. Only LocalName is checked, not the namespace.
		Do While rdr.MoveToNextAttribute
			Select Case rdr.LocalName
				Case "Nx"
					m_Nx = XmlConvert.ToDouble(rdr.Value)
				Case "Ny"
					m_Ny = XmlConvert.ToDouble(rdr.Value)
				Case "Nz"
					m_Nz = XmlConvert.ToDouble(rdr.Value)
				Case "Mx"
					m_Mx = XmlConvert.ToDouble(rdr.Value)
				Case "My"
					m_My = XmlConvert.ToDouble(rdr.Value)
				Case "Mz"
					m_Mz = XmlConvert.ToDouble(rdr.Value)
			End Select
		Loop

		rdr.Skip()

	End Sub
	''' <summary>
	''' Restituisce il nome dell'elemento XML che rappresenta questa istanza
	''' </summary>
	''' <param name="ns_prefix"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overloads Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
		If String.IsNullOrEmpty(ns_prefix) Then Return "SdcSestettoSol"

		Return ns_prefix & ":" & "SdcSestettoSol"
	End Function


	'interfaccia Icomparer
	Public Class ConfrontaPerNxCres
		Implements IComparer
		Implements Generic.IComparer(Of SdcSestettoSol)

		''' <summary>
		''' Nothing sorts first only in this overload. The typed overload below reads fields of both
		''' arguments, so a Nothing passed there throws NullReferenceException.
		''' </summary>
		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

			'gestisce i valori Nothing
			If x Is Nothing AndAlso y Is Nothing Then Return 0
			If x Is Nothing Then Return -1
			If y Is Nothing Then Return 1

			' An argument of another type makes DirectCast throw InvalidCastException.
			Dim xx As SdcSestettoSol = DirectCast(x, SdcSestettoSol)
			Dim yy As SdcSestettoSol = DirectCast(y, SdcSestettoSol)
			Return Me.Compare(xx, yy)
		End Function

		Public Function Compare(ByVal x As SdcSestettoSol, ByVal y As SdcSestettoSol) As Integer Implements Generic.IComparer(Of SdcSestettoSol).Compare

			' Equal values, and any pair involving a NaN, return 0.
			If x.m_Nx < y.m_Nx Then
				Return -1
			ElseIf x.m_Nx > y.m_Nx Then
				Return +1
			Else
				Return 0
			End If
		End Function
	End Class

	''' <summary>
	''' Confronto per coordinata Y coordinate sestetto crescenti
	''' </summary>
	''' <remarks></remarks>
	Public Class ConfrontaPerNyCres
		Implements IComparer
		Implements Generic.IComparer(Of SdcSestettoSol)

		''' <summary>
		''' Same Nothing handling and tie rules as ConfrontaPerNxCres, applied to Ny; the classes
		''' below repeat the pattern for the other components.
		''' </summary>
		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

			'gestisce i valori Nothing
			If x Is Nothing AndAlso y Is Nothing Then Return 0
			If x Is Nothing Then Return -1
			If y Is Nothing Then Return 1

			Dim xx As SdcSestettoSol = DirectCast(x, SdcSestettoSol)
			Dim yy As SdcSestettoSol = DirectCast(y, SdcSestettoSol)
			Return Me.Compare(xx, yy)
		End Function

		Public Function Compare(ByVal x As SdcSestettoSol, ByVal y As SdcSestettoSol) As Integer Implements Generic.IComparer(Of SdcSestettoSol).Compare

			If x.m_Ny < y.m_Ny Then
				Return -1
			ElseIf x.m_Ny > y.m_Ny Then
				Return +1
			Else
				Return 0
			End If
		End Function
	End Class

	''' <summary>
	''' Confronto per coordinata Z coordinate sestetto crescenti
	''' </summary>
	''' <remarks></remarks>
	Public Class ConfrontaPerNzCres
		Implements IComparer
		Implements Generic.IComparer(Of SdcSestettoSol)

		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

			'gestisce i valori Nothing
			If x Is Nothing AndAlso y Is Nothing Then Return 0
			If x Is Nothing Then Return -1
			If y Is Nothing Then Return 1

			Dim xx As SdcSestettoSol = DirectCast(x, SdcSestettoSol)
			Dim yy As SdcSestettoSol = DirectCast(y, SdcSestettoSol)
			Return Me.Compare(xx, yy)
		End Function

		Public Function Compare(ByVal x As SdcSestettoSol, ByVal y As SdcSestettoSol) As Integer Implements Generic.IComparer(Of SdcSestettoSol).Compare

			If x.m_Nz < y.m_Nz Then
				Return -1
			ElseIf x.m_Nz > y.m_Nz Then
				Return +1
			Else
				Return 0
			End If
		End Function
	End Class

	''' <summary>
	''' Confronto per coordinata mx crescente
	''' </summary>
	''' <remarks></remarks>
	Public Class ConfrontaPerMxCres
		Implements IComparer
		Implements Generic.IComparer(Of SdcSestettoSol)

		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

			'gestisce i valori Nothing
			If x Is Nothing AndAlso y Is Nothing Then Return 0
			If x Is Nothing Then Return -1
			If y Is Nothing Then Return 1

			Dim xx As SdcSestettoSol = DirectCast(x, SdcSestettoSol)
			Dim yy As SdcSestettoSol = DirectCast(y, SdcSestettoSol)
			Return Me.Compare(xx, yy)
		End Function

		Public Function Compare(ByVal x As SdcSestettoSol, ByVal y As SdcSestettoSol) As Integer Implements Generic.IComparer(Of SdcSestettoSol).Compare

			If x.m_Mx < y.m_Mx Then
				Return -1
			ElseIf x.m_Mx > y.m_Mx Then
				Return +1
			Else
				Return 0
			End If
		End Function
	End Class

	''' <summary>
	''' Confronto per coordinata my crescente
	''' </summary>
	''' <remarks></remarks>
	Public Class ConfrontaPerMyCres
		Implements IComparer
		Implements Generic.IComparer(Of SdcSestettoSol)

		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

			'gestisce i valori Nothing
			If x Is Nothing AndAlso y Is Nothing Then Return 0
			If x Is Nothing Then Return -1
			If y Is Nothing Then Return 1

			Dim xx As SdcSestettoSol = DirectCast(x, SdcSestettoSol)
			Dim yy As SdcSestettoSol = DirectCast(y, SdcSestettoSol)
			Return Me.Compare(xx, yy)
		End Function

		Public Function Compare(ByVal x As SdcSestettoSol, ByVal y As SdcSestettoSol) As Integer Implements Generic.IComparer(Of SdcSestettoSol).Compare

			If x.m_My < y.m_My Then
				Return -1
			ElseIf x.m_My > y.m_My Then
				Return +1
			Else
				Return 0
			End If
		End Function
	End Class

	''' <summary>
	''' Confronto per coordinata mz crescente
	''' </summary>
	''' <remarks></remarks>
	Public Class ConfrontaPerMzCres
		Implements IComparer
		Implements Generic.IComparer(Of SdcSestettoSol)

		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

			'gestisce i valori Nothing
			If x Is Nothing AndAlso y Is Nothing Then Return 0
			If x Is Nothing Then Return -1
			If y Is Nothing Then Return 1

			Dim xx As SdcSestettoSol = DirectCast(x, SdcSestettoSol)
			Dim yy As SdcSestettoSol = DirectCast(y, SdcSestettoSol)
			Return Me.Compare(xx, yy)
		End Function

		Public Function Compare(ByVal x As SdcSestettoSol, ByVal y As SdcSestettoSol) As Integer Implements Generic.IComparer(Of SdcSestettoSol).Compare

			If x.m_Mz < y.m_Mz Then
				Return -1
			ElseIf x.m_Mz > y.m_Mz Then
				Return +1
			Else
				Return 0
			End If
		End Function
	End Class


	'
	' Variabili membro
	'
	Private m_Nx As Double
	Private m_Ny As Double
	Private m_Nz As Double
	Private m_Mx As Double
	Private m_My As Double
	Private m_Mz As Double

End Class
