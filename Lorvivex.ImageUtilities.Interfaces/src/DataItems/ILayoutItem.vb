' Declares a record whose members are all settable: pixel lists, centre, rectangle, IEsquinas,
' IBordes, the Single AnguloRotarClockWise and an Ok flag. IDividir returns lists of it and takes
' such lists back in ExtraerImagenes.
Imports Lorvivex.ImageUtilities.Configuracion
Imports AForge
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging


Namespace DataItems
Public Interface ILayoutItem

    Property Id As Integer
    Property Pixels As List(Of IntPoint)
    Property CentroGravedad As IntPoint
    Property Perimetro As List(Of IntPoint)
    Property ConvexHull As List(Of IntPoint)
    Property RectanguloContenedor As Drawing.Rectangle
    Property Esquinas As IEsquinas
    Property Bordes As IBordes
    Property AnguloRotarClockWise As Single
    Property Ok As Boolean


End Interface
End Namespace
