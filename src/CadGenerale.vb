Namespace Cad

    ''' <summary>
    ''' Tipi e funzioni comuni dei disegni
    ''' </summary>
    Public Module CadGenerale

#Region "Enumerazioni"
        ''' <summary>
        ''' Effetto di una nuova selezione su quella esistente
        ''' </summary>
        Public Enum MCSelezione
            ''' <summary>Le entita' trovate sostituiscono la selezione</summary>
            Sostituisci
            ''' <summary>Le entita' trovate si aggiungono alla selezione</summary>
            Aggiungi
            ''' <summary>Le entita' trovate escono dalla selezione</summary>
            Togli
        End Enum
        ''' <summary>
        ''' Unita' delle dimensioni di uno stile: del modello o del testo (carta). Il disegno non ha
        ''' una scala di stampa: un'unita' di testo vale un'unita' del modello.
        ''' </summary>
        Public Enum DimensioniStile
            Modello
            Testo
        End Enum
        ''' <summary>
        ''' Adattamento del testo alla sua casella; Zero: il testo mantiene l'altezza del suo stile
        ''' </summary>
        Public Enum MCAdattamento
            Zero
        End Enum
#End Region

#Region "Immagini"
        ''' <summary>
        ''' Immagine dell'intero disegno su fondo bianco, con il lato maggiore di npixmax pixel
        ''' </summary>
        Public Function ImmagineBitmap(ByVal d As CadDisegno, ByVal npixmax As Integer) As Image
            npixmax = Math.Max(npixmax, 1)
            Dim x0, y0, x1, y1 As Double
            Dim w As Integer = npixmax
            Dim h As Integer = npixmax
            Dim piena As Boolean = d.Estensione(x0, y0, x1, y1)
            If piena Then
                Dim dx As Double = x1 - x0
                Dim dy As Double = y1 - y0
                If dx >= dy AndAlso dx > 0 Then
                    h = Math.Max(1, CInt(Math.Round(npixmax * dy / dx)))
                ElseIf dy > dx Then
                    w = Math.Max(1, CInt(Math.Round(npixmax * dx / dy)))
                End If
            End If
            Dim bmp As New Bitmap(w, h)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                If piena Then
                    ' Un piccolo margine evita di tagliare i tratti sul bordo
                    Dim mr As Integer = Math.Min(npixmax \ 50, Math.Min(w, h) \ 4)
                    Dim v As CadVista = CadVista.Adatta(x0, y0, x1, y1, New Rectangle(mr, mr, w - 2 * mr, h - 2 * mr))
                    g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    d.Disegna(g, v)
                End If
            End Using
            Return bmp
        End Function
#End Region

    End Module

End Namespace
