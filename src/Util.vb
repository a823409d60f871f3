''' <summary>
''' Utilità varie della libreria.
''' </summary>
Public Module Util

#Region " Confronti "

    ''' <summary>
    ''' Confronto fra Double che considera uguali due valori distanti non più di una distanza massima
    ''' (per esempio per fondere valori vicini in un SortedSet).
    ''' </summary>
    <Serializable()>
    Public Class ConfrontaDoubleConDistanzaMax
        Implements IComparer(Of Double)

        Private m_dmax As Double

        ''' <summary>
        ''' Crea il confronto.
        ''' </summary>
        ''' <param name="distanzaMax">Distanza massima entro cui due valori sono uguali</param>
        Public Sub New(ByVal distanzaMax As Double)
            m_dmax = distanzaMax
        End Sub

        ''' <summary>
        ''' 0 se |a - b| &lt;= distanza massima, altrimenti il segno di a - b.
        ''' </summary>
        Public Function Compare(ByVal a As Double, ByVal b As Double) As Integer Implements IComparer(Of Double).Compare
            If Math.Abs(a - b) <= m_dmax Then Return 0
            Return If(a < b, -1, 1)
        End Function

    End Class

#End Region

#Region " Scambio "

    ''' <summary>
    ''' Scambia due valori.
    ''' </summary>
    Public Sub Scambia(Of T)(ByRef a As T, ByRef b As T)
        Dim c As T = a
        a = b
        b = c
    End Sub

#End Region

End Module
