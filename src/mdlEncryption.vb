Option Strict On
Option Explicit On 
Imports System.Security.Cryptography
Imports System.Text

Module mdlEncryption

    Private mCSP As SymmetricAlgorithm

    Private ByteConverter As New ASCIIEncoding
    ' TRIPLEDES needs a 16 digit key and an eight digit IV
    Private mCSPKey() As Byte = ByteConverter.GetBytes("B0f3c7N9")
    Private mCSPIV() As Byte = ByteConverter.GetBytes("vp1WQb5x")
    ' One RSA key pair for the whole run, so RSADecrypt can read what RSAEncrypt wrote
    Private mRSACSP As New RSACryptoServiceProvider
 
    Public Function DESEncryptString(ByVal strData As String) As String

        Dim retString As String = ""
        Dim memStream As IO.MemoryStream
        Dim crEncrypt As ICryptoTransform
        Dim inBuff() As Byte
        Dim crStream As CryptoStream

        Try

            'Intitialise your crypto service provider
            mCSP = SetEnc(False)

            'add the values that will enable us to decrypt again
            mCSP.Key = mCSPKey
            mCSP.IV = mCSPIV

            'Now create the encryptor (basically a engine)
            crEncrypt = mCSP.CreateEncryptor(mCSP.Key, mCSP.IV)

            'create the buffer the tell it how big it needs to be to get it all in there
            inBuff = System.Text.Encoding.UTF8.GetBytes(strData)

            '*
            '* NOTE
            '*
            '* its easy to set up a memory stream using a buffer but the 
            '* crypto stream needs something to write to (mainly) so we 
            '* use a memorystream quick and easy.
            '*
            memStream = New IO.MemoryStream

            'Create the crypty stream that does all of the encrypting.
            crStream = New CryptoStream(memStream, crEncrypt, CryptoStreamMode.Write)

            crStream.Write(inBuff, 0, inBuff.Length)

            ' We need to write the final block to the mem stream.
            crStream.FlushFinalBlock()
            crStream.Close()

            retString = Convert.ToBase64String(memStream.ToArray)

        Catch ex As Exception
        End Try

        Return retString

    End Function

    Public Function DESDecryptString(ByVal strData As String) As String

        Dim retString As String = ""
        Dim memStream As IO.MemoryStream
        Dim crEncrypt As ICryptoTransform
        Dim inBuff() As Byte
        Dim crStream As CryptoStream

        Try

            'Intitialise your crypto service provider
            mCSP = SetEnc(False)

            'add the values that will enable us to decrypt again
            mCSP.Key = mCSPKey
            mCSP.IV = mCSPIV

            'Now create the encryptor (basically a engine)
            crEncrypt = mCSP.CreateDecryptor(mCSP.Key, mCSP.IV)

            'create the buffer the tell it how big it needs to be to get it all in there
            inBuff = Convert.FromBase64String(strData)

            '*
            '* NOTE
            '*
            '* its easy to set up a memory stream using a buffer but the 
            '* crypto stream needs something to write to (mainly) so we 
            '* use a memorystream quick and easy.
            '*
            memStream = New IO.MemoryStream

            'Create the crypt stream that does all of the encrypting.
            crStream = New CryptoStream(memStream, crEncrypt, CryptoStreamMode.Write)

            crStream.Write(inBuff, 0, inBuff.Length)

            ' We need to write the final block to the mem stream.
            crStream.FlushFinalBlock()
            crStream.Close()

            ' Finally we need to change it to a string and send it on
            ' its way back.
            retString = System.Text.Encoding.UTF8.GetString(memStream.ToArray)

        Catch ex As Exception
        End Try

        Return retString

    End Function
    Private Function SetEnc(ByVal blnTripleDES As Boolean) As SymmetricAlgorithm

        Dim RetEnc As SymmetricAlgorithm

        Try
            If blnTripleDES = True Then
                RetEnc = New TripleDESCryptoServiceProvider
            Else
                RetEnc = New DESCryptoServiceProvider
            End If
        Catch ex As Exception
            RetEnc = New DESCryptoServiceProvider
        End Try

        Return RetEnc
    End Function

    Public Function RSAEncrypt(ByVal strData As String) As String
        Try

            Dim myASCIIEncoder As New ASCIIEncoding
            Dim inBuff() As Byte = myASCIIEncoder.GetBytes(strData)
            Dim enBuff() As Byte

            enBuff = mRSACSP.Encrypt(inBuff, False)

            RSAEncrypt = Convert.ToBase64String(enBuff)
        Catch ex As Exception

        End Try

        Return RSAEncrypt
    End Function

    Public Function RSADecrypt(ByVal strData As String) As String
        Try

            Dim myASCIIEncoder As New ASCIIEncoding
            Dim inBuff() As Byte = Convert.FromBase64String(strData)
            Dim enBuff() As Byte

            enBuff = mRSACSP.Decrypt(inBuff, False)

            RSADecrypt = myASCIIEncoder.GetString(enBuff)
        Catch ex As Exception

        End Try

        Return RSADecrypt
    End Function

End Module
