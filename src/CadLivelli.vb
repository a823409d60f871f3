''' <summary>
''' Tabella dei livelli di un disegno; il livello 0 esiste sempre
''' </summary>
<Serializable()> _
Public Class CadLivelli

#Region "Campi"
    Private m_nomi As New List(Of String)
    Private m_att As Integer
#End Region

#Region "Costruttori"
    Friend Sub New()
        Svuota()
    End Sub
#End Region

#Region "Proprieta'"
    ''' <summary>
    ''' Numero dei livelli
    ''' </summary>
    Public ReadOnly Property Numero As Integer
        Get
            Return m_nomi.Count
        End Get
    End Property
    ''' <summary>
    ''' Indice del livello attivo
    ''' </summary>
    Friend ReadOnly Property Attivo As Integer
        Get
            Return m_att
        End Get
    End Property
#End Region

#Region "Metodi"
    ''' <summary>
    ''' Indice del livello di nome dato (senza distinguere maiuscole), -1 se manca
    ''' </summary>
    Public Function IndiceDi(ByVal nome As String) As Integer
        For i As Integer = 0 To m_nomi.Count - 1
            If String.Compare(m_nomi(i), nome, True) = 0 Then Return i
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Livello per un'entita': il nome vuoto da' il livello attivo, un nome nuovo aggiunge il livello
    ''' </summary>
    Friend Function Livello(ByVal nome As String) As Integer
        If String.IsNullOrEmpty(nome) Then Return m_att
        Dim i As Integer = IndiceDi(nome)
        If i >= 0 Then Return i
        m_nomi.Add(nome)
        Return m_nomi.Count - 1
    End Function
    ''' <summary>
    ''' Lascia il solo livello "0", attivo
    ''' </summary>
    Friend Sub Svuota()
        m_nomi.Clear()
        m_nomi.Add("0")
        m_att = 0
    End Sub
#End Region

End Class
