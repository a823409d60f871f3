Option Explicit On
Option Infer Off


''' <summary>
''' The module holds no state: every routine works only on its arguments and ByRef outputs, in the
''' units given in the parameter notes.
''' </summary>
Public Module Sdc

#Region "--- Omogenizzazione di una sezione ---"
    ''' <summary>Omogenizzazione delle aree di ferro rispetto a un compensazione delle aree di ferro rispetto ad una delle sezioni ideali sempre a favore di sicurezza</summary>
    ''' <param name="cret">Centroide della sezione che viene omogenizzata (m)</param>
    ''' <param name="basx">Base della sezione rettangolare da omogenizzare (m)</param>
    ''' <param name="alty">Altezza della sezione rettangolare da omogenizzare (m)</param>
    ''' <param name="afer">Aree di Ferro</param>
    ''' <param name="nomog">Coefficente di omogenizzazione delle aree di ferro</param>
    ''' <param name="pc">Punto rispetto al quale determinare l'eventuale eccentricità delle aree di ferro rispetto alla sezione precedente</param>
    ''' <param name="Ao">Nuova area della sezione omogenizzata (m²)</param>
    ''' <param name="Sxo">Nuovo momento statico della sezione omogenizzata attorno alla X rispetto al punto pc (m³)</param>
    ''' <param name="Jxo">Nuovo momento di inerzia della sezione omogenizzata attorno alla X rispetto al punto pc (m^4)</param>
    ''' <remarks>Serve a determinare area, momento statico e momento di inerzia relativo ad una sezione completa al netto di aree di ferro,
    ''' di cui sono noti il luogo stesso delle aree di ferro e il momento statico e il momento di inerzia della sola matrice
    ''' </remarks>
    Public Sub OmogenizzaSezRettaX(cret As G2dPunto, ByVal basx As Double, ByVal alty As Double,
                                   afer As SdcInsAreeFerri, nomog As Double, pc As G2dPunto,
                                   ByRef Ao As Double, ByRef Sxo As Double, ByRef Jxo As Double)

        ' The rectangle terms below are added with += onto what MomentiX leaves in Ao, Sxo and
        ' Jxo, so this call has to come first.
        afer.MomentiX(pc, Ao, Sxo, Jxo, nomog)

        Ao += basx * alty
        ' Static moment of the rectangle about pc: area times the offset of its centroid from pc.
        Sxo += basx * alty * (cret.y - pc.y)
        ' Parallel-axis rule: own inertia b * h^3 / 12 plus area times distance squared. Example:
        ' basx 0.3, alty 0.5 and a centroid 0.1 above pc give 0.003125 + 0.0015 = 0.004625 m^4.
        Jxo += basx * alty * alty * alty / 12 + basx * alty * (cret.y - pc.y) * (cret.y - pc.y)

    End Sub

    ''' <summary>
    ''' Same as OmogenizzaSezRettaX, but about the Y direction: basx is the side along X, so it is
    ''' cubed in the own inertia, and x offsets are used.
    ''' </summary>
    Public Sub OmogenizzaSezRettaY(cret As G2dPunto, ByVal basx As Double, ByVal alty As Double,
                                   afer As SdcInsAreeFerri, nomog As Double, pc As G2dPunto,
                                   ByRef Ao As Double, ByRef Syo As Double, ByRef Jyo As Double)

        ' As in the X version, the rectangle terms add onto the values MomentiY leaves, so this
        ' call must stay first.
        afer.MomentiY(pc, Ao, Syo, Jyo, nomog)

        Ao += alty * basx
        Syo += alty * basx * (cret.x - pc.x)
        Jyo += alty * basx * basx * basx / 12 + alty * basx * (cret.x - pc.x) * (cret.x - pc.x)

    End Sub

    ''' <summary>Omogenizzazione delle aree di ferro rispetto a una sezione rettangolare </summary>
    ''' <param name="cret">Centroide della sezione che viene omogenizzata (m)</param>
    ''' <param name="basx">Base della sezione rettangolare da omogenizzare (m)</param>
    ''' <param name="alty">Altezza della sezione rettangolare da omogenizzare (m)</param>
    ''' <param name="afer">Aree di Ferro</param>
    ''' <param name="nomog">Coefficente di omogenizzazione delle aree di ferro</param>
    ''' <param name="pc">Punto rispetto al quale determinare l'eventuale eccentricità delle aree di ferro rispetto alla sezione precedente</param>
    ''' <param name="Ao">Nuova area della sezione omogenizzata (m²)</param>
    ''' <param name="Sxo">Nuovo momento statico della sezione omogenizzata attorno alla X rispetto al punto pc (m³)</param>
    ''' <param name="Syo">Nuovo momento statico della sezione omogenizzata attorno alla Y rispetto al punto pc (m³)</param>
    ''' <param name="Jxo">Nuovo momento di inerzia della sezione omogenizzata attorno alla X rispetto al punto pc (m^4)</param>
    ''' <param name="Jyo">Nuovo momento di inerzia della sezione omogenizzata attorno alla Y rispetto al punto pc (m^4)</param>
    ''' <param name="Jxyo">Nuovo prodotto di inerzia della sezione omogenizzata rispetto al punto pc (m^4)</param>
    ''' <remarks>Serve a determinare area, momenti statici e momenti di inerzia relativo ad una sezione completa al netto di aree di ferro,
    ''' di cui sono noti il luogo stesso delle aree di ferro e i momenti statici e i momenti di inerzia della sola matrice</remarks>
    Public Sub OmogenizzaSezRettaTot(cret As G2dPunto, ByVal basx As Double, ByVal alty As Double,
                                     afer As SdcInsAreeFerri, nomog As Double, pc As G2dPunto,
                                     ByRef Ao As Double, ByRef Sxo As Double, ByRef Syo As Double,
                                     ByRef Jxo As Double, ByRef Jyo As Double, ByRef Jxyo As Double)

        ' MomentiTot fills all six values before the rectangle adds onto them, so the order
        ' matters here too.
        afer.MomentiTot(pc, Ao, Sxo, Syo, Jxo, Jyo, Jxyo, nomog)

        Ao += basx * alty
        Sxo += basx * alty * (cret.y - pc.y)
        Syo += basx * alty * (cret.x - pc.x)
        Jxo += basx * alty * alty * alty / 12 + basx * alty * (cret.y - pc.y) * (cret.y - pc.y)
        Jyo += alty * basx * basx * basx / 12 + alty * basx * (cret.x - pc.x) * (cret.x - pc.x)
        ' A rectangle's product of inertia about its own centroid is zero by symmetry, so only the
        ' transport term remains.
        Jxyo += basx * alty * (cret.x - pc.x) * (cret.y - pc.y)

    End Sub
#End Region

#Region "--- Calcolo delle tensioni fittizie --- CONGLOMERATO + FERRO ---"

    ''' <summary>Calcolo degli sforzi normali massimi in una sezione rettangolare (a T o L) parzializzata con distribuzione triangolare</summary>
    ''' <param name="B">Larghezza del conglomerato nell'unico tratto non parzializzato (m)</param>
    ''' <param name="H">Altezza della sezione (m)</param>
    ''' <param name="N">Componente verticale della risultante dei carichi esterni agenti un lato della sezione o su quella intera (N)</param>
    ''' <param name="M">Momento flettente elastico agente su un lato della sezione o su quella intera (N m)</param>
    ''' <param name="yinf">Coordinata del bordo inferiore della sezione di calcolo (m)</param>
    ''' <param name="sinf">Sforzo normale di compressione sul bordo inferiore della sezione di calcolo (Pa)</param>
    ''' <param name="ysup">Coordinata del bordo superiore della sezione di calcolo (m)</param>
    ''' <param name="ssup">Sforzo normale di compressione sul bordo superiore della sezione di calcolo (Pa)</param>
    ''' <returns>>True: calcolo eseguito correttamente - False: calcolo non eseguito per errore nei parametri o per condizioni fisiche non compatibili</returns>
    ''' <remarks></remarks>
    Public Function CalcolaSigmaSezRettaParz(ByVal B As Double, ByVal H As Double,
                                             ByVal N As Double, ByVal M As Double,
                                             ByRef yinf As Double, ByRef sinf As Double,
                                             ByRef ysup As Double, ByRef ssup As Double) As Boolean
        Dim a As Double

        ' Outputs are zeroed first so that a False return leaves them at zero.
        yinf = 0 : sinf = 0 : ysup = 0 : ssup = 0
        ' Only a compressive resultant is accepted, and compression is negative here. The stresses
        ' below carry the sign of N, so compressed fibres come out negative.
        If N >= 0 Then Return False

        ' a is the eccentricity of N from mid-height. M = 0 gives a = 0 and the uniform case
        ' below.
        a = Math.Abs(M / N)
        ' Double.Epsilon is the smallest positive subnormal Double (about 4.9E-324), not a
        ' rounding tolerance. So this test, and the others like it in this module, acts as an
        ' exact "<= 0" check. When H/2 - a is not positive the resultant lies on or beyond the
        ' edge, no compressed-only triangle can balance it, and the call fails.
        If (H / 2 - a <= Double.Epsilon) Then Return False

        ' Beyond H/6 the resultant leaves the central core of the rectangle, and the linear
        ' formula would put tension on one edge, so the section is partialised with a triangular
        ' block. Example: H 0.6, B 0.3, N -100000 and M 20000 give a = 0.2 > 0.1, a compressed
        ' depth of 3 * (0.3 - 0.2) = 0.3 m and a peak of about -2.22E6 Pa.
        If a > H / 6 Then
            'asse neutro internno
            If M >= 0 Then
                ' The triangle's resultant lies one third of its depth from the compressed edge
                ' and must coincide with N. So the depth is 3 * (H/2 - a) and the peak stress is 2
                ' * N / (B * depth).
                ssup = 2 * N / (3 * B * (H / 2 - a))
                sinf = 0
                ysup = H / 2
                ' In this branch yinf marks the neutral axis, not the bottom edge.
                yinf = H / 2 - 3 * (H / 2 - a)
            Else
                ssup = 0
                sinf = 2 * N / (3 * B * (H / 2 - a))
                ' In this branch ysup marks the neutral axis, not the top edge.
                ysup = -H / 2 + 3 * (H / 2 - a)
                yinf = -H / 2
            End If
        Else
            'Asse neutro esterno
            ssup = N / (B * H) - 6 * M / (B * H * H)
            ' Inside the core the whole section stays compressed. Example: H 0.6, B 0.3, N -100000
            ' and M 5000 give -833333 Pa at the top and -277778 Pa at the bottom.
            sinf = N / (B * H) + 6 * M / (B * H * H)
            ysup = H / 2
            yinf = -H / 2
        End If

        Return True
    End Function

    ''' <summary>Calcolo delle tensioni tangenziali agenti su una feltta longitudinale di conglomerato in una sezione rettangolare (a T o L) parzializzata</summary>
    ''' <param name="basx">Larghezza della sezione attorno a cui calcolare le tau (m)</param>
    ''' <param name="alty">Altezza della sezione rettangolare (m)</param>
    ''' <param name="afer">Aree di ferro contenute nella sezione rettangolare parzializzata</param>
    ''' <param name="nomog">Coefficente di omogenizzazione delle aree di ferro</param>
    ''' <param name="Tag">Forza di taglio parallela all'asse Y della coppia meccanica equivalente esterna alla sezione parzializzata (N)</param>
    ''' <param name="lambdaz">Termine noto della retta dell'asse neutro rispetto ad un SDR posto in x=0 e y=yr (N)</param>
    ''' <param name="mux">Coefficiente angolare dell'asse neutro (1/m)</param>
    ''' <param name="ytau">Coordinata dell'asse rispetto a cui calcolare le tau (m)</param>
    ''' <returns>Tau massima nella sezione (Pa)</returns>
    ''' <remarks>Tau = Tag * S / (J * b)
    ''' Tag = taglio
    ''' S = momento statico della sezione (verticale) posta tra il bordo tesona e l'asse x a cui cercare le tau
    ''' J = momento di inerza della sezione parzializzata omogenizzata attorno a Z
    ''' b = larghezza della sezione fessurata attorno a cui cercare le tau
    ''' </remarks>
    Public Function CalcolaTauSezRettaParz(ByVal basx As Double, ByVal alty As Double, ByVal afer As SdcInsAreeFerri,
                                           ByVal nomog As Double, ByVal Tag As Double,
                                           ByVal lambdaz As Double, ByVal mux As Double, ByVal ytau As Double) As Double
        Dim Ao, Syo, Jyo As Double
        Dim cret, pc As G2dPunto

        'Calcola l'area tesa della sezione
        Dim yrsup, yrinf As Double
        ' Only the compressed strip of the rectangle counts as concrete. When
        ' CalcolaAreaSezRettaParz finds no compressed part, the shear stress is reported as 0.
        If Not CalcolaAreaSezRettaParz(alty, lambdaz, mux, yrsup, yrinf) Then Return 0


        'omogenizza la sezione parzializzata per trovare il punto di taglio nullo
        cret = New G2dPunto(0, 0.5 * (yrsup + yrinf))
        ' With pc at the origin, Syo / Ao below is the ordinate of the homogenised centroid, which
        ' is the neutral axis of the cracked section.
        pc = New G2dPunto(0, 0)
        ' The rectangle passed here is the compressed strip, with height yrsup - yrinf and centre
        ' cret, not the full alty.
        OmogenizzaSezRettaX(cret, basx, yrsup - yrinf, afer, nomog, pc, Ao, Syo, Jyo)
        ' This guards the division by Ao. Given the exact-zero meaning of Double.Epsilon, it
        ' rejects only a zero or negative area.
        If Ao <= Double.Epsilon Then Return 0
        Dim yt As New G2dPunto(0, Syo / Ao)

        'determina il momento statico della sezione posta verso il bordo inferiore
        If ytau >= yrsup Then
            ' When ytau is at or above the top of the compressed strip, no concrete lies beyond
            ' the cut.
            Syo = 0 'la sezione sta dietro a ytau
        ElseIf ytau > yrinf Then
            ' Partial strip from ytau up to yrsup: area (yrsup - ytau) * basx, centroid at the
            ' midpoint, moment taken about yt.
            Syo = (yrsup - ytau) * basx * (0.5 * (yrsup + ytau) - yt.y)
        Else
            ' A cut below the strip leaves the whole compressed strip beyond it.
            Syo = (yrsup - yrinf) * basx * (cret.y - yt.y)
        End If

        'calcola il contributo delle barre
        Dim jj As Integer
        For jj = 0 To afer.Numero - 1
            ' Bars at or above the cut add their homogenised area nomog * Area, whether they lie
            ' in the compressed strip or not.
            If afer(jj).Y >= ytau Then
                Syo += afer(jj).Area * nomog * (afer(jj).Y - yt.y)
            End If
        Next
        ' The Jyo left by OmogenizzaSezRettaX is taken about y = 0, the point pc, so it is rebuilt
        ' here about the centroid yt. Reusing the earlier value would overstate J by Ao * yt.y
        ' squared.
        Jyo = basx * (yrsup - yrinf) * (yrsup - yrinf) * (yrsup - yrinf) / 12 + basx * (yrsup - yrinf) * (cret.y - yt.y) * (cret.y - yt.y)
        For jj = 0 To afer.Numero - 1
            ' Every bar enters the inertia, including bars outside the compressed strip, since the
            ' cracked section keeps all the steel.
            Jyo += (afer(jj).Area * nomog) * (afer(jj).Y - yt.y) * (afer(jj).Y - yt.y)
        Next

        ' Jourawski formula Tag * S / (b * J). basx and Jyo must be non-zero for a finite result.
        Return Tag * Syo / (basx * Jyo)


    End Function

    ''' <summary>Calcolo della massima tau in una striscia di larghezza b in una sezione rettangolare (a T o L) parzializzata</summary>
    ''' <param name="basx">Larghezza della sezione attorno a cui calcolare le tau (m)</param>
    ''' <param name="alty">Altezza della sezione rettangolare (m)</param>
    ''' <param name="afer">Aree di ferro contenute nella sezione rettangolare parzializzata</param>
    ''' <param name="nomog">Coefficente di omogenizzazione delle aree di ferro</param>
    ''' <param name="Tag">Forza di taglio parallela all'asse Y della coppia meccanica equivalente esterna alla sezione parzializzata (N)</param>
    ''' <param name="lambdaz">Termine noto della retta dell'asse neutro rispetto ad un SDR posto in x=0 e y=yr (N)</param>
    ''' <param name="mux">Coefficiente angolare dell'asse neutro (1/m)</param>
    ''' <returns>Tau max nella sezione (Pa)</returns>
    ''' <remarks>Tau = Tag * S / (J * b)
    ''' Tag = taglio
    ''' S = momento statico della sezione (verticale) posta tra il bordo tesona e l'asse x a cui cercare le tau
    ''' J = momento di inerzia della sezione parzializzata omogenizzata attorno a Z
    ''' b = larghezza della sezione fessurata attorno a cui cercare le tau
    ''' </remarks>
    Public Function CalcolaTauMaxSezRettaParz(ByVal basx As Double, ByVal alty As Double, ByVal afer As SdcInsAreeFerri,
                                              ByVal nomog As Double, ByVal Tag As Double,
                                              ByVal lambdaz As Double, ByVal mux As Double) As Double
        Dim Ao, Syo, Jyo As Double
        Dim cret, pc As G2dPunto

        'Calcola l'area tesa della sezione
        Dim yrsup, yrinf As Double
        If Not CalcolaAreaSezRettaParz(alty, lambdaz, mux, yrsup, yrinf) Then Return 0


        'omogenizza la sezione parzializzata per trovare il punto di taglio nullo
        cret = New G2dPunto(0, 0.5 * (yrsup + yrinf))
        pc = New G2dPunto(0, 0)
        OmogenizzaSezRettaX(cret, basx, yrsup - yrinf, afer, nomog, pc, Ao, Syo, Jyo)
        ' Same guard as in CalcolaTauSezRettaParz. The centroid is computed here only to place the
        ' cut.
        If Ao <= Double.Epsilon Then Return 0
        Dim yt As New G2dPunto(0, Syo / Ao)

        ' The cut is placed at the homogenised centroid. There the static moment of the part
        ' beyond the cut, and so the shear stress, reaches its largest value. The section
        ' properties are computed a second time inside the call.
        Return CalcolaTauSezRettaParz(basx, alty, afer, nomog, Tag, lambdaz, mux, yt.y)

    End Function


#Region "--- Gestione asse neutro rettangolo a T o L ---"

    ''' <summary>Determina le coordinate Y-Inf e Y-Sup di una sezione a T o L parzializzata</summary>
    ''' <param name="alty">Altezza totale della sezione (in caso di L parzializzata si intende l'altezza parzializzata, mentre più in generale la ety della sezione) (m)</param>
    ''' <param name="lambdaz">Termine noto della retta dell'asse neutro rispetto ad un SDR posto in x=0 e y=yr (N)</param>
    ''' <param name="mux">Coefficiente angolare dell'asse neutro (1/m)</param>
    ''' <param name="yrsup">Coordinata Y del bordo superiore (tratto parzializzato) del rettangolo (m)</param>
    ''' <param name="yrinf">Coordinata Y del bordo inferiore (tratto parzializzato) del rettangolo (m)</param>
    ''' <returns>True se il calcolo ha avuto successo, False altrimenti</returns>
    ''' <remarks></remarks>
    Private Function CalcolaAreaSezRettaParz(ByVal alty As Double, ByVal lambdaz As Double, ByVal mux As Double, ByRef yrsup As Double, ByRef yrinf As Double) As Boolean
        Dim uu As Double

        ' Outputs start at zero, so a False return leaves an empty strip.
        yrsup = 0 : yrinf = 0


        ' Strain is taken as lambdaz - mux * y with compression negative, matching the reaction
        ' routines below. With mux zero the strain is lambdaz everywhere, so the strip is either
        ' fully compressed or empty.
        If Math.Abs(mux) <= Double.Epsilon Then
            'la parete è orizzontale
            If lambdaz >= 0 Then Return False
            'ok, è tutta compressa
            yrsup = 0.5 * alty : yrinf = -0.5 * alty
        Else
            ' uu is the ordinate where lambdaz - mux * y is zero, measured from the rectangle's
            ' mid-height.
            uu = lambdaz / mux
            ' For mux > 0 the strain falls as y grows, so the compressed side is y > uu and the
            ' strip runs from uu up to the top edge.
            If mux > 0 Then
                If uu >= 0.5 * alty Then
                    'la parete è tutta zona tesa
                    Return False
                ElseIf uu <= -0.5 * alty Then
                    'la parete è tutta zona compressa
                    yrsup = 0.5 * alty : yrinf = -0.5 * alty
                Else
                    ' Example: alty 0.5, lambdaz 0.001 and mux 0.01 give uu = 0.1, so the
                    ' compressed strip runs from 0.1 to 0.25.
                    yrsup = 0.5 * alty : yrinf = uu
                End If
            Else
                'la parete è tutta zona tesa
                If uu <= -0.5 * alty Then Return False
                If uu >= 0.5 * alty Then
                    'la parete è tutta zona compressa
                    yrsup = 0.5 * alty : yrinf = -0.5 * alty
                Else
                    ' For mux < 0 the compressed side is y < uu, so the strip runs from the bottom
                    ' edge up to uu.
                    yrsup = uu : yrinf = -0.5 * alty
                End If
            End If
        End If

        Return True
    End Function

#End Region

#End Region

#Region "--- Profondità dell'asse neutro rettangolo parzializzata ---"


    ''' <summary>Calcola la distanza dell'asse neutro di una sezione a T o L parzializzata da un SDR posto in y=yr attorno a cui si esegue la rotazione</summary>
    ''' <param name="lambdaz">Termine noto della retta dell'asse neutro rispetto ad un SDR posto in x=0 e y=yr</param>
    ''' <param name="mux">Coefficiente angolare dell'asse neutro</param>
    ''' <returns>Distanza dell'asse neutro di una sezione a T o L parzializzata da un SDR posto in y=yr attorno a cui si esegue la rotazione (m)</returns>
    ''' <remarks></remarks>
    Public Function DistanzaAsseNeutro(lambdaz As Double, mux As Double) As Double
        Dim uu As Double

        ' A horizontal axis (mux zero) has no finite crossing, so PositiveInfinity is returned
        ' whatever the sign of lambdaz. Callers must read lambdaz to tell a compressed section
        ' from a tensioned one.
        If Math.Abs(mux) <= Double.Epsilon Then
            uu = Double.PositiveInfinity
        Else
            ' Ordinate where lambdaz - mux * y = 0. For example, lambdaz 0.002 and mux 0.01 give
            ' 0.2 m.
            uu = lambdaz / mux
        End If

        Return uu
    End Function

    ''' <summary>Distanza dell'asse deformabile dall'origine</summary>
    ''' <param name="eps">Traslazione relativa dell'asse deformabile rispetto all'asse indeformabile ()</param>
    ''' <param name="lambdaz">Distanza dal SDR dell'asse deformabile rispetto al cdg (m)</param>
    ''' <param name="mux">Inclinazione dell'asse deformabile ()</param>
    ''' <returns>Distanza dell'asse deformabile dall'origine (m)</returns>
    ''' <remarks></remarks>
    Public Function DistanzaAsseDefo(eps As Double, lambdaz As Double, mux As Double) As Double
        Dim uu As Double

        If Math.Abs(mux) <= Double.Epsilon Then
            uu = Double.PositiveInfinity
        Else
            ' Ordinate where the strain equals eps rather than zero. eps = 0 gives the same value
            ' as DistanzaAsseNeutro.
            uu = (lambdaz - eps) / mux
        End If

        Return uu
    End Function

#End Region

#Region "--- Tensioni in sezioni circolari ---"

#Region "--- Tensioni fittizie totali elastiche in sezione circolare ---"

    ''' <summary>Tensioni fittizie totali elastiche in una sezione circolare</summary>
    ''' <param name="d">Diametro della sezione circolare (m)</param>
    ''' <param name="xpc">Coordinata X del punto di applicazione della risultante dei carichi esterni agenti sulla sezione circolare (m)</param>
    ''' <param name="ypc">Coordinata Y del punto di applicazione della risultante dei carichi esterni agenti sulla sezione circolare (m)</param>
    ''' <param name="Norz">Componente normale della risultante dei carichi esterni agenti sulla sezione circolare (N)</param>
    ''' <param name="Momx">Componente del momento attorno a X della risultante dei carichi esterni agenti sulla sezione circolare (N*m)</param>
    ''' <param name="Momy">Componente del momento attorno a Y della risultante dei carichi esterni agenti sulla sezione circolare (N*m)</param>
    ''' <param name="Tagx">Componente parallela a X della risultante dei carichi esterni agenti sulla sezione circolare (N)</param>
    ''' <param name="Tagy">Componente parallela a Y della risultante dei carichi esterni agenti sulla sezione circolare (N)</param>
    ''' <param name="Momz">Componente parallela a Z della risultante dei carichi esterni agenti sulla sezione circolare (N*m)</param>
    ''' <param name="sigz">Tensione normale in direzione parallela a Z prodotta dai carichi esterni agenti sulla sezione circolare (Pa)</param>
    ''' <param name="tau">Tensione tangenziale giacente nel piano XY prodotta dai carichi esterni agenti sulla sezione circolare (Pa)</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub CalcolaTauSigSezCircolare(ByVal d As Double, xpc As Double, ypc As Double,
                                         Norz As Double, Momx As Double, Momy As Double,
                                         Tagx As Double, Tagy As Double, Momz As Double,
                                         ByRef sigz As Double, ByRef tau As Double)
        Dim Ap, NormTag, DisSig, Jp As Double

        sigz = 0 : tau = 0
        ' A non-positive diameter leaves both outputs at zero.
        If d <= 0 Then Return


        'calcola i valori delle grandezze geometriche
        Ap = G2d.AreaCerchio(d)
        Jp = G2d.MomJCerchio(d)

        'sforzo normale + flessione attorno a X e Y
        sigz += Norz / Ap
        ' Both bending terms use (xpc, ypc) as the fibre position measured from the centre. The
        ' symmetry of the circle lets both share the same Jp.
        sigz -= ypc * Momx / Jp
        sigz -= xpc * Momy / Jp


        'Componente tensionale dovuta al taglio
        Dim vers As New G2dVettore(Tagx, -Tagy) 'verso di Tau (rispetto alla coppia meccanica il verso è opposto a Tag)
        ' With both shear components zero, vers is the zero vector, and the shear term drops out
        ' of the vector sum at the end.
        NormTag = vers.Modulo
        If NormTag > 0 Then
            ' Normalised to a unit vector so that the projection below is a plain distance.
            vers = vers * (1 / NormTag) 'versore di Tag (rispetto a Tax e Tay è opposto!)
            Dim pc As New G2dVettore(xpc, ypc)
            ' DisSig is dimensionless: the signed distance of the fibre along the shear direction,
            ' divided by d. Example: a fibre 0.1 m along vers on a 0.4 m circle gives -0.25.
            DisSig = -(pc * vers) / d 'distanza dell'asse neutro dal centro di raffinamento del cerchio lungo il verso di tag in senso positivo
            Dim Sp As Double = G2d.MomSCerchioSez(d, DisSig) 'momento statico del segmento circolare posto dopo l'asse neutro (espresso lungo il verso di d)
            Dim CordCerc As Double = G2d.CordaCerchioSez(d, DisSig) 'corda del cerchio
            Dim tt As Double = 0
            ' A zero chord leaves the shear stress at 0 instead of dividing by zero.
            If CordCerc > 0 Then tt = NormTag * Sp / (CordCerc * Jp) 'tensione tangenziale prodotta dal taglio
            'moltiplica tt per il versore di Tag
            vers = vers * tt
        End If

        'Componente tensionale dovuta alla torsione
        Dim pcp As New G2dVettore(xpc, ypc)
        Dim norp As Double = pcp.Modulo 'distanza punto di applicazione del taglio dal cdg
        ' The torsion term needs a tangential direction built from the radius vector, so it is
        ' skipped at the centre (norp 0). tauM grows linearly with norp, so the torsion stress is
        ' zero there anyway.
        If norp > 0 Then
            pcp = pcp * (1 / norp) 'versore di pcp
            pcp.Ruota90a() 'versore di pc ruotato anti-orario di 90°
            Dim TauO As Double = G2d.MomJpCerchio(d)
            Dim tauM As Double = Momz * norp / TauO 'tensione prodotta dal momento torcente
            'moltiplica tauM per il versore di pcp
            pcp = pcp * tauM
        End If


        'determina il valore della tau totale prodotto dai carichi esterni
        Dim tauTot As G2dVettore = vers + pcp
        ' Shear and torsion are combined as vectors, so they add fully only where they are
        ' parallel. tau is the magnitude of the sum.
        tau = tauTot.Modulo


    End Sub

    ''' <summary>Tensioni fittizie totali elastiche in una sezione circolare</summary>
    ''' <param name="de">Diametro esterno della sezione circolare (m)</param>
    ''' <param name="di">Diametro interno della sezione circolare (m)</param>
    ''' <param name="ypc">Coordinata Y del punto di applicazione della risultante dei carichi esterni agenti sulla sezione circolare (m)</param>
    ''' <param name="Norz">Componente normale della risultante dei carichi esterni agenti sulla sezione circolare (N)</param>
    ''' <param name="Momx">Componente del momento attorno a X della risultante dei carichi esterni agenti sulla sezione circolare (N*m)</param>
    ''' <param name="Tagy">Componente parallela a Y della risultante dei carichi esterni agenti sulla sezione circolare (N)</param>
    ''' <param name="sigz">Tensione normale in direzione parallela a Z prodotta dai carichi esterni agenti sulla sezione circolare (Pa)</param>
    ''' <param name="tau">Tensione tangenziale giacente nel piano XY prodotta dai carichi esterni agenti sulla sezione circolare (Pa)</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub CalcolaTauSigSezCircolareCava(ByVal de As Double, ByVal di As Double, ypc As Double,
                                         Norz As Double, Momx As Double, Tagy As Double,
                                         ByRef sigz As Double, ByRef tau As Double)
        Dim Ap, DisSig, Jp As Double


        sigz = 0 : tau = 0
        If de <= 0 Then Return
        ' A zero inner diameter is rejected, so a solid circle must use CalcolaTauSigSezCircolare.
        If di <= 0 Then Return
        ' The wall must have a positive thickness.
        If de <= di Then Return


        'calcola i valori delle grandezze geometriche
        Ap = G2d.AreaCorona(di, de)
        Jp = G2d.MomJCorona(di, de)

        'sforzo normale + flessione attorno a X
        sigz += Norz / Ap
        sigz -= ypc * Momx / Jp


        'Componente tensionale dovuta al taglio
        If Math.Abs(Tagy) > 0 Then
            ' Dimensionless position of the fibre along Y, divided by the outer diameter. No shear
            ' direction is built here, because only Tagy acts.
            DisSig = ypc / de 'distanza dell'asse neutro dal centro di raffinamento del cerchio lungo il verso di tag in senso positivo
            Dim Sp As Double = G2d.MomSCoronaSez(di, de, DisSig) 'momento statico del segmento circolare posto dopo l'asse neutro (espresso lungo il verso di d)
            ' A cut through the hole crosses two walls of (de - di) / 2 each, so the total width
            ' is de - di.
            Dim CordCerc As Double = de - di 'corda del cerchio
            ' Only the size of Tagy matters, so tau is non-negative and comes from shear alone.
            tau = Math.Abs(Tagy) * Sp / (CordCerc * Jp) 'tensione tangenziale prodotta dal taglio
        End If

    End Sub


    ''' <summary>Tensioni fittizie totali elastiche in una sezione circolare</summary>
    ''' <param name="de">Diametro esterno della sezione circolare (m)</param>
    ''' <param name="di">Diametro interno della sezione circolare (m)</param>
    ''' <param name="xpc">Coordinata X del punto di applicazione della risultante dei carichi esterni agenti sulla sezione circolare (m)</param>
    ''' <param name="ypc">Coordinata Y del punto di applicazione della risultante dei carichi esterni agenti sulla sezione circolare (m)</param>
    ''' <param name="Norz">Componente normale della risultante dei carichi esterni agenti sulla sezione circolare (N)</param>
    ''' <param name="Momx">Componente del momento attorno a X della risultante dei carichi esterni agenti sulla sezione circolare (N*m)</param>
    ''' <param name="Momy">Componente del momento attorno a Y della risultante dei carichi esterni agenti sulla sezione circolare (N*m)</param>
    ''' <param name="Tagx">Componente parallela a X della risultante dei carichi esterni agenti sulla sezione circolare (N)</param>
    ''' <param name="Tagy">Componente parallela a Y della risultante dei carichi esterni agenti sulla sezione circolare (N)</param>
    ''' <param name="Momz">Componente parallela a Z della risultante dei carichi esterni agenti sulla sezione circolare (N*m)</param>
    ''' <param name="sigz">Tensione normale in direzione parallela a Z prodotta dai carichi esterni agenti sulla sezione circolare (Pa)</param>
    ''' <param name="tau">Tensione tangenziale giacente nel piano XY prodotta dai carichi esterni agenti sulla sezione circolare (Pa)</param>
    ''' <remarks>
    ''' </remarks>
    Public Sub CalcolaTauSigSezCircolareCava(ByVal de As Double, ByVal di As Double, xpc As Double, ypc As Double,
                                         Norz As Double, Momx As Double, Momy As Double,
                                         Tagx As Double, Tagy As Double, Momz As Double,
                                         ByRef sigz As Double, ByRef tau As Double)
        Dim Ap, NormTag, DisSig, Jp As Double


        sigz = 0 : tau = 0
        If de <= 0 Then Return
        If di <= 0 Then Return
        ' Same guards as in the other hollow overload: positive diameters and a wall of positive
        ' thickness.
        If de <= di Then Return


        'calcola i valori delle grandezze geometriche
        Ap = G2d.AreaCorona(di, de)
        Jp = G2d.MomJCorona(di, de)

        'sforzo normale + flessione attorno a X e Y
        sigz += Norz / Ap
        sigz -= ypc * Momx / Jp
        sigz -= xpc * Momy / Jp


        'Componente tensionale dovuta al taglio
        Dim vers As New G2dVettore(Tagx, -Tagy) 'verso di Tau (rispetto a Tax e Tay è opposto!)
        NormTag = vers.Modulo
        If NormTag > 0 Then

            vers = vers * (1 / NormTag) 'versore di Tag (rispetto a Tax e Tay è opposto!)
            Dim pc As New G2dVettore(xpc, ypc)
            ' Same dimensionless position as in the solid case, but divided by the outer diameter.
            DisSig = -(pc * vers) / de 'distanza dell'asse neutro dal centro di raffinamento del cerchio lungo il verso di tag in senso positivo
            Dim Sp As Double = G2d.MomSCoronaSez(di, de, DisSig) 'momento statico del segmento circolare posto dopo l'asse neutro (espresso lungo il verso di d)
            Dim CordCerc As Double = de - di 'corda del cerchio
            Dim tt As Double = NormTag * Sp / (CordCerc * Jp) 'tensione tangenziale prodotta dal taglio
            'moltiplica tt per il verso
            Dim ver As New G2dVettore(xpc, ypc)
            ' In a ring the shear flow runs along the wall, so the stress is turned tangential to
            ' the radius through (xpc, ypc). The side of the turn follows the sign of the cross
            ' product with the shear direction.
            If ver.ProdVett(vers) < 0 Then ver.Ruota270a() Else ver.Ruota90a()
            ver.Versore()
            ' The shear magnitude tt is applied along that tangential direction, replacing the
            ' shear direction held in vers.
            vers = ver * tt
        End If

        'Componente tensionale dovuta alla torsione
        Dim pcp As New G2dVettore(xpc, ypc)
        Dim norp As Double = pcp.Modulo 'distanza punto di applicazione del taglio dal cdg
        ' The term is skipped when (xpc, ypc) is the centre, because no tangential direction can
        ' be built from a zero vector.
        If norp > 0 Then
            Dim areaR As Double = G2d.AreaCerchio(0.5 * (di + de))
            Dim ss As Double = 0.5 * (de - di)
            ' Thin-walled tube formula tau = Mt / (2 * A * t). Here A is the value G2d.AreaCerchio
            ' gives for the mean diameter and t is the wall thickness; for example, de 0.5 and di
            ' 0.4 give a mean diameter of 0.45 and t = 0.05. Unlike the solid section, the value
            ' does not grow with the distance from the centre.
            Dim tauM As Double = Momz / (2 * areaR * ss) 'tensione prodotta dal momento torcente
            pcp = pcp * (1 / norp) 'versore di pcp
            pcp.Ruota90a() 'versore di pcp ruotato anti-orario di 90°
            'moltiplica tauM per il versore di pcp
            pcp = pcp * tauM
        End If


        'determina il valore della tau totale prodotto dai carichi esterni
        Dim tauTot As G2dVettore = vers + pcp
        ' The vector sum is formed as in the solid section. tau is its magnitude.
        tau = tauTot.Modulo


    End Sub

#End Region

#End Region

#Region "--- Reazioni in una sezione rettangolare (anche a T o L) ---"

#Region "--- Concrete + Steel ---"
    ''' <summary>Calcolo delle reazioni in una sezione rettangolare retta con legame al calcestruzzo di trazione e compressione assolutamente rigido-plastico</summary>
    ''' <param name="basx">Larghezza della sezione (m)</param>
    ''' <param name="alty">Altezza della sezione (m)</param>
    ''' <param name="modEl">Modulo elastico del calcestruzzo o dell'acciaio a compressione assolutamente rigido-plastica (N/m²)</param>
    ''' <param name="lambdaz">Termine noto della retta dell'asse neutro rispetto ad un SDR posto in x=0 e y=yr  (N)</param>
    ''' <param name="mux">Coefficiente angolare della retta dell'asse neutro (1/m)</param>
    ''' <param name="Norz">Sforzo normale parallelo a Z della sezione (N)</param>
    ''' <param name="Momx">Momento attorno a X della sezione (N*m)</param>
    ''' <remarks></remarks>
    Public Sub CalcolaReazioneSezRettaTA(ByVal basx As Double, ByVal alty As Double, ByVal modEl As Double,
                                         ByVal lambdaz As Double, ByVal mux As Double,
                                         ByRef Norz As Double, ByRef Momx As Double)
        Dim yr, yr2 As Double
        Dim eps_sup, eps_inf As Double

        ' Outputs start at zero, and any state without compressed concrete returns them unchanged.
        Norz = 0 : Momx = 0

        ' Concrete is linear in compression (stress = strain * modEl, negative) and carries
        ' nothing in tension. With a horizontal axis the strain is lambdaz across the whole depth.
        If Math.Abs(mux) <= Double.Epsilon Then
            'asse neutro orizzontale
            If lambdaz < 0 Then
                ' Example: lambdaz -0.0005, modEl 30E9, basx 0.3 and alty 0.6 give -2.7E6 N with
                ' no moment.
                Norz = lambdaz * modEl * basx * alty
                Momx = 0
            End If
        Else
            yr = DistanzaAsseNeutro(lambdaz, mux)
            ' With the axis outside the section, the strain keeps one sign over the depth: the
            ' sign of lambdaz, its value at mid-height. A non-negative lambdaz therefore means no
            ' compression and zero reactions.
            If Math.Abs(yr) > 0.5 * alty Then
                'asse neutro fuori dalla sezione
                If lambdaz >= 0 Then Return
                eps_sup = lambdaz - mux * (0.5 * alty)
                eps_inf = lambdaz - mux * (-0.5 * alty)
                Norz = 0.5 * (eps_sup + eps_inf) * modEl * basx * alty
                ' Offset of the trapezoid's resultant from mid-height, toward the more compressed
                ' edge. Example: alty 0.6, eps_sup -0.001 and eps_inf -0.0005 give yr2 = 0.1 *
                ' (-0.0005) / (-0.0015) = 0.033 m. With modEl 30E9 and basx 0.3, Norz is -4.05E6 N
                ' and Momx is 135000 N*m.
                yr2 = alty / 6 * (eps_sup - eps_inf) / (eps_sup + eps_inf)
                ' Sign rule used in every reaction routine here: Momx = -y * N, where y is the
                ' ordinate at which the force acts.
                Momx = -yr2 * Norz
            Else
                'asse neutro passante per la sezione
                eps_sup = lambdaz - mux * (0.5 * alty)
                eps_inf = lambdaz - mux * (-0.5 * alty)
                ' With the axis inside the section, only one edge is compressed. A compressed top
                ' means the triangle runs from yr up to the top edge.
                If eps_sup < 0 Then
                    'sezione C.C.
                    Norz = 0.5 * eps_sup * modEl * basx * (0.5 * alty - yr)
                    ' The triangle's resultant lies one third of its depth below the compressed
                    ' edge.
                    yr2 = 0.5 * alty - (0.5 * alty - yr) / 3
                    Momx = -yr2 * Norz
                ElseIf eps_inf < 0 Then
                    'sezione T.C.
                    Norz = 0.5 * eps_inf * modEl * basx * (0.5 * alty + yr)
                    ' Compressed bottom: the depth is alty/2 + yr from the bottom edge, and the
                    ' resultant sits at -yr2. That gives Momx = +yr2 * Norz under the Momx = -y *
                    ' N rule.
                    yr2 = 0.5 * alty - (0.5 * alty + yr) / 3
                    Momx = yr2 * Norz
                End If
            End If
        End If
    End Sub

    ''' <summary>Calcolo delle reazioni in una sezione rettangolare retta con legame al calcestruzzo di trazione e compressione assolutamente rigido-plastico e l'armatura</summary>
    ''' <param name="basx">Larghezza della sezione (m)</param>
    ''' <param name="alty">Altezza della sezione (m)</param>
    ''' <param name="modElCls">Modulo elastico del calcestruzzo a compressione assolutamente rigido-plastica (N/m²)</param>
    ''' <param name="afer">Area ferri presenti entro la sezione (m²)</param>
    ''' <param name="modElAcc">Modulo elastico dell'acciaio rigido-plastica in compressione e in trazione (N/m²)</param>
    ''' <param name="lambdaz">Termine noto della retta dell'asse neutro rispetto ad un SDR posto in x=0 e y=yr  (N)</param>
    ''' <param name="mux">Coefficiente angolare della retta asse neutro (1/m)</param>
    ''' <param name="Norz">Sforzo normale parallelo a Z della sezione (N)</param>
    ''' <param name="Momx">Momento attorno a X della sezione (N*m)</param>
    ''' <remarks></remarks>
    Public Sub CalcolaReazioneSezRettaTA(ByVal basx As Double, ByVal alty As Double, ByVal modElCls As Double, afer As SdcInsAreeFerri,
                                         ByVal modElAcc As Double, ByVal lambdaz As Double, ByVal mux As Double,
                                         ByRef Norz As Double, ByRef Momx As Double)
        Dim app, eas, eps, teta As Double


        'trova le reazioni della sola sezione in calcestruzzo
        CalcolaReazioneSezRettaTA(basx, alty, modElCls, lambdaz, mux, Norz, Momx)

        'trova la reazione delle aree di ferro
        Dim ii As Integer
        ' Bars add onto the full concrete rectangle; their area is not removed from the concrete
        ' computed above. Bars are linear both ways, so they also work in tension.
        For ii = 0 To afer.Numero - 1
            app = afer(ii).Area
            teta = afer(ii).Y
            ' The bar strain comes from the same plane as the concrete, lambdaz - mux * y.
            eps = lambdaz - mux * teta
            eas = eps * modElAcc
            Norz += app * eas
            Momx -= app * eas * teta
        Next

    End Sub


    ''' <summary>Calcolo delle reazioni in una sezione rettangolare retta per lo stato limite elastico (o rigido-plastico)</summary>
    ''' <param name="basx">Larghezza della sezione (m)</param>
    ''' <param name="alty">Altezza della sezione (m)</param>
    ''' <param name="eps0">Deformazione di plasticizzazione del materiale (compressione positiva)  ()</param>
    ''' <param name="eps1">Deformazione di rottura del materiale (compressione positiva)  ()</param>
    ''' <param name="sig0">Tensione limite elastica (rigido-plastica) del materiale (compressione positiva)  (N/m²)</param>
    ''' <param name="espn">Esponente della parte parabolica del diagramma del materiale a compressione ()</param>
    ''' <param name="lambdaz">Termine noto della retta dell'asse neutro rispetto ad un SDR posto in x=0 e y=yr (N)</param>
    ''' <param name="mux">Coefficiente angolare della retta dell'asse neutro (1/m)</param>
    ''' <param name="Norz">Sforzo normale parallelo a Z della sezione (N)</param>
    ''' <param name="Momx">Momento attorno a X della sezione (N*m)</param>
    ''' <remarks></remarks>
    Public Sub CalcolaReazioneSezRettaSL(ByVal basx As Double, ByVal alty As Double,
                                         ByVal eps0 As Double, ByVal eps1 As Double, ByVal sig0 As Double, ByVal espn As Double,
                                         ByVal lambdaz As Double, ByVal mux As Double,
                                         ByRef Norz As Double, ByRef Momx As Double)
        Dim eps_inf, eps_sup As Double
        Dim yr1, yr2 As Double

        yr1 = 0.5 * alty
        yr2 = -0.5 * alty
        ' Edge strains of the plane lambdaz - mux * y. The top edge becomes xa and the bottom edge
        ' xb in the element routine.
        eps_sup = lambdaz - yr1 * mux
        eps_inf = lambdaz - yr2 * mux
        ' This call binds to the element overload only through its argument count (11 Doubles
        ' against 10 in this overload). Changing a parameter list can silently switch which
        ' overload a call resolves to.
        CalcolaReazioneSezRettaSL(yr1, yr2, basx, eps_sup, eps_inf, eps0, eps1, sig0, espn, Norz, Momx)
    End Sub

    ''' <summary>Calcolo delle reazioni in una sezione rettangolare retta per lo stato limite elastico (o rigido-plastico)</summary>
    ''' <param name="basx">Larghezza della sezione (m)</param>
    ''' <param name="alty">Altezza della sezione (m)</param>
    ''' <param name="eps0Cls">Deformazione di plasticizzazione del conglomerato (compressione positiva)  ()</param>
    ''' <param name="eps1Cls">Deformazione di rottura del conglomerato (compressione positiva)  ()</param>
    ''' <param name="sig0Cls">Tensione limite elastica (rigido-plastica) del conglomerato (compressione positiva)  (N/m²)</param>
    ''' <param name="espnCls">Esponente della parte parabolica del diagramma del conglomerato a compressione ()</param>
    ''' <param name="afer">Area ferri presenti entro la sezione (m²)</param>
    ''' <param name="eps0Acc">Deformazione di plasticizzazione dell'acciaio (compressione positiva)  ()</param>
    ''' <param name="eps1Acc">Deformazione di rottura dell'acciaio (compressione positiva)  ()</param>
    ''' <param name="sig0Acc">Tensione limite elastica (rigido-plastica) dell'acciaio a compressione (compressione positiva)  (N/m²)</param>
    ''' <param name="sig1Acc">Tensione limite elastica (rigido-plastica) dell'acciaio a trazione (trazione positiva)  (N/m²)</param>
    ''' <param name="lambdaz">Termine noto della retta dell'asse neutro rispetto ad un SDR posto in x=0 e y=yr (N)</param>
    ''' <param name="mux">Coefficiente angolare della retta dell'asse neutro (1/m)</param>
    ''' <param name="Norz">Sforzo normale parallelo a Z della sezione (N)</param>
    ''' <param name="Momx">Momento attorno a X della sezione (N*m)</param>
    ''' <remarks></remarks>
    Public Sub CalcolaReazioneSezRettaSL(ByVal basx As Double, ByVal alty As Double,
                                         ByVal eps0Cls As Double, ByVal eps1Cls As Double, ByVal sig0Cls As Double, ByVal espnCls As Double,
                                         afer As SdcInsAreeFerri, ByVal eps0Acc As Double, ByVal eps1Acc As Double,
                                         ByVal sig0Acc As Double, ByVal sig1Acc As Double, ByVal lambdaz As Double, ByVal mux As Double,
                                         ByRef Norz As Double, ByRef Momx As Double)
        Dim app, eas, eps, teta As Double

        'trova le reazioni delle sole aree di conglomerato
        CalcolaReazioneSezRettaSL(basx, alty, eps0Cls, eps1Cls, sig0Cls, espnCls, lambdaz, mux, Norz, Momx)

        'trova la reazione delle aree di ferro
        Dim ii As Integer
        For ii = 0 To afer.Numero - 1
            app = afer(ii).Area
            teta = afer(ii).Y
            eps = lambdaz - mux * teta
            ' Bars follow the bilinear law with elim True, so a bar strained past eps1Acc in
            ' either direction carries no stress. sig1Acc is the stress reached at eps1Acc on both
            ' the tension and compression sides.
            eas = CsdBilatInclSigma(eps, eps0Acc, eps1Acc, sig0Acc, sig1Acc, True)
            Norz += app * eas
            Momx -= app * eas * teta
        Next

    End Sub


    ''' <summary>Calcolo delle reazioni in un elementino di trave retta</summary>
    ''' <param name="xa">Prima ascissa dell'elementino (m)</param>
    ''' <param name="xb">Seconda ascissa dell'elementino (m)</param>
    ''' <param name="lar">larghezza della sezione (m)</param>
    ''' <param name="epsa">Deformazione nella fibra individuata da xa (compressione positiva)  ()</param>
    ''' <param name="epsb">Deformazione nella fibra individuata da xb (compressione positiva)  ()</param>
    ''' <param name="eps0">Deformazione di plasticizzazione del materiale (compressione positiva)  ()</param>
    ''' <param name="eps1">Deformazione di rottura del materiale (compressione positiva)  ()</param>
    ''' <param name="sig0">Tensione limite elastica (rigido-plastica) del materiale (compressione positiva)  (N/m²)</param>
    ''' <param name="espn">Esponente della parte parabolica del diagramma del materiale</param>
    ''' <param name="Norz">Sforzo normale parallelo a Z della sezione (N)</param>
    ''' <param name="Momx">Momento attorno a X della sezione (N*m)</param>
    ''' <remarks></remarks>
    Public Sub CalcolaReazioneSezRettaSL(ByVal xa As Double, ByVal xb As Double, ByVal lar As Double,
                                         epsa As Double, epsb As Double,
                                         ByVal eps0 As Double, ByVal eps1 As Double, ByVal sig0 As Double, ByVal espn As Double,
                                         ByRef Norz As Double, ByRef Momx As Double)
        Dim eps, sigma As Double
        Dim xac, xbc, epsac, epsbc As Double

        Norz = 0 : Momx = 0
        ' A zero-length element or a zero width has no area, so the reactions stay zero.
        If Math.Abs(xa - xb) <= Double.Epsilon Then Return
        If lar <= Double.Epsilon Then Return

        'deformazioni positive tutte
        If epsa >= 0 AndAlso epsb >= 0 Then
            ' In this routine compression is negative: an element with no negative strain carries
            ' nothing.
            Return
        End If

        'deformazioni entrambe oltre la rottura
        If epsa < -eps1 AndAlso epsb < -eps1 Then Return

        'la sezione è parallela all'asse neutro
        If Math.Abs(epsa - epsb) <= Double.Epsilon Then
            'calcola N e M dell'elementino
            eps = Math.Min(epsa, epsb)
            sigma = 0
            If eps > -eps0 Then
                ' CsdParaRettSigma takes compression positive, hence -eps. Past -eps0 the plateau
                ' gives sig0 directly.
                sigma = CsdParaRettSigma(-eps, eps0, eps1, sig0, espn, True)
            Else
                sigma = sig0
            End If
            ' Uniform stress over the element. Norz is negative in compression, and the moment is
            ' taken at the element's mid-point ordinate.
            Norz = -sigma * Math.Abs(xa - xb) * lar
            Momx = -Norz * 0.5 * (xa + xb)
        Else
            xac = xa
            xbc = xb
            epsac = epsa
            epsbc = epsb
            ' The ends are clipped so that only compressed, uncrushed fibres (0 >= strain >=
            ' -eps1) are integrated. A tensile end moves to the zero-strain point, and a crushed
            ' end moves to the -eps1 point.
            If epsa < epsb Then
                If epsb > 0 Then
                    'trasla xb e la corrispondente epsb in quella nella quale epsb = 0
                    xbc = Mat.InterpolaLin(0, epsa, xa, epsb, xb)
                    epsbc = 0
                End If
                If epsa < -eps1 Then
                    'trasla xa e la corrispondente epsa in quella nella quale epsa = -eps1
                    xac = Mat.InterpolaLin(-eps1, epsa, xa, epsb, xb)
                    epsac = -eps1
                End If
            Else ' -> epsa > epsb
                ' Mirror of the branch above, with the roles of the a and b ends swapped.
                If epsa > 0 Then
                    'trasla xa e la corrispondente epsa in quella nella quale epsa = 0
                    xac = Mat.InterpolaLin(0, epsa, xa, epsb, xb)
                    epsac = 0
                End If
                If epsb < -eps1 Then
                    'trasla xb e la corrispondente epsb in quella nella quale epsb = -eps1
                    xbc = Mat.InterpolaLin(-eps1, epsa, xa, epsb, xb)
                    epsbc = -eps1
                End If
            End If
            'ora epsac ha lo stesso segno di epsbc

            If Math.Min(epsac, epsbc) >= -eps0 Then
                'calcestruzzo in compressione, solo il tratto parabolico
                CalcolaReazioneSezRettaSLSoloTrattoParabolico(xac, xbc, epsac, epsbc, lar, eps0, sig0, espn, Norz, Momx)
            ElseIf Math.Max(epsac, epsbc) <= -eps0 Then
                'calcestruzzo in compressione, solo il tratto rettangolo
                CalcolaReazioneSezRettaSLSoloTrattoRettangolo(xac, xbc, lar, sig0, Norz, Momx)
            Else
                'si deve variamente integrare sia il tratto parabolico che rigido-plastico
                Dim N_sup, M_sup, N_inf, M_inf As Double
                N_sup = 0 : M_sup = 0 : N_inf = 0 : M_inf = 0

                'determina l'ascissa in cui devono dividersi i due tratti
                Dim x_int As Double
                ' Ordinate where the strain reaches -eps0, dividing the parabolic part from the
                ' plateau.
                x_int = Mat.InterpolaLin(-eps0, epsac, xac, epsbc, xbc)
                ' The less compressed end (larger strain) bounds the parabolic piece, and the more
                ' compressed end bounds the plateau.
                If epsac > epsbc Then
                    'integra dapprima il tratto parabolico e poi quello rettangolo
                    CalcolaReazioneSezRettaSLSoloTrattoParabolico(xac, x_int, epsac, -eps0, lar, eps0, sig0, espn, N_sup, M_sup)
                    CalcolaReazioneSezRettaSLSoloTrattoRettangolo(x_int, xbc, lar, sig0, N_inf, M_inf)
                Else
                    'integra dapprima il tratto parabolico e poi quello rettangolo
                    CalcolaReazioneSezRettaSLSoloTrattoParabolico(xbc, x_int, epsbc, -eps0, lar, eps0, sig0, espn, N_sup, M_sup)
                    CalcolaReazioneSezRettaSLSoloTrattoRettangolo(x_int, xac, lar, sig0, N_inf, M_inf)
                End If
                Norz = N_sup + N_inf
                Momx = M_sup + M_inf
            End If
        End If

    End Sub ' CalcolaReazioneSezRettaSL

    ''' <summary>Calcolo delle reazioni in un elementino retto in cui le deformazioni dei due lembi superiore e inferiore sono entrambe &lt;= in valore assoluto a eps0 (tratto parabolico)</summary>
    ''' <param name="xa">Prima ascissa dell'elementino (m)</param>
    ''' <param name="xb">Seconda ascissa dell'elementino (m)</param>
    ''' <param name="epsa">Deformazione nella fibra individuata da xa (compressione positiva)  ()</param>
    ''' <param name="epsb">Deformazione nella fibra individuata da xb (compressione positiva)  ()</param>
    ''' <param name="lar">larghezza dell'elementino (m)</param>
    ''' <param name="eps0">Deformazione di plasticizzazione del materiale (compressione positiva)  ()</param>
    ''' <param name="sig0">Tensione limite elastica (rigido-plastica) del materiale (compressione positiva)  (N/m²)</param>
    ''' <param name="espn">Esponente della parte parabolica del diagramma del materiale</param>
    ''' <param name="Norz">Risultante normale di compressione (positiva) relativa all'elementino (N)</param>
    ''' <param name="Momx">Momento di trasporto attorno a X della sezione (N*m)</param>
    ''' <remarks></remarks>
    Private Sub CalcolaReazioneSezRettaSLSoloTrattoParabolico(ByVal xa As Double, ByVal xb As Double,
                                                              ByVal epsa As Double, ByVal epsb As Double, ByVal lar As Double,
                                                              ByVal eps0 As Double, ByVal sig0 As Double, ByVal espn As Double,
                                                              ByRef Norz As Double, ByRef Momx As Double)
        Dim xm, ds As Double
        Dim sa, sb, dao, dbo, dai, dbi As Double

        ' xm is the ordinate of zero strain, extrapolated when neither end is at zero. ds below is
        ' the length over which the strain goes from 0 to -eps0, so eps0 must be positive and epsa
        ' must differ from epsb.
        xm = Mat.InterpolaLin(0, epsa, xa, epsb, xb)
        Dim xc0 As Double
        xc0 = Mat.InterpolaLin(-eps0, epsa, xa, epsb, xb)
        ds = Math.Abs(xm - xc0)
        Dim s_ext, s_int As Double
        ' s_ext is the more compressed end and s_int the less compressed one.
        If epsa >= epsb Then
            s_ext = xb
            s_int = xa
        Else
            s_ext = xa
            s_int = xb
        End If
        ' sa and sb are the end positions in units of ds from the zero-strain point, equal to
        ' |strain| / eps0. Both lie in 0..1 when the caller keeps the strains within -eps0..0.
        sa = Math.Abs(s_int - xm) / ds
        sb = Math.Abs(xm - s_ext) / ds

        ' Each value integrates the parabola from s = 0, so the piece between sa and sb is the
        ' difference of the two.
        dao = CsdParaRettArea(sa, eps0, sig0, espn)
        dbo = CsdParaRettArea(sb, eps0, sig0, espn)

        dai = CsdParaRettMomSta(sa, eps0, sig0, espn)
        dbi = CsdParaRettMomSta(sb, eps0, sig0, espn)

        'd = S / A
        Dim deb As Double
        ' The centroid's distance from xm is the moment integral divided by the area integral,
        ' scaled back to metres by ds. Example with espn 2 and the full parabola (sa 0, sb 1):
        ' area 2/3 * sig0 and moment 5/12 * sig0, so the centroid sits 5/8 of ds from the
        ' zero-strain point.
        deb = ds * (dbi - dai) / (dbo - dao)
        ' The centroid lies on the compressed side of xm. That side is downward when the less
        ' compressed end has the larger ordinate, and upward otherwise.
        If s_int > s_ext Then
            deb = xm - deb
        Else
            deb = xm + deb
        End If

        ' Area integral times ds times width gives the force. It is negative because compression
        ' is negative in this routine's outputs.
        Norz = -(dbo - dao) * ds * lar
        Momx = -Norz * deb
    End Sub


    ''' <summary>Calcolo delle reazioni in un elementino retto in cui le deformazioni dei due lembi superiore e inferiore sono entrambe maggiori in valore assoluto di eps0 (tratto rettangolo)</summary>
    ''' <param name="xa">Prima ascissa dell'elementino (m)</param>
    ''' <param name="xb">Seconda ascissa dell'elementino (m)</param>
    ''' <param name="lar">larghezza dell'elementino (m)</param>
    ''' <param name="sig0">Tensione limite elastica (rigido-plastica) del materiale (compressione positiva)  (N/m²)</param>
    ''' <param name="Norz">Risultante normale di compressione (positiva) relativa all'elementino (N)</param>
    ''' <param name="Momx">Momento di trasporto attorno a X della sezione (N*m)</param>
    ''' <remarks></remarks>
    Private Sub CalcolaReazioneSezRettaSLSoloTrattoRettangolo(ByVal xa As Double, ByVal xb As Double, ByVal lar As Double, ByVal sig0 As Double, ByRef Norz As Double, ByRef Momx As Double)
        Dim rlung, d, S, sigma As Double

        ' Uniform stress -sig0 over length times width. The resultant acts at the mid-point, and
        ' Momx = -y * N.
        rlung = Math.Abs(xa - xb) * lar
        sigma = -sig0
        S = sigma * rlung
        Norz = S
        d = sigma * rlung * 0.5 * (xa + xb)
        Momx = -d
    End Sub

#End Region

#End Region

#Region "--- Calcolo di sigma equivalenti 2D e 3D (1<2<3) ---"
    ''' <summary>
    ''' Von Mises equivalent stress for plane stress. Example: sig_x 100, sig_y 0 and tau_xy 50 give
    ''' Sqrt(10000 + 7500), about 132.3, in the units of the inputs.
    ''' </summary>
    Public Function SigmaId(ByVal sig_x As Double, ByVal sig_y As Double, ByVal tau_xy As Double) As Double
        Dim ris As Double
        ris = Math.Sqrt(sig_x * sig_x + sig_y * sig_y - sig_x * sig_y + 3 * tau_xy * tau_xy)
        Return ris
    End Function

    ''' <summary>
    ''' Full 3D von Mises stress. With sig_z and both z shear terms zero, it reduces to the 2D
    ''' overload.
    ''' </summary>
    Public Function SigmaId(ByVal sig_x As Double, ByVal sig_y As Double, ByVal sig_z As Double, ByVal tau_xy As Double, ByVal tau_xz As Double, ByVal tau_yz As Double) As Double
        Dim sm1 As Double
        sm1 = sig_x * sig_x + sig_y * sig_y + sig_z * sig_z - sig_x * sig_y - sig_x * sig_z - sig_y * sig_z + 3 * tau_xy * tau_xy + 3 * tau_xz * tau_xz + 3 * tau_yz * tau_yz
        Return Math.Sqrt(sm1)
    End Function
#End Region

#Region "--- Legami costitutivi (anche in CsdTens.vb) ---"

#Region "--- Parabola-rettangolo (anche in CsdTens.vb) ---"
    ''' <summary>Tensioni per il diagramma costitutivo parabola-rettangolo per materiali compressi</summary>
    ''' <param name="eps">Deformazione alla quale si vuole determinare la tensione (compressione positiva)  ()</param>
    ''' <param name="eps0">Compressione o allungamento massimo dove si annulla la zona lineare (m/m)</param>
    ''' <param name="eps1">Compressione o allungamento massimo dove si annulla la zona rigido-plastica (m/m)</param>
    ''' <param name="sig0">Tensione di rifollamento (compressione positiva)  (N/m²)</param>
    ''' <param name="espn">Esponente n dell'equazione di una parabola ad asse verticale ()</param>
    ''' <param name="elim">True: la parte plasticizzata del diagramma scompare per deformazioni maggiori a eps1 oppure per deformazioni negative in trazione</param>
    ''' <returns>Sigma al punto eps (compressione positiva)  (N/m²)</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function CsdParaRettSigma(ByVal eps As Double, ByVal eps0 As Double, ByVal eps1 As Double, ByVal sig0 As Double, ByVal espn As Double, ByVal elim As Boolean) As Double
        Dim ris As Double
        ' Compression is positive in this law, so tension and zero strain give no stress.
        If eps <= 0 Then
            ris = 0
        ElseIf eps <= eps0 Then
            ' Parabola reaching sig0 at eps0. Example: espn 2 and eps = eps0 / 2 give sig0 * (1 -
            ' 0.25) = 0.75 * sig0.
            ris = sig0 * (1.0 - (1.0 - eps / eps0) ^ espn)
        ElseIf eps > eps0 And eps <= eps1 Then
            ris = sig0
        Else
            ' With elim, the material counts as failed past eps1 and drops to zero. Otherwise the
            ' plateau continues.
            If elim Then
                ris = 0
            Else
                ris = sig0
            End If
        End If
        Return ris
    End Function
    ''' <summary>
    ''' Inverse of CsdParaRettSigma on its parabolic branch. Stresses above sig0 or below zero give
    ''' 0, and sig0 itself maps to eps0, the start of the plateau.
    ''' </summary>
    Public Function CsdParaRettEps(ByVal sig As Double, ByVal eps0 As Double, ByVal eps1 As Double, ByVal sig0 As Double, ByVal espn As Double) As Double
        Dim ris As Double

        If sig > sig0 Then
            ris = 0
        ElseIf sig = sig0 Then
            ris = eps0
        ElseIf sig >= 0 Then
            ' Exp(Log(u) / espn) is u^(1/espn), and the sig = sig0 branch above keeps Log away
            ' from zero. Example: espn 2 and sig 0.75 * sig0 give eps0 * (1 - 0.5) = 0.5 * eps0,
            ' undoing the example in CsdParaRettSigma.
            ris = eps0 - eps0 * Math.Exp(Math.Log((sig0 - sig) / sig0) / espn)
        Else
            ris = 0
        End If

        Return ris
    End Function
    ''' <summary>
    ''' Integral of the parabolic stress over the normalised strain 0..s, with s = |eps| / eps0 in
    ''' 0..1. Example: espn 2 and s 1 give 2/3 * sig0. eps0 does not enter the result.
    ''' </summary>
    Public Function CsdParaRettArea(ByVal s As Double, ByVal eps0 As Double, ByVal sig0 As Double, ByVal espn As Double) As Double
        Return sig0 * (-1 + s * espn + s + (1 - 1 * s) ^ (espn + 1)) / (espn + 1)
    End Function
    ''' <summary>
    ''' First moment of the same integral about s = 0. espn 2 and s 1 give 5/12 * sig0, which puts
    ''' the centroid at 5/8.
    ''' </summary>
    Public Function CsdParaRettMomSta(ByVal s As Double, ByVal eps0 As Double, ByVal sig0 As Double, ByVal espn As Double) As Double
        'baricento
        Return 1 / 2 * (s * s * espn ^ 2 + 2 * espn * s * (1 - 1 * s) ^ espn + 3 * s * s * espn - 2 * s * s * (1 - 1 * s) ^ espn * espn - 2 + 2 * (1 - 1 * s) ^ espn - 2 * s * s * (1 - 1 * s) ^ espn + 2 * s * s) * (sig0) / (2 + espn) / (espn + 1)
    End Function
#End Region

#Region "--- Bilatero Simmetrico Orizzontale ---"
    ''' <summary>
    ''' Symmetric elastic-perfectly-plastic law, signed: compression negative, tension positive.
    ''' With elim, strains past eps1 in either direction give zero; without it, eps1 is not used.
    ''' </summary>
    Public Function CsdBilatOrizSigma(ByVal eps As Double, ByVal eps0 As Double, ByVal eps1 As Double, ByVal sig0 As Double, ByVal elim As Boolean) As Double
        Dim ris As Double

        If elim Then
            If eps < -eps1 Then
                ris = 0
            ElseIf eps < -eps0 Then
                ris = -sig0
            ElseIf eps < eps0 Then
                ris = eps * sig0 / eps0
            ElseIf eps <= eps1 Then
                ris = sig0
            Else
                ris = 0
            End If
        Else
            If eps < -eps0 Then
                ris = -sig0
            ElseIf eps < eps0 Then
                ris = eps * sig0 / eps0
            Else
                ris = sig0
            End If
        End If


        Return ris
    End Function
    ''' <summary>
    ''' Inverse on the elastic branch only: -sig0 &lt;= sig &lt; sig0 gives sig * eps0 / sig0, and
    ''' every other stress returns 0.
    ''' </summary>
    Public Function CsdBilatOrizEps(ByVal sig As Double, ByVal eps0 As Double, ByVal eps1 As Double, ByVal sig0 As Double) As Double
        Dim ris As Double

        If sig < -sig0 Then
            ris = 0
        ElseIf sig < sig0 Then
            ris = -eps0 + (sig + sig0) * eps0 / sig0
        Else
            ris = 0
        End If

        Return ris
    End Function
#End Region

#Region "--- Bilatero Simmetrico Inclinato ---"
    ''' <summary>
    ''' Bilinear hardening law, signed: elastic up to eps0 with slope sig0 / eps0, then a straight
    ''' line from sig0 at eps0 to sig1 at eps1, mirrored in compression. Example: eps0 0.002, eps1
    ''' 0.01, sig0 400E6 and sig1 450E6 give 425E6 at eps 0.006 and -425E6 at eps -0.006.
    ''' </summary>
    Public Function CsdBilatInclSigma(ByVal eps As Double, ByVal eps0 As Double, ByVal eps1 As Double, ByVal sig0 As Double, ByVal sig1 As Double, ByVal elim As Boolean) As Double
        Dim ris As Double

        If eps < -eps1 Then
            'zona di rottura in compressione
            If elim Then
                ris = 0
            Else
                ris = -sig1
            End If
        ElseIf eps < -eps0 Then
            'zona plasticizzata compressione
            If -eps1 + eps0 <> 0 Then
                ' Equal eps0 and eps1 leave a zero-length hardening branch, and the guard avoids a
                ' zero divisor.
                ris = -sig0 + (eps + eps0) * (-sig1 + sig0) / (-eps1 + eps0)
            Else
                ris = -sig0
            End If
        ElseIf eps < eps0 Then
            'zona elastica
            ris = eps * sig0 / eps0
        ElseIf eps <= eps1 Then
            'zona plasticizzata trazione
            If eps1 - eps0 <> 0 Then
                ris = sig0 + (eps - eps0) * (sig1 - sig0) / (eps1 - eps0)
            Else
                ris = sig0
            End If

        Else
            'zona di rottura in trazione
            If elim Then
                ris = 0
            Else
                ris = sig1
            End If
        End If

        Return ris

    End Function
    ''' <summary>
    ''' Inverse of CsdBilatInclSigma. Stresses beyond plus or minus sig1 return 0.
    ''' </summary>
    Public Function CsdBilatInclEps(ByVal sig As Double, ByVal eps0 As Double, ByVal eps1 As Double, ByVal sig0 As Double, ByVal sig1 As Double) As Double
        Dim ris As Double

        If sig < -sig1 Then
            'zona di rottura in compressione
            ris = 0
        ElseIf sig < -sig0 Then
            'zona plasticizzata compressione
            If -sig1 + sig0 <> 0 Then
                ' Equal sig0 and sig1 make the hardening branch flat. The guard returns the branch
                ' start, -eps0, instead of dividing by zero.
                ris = -eps0 + (sig + sig0) * (-eps1 + eps0) / (-sig1 + sig0)
            Else
                ris = -eps0
            End If
        ElseIf sig < sig0 Then
            'zona elastica
            ris = sig * eps0 / sig0
        ElseIf sig <= sig1 Then
            'zona plasticizzata trazione
            If sig1 - sig0 <> 0 Then
                ris = eps0 + (sig - sig0) * (eps1 - eps0) / (sig1 - sig0)
            Else
                ris = eps0
            End If
        Else
            'zona di rottura in trazione
            ris = 0
        End If

        Return ris

    End Function
#End Region

#End Region

#Region "--- Linea Elastica e sollecitazioni di aste a tratti rettilinei ---"

#Region "--- Spostamenti ---"

    ''' <summary>Deformazione nella direzione X di un'asta rettilinea</summary>
    ''' <param name="lun">lunghezza dell'asta (m)</param>
    ''' <param name="asez">Area della sezione trasversale dell'asta (m2)</param>
    ''' <param name="modEl">Modulo elastico dell'acciaio (N/m2)</param>
    ''' <param name="sx0">Spostamento in X del nodo iniziale (m)</param>
    ''' <param name="sx1">Spostamento in X del nodo finale (m)</param>
    ''' <param name="p0x">Intensita' del carico distribuito all'inizio (N/m)</param>
    ''' <param name="p1x">Intensita' del carico distribuito alla fine (N/m)</param>
    ''' <param name="x">Distanza dall'inizio al punto in cui si ottenere lo spostamento (m)</param>
    ''' <returns>Deformazione derezione X di un'asta rettilinea (m)</returns>
    ''' <remarks>
    ''' L'inizio e' il nodo numero 1 normale, analogamente per la fine
    ''' </remarks>
    Public Function DeformazioneAssialeTrave(ByVal lun As Double, ByVal asez As Double, ByVal modEl As Double,
                                             ByVal sx0 As Double, ByVal sx1 As Double,
                                             ByVal p0x As Double, ByVal p1x As Double, x As Double) As Double
        ' Closed form for an axial bar under a load varying linearly from p0x to p1x. The cubic
        ' satisfies EA * u'' = p(x) with u(0) = sx0 and u(lun) = sx1. lun, modEl and asez must be
        ' non-zero.
        Dim lun2, xq, xx, sx3, aEA As Double, EAl As Double
        xx = x * x
        xq = xx * x

        lun2 = lun * lun
        aEA = modEl * asez
        EAl = lun * aEA

        ' The literals with the ! suffix are Single. All of them are small integers, so they widen
        ' to Double exactly.
        sx3 = 0.0!
        sx3 = sx3 + (p1x - p0x) / (6.0! * EAl) * xq
        sx3 = sx3 + p0x * lun / (2.0! * EAl) * xx
        ' At x = lun the load terms of this coefficient cancel the two above, so the end
        ' displacement is exactly sx1.
        sx3 = sx3 - ((2.0! * p0x + p1x) * lun2 + (sx0 - sx1) * 6.0! * aEA) / (6.0! * EAl) * x
        sx3 = sx3 + sx0
        DeformazioneAssialeTrave = sx3

    End Function

    ''' <summary>Deformazione nella direzione X di un'asta rettilinea</summary>
    ''' <param name="lun">lunghezza dell'asta (m)</param>
    ''' <param name="asez">Area della sezione trasversale dell'asta (m2)</param>
    ''' <param name="modEl">Modulo elastico dell'acciaio (N/m2)</param>
    ''' <param name="sx0">Spostamento in X del nodo iniziale (m)</param>
    ''' <param name="sx1">Spostamento in X del nodo finale (m)</param>
    ''' <param name="p0x">Intensita' del carico distribuito all'inizio (N/m)</param>
    ''' <param name="p1x">Intensita' del carico distribuito alla fine (N/m)</param>
    ''' <param name="ei0">Distorsione assiale in x=0 (m)</param>
    ''' <param name="ei1">Distorsione assiale in x=lun (m)</param>
    ''' <param name="x">Distanza dall'inizio al punto in cui si ottenere lo spostamento (m)</param>
    ''' <returns>Deformazione derezione X di un'asta rettilinea (m)</returns>
    ''' <remarks>
    ''' L'inizio e' il nodo numero 1 normale, analogamente per la fine
    ''' </remarks>
    Public Function DeformazioneAssialeTrave(ByVal lun As Double, ByVal asez As Double, ByVal modEl As Double,
                                             ByVal sx0 As Double, ByVal sx1 As Double,
                                             ByVal p0x As Double, ByVal p1x As Double,
                                             ByVal ei0 As Double, ByVal ei1 As Double, x As Double) As Double
        Dim lun2, xq, xx, sx3, aEA, EAl As Double

        xx = x * x
        xq = xx * x

        lun2 = lun * lun
        aEA = modEl * asez
        EAl = lun * aEA

        sx3 = 0.0!
        sx3 = sx3 + (p1x - p0x) / (6.0! * EAl) * xq
        ' The distortion terms add to the quadratic and linear coefficients. With ei0 = ei1 = 0
        ' this reduces to the overload above.
        sx3 = sx3 + (p0x * lun + aEA * (ei1 - ei0)) / (2.0! * EAl) * xx
        sx3 = sx3 - ((2.0! * p0x + p1x) * lun2 + (sx0 - sx1) * 6.0! * aEA + 3.0! * EAl * (ei1 - ei0)) / (6.0! * EAl) * x
        sx3 = sx3 + sx0
        DeformazioneAssialeTrave = sx3

    End Function

    ''' <summary>Deformazione nella direzione Y di un'asta rettilinea</summary>
    ''' <param name="lun">lunghezza dell'asta (m)</param>
    ''' <param name="momJ">Momento d'inerzia della sezione trasversale dell'asta (m4)</param>
    ''' <param name="modEl">Modulo elastico dell'acciaio (N/m2)</param>
    ''' <param name="rz0">Ampiezza della rotazione antioraria attorno a Z nel nodo iniziale (rad)</param>
    ''' <param name="sy0">Spostamento in Y del nodo iniziale (m)</param>
    ''' <param name="rz1">Ampiezza della rotazione antioraria attorno a Z nel nodo finale (rad)</param>
    ''' <param name="sy1">Spostamento in Y del nodo finale (m)</param>
    ''' <param name="q0y">Intensita' del carico distribuito all'inizio (N/m)</param>
    ''' <param name="q1y">Intensita' del carico distribuito alla fine (N/m)</param>
    ''' <param name="x">Distanza dall'inizio al punto in cui si ottenere lo spostamento (m)</param>
    ''' <returns>Deformazione derezione Y di un'asta rettilinea (m)</returns>
    ''' <remarks>
    ''' L'inizio e' il nodo numero 1 normale, analogamente per la fine
    ''' </remarks>
    Public Function LineaElasticaTrave(ByVal lun As Double, ByVal momJ As Double, ByVal modEl As Double,
                                       ByVal rz0 As Double, ByVal sy0 As Double, ByVal rz1 As Double, ByVal sy1 As Double,
                                       ByVal q0y As Double, ByVal q1y As Double, x As Double) As Double
        ' Quintic deflection satisfying EJ * y'''' = q(x), with q varying linearly from q0y to
        ' q1y. The end values are y(0) = sy0 and y(lun) = sy1, and rz0 and rz1 enter as the slopes
        ' dy/dx at the two ends.
        Dim lun2, lun3, lun4, xq, xx, xxx, xxxx, sy5, EJ, EJl As Double

        xx = x * x
        xxx = xx * x
        xxxx = xxx * x
        xq = xxxx * x

        lun2 = lun * lun
        lun3 = lun2 * lun
        lun4 = lun3 * lun

        EJ = modEl * momJ
        EJl = lun * EJ

        sy5 = 0.0!
        sy5 = sy5 + (q1y - q0y) / (120.0! * EJl) * xq
        sy5 = sy5 + q0y * lun / (24.0! * EJl) * xxxx
        sy5 = sy5 + (240.0! * EJ * (sy0 - sy1) + 120.0! * (rz0 + rz1) * EJl - (7.0! * q0y + 3.0! * q1y) * lun4) / (120.0! * lun3 * EJ) * xxx
        sy5 = sy5 - (360.0! * EJ * (sy0 - sy1) + 120.0! * (2.0! * rz0 + rz1) * EJl - (3.0! * q0y + 2.0! * q1y) * lun4) / (120.0! * lun2 * EJ) * xx
        sy5 = sy5 + rz0 * x
        sy5 = sy5 + sy0

        LineaElasticaTrave = sy5

    End Function

    ''' <summary>Rotazione torsionale di un'asta rettilinea</summary>
    ''' <param name="lun">lunghezza dell'asta (m)</param>
    ''' <param name="momJt">Momento d'inerzia torsionale della sezione trasversale dell'asta (m4)</param>
    ''' <param name="modG">Modulo di elasticita' trasversale dell'acciaio (N/m2)</param>
    ''' <param name="rx0">Ampiezza della rotazione torsionale nella sezione in x=0 (rad)</param>
    ''' <param name="rx1">Ampiezza della rotazione torsionale nella sezione in x=lun (rad)</param>
    ''' <param name="t0x">Densita' lineare di coppia torsionale nella sezione in x=0 (N*m/m)</param>
    ''' <param name="t1x">Densita' lineare di coppia torsionale nella sezione in x=lun (N*m/m)</param>
    ''' <param name="x">Distanza dall'inizio al punto in cui si ottenere la rotazione (m)</param>
    ''' <returns>Rotazione torsionale di un'asta rettilinea (rad)</returns>
    ''' <remarks>
    ''' L'inizio e' il nodo numero 1 normale, analogamente per la fine
    ''' </remarks>
    Public Function RotazioneTorsionaleTrave(ByVal lun As Double, ByVal momJt As Double, ByVal modG As Double,
                                              ByVal rx0 As Double, ByVal rx1 As Double, ByVal t0x As Double, ByVal t1x As Double, x As Double) As Double
        ' Torsion: GJ * phi'' = -t(x), with t varying linearly from t0x to t1x, phi(0) = rx0 and
        ' phi(lun) = rx1.
        Dim xq, xx, lun2, GJt, GJl As Double
        Dim ris As Double

        xx = x * x
        xq = xx * x
        lun2 = lun * lun

        GJt = momJt * modG
        GJl = lun * GJt

        ris = 0.0#
        ris += (t0x - t1x) * xq
        ris += -3.0! * t0x * lun * xx
        ris += (6.0! * rx1 * GJt + 2.0! * lun2 * t0x + lun2 * t1x - 6.0! * rx0 * GJt) * x
        ris += 6.0! * rx0 * GJl
        ' All terms share the divisor 6 * GJ * lun. At x = 0 only 6 * rx0 * GJl survives, which
        ' gives rx0.
        ris /= 6.0! * GJl

        Return ris
    End Function
#End Region

#Region "--- Caratteristiche della sollecitazioni ---"

    ''' <summary>Momento flettente in un'asta rettilinea piana</summary>
    ''' <param name="lun">lunghezza dell'asta (m)</param>
    ''' <param name="momJ">Momento d'inerzia della sezione trasversale dell'asta (m4)</param>
    ''' <param name="modEl">Modulo elastico dell'acciaio (N/m2)</param>
    ''' <param name="rz0">Ampiezza della rotazione antioraria attorno a Z nel nodo iniziale (rad)</param>
    ''' <param name="sy0">Spostamento in Y del nodo iniziale (m)</param>
    ''' <param name="rz1">Ampiezza della rotazione antioraria attorno a Z nel nodo finale (rad)</param>
    ''' <param name="sy1">Spostamento in Y del nodo finale (m)</param>
    ''' <param name="q0y">Intensita' del carico distribuito all'inizio (N/m)</param>
    ''' <param name="q1y">Intensita' del carico distribuito alla fine (N/m)</param>
    ''' <param name="x">Distanza dall'inizio al punto in cui si ottenere il momento flettente (m)</param>
    ''' <returns>Momento flettente interno in un'asta rettilinea piana (N*m)</returns>
    ''' <remarks>
    ''' L'inizio e' il nodo numero 1 si intende garantito dalla Vista,
    ''' analogamente per la fine
    ''' </remarks>
    Public Function MomentoFlettenteTrave(ByVal lun As Double, ByVal momJ As Double, ByVal modEl As Double,
                                           ByVal rz0 As Double, ByVal sy0 As Double, ByVal rz1 As Double, ByVal sy1 As Double,
                                           ByVal q0y As Double, ByVal q1y As Double, x As Double) As Double
        ' The result equals EJ * y'' of LineaElasticaTrave for the same arguments, so the two must
        ' change together. Example without load, with rz0 = rz1 = theta and sy0 = sy1: -6 * EJ *
        ' theta / lun at x = 0 and +6 * EJ * theta / lun at x = lun.
        Dim lun2, lun3, lun4, lun5, xx, EJl, xxx, EJ As Double
        Dim ris As Double

        xx = x * x
        xxx = xx * x
        lun2 = lun * lun
        lun3 = lun2 * lun
        lun4 = lun3 * lun
        lun5 = lun4 * lun

        EJ = modEl * momJ
        EJl = lun * EJ

        ris = 0.0#
        ris += (10.0! * lun2 * q1y - 10.0! * lun2 * q0y) * xxx
        ris += 30.0! * lun3 * q0y * xx
        ris += (360.0! * rz1 * EJl - 21.0! * q0y * lun4 - 9.0! * lun4 * q1y + 360.0! * rz0 * EJl - 720.0! * sy1 * EJ + 720.0! * sy0 * EJ) * x
        ris += -120.0! * lun2 * rz1 * EJ + 3.0! * q0y * lun5 + 2.0! * lun5 * q1y - 240.0! * lun2 * rz0 * EJ + 360.0! * sy1 * EJl - 360.0! * sy0 * EJl
        ris /= 60.0! * lun3

        Return ris

    End Function

    ''' <summary>Sforzo di taglio in un'asta rettilinea piana</summary>
    ''' <param name="lun">lunghezza dell'asta (m)</param>
    ''' <param name="momJ">Momento d'inerzia della sezione trasversale dell'asta (m4)</param>
    ''' <param name="modEl">Modulo elastico dell'acciaio (N/m2)</param>
    ''' <param name="rz0">Ampiezza della rotazione antioraria attorno a Z nel nodo iniziale (rad)</param>
    ''' <param name="sy0">Spostamento in Y del nodo iniziale (m)</param>
    ''' <param name="rz1">Ampiezza della rotazione antioraria attorno a Z nel nodo finale (rad)</param>
    ''' <param name="sy1">Spostamento in Y del nodo finale (m)</param>
    ''' <param name="q0y">Intensita' del carico distribuito all'inizio (N/m)</param>
    ''' <param name="q1y">Intensita' del carico distribuito alla fine (N/m)</param>
    ''' <param name="x">Distanza dall'inizio al punto in cui si ottenere il momento flettente (m)</param>
    ''' <returns>Sforzo di taglio interno in un'asta rettilinea piana (N)</returns>
    ''' <remarks>
    ''' L'inizio e' il nodo numero 1 si intende garantito dalla Vista,
    ''' analogamente per la fine
    ''' </remarks>
    Public Function SforzoDiTaglioTrave(ByVal lun As Double, ByVal momJ As Double, ByVal modEl As Double,
                                           ByVal rz0 As Double, ByVal sy0 As Double, ByVal rz1 As Double, ByVal sy1 As Double,
                                           ByVal q0y As Double, ByVal q1y As Double, x As Double) As Double
        ' The result equals EJ * y''', the x-derivative of MomentoFlettenteTrave with the same
        ' arguments. Keep the coefficients of both functions in step.
        Dim lun2, lun3, lun4, xx, xxx, EJl, EJ As Double
        Dim ris As Double

        xx = x * x
        xxx = xx * x
        lun2 = lun * lun
        lun3 = lun2 * lun
        lun4 = lun3 * lun

        EJ = modEl * momJ
        EJl = lun * EJ

        ris = 0.0#
        ris += (10.0! * lun2 * q1y - 10.0! * lun2 * q0y) * xx
        ris += 20.0! * lun3 * q0y * x
        ' modEl * momJ written out here is EJ.
        ris += 120.0! * rz1 * lun * modEl * momJ - 7.0! * q0y * lun4 - 3.0! * lun4 * q1y + 120.0! * rz0 * lun * modEl * momJ - 240.0! * sy1 * modEl * momJ + 240.0! * sy0 * modEl * momJ
        ris /= 20.0! * lun3

        Return ris

    End Function

    ''' <summary>Forza secondo x in un'asta rettilinea connessa</summary>
    ''' <param name="lun">lunghezza dell'asta (m)</param>
    ''' <param name="asez">Area della sezione trasversale dell'asta (m2)</param>
    ''' <param name="modEl">Modulo elastico dell'acciaio (N/m2)</param>
    ''' <param name="sx0">Spostamento in X del nodo iniziale (m)</param>
    ''' <param name="sx1">Spostamento in X del nodo finale (m)</param>
    ''' <param name="p0x">Intensita' del carico distribuito all'inizio (N/m)</param>
    ''' <param name="p1x">Intensita' del carico distribuito alla fine (N/m)</param>
    ''' <param name="x">Distanza dall'inizio al punto in cui si ottenere la forza (m)</param>
    ''' <returns>Forza secondo x in un'asta rettilinea connessa (N)</returns>
    ''' <remarks>
    ''' L'inizio e' il nodo numero 1 normale, analogamente per la fine
    ''' </remarks>
    Public Function SforzoNormaleTrave(ByVal lun As Double, ByVal asez As Double, ByVal modEl As Double,
                                       ByVal sx0 As Double, ByVal sx1 As Double,
                                       ByVal p0x As Double, ByVal p1x As Double, x As Double) As Double

        ' Without loads this gives EA * (sx1 - sx0) / lun. Example: modEl 210E9, asez 0.001, lun 2
        ' and sx1 - sx0 = 0.001 give 105000 N.
        Dim lun2, xx, aEA, EAl, ris As Double

        xx = x * x
        lun2 = lun * lun
        aEA = modEl * asez
        EAl = lun * aEA

        ris = 0.0#
        ris += 3.0! * (p0x - p1x) * xx
        ris += -6.0! * lun * p0x * x
        ris += -6.0! * aEA * sx0 + 6.0! * aEA * sx1 + 2.0! * lun2 * p0x + lun2 * p1x
        ris /= 6.0! * lun
        SforzoNormaleTrave = ris
    End Function

    ''' <summary>Forza secondo x in un'asta rettilinea connessa</summary>
    ''' <param name="lun">lunghezza dell'asta (m)</param>
    ''' <param name="asez">Area della sezione trasversale dell'asta (m2)</param>
    ''' <param name="modEl">Modulo elastico dell'acciaio (N/m2)</param>
    ''' <param name="sx0">Spostamento in X del nodo iniziale (m)</param>
    ''' <param name="sx1">Spostamento in X del nodo finale (m)</param>
    ''' <param name="p0x">Intensita' del carico distribuito all'inizio (N/m)</param>
    ''' <param name="p1x">Intensita' del carico distribuito alla fine (N/m)</param>
    ''' <param name="ei0">Distorsione assiale in x=0 (m)</param>
    ''' <param name="ei1">Distorsione assiale in x=lun (m)</param>
    ''' <param name="x">Distanza dall'inizio al punto in cui si ottenere la forza (m)</param>
    ''' <returns>Forza secondo x in un'asta rettilinea connessa (N)</returns>
    ''' <remarks>
    ''' L'inizio e' il nodo numero 1 normale, analogamente per la fine
    ''' </remarks>
    Public Function SforzoNormaleTrave(ByVal lun As Double, ByVal asez As Double, ByVal modEl As Double,
                                       ByVal sx0 As Double, ByVal sx1 As Double,
                                       ByVal p0x As Double, ByVal p1x As Double,
                                       ByVal ei0 As Double, ByVal ei1 As Double, x As Double) As Double

        Dim lun2, xx, aEA, EAl, ris As Double

        xx = x * x
        lun2 = lun * lun
        aEA = modEl * asez
        EAl = lun * aEA

        ris = 0.0#
        ris += 3.0! * (p0x - p1x) * xx
        ris += -6.0! * lun * p0x * x
        ' The distortion enters as minus EA times the mean of ei0 and ei1.
        ris += -6.0! * aEA * sx0 + 6.0! * aEA * sx1 + 2.0! * lun2 * p0x + lun2 * p1x - 3.0! * lun * aEA * (ei0 + ei1)
        ris /= 6.0! * lun
        SforzoNormaleTrave = ris
    End Function

    ''' <summary>Momento torcente in un'asta rettilinea</summary>
    ''' <param name="lun">lunghezza dell'asta (m)</param>
    ''' <param name="momJt">Momento d'inerzia torsionale della sezione trasversale dell'asta (m4)</param>
    ''' <param name="modG">Modulo di elasticita' trasversale dell'acciaio (N/m2)</param>
    ''' <param name="rx0">Ampiezza della rotazione torsionale nella sezione in x=0 (rad)</param>
    ''' <param name="rx1">Ampiezza della rotazione torsionale nella sezione in x=lun (rad)</param>
    ''' <param name="t0x">Densita' lineare di coppia torsionale nella sezione in x=0 (N*m/m)</param>
    ''' <param name="t1x">Densita' lineare di coppia torsionale nella sezione in x=lun (N*m/m)</param>
    ''' <param name="x">Distanza dall'inizio al punto in cui si ottenere il momento torcente (m)</param>
    ''' <returns>Momento torcente in un'asta rettilinea connessa (N*m)</returns>
    ''' <remarks>
    ''' L'inizio e' il nodo numero 1 si intende garantito dalla Vista,
    ''' analogamente per la fine
    ''' </remarks>
    Public Function MomentoTorcenteTrave(ByVal lun As Double, ByVal momJt As Double, ByVal modG As Double,
                                         ByVal rx0 As Double, ByVal rx1 As Double, ByVal t0x As Double, ByVal t1x As Double, x As Double) As Double
        ' The result equals GJ * phi' of RotazioneTorsionaleTrave. Without load it is GJ * (rx1 -
        ' rx0) / lun.
        Dim lun2, xx, GJt, ris As Double

        xx = x * x : lun2 = lun * lun : GJt = momJt * modG

        ris = 0.0#
        ris += 3.0! * (t0x - t1x) * xx
        ris -= 6.0! * lun * t0x * x
        ris += 6.0! * GJt * rx1 - 6.0! * GJt * rx0 + 2.0! * lun2 * t0x + lun2 * t1x
        ris /= 6.0! * lun
        MomentoTorcenteTrave = ris
    End Function
#End Region

#End Region

#Region "--- Trave elastica in un mezzo continuo non resistente a trazione ---"

    ''' <summary>Calcola il parametro Beta del sistema di Winkler, applicabile solo alle travi al piede</summary>
    ''' <param name="model">Modulo elastico del materiale della trave (N/m²)</param>
    ''' <param name="momj">Momento di inerzia della trave attorno all'asse Z</param>
    ''' <param name="modk">Modulo di suolo (N/m³)</param>
    ''' <returns>Coefficiente beta di Winkler (1/m)</returns>
    ''' <remarks>
    ''' Definizione di beta:
    ''' beta = k / (4EJ)
    ''' Equazione differenziale della linea elastica:
    ''' EJy'''' = -ky
    ''' </remarks>
    Public Function WinklerBeta(ByVal model As Double, ByVal momj As Double, ByVal modk As Double) As Double
        Dim beta2 As Double

        ' The result below is (k / (4EJ))^(1/4). For example, k / (4EJ) = 0.0016 gives 0.2 per
        ' metre.
        beta2 = modk / (4.0! * model * momj)
        ' A non-positive ratio returns 0, and the formulas below then divide by powers of zero.
        ' modk, model and momj must all be positive.
        If beta2 <= 0 Then Return 0
        WinklerBeta = beta2 ^ 0.25

    End Function

    ''' <summary>
    ''' Fi, Zeta, Psi and Teta are the decaying functions of beta * x. At x = 0 they equal 1, 0, 1
    ''' and 1, and at beta * x = pi the factor Exp(-pi) is about 0.043.
    ''' </summary>
    Friend Function WinklerFnFi(ByVal beta As Double, ByVal x As Double) As Double
        Dim beta_x As Double

        beta_x = beta * x
        WinklerFnFi = Math.Exp(-beta_x) * (Math.Cos(beta_x) + Math.Sin(beta_x))

    End Function

    Friend Function WinklerFnZeta(ByVal beta As Double, ByVal x As Double) As Double
        Dim beta_x As Double

        beta_x = beta * x
        WinklerFnZeta = Math.Exp(-beta_x) * Math.Sin(beta_x)

    End Function

    Friend Function WinklerFnPsi(ByVal beta As Double, ByVal x As Double) As Double
        Dim beta_x As Double

        beta_x = beta * x
        WinklerFnPsi = Math.Exp(-beta_x) * (Math.Cos(beta_x) - Math.Sin(beta_x))

    End Function

    Friend Function WinklerFnTeta(ByVal beta As Double, ByVal x As Double) As Double
        Dim beta_x As Double

        beta_x = beta * x
        WinklerFnTeta = Math.Exp(-beta_x) * Math.Cos(beta_x)

    End Function

    ''' <summary>Spostamento interno dovuto a un carico trasversale concentrato su di una trave infinita in un letto di suolo</summary>
    ''' <param name="model">Modulo elastico del materiale della trave  (N/m²)</param>
    ''' <param name="momj">Momento di inerzia della trave attorno all'asse Z  (m4)</param>
    ''' <param name="modk">Modulo di suolo  (N/m³)</param>
    ''' <param name="fy">Forza concentrata agente in un punto della trave (N)</param>
    ''' <param name="x">Ascissa di calcolo (x>0 --> lato positivo, x<0 --> lato negativo) (m)</param>
    ''' <returns>Spostamento interno dovuto a un carico trasversale concentrato su di una trave infinita in un letto di suolo (m)</returns>
    ''' <remarks><pre>
    ''' Il carico è nella direzione Y positiva
    ''' Uff = Fy * Fi(beta,x) / (8 EJ beta^3)</pre></remarks>
    Public Function WinklerInfCarConSpoY(ByVal model As Double, ByVal momj As Double, ByVal modk As Double, ByVal fy As Double,
                                         ByVal x As Double) As Double
        Dim beta As Double

        'Spostamento interno
        beta = WinklerBeta(model, momj, modk)
        ' The deflection is symmetric about the load, and x is ByVal, so flipping its sign stays
        ' local. Since 4 * EJ * beta^4 = modk, the value at x = 0 equals fy * beta / (2 * modk).
        If x < 0 Then x = -x
        WinklerInfCarConSpoY = fy * WinklerFnFi(beta, x) / (8 * model * momj * beta ^ 3)

    End Function

    ''' <summary>Rotazione interna dovuta a un carico trasversale concentrato su di una trave infinita in un letto di suolo</summary>
    ''' <param name="model">Modulo elastico del materiale della trave  (N/m²)</param>
    ''' <param name="momj">Momento di inerzia della trave attorno all'asse Z  (m4)</param>
    ''' <param name="modk">Modulo di suolo  (N/m³)</param>
    ''' <param name="fy">Forza concentrata agente in un punto della trave (N)</param>
    ''' <param name="x">Ascissa di calcolo (x>0 --> lato positivo, x<0 --> lato negativo) (m)</param>
    ''' <returns>Rotazione interna dovuta a un carico trasversale concentrato su di una trave infinita in un letto di suolo (rad)</returns>
    ''' <remarks><pre>
    ''' Il carico è nella direzione Y positiva
    ''' rho = -Fy * Zeta(beta,x) / (4 EJ beta^2)</pre></remarks>
    Public Function WinklerInfCarConRot(ByVal model As Double, ByVal momj As Double, ByVal modk As Double, ByVal fy As Double,
                                        ByVal x As Double) As Double
        Dim beta As Double, segno As Double

        'Rotazione interna
        beta = WinklerBeta(model, momj, modk)
        ' The rotation is antisymmetric: for positive fy it is negative on the positive side.
        segno = -1
        If x < 0 Then
            x = -x
            segno = 1
        End If
        WinklerInfCarConRot = segno * fy * WinklerFnZeta(beta, x) / (4 * model * momj * beta ^ 2)

    End Function

    ''' <summary>Taglio interno dovuto a un carico trasversale concentrato su di una trave infinita in un letto di suolo</summary>
    ''' <param name="model">Modulo elastico del materiale della trave  (N/m²)</param>
    ''' <param name="momj">Momento di inerzia della trave attorno all'asse Z  (m4)</param>
    ''' <param name="modk">Modulo di suolo  (N/m³)</param>
    ''' <param name="fy">Forza concentrata agente in un punto della trave (N)</param>
    ''' <param name="x">Ascissa di calcolo (x>0 --> lato positivo, x<0 --> lato negativo) (m)</param>
    ''' <returns>Taglio interno dovuto a un carico trasversale concentrato su di una trave infinita in un letto di suolo (N)</returns>
    ''' <remarks><pre>
    ''' Il carico è nella direzione Y positiva
    ''' Tau = -Fy * Theta(beta,x) / 2</pre></remarks>
    Public Function WinklerInfCarConTag(ByVal model As Double, ByVal momj As Double, ByVal modk As Double, ByVal fy As Double,
                                        ByVal x As Double) As Double

        Dim beta As Double, segno As Double

        'Sforzo di taglio
        beta = WinklerBeta(model, momj, modk)
        ' The shear jumps by fy under the load: +fy/2 just right of it and -fy/2 just left. x = 0
        ' itself takes the positive side.
        segno = 1
        If x < 0 Then
            x = -x
            segno = -1
        End If
        WinklerInfCarConTag = segno * fy * WinklerFnTeta(beta, x) / 2

    End Function

    ''' <summary>Momento flettente interno dovuto a un carico trasversale concentrato su di una trave infinita in un letto di suolo</summary>
    ''' <param name="model">Modulo elastico del materiale della trave  (N/m²)</param>
    ''' <param name="momj">Momento di inerzia della trave attorno all'asse Z  (m4)</param>
    ''' <param name="modk">Modulo di suolo  (N/m³)</param>
    ''' <param name="fy">Forza concentrata agente in un punto della trave (N)</param>
    ''' <param name="x">Ascissa di calcolo (x>0 --> lato positivo, x<0 --> lato negativo) (m)</param>
    ''' <returns>Momento flettente dovuto a un carico trasversale concentrato su di una trave infinita in un letto di suolo (N*m)</returns>
    ''' <remarks><pre>
    ''' Il carico è nella direzione Y positiva
    ''' Mz = -Fy * Psi(beta,x) / (4 * beta)</pre></remarks>
    Public Function WinklerInfCarConMom(ByVal model As Double, ByVal momj As Double, ByVal modk As Double, ByVal fy As Double,
                                        ByVal x As Double) As Double
        Dim beta As Double

        'momento flettente
        beta = WinklerBeta(model, momj, modk)
        If x < 0 Then x = -x
        ' Symmetric, with its peak of -fy / (4 * beta) at x = 0.
        WinklerInfCarConMom = -fy * WinklerFnPsi(beta, x) / (4 * beta)

    End Function

    ''' <summary>Spostamento interno dovuto a un carico flettente concentrato su di una trave infinita in un letto di suolo</summary>
    ''' <param name="model">Modulo elastico del materiale della trave  (N/m²)</param>
    ''' <param name="momj">Momento di inerzia della trave attorno all'asse Z  (m4)</param>
    ''' <param name="modk">Modulo di suolo  (N/m³)</param>
    ''' <param name="mz">Momento flettente concentrato agente in un punto della trave (N*m)</param>
    ''' <param name="x">Ascissa di calcolo (x>0 --> lato positivo, x<0 --> lato negativo) (m)</param>
    ''' <returns>Spostamento interno dovuto a un carico flettente concentrato su di una trave infinita in un letto di suolo (m)</returns>
    ''' <remarks><pre>
    ''' Il carico è nella direzione Z positiva
    ''' Uff = Mz * Zeta(beta,x) / (4 * EJ * beta^2)</pre></remarks>
    Public Function WinklerInfCopConSpoY(ByVal model As Double, ByVal momj As Double, ByVal modk As Double, ByVal mz As Double,
                                         ByVal x As Double) As Double
        Dim beta As Double, segno As Double

        'Spostamento interno
        beta = WinklerBeta(model, momj, modk)
        ' The deflection under a couple is antisymmetric and is zero at x = 0, since Zeta(0) = 0.
        segno = 1
        If x < 0 Then
            x = -x
            segno = -1
        End If
        WinklerInfCopConSpoY = segno * mz * WinklerFnZeta(beta, x) / (4 * model * momj * beta ^ 2)

    End Function

    ''' <summary>Rotazione interna dovuta a un carico flettente concentrato su di una trave infinita in un letto di suolo</summary>
    ''' <param name="model">Modulo elastico del materiale della trave  (N/m²)</param>
    ''' <param name="momj">Momento di inerzia della trave attorno all'asse Z  (m4)</param>
    ''' <param name="modk">Modulo di suolo  (N/m³)</param>
    ''' <param name="mz">Momento flettente concentrato agente in un punto della trave (N*m)</param>
    ''' <param name="x">Ascissa di calcolo (x>0 --> lato positivo, x<0 --> lato negativo) (m)</param>
    ''' <returns>Rotazione interna dovuta a un carico flettente concentrato su di una trave infinita in un letto di suolo (rad)</returns>
    ''' <remarks><pre>
    ''' Il carico è nella direzione Z positiva
    ''' rho = Mz * Psi(beta,x) / (4 * EJ * beta)</pre></remarks>
    Public Function WinklerInfCopConRot(ByVal model As Double, ByVal momj As Double, ByVal modk As Double, ByVal mz As Double,
                                        ByVal x As Double) As Double
        Dim beta As Double

        'Rotazione interna
        beta = WinklerBeta(model, momj, modk)
        If x < 0 Then x = -x
        ' Symmetric; at x = 0 the rotation is mz / (4 * EJ * beta).
        WinklerInfCopConRot = mz * WinklerFnPsi(beta, x) / (4 * model * momj * beta)

    End Function

    ''' <summary>Taglio interno dovuto a un carico flettente concentrato su di una trave infinita in un letto di suolo</summary>
    ''' <param name="model">Modulo elastico del materiale della trave  (N/m²)</param>
    ''' <param name="momj">Momento di inerzia della trave attorno all'asse Z  (m4)</param>
    ''' <param name="modk">Modulo di suolo  (N/m³)</param>
    ''' <param name="mz">Momento flettente concentrato agente in un punto della trave (N*m)</param>
    ''' <param name="x">Ascissa di calcolo (x>0 --> lato positivo, x<0 --> lato negativo) (m)</param>
    ''' <returns>Taglio interno dovuto a un carico flettente concentrato su di una trave infinita in un letto di suolo (N)</returns>
    ''' <remarks><pre>
    ''' Il carico è nella direzione Z positiva
    ''' Tau = Mz * Fi(beta,x) * beta / 2</pre></remarks>
    Public Function WinklerInfCopConTag(ByVal model As Double, ByVal momj As Double, ByVal modk As Double, ByVal mz As Double,
                                        ByVal x As Double) As Double
        Dim beta As Double

        'Sforzo di taglio
        beta = WinklerBeta(model, momj, modk)
        If x < 0 Then x = -x
        ' Symmetric, equal to mz * beta / 2 at x = 0.
        WinklerInfCopConTag = mz * beta * WinklerFnFi(beta, x) / 2

    End Function

    ''' <summary>Momento flettente interno dovuto a un carico flettente concentrato su di una trave infinita in un letto di suolo</summary>
    ''' <param name="model">Modulo elastico del materiale della trave  (N/m²)</param>
    ''' <param name="momj">Momento di inerzia della trave attorno all'asse Z  (m4)</param>
    ''' <param name="modk">Modulo di suolo  (N/m³)</param>
    ''' <param name="mz">Momento flettente concentrato agente in un punto della trave (N*m)</param>
    ''' <param name="x">Ascissa di calcolo (x>0 --> lato positivo, x<0 --> lato negativo) (m)</param>
    ''' <returns>Momento flettente interno dovuto a un carico flettente concentrato su di una trave infinita in un letto di suolo (N*m)</returns>
    ''' <remarks><pre>
    ''' Il carico è nella direzione Z positiva
    ''' Mz = -Mzf * Theta(beta,x) / 2</pre></remarks>
    Public Function WinklerInfCopConMom(ByVal model As Double, ByVal momj As Double, ByVal modk As Double, ByVal mz As Double,
                                        ByVal x As Double) As Double
        Dim beta As Double, segno As Double

        'momento flettente
        beta = WinklerBeta(model, momj, modk)
        ' The moment jumps by mz at the couple: -mz/2 just right of it and +mz/2 just left. x = 0
        ' takes the right side.
        segno = -1
        If x < 0 Then
            x = -x
            segno = 1
        End If
        WinklerInfCopConMom = segno * mz * WinklerFnTeta(beta, x) / 2

    End Function
#End Region

#Region "--- Trave elastica in un mezzo elastico (suolo di Winkler) ---"
    ''' <summary>Calcola il parametro Delta del sistema di Winkler, applicabile a travi che possono uscire dal suolo</summary>
    ''' <param name="model">Modulo elastico del materiale della trave (N/m²)</param>
    ''' <param name="asez">Area della sezione della trave (m²)</param>
    ''' <param name="modk">Modulo di suolo (N/m³)</param>
    ''' <returns>Coefficiente delta di Winkler (1/m)</returns>
    ''' <remarks><pre>
    ''' Definizione di delta:
    ''' delta = k / (EA)
    ''' Equazione differenziale della linea elastica:
    ''' EAy'''' = -ky</pre></remarks>
    Public Function WinklerDelta(ByVal model As Double, ByVal asez As Double, ByVal modk As Double) As Double
        Dim beta2 As Double

        ' Square root of k / (EA), the exponential rate of the axial solution.
        beta2 = modk / (model * asez)
        ' A zero return leads to a zero divisor in the axial routines below, because Exp(0) - 1 =
        ' 0.
        If beta2 <= 0 Then Return 0
        WinklerDelta = Math.Sqrt(beta2)

    End Function

    Friend Function WinklerFnKappa(ByVal delta As Double, ByVal x As Double) As Double
        Dim delta_x As Double

        delta_x = delta * x
        ' Exp overflows to Infinity once delta * x passes about 709.78, the largest exponent a
        ' Double can hold.
        WinklerFnKappa = Math.Exp(delta_x)

    End Function

    ''' <summary>Spostamento in una trave elastica appoggiata ad un suolo con compressione e trazione elastica</summary>
    ''' <param name="lun">lunghezza della trave (m)</param>
    ''' <param name="asez">Area della sezione trasversale dell'asta (m2)</param>
    ''' <param name="modEl">Modulo elastico dell'acciaio (N/m2)</param>
    ''' <param name="modk">Modulo di suolo  (N/m³)</param>
    ''' <param name="sx0">Spostamento in X del nodo iniziale (m)</param>
    ''' <param name="sx1">Spostamento in X del nodo finale (m)</param>
    ''' <param name="p0x">Intensita' del carico distribuito all'inizio (N/m)</param>
    ''' <param name="p1x">Intensita' del carico distribuito alla fine (N/m)</param>
    ''' <param name="x">Distanza dall'inizio al punto in cui si ottenere lo spostamento (m)</param>
    ''' <returns>Deformazione derezione X di un'asta rettilinea (m)</returns>
    ''' <remarks><pre>
    ''' L'inizio e' il nodo numero 1 normale, analogamente per la fine</pre></remarks>
    Public Function WinklerDeformazioneAssialeTrave(ByVal lun As Double, ByVal asez As Double, ByVal modEl As Double, ByVal modk As Double,
                                                    ByVal sx0 As Double, ByVal sx1 As Double,
                                                    ByVal p0x As Double, ByVal p1x As Double, x As Double) As Double
        Dim lam As Double, delta_x As Double, delta_lun As Double, delta_2_lun As Double, delta_2_lun_meno_x As Double, delta_lun_meno_x As Double
        Dim a, b, c, d As Double
        Dim sx3 As Double

        lam = WinklerDelta(modEl, asez, modk)

        delta_x = WinklerFnKappa(lam, lun + x)
        delta_2_lun = WinklerFnKappa(lam, 2 * lun)
        delta_lun_meno_x = WinklerFnKappa(lam, x)
        delta_2_lun_meno_x = WinklerFnKappa(lam, 2 * lun - x)
        delta_lun = WinklerFnKappa(lam, lun - x)

        ' The exponents reach 2 * lam * lun, so lam * lun must stay below about 355. Past that the
        ' ratio becomes Infinity / Infinity = NaN. c is also zero when modk is zero.
        a = delta_2_lun - 1.0#
        b = modk * lun
        c = a * b

        d = delta_x * lun * modk * sx1 + delta_lun_meno_x * lun * p0x - delta_x * lun * p1x _
              - delta_lun_meno_x * lun * modk * sx0 + delta_2_lun_meno_x * lun * modk * sx0 _
              - delta_lun * lun * modk * sx1 + delta_lun * lun * p1x _
              - delta_2_lun_meno_x * lun * p0x + delta_2_lun * lun * p0x - lun * p0x _
              + delta_2_lun * x * p1x - x * p1x - delta_2_lun * x * p0x + x * p0x

        ' At x = 0 every term except the sx0 ones cancels and d / c equals sx0. At x = lun the
        ' same happens with sx1, so both end displacements are met exactly.
        sx3 = d / c

        WinklerDeformazioneAssialeTrave = sx3

    End Function
    ''' <summary>Sollecitazione assiale in una trave elastica appoggiata ad un suolo con compressione e trazione elastica</summary>
    ''' <param name="lun">lunghezza della trave (m)</param>
    ''' <param name="asez">Area della sezione trasversale dell'asta (m2)</param>
    ''' <param name="modEl">Modulo elastico dell'acciaio (N/m2)</param>
    ''' <param name="modk">Modulo di suolo  (N/m³)</param>
    ''' <param name="sx0">Spostamento in X del nodo iniziale (m)</param>
    ''' <param name="sx1">Spostamento in X del nodo finale (m)</param>
    ''' <param name="p0x">Intensita' del carico distribuito all'inizio (N/m)</param>
    ''' <param name="p1x">Intensita' del carico distribuito alla fine (N/m)</param>
    ''' <param name="x">Distanza dall'inizio al punto in cui si ottenere lo sforzo normale (m)</param>
    ''' <returns>Sforzo normale in un'asta rettilinea (N)</returns>
    ''' <remarks><pre>
    ''' L'inizio e' il nodo numero 1 normale, analogamente per la fine</pre></remarks>
    Public Function WinklerSforzoNormaleTrave(ByVal lun As Double, ByVal asez As Double, ByVal modEl As Double, ByVal modk As Double,
                                              ByVal sx0 As Double, ByVal sx1 As Double,
                                              ByVal p0x As Double, ByVal p1x As Double, x As Double) As Double
        Dim lam As Double, delta_x As Double, delta_lun As Double, delta_2_lun As Double, delta_2_lun_meno_x As Double, delta_lun_meno_x As Double
        Dim a As Double, b As Double
        Dim ns3 As Double
        Dim radAmod0El, radmod0, radmod03 As Double

        lam = WinklerDelta(modEl, asez, modk)

        delta_2_lun = WinklerFnKappa(lam, 2 * lun)
        delta_x = WinklerFnKappa(lam, lun + x)
        delta_lun_meno_x = WinklerFnKappa(lam, x)
        delta_2_lun_meno_x = WinklerFnKappa(lam, 2 * lun - x)
        delta_lun = WinklerFnKappa(lam, lun - x)

        ' Powers of modk and of EA are taken separately here rather than through lam. The divisor
        ' a * b is the same as in WinklerDeformazioneAssialeTrave and has the same limits.
        radAmod0El = Math.Sqrt(asez * modEl)
        radmod0 = Math.Sqrt(modk)
        radmod03 = Math.Pow(modk, 1.5)

        a = delta_2_lun - 1.0#
        b = modk * lun
        ns3 = delta_x * lun * radmod03 * sx1 + delta_lun_meno_x * lun * radmod0 * p0x - delta_x * lun * radmod0 * p1x _
              - delta_lun_meno_x * lun * radmod03 * sx0 _
                - delta_2_lun_meno_x * lun * radmod03 * sx0 + delta_lun * lun * radmod03 * sx1 _
                 - delta_lun * lun * radmod0 * p1x + delta_2_lun_meno_x * radmod0 * lun * p0x _
                  + delta_2_lun * radAmod0El * p1x - radAmod0El * p1x _
                  - delta_2_lun * radAmod0El * p0x + radAmod0El * p0x
        ns3 = radAmod0El * ns3 / (a * b)

        WinklerSforzoNormaleTrave = ns3

    End Function

#End Region

#Region "--- Varie ---"

#Region "--- Enum ---"
    ''' <summary>
    ''' The numeric values are part of the serialized form. Renumbering or reordering members
    ''' changes what stored data means.
    ''' </summary>
    <Serializable()>
    Public Enum CarSol2d
        NorX = 0
        TagY = 1
        MomZ = 2
    End Enum
    <Serializable()>
    Public Enum CarSol3d
        NorX = 0
        NorY = 1
        NorZ = 2
        MomX = 3
        MomY = 4
        MomZ = 5
    End Enum
    ''' <summary>StatoAsseNeutro: valori possibili dell stato dell'asse neutro</summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Enum StatoAsseNeutro
        ''' <summary>
        ''' Indeterminato is 0, the default value of an unassigned field of this type.
        ''' </summary>
        Indeterminato = 0
        Interno = 1
        Esterno = 2
        Infinito = 3
    End Enum
    ''' <summary>StatoDefoSezione: valori possibili dell stato deformativo delle sezioni</summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Enum StatoDefoSezione
        ''' <summary>
        ''' Indeterminato is 0, the default value of an unassigned field of this type.
        ''' </summary>
        Indeterminato = 0
        Parzializzata = 1
        Tesa = 2
        Compressa = 3
        Indeformata = 4
    End Enum
#End Region

#End Region



End Module
