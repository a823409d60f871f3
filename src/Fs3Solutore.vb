''' <summary>
''' Classe che risolve il sistema agli elementi finiti
''' </summary>
''' <remarks></remarks>
<Serializable()> Public NotInheritable Class Fs3Solutore

#Region "Classe privata membro/costruttore"
  ''' <summary>
  ''' Classe interna privata che memorizza, per ciascun nodo, l'indice 
  ''' corrispondente dell'equazione associata al gdl del nodo stesso
  ''' </summary>
  ''' <remarks></remarks>
  Private Class InfoNodo

    ''' <summary>
    ''' Flag di utilizzazione del nodo
    ''' </summary>
    ''' <remarks></remarks>
    Private m_uti As Boolean

    ''' <summary>
    ''' Puntatore alle equazioni dei gradi di libertà del nodo
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ind(5) As Integer

    ''' <summary>
    ''' Costruttore interno di default
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New()

      ' Index -1 marks a dof with no equation. Unused nodes keep it, because FemNumerazioneNodi
      ' never numbers them, so check Utilizzato before reading their indices.
      m_uti = False
      m_ind(0) = -1
      m_ind(1) = -1
      m_ind(2) = -1
      m_ind(3) = -1
      m_ind(4) = -1
      m_ind(5) = -1

    End Sub

    ''' <summary>
    ''' Costruttore interno
    ''' </summary>
    ''' <param name="uti">
    ''' Flag di utilizzazione del nodo
    ''' </param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal uti As Boolean)

      m_uti = uti
      m_ind(0) = -1
      m_ind(1) = -1
      m_ind(2) = -1
      m_ind(3) = -1
      m_ind(4) = -1
      m_ind(5) = -1

    End Sub

    ''' <summary>
    ''' Proprietà Flag di utilizzazione del nodo
    ''' </summary>
    ''' <value>
    ''' Flag di utilizzazione
    ''' </value>
    ''' <remarks></remarks>
    Friend Property Utilizzato() As Boolean
      Get
        Return m_uti
      End Get
      Set(ByVal value As Boolean)
        m_uti = value
      End Set
    End Property

    ''' <summary>
    ''' Funzione di accesso al puntatore alle equazioni dei gradi di libertà del nodo
    ''' </summary>
    ''' <param name="igdl">
    ''' Indice del grado di libertà del nodo (0...5)
    ''' </param>
    ''' <value>
    ''' Indice dell'equazione associata al grado di libertà
    ''' </value>
    ''' <remarks></remarks>
    Default Friend Property IndiceEquazione(ByVal igdl As Integer) As Integer
      Get
        Return m_ind(igdl)
      End Get
      Set(ByVal value As Integer)
        m_ind(igdl) = value
      End Set
    End Property

  End Class
#End Region

#Region "Membri privati della classe"

#Region "Informazioni sul sistema generale da risolvere"
  ''' <summary>
  ''' Tabella degli identificatori ordinata del nodo (overload 0)
  ''' collegata con lo stato utilizzato e con la numerazione del gdl
  ''' </summary>
  ''' <remarks></remarks>
  Private m_igdl As New SortedDictionary(Of Integer, InfoNodo)()
#End Region

#Region "Dati del sistema agli elementi finiti"
  ''' <summary>
  ''' Numero di nodi utilizzati del modello
  ''' </summary>
  ''' <remarks></remarks>
  Private m_nnduti As Integer = 0
  ''' <summary>
  ''' Numero di nodi non utilizzati del modello
  ''' </summary>
  ''' <remarks></remarks>
  Private m_nndnut As Integer = 0
  ''' <summary>
  ''' Numero di gradi di libertà non vincolati
  ''' </summary>
  ''' <remarks></remarks>
  Private m_ngllib As Integer = 0
  ''' <summary>
  ''' Numero di gradi di libertà vincolati
  ''' </summary>
  ''' <remarks></remarks>
  Private m_nglvin As Integer = 0
#End Region

#Region "Matrici dimensionalmente utili"
  ''' <summary>
  ''' Matrice di rigidezza globale degli spostamenti non vincolati
  ''' con gli spostamenti non vincolati
  ''' </summary>
  ''' <remarks></remarks>
  Private m_k_ll As New MatMatrice()
  ''' <summary>
  ''' Matrice di rigidezza globale degli spostamenti non vincolati
  ''' con gli spostamenti vincolati
  ''' </summary>
  ''' <remarks></remarks>
  Private m_k_lv As New MatMatrice()
  ''' <summary>
  ''' Matrice di rigidezza globale degli spostamenti vincolati
  ''' con gli spostamenti non vincolati
  ''' </summary>
  ''' <remarks></remarks>
  Private m_k_vl As New MatMatrice()
  ''' <summary>
  ''' Matrice di rigidezza globale degli spostamenti vincolati
  ''' con gli spostamenti vincolati
  ''' </summary>
  ''' <remarks></remarks>
  Private m_k_vv As New MatMatrice()
  ''' <summary>
  ''' Fattorizzazione LU della matrice di rigidezza degli spostamenti
  ''' non vincolati con quelli non vincolati
  ''' </summary>
  ''' <remarks></remarks>
  Private m_lu_ll As New MatFattLU()
#End Region

#Region "Vettori dimensionalmente utili"
  ''' <summary>
  ''' Vettore delle forze esterne su spostamenti non vincolati
  ''' </summary>
  ''' <remarks></remarks>
  Private m_f_lv As New MatVettore()
  ''' <summary>
  ''' Vettore delle forze esterne su spostamenti non vincolati
  ''' </summary>
  ''' <remarks></remarks>
  Private m_f_l As New MatVettore()
  ''' <summary>
  ''' Vettore dei cedimenti vincolati
  ''' </summary>
  ''' <remarks></remarks>
  Private m_f_vv As New MatVettore()
  ''' <summary>
  ''' Vettore delle forze esterne su spostamenti vincolati
  ''' </summary>
  ''' <remarks></remarks>
  Private m_f_v As New MatVettore()
#End Region

  ''' <summary>
  ''' A row of m_k_ll whose extremes both lie within this value of zero is treated as having no
  ''' stiffness in FemCalcolaSistema. With 0 only exactly zero rows qualify.
  ''' </summary>
  Private m_prec As Double = 0.00000001

#End Region

#Region "Funzioni"
  ''' <summary>
  ''' Procedura che opera il calcolo agli elementi finiti
  ''' su un certo modello, ricodificandolo opportunamente
  ''' </summary>
  ''' <param name="m">
  ''' Modello sul quale operare il calcolo
  ''' </param>
  ''' <remarks></remarks>
  Public Sub Calcola(ByVal m As Fs3Modello)

    Calcola(m, True, True, True, True)

  End Sub
  ''' <summary>
  ''' Each step feeds the next. m_f_lv needs m_k_lv, m_f_l starts from m_f_lv, and the
  ''' factorization comes after the loads because it may overwrite entries of m_f_l. With only
  ''' modsol set, the loads are rebuilt and solved against the factorization already held, so a
  ''' full call on the same model must come first.
  ''' </summary>
  Public Sub Calcola(ByVal m As Fs3Modello, _
                     ByVal modgdl As Boolean, ByVal modrig As Boolean, _
                     ByVal modced As Boolean, ByVal modsol As Boolean)

    If modgdl Then
      FemNumerazioneNodi(m)
    End If
    If modgdl OrElse modrig Then
      FemCreaMatrici(m)
      FemRiempiMatrici(m)
    End If
    If modgdl OrElse modrig OrElse modced Then
      FemRiempiVettoriVincoli(m)
    End If
    If modgdl OrElse modrig OrElse modced OrElse modsol Then
      FemRiempiVettoriForze(m)
    End If
    If modgdl OrElse modrig Then
      FemCalcolaSistema(m)
    End If
    ' The solve always runs. Afterwards m_f_l is read back as the free displacements, so its
    ' loads have to be rebuilt before any later solve.
    FemRisolviSistema(m)

  End Sub

  ''' <summary>
  ''' Funzione che avvia il calcolo FEM
  ''' </summary>
  ''' <param name="m">
  ''' Modello di calcolo
  ''' </param>
  ''' <remarks></remarks>
  Public Sub NonLineareAvvia(ByVal m As Fs3Modello)

    NonLineareAvvia(m, True)

  End Sub

  ''' <summary>
  ''' Funzione che avvia il calcolo FEM
  ''' </summary>
  ''' <param name="m">
  ''' Modello di calcolo
  ''' </param>
  ''' <remarks></remarks>
  Public Sub NonLineareAvvia(ByVal m As Fs3Modello, _
                             ByVal pc As Boolean)

    For i As Integer = 0 To m.NumeroElementi - 1
      If Not m.Elemento(i).NonLineare Then Continue For
      m.Elemento(i).NonLineareAvvia()
    Next i

    ' With pc False, numbering, stiffness and factorization stay those of the previous full
    ' calculation on this model.
    If pc Then
      Calcola(m)
    Else
      Calcola(m, False, False, False, True)
    End If

  End Sub

  ''' <summary>
  ''' Funzione che effettua una iterazione di calcolo FEM
  ''' </summary>
  ''' <param name="m">
  ''' Modello di calcolo
  ''' </param>
  ''' <remarks></remarks>
  Public Function NonLineareItera(ByVal m As Fs3Modello) As Double

    Dim err, er As Double
    Dim i As Integer

    For i = 0 To m.NumeroElementi - 1
      If Not m.Elemento(i).NonLineare Then Continue For
      m.Elemento(i).NonLineareAggiorna()
    Next i

    ' Only the loads are rebuilt here. The stiffness matrices and their factorization stay those
    ' of the last full calculation.
    Calcola(m, False, False, False, True)

    ' Starting at 0 means the result is 0 when there are no nonlinear elements, and negative
    ' errors never lower it.
    err = 0.0
    For i = 0 To m.NumeroElementi - 1
      If Not m.Elemento(i).NonLineare Then Continue For
      er = m.Elemento(i).NonLineareErrore()
      err = Math.Max(err, er)
    Next i

    Return err

  End Function

  ''' <summary>
  ''' Funzione che assegna la numerazione ai gradi di libertà dei nodi
  ''' oltre che a calcolare alcuni dati importanti per il sistema globale
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub FemNumerazioneNodi(ByVal m As Fs3Modello)

    Dim icntlib As Integer, icntvin As Integer
    Dim i, j As Integer
    Dim uti As Boolean
    Dim ifn As InfoNodo
    Dim ib As Integer

    ' Cancella la vecchia tabella
    m_igdl.Clear()
    ' Azzera i contatori
    m_nnduti = 0
    m_nndnut = 0
    m_ngllib = 0
    m_nglvin = 0
    ' Scorre tutti i nodi del modello
    For i = 0 To m.NumeroNodi - 1 ' Utili
      ' Every node, used or not, enters m_igdl keyed by Id, so a repeated Id makes
      ' SortedDictionary.Add throw.
      uti = m.NodoUtilizzato(i)
      If uti Then
        '  Aggiorna i numeri
        For j = 0 To 5
          If Not m.Nodo(i).DatiGdl(j).Vincolato Then
            m_ngllib += 1
          Else
            m_nglvin += 1
          End If
        Next j
        m_nnduti += 1
      Else
        m_nndnut += 1
      End If
      ' Memorizza nel dizionario
      m_igdl.Add(m.Nodo(i).Id, New InfoNodo(uti))
    Next i

    ' Indici delle equazioni associate ai GDL
    icntlib = 0
    ' Restrained dofs are numbered after all free ones. With one free node and one fully
    ' restrained node, the free dofs get 0..5 and the restrained ones get 6..11. Subtracting
    ' m_ngllib later brings the restrained ones to 0..5 in the V blocks.
    icntvin = m_ngllib
    For i = 0 To m.NumeroNodi - 1

      ' Nodes are visited in model order, not in the sorted Id order of m_igdl, so equation
      ' numbers follow the model's node list.
      ifn = m_igdl.Item(m.Nodo(i).Id)
      If Not ifn.Utilizzato Then Continue For

      For j = 0 To 5
        If Not m.Nodo(i).DatiGdl(j).Vincolato Then
          ib = icntlib
          ifn.IndiceEquazione(j) = ib
          icntlib += 1
        Else
          ib = icntvin
          ifn.IndiceEquazione(j) = ib
          icntvin += 1
        End If
      Next j
    Next i

  End Sub

  ''' <summary>
  ''' Funzione che crea le matrici di rigidezza in base alla
  ''' numerazione effettuata in precedenza
  ''' </summary>
  ''' <param name="m">
  ''' Modello in esame
  ''' </param>
  ''' <remarks></remarks>
  Private Sub FemCreaMatrici(ByVal m As Fs3Modello)

    ' Storage is reused when the size already matches and reallocated otherwise. Either way it
    ' starts at zero, because the fill accumulates with +=.
    If m_k_ll.NumRig <> m_ngllib OrElse _
       m_k_ll.NumCol <> m_ngllib Then
      m_k_ll = New MatMatrice(m_ngllib, m_ngllib)
    Else
      m_k_ll.MatZero()
    End If
    If m_k_lv.NumRig <> m_ngllib OrElse _
       m_k_lv.NumCol <> m_nglvin Then
      m_k_lv = New MatMatrice(m_ngllib, m_nglvin)
    Else
      m_k_lv.MatZero()
    End If
    If m_k_vl.NumRig <> m_nglvin OrElse _
       m_k_vl.NumCol <> m_ngllib Then
      m_k_vl = New MatMatrice(m_nglvin, m_ngllib)
    Else
      m_k_vl.MatZero()
    End If
    If m_k_vv.NumRig <> m_nglvin OrElse _
       m_k_vv.NumCol <> m_nglvin Then
      m_k_vv = New MatMatrice(m_nglvin, m_nglvin)
    Else
      m_k_vv.MatZero()
    End If

    If m_f_lv.Numero <> m_ngllib Then
      m_f_lv = New MatVettore(m_ngllib)
    Else
      m_f_lv.VetZero()
    End If

    If m_f_l.Numero <> m_ngllib Then
      m_f_l = New MatVettore(m_ngllib)
    Else
      m_f_l.VetZero()
    End If

    If m_f_vv.Numero <> m_nglvin Then
      m_f_vv = New MatVettore(m_nglvin)
    Else
      m_f_vv.VetZero()
    End If

    If m_f_v.Numero <> m_nglvin Then
      m_f_v = New MatVettore(m_nglvin)
    Else
      m_f_v.VetZero()
    End If

  End Sub

  ''' <summary>
  ''' Funzione che riempie un modello ai f.e. in base alla numerazione effettuata, integrando
  ''' con Gauss e riempiendo il modello ai f.e. presente
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub FemRiempiMatrici(ByVal m As Fs3Modello)

    ' 12 x 12 fits an element with two nodes of 6 dofs each. It grows for larger elements and
    ' never shrinks, so only the top-left ngdl x ngdl part is meaningful for each element.
    Dim kgi As New MatMatrice(12, 12)
    Dim iel, ngdl, inod0, inod1 As Integer
    Dim ifn0, ifn1 As InfoNodo
    Dim igdl0, igdl1 As Integer

    For iel = 0 To m.NumeroElementi - 1
      ' Adegua KGI alle dimensioni dell'elemento
      ngdl = 6 * m.Elemento(iel).NumeroNodi
      If ngdl > kgi.NumRig Then kgi = New MatMatrice(ngdl, ngdl)
      ' Calcola la matrice di rigidezza dell'elemento
      m.Elemento(iel).CalcolaRigidezza(kgi)

      ' Nodi di colonna
      For inod1 = 0 To m.Elemento(iel).NumeroNodi - 1
        ' For every pair of element nodes, each of the 36 dof pairs is added into exactly one of
        ' the four blocks. Contributions of elements sharing a node sum up.
        ifn1 = m_igdl.Item(m.Elemento(iel).Nodo(inod1).Id)
        For inod0 = 0 To m.Elemento(iel).NumeroNodi - 1
          ifn0 = m_igdl.Item(m.Elemento(iel).Nodo(inod0).Id)
          ' GDL di colonna
          For igdl1 = 0 To 5
            For igdl0 = 0 To 5
              FemRiempiMatrice(m.Elemento(iel), _
                               kgi, _
                               inod0, inod1, _
                               ifn0, ifn1, _
                               igdl0, igdl1)
            Next igdl0
          Next igdl1
        Next inod0
      Next inod1
    Next iel

  End Sub

  Private Sub FemRiempiMatrice(ByVal ele As Fs3Elemento, _
                               ByVal kgi As MatMatrice, _
                               ByVal inod0 As Integer, _
                               ByVal inod1 As Integer, _
                               ByVal ifn0 As InfoNodo, _
                               ByVal ifn1 As InfoNodo, _
                               ByVal igdl0 As Integer, _
                               ByVal igdl1 As Integer)

    ' The row dof picks L or V and the column dof picks l or v: free/free goes to K_ll,
    ' free/restrained to K_lv, restrained/free to K_vl, restrained/restrained to K_vv.
    If Not ele.Nodo(inod0).DatiGdl(igdl0).Vincolato Then

      If Not ele.Nodo(inod1).DatiGdl(igdl1).Vincolato Then

        FemRiempiMatriceLL(ele, kgi, _
                           inod0, inod1, _
                           ifn0, ifn1, _
                           igdl0, igdl1)

      Else

        FemRiempiMatriceLV(ele, kgi, _
                           inod0, inod1, _
                           ifn0, ifn1, _
                           igdl0, igdl1)

      End If

    Else

      If Not ele.Nodo(inod1).DatiGdl(igdl1).Vincolato Then

        FemRiempiMatriceVL(ele, kgi, _
                           inod0, inod1, _
                           ifn0, ifn1, _
                           igdl0, igdl1)

      Else

        FemRiempiMatriceVV(ele, kgi, _
                           inod0, inod1, _
                           ifn0, ifn1, _
                           igdl0, igdl1)

      End If

    End If

  End Sub

  Private Sub FemRiempiMatriceLL(ByVal ele As Fs3Elemento, _
                                 ByVal kgi As MatMatrice, _
                                 ByVal inod0 As Integer, _
                                 ByVal inod1 As Integer, _
                                 ByVal ifn0 As InfoNodo, _
                                 ByVal ifn1 As InfoNodo, _
                                 ByVal igdl0 As Integer, _
                                 ByVal igdl1 As Integer)

    Dim ig0, ig1 As Integer
    Dim ir, ic As Integer

    ' Local element dof is 6 * node + dof. For example, node 1, dof 2 gives 8.
    ig0 = 6 * inod0 + igdl0
    ig1 = 6 * inod1 + igdl1

    ir = ifn0.IndiceEquazione(igdl0)
    ic = ifn1.IndiceEquazione(igdl1)

    m_k_ll(ir, ic) += kgi(ig0, ig1)

  End Sub

  Private Sub FemRiempiMatriceLV(ByVal ele As Fs3Elemento, _
                                 ByVal kgi As MatMatrice, _
                                 ByVal inod0 As Integer, _
                                 ByVal inod1 As Integer, _
                                 ByVal ifn0 As InfoNodo, _
                                 ByVal ifn1 As InfoNodo, _
                                 ByVal igdl0 As Integer, _
                                 ByVal igdl1 As Integer)

    Dim ig0, ig1 As Integer
    Dim ir, ic As Integer

    ig0 = 6 * inod0 + igdl0
    ig1 = 6 * inod1 + igdl1

    ir = ifn0.IndiceEquazione(igdl0)
    ' Restrained equation numbers start at m_ngllib, so subtracting it gives a column index
    ' starting at 0 in K_lv.
    ic = ifn1.IndiceEquazione(igdl1) - m_ngllib

    m_k_lv(ir, ic) += kgi(ig0, ig1)

  End Sub

  Private Sub FemRiempiMatriceVL(ByVal ele As Fs3Elemento, _
                                 ByVal kgi As MatMatrice, _
                                 ByVal inod0 As Integer, _
                                 ByVal inod1 As Integer, _
                                 ByVal ifn0 As InfoNodo, _
                                 ByVal ifn1 As InfoNodo, _
                                 ByVal igdl0 As Integer, _
                                 ByVal igdl1 As Integer)

    Dim ig0, ig1 As Integer
    Dim ir, ic As Integer

    ig0 = 6 * inod0 + igdl0
    ig1 = 6 * inod1 + igdl1

    ir = ifn0.IndiceEquazione(igdl0) - m_ngllib
    ic = ifn1.IndiceEquazione(igdl1)

    m_k_vl(ir, ic) += kgi(ig0, ig1)

  End Sub

  Private Sub FemRiempiMatriceVV(ByVal ele As Fs3Elemento, _
                                 ByVal kgi As MatMatrice, _
                                 ByVal inod0 As Integer, _
                                 ByVal inod1 As Integer, _
                                 ByVal ifn0 As InfoNodo, _
                                 ByVal ifn1 As InfoNodo, _
                                 ByVal igdl0 As Integer, _
                                 ByVal igdl1 As Integer)

    Dim ig0, ig1 As Integer
    Dim ir, ic As Integer

    ig0 = 6 * inod0 + igdl0
    ig1 = 6 * inod1 + igdl1

    ir = ifn0.IndiceEquazione(igdl0) - m_ngllib
    ic = ifn1.IndiceEquazione(igdl1) - m_ngllib

    m_k_vv(ir, ic) += kgi(ig0, ig1)

  End Sub

  ''' <summary>
  ''' Funzione che riempie il modello ai f.e. con i vettori dei vincoli
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub FemRiempiVettoriVincoli(ByVal m As Fs3Modello)

    Dim iv As Integer
    Dim ifn As InfoNodo
    Dim igdl, ieq As Integer

    ' Reset first, since only restrained dofs of used nodes with constraints are written below.
    m_f_vv.VetZero()

    For iv = 0 To m.NumeroNodi - 1
      If m.Nodo(iv).NumeroVincoli <= 0 Then Continue For
      ifn = m_igdl.Item(m.Nodo(iv).Id)
      If Not ifn.Utilizzato Then Continue For
      For igdl = 0 To 5
        If m.Nodo(iv).DatiGdl(igdl).Vincolato Then
          ieq = ifn.IndiceEquazione(igdl) - m_ngllib
          m_f_vv(ieq) = m.Nodo(iv).DatiGdl(igdl).Cedimento
        End If
      Next igdl
    Next iv

    ' Vettore m_f_lv
    MatMatrici.MoltiplicaMatriceVetCol(m_f_lv, m_k_lv, m_f_vv, False)
    ' This gives m_f_lv = -K_lv * u_v, the settlements moved to the right-hand side. A K_lv
    ' entry of 2000 with a settlement of 0.005 contributes -10.
    m_f_lv.Moltiplica(-1)

  End Sub

  ''' <summary>
  ''' Funzione che riempie il modello ai f.e. con i vettori delle forze
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub FemRiempiVettoriForze(ByVal m As Fs3Modello)

    Dim i As Integer
    Dim ifn As InfoNodo
    Dim igdl, ieq As Integer

    ' Parte sui nodi
    For i = 0 To m_f_lv.Numero - 1
      ' Loads start from the settlement term, so this must run after FemRiempiVettoriVincoli.
      m_f_l(i) = m_f_lv(i)
    Next i
    For i = 0 To m.NumeroNodi - 1
      If m.Nodo(i).NumeroForze <= 0 Then Continue For
      ifn = m_igdl.Item(m.Nodo(i).Id)
      If Not ifn.Utilizzato Then Continue For
      For igdl = 0 To 5
        ' Only free dofs have a row in m_f_l, so nodal forces on restrained dofs are not added
        ' here.
        If Not m.Nodo(i).DatiGdl(igdl).Vincolato Then
          ieq = ifn.IndiceEquazione(igdl)
          m_f_l(ieq) += m.Nodo(i).RisultanteForze(igdl)
        End If
      Next igdl
    Next i

    ' Parte sugli elementi
    Dim fele As New MatVettore(12)
    Dim iel, inod, ngdl As Integer

    For iel = 0 To m.NumeroElementi - 1
      If Not m.Elemento(iel).Caricato Then Continue For
      ngdl = 6 * m.Elemento(iel).NumeroNodi
      ' fele grows like kgi, and only its first ngdl entries are used.
      If ngdl > fele.Numero Then fele = New MatVettore(ngdl)
      m.Elemento(iel).CalcolaForzeNodali(fele)
      For inod = 0 To m.Elemento(iel).NumeroNodi - 1
        ifn = m_igdl.Item(m.Elemento(iel).Nodo(inod).Id)
        For igdl = 0 To 5
          If Not m.Elemento(iel).Nodo(inod).DatiGdl(igdl).Vincolato Then
            ieq = ifn.IndiceEquazione(igdl)
            m_f_l(ieq) += fele(6 * inod + igdl)
          End If
        Next igdl
      Next inod
    Next iel

  End Sub

  ''' <summary>
  ''' Funzione che mette a punto i calcoli sul sistema FEM prima
  ''' della soluzione (ad esempio la fattorizzazione)
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub FemCalcolaSistema(ByVal m As Fs3Modello)

    Dim imin As Double
    Dim imax As Double
    Dim i, j As Integer

    ' Ricerca di gradi di libertà senza rigidezza
    For i = 0 To m_k_ll.NumRig - 1
      m_k_ll.MinMaxRig(i, imin, imax)
      ' A free dof with no stiffness would make K_ll singular. Its row becomes an identity row
      ' so the LU factorization can proceed. Its displacement then equals m_f_l(i): 0 when
      ' unloaded, Double.MaxValue when loaded. Only the row is cleared; the column keeps its
      ' entries.
      If Math.Abs(imin) <= m_prec AndAlso _
         Math.Abs(imax) <= m_prec Then
        ' With m_prec at 0 the row is already all zeros, so the clearing is skipped.
        If m_prec > 0.0 Then
          For j = 0 To m_k_ll.NumCol - 1
            m_k_ll(i, j) = 0.0
          Next j
        End If
        m_k_ll(i, i) = 1.0
        If m_f_l(i) <> 0.0 Then m_f_l(i) = Double.MaxValue
      End If
    Next i
    ' Fattorizza la matrice nonvin-nonvin
    m_lu_ll = New MatFattLU(m_k_ll)
    m_lu_ll.Fattorizza()

  End Sub

  ''' <summary>
  ''' Funzione che risolve il sistema FEM e riempie il modello
  ''' </summary>
  ''' <param name="m">
  ''' Modello da risolvere
  ''' </param>
  ''' <remarks></remarks>
  Private Sub FemRisolviSistema(ByVal m As Fs3Modello)

    Dim fele As New MatVettore(12)
    Dim iel, ngdl, inod, igdl, ieq As Integer
    Dim ifn As InfoNodo

    ' Risolve il sistema
    m_lu_ll.Risolvi(m_f_l)
    ' Calcola M_F_v
    MatMatrici.MoltiplicaMatriceVetCol(m_f_v, m_k_vl, m_f_l, False)
    ' Reactions on restrained dofs are K_vl times the free displacements plus K_vv times the
    ' settlements, less the element loads subtracted below.
    MatMatrici.MoltiplicaMatriceVetCol(m_f_v, m_k_vv, m_f_vv, True)

    For iel = 0 To m.NumeroElementi - 1
      If Not m.Elemento(iel).Caricato Then Continue For
      ngdl = 6 * m.Elemento(iel).NumeroNodi
      If ngdl > fele.Numero Then fele = New MatVettore(ngdl)
      m.Elemento(iel).CalcolaForzeNodali(fele)
      For inod = 0 To m.Elemento(iel).NumeroNodi - 1
        ' Only nodes with constraints can carry restrained dofs.
        If m.Elemento(iel).Nodo(inod).NumeroVincoli <= 0 Then Continue For
        ifn = m_igdl.Item(m.Elemento(iel).Nodo(inod).Id)
        For igdl = 0 To 5
          If Not m.Elemento(iel).Nodo(inod).DatiGdl(igdl).Vincolato Then Continue For
          ieq = ifn.IndiceEquazione(igdl) - m_ngllib
          ' The element equivalent nodal loads acting on restrained dofs are removed from the
          ' reaction.
          m_f_v(ieq) -= fele(6 * inod + igdl)
        Next igdl
      Next inod
    Next iel

    ' Costola per nodo
    For inod = 0 To m.NumeroNodi - 1
      ifn = m_igdl.Item(m.Nodo(inod).Id)
      ' Unused nodes have index -1 everywhere, so they get zero results instead of a lookup.
      If Not ifn.Utilizzato Then
        For igdl = 0 To 5
          m.Nodo(inod).DatiGdl(igdl).Reazione = 0.0
          m.Nodo(inod).DatiGdl(igdl).Spostamento = 0.0
        Next igdl
      Else
        ' Costola per GDL
        For igdl = 0 To 5
          ieq = ifn.IndiceEquazione(igdl)
          If m.Nodo(inod).DatiGdl(igdl).Vincolato Then
            m.Nodo(inod).DatiGdl(igdl).Spostamento = m.Nodo(inod).DatiGdl(igdl).Cedimento
            m.Nodo(inod).DatiGdl(igdl).Reazione = m_f_v(ieq - m_ngllib)
          Else
            m.Nodo(inod).DatiGdl(igdl).Spostamento = m_f_l(ieq)
            m.Nodo(inod).DatiGdl(igdl).Reazione = 0.0
          End If
        Next igdl
      End If
    Next inod

  End Sub

#End Region

End Class
