' STAND-IN for the outside RSA helper Security.RsaLib: signature check and decryption with .NET's RSA.
Imports System.Security.Cryptography

Namespace Security

    Public Class RsaLib
        Public Property AllKeyXmlStr As String

        ''' <summary>
        ''' Checks a base64 SHA1 signature of Data against the public key (XML).
        ''' </summary>
        Public Function Verify(ByVal PublicKeyXml As String, ByVal Data As String, ByVal Signature As String) As Boolean
            Using rsa As New RSACryptoServiceProvider
                rsa.FromXmlString(PublicKeyXml)
                Return rsa.VerifyData(Encoding.UTF8.GetBytes(Data), "SHA1", Convert.FromBase64String(Signature))
            End Using
        End Function

        ''' <summary>
        ''' Decrypts base64 CipherText with the private key in AllKeyXmlStr.
        ''' </summary>
        Public Function Decrypt(ByVal HardwareID As String, ByVal CipherText As String) As String
            Using rsa As New RSACryptoServiceProvider
                rsa.FromXmlString(AllKeyXmlStr)
                Return Encoding.UTF8.GetString(rsa.Decrypt(Convert.FromBase64String(CipherText), False))
            End Using
        End Function
    End Class
End Namespace
