Option Explicit On
Option Strict On
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text


Public Module Crit

    ''' Crea chiave e IV da una password per Rijndael 256 bit  
    Private Sub CreaChiaveIV(pwd As String, ByRef bytkey() As Byte, ByRef bytiv() As Byte)

        Dim bytpwd As Byte() = Encoding.UTF8.GetBytes(pwd)

        Dim sh As SHA512Managed = New SHA512Managed()
        Dim bythash As Byte() = sh.ComputeHash(bytpwd)

        ReDim bytkey(31)
        For i As Integer = 0 To 31
            bytkey(i) = bythash(i)
        Next
        ReDim bytiv(15)
        For i As Integer = 32 To 32 + 15
            bytiv(i - 32) = bythash(i)
        Next

    End Sub

    ''' Crea oggetto per la cifratura Rijndael 256 bit
    Private Function CreaEncr(ch As String) As ICryptoTransform

        Dim ry As Rijndael = Rijndael.Create
        Dim bytk As Byte() = Nothing
        Dim bytiv As Byte() = Nothing

        CreaChiaveIV(ch, bytk, bytiv)
        ry.Key = bytk
        ry.IV = bytiv

        Return ry.CreateEncryptor

    End Function

    ''' Crea oggetto per la decifratura Rijndael 256 bit
    Private Function CreaDecr(ch As String) As ICryptoTransform

        Dim bytk As Byte() = Nothing
        Dim bytiv As Byte() = Nothing
        Dim ry As Rijndael = Rijndael.Create
        CreaChiaveIV(ch, bytk, bytiv)
        ry.Key = bytk
        ry.IV = bytiv

        Return ry.CreateDecryptor

    End Function

    ''' Esegue una cifratura Rijndael 256 bit di array byte
    Private Function EncrByte(b As Byte(), ch As String) As Byte()

        Dim ict As ICryptoTransform = CreaEncr(ch)
        Dim cs As CryptoStream
        Dim ms As MemoryStream
        Dim be As Byte()

        Dim sz As Integer = Math.Max(4096, 2 * b.Length)
        ms = New MemoryStream(sz)
        cs = New System.Security.Cryptography.CryptoStream(ms, ict, CryptoStreamMode.Write)
        cs.Write(b, 0, b.Length)
        cs.FlushFinalBlock()
        be = ms.ToArray()
        cs.Close()
        ms.Close()

        Return be

    End Function

    ''' Esegue una decifratura Rijndael 256 bit di array byte
    Private Function DecrByte(b As Byte(), ch As String) As Byte()

        Dim ict As ICryptoTransform = CreaDecr(ch)
        Dim cs As CryptoStream
        Dim ms As MemoryStream
        Dim bc As Byte()

        Dim sz As Integer = Math.Max(4096, 2 * b.Length)
        ms = New MemoryStream(sz)
        cs = New System.Security.Cryptography.CryptoStream(ms, ict, CryptoStreamMode.Write)
        cs.Write(b, 0, b.Length)
        cs.FlushFinalBlock()
        bc = ms.ToArray()
        cs.Close()
        ms.Close()

        Return bc

    End Function

    ''' Cifra stringa UTF8 in base64
    Public Function CodificaStringa(s As String, ch As String) As String

        ' stringa codificata UTF-8
        Dim bytp As Byte() = Encoding.UTF8.GetBytes(s)
        ' cifra bytp
        Dim bytc As Byte() = EncrByte(bytp, ch)
        Dim s64 As String = Convert.ToBase64String(bytc)

        Return s64

    End Function

    ''' Decifra base64 che è in stringa di base64 in UTF8
    Public Function DecodificaStringa(s64 As String, ch As String) As String

        ' array codificato in base64
        Dim bytc As Byte() = Convert.FromBase64String(s64)
        ' decifra bytc
        Dim bytp As Byte() = DecrByte(bytc, ch)
        Dim sp As String = Encoding.UTF8.GetString(bytp)

        Return sp

    End Function

    ''' Cifra file
    Public Sub CodificaFile(nfin As String, nfout As String, ch As String)

        ' apre file in lettura in modalità non esclusiva
        Dim fsi As FileStream = New FileStream(nfin, FileMode.Open, FileAccess.Read)
        Dim fso As FileStream = Nothing
        Try
            ' apre file in scrittura
            fso = New FileStream(nfout, FileMode.OpenOrCreate, FileAccess.Write)
            fso.SetLength(0)

            Dim ict As ICryptoTransform = CreaEncr(ch)
            Dim cs As CryptoStream = New CryptoStream(fso, ict, CryptoStreamMode.Write)

            Dim bt(4096) As Byte
            Dim nb As Integer

            Dim i64 As Int64 = 0
            Dim flen As Int64 = fsi.Length
            While i64 < flen
                ' legge dati da file
                nb = fsi.Read(bt, 0, 4096)
                ' cifra dati e scrive
                cs.Write(bt, 0, nb)
                i64 += nb
            End While
            cs.FlushFinalBlock()
            cs.Close()
        Finally
            fsi.Close()
            If fso IsNot Nothing Then fso.Close()
        End Try

    End Sub

    ''' Decifra file
    Public Sub DecodificaFile(nfin As String, nfout As String, ch As String)

        Dim fsi As FileStream = New FileStream(nfin, FileMode.Open, FileAccess.Read)
        Dim fso As FileStream = Nothing
        Try
            fso = New FileStream(nfout, FileMode.OpenOrCreate, FileAccess.Write)
            fso.SetLength(0)

            Dim ict As ICryptoTransform = CreaDecr(ch)
            Dim cs As CryptoStream = New CryptoStream(fsi, ict, CryptoStreamMode.Read)

            Dim bt(4096) As Byte
            Dim nb As Integer

            Dim i64 As Int64 = 0
            Dim flen As Int64 = fsi.Length
            While i64 < flen
                ' legge e decifra dati da file
                nb = cs.Read(bt, 0, 4096)
                ' fine dei dati decifrati
                If nb <= 0 Then Exit While
                ' scrive su file
                fso.Write(bt, 0, nb)
                i64 += nb
            End While
            cs.Close()
        Finally
            fsi.Close()
            If fso IsNot Nothing Then fso.Close()
        End Try

    End Sub

End Module
