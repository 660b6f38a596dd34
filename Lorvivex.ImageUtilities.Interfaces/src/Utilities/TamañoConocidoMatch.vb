' Holds a TamañoConocido and a Single Similitud as plain settable auto-properties, with no
' constructor or checks.
Imports Lorvivex.ImageUtilities.Configuracion
Imports Lorvivex.ImageUtilities.Interfaces.Operaciones
Imports Lorvivex.ImageUtilities.Interfaces.DataItems

Namespace Utilities

    Public Class TamañoConocidoMatch
        Public Property tamaño As TamañoConocido
        Public Property Similitud As Single
    End Class
End Namespace
