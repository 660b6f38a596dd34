' Declares a polygon given by integer vertices and edge segments. It supports point containment,
' distance, convexity, area and edge rasterization. ContieneA and DistanceToPoligono compare one
' polygon with another.
Imports System.Collections.Generic
Imports AForge
Imports AForge.Math.Geometry

Namespace Utilities
    Public Interface IPoligono
        ReadOnly Property Vertices() As List(Of IntPoint)
        ReadOnly Property Bordes() As List(Of LineSegment)
        Function PointInPolygon(ByVal point As IntPoint) As Boolean
        Function ContieneA(ByVal poligono As IPoligono) As Boolean
        Function DistanceToPoint(ByVal p As IntPoint) As Double
        Function DistanceToPoligono(ByVal pol As IPoligono) As Double
        Function EsConvexo() As Boolean
        Function Area() As Double
        Function LinesToPixels() As List(Of IntPoint)
    End Interface
End Namespace
