' Declares a group of IntPoint pixels in which only Id and Pixels are settable, every other
' property is read-only, and UpdateAllfromPixels, the only method, takes no arguments. The three
' ...Mm values are Nullable(Of Integer), so callers must check HasValue before reading them.
Imports AForge
Imports Lorvivex.ImageUtilities.Configuracion
Imports System.Drawing

Namespace DataItems

Public Interface IGrupoPixels
    Property Id As Integer
    Property Pixels As List(Of IntPoint)
    ReadOnly Property CentroGravedad As IntPoint
    ReadOnly Property RectanguloContenedor As Drawing.Rectangle
    ReadOnly Property Perimetro As List(Of IntPoint)
    ReadOnly Property ConvexHull As List(Of IntPoint)
    ReadOnly Property EsquinasReferencia As IEsquinas
    ReadOnly Property BordesReferencia As IBordes
    ReadOnly Property AnchuraEstimadaMm As Nullable(Of Integer)
    ReadOnly Property AlturaEstimadaMm As Nullable(Of Integer)
    ReadOnly Property AreaEstimadaMm As Nullable(Of Integer)
    Sub UpdateAllfromPixels()
End Interface

End Namespace
