Imports Lorvivex.DigiIdentidad.Core

Namespace SVED.Nexo

    ''' <summary>
    ''' Link to the outside document-verification program and its user site. Both are named in the
    ''' section "SVED" of the configuration file (Config.xml): RutaProgramaVerificacion, the program
    ''' that receives the document numbers on its command line, and URLUsuario, the site opened for
    ''' the user.
    ''' </summary>
    Public Class ValidarFoxIdNexo

        Private Const Seccion As String = "SVED"

        ''' <summary>The document numbers VerificarNumeroDIMYAPP hands over.</summary>
        Public Property ListNumeroDI As New List(Of String)

        ''' <summary>
        ''' Starts the verification program with the numbers, each quoted, as its arguments.
        ''' </summary>
        Public Sub VerificarNumeroDIMYAPP()
            Dim argumentos = String.Join(" ", ListNumeroDI.Select(Function(numero) """" & numero & """"))
            Process.Start(New ProcessStartInfo(LeerClave("RutaProgramaVerificacion"), argumentos))
        End Sub

        ''' <summary>Starts the verification program with no numbers.</summary>
        Public Sub AbrirMyAPP()
            Process.Start(New ProcessStartInfo(LeerClave("RutaProgramaVerificacion")))
        End Sub

        ''' <summary>Opens the user site in the default browser.</summary>
        Public Sub AbirURLUSerSVEDMYAPP()
            Process.Start(New ProcessStartInfo(LeerClave("URLUsuario")) With {.UseShellExecute = True})
        End Sub

        Private Shared Function LeerClave(ByVal clave As String) As String
            Return Configuracion.Configuracion.LeerClavePersonalizada(Seccion, clave)
        End Function

    End Class

End Namespace
