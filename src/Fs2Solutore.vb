Imports MideVan.Math
Imports MideVan.Matrici

#Region "Classi per la risoluzione del problema elastico con il metodo agli spostamenti e rigidezze dirette Fs2Solutore"
''' <summary>
''' Solves a plane model by the stiffness method with three degrees of freedom per node, splitting
''' the stiffness matrix into free (l) and restrained (v) blocks and solving only the free block.
''' </summary>
<System.Serializable()> _
Public NotInheritable Class Fs2Solutore

#Region " Attributi "
    '1 - Dichiarazione delle variabili membro della classe

    ' Informazioni sulla numerazione dei gdl ...
    Private Class InfoNodo
        Inherits System.Object
        Private m_uti As Boolean
        ''' <summary>
        ''' VB upper bound 2 gives three entries, one per degree of freedom of the node.
        ''' </summary>
        Private m_ind() As Integer = New Integer(2) {}

        ' Costruttori
        Friend Sub New()
            Me.New(False)
        End Sub
        Friend Sub New(ByVal uti As Boolean)
            MyBase.New()
            Me.m_uti = uti
            ' Indices stay -1 until FemNumerazioneNodi assigns them, and they keep that value for
            ' unused nodes.
            Me.m_ind(0) = -1 : Me.m_ind(1) = -1 : Me.m_ind(2) = -1
        End Sub

        ' Proprietà
        Friend Property Utilizzato() As Boolean
            Get
                Return Me.m_uti
            End Get
            Set(ByVal value As Boolean)
                Me.m_uti = value
            End Set
        End Property
        ''' <summary>
        ''' Default property, so imp(igdl) reads the global equation index of degree of freedom
        ''' igdl; indices below m_ngllib are free, the rest are restrained.
        ''' </summary>
        Friend Default Property IndiceEquazione(ByVal igdl As Integer) As Integer
            Get
                Return Me.m_ind(igdl)
            End Get
            Set(ByVal value As Integer)
                Me.m_ind(igdl) = value
            End Set
        End Property
    End Class

    ' Informazioni sulla numerazione dei gdl ...
    Private m_igdl As New SortedDictionary(Of Integer, InfoNodo)
    Private m_nnduti As Integer = 0 'Numero di nodi utilizzati
    Private m_nndnut As Integer = 0 'Numero di nodi NON utilizzati

    ' Numero di gdl liberi e vincolati impostati all'inizio della risoluzione ...
    Private m_ngllib As Integer = 0 'Numero di gdl liberi
    ''' <summary>
    ''' m_ngllib is also the offset subtracted from a restrained index to get its position in the v
    ''' blocks and vectors.
    ''' </summary>
    Private m_nglvin As Integer = 0 'Numero di gdl vincolati

    ' Sistema di equazioni: matrice di rigidezza ...
    Private m_k_ll As New MatMatrice  'Sotto-matrice di rigidezza k_ll
    ''' <summary>
    ''' Rows are free degrees of freedom, columns restrained ones; k_vl is the reverse.
    ''' </summary>
    Private m_k_lv As New MatMatrice  'Sotto-matrice di rigidezza k_lv
    Private m_k_vl As New MatMatrice  'Sotto-matrice di rigidezza k_vl
    Private m_k_vv As New MatMatrice  'Sotto-matrice di rigidezza k_vv

    'Fattorizzazione della matrice di rigidezza totale ...
    Private m_lu_ll As New MatFattLU

    'Sistema di equazioni: vettore dei termini noti ...
    Private m_f_lv As New MatVettore   'Vettore f_lv
    ''' <summary>
    ''' Holds the free loads before the solve and is read back as free displacements after it.
    ''' </summary>
    Private m_f_l As New MatVettore    'Termine noto f_l
    'Ordine dei gradi di libertà nei vettori dei termini noti 'LV' e delle incognite 'L' ...
    ' +------------------------------++------------------------------++------------------------------+
    ' | +----------++----------+     || +----------++----------+     || +----------++----------+     |
    ' | | dx nodo 0|| dx nodo x|     || | dy nodo 0|| dy nodo x|     || | dz nodo 0|| dz nodo x|     |
    ' | +----------++----------+     || +----------++----------+     || +----------++----------+     |
    ' | +----------++----------+     || +----------++----------+     || +----------++----------+     |
    ' | | dq nodo 0|| dq nodo x|     || | dp nodo 0|| dp nodo x|     || | dr nodo 0|| dr nodo x|     |
    ' | +----------++----------+     || +----------++----------+     || +----------++----------+     |
    ' +------------------------------++------------------------------++------------------------------+

    'Incognite nel vettore delle forze nodali ...
    Private m_f_vv As New MatVettore   'Vettore f_vv
    ''' <summary>
    ''' After the solve this holds the support reactions, in restrained order.
    ''' </summary>
    Private m_f_v As New MatVettore    'Termine f_v

    'Precisione per la verifica matrice singolare ...
    'Due numeri sono ritenuti praticamente nulli (zero) se la differenza,
    'in valore assoluto, è inferiore al valore di precisione impostato
    Private m_prec As Double = 0.00000001

#End Region

#Region " Procedure pubbliche che implementano l'algoritmo risolutivo del problema elastico "
#Region " Calcolo lineare "
    ' -----------------------------------------------------------------------------
    ' Calcola
    '
    ' Parametri
    '      m: IN, Modello su cui fare i calcoli
    ' -----------------------------------------------------------------------------
    Public Sub Calcola(ByVal m As Fs2Modello)
        Me.Calcola(m, True, True, True, True)
    End Sub
    ''' <summary>
    ''' Each flag forces every later stage; FemRisolviSistema always runs and reuses the last LU
    ''' factorization. The first call needs modgdl True, since numbering, block sizes and the
    ''' factorization exist only after it.
    ''' </summary>
    Public Sub Calcola(ByVal m As Fs2Modello, ByVal modgdl As Boolean, ByVal modrig As Boolean, ByVal modced As Boolean, ByVal modsol As Boolean)

        ' --- SINTASSI ---------------------------------------------------------------------------------------
        '           Calcola(m)

        ' --- ALGORITMO --------------------------------------------------------------------------------------

        ' Numerazione dei gradi di libertà ...
        If modgdl = True Then Me.FemNumerazioneNodi(m)

        ' Creazione delle matrici del sistema di equazioni ...
        If modgdl = True OrElse modrig = True Then Me.FemCreaMatrici(m)

        ' Riempimento delle matrici del sistema di equazioni ...
        If modgdl = True OrElse modrig = True Then Me.FemRiempiMatrici(m)

        ' Riempimento dei vettori vincoli e forze del sistema di equazioni ...
        If modgdl = True OrElse modrig = True OrElse modced = True Then Me.FemRiempiVettoriVincoli(m)
        ' m_f_l is overwritten by the solve, so it has to be rebuilt from m_f_lv and the loads
        ' before every solve.
        If modgdl = True OrElse modrig = True OrElse modced = True OrElse modsol = True Then Me.FemRiempiVettoriForze(m)

        ' Calcolo dello stato tensionale, delle deformazioni e degli spostamenti ...
        If modgdl = True OrElse modrig = True Then Me.FemCalcolaSistema(m)
        ' Reactions are obtained from the displacements, so they are valid only after this solve.
        Me.FemRisolviSistema(m)

    End Sub


#End Region
#Region " Calcolo NL "
    ' -----------------------------------------------------------------------------
    ' NonLineareAvvia
    '
    ' Parametri
    '   m: IN, Modello da calcolare
    '  pc: IN, se vero esegue il calcolo completo
    ' -----------------------------------------------------------------------------
    Public Sub NonLineareAvvia(ByVal m As Fs2Modello)
        Me.NonLineareAvvia(m, True)
    End Sub
    Public Sub NonLineareAvvia(ByVal m As Fs2Modello, ByVal pc As Boolean)

        ' --- SINTASSI ---------------------------------------------------------------------------------------
        '           NonLineareAvvia(m)

        ' --- DESCRIZIONE ------------------------------------------------------------------------------------
        ' Calcola le matrici costitutive iniziali (NL).

        ' --- ALGORITMO --------------------------------------------------------------------------------------
        ' Inizializzazione degli elementi non lineari
        For i As Integer = 0 To m.NumeroElementi - 1
            If m.Elemento(i).NonLineare = False Then Continue For

            ' Lancio del calcolo
            m.Elemento(i).NonLineareAvvia()
        Next
        ' pc True rebuilds everything; otherwise the stiffness and factorization from the previous
        ' run are reused and only loads and solve are repeated.
        If pc = True Then
            Me.Calcola(m)
        Else
            Me.Calcola(m, False, False, False, True)
        End If

    End Sub
    ' ------------------------------------------------------------------------------
    ' NonLineareItera
    '
    ' Parametri
    '       m: IN, Modello da calcolare
    ' Valore di ritorno
    '       Errore massimo sugli elementi non lineari
    ' -----------------------------------------------------------------------------
    Public Function NonLineareItera(ByVal m As Fs2Modello) As Double

        ' --- SINTASSI ---------------------------------------------------------------------------------------
        '           err = NonLineareItera(m)

        ' --- DESCRIZIONE ------------------------------------------------------------------------------------
        ' Calcola le matrici costitutive prossime (NL).

        ' --- ALGORITMO --------------------------------------------------------------------------------------
        ' Aggiornamento degli elementi non lineari
        For i As Integer = 0 To m.NumeroElementi - 1
            If m.Elemento(i).NonLineare = False Then Continue For

            ' Lancio del calcolo
            m.Elemento(i).NonLineareAggiorna()
        Next
        ' Only modsol is set, so the stiffness factorization from the last full run is reused for
        ' this iteration.
        Me.Calcola(m, False, False, False, True)

        ' Errore massimo
        Dim tmp As Double = 0
        ' Starts from zero, so a model with no nonlinear elements returns 0 and negative element
        ' errors never raise the result.
        For i As Integer = 0 To m.NumeroElementi - 1
            If m.Elemento(i).NonLineare = False Then Continue For

            ' Errore elementare
            Dim ele As Double = m.Elemento(i).NonLineareErrore()
            ' Massimo
            tmp = System.Math.Max(tmp, ele)
        Next

        Return tmp

    End Function


#End Region

#End Region

#Region " Procedure private usate nei calcoli "


#Region " Procedura che numera i gradi di libertà del problema "

    ''' <summary>
    ''' Numbers free degrees of freedom 0..m_ngllib-1 and restrained ones
    ''' m_ngllib..m_ngllib+m_nglvin-1. Nodes are keyed by Id, so a repeated Id makes Add throw.
    ''' </summary>
    Private Sub FemNumerazioneNodi(ByVal m As Fs2Modello)

        ' Inizializzazione delle grandezze ...
        Me.m_igdl.Clear()
        Me.m_nnduti = 0 'Numero di nodi utilizzati
        Me.m_nndnut = 0 'Numero di nodi NON utilizzati

        Me.m_ngllib = 0 'Numero di gdl liberi
        Me.m_nglvin = 0 'Numero di gdl vincolati

        ' Conto i nodi impegnati ed i relativi gradi di libertà liberi e vincolati ...
        For inod As Integer = 0 To m.NumeroNodi - 1

            ' Nodo impegnato e non sono impegnati
            Dim utilizzato As Boolean = m.NodoUtilizzato(inod)
            If utilizzato = True Then

                ' Conteggio gdl liberi e vincolati
                For igdl As Integer = 0 To 2
                    If m(inod).DatiGdl(igdl).Vincolato = False Then
                        Me.m_ngllib = Me.m_ngllib + 1
                    Else
                        Me.m_nglvin = Me.m_nglvin + 1
                    End If
                Next igdl
                ' Unused nodes get no equations at all, neither free nor restrained.
                Me.m_nnduti = Me.m_nnduti + 1

            Else
                Me.m_nndnut = Me.m_nndnut + 1
            End If

            ' Inizializzazione nelle strutture per la numerazione
            Me.m_igdl.Add(m(inod).Id, New InfoNodo(utilizzato))

        Next inod

        ' Inizializzazione degli indici di numerazione ...
        Dim indvin As Integer = 0
        ' Example: 4 used nodes, two fully restrained, give m_ngllib = 6 and m_nglvin = 6; free
        ' indices 0..5, restrained 6..11.
        Dim indlib As Integer = Me.m_ngllib

        ' Lascio il giro di una numerazione che parte dal fondo della matrice k ...
        For inod As Integer = 0 To m.NumeroNodi - 1

            ' Giro sui nodi IMpegnati ...
            Dim imp As InfoNodo = Me.m_igdl(m(inod).Id)
            ' This pass must apply the same used/restrained tests as the counting pass, or the
            ' indices overrun the counts.
            If imp.Utilizzato = False Then Continue For

            For igdl As Integer = 0 To 2
                If m(inod).DatiGdl(igdl).Vincolato = False Then
                    ' Free degrees of freedom are numbered from 0 through the counter indvin.
                    imp(igdl) = indvin
                    indvin += 1
                Else
                    ' Restrained degrees of freedom continue after all the free ones, through the
                    ' counter indlib.
                    imp(igdl) = indlib
                    indlib += 1
                End If
            Next igdl
        Next inod

    End Sub

#End Region

#Region " Inizializzazione delle matrici k ed f "

    ''' <summary>
    ''' Existing storage is zeroed and reused when its size already matches, otherwise a new one is
    ''' allocated.
    ''' </summary>
    Private Sub FemCreaMatrici(ByVal m As Fs2Modello)

        ' --- DESCRIZIONE ------------------------------------------------------------------------------------
        ' Inizializza le strutture dati per le matrici ed i vettori

        ' --- ALGORITMO --------------------------------------------------------------------------------------

        ' ... sotto-matrici di rigidezza ...
        If Me.m_k_ll.NumRig = Me.m_ngllib AndAlso Me.m_k_ll.NumCol = Me.m_ngllib Then
            ' Zeroing is needed because FemRiempiMatrici accumulates with +=.
            Me.m_k_ll.MatZero()
        Else
            Me.m_k_ll = New MatMatrice(Me.m_ngllib, Me.m_ngllib)
        End If
        If Me.m_k_lv.NumRig = Me.m_ngllib AndAlso Me.m_k_lv.NumCol = Me.m_nglvin Then
            Me.m_k_lv.MatZero()
        Else
            Me.m_k_lv = New MatMatrice(Me.m_ngllib, Me.m_nglvin)
        End If
        If Me.m_k_vl.NumRig = Me.m_nglvin AndAlso Me.m_k_vl.NumCol = Me.m_ngllib Then
            Me.m_k_vl.MatZero()
        Else
            Me.m_k_vl = New MatMatrice(Me.m_nglvin, Me.m_ngllib)
        End If
        If Me.m_k_vv.NumRig = Me.m_nglvin AndAlso Me.m_k_vv.NumCol = Me.m_nglvin Then
            Me.m_k_vv.MatZero()
        Else
            Me.m_k_vv = New MatMatrice(Me.m_nglvin, Me.m_nglvin)
        End If

        ' ... vettori delle forze nodali ...
        If Me.m_f_lv.Numero = Me.m_ngllib Then
            Me.m_f_lv.VetZero()
        Else
            Me.m_f_lv = New MatVettore(Me.m_ngllib)
        End If
        If Me.m_f_l.Numero = Me.m_ngllib Then
            Me.m_f_l.VetZero()
        Else
            Me.m_f_l = New MatVettore(Me.m_ngllib)
        End If
        If Me.m_f_vv.Numero = Me.m_nglvin Then
            Me.m_f_vv.VetZero()
        Else
            Me.m_f_vv = New MatVettore(Me.m_nglvin)
        End If
        If Me.m_f_v.Numero = Me.m_nglvin Then
            Me.m_f_v.VetZero()
        Else
            Me.m_f_v = New MatVettore(Me.m_nglvin)
        End If


    End Sub

#End Region

#Region " Procedure che calcolano i coefficienti delle matrici k ed F dei sistemi agli spostamenti "
#Region " Riempimento delle matrici k del sistema di equazioni "

    Private Sub FemRiempiMatrici(ByVal m As Fs2Modello)

        ' --- DESCRIZIONE ------------------------------------------------------------------------------------
        ' Crea la matrice di rigidezza del corpo applicando i criteri FEM.

        ' --- ALGORITMO --------------------------------------------------------------------------------------
        ' ... giro sugli elementi del modello ...

        Dim kel As New MatMatrice(6, 6)
        ' kel starts at 6x6 (two nodes) and only grows, so CalcolaRigidezza must fill the leading
        ' 3*NumeroNodi block.
        For iele As Integer = 0 To m.NumeroElementi - 1

            ' ... abbozzo la dimensione della matrice Gi ...
            Dim ngdlel As Integer = 3 * m.Elemento(iele).NumeroNodi
            If ngdlel > kel.NumRig Then
                kel = New MatMatrice(ngdlel, ngdlel)
            End If

            ' ... elem. (g. di liber. link. elementare) ...
            m.Elemento(iele).CalcolaRigidezza(kel)

            ' ... giro sui nodi dell'elemento ...
            For inod0 As Integer = 0 To m.Elemento(iele).NumeroNodi - 1
                ' Element nodes are looked up without checking Utilizzato, so each of them must
                ' have been numbered.
                Dim i0 As InfoNodo = Me.m_igdl(m.Elemento(iele)(inod0).Id)
                For inod1 As Integer = 0 To m.Elemento(iele).NumeroNodi - 1
                    Dim i1 As InfoNodo = Me.m_igdl(m.Elemento(iele)(inod1).Id)

                    ' ... giro sui gradi di libertà dei nodi dell'elemento ...
                    For igdl0 As Integer = 0 To 2
                        For igdl1 As Integer = 0 To 2

                            ' ... riempimento della matrice ...
                            FemRiempiMatrice(m.Elemento(iele), kel, inod0, inod1, i0, i1, igdl0, igdl1)

                        Next igdl1
                    Next igdl0
                Next inod1
            Next inod0

        Next iele

    End Sub
    ''' <summary>
    ''' Scatters one element coefficient into k_ll, k_lv, k_vl or k_vv according to whether the row
    ''' and column degrees of freedom are restrained.
    ''' </summary>
    Private Sub FemRiempiMatrice(ByVal ele As Fs2Elemento, ByVal kgi As MatMatrice, _
                                 ByVal inod0 As Integer, ByVal inod1 As Integer, _
                                 ByVal ifn0 As InfoNodo, ByVal ifn1 As InfoNodo, _
                                 ByVal igdl0 As Integer, ByVal igdl1 As Integer)

        ' Posizione o meno in una delle 4 sotto-matrici ...
        If ele(inod0).DatiGdl(igdl0).Vincolato = False Then
            If ele(inod1).DatiGdl(igdl1).Vincolato = False Then
                FemRiempiMatriceLL(ele, kgi, inod0, inod1, ifn0, ifn1, igdl0, igdl1)
            Else
                FemRiempiMatriceLV(ele, kgi, inod0, inod1, ifn0, ifn1, igdl0, igdl1)
            End If
        Else
            If ele(inod1).DatiGdl(igdl1).Vincolato = False Then
                FemRiempiMatriceVL(ele, kgi, inod0, inod1, ifn0, ifn1, igdl0, igdl1)
            Else
                FemRiempiMatriceVV(ele, kgi, inod0, inod1, ifn0, ifn1, igdl0, igdl1)
            End If
        End If
    End Sub
    Private Sub FemRiempiMatriceLL(ByVal ele As Fs2Elemento, ByVal kgi As MatMatrice, _
                                   ByVal inod0 As Integer, ByVal inod1 As Integer, _
                                   ByVal ifn0 As InfoNodo, ByVal ifn1 As InfoNodo, _
                                   ByVal igdl0 As Integer, ByVal igdl1 As Integer)

        ' Local element index is 3 * node + dof; for example node 1, dof 2 gives 5.
        Dim r As Integer = (3 * inod0 + igdl0)
        Dim ril As Integer = ifn0(igdl0)
        Dim c As Integer = (3 * inod1 + igdl1)
        Dim cll As Integer = ifn1(igdl1)
        Me.m_k_ll(ril, cll) += kgi(r, c)

    End Sub
    Private Sub FemRiempiMatriceLV(ByVal ele As Fs2Elemento, ByVal kgi As MatMatrice, _
                                   ByVal inod0 As Integer, ByVal inod1 As Integer, _
                                   ByVal ifn0 As InfoNodo, ByVal ifn1 As InfoNodo, _
                                   ByVal igdl0 As Integer, ByVal igdl1 As Integer)

        Dim r As Integer = (3 * inod0 + igdl0)
        Dim ril As Integer = ifn0(igdl0)
        Dim c As Integer = (3 * inod1 + igdl1)
        ' Example: with m_ngllib = 10, global index 12 becomes column 2 of k_lv.
        Dim clv As Integer = ifn1(igdl1) - Me.m_ngllib
        Me.m_k_lv(ril, clv) += kgi(r, c)

    End Sub
    Private Sub FemRiempiMatriceVL(ByVal ele As Fs2Elemento, ByVal kgi As MatMatrice, _
                                   ByVal inod0 As Integer, ByVal inod1 As Integer, _
                                   ByVal ifn0 As InfoNodo, ByVal ifn1 As InfoNodo, _
                                   ByVal igdl0 As Integer, ByVal igdl1 As Integer)

        Dim r As Integer = (3 * inod0 + igdl0)
        ' The row is shifted by m_ngllib because k_vl rows start at the first restrained index.
        Dim rvl As Integer = ifn0(igdl0) - Me.m_ngllib
        Dim c As Integer = (3 * inod1 + igdl1)
        Dim cll As Integer = ifn1(igdl1)
        Me.m_k_vl(rvl, cll) += kgi(r, c)

    End Sub
    Private Sub FemRiempiMatriceVV(ByVal ele As Fs2Elemento, ByVal kgi As MatMatrice, _
                                   ByVal inod0 As Integer, ByVal inod1 As Integer, _
                                   ByVal ifn0 As InfoNodo, ByVal ifn1 As InfoNodo, _
                                   ByVal igdl0 As Integer, ByVal igdl1 As Integer)

        Dim r As Integer = (3 * inod0 + igdl0)
        Dim rvv As Integer = ifn0(igdl0) - Me.m_ngllib
        Dim c As Integer = (3 * inod1 + igdl1)
        Dim cvv As Integer = ifn1(igdl1) - Me.m_ngllib
        Me.m_k_vv(rvv, cvv) += kgi(r, c)

    End Sub

#End Region
#Region " Riempimento dei vettori vincoli delle equazioni "

    Private Sub FemRiempiVettoriVincoli(ByVal m As Fs2Modello)

        ' --- DESCRIZIONE ------------------------------------------------------------------------------------
        ' Riempie i vettori che contengono i valori dei vincoli (soddisfatti e distrutti)

        ' --- ALGORITMO --------------------------------------------------------------------------------------

        ' ... riempio il vettore f_vv ...
        Me.m_f_vv.VetZero()
        For inod As Integer = 0 To m.NumeroNodi - 1
            If m(inod).NumeroVincoli > 0 Then

                Dim imp As InfoNodo = Me.m_igdl(m(inod).Id)
                If imp.Utilizzato = False Then Continue For

                ' ... giro sui gdl impegnati del nodo ...
                For igdl As Integer = 0 To 2
                    If m(inod).DatiGdl(igdl).Vincolato = True Then
                        ' Prescribed displacements of the restrained degrees of freedom, stored at
                        ' their v position.
                        Me.m_f_vv(imp(igdl) - m_ngllib) = m(inod).DatiGdl(igdl).Cedimento
                    End If
                Next igdl

            End If
        Next inod

        ' ... calcolo il vettore f_lv ...
        ' +------------++------------+   +------------++------------+   +------------+
        ' | +--------+ || +--------+ |   | +--------+ || +--------+ |   | +--------+ |
        ' | | k_11lv | || | k_1vlv | |   | | k_11ll | || | k_1vll | |   | | u_1lli | |
        ' | +--------+ || +--------+ |   | +--------+ || +--------+ |   | +--------+ |
        ' |            ||            | * |            ||            | = |            |
        ' | +--------+ || +--------+ |   | +--------+ || +--------+ |   | +--------+ |
        ' | | k_21lv | || | k_2vlv | |   | | k_21ll | || | k_2vll | |   | | u_2lli | |
        ' | +--------+ || +--------+ |   | +--------+ || +--------+ |   | +--------+ |
        ' +------------++------------+   +------------++------------+   +------------+
        MatMatrici.MoltiplicaMatriceVetCol(Me.m_f_lv, Me.m_k_lv, Me.m_f_vv, False)
        ' f_lv = -k_lv * f_vv moves the known support displacements to the right-hand side of the
        ' free equations.
        Me.m_f_lv.Moltiplica(-1)

    End Sub

#End Region
#Region " Riempimento dei vettori forze delle equazioni "

    Private Sub FemRiempiVettoriForze(ByVal m As Fs2Modello)

        ' --- SINTASSI ---------------------------------------------------------------------------------------
        '           FemRiempiVettoriForze(m)

        ' --- DESCRIZIONE ------------------------------------------------------------------------------------
        ' Riempie i vettori delle forze pe il calcolo degli spostamenti nodali

        ' --- ALGORITMO --------------------------------------------------------------------------------------
        ' Calcolo del valore del vettore f_l
        For i0 As Integer = 0 To Me.m_f_lv.Numero - 1
            ' Starting from f_lv keeps the contribution of the support displacements in the free
            ' loads.
            Me.m_f_l(i0) = Me.m_f_lv(i0)
        Next i0

        ' Forze nodali applicate ad ogni singolo grado di libertà libero ndi ...
        For inod As Integer = 0 To m.NumeroNodi - 1
            If m(inod).NumeroForze > 0 Then

                Dim imp As InfoNodo = Me.m_igdl(m(inod).Id)
                If imp.Utilizzato = False Then Continue For

                ' ... giro sui gdl impegnati del nodo ...
                For igdl As Integer = 0 To 2
                    If m(inod).DatiGdl(igdl).Vincolato = False Then
                        ' Forces on restrained degrees of freedom are skipped here; they do not
                        ' enter the free equations.
                        Me.m_f_l(imp(igdl)) += m(inod).RisultanteForze(igdl)
                    End If
                Next igdl

            End If
        Next inod

        ' Carichi distribuiti sui lati dell'elemento e gravità...
        Dim flen As New MatVettore(6)
        For iele As Integer = 0 To m.NumeroElementi - 1
            If m.Elemento(iele).Caricato = False Then Continue For

            ' Dimensione del vettore delle forze locali
            Dim n As Integer = 3 * m.Elemento(iele).NumeroNodi
            If n > flen.Numero Then
                flen = New MatVettore(n)
            End If

            ' Calcolo delle forze nodali elementari ...
            m.Elemento(iele).CalcolaForzeNodali(flen)

            ' Addendo le forze nodali al vettore dei termini noti y_kei
            For inod As Integer = 0 To m.Elemento(iele).NumeroNodi - 1
                Dim imp As InfoNodo = Me.m_igdl(m.Elemento(iele)(inod).Id)
                For igdl As Integer = 0 To 2
                    If m.Elemento(iele)(inod).DatiGdl(igdl).Vincolato = False Then
                        ' Equivalent nodal forces from the element loads enter only at free
                        ' degrees of freedom; the restrained part is taken off the reactions in
                        ' FemRisolviSistema.
                        Me.m_f_l(imp(igdl)) += flen(3 * inod + igdl)
                    End If
                Next igdl
            Next inod

        Next iele

    End Sub

#End Region
#End Region
#Region " Calcolo dello stato tensionale delle deformazioni e degli spostamenti "

    ''' <summary>
    ''' Replaces near-zero rows of k_ll before factorizing, so that a free degree of freedom with no
    ''' stiffness does not make the factorization singular.
    ''' </summary>
    Private Sub FemCalcolaSistema(ByVal m As Fs2Modello)

        ' Pre-condizionamento vincoli singoli
        For il As Integer = 0 To Me.m_k_ll.NumRig - 1

            Dim scar, smax As Double
            Me.m_k_ll.MinMaxRig(il, scar, smax)
            ' m_prec is an absolute tolerance, not scaled by the size of the stiffness terms.
            If System.Math.Abs(scar) > Me.m_prec OrElse System.Math.Abs(smax) > Me.m_prec Then
                Continue For
            End If

            ' Annullo la riga
            If Me.m_prec > 0 Then
                For ic As Integer = 0 To Me.m_k_ll.NumCol - 1
                    Me.m_k_ll(il, ic) = 0
                Next ic
            End If
            ' A unit diagonal makes that degree of freedom solve to its own load: zero if
            ' unloaded.
            Me.m_k_ll(il, il) = 1
            If Me.m_f_l(il) <> 0 Then
                ' A load on a degree of freedom with no stiffness yields Double.MaxValue instead
                ' of a singular matrix.
                Me.m_f_l(il) = Double.MaxValue
            End If

        Next il

        ' Esecuzione della fattorizzazione LU della matrice dei coefficienti del sistema
        Me.m_lu_ll = New MatFattLU(Me.m_k_ll)
        ' This factorization is kept and reused by later solves until the stiffness is rebuilt.
        Me.m_lu_ll.Fattorizza()

    End Sub

    Private Sub FemRisolviSistema(ByVal m As Fs2Modello)

        ' Solves in place: from here on m_f_l holds the free displacements.
        Me.m_lu_ll.Risolvi(Me.m_f_l)

        ' Calcolo la f_v ...
        MatMatrici.MoltiplicaMatriceVetCol(Me.m_f_v, Me.m_k_vl, Me.m_f_l, False)
        ' Reactions follow f_v = k_vl·u_l + k_vv·u_v, with the second product added onto the
        ' first.
        MatMatrici.MoltiplicaMatriceVetCol(Me.m_f_v, Me.m_k_vv, Me.m_f_vv, True)

        ' Forze nodali di incastro perfetto ridotte ...
        Dim flen As New MatVettore(6)
        For iele As Integer = 0 To m.NumeroElementi - 1
            If m.Elemento(iele).Caricato = False Then Continue For

            ' Dimensione del vettore delle forze locali
            Dim n As Integer = 3 * m.Elemento(iele).NumeroNodi
            If n > flen.Numero Then
                flen = New MatVettore(n)
            End If

            ' Calcolo delle forze nodali elementari ...
            m.Elemento(iele).CalcolaForzeNodali(flen)

            ' Riduco le forze nodali da vincolare da sottrarre ...
            For inod As Integer = 0 To m.Elemento(iele).NumeroNodi - 1

                If m.Elemento(iele)(inod).NumeroVincoli > 0 Then
                    Dim i As InfoNodo = Me.m_igdl(m.Elemento(iele)(inod).Id)
                    For igdl As Integer = 0 To 2
                        If m.Elemento(iele)(inod).DatiGdl(igdl).Vincolato = True Then
                            ' The element loads' equivalent nodal forces at the restrained degrees
                            ' of freedom are taken off, so the reactions balance the applied
                            ' element loads.
                            Me.m_f_v(i(igdl) - Me.m_ngllib) -= flen(3 * inod + igdl)
                        End If
                    Next igdl
                End If

            Next inod

        Next iele

        ' Applico la f_l e f_v al modello ...
        For inod As Integer = 0 To m.NumeroNodi - 1
            Dim i As InfoNodo = Me.m_igdl(m(inod).Id)
            ' Unused nodes report zero displacement and zero reaction.
            If i.Utilizzato = False Then
                For igdl As Integer = 0 To 2
                    m(inod).DatiGdl(igdl).Reazione = 0
                    m(inod).DatiGdl(igdl).Spostamento = 0
                Next igdl
            Else
                For igdl As Integer = 0 To 2
                    If m(inod).DatiGdl(igdl).Vincolato = True Then
                        ' Restrained degrees of freedom report their prescribed displacement; free
                        ' ones report zero reaction.
                        m(inod).DatiGdl(igdl).Spostamento = m(inod).DatiGdl(igdl).Cedimento
                        m(inod).DatiGdl(igdl).Reazione = Me.m_f_v(i(igdl) - Me.m_ngllib)
                    Else
                        m(inod).DatiGdl(igdl).Spostamento = Me.m_f_l(i(igdl))
                        m(inod).DatiGdl(igdl).Reazione = 0
                    End If
                Next igdl
            End If
        Next inod

    End Sub

#End Region

#End Region

End Class
#End Region
