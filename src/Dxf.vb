Namespace Dxf

    ''' <summary>
    ''' Flag di una polilinea DXF (codice di gruppo 70)
    ''' </summary>
    <Flags()> _
    Public Enum DXFPolylineFlags
        IsClosed = 1
    End Enum

    ''' <summary>
    ''' Punto di un'entita' DXF
    ''' </summary>
    <Serializable()> _
    Public Class DXFPoint
        Public X As Double
        Public Y As Double
    End Class

    ''' <summary>
    ''' Livello (layer) di un disegno DXF
    ''' </summary>
    <Serializable()> _
    Public Class DXFLayer
        ''' <summary>
        ''' Nome del livello
        ''' </summary>
        Public Property Name As String = "0"
        ''' <summary>
        ''' Tipo di linea
        ''' </summary>
        Public Property LineType As String = "Continuous"
        ''' <summary>
        ''' Spessore di linea (-3 = predefinito)
        ''' </summary>
        Public Property LineWeight As Integer = -3
        ''' <summary>
        ''' Colore (indice ACI)
        ''' </summary>
        Public Property Color As Integer = 7
    End Class

    ''' <summary>
    ''' Segmento DXF (LINE)
    ''' </summary>
    <Serializable()> _
    Public Class DXFEntLine
        Public Property Color As Integer = 256
        Public Property LayerName As String = "0"
        ''' <summary>
        ''' Punto iniziale
        ''' </summary>
        Public ReadOnly Property Point0 As New DXFPoint
        ''' <summary>
        ''' Punto finale
        ''' </summary>
        Public ReadOnly Property Point1 As New DXFPoint
    End Class

    ''' <summary>
    ''' Vertice di una polilinea DXF (VERTEX)
    ''' </summary>
    <Serializable()> _
    Public Class DXFEntVertex
        Public ReadOnly Property Point As New DXFPoint
    End Class

    ''' <summary>
    ''' Polilinea DXF (POLYLINE ... SEQEND)
    ''' </summary>
    <Serializable()> _
    Public Class DXFEntPolyline
        Public Property Color As Integer = 256
        Public Property LayerName As String = "0"
        Public Property Flag As DXFPolylineFlags
        ''' <summary>
        ''' Vertici in ordine
        ''' </summary>
        Public Property Vertex As DXFEntVertex() = New DXFEntVertex() {}
    End Class

    ''' <summary>
    ''' Entita' di un disegno DXF, nell'ordine di inserimento
    ''' </summary>
    <Serializable()> _
    Public Class DXFEntities
        Private m_ent As New List(Of Object)

        ''' <summary>
        ''' Aggiunge un segmento
        ''' </summary>
        Public Sub AggiungiEntLine(ByVal e As DXFEntLine)
            m_ent.Add(e)
        End Sub
        ''' <summary>
        ''' Aggiunge una polilinea
        ''' </summary>
        Public Sub AggiungiEntPolyline(ByVal e As DXFEntPolyline)
            m_ent.Add(e)
        End Sub

        Friend ReadOnly Property Elenco As List(Of Object)
            Get
                Return m_ent
            End Get
        End Property
    End Class

End Namespace
