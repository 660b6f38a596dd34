' Declares plane-geometry helpers over AForge Line, LineSegment and IntPoint. They build
' perpendicular and parallel lines through a point, classify a point against a line, and fit a
' mean line or segment to a point set. They also run farthest-point searches and compute the
' perimeter, convex hull and bounding Rectangle of a pixel list. Two helpers force an IEsquinas
' toward a larger or smaller rectangle within an iteration cap.
Imports System.Collections.Generic
Imports AForge
Imports AForge.Math.Geometry
Imports System.Drawing
Imports Lorvivex.ImageUtilities.Interfaces.DataItems

Namespace Utilities
    Public Interface IUtlGeometria
        Function RectaPerpendicularPorUnPunto(ByVal r As Line, ByVal p As IntPoint) As Line
        Function RectaParalelaPorUnPunto(ByVal r As Line, ByVal p As IntPoint) As Line

        ''' <summary>
        ''' Returns a SituacionPuntoRectaEnum, the same type ICalcularEsquinas.OptimizarBorde takes
        ''' as its rejection criterion.
        ''' </summary>
        Function SituacionPuntoRecta(ByVal recta As Line, ByVal punto As IntPoint) As SituacionPuntoRectaEnum
        Function CalcularSegmentoMedio(ByVal puntos As List(Of IntPoint), ByVal bDividirHorizontal As Boolean) As LineSegment
        Function ExtenderSegmento(ByVal puntos As List(Of IntPoint), ByVal segmento As LineSegment) As LineSegment
        Function CalcularRectaMedia(ByVal puntos As List(Of IntPoint), ByVal bDividirHorizontal As Boolean) As Line

        Function PuntoMasLejano(ByVal puntos As List(Of IntPoint), ByVal punto As IntPoint) As IntPoint
        ''' <summary>
        ''' The PuntoMasLejano overloads take one, two or three reference points.
        ''' </summary>
        Function PuntoMasLejano(ByVal puntos As List(Of IntPoint), ByVal punto1 As IntPoint, ByVal punto2 As IntPoint) As IntPoint
        Function PuntoMasLejano(ByVal puntos As List(Of IntPoint), ByVal punto1 As IntPoint, ByVal punto2 As IntPoint, ByVal punto3 As IntPoint) As IntPoint
        Function PuntosMasLejanos(ByVal puntos As List(Of IntPoint)) As List(Of IntPoint)

        Function ObtenerPerimetro(ByVal listaPixels As List(Of IntPoint)) As List(Of IntPoint)
        Function ObtenerConvexHull(ByVal listaPixels As List(Of IntPoint)) As List(Of IntPoint)
        Function ObtenerRectanguloContenedor(ByVal listaPixels As List(Of IntPoint)) As Rectangle

        Function ForzarToRectanguloMayor(ByVal esquinasOptimizadas As IEsquinas, ByVal NumMaxIteraciones As Int32) As IEsquinas
        Function ForzarToRectanguloMenor(ByVal esquinasOptimizadas As IEsquinas, ByVal NumMaxIteraciones As Int32) As IEsquinas
    End Interface


End Namespace
