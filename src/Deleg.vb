''' <summary>
''' Tipi delegato comuni
''' </summary>
Public Module Deleg

    ''' <summary>
    ''' Funzione che trasforma un punto del piano in un altro
    ''' </summary>
    Public Delegate Function FunG2dPunto(ByVal p As G2dPunto) As G2dPunto

    ''' <summary>
    ''' Gestore del movimento del mouse su un CtrMiniCad
    ''' </summary>
    Public Delegate Sub SubCadMouseMove(ByVal sender As Object, ByVal e As CtrMiniCad.ISCadMouseEventArgs)

    ''' <summary>
    ''' Procedura senza argomenti
    ''' </summary>
    Public Delegate Sub SubVoid()

End Module
