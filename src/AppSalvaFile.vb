''' <summary>
''' Intestazione dei file salvati dall'applicazione.
''' </summary>
Public Module AppSalvaFile

    ''' <summary>
    ''' Informazioni del progetto per l'intestazione del file.
    ''' </summary>
    <Serializable()> _
    Public Class InfoEsploraProgetto
    End Class

    ''' <summary>
    ''' Scrive l'intestazione prima dell'elemento radice: un commento con versione e data del
    ''' salvataggio. Solo nodi che non sono elementi, perché la radice segue subito dopo.
    ''' </summary>
    Public Sub SalvaInfo(ByVal iep As InfoEsploraProgetto, ByVal versione As String, ByVal data As Date, ByVal wrt As Xml.XmlTextWriter)
        wrt.WriteComment(String.Format(" versione {0}, salvato il {1} ", versione, Xml.XmlConvert.ToString(data, Xml.XmlDateTimeSerializationMode.RoundtripKind)))
    End Sub

End Module
