Imports System

Public NotInheritable Class MatFattLU
    ' Incapsula una matrice fattorizzata LU
    ' La matrice non viene modificata; il risultato viene reso available tramite opportuni metodi

  Private m_mat As MatMatrice    ' Referenza alla matrice da fattorizzare

  ' Oggetti di servizio utilizzati durante la fattorizzazione
  Private m_indx() As Integer       ' Vettore di di indici
  Private m_d As Double             ' parametro d

  ''' <summary>
  ''' m_mat stays Nothing, so Matrice must be assigned before Fattorizza or Risolvi.
  ''' </summary>
  Public Sub New()
    m_mat = Nothing
    m_indx = Nothing
    m_d = 0.0
  End Sub

  Public Sub New(ByVal m As MatMatrice)
    m_mat = m
    ReDim m_indx(m_mat.NumRig - 1) ' Ridimensiona il vettore degli indici
    ' m_d is reset to 1.0 whenever a matrix is assigned, here and in the Matrice setter.
    m_d = 1.0
  End Sub

  Public Property Matrice As MatMatrice
    Get
      Return m_mat
    End Get
    Set(value As MatMatrice)
      m_mat = value
      ' Se è cambiata la dimensione della matrice ridimensiona il vettore degli indici
      If (m_indx Is Nothing OrElse m_indx.Length <> m_mat.NumRig) Then
        ReDim m_indx(m_mat.NumRig - 1) ' Ridimensiona il vettore degli indici
      Else  ' Se la dimensione non è cambiata, reinizializza il vettore degli indici
        Dim i As Integer
        For i = 0 To m_indx.Length - 1
          m_indx(i) = 0
        Next i
      End If
      m_d = 1.0
    End Set
  End Property

  Public Sub Fattorizza()
    ' An empty matrix is rejected before the squareness check, so it reports "Matrice nulla."
    ' rather than "non quadrata".
    If (m_mat.Vuota) Then Throw (New Mat.ErrMatriceInadattaException("Matrice nulla."))
    If Not (m_mat.Quadrata) Then Throw (New Mat.ErrMatriceInadattaException("Matrice non quadrata."))
    MatMatrici.LUFattorizza(m_mat, m_indx, m_d)
  End Sub

  ''' <summary>
  ''' m_indx holds what Fattorizza last wrote. After a Matrice assignment it is all zeros.
  ''' </summary>
  Public Sub Risolvi(ByVal v As MatVettore)
    If (v.Numero <> m_mat.NumRig OrElse m_indx.Length <> m_mat.NumRig) Then _
      Throw(New Mat.ErrVettoreInadattoException("Vettore con dimensione inadatta."))
    MatMatrici.LURisolvi(m_mat, m_indx, v)
  End Sub

End Class
