''' <summary>
''' Versione non riconosciuta di dati binari.
''' </summary>
<Serializable()>
Public Class ErrBinConvVersioneException
    Inherits Exception

    ''' <summary>
    ''' Crea l'eccezione.
    ''' </summary>
    ''' <param name="versione">Versione letta</param>
    Public Sub New(ByVal versione As Short)
        MyBase.New("Conversione binaria: versione " & versione.ToString() & " non riconosciuta.")
    End Sub

End Class
