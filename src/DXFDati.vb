''' <summary>
''' Dati di un disegno DXF (livelli ed entita') e scrittura del file DXF in formato testo
''' </summary>
<Serializable()> _
Public Class DXFDati

#Region "Campi"
    ''' <summary>
    ''' Layers are written to the LAYER table in the order they were added; duplicate names are not
    ''' checked.
    ''' </summary>
    Private m_layer As New List(Of Dxf.DXFLayer)
    ''' <summary>
    ''' Callers reach this through Entities to add lines and polylines before calling ScriviFile.
    ''' </summary>
    Private m_ent As New Dxf.DXFEntities
#End Region

#Region "Costruttori"
    Public Sub New()
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Entita' del disegno
    ''' </summary>
    Public ReadOnly Property Entities As Dxf.DXFEntities
        Get
            Return m_ent
        End Get
    End Property
#End Region

#Region "Metodi"
    ''' <summary>
    ''' Aggiunge un livello
    ''' </summary>
    Public Sub AggiungiLayer(ByVal l As Dxf.DXFLayer)
        m_layer.Add(l)
    End Sub

    ''' <summary>
    ''' Scrive il file DXF (testo ASCII): tabella dei livelli, entita', EOF
    ''' </summary>
    Public Sub ScriviFile(ByVal fn As String)
        ' An existing file is overwritten; with ASCII encoding, characters outside ASCII in names
        ' are written as '?'.
        Using wrt As New IO.StreamWriter(fn, False, System.Text.Encoding.ASCII)
            ScriviCodice(wrt, 0, "SECTION")
            ScriviCodice(wrt, 2, "TABLES")
            ScriviCodice(wrt, 0, "TABLE")
            ScriviCodice(wrt, 2, "LAYER")
            ' In the table header, code 70 carries the number of LAYER entries that follow.
            ScriviCodice(wrt, 70, m_layer.Count)
            For Each l As Dxf.DXFLayer In m_layer
                ScriviCodice(wrt, 0, "LAYER")
                ScriviCodice(wrt, 2, l.Name)
                ScriviCodice(wrt, 70, 0)
                ScriviCodice(wrt, 62, l.Color)
                ScriviCodice(wrt, 6, l.LineType)
                ScriviCodice(wrt, 370, l.LineWeight)
            Next
            ScriviCodice(wrt, 0, "ENDTAB")
            ScriviCodice(wrt, 0, "ENDSEC")

            ScriviCodice(wrt, 0, "SECTION")
            ScriviCodice(wrt, 2, "ENTITIES")
            ' Only lines and polylines are written; any other object in the list is passed over.
            For Each e As Object In m_ent.Elenco
                If TypeOf e Is Dxf.DXFEntLine Then
                    Dim ln As Dxf.DXFEntLine = DirectCast(e, Dxf.DXFEntLine)
                    ScriviCodice(wrt, 0, "LINE")
                    ScriviCodice(wrt, 8, ln.LayerName)
                    ScriviCodice(wrt, 62, ln.Color)
                    ' With k = 0 the start point uses codes 10/20/30, with k = 1 the end point
                    ' uses 11/21/31.
                    ScriviPunto(wrt, 0, ln.Point0)
                    ScriviPunto(wrt, 1, ln.Point1)
                ElseIf TypeOf e Is Dxf.DXFEntPolyline Then
                    Dim pl As Dxf.DXFEntPolyline = DirectCast(e, Dxf.DXFEntPolyline)
                    ScriviCodice(wrt, 0, "POLYLINE")
                    ScriviCodice(wrt, 8, pl.LayerName)
                    ScriviCodice(wrt, 62, pl.Color)
                    ' Code 66 = 1 tells a reader that VERTEX entities follow this POLYLINE.
                    ScriviCodice(wrt, 66, 1)
                    ' The polyline's own point is a fresh DXFPoint, so it is always written as 0,
                    ' 0, 0.
                    ScriviPunto(wrt, 0, New Dxf.DXFPoint)
                    ' The flag is written as its integer value, so IsClosed gives 1.
                    ScriviCodice(wrt, 70, CInt(pl.Flag))
                    For Each vx As Dxf.DXFEntVertex In pl.Vertex
                        ScriviCodice(wrt, 0, "VERTEX")
                        ScriviCodice(wrt, 8, pl.LayerName)
                        ScriviPunto(wrt, 0, vx.Point)
                    Next
                    ' SEQEND ends the vertex sequence and repeats the polyline's layer.
                    ScriviCodice(wrt, 0, "SEQEND")
                    ScriviCodice(wrt, 8, pl.LayerName)
                End If
            Next
            ScriviCodice(wrt, 0, "ENDSEC")
            ScriviCodice(wrt, 0, "EOF")
        End Using
    End Sub

    Private Shared Sub ScriviCodice(ByVal wrt As IO.TextWriter, ByVal codice As Integer, ByVal valore As String)
        ' Each group is two lines, the code and then the value, in the invariant culture so the
        ' output does not depend on the machine's locale.
        wrt.WriteLine(codice.ToString(Globalization.CultureInfo.InvariantCulture))
        wrt.WriteLine(valore)
    End Sub

    Private Shared Sub ScriviCodice(ByVal wrt As IO.TextWriter, ByVal codice As Integer, ByVal valore As Integer)
        ScriviCodice(wrt, codice, valore.ToString(Globalization.CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>
    ''' Scrive un punto con i codici 10+k, 20+k, 30+k (z nulla)
    ''' </summary>
    Private Shared Sub ScriviPunto(ByVal wrt As IO.TextWriter, ByVal k As Integer, ByVal p As Dxf.DXFPoint)
        ' The "R" round-trip format keeps every digit of the double, and the invariant culture
        ' always uses '.' as the decimal separator.
        ScriviCodice(wrt, 10 + k, p.X.ToString("R", Globalization.CultureInfo.InvariantCulture))
        ScriviCodice(wrt, 20 + k, p.Y.ToString("R", Globalization.CultureInfo.InvariantCulture))
        ' Z is always written as the fixed text 0.0, since DXFPoint has only X and Y.
        ScriviCodice(wrt, 30 + k, "0.0")
    End Sub
#End Region

End Class
