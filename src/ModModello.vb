' Drives the calculate, draw and report cycle of a model whose input data, options and results
' come from derived classes. Calcola returns at once while the results are still valid, otherwise
' checks data then options, runs the derived calculation and, on success, stamps data and options
' with one fresh id and time before asking the results to validate against them. Disegna,
' ImmagineModello and CreaRelazione each call Calcola first and turn its errors, or any exception,
' into red text or an error report in place of the derived output. Only the description lives in
' Campi and takes part in XML conversion, cloning and equality here.
Option Strict On
Option Explicit On
Imports System.Xml

<Serializable()> _
Public MustInherit Class ModModello
    Implements ICloneable, IXmlConvertibile

    '----------------------------------------------------------------------------------------------------
    ' Classe annidata Campi
    '----------------------------------------------------------------------------------------------------

    <Serializable()> _
    Protected Class Campi
        Implements ICloneable, IXmlConvertibile

        ''' <summary>
        ''' Starts empty, and Reimposta sets it back to empty.
        ''' </summary>
        Private m_des As String = ""

        Public Property Descrizione() As String
            Get
                Return m_des
            End Get
            Set(ByVal v As String)
                m_des = v
            End Set
        End Property

        Public Sub Reimposta()
            m_des = ""
        End Sub

        ''' <summary>
        ''' Writes ModModello_Campi with the version and the description as attributes and no child
        ''' content.
        ''' </summary>
        Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
            wrt.WriteStartElement("ModModello_Campi", ns_uri)

            wrt.WriteAttributeString("versione", ns_uri, "1.0")
            wrt.WriteAttributeString("des", ns_uri, m_des)

            wrt.WriteEndElement()
        End Sub
        Public Sub ConvertiDaXml(ByVal rdr As System.Xml.XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
            Dim letto_ver As Boolean = False

            ' The reader must be on ModModello_Campi with versione as its first attribute and
            ' value 1.0; a missing des attribute keeps the current description.
            If rdr.NodeType <> XmlNodeType.Element OrElse rdr.LocalName <> "ModModello_Campi" Then Throw New ErrXmlConvNomeElementoException("ModModello_Campi", rdr.LocalName)
            If Not rdr.MoveToFirstAttribute OrElse rdr.LocalName <> "versione" Then Throw New ErrXmlConvAttributoMancanteException("ModModello_Campi", "versione")
            If rdr.Value <> "1.0" Then Throw New ErrXmlConvVersioneException("ModModello_Campi", rdr.Value)
            Do
                Select Case rdr.LocalName
                    Case "des" : m_des = rdr.Value
                End Select
            Loop While rdr.MoveToNextAttribute

            ' Skip from an attribute moves past the whole owning element, so any children are
            ' ignored and the reader ends on the node after it.
            rdr.Skip()
        End Sub

        ''' <summary>
        ''' MemberwiseClone is enough because the only field is a string.
        ''' </summary>
        Public Function Clone() As Campi
            Dim nuovo As Campi = CType(Me.MemberwiseClone, Campi)
            Return nuovo
        End Function
        Private Function CloneICloneable() As Object Implements ICloneable.Clone
            Return Clone()
        End Function
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If obj Is Nothing Then Return False
            If Not TypeOf obj Is Campi Then Return False
            Dim mc As Campi = CType(obj, Campi)

            If m_des <> mc.m_des Then Return False

            Return True
        End Function

    End Class

    '----------------------------------------------------------------------------------------------------
    ' Membri di ModModello
    '----------------------------------------------------------------------------------------------------

    Private m_c As New Campi

    Public Property Descrizione() As String
        Get
            Return m_c.Descrizione
        End Get
        Set(ByVal v As String)
            m_c.Descrizione = v
        End Set
    End Property

    ''' <summary>
    ''' Calcola stamps the data and options returned here and then validates the results returned
    ''' here, which check their own linked data and options, so these are expected to be the same
    ''' instances.
    ''' </summary>
    Protected MustOverride ReadOnly Property DatiCalcolo() As ModDati
    Protected MustOverride ReadOnly Property OpzioniCalcolo() As ModOpzioni
    Protected MustOverride ReadOnly Property RisultatiCalcolo() As ModRisultati

    Public Function Calcola() As Boolean
        ' Uses Err.PattumieraErroriEsteso as the listener.
        Return Calcola(Err.PattumieraErroriEsteso)
    End Function
    Protected MustOverride Function EseguiCalcolo(ByVal eer As IErrAscoltatoreEsteso) As Boolean
    Public Function Calcola(ByVal eer As IErrAscoltatoreEsteso) As Boolean
        ' Valid results mean data and options still carry the stamp the results copied, so nothing
        ' is recomputed and True is returned.
        Dim ris As ModRisultati = RisultatiCalcolo
        If ris.Validi Then Return True
        Dim mda As ModDati = DatiCalcolo
        Dim moc As ModOpzioni = OpzioniCalcolo
        ' Data are checked before options and any error count stops the run; an exception here
        ' also returns False, without being passed to the listener.
        Try
            If mda.Controlla(eer) > 0 Then Return False
            If moc.Controlla(eer) > 0 Then Return False
        Catch ex As Exception
            Return False
        End Try
        ' Id and time are taken before the calculation, so the stamp records when the run started.
        Dim cid As Guid = Guid.NewGuid
        Dim cdt As Date = Date.Now
        Try
            ' A False from EseguiCalcolo is returned as it is; an exception is reported as an
            ' error with its message and also gives False. In both cases no marker is touched.
            If Not EseguiCalcolo(eer) Then Return False
        Catch ex As Exception
            eer.Errore(ex.Message, Err.LivelloErrore.Errore)
            Return False
        End Try
        ' Data and options get identical stamps, which Convalida checks before copying the data's
        ' stamp into the results; for example id G and time T on both leave the results stamped G
        ' and T, and Validi stays True until one part clears its marker.
        mda.Marchia(cid, cdt)
        moc.Marchia(cid, cdt)
        ris.Convalida()
        Return True
    End Function

    Protected MustOverride Sub EseguiDisegno(ByVal dis As ICadDisegno, ByVal ind As Model.IndicazioniDisegno)
    Public Function Disegna(ByVal dis As ICadDisegno, ByVal ind As Model.IndicazioniDisegno) As Boolean
        Try
            ' Errors are gathered in a list so they can be shown in the drawing.
            Dim e As New ErrAscoltaElenco
            ' On failure the active layer is emptied and red centred text at the origin replaces
            ' the model: the collected texts joined one per line, or the fixed message when the
            ' list is empty. Errors A and B give A, newline, B. Exit Function returns the default
            ' False.
            If Not Calcola(e) Then
                dis.SvuotaLivelloAttivo()
                Dim st As String = "Errori nel calcolo."
                If e.Numero > 0 Then
                    Dim se As New Text.StringBuilder(e(0).Testo)
                    For ie As Integer = 1 To e.Numero - 1
                        se.Append(Environment.NewLine)
                        se.Append(e(ie).Testo)
                    Next
                    st = se.ToString
                End If
                dis.AggiungiTesto(New G2dPunto(0, 0), st, 0, Allineamento.Centrato, "", Color.Red)
                Exit Function
            End If
            EseguiDisegno(dis, ind)
        Catch ex As Exception
            dis.SvuotaLivelloAttivo()
            dis.AggiungiTesto(New G2dPunto(0, 0), ex.Message, 0, Allineamento.Centrato, "", Color.Red)
            Return False
        End Try

        Return True
    End Function
    Public Function ImmagineModello(ByVal ind As Model.IndicazioniDisegno) As Image
        Return ImmagineModello(ind, 800)
    End Function
    ''' <summary>
    ''' Draws into a new, emptied CadDisegno and converts it to a bitmap bounded by npixmax; the
    ''' result of Disegna is not checked, so a failed calculation gives an image of the error text.
    ''' The shorter form uses 800.
    ''' </summary>
    Public Function ImmagineModello(ByVal ind As Model.IndicazioniDisegno, ByVal npixmax As Integer) As Image
        Dim d As New CadDisegno
        d.SvuotaTutto(False)
        Disegna(d, ind)
        Return Cad.ImmagineBitmap(d, npixmax)
    End Function
    ''' <summary>
    ''' The image is disposed after saving even if Save throws; nothing is returned to the caller.
    ''' </summary>
    Public Sub ImmagineModello(ByVal nomefile As String, ByVal formato As Imaging.ImageFormat, ByVal ind As Model.IndicazioniDisegno)
        Dim ir As Image = ImmagineModello(ind)
        Try
            ir.Save(nomefile, formato)
        Finally
            ir.Dispose()
        End Try
    End Sub
    Public Sub ImmagineModello(ByVal nomefile As String, ByVal formato As Imaging.ImageFormat, ByVal ind As Model.IndicazioniDisegno, ByVal npixmax As Integer)
        Dim ir As Image = ImmagineModello(ind, npixmax)
        Try
            ir.Save(nomefile, formato)
        Finally
            ir.Dispose()
        End Try
    End Sub

    Public Function CreaRelazione(ByVal ind As Model.IndicazioniRelazione) As RelRelazione
        Return CreaRelazione(ind, False)
    End Function
    ''' <summary>
    ''' riass selects the summary report, which by default is just the full one.
    ''' </summary>
    Public Function CreaRelazione(ByVal ind As Model.IndicazioniRelazione, ByVal riass As Boolean) As RelRelazione
        Try
            Dim e As New ErrAscoltaElenco
            ' On calculation failure the report holds a level 1 title and one red paragraph per
            ' collected error; riass is ignored and no standard styles are applied. Title and
            ' paragraphs receive the report in their constructors and are not referenced again
            ' here.
            If Not Calcola(e) Then
                Dim rel As New RelRelazione
                Dim tit As New RelETitolo("Errori nel calcolo", 1, rel)
                For ie As Integer = 0 To e.Numero - 1
                    Dim eta As New RelEParagrafo(rel)
                    eta.Inserisci(e(ie).Testo, New RelStileTes(Color.Red))
                Next
                Return rel
            End If
            Dim relg As New RelRelazione
            If riass Then
                Me.EseguiRelazioneRiassunta(relg, ind)
            Else
                Me.EseguiRelazioneCompleta(relg, ind)
            End If

            ' Standard paragraph, table and image styles taken from ind are applied after the body
            ' is built, each under its own fixed style name.
            Rel.AssegnaStileParagrafoStandard(relg, ind.StiParAltezzaTesto, _
                                              ind.StiParNomeFont, ind.StiParAllineamento, _
                                              "MideVan Paragrafo")
            Rel.AssegnaStileTabellaStandard(relg, ind.StiTabAltezzaTesto, _
                                        ind.StiTabNomeFont, ind.StiTabAllineamento, _
                                        "MideVan Tabella")

            Rel.AssegnaStileImmagineStandard(relg, ind.StiImgAltezzaTesto, _
                                       ind.StiImgNomeFont, ind.StiImgAllineamento, _
                                       "MideVan Immagine")

            Return relg
        Catch ex As Exception
            Dim relg As New RelRelazione
            Dim tit As New RelETitolo("Errore di calcolo", 1, relg)
            Dim eta As New RelEParagrafo(relg)
            eta.Inserisci(ex.Message, New RelStileTes(Color.Red))
            Return relg
        End Try
    End Function
    Protected MustOverride Sub EseguiRelazioneCompleta(ByVal rel As RelRelazione, ByVal ind As Model.IndicazioniRelazione)
    ''' <summary>
    ''' Without an override the summary is the same as the full report.
    ''' </summary>
    Protected Overridable Sub EseguiRelazioneRiassunta(ByVal rel As RelRelazione, ByVal ind As Model.IndicazioniRelazione)
        EseguiRelazioneCompleta(rel, ind)
    End Sub

    Public Sub ConvertiInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiInXml
        ConvertiDerivataInXml(wrt, ns_uri, m_c)
    End Sub
    Public Sub ConvertiDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String) Implements IXmlConvertibile.ConvertiDaXml
        ConvertiDerivataDaXml(rdr, ns_uri, m_c)
    End Sub

    Protected MustOverride Sub ConvertiDerivataInXml(ByVal wrt As XmlWriter, ByVal ns_uri As String, ByVal c As Campi)
    Protected MustOverride Sub ConvertiDerivataDaXml(ByVal rdr As XmlReader, ByVal ns_uri As String, ByVal c As Campi)
    Public MustOverride Function Clone() As ModModello
    ''' <summary>
    ''' The derived Clone builds the copy, then the description is replaced with a copy of this
    ''' instance's Campi; the public Clone returns the derived result without this step.
    ''' </summary>
    Private Function CloneICloneable() As Object Implements ICloneable.Clone
        Dim nuovo As ModModello = Clone()
        nuovo.m_c = Me.m_c.Clone
        Return nuovo
    End Function
    ''' <summary>
    ''' Only the description is compared, so derived data decides equality only if a derived class
    ''' overrides Equals.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If Not TypeOf obj Is ModModello Then Return False
        Dim mc As ModModello = CType(obj, ModModello)

        If Not m_c.Equals(mc.m_c) Then Return False

        Return True
    End Function
    Public Shared Operator =(ByVal a As ModModello, ByVal b As ModModello) As Boolean
        If a Is Nothing Then Return b Is Nothing
        Return a.Equals(b)
    End Operator
    Public Shared Operator <>(ByVal a As ModModello, ByVal b As ModModello) As Boolean
        Return Not a = b
    End Operator

    Public Sub New()
    End Sub

End Class
