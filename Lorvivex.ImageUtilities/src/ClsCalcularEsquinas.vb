' Fits a four-sided outline to a cloud of pixel points, starting from four reference corners.
' Points outside the reference outline are sorted into top, bottom, left and right groups
' according to where they lie relative to each reference edge. Each group is then fitted to a line
' by repeatedly pruning outliers, first by the spread of their distances and then by which side of
' the line they fall on. The four fitted lines become corners that are finally forced into a
' rectangle, and if a top or bottom line fails to meet a left or right line, the bounding box of
' the surviving points replaces the fit. The edge fits may run in parallel under the configuration
' flag, events mark the start and end of the distribution, optimisation and per-edge fitting
' stages, and fitting prunes the groups it is given in place.
Option Strict On
Imports System
Imports System.Threading.Tasks

Imports AForge
Imports AForge.Math.Geometry

Imports Lorvivex.ImageUtilities.Configuracion
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces.DataItems
Imports Lorvivex.ImageUtilities.Interfaces.Utilities
Imports Lorvivex.ImageUtilities.Interfaces.Operaciones

Public Class ClsCalcularEsquinas
    Implements ICalcularEsquinas

    ''' <summary>
    ''' Configuration read by the fitting steps: the parallel flag, the std-dev threshold and
    ''' confidence interval, and the iteration cap for forcing a rectangle. It must be set, by the
    ''' constructor or by the property, before any fitting call, because those methods read it
    ''' directly.
    ''' </summary>
    Private _conf As Recortar = Nothing
    Public Property Configuracion() As Recortar Implements ICalcularEsquinas.Configuracion
        Get
            Return _conf
        End Get
        Set(ByVal value As Recortar)
            _conf = value
        End Set
    End Property

    ''' <summary>
    ''' Used only for the final rectangle-forcing step. The other methods create their own
    ''' UtlGeometria locally, so the parallel edge fits do not share this instance.
    ''' </summary>
    Private _utlGeometria As IUtlGeometria = New UtlGeometria()

    Public Sub New(confRecortar As Recortar)
        _conf = confRecortar
    End Sub

    ''' <summary>
    ''' Convenience overload that takes both the points and the reference corners from a single
    ''' group.
    ''' </summary>
    Public Function HallarEsquinas(ByVal itemLayout As IGrupoPixels) As IEsquinas Implements ICalcularEsquinas.HallarEsquinas
        Return HallarEsquinas(itemLayout.Pixels, itemLayout.EsquinasReferencia)
    End Function

    ''' <summary>
    ''' Runs the stages in order: distribute the points by edge, fit each edge, turn the four fitted
    ''' lines into corners, then force those corners into a rectangle. The edge lists inside Bordes
    ''' are pruned by the fitting stage.
    ''' </summary>
    Public Function HallarEsquinas(ByVal puntosInteres As List(Of IntPoint), ByVal EsquinasReferencia As IEsquinas) As IEsquinas Implements ICalcularEsquinas.HallarEsquinas
        Dim Bordes As IPuntosAgrupadosPorBordes

        Bordes = DistribuirPuntos(puntosInteres, EsquinasReferencia)

        Interfaces.ImageUtilitiesFactory.NewBordes(EsquinasReferencia)


        Dim esquinas = Interfaces.ImageUtilitiesFactory.NewEsquinas(OptimizarBordes(Bordes))

        ' The iteration limit from the configuration bounds the rectangle-forcing step applied to
        ' the fitted corners.
        Return _utlGeometria.ForzarToRectanguloMayor(esquinas, _conf.NumMaxIteracionesForzarRectangulo)

    End Function

    ''' <summary>
    ''' Splits the points lying outside the reference outline into four edge groups, and a single
    ''' point can go into several groups. Each group is padded to at least two points before
    ''' returning, which is the minimum OptimizarBorde needs to fit a line.
    ''' </summary>
    Public Function DistribuirPuntos(ByVal puntosInteres As List(Of AForge.IntPoint), ByVal esquinas As IEsquinas) As IPuntosAgrupadosPorBordes Implements ICalcularEsquinas.DistribuirPuntos

        Dim XBordes As IBordes = Interfaces.ImageUtilitiesFactory.NewBordes(esquinas)
        Dim Puntos As New PuntosAgrupadosPorBordes()

        Dim UtlGeometria As IUtlGeometria = New UtlGeometria()
        Dim ptosFrontera = esquinas.ToListClockOrder()

        Dim Poligono As New Poligono(ptosFrontera)
        Dim SituacionPuntoRecta As SituacionPuntoRectaEnum


        Dim lstPtos As List(Of IntPoint) = Nothing

        RaiseEvent DistribuirPuntorPorBordes_Iniciado(Me, puntosInteres, esquinas)

        ' Points the polygon reports as contained are dropped, so only points reported as outside
        ' are classified.
        lstPtos = puntosInteres.Where(New Func(Of IntPoint, Boolean)(Function(punto As IntPoint) Not Poligono.PointInPolygon(punto))).ToList()


        For Each punto In lstPtos

            SituacionPuntoRecta = UtlGeometria.SituacionPuntoRecta(CType(XBordes.BordeSuperior, AForge.Math.Geometry.Line), punto)
            ' Each mask combines bit 1 with one bit per edge (3 = 1|2, 5 = 1|4, 9 = 1|8, 17 =
            ' 1|16). A result carrying bit 1 therefore matches all four tests and puts the point
            ' into every group, while each of the other bits selects a single group.
            If (SituacionPuntoRecta And (3)) <> 0 Then 'Si el punto se encuentra o a la izqda o a la dcha o en el borde superior
                Puntos.PuntosSuperiores.Add(punto)
            End If

            SituacionPuntoRecta = UtlGeometria.SituacionPuntoRecta(CType(XBordes.BordeInferior, AForge.Math.Geometry.Line), punto)
            If (SituacionPuntoRecta And (5)) <> 0 Then 'Si el punto se encuentra o a la izqda o a la dcha o en el borde inferior
                Puntos.PuntosInferiores.Add(punto)
            End If

            SituacionPuntoRecta = UtlGeometria.SituacionPuntoRecta(CType(XBordes.BordeIzquierdo, AForge.Math.Geometry.Line), punto)
            If (SituacionPuntoRecta And (9)) <> 0 Then 'Si el punto se encuentra o a la izqda o a la dcha o en el borde izqdo
                Puntos.PuntosIzqda.Add(punto)
            End If

            SituacionPuntoRecta = UtlGeometria.SituacionPuntoRecta(CType(XBordes.BordeDerecho, AForge.Math.Geometry.Line), punto)
            If (SituacionPuntoRecta And (17)) <> 0 Then 'Si el punto se encuentra o a la izqda o a la dcha o en el borde dcho
                Puntos.PuntosDcha.Add(punto)
            End If

        Next

        ' A group with fewer than two points is padded with the two reference corners of its edge,
        ' skipping any corner already present. An empty group ends with exactly the two corners,
        ' while a group holding one non-corner point ends with three. The top group uses
        ' Esquina21/22, the bottom 11/12, the left 11/21 and the right 12/22.
        If Puntos.PuntosSuperiores.Count < 2 Then
            If Not Puntos.PuntosSuperiores.Contains(esquinas.Esquina21) Then Puntos.PuntosSuperiores.Add(esquinas.Esquina21)
            If Not Puntos.PuntosSuperiores.Contains(esquinas.Esquina22) Then Puntos.PuntosSuperiores.Add(esquinas.Esquina22)
        End If

        If Puntos.PuntosInferiores.Count < 2 Then
            If Not Puntos.PuntosInferiores.Contains(esquinas.Esquina11) Then Puntos.PuntosInferiores.Add(esquinas.Esquina11)
            If Not Puntos.PuntosInferiores.Contains(esquinas.Esquina12) Then Puntos.PuntosInferiores.Add(esquinas.Esquina12)
        End If

        If Puntos.PuntosIzqda.Count < 2 Then
            If Not Puntos.PuntosIzqda.Contains(esquinas.Esquina11) Then Puntos.PuntosIzqda.Add(esquinas.Esquina11)
            If Not Puntos.PuntosIzqda.Contains(esquinas.Esquina21) Then Puntos.PuntosIzqda.Add(esquinas.Esquina21)
        End If

        If Puntos.PuntosDcha.Count < 2 Then
            If Not Puntos.PuntosDcha.Contains(esquinas.Esquina12) Then Puntos.PuntosDcha.Add(esquinas.Esquina12)
            If Not Puntos.PuntosDcha.Contains(esquinas.Esquina22) Then Puntos.PuntosDcha.Add(esquinas.Esquina22)
        End If

        RaiseEvent DistribuirPuntosPorBordes_Terminado(Me, puntosInteres, esquinas, Puntos)

        Return Puntos

    End Function

    ''' <summary>
    ''' Fits each edge group to a segment, then checks that every top or bottom line meets every
    ''' left or right line. If any pair is identical or has no intersection, the fitted edges are
    ''' discarded and replaced by the axis-aligned bounding box of the surviving points.
    ''' </summary>
    Public Function OptimizarBordes(ByVal puntosBordes As IPuntosAgrupadosPorBordes) As IBordes Implements ICalcularEsquinas.OptimizarBordes

        Dim BordesOpt As IBordes = Interfaces.ImageUtilitiesFactory.NewBordes()
        Dim essEsquinas As IEsquinas

        RaiseEvent OptimizarBordes_Iniciado(Me, puntosBordes)

        ' In parallel mode the four fits may run on separate threads. Each fit writes a different
        ' edge property and prunes its own list, but the per-edge events are then raised from
        ' worker threads, so their handlers may run concurrently.
        If _conf.Paralelo Then
            Parallel.Invoke(
                Sub() BordesOpt.BordeSuperior = OptimizarBorde(puntosBordes.PuntosSuperiores, SituacionPuntoRectaEnum.PuntoEncimaRecta),
                Sub() BordesOpt.BordeInferior = OptimizarBorde(puntosBordes.PuntosInferiores, SituacionPuntoRectaEnum.PuntoDebajorecta),
                Sub() BordesOpt.BordeIzquierdo = OptimizarBorde(puntosBordes.PuntosIzqda, SituacionPuntoRectaEnum.PuntoIzquierdaRecta),
                Sub() BordesOpt.BordeDerecho = OptimizarBorde(puntosBordes.PuntosDcha, SituacionPuntoRectaEnum.PuntoDerechaRecta)
            )
        Else
            BordesOpt.BordeSuperior = OptimizarBorde(puntosBordes.PuntosSuperiores, SituacionPuntoRectaEnum.PuntoEncimaRecta)
            BordesOpt.BordeInferior = OptimizarBorde(puntosBordes.PuntosInferiores, SituacionPuntoRectaEnum.PuntoDebajorecta)
            BordesOpt.BordeIzquierdo = OptimizarBorde(puntosBordes.PuntosIzqda, SituacionPuntoRectaEnum.PuntoIzquierdaRecta)
            BordesOpt.BordeDerecho = OptimizarBorde(puntosBordes.PuntosDcha, SituacionPuntoRectaEnum.PuntoDerechaRecta)
        End If

        'Verificar que hay intersección entre los bordes
        Dim sup As Line = CType(BordesOpt.BordeSuperior, Line)
        Dim inf As Line = CType(BordesOpt.BordeInferior, Line)
        Dim izq As Line = CType(BordesOpt.BordeIzquierdo, Line)
        Dim dcha As Line = CType(BordesOpt.BordeDerecho, Line)
        Dim sinInterseccion As Boolean = False
        ' Equality is tested first and OrElse short-circuits, so identical lines never reach
        ' GetIntersectionWith. A result without a value means the two lines have no intersection.
        If (sup = izq OrElse Not sup.GetIntersectionWith(izq).HasValue) Then
            sinInterseccion = True
        Else
            If (sup = dcha OrElse Not sup.GetIntersectionWith(dcha).HasValue) Then
                sinInterseccion = True
            Else

                If (inf = izq OrElse Not inf.GetIntersectionWith(izq).HasValue) Then
                    sinInterseccion = True
                Else
                    If (inf = dcha OrElse Not inf.GetIntersectionWith(dcha).HasValue) Then
                        sinInterseccion = True
                    End If
                End If
            End If
        End If
        If sinInterseccion Then
            ' Union removes duplicates across the groups. The groups have already been pruned by
            ' OptimizarBorde, so only points kept by the fits shape the box. For example, points
            ' (2,3), (10,1) and (5,8) give corners 11=(2,1), 12=(10,1), 21=(2,8) and 22=(10,8).
            Dim conjuntoPtos = puntosBordes.PuntosSuperiores.Union(puntosBordes.PuntosIzqda).Union(puntosBordes.PuntosDcha).Union(puntosBordes.PuntosInferiores)
            Dim esqSupIzda As New IntPoint()
            Dim esqInfDcha As New IntPoint()

            AForge.Math.Geometry.PointsCloud.GetBoundingRectangle(conjuntoPtos, esqSupIzda, esqInfDcha)
            essEsquinas = Interfaces.ImageUtilitiesFactory.NewEsquinas()
            essEsquinas.Esquina11 = esqSupIzda
            essEsquinas.Esquina12 = New IntPoint(esqInfDcha.X, esqSupIzda.Y)
            essEsquinas.Esquina21 = New IntPoint(esqSupIzda.X, esqInfDcha.Y)
            essEsquinas.Esquina22 = New IntPoint(esqInfDcha.X, esqInfDcha.Y)
            BordesOpt = Interfaces.ImageUtilitiesFactory.NewBordes(essEsquinas)
        End If

        RaiseEvent OptimizarBordes_Terminado(Me, puntosBordes, BordesOpt)

        Return BordesOpt

    End Function

    ''' <summary>
    ''' Fits a segment to one edge group by refitting repeatedly. Each pass drops points outside the
    ''' std-dev band or, if none fall outside it, points on the rejected side of the current line.
    ''' This continues until the distance spread falls below UmbralStdDev or nothing more can be
    ''' removed. Every pass that continues strictly shrinks the set, so the loop always ends, and
    ''' the caller's list is pruned to the surviving points.
    ''' </summary>
    Public Function OptimizarBorde(ByVal puntos As List(Of IntPoint), ByVal criterioRechazoPuntos As SituacionPuntoRectaEnum) As LineSegment Implements ICalcularEsquinas.OptimizarBorde
        Dim UtlGeometria As IUtlGeometria
        Dim cjto As List(Of IntPoint) = Nothing

        Dim numPtosMinimo As Short = 2 '2 Para que calcule bien la distancia a la recta que pasa por los dos puntos
        Dim iteraciones As Integer = 0
        Dim rectaProvisional As LineSegment = Nothing
        Dim rectaEstandar As Line = Nothing

        Dim situacionCentroRecta As Boolean

        Dim distancias() As Single
        Dim dDistancias As Dictionary(Of IntPoint, Single)

        Dim mediaCjto As Single
        Dim stDevCjto As Single

        Dim result As LineSegment = Nothing
        Dim cjtoFiltradoStdDev As List(Of IntPoint)

        Dim iterar As Boolean = True

        RaiseEvent OptimizarBorde_Iniciado(Me, puntos, criterioRechazoPuntos)

        UtlGeometria = New UtlGeometria()
        ' A distinct copy is needed because CalcularDistancias keys a dictionary by point, which
        ' cannot take duplicates. It also leaves the caller's list untouched until the end.
        cjto = puntos.Distinct().ToList()

        ' Checks run in this order, so a value with PuntoEncimaRecta set yields True even if other flags
        ' are also set. Values with none of the four flags also yield True.
        If (criterioRechazoPuntos And SituacionPuntoRectaEnum.PuntoEncimaRecta) = SituacionPuntoRectaEnum.PuntoEncimaRecta Then
            situacionCentroRecta = True

        ElseIf (criterioRechazoPuntos And SituacionPuntoRectaEnum.PuntoDebajorecta) = SituacionPuntoRectaEnum.PuntoDebajorecta Then
            situacionCentroRecta = True

        ElseIf (criterioRechazoPuntos And SituacionPuntoRectaEnum.PuntoDerechaRecta) = SituacionPuntoRectaEnum.PuntoDerechaRecta Then
            situacionCentroRecta = False

        ElseIf (criterioRechazoPuntos And SituacionPuntoRectaEnum.PuntoIzquierdaRecta) = SituacionPuntoRectaEnum.PuntoIzquierdaRecta Then
            situacionCentroRecta = False
        Else
            situacionCentroRecta = True
        End If

        While True

            ' With fewer than two distinct points no line can be fitted. If this happens before
            ' the first pass, result stays Nothing.
            If cjto.Count < numPtosMinimo Then Exit While

            iteraciones += 1
            'Calcular un segmento de borde lo más centrado posible
            rectaProvisional = UtlGeometria.CalcularSegmentoMedio(cjto, situacionCentroRecta)

            ' The unextended segment is kept as an infinite line for the distance and side tests;
            ' only the extended segment is returned.
            rectaEstandar = CType(rectaProvisional, Line)

            rectaProvisional = UtlGeometria.ExtenderSegmento(cjto, rectaProvisional)

            ' iterar is False only on the pass right after a std-dev prune. The iteration event is
            ' therefore skipped on those passes and fires on the first pass and after side-based
            ' pruning.
            If iterar Then
                RaiseEvent OptimizarBorde_IteracionIniciada(Me, iteraciones, cjto, criterioRechazoPuntos, rectaProvisional)
            End If

            iterar = True

            'Calcular las distancias de cada punto a la recta
            dDistancias = Nothing
            distancias = Nothing
            CalcularDistancias(cjto, rectaEstandar, dDistancias, distancias)

            Dim Estadist As IUtlEstadist = New ClsUtlEstadist()

            mediaCjto = Estadist.Media(distancias)
            stDevCjto = Estadist.StdDev(distancias, mediaCjto)

            ' result is updated before the threshold test, so the returned segment always comes
            ' from the last fitted set.
            result = rectaProvisional
            If stDevCjto < _conf.UmbralStdDev Then
                Exit While
            End If

            cjtoFiltradoStdDev = DescartarPuntosPorStdDev(dDistancias, mediaCjto, stDevCjto)

            ' A std-dev prune that removed anything takes precedence; the side filter runs only
            ' when every point fell inside the band.
            If cjto.Count <> cjtoFiltradoStdDev.Count Then
                cjto = cjtoFiltradoStdDev
                iterar = False
            Else
                Dim cjtoFiltradoSituacion = New List(Of IntPoint)()
                For Each pto As IntPoint In cjto
                    ' A point is dropped only when its situation contains every bit of the
                    ' criterion. For example, when fitting with PuntoEncimaRecta, points whose
                    ' situation includes that flag are removed.
                    If (UtlGeometria.SituacionPuntoRecta(rectaEstandar, pto) And criterioRechazoPuntos) <> criterioRechazoPuntos Then
                        cjtoFiltradoSituacion.Add(pto)
                    End If
                Next
                ' If neither filter removed a point, the fit cannot change, so the loop stops with
                ' the current result.
                If cjtoFiltradoSituacion.Count = cjto.Count Then Exit While
                cjto = cjtoFiltradoSituacion
            End If

        End While

        ' Only values still in the final set are kept in the caller's list, and all duplicates of
        ' a surviving value stay. If the set fell below two points, the list ends with at most one
        ' distinct value.
        puntos.RemoveAll(Function(f) Not cjto.Contains(f))

        RaiseEvent OptimizarBorde_Terminado(Me, puntos, criterioRechazoPuntos, result)

        Return result

    End Function


#Region "Private Methods"

    ''' <summary>
    ''' Keeps a point if its distance lies within mean ± i·devEst for some i from 1 to
    ''' IntervaloConfianzaStdDev. Because the bands nest, this is the same as testing the widest
    ''' band. For example, mean 2, devEst 1 and interval 2 keep a distance of 3.5 (band 0 to 4) and
    ''' drop 4.5, while an interval below 1 keeps nothing.
    ''' </summary>
    Private Function DescartarPuntosPorStdDev(ByVal dDistancias As Dictionary(Of IntPoint, Single), ByVal mediaDistancias As Single,
                                              ByVal devEst As Single) As List(Of IntPoint)
        Dim ic As Integer = _conf.IntervaloConfianzaStdDev
        Dim r = New List(Of IntPoint)()

        For Each kvp As KeyValuePair(Of IntPoint, Single) In dDistancias
            Dim pto As IntPoint = kvp.Key
            Dim dist As Single = kvp.Value

            For i As Integer = 1 To ic
                Dim limInf = mediaDistancias - (i * devEst)
                Dim limSup = mediaDistancias + (i * devEst)
                If limInf <= dist And limSup >= dist Then
                    r.Add(pto)
                    Exit For
                End If

            Next
        Next
        Return r

    End Function

    ''' <summary>
    ''' Fills both outputs from scratch: a point-to-distance map used for pruning, and an array of
    ''' the same values used for the statistics. cjto must hold distinct points, or Add throws.
    ''' </summary>
    Private Sub CalcularDistancias(ByVal cjto As List(Of IntPoint), ByVal rectaProvisional As AForge.Math.Geometry.Line, ByRef dDistancias As Dictionary(Of IntPoint, Single), ByRef distancias As Single())

        'Calcular las distancias de cada punto a la recta
        dDistancias = New Dictionary(Of IntPoint, Single)()
        For Each pto As IntPoint In cjto
            dDistancias.Add(pto, rectaProvisional.DistanceToPoint(CType(pto, AForge.Point)))
        Next

        distancias = dDistancias.Select(Function(kvp) kvp.Value).ToArray()

    End Sub

    ''' <summary>
    ''' Returns every corner tied for the greatest distance from the center of gravity of
    ''' puntosInteres, converted to integer coordinates. An empty corner list makes Max throw, and a
    ''' repeated corner makes Add throw.
    ''' </summary>
    Private Function SeleccionarEsquinasParaEliminar(ByVal esquinas As List(Of IntPoint), ByVal puntosInteres As List(Of IntPoint)) As List(Of IntPoint)

        Dim resultado As Dictionary(Of IntPoint, Single) = New Dictionary(Of IntPoint, Single)()
        Dim UtlRaster As IUtlRaster = New UtlRaster()
        Dim centroMasaObjeto As AForge.IntPoint = CType(AForge.Math.Geometry.PointsCloud.GetCenterOfGravity(puntosInteres), AForge.IntPoint)

        Dim maxDist As Single

        For Each punto In esquinas.ToList()

            Dim distCentroMasaObjeto As Single = punto.DistanceTo(centroMasaObjeto)
            resultado.Add(punto, distCentroMasaObjeto)
        Next

        maxDist = resultado.Max(Function(kvp As KeyValuePair(Of IntPoint, Single)) kvp.Value)

        Return resultado.Where(Function(kvp) kvp.Value = maxDist).Select(Function(kvp) kvp.Key).ToList()

    End Function
#End Region

    Public Event HallarPuntosInteres_Iniciado(ByVal sender As ICalcularEsquinas) Implements Interfaces.Operaciones.ICalcularEsquinas.HallarPuntosInteres_Iniciado
    Public Event HallarPuntosInteres_Terminado(ByVal sender As ICalcularEsquinas, ByVal listaPuntos As List(Of IntPoint)) Implements Interfaces.Operaciones.ICalcularEsquinas.HallarPuntosInteres_Terminado

    Public Event DistribuirPuntorPorBordes_Iniciado(ByVal sender As ICalcularEsquinas, ByVal puntosInteres As List(Of IntPoint),
                                                    ByVal esquinasReferencia As IEsquinas) Implements Interfaces.Operaciones.ICalcularEsquinas.DistribuirPuntorPorBordes_Iniciado

    Public Event DistribuirPuntosPorBordes_Terminado(ByVal sender As ICalcularEsquinas, ByVal puntosInteres As List(Of IntPoint), ByVal esquinasReferencia As IEsquinas,
                                                     ByVal puntosBordes As IPuntosAgrupadosPorBordes) Implements Interfaces.Operaciones.ICalcularEsquinas.DistribuirPuntosPorBordes_Terminado

    Public Event OptimizarBordes_Iniciado(ByVal sender As ICalcularEsquinas, ByVal puntosOrdenados As IPuntosAgrupadosPorBordes) Implements Interfaces.Operaciones.ICalcularEsquinas.OptimizarBordes_Iniciado


    Public Event OptimizarBorde_Iniciado(ByVal sender As ICalcularEsquinas, ByVal puntos As List(Of IntPoint),
                                         ByVal criterioRechazoPuntos As Interfaces.Utilities.SituacionPuntoRectaEnum) Implements Interfaces.Operaciones.ICalcularEsquinas.OptimizarBorde_Iniciado


    ''' <summary>
    ''' Raised with the extended segment of the pass and the set it was fitted to, but not on passes
    ''' that follow a std-dev prune.
    ''' </summary>
    Public Event OptimizarBorde_IteracionIniciada(ByVal sender As ICalcularEsquinas, ByVal iteraciones As Integer, ByVal puntos As List(Of IntPoint),
                                                  ByVal criterioRechazoPuntos As SituacionPuntoRectaEnum,
                                                  ByVal rectaProvisional As AForge.Math.Geometry.LineSegment) Implements Interfaces.Operaciones.ICalcularEsquinas.OptimizarBorde_IteracionIniciada


    ''' <summary>
    ''' puntos here is the caller's list after pruning, and rectaOptimizada is Nothing when no pass
    ''' ran.
    ''' </summary>
    Public Event OptimizarBorde_Terminado(ByVal sender As ICalcularEsquinas, ByVal puntos As List(Of IntPoint),
                                          ByVal criterioRechazoPuntos As SituacionPuntoRectaEnum, ByVal rectaOptimizada As AForge.Math.Geometry.LineSegment) Implements Interfaces.Operaciones.ICalcularEsquinas.OptimizarBorde_Terminado


    Public Event OptimizarBordes_Terminado(ByVal sender As ICalcularEsquinas, ByVal puntosBordes As IPuntosAgrupadosPorBordes, ByVal bordesOptimizados As IBordes) Implements Interfaces.Operaciones.ICalcularEsquinas.OptimizarBordes_Terminado


End Class
