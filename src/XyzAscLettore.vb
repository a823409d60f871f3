Option Explicit On
Option Strict On


''' lettore di files di punti xyz
Public Class XyzAscLettore

    ' necessario sempre leggere punto con indice nella prima colonna
    Private m_ind As Boolean = False
    Public Property ConIndice() As Boolean
        Get
            Return m_ind
        End Get
        Friend Set(ByVal Value As Boolean)
            m_ind = Value
        End Set
    End Property

    ' se Nothing indica di cercare fra i 4 separatori noti: " " | "," | ";" | \t
    Private m_sep() As Char = Nothing
    Public Property Separatore() As Char()
        Get
            Return m_sep
        End Get
        Friend Set(ByVal Value As Char())
            m_sep = Value
        End Set
    End Property

    ' per incertezze di lettura dei punti ~ dell'ordine della precisione nominale del file
    Private m_prec As Double
    Public Property Precisione() As Double
        Get
            Return m_prec
        End Get
        Friend Set(ByVal Value As Double)
            m_prec = Value
        End Set
    End Property

    ' punti lettura con incertezze
    Protected Property PtX As Double()
    Protected Property PtY As Double()
    Protected Property PtZ As Double?(,)

    Protected Property Xmin As Double
    Protected Property Ymin As Double
    Protected Property Zmin As Double


    Sub New()
        ' Uses 0.00000001 as the default precision, which is passed to the comparer that merges
        ' coordinates while the grid is built.
        Me.New(0.00000001)
    End Sub

    ' prec precisione geometrica del file
    Sub New(ByVal prec As Double)
        m_prec = prec
        PtX = New Double() {}
        PtY = New Double() {}
        PtZ = New Double?(,) {}
        ' The minima stay at NegativeInfinity until a file's first data line parses into a point.
        Xmin = Double.NegativeInfinity
        Ymin = Double.NegativeInfinity
        Zmin = Double.NegativeInfinity
    End Sub

    ' restituisce False se errore apertura file o se il file non contiene punti
    Public Function ApriFileXyz(ByVal nf As String) As Boolean
        ' The hooks run in a fixed order: AvviataLettura before any line is read, then
        ' ConclusaLettura after the stream is closed, with the same result the caller receives. An
        ' exception thrown while reading is turned into False.
        If Not System.IO.File.Exists(nf) Then Return False
        Dim fs As System.IO.StreamReader = Nothing
        Try
            fs = System.IO.File.OpenText(nf)
        Catch ex As Exception
            Return False
        End Try
        AvviataLettura()
        Dim Letto As Boolean = False
        Try
            Letto = EseguiLettura(fs)
        Catch ex As Exception
            Letto = False
        End Try
        fs.Close()
        fs.Dispose()
        ConclusaLettura(Letto)
        Return Letto
    End Function

    ' restituisce True se è letto il punto della griglia in (ir, ic)
    Protected Function LeggiPunto(ir As Integer, ic As Integer, ByRef pt As G3dPunto) As Boolean
        ' Column ic picks x from PtX and row ir picks y from PtY. A cell with no point gives z = 0
        ' and returns False, so callers must check the result before trusting z.
        pt.x = _PtX(ic)
        pt.y = _PtY(ir)
        If Not _PtZ(ir, ic).HasValue Then
            pt.z = 0.0
            Return False
        Else
            pt.z = _PtZ(ir, ic).Value()
            Return True
        End If
    End Function

#Region " Private "

    Private Function EseguiLettura(ByVal sr As System.IO.StreamReader) As Boolean
        Dim sln As String
        ' leggi prima linea con celle
        sln = sr.ReadLine
        If sln Is Nothing Then Return False
        sln = sln.Trim
        ' Skips blank lines and header lines until one starts with a digit, '+', '-' or '.'. For
        ' example "X Y Z" is skipped and "-3.5 2 1" is accepted.
        While sln.Length <= 0 OrElse Not (Char.IsDigit(sln, 0) OrElse "+-.".IndexOf(sln(0)) >= 0)
            sln = sr.ReadLine
            If sln Is Nothing Then Return False
            sln = sln.Trim
        End While

        ' numero di colonne della linea xyz
        Dim nDim As Integer = 3
        ' With ConIndice set, each line needs a leading index column, so four fields are expected
        ' instead of three.
        If m_ind Then nDim = 4
        Dim sc() As String = Nothing
        ' Space, comma, semicolon and tab are tried in that order, and the first one that splits
        ' the line into exactly nDim fields is kept in m_sep. For example "1.0;2.0;3.0" gives one
        ' field with space and with comma, then three with semicolon, so semicolon is chosen. The
        ' choice stays in m_sep after this file has been read.
        If m_sep Is Nothing Then
            ' prova a verificare se uno dei 4 separatori noti nell'ordine è presente
            m_sep = New Char() {Convert.ToChar(" ")}
            sc = sln.Split(m_sep, StringSplitOptions.RemoveEmptyEntries)
            If sc Is Nothing OrElse sc.Length <> nDim Then
                m_sep = New Char() {Convert.ToChar(",")}
                sc = sln.Split(m_sep, StringSplitOptions.RemoveEmptyEntries)
                If sc Is Nothing OrElse sc.Length <> nDim Then
                    m_sep = New Char() {Convert.ToChar(";")}
                    sc = sln.Split(m_sep, StringSplitOptions.RemoveEmptyEntries)
                    If sc Is Nothing OrElse sc.Length <> nDim Then
                        m_sep = New Char() {Convert.ToChar(vbTab)}
                        sc = sln.Split(m_sep, StringSplitOptions.RemoveEmptyEntries)
                        If sc Is Nothing OrElse sc.Length <> nDim Then
                            Return False
                        End If
                    End If
                End If
            End If
        Else
            sc = sln.Split(m_sep, StringSplitOptions.RemoveEmptyEntries)
            If sc Is Nothing OrElse sc.Length <> nDim Then
                Return False
            End If
        End If

        ' processa i punti dal file
        Dim lbuf As List(Of G3dPunto) = New List(Of G3dPunto)(131072)

        Dim xx, yy, zz As Double
        ' The minima start from the first line's values. If that line fails to parse, no point is
        ' added and the minima stay at NegativeInfinity, which Math.Min then keeps.
        If LeggiDato(sc, xx, yy, zz) Then
            lbuf.Add(New G3dPunto(xx, yy, zz))
            Xmin = xx
            Ymin = yy
            Zmin = zz
        End If

        While sr.Peek <> -1
            sln = sr.ReadLine
            If sln Is Nothing Then Exit While
            sln = sln.Trim
            ' Lines with the wrong field count or a non-numeric field are dropped without stopping
            ' the read.
            sc = sln.Split(m_sep, StringSplitOptions.RemoveEmptyEntries)
            If LeggiDato(sc, xx, yy, zz) Then
                lbuf.Add(New G3dPunto(xx, yy, zz))
                Xmin = Math.Min(Xmin, xx)
                Ymin = Math.Min(Ymin, yy)
                Zmin = Math.Min(Zmin, zz)
            End If
        End While

        ' se punti letti crea griglia
        CreaGriglia(lbuf)
        ' True is returned once the first data line had the expected field count, even if no line
        ' produced a point.
        Return True
    End Function

    Private Function LeggiDato(ByVal crd() As String, ByRef xx As Double, ByRef yy As Double, ByRef zz As Double) As Boolean
        Dim nDim As Integer = 3
        Dim ix As Integer = 0
        Dim iy As Integer = 1
        Dim iz As Integer = 2
        If m_ind Then
            nDim = 4
            ix += 1
            iy += 1
            iz += 1
        End If
        ' With an index column, x, y and z are read from fields 1 to 3, and field 0 is never
        ' parsed.
        If crd Is Nothing OrElse crd.Length <> nDim Then Return False
        xx = 0.0
        ' With InvariantCulture and AllowThousands, a comma is read as a group separator, so
        ' "1,234.5" gives 1234.5.
        If Not Double.TryParse(crd(ix), Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, xx) Then Return False
        yy = 0.0
        If Not Double.TryParse(crd(iy), Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, yy) Then Return False
        zz = 0.0
        If Not Double.TryParse(crd(iz), Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, zz) Then Return False

        Return True
    End Function

    ' crea griglia regolare da lista punti con incertezze
    Private Sub CreaGriglia(ByVal lxyz As List(Of G3dPunto))
        Dim cmp As New Util.ConfrontaDoubleConDistanzaMax(m_prec)

        ' The sets keep each distinct x and y once, in sorted order, and drop values the comparer
        ' reports as equal. Distinct x values become grid columns and distinct y values become
        ' rows.
        Dim sx As New SortedSet(Of Double)(cmp)
        Dim sy As New SortedSet(Of Double)(cmp)
        For i As Integer = 0 To lxyz.Count - 1
            sx.Add(lxyz(i).x)
            sy.Add(lxyz(i).y)
        Next

        ReDim _PtX(sx.Count - 1)
        sx.CopyTo(_PtX)
        ReDim _PtY(sy.Count - 1)
        sy.CopyTo(_PtY)
        ' Cells start as Nothing, so positions with no matching point remain empty. For example,
        ' the points (0,0,5), (1,0,6) and (0,1,7) give PtX {0,1} and PtY {0,1}, and PtZ(1,1) stays
        ' empty.
        ReDim _PtZ(0 To sy.Count - 1, 0 To sx.Count - 1)

        Dim ix, iy As Integer
        For i As Integer = 0 To lxyz.Count - 1
            ' Each point's coordinates are searched over the whole sorted array, starting from its
            ' midpoint, with the same comparer. A negative index leaves the point out of the grid.
            ix = Sda.VetRicercaBinaria(Of Double)(_PtX, 0, _PtX.Length - 1, _PtX.Length \ 2, lxyz(i).x, cmp)
            iy = Sda.VetRicercaBinaria(Of Double)(_PtY, 0, _PtY.Length - 1, _PtY.Length \ 2, lxyz(i).y, cmp)
            If ix >= 0 AndAlso iy >= 0 Then
                ' If two points fall in the same cell, the later one in file order overwrites the
                ' earlier.
                _PtZ(iy, ix) = lxyz(i).z
            End If
        Next
    End Sub

#End Region

#Region " Virtual "

    ' inizia la lettura del file
    Protected Overridable Sub AvviataLettura()
    End Sub

    ' il file è stato letto - rl True lettura andata bene - False Exception o Timeout
    Protected Overridable Sub ConclusaLettura(ByVal rl As Boolean)
    End Sub

#End Region

End Class
