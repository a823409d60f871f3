''' <summary>
''' Manca un attributo richiesto (o il primo attributo non è la versione) in un elemento XML.
''' </summary>
<Serializable()>
Public Class ErrXmlConvAttributoMancanteException
    Inherits Exception

    ''' <summary>
    ''' Crea l'eccezione.
    ''' </summary>
    ''' <param name="elemento">Nome dell'elemento</param>
    ''' <param name="attributo">Nome dell'attributo mancante</param>
    Public Sub New(ByVal elemento As String, ByVal attributo As String)
        MyBase.New("Conversione XML: nell'elemento '" & elemento & "' manca l'attributo '" & attributo & "'.")
    End Sub

End Class
