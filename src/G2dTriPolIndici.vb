''' <summary>
''' Collects the triangles reported by the base triangulation as a flat list of vertex indices, and
''' then answers queries about them. The base class calls TriangolazioneAvviata first, which keeps a
''' reference to the polygon and empties the list, and then calls TrovatoTriangolo once per
''' triangle. The Triangolo overloads resolve indices through that kept polygon, so they are only
''' meaningful after a triangulation has run.
''' </summary>
Public Class G2dTriPolIndici
    Inherits G2dTriangolaPoli

    Private m_pol As IList(Of G2dPunto) = Nothing
    ''' <summary>
    ''' Each triangle takes three consecutive entries, which are indices into m_pol.
    ''' </summary>
    Private m_lv As New List(Of Integer)

    Public Sub New()
        MyBase.New
    End Sub

    Public ReadOnly Property NumTriangoli() As Integer
        Get
            ' Integer division: 9 stored indices give 3 triangles.
            Return m_lv.Count \ 3
        End Get
    End Property
    Public Function Indici() As Integer()
        Return m_lv.ToArray
    End Function

    Public Sub Triangolo(ByVal i As Integer, ByRef v0 As Integer, ByRef v1 As Integer, ByRef v2 As Integer)
        ' Triangle i occupies entries 3i to 3i+2, so i=2 reads entries 6, 7 and 8.
        v0 = m_lv(3 * i)
        v1 = m_lv(3 * i + 1)
        v2 = m_lv(3 * i + 2)
    End Sub

    Public Function Triangolo(ByVal i As Integer) As G2dTriangolo
        Dim v0, v1, v2 As Integer
        Triangolo(i, v0, v1, v2)
        ' Points come from the polygon kept by the last run.
        Return New G2dTriangolo(m_pol(v0), m_pol(v1), m_pol(v2))
    End Function

    Public Sub Triangolo(ByVal i As Integer, ByRef p0 As G2dPunto, ByRef p1 As G2dPunto, ByRef p2 As G2dPunto)
        Dim v0, v1, v2 As Integer
        Triangolo(i, v0, v1, v2)
        p0 = m_pol(v0)
        p1 = m_pol(v1)
        p2 = m_pol(v2)
    End Sub

    Public Sub Triangolo(ByVal i As Integer, ByVal t As G2dTriangolo)
        Dim v0, v1, v2 As Integer
        Triangolo(i, v0, v1, v2)
        t.Vertice(0) = m_pol(v0)
        t.Vertice(1) = m_pol(v1)
        t.Vertice(2) = m_pol(v2)
    End Sub

    Protected Overrides Sub TriangolazioneAvviata(ByVal pol As System.Collections.Generic.IList(Of G2dPunto), ByVal n As Integer)
        m_pol = pol
        m_lv.Clear()
        ' A polygon with n vertices splits into n-2 triangles, so n=5 reserves 9 entries.
        If n > 0 Then m_lv.Capacity = 3 * (n - 2)
    End Sub

    Protected Overrides Sub TriangolazioneConclusa()
    End Sub
    Protected Overrides Sub TrovatoTriangolo(ByVal pol As System.Collections.Generic.IList(Of G2dPunto), ByVal i0 As Integer, ByVal i1 As Integer, ByVal i2 As Integer)
        ' Indices are stored in the order the base class reports them.
        m_lv.Add(i0)
        m_lv.Add(i1)
        m_lv.Add(i2)
    End Sub

End Class
