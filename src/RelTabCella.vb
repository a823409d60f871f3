''' <summary>
''' Cella di una tabella di relazione: testo, stile proprio facoltativo e numero di colonne
''' occupate.
''' </summary>
<Serializable()> _
Public Class RelTabCella

    Private m_testo As New Text.StringBuilder
    Private m_stile As RelStileCella
    Private m_ic As Integer = 1

    ''' <summary>
    ''' La nuova cella si aggiunge in fondo alla riga.
    ''' </summary>
    Public Sub New(ByVal riga As RelTabRiga)
        riga.InserisciCella(Me)
    End Sub

    ''' <summary>
    ''' Dà alla cella uno stile proprio; prima di questa chiamata Stile è Nothing.
    ''' </summary>
    Public Sub StileCrea()
        m_stile = New RelStileCella
    End Sub

    Public ReadOnly Property Stile() As RelStileCella
        Get
            Return m_stile
        End Get
    End Property

    ''' <summary>
    ''' Numero di colonne occupate dalla cella (1 se non impostato).
    ''' </summary>
    Public Property IntervalloColonne() As Integer
        Get
            Return m_ic
        End Get
        Set(ByVal v As Integer)
            m_ic = v
        End Set
    End Property

    ''' <summary>
    ''' Aggiunge testo in fondo alla cella.
    ''' </summary>
    Public Sub Inserisci(ByVal testo As String)
        m_testo.Append(testo)
    End Sub

    ''' <summary>
    ''' Aggiunge il simbolo dell'unità della grandezza g nel sistema s.
    ''' </summary>
    Public Sub Inserisci(ByVal g As UMisGrandezza, ByVal s As UMisSistema, ByVal opz As UMis.OpzTestoSimbolo)
        m_testo.Append(g.Nome)
    End Sub

    ''' <summary>
    ''' Aggiunge il valore v (nell'unità di base della dimensione di g) convertito nell'unità di g,
    ''' se la sua conversione è lineare, e scritto secondo opz.
    ''' </summary>
    Public Sub Inserisci(ByVal v As Double, ByVal g As UMisGrandezza, ByVal s As UMisSistema, ByVal opz As UMis.OpzTestoNumero)
        If opz Is Nothing Then opz = New UMis.OpzTestoNumero
        If g.TipoDimensione = UMis.TipoDimensione.Lineare Then v /= g.Fattore
        m_testo.Append(opz.Testo(v))
    End Sub

    Friend Sub ScriviHtml(ByVal sb As Text.StringBuilder)
        sb.Append("<td")
        If m_ic > 1 Then sb.AppendFormat(" colspan=""{0}""", m_ic)
        If m_stile IsNot Nothing AndAlso Not m_stile.SfoColore.IsEmpty Then
            sb.AppendFormat(" style=""background-color:{0}""", Rel.ColoreHtml(m_stile.SfoColore))
        End If
        sb.Append(">").Append(Rel.TestoHtml(m_testo.ToString)).Append("</td>")
    End Sub

End Class
