''' <summary>
''' Riga di una tabella di relazione: celle in ordine.
''' </summary>
<Serializable()> _
Public Class RelTabRiga

    Private m_celle As New List(Of RelTabCella)

    ''' <summary>
    ''' La nuova riga si aggiunge in fondo alla tabella.
    ''' </summary>
    Public Sub New(ByVal tabella As RelETabella)
        tabella.InserisciRiga(Me)
    End Sub

    ''' <summary>
    ''' Aggiunge la cella in fondo alla riga.
    ''' </summary>
    Friend Sub InserisciCella(ByVal c As RelTabCella)
        m_celle.Add(c)
    End Sub

    Friend Sub ScriviHtml(ByVal sb As Text.StringBuilder)
        sb.Append("<tr>")
        For Each c As RelTabCella In m_celle
            c.ScriviHtml(sb)
        Next
        sb.Append("</tr>").AppendLine()
    End Sub

End Class
