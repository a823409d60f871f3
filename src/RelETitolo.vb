''' <summary>
''' Titolo di una relazione, di livello 1 (il più alto) e seguenti.
''' </summary>
<Serializable()> _
Public Class RelETitolo
    Inherits RelElemento

    Private m_testo As String
    Private m_liv As Integer

    Public Sub New(ByVal testo As String, ByVal livello As Integer, ByVal contenitore As IRelInsElementi)
        MyBase.New(contenitore)
        m_testo = testo
        m_liv = livello
    End Sub

    ''' <summary>
    ''' Il livello n dà l'intestazione &lt;hn&gt;, limitata fra h1 e h6.
    ''' </summary>
    Friend Overrides Sub ScriviHtml(ByVal sb As Text.StringBuilder)
        Dim n As Integer = Math.Min(Math.Max(m_liv, 1), 6)
        sb.AppendFormat("<h{0}>{1}</h{0}>", n, Rel.TestoHtml(m_testo)).AppendLine()
    End Sub

End Class
