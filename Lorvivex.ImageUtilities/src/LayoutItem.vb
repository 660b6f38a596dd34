Imports AForge
Imports Lorvivex.ImageUtilities.Interfaces.DataItems

''' <summary>
''' Un objeto hallado en la página tal como lo devuelve ObtenerInfoImagen: los datos de su grupo
''' de pixels más las esquinas, bordes y ángulo calculados para extraerlo.
''' </summary>
Public Class LayoutItem
    Implements ILayoutItem

    Public Property Id As Integer Implements ILayoutItem.Id
    Public Property Pixels As List(Of IntPoint) Implements ILayoutItem.Pixels
    Public Property CentroGravedad As IntPoint Implements ILayoutItem.CentroGravedad
    Public Property Perimetro As List(Of IntPoint) Implements ILayoutItem.Perimetro
    Public Property ConvexHull As List(Of IntPoint) Implements ILayoutItem.ConvexHull
    Public Property RectanguloContenedor As Rectangle Implements ILayoutItem.RectanguloContenedor
    Public Property Esquinas As IEsquinas Implements ILayoutItem.Esquinas
    Public Property Bordes As IBordes Implements ILayoutItem.Bordes
    Public Property AnguloRotarClockWise As Single Implements ILayoutItem.AnguloRotarClockWise
    Public Property Ok As Boolean Implements ILayoutItem.Ok

End Class
