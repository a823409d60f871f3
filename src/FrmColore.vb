''' <summary>
''' Scelta di un colore: la finestra di dialogo dei colori del sistema, con il colore proposto e
''' scelto in ColColore (ShowDialog restituisce DialogResult.OK alla conferma).
''' </summary>
Public Class FrmColore
    Inherits ColorDialog

    Public Sub New()
        MyBase.New()
        Me.FullOpen = True
    End Sub

    ''' <summary>
    ''' Colore proposto all'apertura e, dopo la conferma, colore scelto.
    ''' </summary>
    Public Property ColColore() As Color
        Get
            Return Me.Color
        End Get
        Set(ByVal value As Color)
            Me.Color = value
        End Set
    End Property

End Class
