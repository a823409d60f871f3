''' <summary>
''' Paragrafo di una relazione: una sequenza di tratti di testo, ciascuno con un suo stile
''' facoltativo.
''' </summary>
<Serializable()> _
Public Class RelEParagrafo
    Inherits RelElemento

    Private m_testi As New List(Of String)
    Private m_stili As New List(Of RelStileTes)

    Public Sub New(ByVal contenitore As IRelInsElementi)
        MyBase.New(contenitore)
    End Sub

    ''' <summary>
    ''' Aggiunge un tratto di testo con lo stile del paragrafo.
    ''' </summary>
    Public Sub Inserisci(ByVal testo As String)
        Inserisci(testo, Nothing)
    End Sub

    ''' <summary>
    ''' Aggiunge un tratto di testo con lo stile dato.
    ''' </summary>
    Public Sub Inserisci(ByVal testo As String, ByVal stile As RelStileTes)
        m_testi.Add(testo)
        m_stili.Add(stile)
    End Sub

    Friend Overrides Sub ScriviHtml(ByVal sb As Text.StringBuilder)
        sb.Append("<p>")
        For i As Integer = 0 To m_testi.Count - 1
            If m_stili(i) Is Nothing Then
                sb.Append(Rel.TestoHtml(m_testi(i)))
            Else
                sb.AppendFormat("<span style=""color:{0}"">{1}</span>", Rel.ColoreHtml(m_stili(i).Colore), Rel.TestoHtml(m_testi(i)))
            End If
        Next
        sb.Append("</p>").AppendLine()
    End Sub

End Class
