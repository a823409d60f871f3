''' <summary>
''' Componente che scrive messaggi ed errori nella RichTextBox assegnata e conta gli errori
''' ricevuti attraverso le interfacce (il livello Avviso non conta come errore).
''' </summary>
Public Class AppMsgRichTextBox
    Inherits System.ComponentModel.Component
    Implements IMsgAscoltatore, IErrAscoltatoreEsteso

    ''' <summary>
    ''' Target control for all output; while it is Nothing, Scrivi writes nothing, but Registra
    ''' still counts errors.
    ''' </summary>
    Private m_rtb As RichTextBox
    ''' <summary>
    ''' Read by Scrivi after each entry, so changing it affects only entries written afterwards.
    ''' </summary>
    Private m_usa_rs As Boolean
    ''' <summary>
    ''' Error count, raised only by Registra, so errors sent directly through InviaErrore are never
    ''' counted; it goes back to zero only in the constructor and AzzeraErrori.
    ''' </summary>
    Private m_nerr As Integer

    ''' <summary>
    ''' Crea il componente e lo aggiunge al contenitore.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New()
        ' With Nothing as container the component is still created, just not added to any
        ' container.
        If container IsNot Nothing Then container.Add(Me)
        m_rtb = Nothing
        m_usa_rs = False
        m_nerr = 0
    End Sub

#Region "Proprietà"

    ''' <summary>
    ''' RichTextBox in cui scrivere messaggi ed errori.
    ''' </summary>
    Public Property MsgRichTextBox() As RichTextBox
        Get
            ' Returns whatever control was last assigned, or Nothing before any assignment.
            Return m_rtb
        End Get
        Set(ByVal value As RichTextBox)
            ' Reassigning only redirects later writes; text already written stays in the previous
            ' control.
            m_rtb = value
        End Set
    End Property

    ''' <summary>
    ''' Se Vero, dopo ogni messaggio o errore scrive una riga di separazione.
    ''' </summary>
    Public Property MsgUsaRigaSeparazione() As Boolean
        Get
            Return m_usa_rs
        End Get
        Set(ByVal value As Boolean)
            m_usa_rs = value
        End Set
    End Property

#End Region

#Region "Scrittura"

    ''' <summary>
    ''' Scrive un messaggio (titolo in grassetto, se presente, e testo) con il colore del tipo.
    ''' Non cambia il conteggio degli errori.
    ''' </summary>
    Public Sub InviaMessaggio(ByVal testo As String, ByVal titolo As String, ByVal tipo As Msg.TipoMessaggio)
        ' Maps message types to colours: Errore is red, Avviso is dark orange, and any other type
        ' is black.
        Dim c As Color
        Select Case tipo
            Case Msg.TipoMessaggio.Errore : c = Color.Red
            Case Msg.TipoMessaggio.Avviso : c = Color.DarkOrange
            Case Else : c = Color.Black
        End Select
        Scrivi(testo, titolo, c)
    End Sub

    ''' <summary>
    ''' Scrive un errore (titolo in grassetto, se presente, e testo) con il colore del livello.
    ''' Non cambia il conteggio degli errori.
    ''' </summary>
    Public Sub InviaErrore(ByVal testo As String, ByVal titolo As String, ByVal livello As Err.LivelloErrore)
        ' The palette differs from InviaMessaggio: Avviso is dark orange, Serio is dark red, and
        ' every other level is plain red.
        Dim c As Color
        Select Case livello
            Case Err.LivelloErrore.Avviso : c = Color.DarkOrange
            Case Err.LivelloErrore.Serio : c = Color.DarkRed
            Case Else : c = Color.Red
        End Select
        Scrivi(testo, titolo, c)
    End Sub

    ''' <summary>
    ''' Shared writer for messages and errors: optional bold title, body in the given colour,
    ''' optional grey separator, then scroll to the end.
    ''' </summary>
    Private Sub Scrivi(ByVal testo As String, ByVal titolo As String, ByVal c As Color)
        If m_rtb Is Nothing Then Exit Sub
        ' Moving a zero-length selection to the end makes the SelectionFont and SelectionColor set
        ' below apply to the appended text, not to whatever the user had selected.
        m_rtb.SelectionStart = m_rtb.TextLength
        m_rtb.SelectionLength = 0
        ' Both Nothing and an empty title skip the title line, so the overloads without a title
        ' write only the body.
        If Not String.IsNullOrEmpty(titolo) Then
            ' The bold font is built from the control's own font, so it keeps that family and
            ' size.
            m_rtb.SelectionFont = New Font(m_rtb.Font, FontStyle.Bold)
            m_rtb.SelectionColor = c
            m_rtb.AppendText(titolo & Environment.NewLine)
        End If
        ' Restores the regular font before the body; without this the body would stay bold after a
        ' title.
        m_rtb.SelectionFont = m_rtb.Font
        m_rtb.SelectionColor = c
        m_rtb.AppendText(testo & Environment.NewLine)
        ' The separator keeps the regular font set above and only changes the colour to grey.
        If m_usa_rs Then
            m_rtb.SelectionColor = Color.Gray
            m_rtb.AppendText(New String("-"c, 40) & Environment.NewLine)
        End If
        ' Brings the newest entry into view.
        m_rtb.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Conta l'errore (tranne il livello Avviso) e lo scrive.
    ''' </summary>
    Private Sub Registra(ByVal testo As String, ByVal titolo As String, ByVal liv As Err.LivelloErrore)
        ' Counts before writing, so errors are counted even when no RichTextBox is assigned. For
        ' example, calls at levels Avviso, Serio and any other level raise the count by 2.
        If liv <> Err.LivelloErrore.Avviso Then m_nerr += 1
        InviaErrore(testo, titolo, liv)
    End Sub

#End Region

#Region "IMsgAscoltatore"

    ''' <summary>
    ''' Passes an empty title, which Scrivi treats as no title.
    ''' </summary>
    Public Sub Messaggio(ByVal testo As String, ByVal tipo As Msg.TipoMessaggio) Implements IMsgAscoltatore.Messaggio
        InviaMessaggio(testo, String.Empty, tipo)
    End Sub

    ''' <summary>
    ''' Messages never change the error count, whatever their type, Errore included.
    ''' </summary>
    Public Sub Messaggio(ByVal testo As String, ByVal titolo As String, ByVal tipo As Msg.TipoMessaggio) Implements IMsgAscoltatore.Messaggio
        InviaMessaggio(testo, titolo, tipo)
    End Sub

#End Region

#Region "IErrAscoltatore"

    ''' <summary>
    ''' Errors counted since construction or since the last AzzeraErrori.
    ''' </summary>
    Public ReadOnly Property NumeroErrori() As Integer Implements IErrAscoltatore.NumeroErrori
        Get
            Return m_nerr
        End Get
    End Property

    ''' <summary>
    ''' Clears only the count; text already written in the RichTextBox is left as it is.
    ''' </summary>
    Public Sub AzzeraErrori() Implements IErrAscoltatore.AzzeraErrori
        m_nerr = 0
    End Sub

    ''' <summary>
    ''' Same path as the overload with a title, with an empty title.
    ''' </summary>
    Public Sub Errore(ByVal testo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatore.Errore
        Registra(testo, String.Empty, liv)
    End Sub

    Public Sub Errore(ByVal testo As String, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatore.Errore
        Registra(testo, titolo, liv)
    End Sub

#End Region

#Region "IErrAscoltatoreEsteso"

    ''' <summary>
    ''' Every overload of the extended interface builds its text through the matching Err.StringaErr
    ''' function and then goes through Registra, so counting and colouring work as in Errore.
    ''' </summary>
    Public Sub ErroreIndiceInadatto(ByVal i As Integer, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreIndiceInadatto
        Registra(Err.StringaErrIndiceInadatto(i), String.Empty, liv)
    End Sub

    ''' <summary>
    ''' Differs from the previous overload only by writing the title above the text.
    ''' </summary>
    Public Sub ErroreIndiceInadatto(ByVal i As Integer, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreIndiceInadatto
        Registra(Err.StringaErrIndiceInadatto(i), titolo, liv)
    End Sub

    ''' <summary>
    ''' Both the value and its quantity g go to the text builder; only that builder decides how they
    ''' appear.
    ''' </summary>
    Public Sub ErroreNumeroInadatto(ByVal v As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroInadatto
        Registra(Err.StringaErrNumeroInadatto(v, g), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroInadatto(ByVal v As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroInadatto
        Registra(Err.StringaErrNumeroInadatto(v, g), titolo, liv)
    End Sub

    ''' <summary>
    ''' Lower-limit variant; vmin goes to the text builder together with the value.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiteInf(ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        Registra(Err.StringaErrNumeroOltreLimiteInf(v, vmin, g), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteInf(ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        Registra(Err.StringaErrNumeroOltreLimiteInf(v, vmin, g), titolo, liv)
    End Sub

    ''' <summary>
    ''' The msg overloads pass msg as an extra last argument to the same text builder; the title
    ''' stays separate.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiteInf(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        Registra(Err.StringaErrNumeroOltreLimiteInf(v, vmin, g, msg), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteInf(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteInf
        Registra(Err.StringaErrNumeroOltreLimiteInf(v, vmin, g, msg), titolo, liv)
    End Sub

    ''' <summary>
    ''' Upper-limit variant that mirrors the lower-limit group, with vmax instead of vmin.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiteSup(ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        Registra(Err.StringaErrNumeroOltreLimiteSup(v, vmax, g), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteSup(ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        Registra(Err.StringaErrNumeroOltreLimiteSup(v, vmax, g), titolo, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteSup(ByVal msg As String, ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        Registra(Err.StringaErrNumeroOltreLimiteSup(v, vmax, g, msg), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiteSup(ByVal msg As String, ByVal v As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiteSup
        Registra(Err.StringaErrNumeroOltreLimiteSup(v, vmax, g, msg), titolo, liv)
    End Sub

    ''' <summary>
    ''' Variant with both limits; vmin and vmax are passed in that order.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiti(ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        Registra(Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiti(ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        Registra(Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g), titolo, liv)
    End Sub

    ''' <summary>
    ''' Like the msg overloads above: msg goes to the text builder after the quantity g.
    ''' </summary>
    Public Sub ErroreNumeroOltreLimiti(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        Registra(Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g, msg), String.Empty, liv)
    End Sub

    Public Sub ErroreNumeroOltreLimiti(ByVal msg As String, ByVal v As Double, ByVal vmin As Double, ByVal vmax As Double, ByVal g As UMisGrandezza, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreNumeroOltreLimiti
        Registra(Err.StringaErrNumeroOltreLimiti(v, vmin, vmax, g, msg), titolo, liv)
    End Sub

    ''' <summary>
    ''' Text variant: only the rejected string s is given to the builder, with an empty title.
    ''' </summary>
    Public Sub ErroreTestoInadatto(ByVal s As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreTestoInadatto
        Registra(Err.StringaErrTestoInadatto(s), String.Empty, liv)
    End Sub

    Public Sub ErroreTestoInadatto(ByVal s As String, ByVal titolo As String, ByVal liv As Err.LivelloErrore) Implements IErrAscoltatoreEsteso.ErroreTestoInadatto
        Registra(Err.StringaErrTestoInadatto(s), titolo, liv)
    End Sub

#End Region

End Class
