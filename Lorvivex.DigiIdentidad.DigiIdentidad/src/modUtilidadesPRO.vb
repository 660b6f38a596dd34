Imports Lorvivex.DigiIdentidad.Integracion
Imports OrangeLib.Acuses
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports Lorvivex.DigiIdentidad.Utilidades
Imports Lorvivex.DigiIdentidad.Repositorio
Imports Lorvivex.DigiIdentidad.LOPD

Partial Module modUtilidadesPRO

End Module
