Partial Public NotInheritable Class OpcionesFormatoSalida


End Class
