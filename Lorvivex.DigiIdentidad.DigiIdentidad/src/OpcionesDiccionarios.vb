Partial Friend NotInheritable Class OpcionesDiccionarios
End Class
