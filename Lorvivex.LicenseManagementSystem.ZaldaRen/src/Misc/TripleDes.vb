Imports System.Security.Cryptography

Namespace Global.Lorvivex.LicenseManagementSystem.Misc
    ''' <summary>
    ''' 3DES en modo CBC con relleno PKCS7, con la clave y el vector que se le dan. Descifrar con
    ''' otra clave lanza CryptographicException (el relleno no cuadra) o da bytes sin sentido.
    ''' </summary>
    Public Class TripleDes
        Private ReadOnly _Key As Byte()
        Private ReadOnly _IV As Byte()

        Public Sub New(ByVal key As Byte(), ByVal iv As Byte())
            _Key = key
            _IV = iv
        End Sub

        Public Function Encrypt(ByVal data As Byte()) As Byte()
            Using alg = CreateAlgorithm(), t = alg.CreateEncryptor()
                Return t.TransformFinalBlock(data, 0, data.Length)
            End Using
        End Function

        Public Function Decrypt(ByVal data As Byte()) As Byte()
            Using alg = CreateAlgorithm(), t = alg.CreateDecryptor()
                Return t.TransformFinalBlock(data, 0, data.Length)
            End Using
        End Function

        Private Function CreateAlgorithm() As TripleDESCryptoServiceProvider
            Return New TripleDESCryptoServiceProvider With {.Key = _Key, .IV = _IV, .Mode = CipherMode.CBC, .Padding = PaddingMode.PKCS7}
        End Function
    End Class
End Namespace
