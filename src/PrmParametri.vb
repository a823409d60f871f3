''' <summary>
''' Contenitore dei parametri in cui le opzioni di calcolo scrivono e da cui leggono i loro valori.
''' </summary>
<Serializable()> _
Public Class PrmParametri

    Public Sub New()
    End Sub

End Class
