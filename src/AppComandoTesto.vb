' Builds an abstract command that asks for one line of text and accepts it on Enter. OnAvvia shows
' RichiestaTesto and returns False. OnKeyDown then splits the text and lets VerificaTesto decide
' between executing the command and rejecting the entry.
Imports System.Windows.Forms

''' <summary>
''' Rappresenta un comando che richiede un dato a testo, con supporto a Minicad.
''' </summary>
Public MustInherit Class AppComandoTesto
    Inherits AppComando

#Region " Interfaccia. "

    Public Sub New()
        Me.New(False, New Char() {" "c, ","c, ";"c})
    End Sub

    Public Sub New(ByVal ri As Boolean)
        Me.New(ri, New Char() {" "c, ","c, ";"c})
    End Sub

    Public Sub New(ByVal ri As Boolean, ByVal sep As Char())
        m_ri = ri
        m_sep = sep
    End Sub

#End Region

#Region " Eventi e comandi. "

    Protected MustOverride ReadOnly Property RichiestaTesto() As String

    Protected Property SeparatoriTesto() As Char()
        Get
            Return m_sep
        End Get
        Set(ByVal value() As Char)
            m_sep = value
        End Set
    End Property

    Protected Overrides Function OnAvvia(ByVal info As IAppCmdRichieste) As Boolean
        info.RichiediDato(Me.Nome, RichiestaTesto)
        Return False
    End Function

    Protected MustOverride Function VerificaTesto(ByVal txtint As String, ByVal txtsep As String(), _
                                                  ByVal info As IAppInfoComandi) As Boolean

    Protected Overrides Function OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs, ByVal txt As String, _
                                           ByVal info As IAppInfoComandi) As Risposta
        ' Keys other than Enter are ignored, so the text is checked only on Enter.
        If e.KeyCode <> Keys.Enter Then Return Risposta.DatoIgnorato

        ' Empty pieces are dropped, so "10, 20" with the default separators becomes {"10", "20"};
        ' VerificaTesto gets both the whole text and these pieces.
        Dim nt As String() = txt.Split(m_sep, StringSplitOptions.RemoveEmptyEntries)

        ' DatoAccettato is never returned here, so Passo stays 0; a rejected entry gives
        ' DatoErrato, which the base turns into False without executing.
        If Me.Passo = 0 Then
            Return If(VerificaTesto(txt, nt, info), Risposta.DatiCompleti, Risposta.DatoErrato)
        Else
            Return Risposta.DatoIgnorato
        End If

    End Function

    Protected Overrides Function OnRipetiDaPasso(ByVal info As IAppInfoComandi) As Integer
        ' With repetition on, the text is requested again and the base returns to Passo 0.
        If m_ri Then
            info.RichiediDato(Nome, RichiestaTesto)
            Return 0
        Else
            Return MyBase.OnRipetiDaPasso(info)
        End If
    End Function

#End Region

#Region " Dati. "

    Private m_ri As Boolean
    Private m_sep() As Char

#End Region

End Class
