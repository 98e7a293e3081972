Imports System.Security.Cryptography
Imports System.IO

Module basEncrypyDecrypt
    'The main source code module for "Encrypt - Decrypt File"
    'provides the "engine" that powers the project

    ' First set up the variables we'll need
    Private strFileToEncrypt As String
    Private strFileToDecrypt As String
    Private strOutputEncrypt As String
    Private strOutputDecrypt As String
    Private fsInput As FileStream
    Private fsOutput As FileStream

    Public Enum CryptoAction
        'Define an enumeration for the CryptoStream
        'chose between Encrypt and Decrypt
        ActionEncrypt = 1
        ActionDecrypt = 2
    End Enum

    'Encrypt or Decrypt a File.
    Friend Sub EncryptOrDecryptFile(ByVal strInputFile As String, _
        ByVal strOutputFile As String, ByVal bytKey() As Byte, _
        ByVal bytIV() As Byte, ByVal Direction As CryptoAction)

        fsOutput = Nothing
        Try

            ' Declare the file streams
            fsInput = New FileStream(strInputFile, _
                FileMode.Open, FileAccess.Read)

            ' OpenOrCreate keeps existing content. Without the SetLength below, a longer old file
            ' would leave trailing bytes.
            fsOutput = New FileStream(strOutputFile, _
                FileMode.OpenOrCreate, FileAccess.Write)

            'reset output if its already there
            fsOutput.SetLength(0)

            'A 4K chunk size is used for buffering
            Dim bytBuffer(4096) As Byte
            Dim lngBytesProcessed As Long = 0

            'the chunk size is set at 4K
            Const lngChunkSize As Long = 4096

            'get size of file to be processed
            Dim lngFileLength As Long = fsInput.Length

            'all other setup bases are covered
            'so now we are ready to start processing
            'bytes read & written
            Dim bytesRead As Integer

            'declare CryptoStream Variable (will be set to Nothing)
            Dim cryptostream As CryptoStream = Nothing

            'instanciate RijndaelManaged algorithm
            Dim rijn As New RijndaelManaged()

            'depending on our action [enumeration] we will start to
            'either:
            'chose between Encrypt and Decrypt
            'ActionEncrypt = 1
            'ActionDecrypt = 2
            Select Case Direction
                ' Key and IV lengths must suit Rijndael (16-byte IV, 16/24/32-byte key), or
                ' CreateEncryptor throws into the general Catch.
                Case CryptoAction.ActionEncrypt
                    'Instantiate new instance of CryptoStream
                    'subset of FileStream using Output as instance of FileStream
                    cryptostream = New CryptoStream(fsOutput, _
                    rijn.CreateEncryptor(bytKey, bytIV), _
                    CryptoStreamMode.Write)
                Case CryptoAction.ActionDecrypt
                    'Instantiate new instance of CryptoStream
                    'subset of FileStream using Output as instance of FileStream
                    cryptostream = New CryptoStream(fsOutput, _
                    rijn.CreateDecryptor(bytKey, bytIV), _
                    CryptoStreamMode.Write)
            End Select

            ' Read the file 4 KB at a time and write it to the
            ' RijndaelManaged; the TransformFinalBlock method will flush
            ' any remaining bytes held in the internal buffer.
            While lngBytesProcessed < lngFileLength
                ' Read may return fewer bytes than asked, so only the count it returns is used
                ' below.
                bytesRead = fsInput.Read(bytBuffer, 0, _
                    lngChunkSize)
                ' Only bytesRead bytes are written, so the extra buffer element and stale bytes
                ' from the last chunk never reach the output.
                cryptostream.Write(bytBuffer, 0, bytesRead)
                ' The loop ends once this count reaches the length taken before the loop. A
                ' 10000-byte file, for example, is read as 4096 + 4096 + 1808.
                lngBytesProcessed = lngBytesProcessed + CLng(bytesRead)
            End While

            'Now the input file is read, encrypted, and saved in the output
            'file.  Close the CryptoStream and both Filestreams
            cryptostream.Close()
            ' Closing the CryptoStream writes the final padded block into fsOutput. It must close
            ' before fsOutput.
            fsInput.Close()
            fsOutput.Close()

        Catch ex As Exception When Err.Number = 53
             ' Err.Number 53 is File not found. This Catch must stay ahead of the general one.
             MsgBox("Please check to make sure the path and filename are correct and if the file exists.", _
                MsgBoxStyle.Exclamation, "Invalid Path or Filename")
        Catch ex As Exception
             'in the case that you were trying to
             'decrypt a file that is only encrypted, make
             'sure you let the person know what happened.
             'Otherwise, you will get errors.
                If fsInput IsNot Nothing Then fsInput.Close()
                If fsOutput IsNot Nothing Then
                    fsOutput.Close()
                    File.Delete(strOutputFile)
                End If
                ' A wrong key or an unencrypted input usually fails here when the final block is
                ' checked.
                MsgBox("This file cannot be encrypted.", _
                MsgBoxStyle.Exclamation, "Invalid File")
                Throw
        End Try

    End Sub 'EncryptOrDecryptFile

End Module 'basEncrypyDecrypt
