''' <summary>
''' Routine su strutture dati.
''' </summary>
Public Module Sda

    ''' <summary>
    ''' Ricerca binaria di x nel vettore ordinato v fra gli indici iMin e iMax, con primo confronto
    ''' all'indice iPrimo.
    ''' </summary>
    ''' <param name="v">Vettore ordinato secondo cmp</param>
    ''' <param name="iMin">Primo indice dell'intervallo di ricerca</param>
    ''' <param name="iMax">Ultimo indice dell'intervallo di ricerca</param>
    ''' <param name="iPrimo">Indice del primo confronto</param>
    ''' <param name="x">Valore cercato</param>
    ''' <param name="cmp">Confronto</param>
    ''' <returns>L'indice di un elemento uguale a x, altrimenti -(indice di inserimento) - 1, con l'indice
    ''' di inserimento riferito a v.</returns>
    Public Function VetRicercaBinaria(Of T)(ByVal v As IList(Of T), ByVal iMin As Integer, ByVal iMax As Integer, ByVal iPrimo As Integer, ByVal x As T, ByVal cmp As IComparer(Of T)) As Integer
        Dim i As Integer = iPrimo
        If i < iMin OrElse i > iMax Then i = iMin + (iMax - iMin) \ 2
        Do While iMin <= iMax
            Dim c As Integer = cmp.Compare(v(i), x)
            ' Among equal elements the last one is returned.
            If c = 0 AndAlso (i = iMax OrElse cmp.Compare(v(i + 1), x) <> 0) Then
                Return i
            ElseIf c <= 0 Then
                iMin = i + 1
            Else
                iMax = i - 1
            End If
            i = iMin + (iMax - iMin) \ 2
        Loop
        Return -iMin - 1
    End Function

End Module
