''' <summary>
''' Versione non riconosciuta di un elemento XML.
''' </summary>
<Serializable()>
Public Class ErrXmlConvVersioneException
    Inherits Exception

    ''' <summary>
    ''' Crea l'eccezione.
    ''' </summary>
    ''' <param name="elemento">Nome dell'elemento</param>
    ''' <param name="versione">Versione trovata</param>
    Public Sub New(ByVal elemento As String, ByVal versione As String)
        MyBase.New("Conversione XML: versione '" & versione & "' dell'elemento '" & elemento & "' non riconosciuta.")
    End Sub

End Class
