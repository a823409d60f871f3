' STAND-IN for an outside licensing component that is not in the tree and can't be had.
' It grants nothing: LaunchStatusCheck answers "not licensed" (False) every time, and it makes
' no key, file or setting that could change that. Callers: CtrCodaComandi.vb, CtrTestoComandi.vb.

''' <summary>Stand-in del componente di licenza esterno: risponde sempre "non autorizzato".</summary>
Public Module FlightControl

    ''' <summary>Restituisce sempre False (nessuna licenza).</summary>
    Public Function LaunchStatusCheck(ByVal t As Type, ByVal o As Object, ByVal b As Boolean) As Boolean
        Return False
    End Function

End Module
