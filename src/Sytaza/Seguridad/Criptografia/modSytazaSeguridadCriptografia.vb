Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Namespace Sytaza.Seguridad.Criptografia
Public Module modSytazaSeguridadCriptografia
    Public Function CifraClave(ByVal Cadena As String) As String

        ' Takes the first 12 characters of the 32-character MD5 hex string and upper-cases them,
        ' keeping 48 of the 128 hash bits.
        Return EncriptarEnMD5(Cadena).ToUpper.Substring(0, 12)

    End Function

    Public Function EncriptarEnMD5(ByVal Cadena As String) As String

        If Cadena Is Nothing Then
            Throw New ArgumentException("Debe especificar un valor para este parámetro", "Cadena")
        End If

        Dim provider As New MD5CryptoServiceProvider
        ' ASCII encoding turns every non-ASCII character into '?' before hashing. Strings that
        ' differ only in such characters, like "año" and "aÑo", therefore give the same hash.
        Dim buffer As Byte() = Encoding.ASCII.GetBytes(Cadena)
        Dim Resultado As New StringBuilder

        buffer = provider.ComputeHash(buffer)

        For Each b As Byte In buffer
            ' "x2" writes two lowercase hex digits per byte, so the 16-byte digest becomes 32
            ' characters.
            Resultado.Append(b.ToString("x2"))
        Next

        Return Resultado.ToString

    End Function

    Public Function EncriptarENSHA256(ByVal Cadena As String) As String

        If Cadena Is Nothing Then
            Throw New ArgumentException("Debe especificar un valor para este parámetro", "Cadena")
        End If

        ' UnicodeEncoding produces UTF-16 little-endian bytes, so the hash will not match one
        ' computed over UTF-8. The 32-byte digest becomes a 44-character Base64 string.
        Dim Codificador As New UnicodeEncoding
        Dim ByteArray() As Byte = Codificador.GetBytes(Cadena)

        Dim Sha256 As New SHA256Managed
        Dim HashValue() As Byte = Sha256.ComputeHash(ByteArray)

        Return Convert.ToBase64String(HashValue)

    End Function

    Public Function CalcularMD5Fichero(ByVal RutaFichero As String) As String
        ' A missing file raises FileNotFoundException without the path. Read or hash errors are
        ' wrapped in a generic Exception that keeps the cause as InnerException.
        If File.Exists(RutaFichero) Then
            Dim buffer() As Byte
            Dim CadenaMD5 As String = ""
            Dim md5 As New MD5CryptoServiceProvider()
            Dim Fichero As FileStream = Nothing

            Try

                Fichero = File.Open(RutaFichero, FileMode.Open, FileAccess.Read)
                buffer = md5.ComputeHash(Fichero)

                ' BitConverter gives upper-case pairs separated by dashes; removing them leaves 32
                ' upper-case hex characters. That differs in case from the output of
                ' EncriptarEnMD5.
                CadenaMD5 = BitConverter.ToString(buffer)
                CadenaMD5 = CadenaMD5.Replace("-", "")

            Catch e As Exception
                Throw New Exception("Error en el cálculo MD5 del fichero", e)
            Finally
                If Fichero IsNot Nothing Then Fichero.Close()
            End Try

            Return CadenaMD5
        Else
            Throw New FileNotFoundException()
        End If
    End Function

    Public Function EncriptarFichero(ByVal rutaFichero As String, ByVal rutaFicheroEncriptado As String, ByVal clave As String, Optional ByVal segundaClave As String = "") As Boolean
        Dim FS As FileStream = Nothing
        Dim Fso As FileStream = Nothing
        Dim cs As CryptoStream = Nothing
        ' The second key only feeds the IV. When it is omitted, key and IV both come from the same
        ' password's digest. DesencriptarFichero applies the same rule, so both sides must pass
        ' matching arguments.
        If String.IsNullOrEmpty(segundaClave) Then
            segundaClave = clave
        End If
        Try
            FS = New FileStream(rutaFichero, FileMode.Open, FileAccess.Read)
            ' OpenOrCreate plus SetLength(0) truncates an existing output file, so old bytes
            ' cannot survive past the new end.
            Fso = New FileStream(rutaFicheroEncriptado, FileMode.OpenOrCreate, FileAccess.Write)
            Fso.SetLength(0)

            Dim bytes(4096) As Byte

            Dim byteslong As Integer
            Dim vcl As Long = 0
            Dim fsl As Long = FS.Length
            Dim Rijndael As New RijndaelManaged()

            ' RijndaelManaged defaults to a 128-bit block, CBC mode and PKCS7 padding. The 32-byte
            ' key from CreateKey and the 16-byte IV from CreateIV fit those sizes.
            cs = New CryptoStream(Fso, Rijndael.CreateEncryptor(CreateKey(clave), CreateIV(segundaClave)), CryptoStreamMode.Write)

            ' Copies in 4096-byte reads until the count of bytes read reaches the length captured
            ' before the loop.
            While vcl < fsl
                byteslong = FS.Read(bytes, 0, 4096)
                cs.Write(bytes, 0, byteslong)
                vcl += byteslong
            End While

            Return True

        Catch ex As Exception
            Throw ex
        Finally
            ' The CryptoStream must be closed first: that writes the final padded block into Fso.
            ' Closing Fso first would cut off the end of the ciphertext.
            If cs IsNot Nothing Then cs.Close()
            If FS IsNot Nothing Then FS.Close()
            If Fso IsNot Nothing Then Fso.Close()
        End Try
    End Function

    Public Function DesencriptarFichero(ByVal rutaFichero As String, ByVal rutaFicheroDesencriptado As String, ByVal clave As String, Optional ByVal SegundaClave As String = "") As Boolean
        Dim FS As FileStream = Nothing
        Dim Fso As FileStream = Nothing
        Dim cs As CryptoStream = Nothing
        If String.IsNullOrEmpty(SegundaClave) Then
            SegundaClave = clave
        End If
        Try
            FS = New FileStream(rutaFichero, FileMode.Open, FileAccess.Read)
            Fso = New FileStream(rutaFicheroDesencriptado, FileMode.OpenOrCreate, FileAccess.Write)
            Fso.SetLength(0)

            Dim bytes(4096) As Byte

            Dim byteslong As Integer
            Dim vcl As Long = 0
            Dim fsl As Long = FS.Length
            Dim Rijndael As New RijndaelManaged()

            ' Decryption only restores the file when clave and SegundaClave match the values given
            ' to EncriptarFichero, since both derive the key and IV the same way.
            cs = New CryptoStream(Fso, Rijndael.CreateDecryptor(CreateKey(clave), CreateIV(SegundaClave)), CryptoStreamMode.Write)

            While vcl < fsl
                byteslong = FS.Read(bytes, 0, 4096)
                cs.Write(bytes, 0, byteslong)
                vcl += byteslong
            End While

            Return True

        Catch ex As Exception
            Throw ex
        Finally
            ' With a wrong key the padding is invalid and cs.Close throws; the files are closed all the same.
            Try
                If cs IsNot Nothing Then cs.Close()
            Finally
                If FS IsNot Nothing Then FS.Close()
                If Fso IsNot Nothing Then Fso.Close()
            End Try
        End Try
    End Function

    Private Function CreateKey(ByVal strPassword As String) As Byte()
        ' Each character is converted with Asc to one byte and the bytes are hashed with SHA-512.
        ' The first 32 of the 64 digest bytes become a 256-bit key.
        Dim chrData As Char() = strPassword.ToCharArray()
        Dim intLength As Integer = chrData.GetUpperBound(0)
        Dim bytDataToHash(intLength) As Byte

        For i As Integer = 0 To chrData.GetUpperBound(0)
            bytDataToHash(i) = CByte(Asc(chrData(i)))
        Next

        Dim Sha512 As New SHA512Managed()
        Dim bytResult As Byte() = Sha512.ComputeHash(bytDataToHash)

        Dim bytKey As Byte() = New Byte(31) {}

        For i As Integer = 0 To 31
            bytKey(i) = bytResult(i)
        Next

        Return bytKey
    End Function

    Private Function CreateIV(ByVal strPassword As String) As Byte()
        Dim chrData As Char() = strPassword.ToCharArray()
        Dim intLength As Integer = chrData.GetUpperBound(0)
        Dim bytDataToHash(intLength) As Byte

        For i As Integer = 0 To chrData.GetUpperBound(0)
            bytDataToHash(i) = CByte(Asc(chrData(i)))
        Next
        Dim Sha512 As New SHA512Managed()
        Dim bytResult As Byte() = Sha512.ComputeHash(bytDataToHash)

        Dim bytIV As Byte() = New Byte(15) {}

        ' The IV is digest bytes 32 to 47. When both passwords are equal, key and IV come from
        ' non-overlapping parts of the same SHA-512 digest.
        For i As Integer = 32 To 47
            bytIV(i - 32) = bytResult(i)
        Next
        Return bytIV
    End Function

End Module
End Namespace
