''' <summary>
''' Clase que se encarga de guardar las cordenadas del
''' area a procesar en la imagen
''' </summary>
''' <remarks></remarks>
Public Class ZonaImagen
    ''' <summary>
    ''' All four zero means no zone, and callers then scan the whole image. Any one positive value
    ''' selects the area.
    ''' </summary>
    Public Property Izda As Integer = 0
    Public Property Ancho As Integer = 0
    Public Property Arriba As Integer = 0
    Public Property Alto As Integer = 0
End Class

Public Class ZonaImagenInches
    Public Property Izda As Double = 0
    Public Property Ancho As Double = 0
    Public Property Arriba As Double = 0
    Public Property Alto As Double = 0
End Class
