Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Xml


''' <summary>
''' Collezione con operazioni per matrici.
''' </summary>
Public Module MatMatrici
  ''' <summary>
  ''' The loop bound comes from a, so b and c need at least a.Numero elements. Any extra elements
  ''' are ignored.
  ''' </summary>
  Public Sub SommaVettori(a As MatVettore, b As MatVettore, c As MatVettore)
    For i = 0 To a.Numero - 1
      a(i) = b(i) + c(i)
    Next
  End Sub

  Public Sub SommaVettori(a As MatVettore, b As MatVettore)
    For i = 0 To a.Numero - 1
      a(i) += b(i)
    Next
  End Sub

  Public Sub SottraiVettori(a As MatVettore, b As MatVettore, c As MatVettore)
    For i = 0 To a.Numero - 1
      a(i) = b(i) - c(i)
    Next
  End Sub

  Public Sub SottraiVettori(a As MatVettore, b As MatVettore)
    For i = 0 To a.Numero - 1
      a(i) -= b(i)
    Next
  End Sub

  Public Sub MoltiplicaVettoreScalare(a As MatVettore, b As MatVettore, c As Double)
    For i = 0 To a.Numero - 1
      a(i) = b(i) * c
    Next
  End Sub

  Public Sub MoltiplicaVettoreScalare(a As MatVettore, b As Double)
    For i = 0 To a.Numero - 1
      a(i) *= b
    Next
  End Sub

  Public Sub CombLinVettori(a As MatVettore, b1 As MatVettore, c1 As Double, b2 As MatVettore, c2 As Double)
    For i = 0 To a.Numero - 1
      a(i) = c1 * b1(i) + c2 * b2(i)
    Next
  End Sub

  Public Function MoltiplicaVetRigVetCol(a As MatVettore, b As MatVettore) As Double
    Dim c As Double = 0
    For i = 0 To a.Numero - 1
      c += a(i) * b(i)
    Next
    Return c
  End Function

  Public Sub MoltiplicaVetColVetRig(a As MatMatrice, b As MatVettore, c As MatVettore)
    For i = 0 To b.Numero - 1
      For j = 0 To c.Numero - 1
        a(i, j) = b(i) * c(j)
      Next
    Next
  End Sub

  Public Sub MoltiplicaMatriceScalare(a As MatMatrice, b As MatMatrice, c As Double)
    For i = 0 To a.NumRig - 1
      For j = 0 To a.NumCol - 1
        a(i, j) = b(i, j) * c
      Next
    Next
  End Sub

  Public Sub MoltiplicaMatriceScalare(a As MatMatrice, b As Double)
    For i = 0 To a.NumRig - 1
      For j = 0 To a.NumCol - 1
        a(i, j) *= b
      Next
    Next
  End Sub

  ''' <summary>
  ''' a must not be the same object as b or c, because a(i, j) is cleared and accumulated while b
  ''' and c are still being read. With somma True the product is added to the existing contents of
  ''' a.
  ''' </summary>
  Public Sub MoltiplicaMatrici(a As MatMatrice, b As MatMatrice, c As MatMatrice, somma As Boolean)
    For i = 0 To b.NumRig - 1
      For j = 0 To c.NumCol - 1
        If Not somma Then
          a(i, j) = 0
        End If
        For k = 0 To b.NumCol - 1
          a(i, j) += b(i, k) * c(k, j)
        Next
      Next
    Next
  End Sub

  ''' <summary>
  ''' a = B C Bᵀ, added to a when somma is True. C must be square of size b.NumCol. a must not be
  ''' the same object as b.
  ''' </summary>
  Public Sub MoltiplicaMatriciBCBt(a As MatMatrice, b As MatMatrice, c As MatMatrice, somma As Boolean)
    ' m holds row i of B C, so each row of the product is formed once rather than per output
    ' element.
    Dim m(b.NumCol - 1) As Double
    For i = 0 To b.NumRig - 1
      For k = 0 To b.NumCol - 1
        m(k) = 0
        For j = 0 To b.NumCol - 1
          m(k) += b(i, j) * c(j, k)
        Next
      Next
      For j = 0 To b.NumRig - 1
        If Not somma Then
          a(i, j) = 0
        End If
        For k = 0 To b.NumCol - 1
          a(i, j) += m(k) * b(j, k)
        Next
      Next
    Next
  End Sub

  Public Sub MoltiplicaMatriceVetCol(a As MatVettore, b As MatMatrice, c As MatVettore, somma As Boolean)
    For i = 0 To b.NumRig - 1
      If Not somma Then
        a(i) = 0
      End If
      For j = 0 To b.NumCol - 1
        a(i) += b(i, j) * c(j)
      Next
    Next
  End Sub

  Public Sub MoltiplicaMatTraspVetCol(a As MatVettore, b As MatMatrice, c As MatVettore, somma As Boolean)
    For i = 0 To b.NumCol - 1
      If Not somma Then
        a(i) = 0
      End If
      For j = 0 To b.NumRig - 1
        a(i) += b(j, i) * c(j)
      Next
    Next
  End Sub

  Public Sub SommaMatrici(a As MatMatrice, b As MatMatrice, c As MatMatrice)
    For i = 0 To a.NumRig - 1
      For j = 0 To a.NumCol - 1
        a(i, j) = b(i, j) + c(i, j)
      Next
    Next
  End Sub

  Public Sub SommaMatrici(a As MatMatrice, b As MatMatrice)
    For i = 0 To a.NumRig - 1
      For j = 0 To a.NumCol - 1
        a(i, j) += b(i, j)
      Next
    Next
  End Sub

  Public Sub SottraiMatrici(a As MatMatrice, b As MatMatrice, c As MatMatrice)
    For i = 0 To a.NumRig - 1
      For j = 0 To a.NumCol - 1
        a(i, j) = b(i, j) - c(i, j)
      Next
    Next
  End Sub

  Public Sub SottraiMatrici(a As MatMatrice, b As MatMatrice)
    For i = 0 To a.NumRig - 1
      For j = 0 To a.NumCol - 1
        a(i, j) -= b(i, j)
      Next
    Next
  End Sub

  ''' <summary>
  ''' Crout decomposition with implicit partial pivoting, done in place. On return a holds L below
  ''' the diagonal (its unit diagonal is not stored) and U on and above it. indx(j) is the row
  ''' swapped with j, and d is +1 or -1 by the parity of the swaps. a must be square and indx at
  ''' least n long.
  ''' </summary>
  Public Sub LUFattorizza(a As MatMatrice, indx() As Integer, ByRef d As Double)
    Dim k As Integer
    Dim imax As Integer
    Dim n As Integer = a.NumRig
    If n <= 0 Then
      Exit Sub
    End If
    Dim amax As Double, dum As Double
    Dim vv(n - 1) As Double
    d = 1
    ' vv(i) is 1 over the largest magnitude in row i, so pivots are compared as if each row were
    ' scaled. For example, row (2, -5, 1) gives vv = 0.2. An all-zero row throws before any entry
    ' is changed.
    For i = 0 To n - 1
      amax = 0
      For j = 0 To n - 1
        dum = Math.Abs(a(i, j))
        If dum > amax Then
          amax = dum
        End If
      Next
      If amax = 0 Then
        Throw New Mat.ErrMatriceSingolareException("Matrice singolare durante la fattorizzazione: l'elemento piu' grande è zero.")
      End If
      vv(i) = 1 / amax
    Next
    For j = 0 To n - 1
      For i = 0 To j - 1
        dum = a(i, j)
        For k = 0 To i - 1
          dum = dum - a(i, k) * a(k, j)
        Next
        a(i, j) = dum
      Next
      amax = 0
      For i = j To n - 1
        dum = a(i, j)
        For k = 0 To j - 1
          dum = dum - a(i, k) * a(k, j)
        Next
        a(i, j) = dum
        dum = vv(i) * Math.Abs(dum)
        ' Using >= with amax starting at 0 guarantees that imax is set for every column, even when
        ' all candidates are zero.
        If dum >= amax Then
          amax = dum
          imax = i
        End If
      Next
      If j <> imax Then
        For k = 0 To n - 1
          dum = a(imax, k)
          a(imax, k) = a(j, k)
          a(j, k) = dum
        Next
        d = -d
        ' Row imax now holds the old row j, so its scale factor moves with it.
        vv(imax) = vv(j)
      End If
      indx(j) = imax
      ' A zero pivot is replaced by a tiny value so the division below and later solves go on
      ' instead of raising an exception.
      If a(j, j) = 0 Then
        a(j, j) = 1.0E-20
      End If
      If j <> n Then
        dum = 1 / a(j, j)
        For i = j + 1 To n - 1
          a(i, j) *= dum
        Next
      End If
    Next
  End Sub

  ''' <summary>
  ''' Solves A x = b in place, with a and indx exactly as left by LUFattorizza. b is overwritten by
  ''' x, and the same factors can serve several right-hand sides.
  ''' </summary>
  Public Sub LURisolvi(a As MatMatrice, indx() As Integer, b As MatVettore)
    Dim n As Integer = a.NumRig
    If n <= 0 Then
      Exit Sub
    End If
    Dim ii As Integer
    Dim sum As Double = 0
    Dim first As Boolean = False
    For i = 0 To n - 1
      ' The permutation is undone on the fly, so b must be in original row order on entry.
      Dim l As Integer = indx(i)
      sum = b(l)
      b(l) = b(i)
      ' ii is the first row with a nonzero entry. Leading zeros of b contribute nothing, so the
      ' forward sums start there.
      If first Then
        For j = ii To i - 1
          sum -= a(i, j) * b(j)
        Next
      ElseIf sum <> 0 Then
        ii = i
        first = True
      End If
      b(i) = sum
    Next
    For i = n - 1 To 0 Step -1
      sum = b(i)
      For j = i + 1 To n - 1
        sum -= a(i, j) * b(j)
      Next
      b(i) = sum / a(i, i)
    Next
  End Sub

  ''' <summary>
  ''' Householder reduction of a symmetric matrix to tridiagonal form, reading only the lower
  ''' triangle. On return d holds the diagonal, e(1..n-1) the subdiagonal with e(0) = 0, and a the
  ''' orthogonal transform.
  ''' </summary>
  Public Sub QlTridiag(a As MatMatrice, d() As Double, e() As Double)
    Dim n As Integer = a.NumRig
    If n <= 0 Then
      Exit Sub
    End If
    Dim l As Integer, k As Integer
    Dim f As Double, g As Double
    Dim h As Double, scale As Double
    For i = n - 1 To 1 Step -1
      l = i - 1
      h = 0
      scale = 0
      ' With l = 0 there is a single off-diagonal entry, so no reflection is needed.
      If l > 0 Then
        ' Scaling the row by its sum of magnitudes keeps h, a sum of squares, from overflowing or
        ' underflowing.
        For k = 0 To l
          scale += Abs(a(i, k))
        Next
        If scale = 0 Then
          e(i) = a(i, l)
        Else
          For k = 0 To l
            a(i, k) /= scale
            h += a(i, k) * a(i, k)
          Next
          f = a(i, l)
          g = 0
          ' g takes the sign opposite to f, so f - g adds magnitudes instead of cancelling.
          If f >= 0 Then
            g = -Sqrt(h)
          Else
            g = Sqrt(h)
          End If
          e(i) = scale * g
          h -= f * g
          a(i, l) = f - g
          f = 0
          ' e(j) is scratch storage here. Its final value is set when the outer loop reaches row
          ' j.
          For j = 0 To l
            a(j, i) = a(i, j) / h
            g = 0
            For k = 0 To j
              g += a(j, k) * a(i, k)
            Next
            For k = j + 1 To l
              g += a(k, j) * a(i, k)
            Next
            e(j) = g / h
            f += e(j) * a(i, j)
          Next
          Dim hh As Double = f / (h + h)
          For j = 0 To l
            f = a(i, j)
            g = e(j) - hh * f
            e(j) = g
            For k = 0 To j
              a(j, k) -= (f * e(k) + g * a(i, k))
            Next
          Next
        End If
      Else
        e(i) = a(i, l)
      End If
      ' h is kept in d(i) only as a flag for the accumulation below: zero means no reflection was
      ' made at step i.
      d(i) = h
    Next
    d(0) = 0
    e(0) = 0
    For i = 0 To n - 1
      If i > 0 AndAlso d(i) <> 0 Then
        For j = 0 To i - 1
          Dim gg As Double = 0
          For k = 0 To i - 1
            gg += a(i, k) * a(k, j)
          Next
          For k = 0 To i - 1
            a(k, j) -= gg * a(k, i)
          Next
        Next
      End If
      d(i) = a(i, i)
      a(i, i) = 1
      If i > 0 Then
        For j = 0 To i - 1
          a(j, i) = 0
          a(i, j) = 0
        Next
      End If
    Next
  End Sub

  Public Sub QlAuto(d() As Double, e() As Double, z As MatMatrice)
    Dim m As Integer, l As Integer, i As Integer
    Dim n As Integer = z.NumRig
    If (n <= 0) Then
      Exit Sub
    End If
    ' Shifts the subdiagonal down so that e(i) couples d(i) and d(i + 1). e(n - 1) becomes an
    ' unused zero.
    For i = 1 To n - 1
      e(i - 1) = e(i)
    Next
    e(n - 1) = 0
    Dim b As Double, c As Double, f As Double, g As Double, p As Double, r As Double, s As Double
    For l = 0 To n - 1
      Dim iter As Integer = 0
      Dim firstScanLoop As Boolean = True
      ' m keeps its value from the previous l and starts at 0, so the flag forces at least one
      ' scan. Without it, the loop would be skipped whenever the stale m already equals l, for
      ' example on the first pass with l = 0.
      Do While (m <> l OrElse firstScanLoop)
        firstScanLoop = False
        ' If no negligible off-diagonal element is found, the loop runs to its end and leaves m =
        ' n - 1, so the whole trailing block is treated as unsplit.
        For m = l To n - 2
          Dim dd = Abs(d(m)) + Abs(d(m + 1))
          ' e(m) counts as zero when adding it to |d(m)| + |d(m+1)| leaves the double sum
          ' unchanged. This relative test needs no tolerance constant.
          If (Abs(e(m)) + dd = dd) Then
            Exit For
          End If
        Next
        If (m <> l) Then
          iter += 1
          ' After 30 sweeps on one eigenvalue the routine returns without raising anything,
          ' leaving d and z only partly converged.
          If (iter >= 30) Then
            Exit Sub
          End If
          g = (d(l + 1) - d(l)) / (2 * e(l))
          r = Mat.Pitag(g, 1)
          g = d(m) - d(l) + e(l) / (g + Mat.ConSegno(r, g))
          s = 1
          c = 1
          p = 0
          For i = m - 1 To l Step -1
            f = s * e(i)
            b = c * e(i)
            r = Mat.Pitag(f, g)
            e(i + 1) = r
            ' A zero rotation radius means the matrix has split. The partial shift is applied to
            ' d(i + 1) and the sweep stops early.
            If (r = 0) Then
              d(i + 1) -= p
              e(m) = 0
              Exit For
            End If
            s = f / r
            c = g / r
            g = d(i + 1) - p
            r = (d(i) - g) * s + 2 * c * b
            p = s * r
            d(i + 1) = g + p
            g = c * r - b
            ' Applying each rotation to columns i and i + 1 keeps the columns of z as
            ' eigenvectors.
            For k = 0 To n - 1
              f = z(k, i + 1)
              z(k, i + 1) = s * z(k, i) + c * f
              z(k, i) = c * z(k, i) - s * f
            Next
          Next
          ' i < l holds only when the For ran to its end, since VB then leaves i at l - 1. After
          ' an early exit with r = 0 the block was already deflated, so these updates are skipped.
          If (r <> 0 OrElse i < l) Then
            d(l) -= p
            e(l) = g
            e(m) = 0
          End If
        End If
      Loop
    Next
  End Sub

  ''' <summary>
  ''' Selection sort of eigenvalues in descending order. It swaps the columns of v so that each
  ''' eigenvector stays with its value.
  ''' </summary>
  Public Sub QlOrdina(d() As Double, v As MatMatrice)
    Dim i As Integer, j As Integer, k As Integer
    Dim n As Integer = v.NumRig
    If n <= 0 Then
      Exit Sub
    End If
    k = 0
    For i = 0 To n - 2
      k = i
      Dim p As Double = d(k)
      For j = i + 1 To n - 1
        ' >= picks the last of equal maxima, so ties can swap columns.
        If (d(j) >= p) Then
          k = j
          p = d(k)
        End If
      Next
      If (k <> i) Then
        d(k) = d(i)
        d(i) = p
        For j = 0 To n - 1
          p = v(j, i)
          v(j, i) = v(j, k)
          v(j, k) = p
        Next
      End If
    Next
  End Sub

End Module

''' <summary>
''' Vettore a elementi double
''' </summary>
Public NotInheritable Class MatVettore

  Inherits SDaVetDouble

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ByVal n As Integer)
    MyBase.New(n)
  End Sub

  Public Sub New(ByVal v() As Double, ByVal i As Integer, ByVal n As Integer)
    MyBase.New(v, i, n)
  End Sub

  ''' <summary>
  ''' Costruttore per porzione di vettore senza copia dati
  ''' </summary>
  ''' <param name="v">vettore sorgente sottostante</param>
  ''' <param name="i">inizio del primo elemento da considerare</param>
  ''' <param name="n">numero di elementi</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal v As MatVettore, ByVal i As Integer, ByVal n As Integer)
    MyBase.New(v, i, n)
  End Sub

  ''' <summary>
  ''' Costruttore per copia a partire da altra tabella
  ''' </summary>
  ''' <param name="v">Tabella da cui copiare</param>
  ''' <remarks></remarks>
  Public Sub New(ByVal v As MatVettore)
    Me.New(v.Numero)
    For i = 0 To v.Numero - 1
      Elemento(i) = v(i)
    Next
  End Sub

  Public Sub Imposta(ByVal n As Integer)
    Numero = n
  End Sub

  ''' <summary>
  ''' Indici e valori degli elementi
  ''' </summary>
  ''' <param name="i">Indice dell'elemento</param>
  ''' <value>Valore dell'elemento</value>
  ''' <remarks></remarks>
  Default Public Property Ele(ByVal i As Integer) As Double
    Set(ByVal val As Double)
      Me.Elemento(i) = val
    End Set
    Get
      Return Me.Elemento(i)
    End Get
  End Property

  ''' <summary>
  ''' Resetta le componenti a zero.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub VetZero()
    For i = 0 To Numero - 1
      Elemento(i) = 0
    Next
  End Sub

  ''' <summary>
  ''' Assegna a "me" le componente minime fra se stesso e un altro vettore
  ''' </summary>
  ''' <param name="v">altro vettore. Verranno considerate solo le prime componenti comuni</param>
  ''' <remarks></remarks>
  Public Sub VetMinimo(ByVal v As MatVettore)
    For i = 0 To Math.Min(Numero, v.Numero) - 1
      Elemento(i) = Math.Min(Elemento(i), v(i))
    Next
  End Sub

  ''' <summary>
  ''' Assegna a "me" le componente massime fra se stesso e un altro vettore
  ''' </summary>
  ''' <param name="v">altro vettore. Verranno considerate solo le prime componenti comuni</param>
  ''' <remarks></remarks>
  Public Sub VetMassimo(ByVal v As MatVettore)
    For i = 0 To Math.Min(Numero, v.Numero) - 1
      Elemento(i) = Math.Max(Elemento(i), v(i))
    Next
  End Sub

  ''' <summary>
  ''' Somma tra vettori
  ''' </summary>
  ''' <param name="v">Vettore da sommare</param>
  ''' <remarks></remarks>
  Public Sub Somma(ByVal v As MatVettore)
    SommaVettori(Me, v)
  End Sub

  ''' <summary>
  ''' Sottrazione tra vettori
  ''' </summary>
  ''' <param name="v">Vettore da sottrarre</param>
  ''' <remarks></remarks>
  Public Sub Sottrai(ByVal v As MatVettore)
    SottraiVettori(Me, v)
  End Sub

  ''' <summary>
  ''' Moltiplicazione per una costante
  ''' </summary>
  ''' <param name="c">la costante per cui moltiplicare il vettore (che viene modificato)</param>
  ''' <remarks></remarks>
  Public Sub Moltiplica(ByVal c As Double)
    MoltiplicaVettoreScalare(Me, c)
  End Sub

  ''' <summary>
  ''' Inversione di tutte le componenti
  ''' </summary>
  ''' <param name="a"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Operator -(ByVal a As MatVettore) As MatVettore
    Dim b As New MatVettore(a.Numero)
    MoltiplicaVettoreScalare(b, a, -1)
    Return b
  End Operator

  ''' <summary>
  ''' Somma tra vettori
  ''' </summary>
  ''' <param name="a"></param>
  ''' <param name="b"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Operator +(ByVal a As MatVettore, ByVal b As MatVettore) As MatVettore
    ' The result length follows a, so b must be at least as long.
    Dim c As New MatVettore(a.Numero)
    SommaVettori(c, a, b)
    Return c
  End Operator

  ''' <summary>
  ''' Sottrazione tra vettori
  ''' </summary>
  ''' <param name="a"></param>
  ''' <param name="b"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Operator -(ByVal a As MatVettore, ByVal b As MatVettore) As MatVettore
    Dim c As New MatVettore(a.Numero)
    SottraiVettori(c, a, b)
    Return c
  End Operator

  ''' <summary>
  ''' Prodotto riga per colonna di due matrici
  ''' </summary>
  ''' <param name="a">Vettore riga (1xN)</param>
  ''' <param name="b">Vettore colonna (Nx1)</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Operator *(ByVal a As MatVettore, ByVal b As MatVettore) As Double
    Return MoltiplicaVetRigVetCol(a, b)
  End Operator

  ''' <summary>
  ''' Moltiplicazione scalare * vettore
  ''' </summary>
  ''' <param name="r">Scalare per cui moltiplicare</param>
  ''' <param name="v">Vettore</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Operator *(ByVal r As Double, ByVal v As MatVettore) As MatVettore
    Dim w As New MatVettore(v.Numero)
    MoltiplicaVettoreScalare(w, v, r)
    Return w
  End Operator

  ''' <summary>
  ''' Moltiplicazione vettore * scalare
  ''' </summary>
  ''' <param name="v">Vettore</param>
  ''' <param name="r">Scalare per cui moltiplicare</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Operator *(ByVal v As MatVettore, ByVal r As Double) As MatVettore
    Dim w As New MatVettore(v.Numero)
    MoltiplicaVettoreScalare(w, v, r)
    Return w
  End Operator

  ''' <summary>
  ''' Divisione vettore/scalare
  ''' </summary>
  ''' <param name="v">Vettore (numeratore)</param>
  ''' <param name="r">Non-zero scalare (denomintatore)</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Operator /(ByVal v As MatVettore, ByVal r As Double) As MatVettore
    Dim w As New MatVettore(v.Numero)
    ' r = 0 yields infinite or NaN components, not an exception.
    MoltiplicaVettoreScalare(w, v, 1 / r)
    Return w
  End Operator

  ''' <summary>
  ''' Determina se due vettori sono uguali (appartengono alla stessa classe, hanno la stessa dimesione e gli stessi elementi)
  ''' </summary>
  ''' <param name="obj">Il vettore con cui confrontare</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overrides Function Equals(ByVal obj As Object) As Boolean
    ' Equality needs both the base comparison and the MatVettore type.
    If Not MyBase.Equals(obj) Then
      Return False
    End If
    If obj Is Nothing Then
      Return False
    End If
    If Not TypeOf (obj) Is MatVettore Then
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' Clona un vettore
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected Overrides Function CloneMe() As Object
    Return Clone()
  End Function

  ''' <summary>
  ''' Clona un vettore
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shadows Function Clone() As MatVettore
    Clone = New MatVettore(Me)
  End Function

  Public Overrides Sub ConvertiInBin(ByVal wrt As System.IO.BinaryWriter)
    MyBase.ConvertiInBin(wrt)
    ' The version is written after the base data, so ConvertiDaBin reads the base part before
    ' checking the version.
    wrt.Write(CShort(1)) ' versione
  End Sub

  Public Overrides Sub ConvertiDaBin(ByVal rdr As System.IO.BinaryReader)
    MyBase.ConvertiDaBin(rdr)
    Dim ver As Int16 = rdr.ReadInt16()
    If ver <> 1 Then
      Throw New ErrBinConvVersioneException(ver)
    End If
  End Sub

  Public Overrides Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String)
    wrt.WriteStartElement("MatVettore", ns_uri)
    wrt.WriteAttributeString("versione", ns_uri, "1.0") ' versione
    MyBase.ConvertiInXml(wrt, ns_uri)
    wrt.WriteEndElement()
  End Sub

  ''' <summary>
  ''' Legge il contenuto di una sezione XML associata a questo oggetto. Il reader viene assunto posizionato nell'elemento relativo a questo oggetto.
  ''' </summary>
  ''' <param name="rdr">Il reader di cui leggere il prossimo elemento</param>
  ''' <param name="ns_uri">Prefisso / namespace URI da associare ai vari elementi</param>
  ''' <remarks>Per soddisfare la condizione per cui il reader rimanga alla fine nella posizione successiva all'elemento di questo oggetto,
  ''' sarebbe da sottoscrivere questo metodo con la gestione "in ingresso", ovvero senza lavorare in prossimità della fine ma ad inizio elemento.</remarks>
  Public Overrides Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String)
    If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "MatVettore" Then
      Throw New ErrXmlConvNomeElementoException("MatVettore", rdr.LocalName)
    End If

    ' The version must be the first attribute. Only LocalName is compared, so its namespace is not
    ' checked.
    If rdr.MoveToFirstAttribute() AndAlso rdr.LocalName = "versione" Then
      If rdr.Value <> "1.0" Then
        Throw New ErrXmlConvVersioneException("MatVettore", rdr.Value)
      Else
        ' versione ok
      End If
    Else
      Throw New ErrXmlConvAttributoMancanteException("MatVettore", "versione")
    End If
    rdr.MoveToElement()

    Dim dp = rdr.Depth

    rdr.Read()
    If rdr.Depth <= dp Then
      Exit Sub ' elemento nullo o completamente vuoto
    End If

    ' Only the first child element is passed to the base reader. The loop stops once it is read or
    ' the element closes.
    Do
      If rdr.NodeType = XmlNodeType.Element Then
        MyBase.ConvertiDaXml(rdr, ns_uri)
        XmlConv.XmlEsciDaElemento(rdr, dp)
        Exit Do
      End If
      rdr.Read()
      If rdr.Depth <= dp Then
        Exit Do
      End If
    Loop
  End Sub

  ''' <summary>
  ''' Nome dell'elemento contenitore del vettore, in base al prefisso definito dalla convenzione per questa libreria.
  ''' </summary>
  ''' <param name="ns_prefix">Prefisso da utilizzare per la libreria</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
    If String.IsNullOrEmpty(ns_prefix) Then
      Return "MatVettore"
    Else
      Return ns_prefix & ":MatVettore"
    End If
  End Function

End Class
