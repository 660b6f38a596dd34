Imports Lorvivex.DigiIdentidad.Integracion
Imports Lorvivex.DigiIdentidad.Repositorio
Partial Public Module modUtilidades

End Module
