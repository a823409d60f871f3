''' <summary>
''' Routine di supporto per la conversione in e da XML secondo la convenzione della libreria:
''' un elemento nel namespace ns_uri, primo attributo versione="1.0", numeri tramite XmlConvert,
''' lettori che partono sull'elemento e lasciano il reader dopo la sua fine.
''' </summary>
Public Module XmlConv

#Region " Nomi degli elementi "

    Private Const NomeEleCollezione As String = "Collezione"
    Private Const NomeEleArrayDouble As String = "ArrayDouble"
    Private Const NomeEleArrayInteger As String = "ArrayInteger"
    Private Const NomeEleStringa As String = "Stringa"
    Private Const NomeEleValore As String = "v"
    Private Const AttVersione As String = "versione"
    Private Const AttNumero As String = "numero"

#End Region

#Region " Navigazione "

    ''' <summary>
    ''' Legge fino al tag di chiusura dell'elemento aperto alla profondità depth (il reader può essere
    ''' sull'elemento stesso, al suo interno o già sul suo tag di chiusura) e poi legge ancora una volta:
    ''' il reader resta dopo l'elemento.
    ''' </summary>
    ''' <param name="rdr">Reader XML</param>
    ''' <param name="depth">Profondità dell'elemento da cui uscire</param>
    Public Sub XmlEsciDaElemento(ByVal rdr As Xml.XmlReader, ByVal depth As Integer)
        If rdr.NodeType = Xml.XmlNodeType.Attribute Then rdr.MoveToElement()
        If rdr.Depth < depth OrElse rdr.EOF Then Return
        If rdr.Depth = depth AndAlso rdr.NodeType = Xml.XmlNodeType.Element Then
            ' Sull'elemento stesso: un elemento vuoto finisce qui.
            If rdr.IsEmptyElement Then
                rdr.Read()
                Return
            End If
            rdr.Read()
        End If
        Do While Not rdr.EOF AndAlso rdr.Depth >= depth
            If rdr.Depth = depth AndAlso rdr.NodeType = Xml.XmlNodeType.EndElement Then
                rdr.Read()
                Return
            End If
            rdr.Read()
        Loop
    End Sub

    ''' <summary>
    ''' Controlla che il reader sia sull'elemento di nome atteso con primo attributo versione="1.0";
    ''' lascia il reader sull'elemento.
    ''' </summary>
    Private Sub ControllaElemento(ByVal rdr As Xml.XmlReader, ByVal nome As String)
        If rdr.NodeType <> Xml.XmlNodeType.Element OrElse rdr.LocalName <> nome Then
            Throw New ErrXmlConvNomeElementoException(nome, rdr.LocalName)
        End If
        If Not rdr.MoveToFirstAttribute() OrElse rdr.LocalName <> AttVersione Then
            Throw New ErrXmlConvAttributoMancanteException(nome, AttVersione)
        End If
        If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException(nome, rdr.Value)
        rdr.MoveToElement()
    End Sub

    ''' <summary>
    ''' Legge il numero di elementi dall'attributo numero; -1 indica un array nullo.
    ''' </summary>
    Private Function LeggiNumero(ByVal rdr As Xml.XmlReader, ByVal nome As String) As Integer
        rdr.MoveToFirstAttribute()
        If Not rdr.MoveToNextAttribute() OrElse rdr.LocalName <> AttNumero Then
            Throw New ErrXmlConvAttributoMancanteException(nome, AttNumero)
        End If
        Dim n As Integer = XmlConvert.ToInt32(rdr.Value)
        rdr.MoveToElement()
        Return n
    End Function

    ''' <summary>
    ''' Legge i testi dei figli "v" dell'elemento su cui è il reader; lascia il reader dopo l'elemento.
    ''' </summary>
    Private Function LeggiValori(ByVal rdr As Xml.XmlReader) As List(Of String)
        Dim l As New List(Of String)
        Dim d As Integer = rdr.Depth
        If rdr.IsEmptyElement Then
            rdr.Read()
            Return l
        End If
        rdr.Read()
        Do While Not rdr.EOF AndAlso rdr.Depth > d
            If rdr.NodeType = Xml.XmlNodeType.Element Then
                ' ReadElementContentAsString lascia il reader dopo il figlio.
                l.Add(rdr.ReadElementContentAsString())
            Else
                rdr.Read()
            End If
        Loop
        XmlEsciDaElemento(rdr, d)
        Return l
    End Function

#End Region

#Region " Collezioni "

    ''' <summary>
    ''' Scrive un elemento contenitore con l'XML di ciascun oggetto della collezione, nell'ordine.
    ''' </summary>
    ''' <param name="wrt">Writer XML</param>
    ''' <param name="ns_uri">Namespace URI</param>
    ''' <param name="c">Collezione da scrivere</param>
    Public Sub XmlTCollectionSalva(Of T As IXmlConvertibile)(ByVal wrt As Xml.XmlWriter, ByVal ns_uri As String, ByVal c As ICollection(Of T))
        wrt.WriteStartElement(NomeEleCollezione, ns_uri)
        wrt.WriteAttributeString(AttVersione, ns_uri, "1.0")
        wrt.WriteAttributeString(AttNumero, ns_uri, XmlConvert.ToString(c.Count))
        For Each o As T In c
            o.ConvertiInXml(wrt, ns_uri)
        Next
        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Legge l'elemento contenitore scritto da XmlTCollectionSalva: per ogni elemento figlio crea un
    ''' nuovo oggetto, lo legge e lo aggiunge in coda alla collezione. Il reader resta dopo il contenitore.
    ''' </summary>
    ''' <param name="rdr">Reader posizionato sul contenitore</param>
    ''' <param name="ns_uri">Namespace URI</param>
    ''' <param name="c">Collezione a cui aggiungere gli oggetti letti</param>
    Public Sub XmlTCollectionLeggi(Of T As {IXmlConvertibile, New})(ByVal rdr As Xml.XmlReader, ByVal ns_uri As String, ByVal c As ICollection(Of T))
        ControllaElemento(rdr, NomeEleCollezione)
        Dim d As Integer = rdr.Depth
        If rdr.IsEmptyElement Then
            rdr.Read()
            Return
        End If
        rdr.Read()
        Do While Not rdr.EOF AndAlso rdr.Depth > d
            If rdr.NodeType = Xml.XmlNodeType.Element Then
                ' Ogni oggetto lascia il reader dopo il proprio elemento.
                Dim o As New T
                o.ConvertiDaXml(rdr, ns_uri)
                c.Add(o)
            Else
                rdr.Read()
            End If
        Loop
        XmlEsciDaElemento(rdr, d)
    End Sub

#End Region

#Region " Array "

    ''' <summary>
    ''' Scrive un array di Double come un elemento.
    ''' </summary>
    Public Sub XmlArrayDoubleSalva(ByVal wrt As Xml.XmlWriter, ByVal ns_uri As String, ByVal v As Double())
        wrt.WriteStartElement(NomeEleArrayDouble, ns_uri)
        wrt.WriteAttributeString(AttVersione, ns_uri, "1.0")
        wrt.WriteAttributeString(AttNumero, ns_uri, XmlConvert.ToString(If(v Is Nothing, -1, v.Length)))
        If v IsNot Nothing Then
            For Each x As Double In v
                wrt.WriteElementString(NomeEleValore, ns_uri, XmlConvert.ToString(x))
            Next
        End If
        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Legge un array di Double scritto da XmlArrayDoubleSalva; il reader resta dopo l'elemento.
    ''' </summary>
    Public Function XmlArrayDoubleLeggi(ByVal rdr As Xml.XmlReader, ByVal ns_uri As String) As Double()
        ControllaElemento(rdr, NomeEleArrayDouble)
        Dim n As Integer = LeggiNumero(rdr, NomeEleArrayDouble)
        Dim l As List(Of String) = LeggiValori(rdr)
        If n < 0 Then Return Nothing
        Dim v(l.Count - 1) As Double
        For i As Integer = 0 To l.Count - 1
            v(i) = XmlConvert.ToDouble(l(i))
        Next
        Return v
    End Function

    ''' <summary>
    ''' Scrive un array di Integer come un elemento.
    ''' </summary>
    Public Sub XmlArrayIntegerSalva(ByVal wrt As Xml.XmlWriter, ByVal ns_uri As String, ByVal v As Integer())
        wrt.WriteStartElement(NomeEleArrayInteger, ns_uri)
        wrt.WriteAttributeString(AttVersione, ns_uri, "1.0")
        wrt.WriteAttributeString(AttNumero, ns_uri, XmlConvert.ToString(If(v Is Nothing, -1, v.Length)))
        If v IsNot Nothing Then
            For Each x As Integer In v
                wrt.WriteElementString(NomeEleValore, ns_uri, XmlConvert.ToString(x))
            Next
        End If
        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Legge un array di Integer scritto da XmlArrayIntegerSalva; il reader resta dopo l'elemento.
    ''' </summary>
    Public Function XmlArrayIntegerLeggi(ByVal rdr As Xml.XmlReader, ByVal ns_uri As String) As Integer()
        ControllaElemento(rdr, NomeEleArrayInteger)
        Dim n As Integer = LeggiNumero(rdr, NomeEleArrayInteger)
        Dim l As List(Of String) = LeggiValori(rdr)
        If n < 0 Then Return Nothing
        Dim v(l.Count - 1) As Integer
        For i As Integer = 0 To l.Count - 1
            v(i) = XmlConvert.ToInt32(l(i))
        Next
        Return v
    End Function

#End Region

#Region " Stringhe "

    ''' <summary>
    ''' Scrive una stringa come un elemento.
    ''' </summary>
    Public Sub XmlEleStringSalva(ByVal wrt As Xml.XmlWriter, ByVal ns_uri As String, ByVal s As String)
        wrt.WriteStartElement(NomeEleStringa, ns_uri)
        wrt.WriteAttributeString(AttVersione, ns_uri, "1.0")
        wrt.WriteString(s)
        wrt.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Legge una stringa scritta da XmlEleStringSalva; il reader resta dopo l'elemento.
    ''' </summary>
    Public Function XmlEleStringLeggi(ByVal rdr As Xml.XmlReader, ByVal ns_uri As String) As String
        ControllaElemento(rdr, NomeEleStringa)
        Return rdr.ReadElementContentAsString()
    End Function

#End Region

#Region " File "

    ''' <summary>
    ''' Crea (o sovrascrive) il file e vi scrive la dichiarazione XML; il writer è pronto per la radice.
    ''' </summary>
    ''' <param name="fn">Nome del file</param>
    Public Function XmlFileSalvaApri(ByVal fn As String) As Xml.XmlTextWriter
        Dim wrt As New Xml.XmlTextWriter(fn, System.Text.Encoding.UTF8)
        wrt.Formatting = Xml.Formatting.Indented
        wrt.WriteStartDocument()
        Return wrt
    End Function

    ''' <summary>
    ''' Chiude il documento e il file.
    ''' </summary>
    ''' <param name="wrt">Writer restituito da XmlFileSalvaApri</param>
    Public Sub XmlFileSalvaChiudi(ByVal wrt As Xml.XmlTextWriter)
        wrt.WriteEndDocument()
        wrt.Flush()
        wrt.Close()
    End Sub

    ''' <summary>
    ''' Apre il file e legge fino al primo elemento di nome locale nome e prefisso ns_prefix, a qualsiasi
    ''' profondità. Restituisce il reader su quell'elemento, o a fine file (EOF) se non c'è.
    ''' </summary>
    ''' <param name="fn">Nome del file</param>
    ''' <param name="nome">Nome locale dell'elemento</param>
    ''' <param name="ns_prefix">Prefisso del namespace</param>
    Public Function XmlFileApriCerca(ByVal fn As String, ByVal nome As String, ByVal ns_prefix As String) As Xml.XmlTextReader
        Dim rdr As New Xml.XmlTextReader(fn)
        Dim pre As String = If(ns_prefix, String.Empty)
        Do While rdr.Read()
            If rdr.NodeType = Xml.XmlNodeType.Element AndAlso rdr.LocalName = nome AndAlso rdr.Prefix = pre Then
                Return rdr
            End If
        Loop
        Return rdr
    End Function

    ''' <summary>
    ''' Elementi del documento di nome locale nome e prefisso ns_prefix alla profondità depth (0 = radice).
    ''' </summary>
    Private Function CercaElementi(ByVal doc As Xml.XmlDocument, ByVal nome As String, ByVal ns_prefix As String, ByVal depth As Integer) As List(Of Xml.XmlElement)
        Dim l As New List(Of Xml.XmlElement)
        Dim pre As String = If(ns_prefix, String.Empty)
        Dim livello As New List(Of Xml.XmlElement)
        If doc.DocumentElement IsNot Nothing Then livello.Add(doc.DocumentElement)
        For i As Integer = 1 To depth
            Dim succ As New List(Of Xml.XmlElement)
            For Each e As Xml.XmlElement In livello
                For Each nd As Xml.XmlNode In e.ChildNodes
                    If nd.NodeType = Xml.XmlNodeType.Element Then succ.Add(DirectCast(nd, Xml.XmlElement))
                Next
            Next
            livello = succ
        Next
        For Each e As Xml.XmlElement In livello
            If e.LocalName = nome AndAlso e.Prefix = pre Then l.Add(e)
        Next
        Return l
    End Function

    ''' <summary>
    ''' Carica il file in un documento.
    ''' </summary>
    Private Function CaricaDocumento(ByVal fn As String) As Xml.XmlDocument
        Dim doc As New Xml.XmlDocument()
        doc.Load(fn)
        Return doc
    End Function

    ''' <summary>
    ''' Salva il documento nel file.
    ''' </summary>
    Private Sub SalvaDocumento(ByVal doc As Xml.XmlDocument, ByVal fn As String)
        Dim wrt As Xml.XmlTextWriter = XmlFileSalvaApri(fn)
        For Each nd As Xml.XmlNode In doc.ChildNodes
            If nd.NodeType <> Xml.XmlNodeType.XmlDeclaration Then nd.WriteTo(wrt)
        Next
        XmlFileSalvaChiudi(wrt)
    End Sub

    ''' <summary>
    ''' Nel file fn sostituisce con l'XML dell'oggetto o gli elementi ns_prefix:nome alla profondità depth
    ''' (0 = radice), al più n. Restituisce il numero di elementi sostituiti.
    ''' </summary>
    ''' <param name="fn">Nome del file</param>
    ''' <param name="nome">Nome locale dell'elemento da sostituire</param>
    ''' <param name="ns_prefix">Prefisso del namespace</param>
    ''' <param name="depth">Profondità dell'elemento</param>
    ''' <param name="o">Oggetto da scrivere al posto dell'elemento</param>
    ''' <param name="ns_uri">Namespace URI</param>
    ''' <param name="n">Numero massimo di elementi da sostituire</param>
    Public Function XmlEleSostituisci(ByVal fn As String, ByVal nome As String, ByVal ns_prefix As String, ByVal depth As Integer, ByVal o As IXmlConvertibile, ByVal ns_uri As String, ByVal n As Integer) As Integer
        Dim doc As Xml.XmlDocument = CaricaDocumento(fn)
        Dim l As List(Of Xml.XmlElement) = CercaElementi(doc, nome, ns_prefix, depth)
        Dim k As Integer = 0
        For Each e As Xml.XmlElement In l
            If k >= n Then Exit For
            ' Il writer del navigatore conosce i prefissi in uso nel punto di scrittura.
            Using wrt As Xml.XmlWriter = e.CreateNavigator().InsertBefore()
                o.ConvertiInXml(wrt, ns_uri)
            End Using
            e.ParentNode.RemoveChild(e)
            k += 1
        Next
        If k > 0 Then SalvaDocumento(doc, fn)
        Return k
    End Function

    ''' <summary>
    ''' Nel file fn aggiunge l'XML dell'oggetto o come ultimo figlio degli elementi ns_prefix:nome alla
    ''' profondità depth (0 = radice), al più n. Restituisce il numero di aggiunte.
    ''' </summary>
    ''' <param name="fn">Nome del file</param>
    ''' <param name="nome">Nome locale dell'elemento contenitore</param>
    ''' <param name="ns_prefix">Prefisso del namespace</param>
    ''' <param name="depth">Profondità del contenitore</param>
    ''' <param name="o">Oggetto da aggiungere</param>
    ''' <param name="ns_uri">Namespace URI</param>
    ''' <param name="n">Numero massimo di contenitori a cui aggiungere</param>
    Public Function XmlEleAggiungi(ByVal fn As String, ByVal nome As String, ByVal ns_prefix As String, ByVal depth As Integer, ByVal o As IXmlConvertibile, ByVal ns_uri As String, ByVal n As Integer) As Integer
        Dim doc As Xml.XmlDocument = CaricaDocumento(fn)
        Dim l As List(Of Xml.XmlElement) = CercaElementi(doc, nome, ns_prefix, depth)
        Dim k As Integer = 0
        For Each e As Xml.XmlElement In l
            If k >= n Then Exit For
            Using wrt As Xml.XmlWriter = e.CreateNavigator().AppendChild()
                o.ConvertiInXml(wrt, ns_uri)
            End Using
            k += 1
        Next
        If k > 0 Then SalvaDocumento(doc, fn)
        Return k
    End Function

#End Region

End Module
