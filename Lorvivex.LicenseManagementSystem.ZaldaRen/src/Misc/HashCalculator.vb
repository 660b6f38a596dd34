Imports System.Security.Cryptography

Namespace Global.Lorvivex.LicenseManagementSystem.Misc
    Public Class HashCalculator
        ''' <summary>
        ''' MD5 del texto en UTF-8, en 32 cifras hexadecimales en minúscula.
        ''' </summary>
        Public Function getMD5Hash(ByVal input As String) As String
            Using md5 As MD5 = MD5.Create()
                Dim hash As Byte() = md5.ComputeHash(Encoding.UTF8.GetBytes(input))
                Dim sb As New StringBuilder(hash.Length * 2)
                For Each b As Byte In hash
                    sb.Append(b.ToString("x2"))
                Next
                Return sb.ToString()
            End Using
        End Function
    End Class
End Namespace
