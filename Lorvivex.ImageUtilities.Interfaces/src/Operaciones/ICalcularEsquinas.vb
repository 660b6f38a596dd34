' Declares a corner-finding service whose stages chain through their signatures. DistribuirPuntos
' splits a point list into an IPuntosAgrupadosPorBordes using reference corners. OptimizarBordes
' turns that grouping into an IBordes. OptimizarBorde fits one LineSegment to a point list, given
' a SituacionPuntoRectaEnum rejection criterion. Paired Iniciado and Terminado events surround
' each stage, and every event passes the sender, so one handler can serve several instances.
Imports System.Collections.Generic
Imports Lorvivex.ImageUtilities.Interfaces.DataItems
Imports Lorvivex.ImageUtilities.Interfaces.Utilities
Imports Lorvivex.ImageUtilities.Configuracion
Imports AForge
Imports AForge.Math.Geometry

Namespace Operaciones

    Public Interface ICalcularEsquinas
        Event HallarPuntosInteres_Iniciado(ByVal sender As ICalcularEsquinas)
        Event HallarPuntosInteres_Terminado(ByVal sender As ICalcularEsquinas, ByVal listaPuntos As List(Of IntPoint))

        Event DistribuirPuntorPorBordes_Iniciado(ByVal sender As ICalcularEsquinas, ByVal puntosInteres As List(Of IntPoint), ByVal esquinas As IEsquinas)
        Event DistribuirPuntosPorBordes_Terminado(ByVal sender As ICalcularEsquinas, ByVal puntosInteres As List(Of IntPoint), ByVal esquinas As IEsquinas, ByVal puntosPorBordes As IPuntosAgrupadosPorBordes)

        Event OptimizarBordes_Iniciado(ByVal sender As ICalcularEsquinas, ByVal puntosPorBordes As IPuntosAgrupadosPorBordes)
        Event OptimizarBorde_Iniciado(ByVal sender As ICalcularEsquinas, ByVal puntos As List(Of IntPoint), ByVal criterioRechazoPuntos As SituacionPuntoRectaEnum)
        ''' <summary>
        ''' Raised once per iteration of a single-border fit, with the iteration number and the
        ''' provisional segment, so a listener can follow the segment at each pass.
        ''' </summary>
        Event OptimizarBorde_IteracionIniciada(ByVal sender As ICalcularEsquinas, ByVal numIteracion As Int32, ByVal puntos As List(Of IntPoint), ByVal criterioRechazoPuntos As SituacionPuntoRectaEnum, ByVal segmentoProvisional As LineSegment)
        Event OptimizarBorde_Terminado(ByVal sender As ICalcularEsquinas, ByVal puntos As List(Of IntPoint), ByVal criterioRechazoPuntos As SituacionPuntoRectaEnum, ByVal bordeObtenido As LineSegment)
        Event OptimizarBordes_Terminado(ByVal sender As ICalcularEsquinas, ByVal puntosPorBordes As IPuntosAgrupadosPorBordes, ByVal bordesObtenidos As IBordes)

        Function HallarEsquinas(ByVal itemLayout As IGrupoPixels) As IEsquinas
        ''' <summary>
        ''' This overload works from a raw point list plus reference corners instead of from a pixel
        ''' group.
        ''' </summary>
        Function HallarEsquinas(ByVal puntosInteres As List(Of IntPoint), ByVal esquinasReferencia As IEsquinas) As IEsquinas

        Function DistribuirPuntos(ByVal puntosInteres As List(Of IntPoint), ByVal esquinas As IEsquinas) As IPuntosAgrupadosPorBordes
        Function OptimizarBordes(ByVal puntosBordes As IPuntosAgrupadosPorBordes) As IBordes
        Function OptimizarBorde(ByVal puntos As List(Of IntPoint), ByVal criterioRechazoPuntos As SituacionPuntoRectaEnum) As LineSegment

        ''' <summary>
        ''' Uses the same Recortar settings type that IExtraerEnderezar exposes through its own
        ''' Configuracion property.
        ''' </summary>
        Property Configuracion() As Recortar

    End Interface
End Namespace
