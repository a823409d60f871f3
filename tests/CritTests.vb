''' <summary>J20: cifratura e decifratura di stringhe e file.</summary>
Public Class CritTests

    <Fact>
    Public Sub StringaEFileAndataERitorno()
        ' The text has accented characters, so the round trip covers more than plain ASCII; the
        ' ciphertext must differ from the text.
        Dim cod As String = Crit.CodificaStringa("Trave 30x50 àè", "pwd1")
        Assert.NotEqual("Trave 30x50 àè", cod)
        Assert.Equal("Trave 30x50 àè", Crit.DecodificaStringa(cod, "pwd1"))

        ' The three temporary files are the plain input, the ciphertext and the decoded output.
        Dim fIn As String = Path.GetTempFileName(), fCod As String = Path.GetTempFileName(), fOut As String = Path.GetTempFileName()
        File.WriteAllText(fIn, "dati del modello" & vbCrLf & "riga 2")
        Crit.CodificaFile(fIn, fCod, "pwd2")
        Crit.DecodificaFile(fCod, fOut, "pwd2")
        Assert.Equal(File.ReadAllText(fIn), File.ReadAllText(fOut))
        Assert.NotEqual(File.ReadAllBytes(fIn), File.ReadAllBytes(fCod))
    End Sub

    <Fact>
    Public Sub PasswordErrataFallisce()
        Dim cod As String = Crit.CodificaStringa("segreto", "giusta")
        Dim ok As Boolean
        ' A wrong password may throw or return other text; both paths leave ok False.
        Try
            ok = (Crit.DecodificaStringa(cod, "sbagliata") = "segreto")
        Catch ex As Exception
            ok = False
        End Try
        Assert.False(ok)
    End Sub

End Class
