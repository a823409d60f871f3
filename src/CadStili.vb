''' <summary>
''' Tabella degli stili di un disegno (tratti, testi, retini, vettori), ciascuno con il suo stile
''' attivo. Un disegno nuovo ha lo stile 0 di ogni tipo e il retino 1, sempre vuoto.
''' </summary>
<Serializable()> _
Public Class CadStili

#Region "Campi"
    ''' <summary>
    ''' Styles are only added at the end, with the current Count as their index, and Inizializza
    ''' clears all four lists together, so each style's Indice always equals its position in its
    ''' list.
    ''' </summary>
    Private m_tratti As New List(Of CadStileTratto)
    Private m_testi As New List(Of CadStileTesto)
    Private m_retini As New List(Of CadStileRetino)
    Private m_vettori As New List(Of CadStileVettore)
    ''' <summary>
    ''' Active index for each list; Inizializza, the AttivaStile range checks and the Aggiungi
    ''' methods keep each one inside its list.
    ''' </summary>
    Private m_atttr As Integer
    Private m_attte As Integer
    Private m_attre As Integer
    Private m_attve As Integer
#End Region

#Region "Costruttori"
    Friend Sub New()
        Inizializza()
    End Sub
#End Region

#Region "Metodi interni"
    ''' <summary>
    ''' Riporta la tabella agli stili di base
    ''' </summary>
    Friend Sub Inizializza()
        ' Each list is cleared and then refilled at once, so afterwards every list again has an
        ' element 0, which the index fallbacks and the active-style properties need.
        m_tratti.Clear()
        m_testi.Clear()
        m_retini.Clear()
        m_vettori.Clear()
        m_tratti.Add(New CadStileTratto("Standard", 0, 0.0!))
        m_testi.Add(New CadStileTesto("Standard", 0, 1.0!, "Arial"))
        m_retini.Add(New CadStileRetino("Standard", 0))
        ' Retino 1, "Vuoto", has UsaRiempimento False like every new retino, so the whole table
        ' starts with no fill in use.
        m_retini.Add(New CadStileRetino("Vuoto", 1))
        m_vettori.Add(New CadStileVettore("Standard", 0, 1.0!, "Arial"))
        ' The active indices go back to 0 so that none of them points past the end of the shorter
        ' lists.
        m_atttr = 0
        m_attte = 0
        m_attre = 0
        m_attve = 0
    End Sub
    ''' <summary>
    ''' Linear search that ignores case and returns the first match; it returns Nothing when no name
    ''' matches.
    ''' </summary>
    Private Shared Function Cerca(Of T As CadStile)(ByVal l As List(Of T), ByVal nome As String) As T
        For Each s As T In l
            If String.Compare(s.Nome, nome, True) = 0 Then Return s
        Next
        Return Nothing
    End Function
    Private Shared Function PerIndice(Of T As CadStile)(ByVal l As List(Of T), ByVal i As Integer) As T
        ' Negative indices and indices equal to or above Count give Nothing, not an exception.
        If i < 0 OrElse i >= l.Count Then Return Nothing
        Return l(i)
    End Function
    ''' <summary>
    ''' Stili per indice; un indice fuori tabella da' lo stile 0
    ''' </summary>
    Friend Function Tratto(ByVal i As Integer) As CadStileTratto
        ' If(a, b) falls back when PerIndice returns Nothing; for example, with two tratti, an
        ' index of -1 or 5 returns m_tratti(0).
        Return If(PerIndice(m_tratti, i), m_tratti(0))
    End Function
    Friend Function Retino(ByVal i As Integer) As CadStileRetino
        Return If(PerIndice(m_retini, i), m_retini(0))
    End Function
    Friend Function Testo(ByVal i As Integer) As CadStileTesto
        Return If(PerIndice(m_testi, i), m_testi(0))
    End Function
    Friend Function Vettore(ByVal i As Integer) As CadStileVettore
        Return If(PerIndice(m_vettori, i), m_vettori(0))
    End Function
#End Region

#Region "Ricerca"
    ''' <summary>
    ''' Stile di tratto di nome dato (senza distinguere maiuscole), Nothing se manca
    ''' </summary>
    Public Function StileTratto(ByVal nome As String) As CadStileTratto
        Return Cerca(m_tratti, nome)
    End Function
    Public Function StileTesto(ByVal nome As String) As CadStileTesto
        Return Cerca(m_testi, nome)
    End Function
    ''' <summary>
    ''' Stile di testo di indice dato, Nothing se manca
    ''' </summary>
    Public Function StileTesto(ByVal indice As Integer) As CadStileTesto
        ' This public overload returns Nothing when the index is out of range, while the Friend
        ' Testo(i) falls back to style 0.
        Return PerIndice(m_testi, indice)
    End Function
    Public Function StileRetino(ByVal nome As String) As CadStileRetino
        Return Cerca(m_retini, nome)
    End Function
    Public Function StileVettore(ByVal nome As String) As CadStileVettore
        Return Cerca(m_vettori, nome)
    End Function
    Public Function ContieneStileTratto(ByVal nome As String) As Boolean
        Return StileTratto(nome) IsNot Nothing
    End Function
    Public Function ContieneStileTesto(ByVal nome As String) As Boolean
        Return StileTesto(nome) IsNot Nothing
    End Function
    Public Function ContieneStileRetino(ByVal nome As String) As Boolean
        Return StileRetino(nome) IsNot Nothing
    End Function
#End Region

#Region "Aggiunta"
    ''' <summary>
    ''' Aggiunge uno stile di tratto (o restituisce quello che ha gia' il nome); attiva = lo rende
    ''' lo stile attivo
    ''' </summary>
    Public Function AggiungiStileTratto(ByVal nome As String, ByVal spessore As Single, ByVal attiva As Boolean) As CadStileTratto
        ' A name that already exists, compared without case, returns the existing style unchanged;
        ' for example, AggiungiStileTratto("standard", 2, True) returns "Standard" with its
        ' thickness of 0 and makes index 0 active.
        Dim s As CadStileTratto = StileTratto(nome)
        If s Is Nothing Then
            s = New CadStileTratto(nome, m_tratti.Count, spessore)
            m_tratti.Add(s)
        End If
        ' s.Indice is a valid active index both for a new style and for an existing one.
        If attiva Then m_atttr = s.Indice
        Return s
    End Function
    Public Function AggiungiStileTesto(ByVal nome As String, ByVal altezza As Single, ByVal font As String, ByVal attiva As Boolean) As CadStileTesto
        Dim s As CadStileTesto = StileTesto(nome)
        If s Is Nothing Then
            s = New CadStileTesto(nome, m_testi.Count, altezza, font)
            m_testi.Add(s)
        End If
        If attiva Then m_attte = s.Indice
        Return s
    End Function
    Public Function AggiungiStileRetino(ByVal nome As String, ByVal attiva As Boolean) As CadStileRetino
        Dim s As CadStileRetino = StileRetino(nome)
        If s Is Nothing Then
            s = New CadStileRetino(nome, m_retini.Count)
            m_retini.Add(s)
        End If
        If attiva Then m_attre = s.Indice
        Return s
    End Function
    Public Function AggiungiStileVettore(ByVal nome As String, ByVal altezza As Single, ByVal font As String, ByVal attiva As Boolean) As CadStileVettore
        Dim s As CadStileVettore = StileVettore(nome)
        If s Is Nothing Then
            s = New CadStileVettore(nome, m_vettori.Count, altezza, font)
            m_vettori.Add(s)
        End If
        If attiva Then m_attve = s.Indice
        Return s
    End Function
#End Region

#Region "Stili attivi"
    ''' <summary>
    ''' Rende attivo lo stile di indice dato; un indice fuori tabella e' ignorato
    ''' </summary>
    Public Sub AttivaStileTratto(ByVal indice As Integer)
        ' The range check keeps m_atttr inside the list, and StileTrattoAttivo depends on that
        ' when it reads the list directly.
        If indice >= 0 AndAlso indice < m_tratti.Count Then m_atttr = indice
    End Sub
    Public Sub AttivaStileTesto(ByVal indice As Integer)
        If indice >= 0 AndAlso indice < m_testi.Count Then m_attte = indice
    End Sub
    Public Sub AttivaStileRetino(ByVal indice As Integer)
        If indice >= 0 AndAlso indice < m_retini.Count Then m_attre = indice
    End Sub
    Public Sub AttivaStileVettore(ByVal indice As Integer)
        If indice >= 0 AndAlso indice < m_vettori.Count Then m_attve = indice
    End Sub
    Public ReadOnly Property StileTrattoAttivo As CadStileTratto
        Get
            ' The list is read directly with no bounds check, so this relies on m_atttr staying in
            ' range.
            Return m_tratti(m_atttr)
        End Get
    End Property
    Public ReadOnly Property StileRetinoAttivo As CadStileRetino
        Get
            Return m_retini(m_attre)
        End Get
    End Property
    Public ReadOnly Property StileTestoAttivo As CadStileTesto
        Get
            Return m_testi(m_attte)
        End Get
    End Property
    Friend ReadOnly Property StileVettoreAttivo As CadStileVettore
        Get
            Return m_vettori(m_attve)
        End Get
    End Property
#End Region

End Class
