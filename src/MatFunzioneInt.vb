''' <summary>
''' Base for the integrators: every concrete subclass supplies Integra, the numeric integral of fun
''' from a to b, exposed through IMatFunzioneInt.
''' </summary>
Public MustInherit Class MatFunzioneInt
    Implements IMatFunzioneInt

    Public Sub New()

    End Sub

    Public Sub New(ByVal m As MatFunzioneInt)

    End Sub

    Public MustOverride Function Integra(ByVal a As Double, ByVal b As Double, ByVal fun As IMatFunzione) As Double Implements IMatFunzioneInt.Integra

End Class
