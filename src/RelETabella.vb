''' <summary>
''' Tabella di una relazione: righe in ordine.
''' </summary>
<Serializable()> _
Public Class RelETabella
    Inherits RelElemento

    Private m_righe As New List(Of RelTabRiga)

    Public Sub New(ByVal contenitore As IRelInsElementi)
        MyBase.New(contenitore)
    End Sub

    ''' <summary>
    ''' Aggiunge la riga in fondo alla tabella.
    ''' </summary>
    Friend Sub InserisciRiga(ByVal r As RelTabRiga)
        m_righe.Add(r)
    End Sub

    Friend Overrides Sub ScriviHtml(ByVal sb As Text.StringBuilder)
        sb.Append("<table>").AppendLine()
        For Each r As RelTabRiga In m_righe
            r.ScriviHtml(sb)
        Next
        sb.Append("</table>").AppendLine()
    End Sub

End Class
