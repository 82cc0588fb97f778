' Encrypts and decrypts strings with an RSA key held in a named key container, passing data as
' UTF-8 bytes and Base64 text. The constructor opens or creates the key under ContainerName, and
' Encrypt and Decrypt then both use that one key. DeleteKey stops persisting the key in the
' container and clears it. Cryptographic failures are shown in a message box and come back as an
' empty string instead of an exception.
Imports System.Security.Cryptography
Imports System.Text

Public Class MFCrypto
    Private myCP As CspParameters
    Private Const ContainerName As String = "Mi-Forms Sales Force Encryption Key"
    Private myRsa As RSACryptoServiceProvider

    Public Function Encrypt(sData As String) As String
        Try
            Dim encryptedBytes() As Byte
            Dim plainBytes() As Byte
            Dim encoder As New UTF8Encoding()
            plainBytes = encoder.GetBytes(sData)
            ' False selects PKCS#1 v1.5 padding, which limits plaintext to the key size in bytes
            ' minus 11. Longer UTF-8 input throws here and yields an empty string.
            encryptedBytes = myRsa.Encrypt(plainBytes, False)
            Return Convert.ToBase64String(encryptedBytes)
        Catch ex As CryptographicException
            MFDMsgBox(ex.Message, MsgBoxStyle.OkOnly)
            Return ""
        End Try
    End Function

    Public Function Decrypt(sData As String) As String
        Try
            Dim plainBytes() As Byte
            Dim encryptedBytes() As Byte = Convert.FromBase64String(sData)
            plainBytes = myRsa.Decrypt(encryptedBytes, False)
            Dim encoder As New UTF8Encoding()
            Return encoder.GetString(plainBytes)
        Catch ex As Exception
            MFDMsgBox(ex.Message, MsgBoxStyle.OkOnly)
            Return ""
        End Try
    End Function

    Public Sub DeleteKey()
        Try
            myRsa.PersistKeyInCsp = False
            myRsa.Clear()
        Catch ex As CryptographicException
            MFDMsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Public Sub New()
        Try
            myCP = New CspParameters()
            myCP.KeyContainerName = ContainerName
            myRsa = New RSACryptoServiceProvider(myCP)
        Catch ex As CryptographicException
            MFDMsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub
End Class
