''' <summary>
''' Sistema di unità di misura. Il sistema predefinito usa le unità delle grandezze così come
''' sono definite.
''' </summary>
<Serializable()> _
Public Class UMisSistema

    Public Sub New()
    End Sub

End Class
