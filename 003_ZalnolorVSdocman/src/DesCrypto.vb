' Encrypts a file and decrypts a byte array with DES, taking both the key and the initialization
' vector from the same hex-encoded password string. EncryptFile reads the whole source file and
' writes it through an encryptor into the target file. Decrypt runs the data through a decryptor
' into memory. Both rely on HexToBytes, so the password must be even-length hex text whose bytes
' fit a DES key of 8 bytes, which is 16 hex characters.
Imports System.Security.Cryptography
Imports System.IO

Friend Class DesCrypto
    '''
    ''' <summary>
    ''' Encrypt file sourceFile using password. Save result to file targetFile.
    ''' </summary>
    ''' 
    ''' <param name="sourceFile">The name of source file.</param>
    ''' <param name="targetFile">The name of file to save encrypted data.</param>
    ''' <param name="password">Password.</param>
    ''' 
    Friend Shared Sub EncryptFile(ByVal sourceFile As String, ByVal targetFile As String, ByVal password As String)

        Dim sourceStream As New FileStream(sourceFile, FileMode.Open, FileAccess.Read)
        ' FileMode.Create truncates a target file that already exists.
        Dim targetStream As New FileStream(targetFile, FileMode.Create, FileAccess.Write)
        Try
        Dim des As New DESCryptoServiceProvider
        des.Key = HexToBytes(password)
        des.IV = HexToBytes(password)
        Dim encryptor As ICryptoTransform = des.CreateEncryptor()
        Dim cryptoStream As New CryptoStream(targetStream, encryptor, CryptoStreamMode.Write)
        ' The whole source is read into one buffer whose size is the stream length cast to
        ' Integer.
        Dim data() As Byte = New Byte(CInt(sourceStream.Length) - 1) {}
        sourceStream.Read(data, 0, data.Length)
        sourceStream.Close()
        cryptoStream.Write(data, 0, data.Length)
        ' Closing the CryptoStream flushes the final padded block into the target stream before
        ' the Finally closes the files.
        cryptoStream.Close()
        Finally
            sourceStream.Close()
            targetStream.Close()
        End Try

    End Sub

    '''
    ''' <summary>
    ''' Decrypt data using password.
    ''' </summary>
    ''' 
    ''' <param name="data">Encrypted data.</param>
    ''' <param name="password">Password.</param>
    ''' <returns>Decrypted data.</returns>
    ''' 
    Friend Shared Function Decrypt(ByVal data As Byte(), ByVal password As String) As Byte()

        Dim des As New DESCryptoServiceProvider
        des.Key = HexToBytes(password)
        des.IV = HexToBytes(password)
        Dim memoryStream As New MemoryStream()
        Dim decryptor As ICryptoTransform = des.CreateDecryptor()
        Dim cryptoStream As New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Write)
        cryptoStream.Write(data, 0, data.Length)
        ' Close must come before ToArray so the last block is decrypted and its padding removed; a
        ' wrong password or corrupt data can make this step throw.
        cryptoStream.Close()
        Return memoryStream.ToArray

    End Function

    Private Shared Function BytesToHex(ByVal data As Byte()) As String

        Dim result As String = String.Empty
        Dim i As Integer
        For i = 0 To data.Length - 1
            ' Each byte becomes two uppercase hex digits, so 10 gives "0A".
            result = result & Format(data(i), "X2")
        Next
        Return result

    End Function

    Private Shared Function HexToBytes(ByVal hex As String) As Byte()

        Dim result() As Byte = New Byte(CInt(hex.Length / 2) - 1) {}
        Dim i As Integer
        For i = 0 To result.Length - 1
            ' Each pair of characters is parsed as base 16, so "0A" gives 10; text that is not hex
            ' throws.
            result(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
        Next
        Return result

    End Function

End Class
