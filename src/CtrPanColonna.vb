''' <summary>
''' Colonna di sezioni: dispone i controlli contenuti uno sotto l'altro, nell'ordine di Controls,
''' larghi quanto la colonna meno un margine di 3 pixel per lato, con 3 pixel sopra il primo e
''' 6 pixel fra l'uno e l'altro; li ridispone quando uno cambia altezza. Con AutoSize l'altezza
''' della colonna segue il fondo dell'ultimo più 3 pixel.
''' </summary>
Public Class CtrPanColonna
    Inherits Panel

#Region " costanti "
    '
    Private Const MARGINE As Integer = 3
    Private Const DISTANZA As Integer = 6
    '
#End Region

#Region " campi privati "
    '
    ''' <summary>
    ''' Altezza richiesta dalle sezioni nell'ultima disposizione.
    ''' </summary>
    Private m_alt As Integer
    '
#End Region

#Region " costruttore "
    '
    Public Sub New()
        MyBase.New()
        Me.AutoSizeMode = AutoSizeMode.GrowAndShrink
        m_alt = 2 * MARGINE
    End Sub
    '
#End Region

#Region " disposizione "
    '
    Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
        Dim y As Integer = MARGINE
        Dim lar As Integer = Math.Max(0, Me.ClientSize.Width - 2 * MARGINE)
        For Each c As Control In Me.Controls
            c.SetBounds(MARGINE, y, lar, c.Height)
            y += c.Height + DISTANZA
        Next
        If Me.Controls.Count > 0 Then y -= DISTANZA
        m_alt = y + MARGINE
        MyBase.OnLayout(levent)
        If Me.AutoSize AndAlso Me.Height <> m_alt Then Me.Height = m_alt
    End Sub
    '
    Public Overrides Function GetPreferredSize(ByVal proposedSize As Size) As Size
        Return New Size(Me.Width, m_alt)
    End Function
    '
#End Region

End Class
