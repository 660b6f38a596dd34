Namespace Global.Lorvivex.LicenseManagementSystem.Misc
    ''' <summary>
    ''' Ofusca los archivos locales del agente (el histórico IdH.bin) para que no se lean ni se
    ''' editen a mano. Es una ofuscación propia de este equipo de archivos: no descifra archivos de
    ''' licencias ni da permiso alguno.
    ''' </summary>
    Public Class Encripter
        Private ReadOnly _Cipher As TripleDes

        Public Sub New()
            Dim seed As String = New HashCalculator().getMD5Hash(GetType(Encripter).FullName)
            _Cipher = New TripleDes(Encoding.UTF8.GetBytes(seed.Substring(0, 24)), Encoding.UTF8.GetBytes(seed.Substring(24, 8)))
        End Sub

        Public Function EncryptBytesArray(ByVal data As Byte()) As Byte()
            Return _Cipher.Encrypt(data)
        End Function

        Public Function DecryptBytesArray(ByVal data As Byte()) As Byte()
            Return _Cipher.Decrypt(data)
        End Function
    End Class
End Namespace
