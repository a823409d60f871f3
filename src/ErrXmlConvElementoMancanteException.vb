''' <summary>
''' Elemento XML non trovato nel file.
''' </summary>
<Serializable()>
Public Class ErrXmlConvElementoMancanteException
    Inherits Exception

    ''' <summary>
    ''' Crea l'eccezione.
    ''' </summary>
    ''' <param name="nome">Nome dell'elemento cercato</param>
    Public Sub New(ByVal nome As String)
        MyBase.New("Conversione XML: elemento '" & nome & "' non trovato.")
    End Sub

End Class
