''' <summary>
''' Il reader XML non è posizionato sull'elemento atteso.
''' </summary>
<Serializable()>
Public Class ErrXmlConvNomeElementoException
    Inherits Exception

    ''' <summary>
    ''' Crea l'eccezione.
    ''' </summary>
    ''' <param name="atteso">Nome dell'elemento atteso</param>
    ''' <param name="trovato">Nome dell'elemento trovato</param>
    Public Sub New(ByVal atteso As String, ByVal trovato As String)
        MyBase.New("Conversione XML: atteso l'elemento '" & atteso & "', trovato '" & trovato & "'.")
    End Sub

End Class
