' Loads a text elevation grid into three parallel X, Y and Z arrays, one entry per cell in
' row-major order starting from the top row of the file. ApriFileAsc opens the file and calls the
' overridable AvviataLettura hook. It then lets EseguiLettura parse the header and the values,
' closes the stream, and passes the outcome to ConclusaLettura. The header values and the point
' arrays are Protected state that subclasses read after a load, directly or through LeggiPunto and
' ZMinNoNoData. The grid uses either one square cell size or separate Dx and Dy steps, and every
' later step checks CellSize > 0 to choose between them.
Option Strict On
Option Explicit On

Imports System

Public Class DtmAscLettore
    Friend Enum OriginLocation
        Corner
        Center
    End Enum

    ''' <summary>
    ''' NCols * NRows sets the length of the point arrays, and NCols is the row stride of every
    ''' index.
    ''' </summary>
    Protected Property NCols As Integer
    Protected Property NRows As Integer

    ''' <summary>
    ''' After a read this always holds a corner, because a centre origin is shifted by half a step.
    ''' The point coordinates do not include it.
    ''' </summary>
    Protected Property XllCorner As Double
    Protected Property YllCorner As Double
    ''' <summary>
    ''' Stays 0 when the header gives dx and dy, which is how later code knows to use Dx and Dy
    ''' instead.
    ''' </summary>
    Protected Property CellSize As Double

    ''' <summary>
    ''' After a read this is the parsed header value, or -9999 when the header leaves it out.
    ''' </summary>
    Protected Property NODATA_value As Double

    Protected Property Dx As Double
    Protected Property Dy As Double

    ''' <summary>
    ''' Indexed by NCols * row + column, where row 0 is the first data row of the file.
    ''' </summary>
    Protected Property PtX As Double()
    Protected Property PtY As Double()
    Protected Property PtZ As Double()

    Sub New()
        NCols = 0
        NRows = 0
        XllCorner = 0.0R
        YllCorner = 0.0R
        CellSize = 0.0R
        Dx = 0.0R
        Dy = 0.0R
        NODATA_value = 0.0R

        Dim arr As Double()
        ' Empty arrays instead of Nothing let Length checks, such as the one in ZMinNoNoData, work
        ' before any file is loaded.
        arr = New Double(-1) {}
        PtX = arr
        arr = New Double(-1) {}
        PtY = arr
        arr = New Double(-1) {}
        PtZ = arr
    End Sub

    ''' <summary>
    ''' Returns True only when parsing succeeds. A missing or unopenable file returns False before
    ''' either hook runs. Otherwise both hooks run in order, even when parsing throws, because the
    ''' exception is caught and turned into False.
    ''' </summary>
    Public Function ApriFileAsc(ByVal nf As String) As Boolean

        ApriFileAsc = False

        If System.IO.File.Exists(nf) = False Then
            Exit Function
        End If

        Dim sr As System.IO.StreamReader
        sr = Nothing
        Try
            sr = System.IO.File.OpenText(nf)
        Catch ex As Exception
            Exit Function
        End Try

        AvviataLettura()

        Dim rl As Boolean
        rl = False
        Try
            rl = EseguiLettura(sr)
        Catch ex As Exception
            rl = False
        End Try

        ' The stream is closed here after every parse outcome, including an early Return False in
        ' the data loop.
        sr.Close()
        sr.Dispose()

        ' The hook runs after the stream is closed, so an override sees the filled arrays but
        ' cannot read more from the file.
        ConclusaLettura(rl)

        ApriFileAsc = rl
    End Function

    ''' <summary>
    ''' Returns the lowest Z that lies farther than prec from NODATA_value, or 0 when the arrays are
    ''' empty or every cell is no-data. For example, Z {5, -9999, 3} with NODATA -9999 and prec
    ''' 0.001 gives 3. The strict comparison keeps the first index on ties.
    ''' </summary>
    Protected Function ZMinNoNoData(ByVal prec As Double) As Double
        If PtZ.Length < 1 Then
            Return 0.0R
        End If
        Dim i As Integer

        Dim ie As Integer
        ie = -1

        For i = 0 To PtZ.Length - 1
            If Math.Abs(PtZ(i) - NODATA_value) <= prec Then
                Continue For
            End If

            If ie < 0 OrElse PtZ(ie) > PtZ(i) Then
                ie = i
            End If
        Next

        If ie < 0 Then
            Return 0.0R
        End If

        Return PtZ(ie)
    End Function
    ''' <summary>
    ''' The index is NCols * ir + ic, so with NCols 4, row 2 and column 1 it reads entry 9. A column
    ''' at or past NCols reads into the next row, and an index past the arrays raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Protected Function LeggiPunto(ByVal ir As Integer, ByVal ic As Integer) As G3dPunto
        Dim rt As G3dPunto
        Dim i As Integer
        i = NCols * ir + ic

        rt = New G3dPunto(PtX(i), PtY(i), PtZ(i))

        Return rt
    End Function
    ''' <summary>
    ''' Header lines must come in a fixed order: ncols, nrows, x origin, y origin, then cellsize or
    ''' dx followed by dy. Keywords match case-insensitively at the start of the line. Decimal numbers
    ''' parse with the invariant culture, a dot as decimal mark. An empty file or a short header makes ReadLine return Nothing. The
    ''' Trim then throws, and ApriFileAsc reports False.
    ''' </summary>
    Private Function EseguiLettura(ByVal sr As System.IO.StreamReader) As Boolean
        EseguiLettura = False
        Dim s As String
        Dim val_i As Integer
        Dim val_d As Double
        Dim c As Integer
        Dim r As Integer

        s = sr.ReadLine()
        s = s.Trim()
        If s.StartsWith("ncols", System.StringComparison.InvariantCultureIgnoreCase) = False Then
            sr.Close()
            sr.Dispose()
            Exit Function
        End If
        ' Each Substring length matches the keyword just tested: 5 for ncols and nrows, 9 for the
        ' origin keywords, 8 for cellsize, 2 for dx and dy, and 12 for NODATA_value.
        s = s.Substring(5).Trim()
        If Integer.TryParse(s, NCols) = False Then
            sr.Close()
            sr.Dispose()
            Exit Function
        End If

        s = sr.ReadLine()
        s = s.Trim()
        If s.StartsWith("nrows", System.StringComparison.InvariantCultureIgnoreCase) = False Then
            sr.Close()
            sr.Dispose()
            Exit Function
        End If
        s = s.Substring(5).Trim()
        If Integer.TryParse(s, NRows) = False Then
            sr.Close()
            sr.Dispose()
            Exit Function
        End If


        Dim bxc As Boolean
        s = sr.ReadLine()
        s = s.Trim()
        If s.StartsWith("xllcorner", System.StringComparison.InvariantCultureIgnoreCase) = False AndAlso _
            s.StartsWith("xllcenter", System.StringComparison.InvariantCultureIgnoreCase) = False Then
            sr.Close()
            sr.Dispose()
            Exit Function
        End If
        ' bxc True means the file gave a corner. False means xllcenter, which the correction after
        ' the step line turns into a corner.
        bxc = True
        If s.StartsWith("xllcenter", System.StringComparison.InvariantCultureIgnoreCase) Then
            bxc = False
        End If
        s = s.Substring(9).Trim()
        If Double.TryParse(s, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, XllCorner) = False Then
            sr.Close()
            sr.Dispose()
            Exit Function
        End If


        Dim byc As Boolean
        s = sr.ReadLine()
        s = s.Trim()
        If s.StartsWith("yllcorner", System.StringComparison.InvariantCultureIgnoreCase) = False AndAlso _
            s.StartsWith("yllcenter", System.StringComparison.InvariantCultureIgnoreCase) = False Then
            sr.Close()
            sr.Dispose()
            Exit Function
        End If
        byc = True
        If s.StartsWith("yllcenter", System.StringComparison.InvariantCultureIgnoreCase) Then
            byc = False
        End If
        s = s.Substring(9).Trim()
        If Double.TryParse(s, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, YllCorner) = False Then
            sr.Close()
            sr.Dispose()
            Exit Function
        End If

        ' In the dx/dy branch CellSize must read 0, so that the centre correction and the
        ' coordinate loop pick Dx and Dy rather than a value left from an earlier load.
        Me.CellSize = 0.0R
        Me.Dx = 0.0R
        Me.Dy = 0.0R
        s = sr.ReadLine()
        s = s.Trim()
        If s.StartsWith("cellsize", System.StringComparison.InvariantCultureIgnoreCase) = False Then
            If s.StartsWith("dx", System.StringComparison.InvariantCultureIgnoreCase) = False Then
                sr.Close()
                sr.Dispose()
                Exit Function
            End If
            s = s.Substring(2).Trim()
            If Double.TryParse(s, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, Me.Dx) = False Then
                sr.Close()
                sr.Dispose()
                Exit Function
            End If

            ' The dy line must come straight after dx; any other keyword fails the read.
            s = sr.ReadLine()
            s = s.Trim()
            If s.StartsWith("dy", System.StringComparison.InvariantCultureIgnoreCase) = False Then
                sr.Close()
                sr.Dispose()
                Exit Function
            End If
            s = s.Substring(2).Trim()
            If Double.TryParse(s, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, Me.Dy) = False Then
                sr.Close()
                sr.Dispose()
                Exit Function
            End If
        Else
            s = s.Substring(8).Trim()
            If Double.TryParse(s, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, Me.CellSize) = False Then
                sr.Close()
                sr.Dispose()
                Exit Function
            End If
        End If

        'eseguo la correzione del riferimento
        If bxc = False Then
            'xllcenter
            If Me.CellSize > 0.0R Then
                ' xllcenter is the centre of the lower-left cell, so the corner is half a cell
                ' away. For example, CellSize 2 moves XllCorner down by 1.
                Me.XllCorner -= 0.5R * Me.CellSize
            Else
                Me.XllCorner -= 0.5R * Me.Dx
            End If
        End If
        If byc = False Then
            'yllcenter
            If Me.CellSize > 0.0R Then
                Me.YllCorner -= 0.5R * Me.CellSize
            Else
                ' With separate steps, half of Dy is used, so Dy 4 lowers YllCorner by 2.
                Me.YllCorner -= 0.5R * Me.Dy
            End If
        End If

        s = sr.ReadLine()
        s = s.Trim()
        'Ci potrebbe essere un testo diverso, ad esempio
        'nodata oppure NO_DATA o qualunque altro. Per
        'dare consistenza al file restituisco vero anche se
        'non leggo il NODATA_value
        NODATA_value = -9999.0R

        ' The NODATA_value line is optional. When it is missing, s still holds the first data row,
        ' and the loop below uses it before reading any further line, also when it is the last
        ' line of the file. Clearing s after a successful parse makes the loop read a fresh
        ' line instead. Without that header line, -9999 stays as the no-data value.
        If s.StartsWith("NODATA_value", System.StringComparison.InvariantCultureIgnoreCase) Then
            s = s.Substring(12).Trim()
            If Double.TryParse(s, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, NODATA_value) = False Then
                sr.Close()
                sr.Dispose()
                Exit Function
            End If
            s = Nothing
        End If

        c = 0
        r = 0

        Dim v As String
        Dim lv() As String

        ' The arrays are sized for every cell, so NCols 3 and NRows 2 give indices 0 to 5. ReDim
        ' fills them with 0, so cells missing from a short file stay 0 and the read still returns
        ' True.
        ReDim PtX(NRows * NCols - 1)
        ReDim PtY(NRows * NCols - 1)
        ReDim PtZ(NRows * NCols - 1)
        Dim i As Integer
        i = 0
        ' The loop runs while the file has characters left or s still holds a data row left over
        ' from the NODATA check.
        Do While sr.Peek() <> -1 OrElse Not String.IsNullOrEmpty(s)
            'Se alla riga precedente la linea è già stata letta...
            If String.IsNullOrEmpty(s) Then
                s = sr.ReadLine
            End If

            ' Only the space character separates values, so a row joined by tabs fails to parse. A
            ' blank line yields no entries.
            lv = s.Split(New Char() {" "c}, System.StringSplitOptions.RemoveEmptyEntries)
            s = Nothing

            For Each v In lv
                val_d = 0.0R
                If Double.TryParse(v, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, val_d) = False Then
                    ' A non-numeric value makes the read return False, leaving ApriFileAsc to
                    ' close the stream.
                    Return False
                End If
                If Me.CellSize > 0.0R Then
                    ' Coordinates are local: column or row times the step, without XllCorner or
                    ' YllCorner. Y counts down from the top, so with NRows 3 and CellSize 10, row
                    ' 0 gets Y 20 and row 2 gets Y 0.
                    PtX(i) = c * Me.CellSize
                    PtY(i) = (NRows - 1) * Me.CellSize - r * Me.CellSize
                Else
                    PtX(i) = c * Me.Dx
                    PtY(i) = (NRows - 1) * Me.Dy - r * Me.Dy
                End If
                PtZ(i) = val_d
                i += 1
                c += 1
                ' When c wraps at NCols, r advances. After the last cell of row NRows - 1, the
                ' jump to Esci ends the read and ignores any further values.
                If (c > NCols - 1) Then
                    c = 0
                    r += 1
                    If (r > NRows - 1) Then
                        GoTo Esci
                    End If
                End If
            Next
        Loop

Esci:
        Return True
    End Function

    ''' <summary>
    ''' AvviataLettura runs just before parsing and does nothing unless a subclass overrides it.
    ''' </summary>
    Protected Overridable Sub AvviataLettura()

    End Sub

    ''' <summary>
    ''' Receives the same result that ApriFileAsc is about to return.
    ''' </summary>
    Protected Overridable Sub ConclusaLettura(ByVal rl As Boolean)

    End Sub
End Class
