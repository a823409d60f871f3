Imports System.Drawing
Imports System.Windows.Forms

''' <summary>J13 e il controllo di disegno: grafici statistici in un disegno, CtrMiniCad che
''' dipinge le sue entita', immagine di un disegno.</summary>
Public Class CadTests

    Private Shared Function Scuro(c As Color) As Boolean
        Return c.R < 128 AndAlso c.G < 128 AndAlso c.B < 128
    End Function

    ''' <summary>Vero se nel quadrato di lato 2r+1 attorno a p c'e' un pixel scuro.</summary>
    Private Shared Function ScuroVicino(bmp As Bitmap, p As Point, r As Integer) As Boolean
        For x As Integer = Math.Max(0, p.X - r) To Math.Min(bmp.Width - 1, p.X + r)
            For y As Integer = Math.Max(0, p.Y - r) To Math.Min(bmp.Height - 1, p.Y + r)
                If Scuro(bmp.GetPixel(x, y)) Then Return True
            Next
        Next
        Return False
    End Function

    Private Shared Function Quadrato(x0 As Double, y0 As Double, l As Double) As G2dPoligono
        Dim q As New G2dPoligono(4)
        q.Vertice(0) = New G2dPunto(x0, y0)
        q.Vertice(1) = New G2dPunto(x0 + l, y0)
        q.Vertice(2) = New G2dPunto(x0 + l, y0 + l)
        q.Vertice(3) = New G2dPunto(x0, y0 + l)
        Return q
    End Function

    ''' <summary>Un CtrMiniCad adattato con CadVistaOttimizza dipinge le sue entita' dove la vista
    ''' le pone, e lascia lo sfondo altrove.</summary>
    <Fact>
    Public Sub MiniCadDipingeLeEntita()
        Using cad As New CtrMiniCad()
            cad.Size = New Size(300, 200)
            cad.CadColoreSfondo = Color.White
            cad.AggiungiSegmento(New G2dPunto(0, 0), New G2dPunto(100, 0), String.Empty, Color.Black)
            cad.AggiungiCerchio(New G2dPunto(100, 50), 20, String.Empty, Color.Black)
            cad.Stili.AggiungiStileRetino("Pieno", True).UsaRiempimento = True
            cad.AggiungiPoligono(Quadrato(20, 30, 20), String.Empty, Color.Black)
            cad.CadVistaOttimizza(10)

            Using bmp As New Bitmap(300, 200)
                cad.DrawToBitmap(bmp, New Rectangle(0, 0, 300, 200))
                Assert.True(ScuroVicino(bmp, cad.CadPuntoFormDaReale(50, 0), 1))
                Assert.True(ScuroVicino(bmp, cad.CadPuntoFormDaReale(90, 50), 1))
                ' Il quadrato e' riempito con la tinta nera di base del retino
                Assert.True(Scuro(bmp.GetPixel(cad.CadPuntoFormDaReale(30, 40).X, cad.CadPuntoFormDaReale(30, 40).Y)))
                ' L'interno del cerchio resta vuoto con il retino di base
                Assert.False(ScuroVicino(bmp, cad.CadPuntoFormDaReale(100, 50), 2))
                Assert.False(ScuroVicino(bmp, cad.CadPuntoFormDaReale(60, 40), 3))
            End Using
        End Using
    End Sub

    ''' <summary>Cad.ImmagineBitmap rende l'intero disegno con il lato maggiore di npixmax pixel.</summary>
    <Fact>
    Public Sub ImmagineBitmapDelDisegno()
        Dim d As New CadDisegno()
        d.AggiungiSegmento(New G2dPunto(0, 0), New G2dPunto(40, 20), String.Empty, Color.Black)
        Using img As Image = Cad.ImmagineBitmap(d, 400)
            Assert.Equal(400, img.Width)
            Assert.Equal(200, img.Height)
            Dim bmp As Bitmap = DirectCast(img, Bitmap)
            Assert.True(ScuroVicino(bmp, New Point(200, 100), 2))
            Assert.False(ScuroVicino(bmp, New Point(350, 50), 5))
        End Using
    End Sub

End Class
