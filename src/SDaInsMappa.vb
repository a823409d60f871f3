''' <summary>
''' Insieme di valori di tipo V accessibili per chiave di tipo K.
''' </summary>
''' <typeparam name="K">Tipo delle chiavi</typeparam>
''' <typeparam name="V">Tipo dei valori</typeparam>
<Serializable()>
Public Class SDaInsMappa(Of K, V)
    Implements ICloneable

#Region " Campi "

    ''' <summary>
    ''' Coppie chiave-valore.
    ''' </summary>
    Protected Dati As New Dictionary(Of K, V)

#End Region

#Region " Costruttori "

    ''' <summary>
    ''' Crea una mappa vuota.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region

#Region " Proprietà "

    ''' <summary>
    ''' Numero di coppie.
    ''' </summary>
    Public ReadOnly Property Numero() As Integer
        Get
            Return Dati.Count
        End Get
    End Property

    ''' <summary>
    ''' Valore associato alla chiave (Nothing se la chiave non c'è); assegnarlo aggiunge o sostituisce.
    ''' </summary>
    Public Property Valore(ByVal chiave As K) As V
        Get
            Dim x As V = Nothing
            Dati.TryGetValue(chiave, x)
            Return x
        End Get
        Set(ByVal value As V)
            Dati(chiave) = value
        End Set
    End Property

#End Region

#Region " Metodi "

    ''' <summary>
    ''' Aggiunge una coppia.
    ''' </summary>
    Public Sub Aggiungi(ByVal chiave As K, ByVal valore As V)
        Dati.Add(chiave, valore)
    End Sub

    ''' <summary>
    ''' Elimina tutte le coppie.
    ''' </summary>
    Public Overridable Sub Svuota()
        Dati.Clear()
    End Sub

    ''' <summary>
    ''' Vero se obj è dello stesso tipo con lo stesso numero di coppie (le classi derivate confrontano poi
    ''' le coppie).
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing OrElse obj.GetType() IsNot Me.GetType() Then Return False
        Return DirectCast(obj, SDaInsMappa(Of K, V)).Numero = Numero
    End Function

    ''' <summary>
    ''' Codice hash coerente con Equals.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return Numero
    End Function

    ''' <summary>
    ''' Copia della mappa (i valori non sono clonati).
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim c As SDaInsMappa(Of K, V) = DirectCast(MemberwiseClone(), SDaInsMappa(Of K, V))
        c.Dati = New Dictionary(Of K, V)(Dati)
        Return c
    End Function

#End Region

End Class
