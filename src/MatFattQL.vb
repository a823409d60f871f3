Imports System

Public NotInheritable Class MatFattQL
    ' Incapsula una matrice fattorizzata QL
    ' La matrice non viene modificata; il risultato viene reso available tramite opportuni metodi

  Private m_mat As MatMatrice    ' Referenza alla matrice da fattorizzare

  ' Private memeber utilizzati per l'esportazione del risultato
  Private m_d()       As Double                ' Autovalori; inizialmente contiene gli elementi della diagonale dopo fattoruzazione ed in output gli autovalori
  Private m_e()       As Double                ' Inizialmente contiene gli elementi extra-diagonali

  ''' <summary>
  ''' Both arrays stay Nothing, so Matrice must be assigned before Fattorizza.
  ''' </summary>
  Public Sub New()
    m_mat = Nothing
    m_d = Nothing
    m_e = Nothing
  End Sub

  Public Sub New(ByVal m As MatMatrice)
    m_mat = m
    ReDim m_d (m_mat.NumRig - 1)
    ReDim m_e (m_mat.NumRig - 1)
  End Sub

  Public Property Matrice As MatMatrice
    Get
      Return m_mat
    End Get
    Set(value As MatMatrice)
      m_mat = value
      ' Se è cambiata la dimensione della matrice ridimensiona il vettore
      If (m_d Is Nothing OrElse m_d.Length <> m_mat.NumRig) Then
        ReDim m_d (m_mat.NumRig - 1)
      Else  ' Se la dimensione non è cambiata, reinizializza il vettore
        Dim i As Integer
        For i = 0 To m_d.Length - 1
          m_d(i) = 0.0#
        Next i
      End If
      ' m_e is sized and reset independently of m_d, with the same rule: reallocate on a size
      ' change, otherwise zero it.
      If (m_e Is Nothing OrElse m_e.Length <> m_mat.NumRig) Then
        ReDim m_e (m_mat.NumRig - 1)
      Else  ' Se la dimensione non è cambiata, reinizializza il vettore
        Dim j As Integer
        For j = 0 To m_e.Length - 1
          m_e(j) = 0.0#
        Next j
      End If
   End Set
  End Property

  Public Sub Fattorizza(ByVal ord as Boolean)
    If (m_mat.Vuota) Then Throw (New Mat.ErrMatriceInadattaException("Matrice nulla."))
    If Not (m_mat.Quadrata) Then Throw (New Mat.ErrMatriceInadattaException("Matrice non quadrata."))
    ' Order matters: QlAuto works on the m_d and m_e that QlTridiag fills, and on m_mat as
    ' QlTridiag leaves it.
    MatMatrici.QlTridiag(m_mat, m_d, m_e)
    MatMatrici.QlAuto(m_d, m_e, m_mat)
    ' With ord True, QlOrdina receives both m_d and m_mat, so Autovalore(i) stays paired with
    ' the vector returned by Autovettore(i, ·).
    If (ord) Then MatMatrici.QlOrdina(m_d, m_mat)
  End Sub

  Public Function Autovalore(ByVal i As Integer) As Double
    ' Only the array bounds check i. The value is meaningful only after Fattorizza.
    Return m_d(i)
  End Function

  Public Function Autovettore(ByVal i As Integer, ByVal j As Integer) As Double
    ' Eigenvector i is column i of m_mat, so j selects the row (the component).
    Return m_mat(j, i)
  End Function

End Class
