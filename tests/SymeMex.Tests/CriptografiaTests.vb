Imports System.IO
Imports SymeMex.Sytaza.Seguridad.Criptografia

Public Class CriptografiaTests

    <Fact>
    Public Sub HashesGiveKnownDigests()
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", EncriptarEnMD5("abc"))
        Assert.Equal("900150983CD2", CifraClave("abc"))
        ' SHA-256 of the UTF-16 bytes, in Base64.
        Assert.Equal("E+IoVn6CSfzlMzfyXXlw3jvWirJlNCTHuPn9BeM8rt8=", EncriptarENSHA256("abc"))
    End Sub

    <Fact>
    Public Sub HashesRefuseNothing()
        Assert.Throws(Of ArgumentException)(Function() EncriptarEnMD5(Nothing))
        Assert.Throws(Of ArgumentException)(Function() EncriptarENSHA256(Nothing))
    End Sub

    <Fact>
    Public Sub CalcularMD5FicheroHashesTheFileOrThrowsWhenMissing()
        Dim Ruta As String = Path.GetTempFileName()
        Try
            File.WriteAllText(Ruta, "hola" & vbLf)
            ' The file holds five bytes, "hola" and a line feed, and this digest is upper-case
            ' hex, while EncriptarEnMD5 above gives lower case.
            Assert.Equal("916F4C31AAA35D6B867DAE9A7F54270D", CalcularMD5Fichero(Ruta))
        Finally
            File.Delete(Ruta)
        End Try
        ' The Finally has already deleted the temp file, so the same path now names a missing
        ' file.
        Assert.Throws(Of FileNotFoundException)(Function() CalcularMD5Fichero(Ruta))
    End Sub

    <Fact>
    Public Sub EncriptarFicheroThenDesencriptarFicheroRestoresTheBytes()
        Dim Original As String = Path.GetTempFileName()
        Dim UnaClave As String = Path.GetTempFileName()
        Dim DosClaves As String = Path.GetTempFileName()
        Dim Restaurado As String = Path.GetTempFileName()
        Try
            ' A VB array bound of 10000 gives 10001 bytes, and seed 7 makes those bytes the same
            ' on every run.
            Dim Datos(10000) As Byte
            Call New Random(7).NextBytes(Datos)
            File.WriteAllBytes(Original, Datos)

            Assert.True(EncriptarFichero(Original, UnaClave, "clave"))
            ' GetTempFileName has already created each path as an empty file, so the cipher texts
            ' overwrite existing files.
            Assert.NotEqual(Datos, File.ReadAllBytes(UnaClave))
            Assert.True(DesencriptarFichero(UnaClave, Restaurado, "clave"))
            Assert.Equal(Datos, File.ReadAllBytes(Restaurado))

            ' A second key gives another cipher text, and is needed again to decrypt it.
            EncriptarFichero(Original, DosClaves, "clave", "otra")
            ' Both cipher texts come from the same plain bytes and the first key, so only the
            ' second key can make them differ.
            Assert.NotEqual(File.ReadAllBytes(UnaClave), File.ReadAllBytes(DosClaves))
            DesencriptarFichero(DosClaves, Restaurado, "clave", "otra")
            Assert.Equal(Datos, File.ReadAllBytes(Restaurado))

            ' A wrong key fails on the padding, and both files are closed all the same.
            Assert.ThrowsAny(Of Security.Cryptography.CryptographicException)(Function() DesencriptarFichero(UnaClave, Restaurado, "otra"))
            ' Opening with FileShare.None succeeds only when no other handle is open, so these two
            ' opens show that the failed decryption released both of its files.
            File.Open(UnaClave, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
            File.Open(Restaurado, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
        Finally
            ' Every temp path is deleted, including those the test never wrote to.
            For Each Ruta As String In {Original, UnaClave, DosClaves, Restaurado}
                File.Delete(Ruta)
            Next
        End Try
    End Sub

End Class
