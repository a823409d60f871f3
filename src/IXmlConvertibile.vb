''' <summary>
''' Oggetto che sa scriversi e rileggersi in formato XML.
''' Convenzione: un solo elemento nel namespace ns_uri, con primo attributo versione="1.0";
''' la lettura parte con il reader posizionato sull'elemento e lo lascia dopo la sua fine.
''' </summary>
Public Interface IXmlConvertibile

    ''' <summary>
    ''' Scrive l'oggetto come un elemento XML.
    ''' </summary>
    ''' <param name="wrt">Writer su cui scrivere</param>
    ''' <param name="ns_uri">Namespace URI degli elementi</param>
    Sub ConvertiInXml(ByVal wrt As System.Xml.XmlWriter, ByVal ns_uri As String)

    ''' <summary>
    ''' Legge l'oggetto dall'elemento XML su cui è posizionato il reader.
    ''' </summary>
    ''' <param name="rdr">Reader posizionato sull'elemento dell'oggetto</param>
    ''' <param name="ns_uri">Namespace URI degli elementi</param>
    Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String)

End Interface
