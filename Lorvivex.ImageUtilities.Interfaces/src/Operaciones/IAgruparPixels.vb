' Declares a service that turns a prepared image into a list of pixel groups. Start and end events
' wrap the search, and one event fires per numbered step. Each step event passes the current group
' list, so a listener can inspect intermediate results.
Imports System.Drawing
Imports Lorvivex.ImageUtilities.Interfaces.DataItems

Namespace Operaciones
    Public Interface IAgruparPixels
        Event HallarPuntosInteres_Iniciado(ByVal factorEscala As Single)
        Event HallarPuntosInteres_Terminado(ByVal puntosInteres As List(Of IGrupoPixels))

        Event Paso1Terminado_Agrupacion(ByVal factorEscala As Single, ByVal puntosInteres As List(Of IGrupoPixels))
        Event Paso2Terminado_DescarteContenidosEnOtros(ByVal factorEscala As Single, ByVal puntosInteres As List(Of IGrupoPixels))
        Event Paso3Terminado_DescartePorNumeroMinimoPuntos(ByVal factorEscala As Single, ByVal puntosInteres As List(Of IGrupoPixels))
        Event Paso4Terminado_EliminarPuntosNegrosAndReagrupar(ByVal factorEscala As Single, ByVal puntosInteres As List(Of IGrupoPixels))
        ''' <summary>
        ''' Unlike the four earlier step events, the fifth one carries no scale factor.
        ''' </summary>
        Event Paso5Terminado_Escalar2Original(ByVal puntosInteres As List(Of IGrupoPixels))

        Function HallarPuntosDeInteres(ByVal bmpPreparadoInfo As PreparedImageInfo) As List(Of IGrupoPixels)
        Function HallarPuntosDeInteres(ByVal bmpPreparadoInfo As PreparedImageInfo, ByVal listaRectangulos As List(Of Rectangle)) As List(Of IGrupoPixels)
    End Interface

End Namespace
