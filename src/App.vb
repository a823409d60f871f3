''' <summary>
''' Funzioni di servizio dell'applicazione.
''' </summary>
Public Module App

#Region " posta elettronica "
    '
    ''' <summary>
    ''' Invia un messaggio di posta elettronica, con gli eventuali allegati, attraverso il server
    ''' SMTP indicato (porta predefinita di SmtpClient). Le credenziali si usano solo se l'utente
    ''' non è vuoto. L'invio è sincrono e le eccezioni passano al chiamante.
    ''' </summary>
    ''' <param name="allegati">Percorsi dei file da allegare; Nothing se non ce ne sono.</param>
    ''' <param name="b">Significato non deducibile dall'unico chiamante (che passa True); non usato.</param>
    Public Sub InviaEMailSmtp(nomeMittente As String, indirizzoMittente As String, nomeDestinatario As String, indirizzoDestinatario As String, oggetto As String, corpo As String, serverSmtp As String, utente As String, password As String, allegati As String(), b As Boolean)
        '
        Using mm As New System.Net.Mail.MailMessage()
            mm.From = New System.Net.Mail.MailAddress(indirizzoMittente, nomeMittente)
            mm.To.Add(New System.Net.Mail.MailAddress(indirizzoDestinatario, nomeDestinatario))
            mm.Subject = oggetto
            mm.Body = corpo
            If allegati IsNot Nothing Then
                For Each fa As String In allegati
                    mm.Attachments.Add(New System.Net.Mail.Attachment(fa))
                Next
            End If
            '
            Using sc As New System.Net.Mail.SmtpClient(serverSmtp)
                If Not String.IsNullOrEmpty(utente) Then
                    sc.Credentials = New System.Net.NetworkCredential(utente, password)
                End If
                sc.Send(mm)
            End Using
        End Using
        '
    End Sub
    '
#End Region

#Region " compressione "
    '
    ''' <summary>
    ''' Comprime il file origine in un archivio zip destinazione (sovrascritto se esiste), con una
    ''' sola voce che porta il nome del file origine.
    ''' </summary>
    Public Sub ZipComprimiFile(origine As String, destinazione As String)
        '
        Using fz As New IO.FileStream(destinazione, IO.FileMode.Create, IO.FileAccess.Write)
            Using za As New IO.Compression.ZipArchive(fz, IO.Compression.ZipArchiveMode.Create)
                Dim ze As IO.Compression.ZipArchiveEntry = za.CreateEntry(IO.Path.GetFileName(origine), IO.Compression.CompressionLevel.Optimal)
                ze.LastWriteTime = IO.File.GetLastWriteTime(origine)
                Using fo As New IO.FileStream(origine, IO.FileMode.Open, IO.FileAccess.Read), fe As IO.Stream = ze.Open()
                    fo.CopyTo(fe)
                End Using
            End Using
        End Using
        '
    End Sub
    '
#End Region

#Region " file dei modelli e dei cataloghi "
    '
    ''' <summary>
    ''' Prefisso del namespace XML dei file dei modelli e dei cataloghi.
    ''' </summary>
    Public ReadOnly Property XmlNsPrefixCalrara() As String
        Get
            Return "mdv"
        End Get
    End Property
    '
    ''' <summary>
    ''' URI del namespace XML dei file dei modelli e dei cataloghi.
    ''' </summary>
    Public ReadOnly Property XmlNsURICalrara() As String
        Get
            Return "urn:midevan:calrara"
        End Get
    End Property
    '
    ''' <summary>
    ''' Colore chiaro dello sfondo della vista CAD.
    ''' </summary>
    Public ReadOnly Property ColoreSfondoCalraraChiaro() As Color
        Get
            Return Color.White
        End Get
    End Property
    '
#End Region

#Region " relazioni "
    '
    ''' <summary>
    ''' Scrive la relazione in HTML nel file MideVanRelazione.html della cartella temporanea
    ''' (sovrascritto a ogni chiamata) e, se apri, lo apre con il programma associato dal sistema
    ''' (fuori da Windows con xdg-open, perché Mono non passa un documento al suo programma).
    ''' </summary>
    Public Sub RelGeneraHtml(ByVal rel As RelRelazione, ByVal apri As Boolean)
        Dim fn As String = IO.Path.Combine(IO.Path.GetTempPath(), "MideVanRelazione.html")
        IO.File.WriteAllText(fn, MideVan.Rel.GeneraHtml(rel), New Text.UTF8Encoding(False))
        If apri AndAlso Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Diagnostics.Process.Start(fn)
        ElseIf apri Then
            Diagnostics.Process.Start("xdg-open", """" & fn & """")
        End If
    End Sub
    '
    ''' <summary>
    ''' Mostra la relazione in HTML nel controllo dato.
    ''' </summary>
    Public Sub RelApriWebCtr(ByVal rel As RelRelazione, ByVal wbc As WebBrowser)
        wbc.DocumentText = MideVan.Rel.GeneraHtml(rel)
    End Sub
    '
#End Region

End Module
