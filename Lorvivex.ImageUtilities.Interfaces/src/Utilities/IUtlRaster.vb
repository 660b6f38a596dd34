' Declares raster helpers that turn shapes into lists of integer pixel points and paint them with
' GDI+ Graphics. Lines are given by two endpoints. Circumferences, circles, upper semicircles,
' rings with inner and outer radius, and rectangles are given by a centre and a radius. The
' ExcluirOutOfBounds variants take an extra containing rectangle. The PosicionarRectanguloEnPunto
' family builds a Rectangle around a point relative to a containing one. ApplyOffset shifts a
' point list by x and y.
Imports System.Collections.Generic
Imports System.Drawing
Imports AForge

Namespace Utilities

    Public Interface IUtlRaster
        Sub PaintCircurference(ByVal p As IntPoint, ByVal radio As Int32, ByVal g As Graphics, ByVal pen As Pen)
        Sub PaintCircle(ByVal p As IntPoint, ByVal radio As Int32, ByVal g As Graphics, ByVal pen As Pen)
        Sub PaintFromPoints(ByVal g As Graphics, ByVal puntos As List(Of IntPoint))
        Function RasterLine(ByVal startPoint As IntPoint, ByVal endPoint As IntPoint) As List(Of IntPoint)
        ''' <summary>
        ''' Coordinate form of RasterLine; the IntPoint overload takes the same two endpoints packed
        ''' as points.
        ''' </summary>
        Function RasterLine(ByVal x0 As Int32, ByVal y0 As Int32, ByVal x1 As Int32, ByVal y1 As Int32) As List(Of IntPoint)
        Function RasterCircurferencia(ByVal x0 As Int32, ByVal y0 As Int32, ByVal radius As Int32) As List(Of IntPoint)
        Function RasterCirculo(ByVal x0 As Int32, ByVal y0 As Int32, ByVal radius As Int32) As List(Of IntPoint)
        Function ApplyOffset(ByVal lista As List(Of IntPoint), ByVal xOffset As Int32, ByVal yOffSet As Int32) As List(Of IntPoint)
        Function RasterSemicirculoSuperior(ByVal x0 As Int32, ByVal y0 As Int32, ByVal radius As Int32) As List(Of IntPoint)
        Function RasterSemicirculoSuperiorExcluirOutOfBounds(ByVal x0 As Int32, ByVal y0 As Int32, ByVal radius As Int32, ByVal rectanguloContenedor As Rectangle) As List(Of IntPoint)
        Function RasterAnillo(ByVal x0 As Int32, ByVal y0 As Int32, ByVal radioInterior As Int32, ByVal radioExterior As Int32) As List(Of IntPoint)
        Function RasterAnilloExcluirOutOfBounds(ByVal x0 As Int32, ByVal y0 As Int32, ByVal radioInterior As Int32, ByVal radioExterior As Int32, ByVal rectanguloContenedor As Rectangle) As List(Of IntPoint)
        Function RasterRectangle(ByVal p As IntPoint, ByVal radio As Int32) As List(Of IntPoint)
        Function RasterRectangleAreaPoints(ByVal p As IntPoint, ByVal radio As Int32) As List(Of IntPoint)
        Function PosicionarRectanguloEnPunto(ByVal p As IntPoint, ByVal radio As Int32, ByVal rectanguloContenedor As Rectangle) As Rectangle
        Function PosicionarRectanguloEnPunto(ByVal x As Int32, ByVal y As Int32, ByVal radio As Int32, ByVal rectanguloContenedor As Rectangle) As Rectangle
        ''' <summary>
        ''' Takes tamCuadrado where its sibling overloads take radio.
        ''' </summary>
        Function PosicionarRectanguloEnPuntoNoCheck(ByVal p As IntPoint, ByVal tamCuadrado As Int32, ByVal rectanguloContenedor As Rectangle) As Rectangle
    End Interface
End Namespace
