' Shared helpers that carry a ModModello through the application. They draw it into a CtrMiniCad,
' turn it into a report shown as HTML or in a WebBrowser, save and load it as XML inside a
' namespaced root element, and move an object through the clipboard under a given type's format.
' Saving and loading mirror each other: the root holds a versione attribute, then the model's XML,
' then optional extra data from an IXmlConvertibile, and loading reads them back in that order.
Imports _20.TipiTestoControllo

' **********************************************************
' *** ATTENZIONE
' **********************************************************
' Questo file è comune a tutte le applicazioni.
' Se lo modifichi, occorre modificarlo in tutte le applicazioni.

Public Module AppMod
    ''' <summary>
    ''' Drawing is suspended while the control is cleared and refilled, so it repaints once at the
    ''' end. When Disegna returns True, the view is fitted only if rv is set, with 10 passed to
    ''' CadVistaOttimizza; when it returns False, the view is always fitted with the default
    ''' overload.
    ''' </summary>
    Public Sub ModelDisegna(ByVal m As ModModello, ByVal mcd As CtrMiniCad, ByVal ind As Model.IndicazioniDisegno, ByVal rv As Boolean)
        mcd.CadSospendiDisegno = True
        mcd.CadSvuotaTutto(False)
        mcd.CadColoreSfondo = App.ColoreSfondoCalraraChiaro

        If m.Disegna(mcd, ind) Then
            If rv Then mcd.CadVistaOttimizza(10)
        Else
            mcd.CadVistaOttimizza()
        End If
        mcd.CadSospendiDisegno = False

    End Sub
    Public Sub ModelCreaRelazioneAutonoma(ByVal m As ModModello, ByVal ind As Model.IndicazioniRelazione)
        Dim rel As RelRelazione = m.CreaRelazione(ind)
        App.RelGeneraHtml(rel, True)

    End Sub
    Public Sub ModelCreaRelazioneWebCtr(ByVal m As ModModello, ByVal ind As Model.IndicazioniRelazione, ByVal wbc As WebBrowser)
        Dim rel As RelRelazione = m.CreaRelazione(ind)
        App.RelApriWebCtr(rel, wbc)

    End Sub
    ''' <summary>
    ''' ModelApriXML compares against the namespaced versione attribute written here. du is written
    ''' after the model, so it is read back in the same order.
    ''' </summary>
    Public Sub ModelSalvaXML(ByVal m As ModModello, ByVal fn As String, ByVal nome As String, ByVal ver As String, ByVal iep As AppSalvaFile.InfoEsploraProgetto, ByVal du As IXmlConvertibile)
        Dim xtw As Xml.XmlTextWriter = XmlConv.XmlFileSalvaApri(fn)
        Dim da As Date = Date.Now
        AppSalvaFile.SalvaInfo(iep, ver, da, xtw)
        xtw.WriteStartElement(App.XmlNsPrefixCalrara, nome, App.XmlNsURICalrara)
        xtw.WriteAttributeString("versione", App.XmlNsURICalrara, ver)
        m.ConvertiInXml(xtw, App.XmlNsURICalrara)
        If du IsNot Nothing Then du.ConvertiInXml(xtw, App.XmlNsURICalrara)
        xtw.WriteEndElement()
        XmlConv.XmlFileSalvaChiudi(xtw)

    End Sub
    Public Function ModelApriXML(ByVal m As ModModello, ByVal fn As String, ByVal nome As String, ByVal ver As String, ByVal du As IXmlConvertibile) As Boolean
        ' An EOF reader means no element named nome with the application's prefix was found.
        Dim xtr As Xml.XmlTextReader = XmlConv.XmlFileApriCerca(fn, nome, App.XmlNsPrefixCalrara)
        If xtr.EOF Then
            xtr.Close()
            Throw New Exception("Formato del file non riconosciuto.")
        End If
        ' An empty ver skips the check. Otherwise the file's versione must exist and must not
        ' exceed ver when both are parsed as invariant-culture numbers: a file at "2.1" with ver
        ' "2.0" is refused. A value that fails to parse is refused too, because the catch turns
        ' every error in this block into the same message.
        If Not String.IsNullOrEmpty(ver) Then
            If xtr.MoveToAttribute("versione", App.XmlNsURICalrara) Then
                Try
                    If Double.Parse(xtr.Value, Globalization.CultureInfo.InvariantCulture) > Double.Parse(ver, Globalization.CultureInfo.InvariantCulture) Then
                        xtr.Close()
                        Throw New Exception("Versione del file non compatibile.")
                    End If
                Catch ex As Exception
                    xtr.Close()
                    Throw New Exception("Versione del file non compatibile.")
                End Try
                xtr.MoveToElement()
            Else
                xtr.Close()
                Throw New Exception("Versione del file non riconosciuta.")
            End If
        End If
        ' profc is the root's depth; reading to a depth at or below it means leaving the root, so
        ' a root with no child nodes is reported as missing data.
        xtr.MoveToElement()
        Dim profc As Integer = xtr.Depth
        xtr.Read()
        If xtr.Depth <= profc Then
            Dim msg As String
            msg = String.Format("Errore di lettura nel file ""{0}"", dati mancanti.", fn)
            xtr.Close()
            Throw New Exception(msg)
        End If
        Try
            ' Skips whitespace, comments and other non-element nodes up to the model's element.
            ' Any error, including one raised by the model itself, is rethrown with the reader's
            ' line and column.
            Do While xtr.NodeType <> Xml.XmlNodeType.Element
                xtr.Read()
                If xtr.Depth <= profc Then
                    Dim msg As String
                    msg = String.Format("Errore di lettura nel file ""{0}"", dati mancanti.", fn)
                    xtr.Close()
                    Throw New Exception(msg)
                End If
            Loop
            m.ConvertiDaXml(xtr, App.XmlNsURICalrara)
        Catch ex As Exception
            Dim msg As String
            msg = String.Format("Errore di lettura nel file ""{0}"", riga {1}, colonna {2}.", fn, xtr.LineNumber, xtr.LinePosition)
            xtr.Close()
            Throw New Exception(msg, ex)
        End Try
        ' Returns True only when du was found and read. If the root ends first, False means the
        ' file has no extra data rather than a failure.
        If du IsNot Nothing Then
            Try
                Do While xtr.NodeType <> Xml.XmlNodeType.Element
                    xtr.Read()
                    If xtr.Depth <= profc Then
                        xtr.Close()
                        Return False
                    End If
                Loop
                du.ConvertiDaXml(xtr, App.XmlNsURICalrara)
                xtr.Close()
                Return True
            Catch ex As Exception
                Dim msg As String
                msg = String.Format("Errore di lettura nel file ""{0}"", riga {1}, colonna {2}.", fn, xtr.LineNumber, xtr.LinePosition)
                xtr.Close()
                Throw New Exception(msg, ex)
            End Try
        Else
            xtr.Close()
            Return False
        End If

    End Function
    Public Sub ModelAppuntiCopia(ByVal tm As Type, ByVal m As Object)
        Dim doa As New System.Windows.Forms.DataObject
        doa.SetData(tm, m)
        ' Passing True keeps the data on the clipboard after the application exits.
        Clipboard.SetDataObject(doa, True)

    End Sub
    Public Function ModelAppuntiRecuperabili(ByVal tm As Type) As Boolean
        Dim doa As System.Windows.Forms.IDataObject = Clipboard.GetDataObject
        If doa.GetDataPresent(tm) Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Returns Nothing when no data of type tm is present; ModelAppuntiRecuperabili makes the same
    ''' check without fetching the data.
    ''' </summary>
    Public Function ModelAppuntiRecupera(ByVal tm As Type) As Object
        Dim doa As System.Windows.Forms.IDataObject = Clipboard.GetDataObject
        If doa.GetDataPresent(tm) Then
            Dim m As Object = doa.GetData(tm)
            Return m
        Else
            Return Nothing
        End If

    End Function

End Module
