Imports System.Runtime.CompilerServices

Module RectangleExtensions

    ''' <summary>
    ''' El rectángulo recortado a los límites de otro (por ejemplo, el tamaño de un bitmap).
    ''' </summary>
    <Extension()>
    Public Function AdjustToSize(rect As Rectangle, limites As Rectangle) As Rectangle
        Return Rectangle.Intersect(rect, limites)
    End Function

End Module
