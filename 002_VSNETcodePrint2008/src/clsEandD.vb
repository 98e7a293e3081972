' Decrypts a Base64 string with Rijndael in CBC mode, using the caller's key bytes and an IV
' formed from the ASCII bytes of initVector, and returns the result decoded as UTF-8 text.
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Friend Class clsEandD
    Friend Shared Function Decrypt(ByVal cipherText As String, _
         ByVal KeyBytes() As Byte, _
         ByVal saltValue As String, _
         ByVal initVector As String _
                                  ) As String

        Dim iv() As Byte = ASCIIEncoding.ASCII.GetBytes(initVector)
        Dim saltValueBytes() As Byte = ASCIIEncoding.ASCII.GetBytes(saltValue)
        Dim cipherTextBytes() As Byte = Convert.FromBase64String(cipherText)

        Dim memoryStream As MemoryStream
        Dim cryptoStream As CryptoStream
        Dim rijndaelManaged As RijndaelManaged
        Dim decryptor As ICryptoTransform
        Dim initial_decryptor As ICryptoTransform

        rijndaelManaged = New RijndaelManaged
        rijndaelManaged.Mode = Security.Cryptography.CipherMode.CBC
        ' CreateDecryptor throws if the key or IV length is not one that Rijndael accepts.
        initial_decryptor = rijndaelManaged.CreateDecryptor(KeyBytes, iv)
        decryptor = initial_decryptor

        memoryStream = New MemoryStream(cipherTextBytes)
        cryptoStream = New CryptoStream(memoryStream, _
                                        decryptor, _
                                        CryptoStreamMode.Read)
        ' VB array bounds are inclusive, so this buffer holds cipherTextBytes.Length + 1 bytes,
        ' which is more than the decrypted plaintext can occupy.
        Dim plainTextBytes(cipherTextBytes.Length) As Byte
        Dim decryptedByteCount As Integer = cryptoStream.Read( _
                                                    plainTextBytes, _
                                                    0, _
                                                    plainTextBytes.Length _
                                                             )

        memoryStream.Close()
        cryptoStream.Close()
        ' Only the decryptedByteCount bytes actually read are decoded, so the unused tail of the
        ' buffer never reaches the string.
        Dim plainText As String = Encoding.UTF8.GetString( _
                                          plainTextBytes, _
                                          0, _
                                          decryptedByteCount _
                                                         )

        Return plainText
    End Function

End Class
