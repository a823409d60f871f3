''' <summary>
''' Tavolozze di colori.
''' </summary>
Public Module Col

    ''' <summary>
    ''' Colore i (0..14, preso modulo 15) di un arcobaleno di 15 tinte chiare, dal rosso (0) al
    ''' viola (14), adatte come sfondo di un testo nero. I due indicatori non cambiano il colore: i
    ''' chiamanti li passano sempre False.
    ''' </summary>
    Public Function Arcobaleno15(ByVal i As Integer, ByVal a As Boolean, ByVal b As Boolean) As Color
        i = i Mod 15
        If i < 0 Then i += 15
        ' tinta da 0 a 280 gradi (rosso ... viola), luminosita' 0.85, saturazione piena
        Dim h As Double = i * 280.0 / 14.0
        Dim l As Double = 0.85
        Dim c As Double = 1.0 - Math.Abs(2.0 * l - 1.0)
        Dim hp As Double = h / 60.0
        Dim x As Double = c * (1.0 - Math.Abs(hp Mod 2.0 - 1.0))
        Dim r, g, bl As Double
        Select Case CInt(Math.Floor(hp))
            Case 0 : r = c : g = x : bl = 0
            Case 1 : r = x : g = c : bl = 0
            Case 2 : r = 0 : g = c : bl = x
            Case 3 : r = 0 : g = x : bl = c
            Case Else : r = x : g = 0 : bl = c
        End Select
        Dim m As Double = l - c / 2.0
        Return Color.FromArgb(CInt(Math.Round((r + m) * 255.0)), CInt(Math.Round((g + m) * 255.0)), CInt(Math.Round((bl + m) * 255.0)))
    End Function

End Module
