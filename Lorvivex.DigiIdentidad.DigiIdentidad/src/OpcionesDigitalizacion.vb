Partial Friend NotInheritable Class OpcionesDigitalizacion
    
End Class
