' Stand-in for the outside document-verification program that the main program starts with the
' numbers of the documents it read (Lorvivex.DigiIdentidad.Integracion.SVED.Nexo.ValidarFoxIdNexo,
' setting RutaProgramaVerificacion of section SVED in Config.xml). The real service cannot be had:
' this program verifies nothing; it records each number it receives, with the time, in
' verificaciones.txt beside itself and lists them. usuario.html stands in for the user site
' (setting URLUsuario).
'   mono VerificadorSVED.exe <número> [<número> ...]
Module Verificador

    Function Main(ByVal argumentos As String()) As Integer
        Dim registro = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "verificaciones.txt")
        If argumentos.Length = 0 Then
            Console.WriteLine("Sin números de documento. Registro: " & registro)
            Return 0
        End If
        Using escritor As New StreamWriter(registro, True)
            For Each numero In argumentos
                escritor.WriteLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & numero)
                Console.WriteLine("Recibido: " & numero)
            Next
        End Using
        Return 0
    End Function

End Module
