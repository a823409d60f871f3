''' <summary>
''' Insieme ordinato di elementi di tipo T, accessibili per indice.
''' </summary>
''' <typeparam name="T">Tipo degli elementi</typeparam>
<Serializable()>
Public Class SDaInsVettore(Of T)
    Implements ICloneable

#Region " Contenitore "

    ''' <summary>
    ''' Contenitore degli elementi.
    ''' </summary>
    <Serializable()>
    Protected Class Contenitore

        Private m_l As New List(Of T)

        ''' <summary>
        ''' Elemento di indice i.
        ''' </summary>
        Default Public Property Item(ByVal i As Integer) As T
            Get
                Return m_l(i)
            End Get
            Set(ByVal value As T)
                m_l(i) = value
            End Set
        End Property

        ''' <summary>
        ''' Numero di elementi; assegnarlo ridimensiona (i nuovi elementi valgono il default di T, 0 svuota).
        ''' </summary>
        Public Property Numero() As Integer
            Get
                Return m_l.Count
            End Get
            Set(ByVal value As Integer)
                If value < m_l.Count Then
                    m_l.RemoveRange(Math.Max(value, 0), m_l.Count - Math.Max(value, 0))
                Else
                    Do While m_l.Count < value
                        m_l.Add(Nothing)
                    Loop
                End If
            End Set
        End Property

        ''' <summary>
        ''' Vero se x è fra gli elementi.
        ''' </summary>
        Public Function Contiene(ByVal x As T) As Boolean
            Return m_l.Contains(x)
        End Function

        ''' <summary>
        ''' Aggiunge x in coda.
        ''' </summary>
        Public Sub Aggiungi(ByVal x As T)
            m_l.Add(x)
        End Sub

        ''' <summary>
        ''' Elimina l'elemento di indice i.
        ''' </summary>
        Public Sub Elimina(ByVal i As Integer)
            m_l.RemoveAt(i)
        End Sub

    End Class

#End Region

#Region " Campi "

    ''' <summary>
    ''' Elementi dell'insieme.
    ''' </summary>
    Protected Buffer As New Contenitore

#End Region

#Region " Costruttori "

    ''' <summary>
    ''' Crea un insieme vuoto.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Crea un insieme di n elementi tutti pari a init.
    ''' </summary>
    Public Sub New(ByVal init As T, ByVal n As Integer)
        For i As Integer = 0 To n - 1
            Buffer.Aggiungi(init)
        Next
    End Sub

#End Region

#Region " Proprietà "

    ''' <summary>
    ''' Numero di elementi.
    ''' </summary>
    Public ReadOnly Property Numero() As Integer
        Get
            Return Buffer.Numero
        End Get
    End Property

    ''' <summary>
    ''' Elemento di indice i.
    ''' </summary>
    Public Property Valore(ByVal i As Integer) As T
        Get
            Return Buffer(i)
        End Get
        Set(ByVal value As T)
            Buffer(i) = value
        End Set
    End Property

#End Region

#Region " Metodi "

    ''' <summary>
    ''' Aggiunge x in coda.
    ''' </summary>
    Public Sub Aggiungi(ByVal x As T)
        Buffer.Aggiungi(x)
    End Sub

    ''' <summary>
    ''' Elimina l'elemento di indice i; i successivi scalano di un posto.
    ''' </summary>
    Public Sub Elimina(ByVal i As Integer)
        Buffer.Elimina(i)
    End Sub

    ''' <summary>
    ''' Vero se x è fra gli elementi.
    ''' </summary>
    Public Function Contiene(ByVal x As T) As Boolean
        Return Buffer.Contiene(x)
    End Function

    ''' <summary>
    ''' Copia dell'insieme (gli elementi non sono clonati).
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim c As SDaInsVettore(Of T) = DirectCast(MemberwiseClone(), SDaInsVettore(Of T))
        c.Buffer = New Contenitore
        For i As Integer = 0 To Numero - 1
            c.Buffer.Aggiungi(Buffer(i))
        Next
        Return c
    End Function

    ''' <summary>
    ''' Nome dell'elemento XML, con il prefisso se dato.
    ''' </summary>
    Public Shared Function NomeElementoXml(ByVal ns_prefix As String) As String
        If String.IsNullOrEmpty(ns_prefix) Then Return "SDaInsVettore"
        Return ns_prefix & ":SDaInsVettore"
    End Function

#End Region

End Class
