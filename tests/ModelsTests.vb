Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>J12, J32-J34: relazione statistica, cataloghi, modelli di calcolo e loro funzioni di servizio.</summary>
Public Class ModelsTests

    Private Shared Function CopiaBinaria(Of T)(o As T) As T
        Dim bf As New BinaryFormatter()
        Using ms As New MemoryStream()
            bf.Serialize(ms, o)
            ms.Position = 0
            Return DirectCast(bf.Deserialize(ms), T)
        End Using
    End Function

    ''' <summary>J32: i tre cataloghi predefiniti, modificati e ordinati, tornano uguali dal file e dalla serializzazione binaria.</summary>
    <Fact>
    Public Sub CataloghiFileEBinario()
        Dim cavi As CtlCaviCap = CtlCaviCap.CreaPredefinito()
        Assert.Equal(16, cavi.TrfNumero)
        Assert.Equal(7, cavi.TrcNumero)
        cavi.TrfAggiungi("0.5""", "prova", 1.3, 0.98, Drawing.Color.Red)
        cavi.TrfPredefinito = 16
        cavi.Trefolo(16).CtlNumeroScelte = 3
        cavi.Trefolo(16).CtlDataUltimaScelta = New DateTime(2020, 5, 4, 3, 2, 1)
        cavi.CtlOrdinaPerDiametroNominaleCres()
        Assert.Equal("0.5""", cavi.Trefolo(cavi.TrfPredefinito).Nome)
        Assert.True(cavi.Trefolo(0).DiametroNominale <= cavi.Trefolo(1).DiametroNominale)

        Dim punte As CtlPuntazzePali = CtlPuntazzePali.CreaPredefinito()
        punte.TriAggiungi("50×90×5", String.Empty, 9, 5, 0.5, Drawing.Color.Green)
        punte.CtlOrdinaPerAltezzaCres()
        Assert.Equal("50×90×5", punte(0).Nome)

        Dim tubi As CtlTubiElicaPali = CtlTubiElicaPali.CreaPredefinito()
        tubi.TceAggiungi("piccolo", "n", 30, 6, 7, 14, 0.8, 0.4, 14, Drawing.Color.Black)
        tubi.TcePredefinito = 0
        tubi.CtlOrdinaPerDiametroEsternoFustoCres()
        Assert.Equal("piccolo", tubi(0).Nome)
        Assert.Equal(1, tubi.TcePredefinito)

        Dim nf As String = Path.GetTempFileName()
        Ctl.Scrivi(nf, cavi)
        ' Sostituisci aggiunge alla radice i cataloghi che il file non ha, e rimpiazza quelli che ha.
        Ctl.Sostituisci(nf, punte)
        Ctl.Sostituisci(nf, tubi)
        cavi.TrcElimina(0)
        Ctl.Sostituisci(nf, cavi)

        Dim cavi2 As New CtlCaviCap(), punte2 As New CtlPuntazzePali(), tubi2 As New CtlTubiElicaPali()
        Ctl.Leggi(nf, cavi2)
        Ctl.Leggi(nf, punte2)
        Ctl.Leggi(nf, tubi2)
        Assert.True(cavi2 = cavi)
        Assert.Equal(6, cavi2.TrcNumero)
        Assert.True(punte2 = punte)
        Assert.True(tubi2 = tubi)

        Assert.True(CopiaBinaria(cavi) = cavi)
        Assert.True(CopiaBinaria(punte) = punte)
        Assert.True(CopiaBinaria(tubi) = tubi)
        File.Delete(nf)
    End Sub

    ''' <summary>J32: un file senza il catalogo cercato dà l'errore di elemento mancante.</summary>
    <Fact>
    Public Sub CatalogoAssenteNelFile()
        Dim nf As String = Path.GetTempFileName()
        Ctl.Scrivi(nf, CtlPuntazzePali.CreaPredefinito())
        Assert.Throws(Of ErrXmlConvElementoMancanteException)(Sub() Ctl.Leggi(nf, New CtlTubiElicaPali()))
        File.Delete(nf)
    End Sub

End Class
