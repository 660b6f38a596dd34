Imports Lorvivex.DigiIdentidad.AgenteActualizacion

Module Ejemplo
    Sub Main()
        Dim agente As New ntnActualizador()
        Console.WriteLine("Comprobar versión: " & agente.ComprobarVersion().Texto)
        agente.MostrarFormPrincipal()
    End Sub
End Module
