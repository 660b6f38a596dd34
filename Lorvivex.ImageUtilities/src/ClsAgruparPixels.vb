' Finds regions of interest in a prepared, rescaled bitmap by clustering its non-white pixels into
' groups and mapping those groups back to input-image coordinates. The automatic entry point runs
' a fixed pipeline: proximity labelling, a size filter, merging of groups whose hulls contain one
' another, optional absorption of small or partial groups into their nearest neighbour, a
' pixel-count filter and rescaling. The other entry point builds one group per caller-supplied
' rectangle and only rescales. Stages replace or edit the shared result list, and events report it
' between stages.
Imports System.Drawing
Imports System.Drawing.Imaging

Imports Lorvivex.ImageUtilities.Interfaces.Operaciones

Imports Lorvivex.ImageUtilities.Configuracion
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces.DataItems
Imports Lorvivex.ImageUtilities.Interfaces.Utilities

Imports AForge
Imports AForge.Math
Imports AForge.Math.Geometry
Imports AForge.Imaging
Imports System.Collections.Concurrent


Public Class ClsAgruparPixels
    Implements IAgruparPixels

    ''' <summary>
    ''' Every distance, threshold and the AgruparPequeños switch comes from its HallarPuntosInteres
    ''' section.
    ''' </summary>
    Private _conf As Config = Nothing

    ''' <summary>
    ''' These helpers are created by the factory once per instance and reused by every call;
    ''' _utlRaster supplies circular neighbourhood offsets and _utlGeometria the hull and
    ''' bounding-box operations.
    ''' </summary>
    Private _utlRaster As IUtlRaster = ImageUtilitiesFactory.NewUtlRaster
    Private _utlPixels As IUtlPixels = ImageUtilitiesFactory.NewUtlPixels
    Private _utlGeometria As IUtlGeometria = ImageUtilitiesFactory.NewUtlGeometria


    ''' <summary>
    ''' A Nothing config is accepted here but makes the first HallarPuntosDeInteres call throw
    ''' NullReferenceException when it reads _conf.HallarPuntosInteres.
    ''' </summary>
    Public Sub New(conf As Config)
        _conf = conf
    End Sub

    Public Function HallarPuntosDeInteres(bmpPreparadoInfo As PreparedImageInfo) As List(Of IGrupoPixels) Implements IAgruparPixels.HallarPuntosDeInteres
        Dim result As List(Of IGrupoPixels) = Nothing

        ' Converts the configured input-image separation to prepared-image pixels and floors it,
        ' e.g. 10 px at factor 0.25 gives 2.5, floored to 2, then raised to the configured minimum
        ' if that is larger.
        Dim distPixels As Integer = Int(_conf.HallarPuntosInteres.SeparacionPixelsBmpEntrada * bmpPreparadoInfo.FactorEscala)
        If distPixels < _conf.HallarPuntosInteres.SeparacionMinimaPixelsBmpPreparado Then distPixels = _conf.HallarPuntosInteres.SeparacionMinimaPixelsBmpPreparado

        ' The resolution drives both the known-sizes helper and the centimetre-to-pixel conversion
        ' in AgruparPequeños, so wrong resolution metadata skews every size comparison.
        Dim dpi As Integer = CInt(bmpPreparadoInfo.Bitmap.HorizontalResolution)

        RaiseEvent HallarPuntosInteres_Iniciado(bmpPreparadoInfo.FactorEscala)

        Dim utlTamConocidos = ImageUtilitiesFactory.NewUtlTamañosConocidos(dpi, _conf)
        Dim binBmpPreparado As IBinaryBitmap = ImageUtilitiesFactory.NewBinaryBitmap(bmpPreparadoInfo.Bitmap, 1)
        result = AgruparColoreando(utlTamConocidos, binBmpPreparado, distPixels)
        RaiseEvent Paso1Terminado_Agrupacion(bmpPreparadoInfo.FactorEscala, result)

        ' The size filter raises Paso2Terminado_DescarteContenidosEnOtros itself, so handlers get
        ' that event from inside it, again here, and after each containment merge.
        DescartarPuntosNegros(bmpPreparadoInfo.FactorEscala, result)
        RaiseEvent Paso2Terminado_DescarteContenidosEnOtros(bmpPreparadoInfo.FactorEscala, result)

        CombinarGruposContenidosEnOtros(result)
        RaiseEvent Paso2Terminado_DescarteContenidosEnOtros(bmpPreparadoInfo.FactorEscala, result)

        If _conf.HallarPuntosInteres.AgruparPequeños Then
            Dim numGrupos As Integer
            ' Each AgruparPequeños call rebuilds its marks, so groups that grew in one pass are
            ' examined again; the loop stops on the first pass that removes no group, and since
            ' the count never grows it always ends.
            Do
                numGrupos = result.Count
                AgruparPequeños(result, dpi, utlTamConocidos)
            Loop While numGrupos <> result.Count
            CombinarGruposContenidosEnOtros(result)
            RaiseEvent Paso2Terminado_DescarteContenidosEnOtros(bmpPreparadoInfo.FactorEscala, result)
        End If

        ' Filtering by pixel count happens at prepared scale, before the points are multiplied
        ' back up.
        DescartarGruposPorUmbralNumeroPuntos(result, bmpPreparadoInfo.FactorEscala)
        RaiseEvent Paso3Terminado_DescartePorNumeroMinimoPuntos(bmpPreparadoInfo.FactorEscala, result)

        ' The returned groups are new objects at input-image scale, not the prepared-scale objects
        ' passed to earlier events.
        result = EscalarPuntos2Original(result, bmpPreparadoInfo, utlTamConocidos)

        RaiseEvent HallarPuntosInteres_Terminado(result)

        Return result
    End Function

    ''' <summary>
    ''' Builds a new list of the groups that pass a width/height test; both limits are scaled by
    ''' factorEscala and rounded with CInt.
    ''' </summary>
    Private Sub DescartarPuntosNegros(factorEscala As Single, ByRef result As List(Of IGrupoPixels))
        Dim longitudMinima1 As Integer = CInt(_conf.HallarPuntosInteres.LongitudMinima1EntrePixelsGrupo * factorEscala)
        Dim longitudMinima2 As Integer = CInt(_conf.HallarPuntosInteres.LongitudMinima2EntrePixelsGrupo * factorEscala)

        Dim listaIni = result.ToList()

        result = New List(Of IGrupoPixels)

        For Each grupo In listaIni
            ' This also drops the empty group that AgruparColoreando always leaves last in its
            ' output.
            If grupo.Pixels.Count < 4 Then
                Continue For
            End If

            Dim filas = (From a In (From p In grupo.Pixels Group By y = p.Y Into Group) Select y = a.y, minX = a.Group.Min(Function(f) f.X), maxX = a.Group.Max(Function(f) f.X)
                        Order By y).ToList()

            Dim columnas = (From a In (From p In grupo.Pixels Group By x = p.X Into Group) Select x = a.x, minY = a.Group.Min(Function(f) f.Y), maxY = a.Group.Max(Function(f) f.Y)
                        Order By x).ToList()

            ' Width is the longest run within a single row and height the longest within a single
            ' column, not bounding-box sides: a diagonal of pixels (0,0),(1,1),(2,2),(3,3)
            ' measures 1 by 1.
            Dim anchura As Integer = filas.Max(Function(g) g.maxX - g.minX + 1)
            Dim altura As Integer = columnas.Max(Function(g) g.maxY - g.minY + 1)

            ' Both sides must reach limit 1 and at least one must reach limit 2; with limits 3 and
            ' 10, a 5 by 12 group is kept and a 5 by 8 group is dropped.
            If (anchura >= longitudMinima1) AndAlso (altura >= longitudMinima1) AndAlso (Not (anchura < longitudMinima2 And altura < longitudMinima2)) Then
                result.Add(grupo)
            End If
        Next

        RaiseEvent Paso2Terminado_DescarteContenidosEnOtros(factorEscala, result)
    End Sub

    ''' <summary>
    ''' Compares convex-hull polygons and returns the closest other group, or Nothing when the
    ''' closest lies farther than maximaDistancia or there are no other groups.
    ''' </summary>
    Private Function ObtenerGrupoMasCercano(grupo As IGrupoPixels, listaGrupos As List(Of IGrupoPixels), maximaDistancia As Single) As IGrupoPixels

        Dim grupoPoligono = ImageUtilitiesFactory.NewPoligono(grupo.ConvexHull)

        Dim menorDistancia = Double.PositiveInfinity
        Dim grupoPixelsMasCercano As IGrupoPixels = Nothing

        ' Groups are skipped by Id, so any group sharing the candidate's Id is excluded as well.
        For Each g In listaGrupos.Where(Function(g2) g2.Id <> grupo.Id)
            Dim gP = ImageUtilitiesFactory.NewPoligono(g.ConvexHull)
            Dim distancia As Double = grupoPoligono.DistanceToPoligono(gP)
            ' The first group seen is always taken, and ties keep the earlier one because the
            ' comparison is strict.
            If grupoPixelsMasCercano Is Nothing OrElse distancia < menorDistancia Then
                grupoPixelsMasCercano = g
                menorDistancia = distancia
            End If
        Next

        If menorDistancia <= maximaDistancia Then
            Return grupoPixelsMasCercano
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Repeatedly merges a small or poorly sized group into its nearest neighbour until a full pass
    ''' merges nothing, then replaces the caller's list with the survivors.
    ''' </summary>
    Private Sub AgruparPequeños(ByRef result As List(Of IGrupoPixels), dpi As Integer, utlTamConocidos As IUtlTamañosConocidos)
        Dim listaFinal As List(Of IGrupoPixels) = result.ToList
        ' Converts centimetres to prepared-image pixels through dpi, e.g. 0.5 cm at 300 dpi gives
        ' about 59 pixels.
        Dim distMaxima = _conf.HallarPuntosInteres.DistanciaMaxAgruparCm / 2.54 * dpi

        ' Maps each group Id to whether it is settled and no longer tried as a source; a duplicate
        ' Id makes Add throw.
        Dim marcasGrupos As Dictionary(Of Integer, Boolean) = New Dictionary(Of Integer, Boolean)
        For Each g In listaFinal
            marcasGrupos.Add(g.Id, False)
        Next

        Dim hayCambios As Boolean
        Do
            hayCambios = False
            ' Unsettled groups are tried smallest first, and the order is rebuilt after every
            ' merge.
            Dim listaOrdenada = (From g In listaFinal.Where(Function(a) marcasGrupos(a.Id) = False)
                Order By g.Pixels.Count).ToList()

            For Each grupo In listaOrdenada
                ' Settled groups still count as merge targets; the marks only choose which groups
                ' are moved.
                Dim grupoMasCercano = ObtenerGrupoMasCercano(grupo, listaFinal, distMaxima)
                If grupoMasCercano Is Nothing Then
                    marcasGrupos(grupo.Id) = True
                    Continue For
                End If

                Dim tieneQueSerAcumulado As Boolean = False
                ' A group without reference corners or an estimated width cannot be matched to a
                ' known size, so it is merged unconditionally.
                If grupo.EsquinasReferencia Is Nothing OrElse grupoMasCercano.EsquinasReferencia Is Nothing Then
                    tieneQueSerAcumulado = True
                Else
                    If (grupo.AnchuraEstimadaMm Is Nothing OrElse grupoMasCercano.AnchuraEstimadaMm Is Nothing) Then
                        tieneQueSerAcumulado = True
                    Else
                        Dim matchGrupo = utlTamConocidos.BestMatchMm(grupo.AnchuraEstimadaMm, grupo.AlturaEstimadaMm)
                        Dim matchMasCercano = utlTamConocidos.BestMatchMm(grupoMasCercano.AnchuraEstimadaMm, grupoMasCercano.AlturaEstimadaMm)

                        ' A group covering under a tenth of its best known size is treated as a
                        ' fragment, e.g. 40 mm² against a 500 mm² match is below 50 and merges.
                        If (grupo.AreaEstimadaMm < 0.1 * matchGrupo.tamaño.AreaMm) OrElse (grupoMasCercano.AreaEstimadaMm < 0.1 * matchMasCercano.tamaño.AreaMm) Then
                            tieneQueSerAcumulado = True
                            GoTo lblSalirYAgruparlo
                        End If

                        ' grupoCombinado gets its own pixel list, so this trial merge leaves both groups
                        ' unchanged.
                        Dim grupoCombinado As New GrupoPixels(utlTamConocidos)
                        grupoCombinado.Pixels = grupo.Pixels.ToList()
                        grupoCombinado.Pixels.AddRange(grupoMasCercano.Pixels)
                        grupoCombinado.UpdateAllfromPixels()

                        ' If the combined shape loses its corners or dimensions, the merge is
                        ' refused.
                        If (grupoCombinado.EsquinasReferencia Is Nothing) OrElse (grupoCombinado.AnchuraEstimadaMm Is Nothing OrElse grupoCombinado.AlturaEstimadaMm Is Nothing) Then
                            tieneQueSerAcumulado = False
                            GoTo lblSalirYAgruparlo
                        End If

                        Dim matchCombinado = utlTamConocidos.BestMatchMm(grupoCombinado.AnchuraEstimadaMm, grupoCombinado.AlturaEstimadaMm)
                        ' The merge is kept only when the combined shape matches a known size at
                        ' least as well as each part does on its own.
                        If matchCombinado.Similitud >= matchGrupo.Similitud And matchCombinado.Similitud >= matchMasCercano.Similitud Then
                            tieneQueSerAcumulado = True

                        End If
                    End If
                End If

lblSalirYAgruparlo:

                ' The small group's pixels move into the nearest group, it leaves the list and its
                ' mark, and Exit For restarts the pass because the list changed.
                If tieneQueSerAcumulado Then
                    grupoMasCercano.Pixels.AddRange(grupo.Pixels)
                    grupoMasCercano.UpdateAllfromPixels()
                    listaFinal.Remove(grupo)
                    marcasGrupos.Remove(grupo.Id)
                    hayCambios = True
                    Exit For
                Else
                    marcasGrupos(grupo.Id) = True
                End If
            Next

        Loop While hayCambios
        result = listaFinal
    End Sub

    ''' <summary>
    ''' Builds one group per rectangle from the painted pixels inside it, without any clustering or
    ''' filtering, then rescales to input coordinates.
    ''' </summary>
    Public Function HallarPuntosDeInteres(bmpPreparadoInfo As PreparedImageInfo, listaRectangulos As List(Of Rectangle)) As List(Of IGrupoPixels) Implements IAgruparPixels.HallarPuntosDeInteres
        Dim result As New List(Of IGrupoPixels)
        Dim factorEscala = bmpPreparadoInfo.FactorEscala
        Dim bmp = bmpPreparadoInfo.Bitmap

        RaiseEvent HallarPuntosInteres_Iniciado(factorEscala)

        Dim utlTamConocidos = ImageUtilitiesFactory.NewUtlTamañosConocidos(CInt(bmp.HorizontalResolution), _conf)
        Dim binBmpPreparado As IBinaryBitmap = ImageUtilitiesFactory.NewBinaryBitmap(bmp, 1)

        ' Ids run from 1 in the order the rectangles were given.
        Dim id As Integer = 1

        For Each rect In listaRectangulos
            Dim grupo As New GrupoPixels(utlTamConocidos)
            grupo.Id = id
            grupo.Pixels = New List(Of IntPoint)

            ' Rectangle edges are scaled into prepared coordinates and rounded by CInt, e.g. Left
            ' 100 and Right 150 at factor 0.5 give 50 and 75.
            Dim left As Integer = CInt(rect.Left * factorEscala)
            Dim right As Integer = CInt(rect.Right * factorEscala)
            Dim top As Integer = CInt(rect.Top * factorEscala)
            Dim bottom As Integer = CInt(rect.Bottom * factorEscala)

            ' Right and Bottom are exclusive, hence the minus one, and the loop is also capped at
            ' the last column and row of the bitmap.
            For x As Integer = left To System.Math.Min(bmp.Width - 1, right - 1)
                For y As Integer = top To System.Math.Min(bmp.Height - 1, bottom - 1)
                    ' Only Pintado pixels are collected here, whereas the clustering path takes
                    ' every pixel that is not Blanco.
                    If binBmpPreparado.Pixels(x, y) = PixelBinaryEnum.Pintado Then
                        grupo.Pixels.Add(New IntPoint(x, y))
                    End If
                Next
            Next

            grupo.UpdateAllfromPixels()
            id = id + 1
            result.Add(grupo)

        Next

        result = EscalarPuntos2Original(result, bmpPreparadoInfo, utlTamConocidos)

        RaiseEvent Paso5Terminado_Escalar2Original(result)

        RaiseEvent HallarPuntosInteres_Terminado(result)

        Return result
    End Function

    ''' <summary>
    ''' Single-pass connected labelling in row-major order where pixels within distPixels of each
    ''' other share a group, merging labels when a pixel bridges two groups.
    ''' </summary>
    Private Function AgruparColoreando(utlTamConocidos As IUtlTamañosConocidos, binBitmap As IBinaryBitmap, distPixels As Integer) As List(Of IGrupoPixels)

        ' **** PREPARACION PARA EL AGRUPADO DE PIXELS **** 
        Dim imWidth As Integer = binBitmap.Width
        Dim imHeight As Integer = binBitmap.Height
        ' Holds the label of each already visited non-white pixel, with 0 meaning not yet
        ' labelled.
        Dim elementos(imWidth - 1, imHeight - 1) As Integer

        Dim raster = _utlRaster.RasterCirculo(0, 0, distPixels) 'aplico raster con distancia distPixels xq es la distance minima entre pixels para que no se consideren 1.

        ' Keeps only offsets on the current row and rows above, the area already scanned; offsets
        ' to the right on the same row still read 0 and are ignored.
        Dim primerosY As List(Of IntPoint) = (From f In raster Where f.Y <= 0).ToList()

        Dim indiceUltimoGrupo As Integer = 1
        Dim lista As New Dictionary(Of Integer, List(Of IntPoint))
        ' One empty list is always kept ready under the next unused label, so the final output
        ' ends with an empty group.
        lista.Add(indiceUltimoGrupo, New List(Of IntPoint))

        ' asigno a cada punto negro un indice, el de su agrupacion.
        For yi As Integer = 0 To imHeight - 1
            For xi As Integer = 0 To imWidth - 1
                If binBitmap.Pixels(xi, yi) <> PixelBinaryEnum.Blanco Then
                    ' **** AGRUPADO DE PIXELS **** 
                    Dim primerosAdherentes = _utlRaster.ApplyOffset(primerosY, xi, yi).Where(Function(d) Not (d.X = xi And d.Y = yi) AndAlso d.X >= 0 AndAlso d.X < imWidth AndAlso d.Y >= 0 AndAlso d.Y < imHeight AndAlso binBitmap.Pixels(d.X, d.Y) <> PixelBinaryEnum.Blanco).ToList()
                    Dim gruposVecinos As List(Of Integer) = New List(Of Integer)
                    primerosAdherentes.ForEach(
                        Sub(p)
                            If elementos(p.X, p.Y) <> 0 AndAlso Not gruposVecinos.Contains(elementos(p.X, p.Y)) Then
                                gruposVecinos.Add(elementos(p.X, p.Y))
                            End If
                        End Sub
                    )

                    ' No labelled neighbour opens a new group; one neighbour joins it; several
                    ' neighbours are fused into the first one found.
                    Select Case gruposVecinos.Count
                        Case 0
                            elementos(xi, yi) = indiceUltimoGrupo
                            lista(indiceUltimoGrupo).Add(New IntPoint(xi, yi))
                            indiceUltimoGrupo += 1
                            lista.Add(indiceUltimoGrupo, New List(Of IntPoint))
                        Case 1
                            elementos(xi, yi) = gruposVecinos.First()
                            lista(gruposVecinos.First()).Add(New IntPoint(xi, yi))

                        Case Else ' Desagrupo primer nivel en varios posiblemente

                            ' E.g. a pixel touching groups 3 and 7 gets label 3, every pixel of
                            ' group 7 is relabelled 3 and list 7 is appended to list 3 and
                            ' removed; labels are never reused.
                            Dim pp As Integer = gruposVecinos.First()
                            elementos(xi, yi) = pp
                            lista(pp).Add(New IntPoint(xi, yi))

                            For Each pR In gruposVecinos.Where(Function(d) d <> pp)
                                For Each x As IntPoint In lista(pR)
                                    elementos(x.X, x.Y) = pp
                                Next
                                lista(pp).AddRange(lista(pR))
                                lista.Remove(pR)
                            Next

                    End Select
                End If
            Next
        Next

        Dim listaFinal As New List(Of IGrupoPixels)
        Dim indice As Integer = 1

        ' Surviving lists become groups with Ids renumbered consecutively from 1.
        For Each valor In lista.Values
            Dim grupo As New GrupoPixels(utlTamConocidos)
            grupo.Id = indice
            grupo.Pixels = valor

            grupo.UpdateAllfromPixels()

            listaFinal.Add(grupo)
            indice = indice + 1
        Next

        Return listaFinal
    End Function

    ''' <summary>
    ''' Uses a work queue: each group either absorbs a group whose hull it contains and goes back in
    ''' the queue, is absorbed by a group containing it, or is final; every merge removes one group,
    ''' so the loop ends.
    ''' </summary>
    Private Sub CombinarGruposContenidosEnOtros(ByRef listaGruposPixels As List(Of IGrupoPixels))
        Dim listaCopia As List(Of IGrupoPixels) = listaGruposPixels.ToList
        Dim listaFinal As New List(Of IGrupoPixels)

        Do Until listaCopia.Count = 0
            Dim seCombino As Boolean = False
            Dim grupoI As IGrupoPixels = listaCopia.First
            'Pido esto porq de lo contrario se actualiza y no puedo validar si se agrego ok.
            Dim count As Integer = grupoI.Pixels.Count
            Dim hull = grupoI.ConvexHull
            ' The containing polygon is built from the hull of the group's perimeter, while the
            ' others use their ConvexHull property.
            Dim pI As IPoligono = ImageUtilitiesFactory.NewPoligono(_utlGeometria.ObtenerConvexHull(grupoI.Perimetro))

            listaCopia.Remove(grupoI)
            For Each grupoIJ In listaCopia.Where(Function(d) d.Id <> grupoI.Id).ToList
                Dim pIJ As IPoligono = ImageUtilitiesFactory.NewPoligono(grupoIJ.ConvexHull)

                ' The absorber returns to the end of the queue so its enlarged hull is tested
                ' against the remaining groups.
                If pI.ContieneA(pIJ) Then
                    grupoI.Pixels.AddRange(grupoIJ.Pixels)
                    grupoI.UpdateAllfromPixels()
                    listaCopia.Remove(grupoIJ)
                    listaCopia.Add(grupoI)
                    seCombino = True
                    Exit For
                ElseIf pIJ.ContieneA(pI) Then
                    grupoIJ.Pixels.AddRange(grupoI.Pixels)
                    grupoIJ.UpdateAllfromPixels()
                    seCombino = True
                    Exit For
                End If
            Next

            If Not seCombino Then
                listaFinal.Add(grupoI)
            End If
        Loop

        listaGruposPixels = listaFinal
    End Sub

    Private Sub DescartarGruposPorUmbralNumeroPuntos(ByRef listaGrupos As List(Of IGrupoPixels), factorEscala As Single)
        ' *** DESCARTO GRUPOS ***
        Dim umbral As Single = System.Math.Max(CSng(_conf.HallarPuntosInteres.UmbralMinimoPuntosBmpPreparado), _conf.HallarPuntosInteres.UmbralPuntosBmpEntrada * factorEscala)
        ' Removal is in place, so the same list instance continues to the rescaling step.
        listaGrupos.RemoveAll(Function(f) f.Pixels.Count < umbral)
    End Sub

    ''' <summary>
    ''' Divides every coordinate by FactorEscala, rounding to the nearest integer as the implicit
    ''' conversion to IntPoint's integer arguments does.
    ''' </summary>
    Private Function EscalarPuntos2Original(preResult As List(Of IGrupoPixels), bmpPreparadoInfo As PreparedImageInfo, utlTamañosConocidos As IUtlTamañosConocidos) As List(Of IGrupoPixels)
        Dim result As New List(Of IGrupoPixels)

        For Each grupo In preResult
            Dim listaPixels As New List(Of IntPoint)
            For Each pto In grupo.Pixels
                ' E.g. at factor 0.3, x = 10 becomes 33.33 and is rounded to 33; pixels stay as
                ' sparse points and are not filled in between.
                Dim x = pto.X / bmpPreparadoInfo.FactorEscala
                Dim y = pto.Y / bmpPreparadoInfo.FactorEscala
                Dim np As New IntPoint(x, y)
                listaPixels.Add(np)
            Next

            Dim listaPixelsConvexHull As New List(Of IntPoint)
            For Each pto In grupo.Perimetro
                Dim x = pto.X / bmpPreparadoInfo.FactorEscala
                Dim y = pto.Y / bmpPreparadoInfo.FactorEscala
                Dim np As New IntPoint(x, y)
                listaPixelsConvexHull.Add(np)
            Next


            Dim centerDeGrupo = PointsCloud.GetCenterOfGravity(listaPixels)
            Dim rectGrupo = _utlGeometria.ObtenerRectanguloContenedor(listaPixels)

            ' Rebuilding from the scaled pixels, with the same Id, recomputes hull, perimeter and
            ' size estimates at input scale.
            Dim g As New GrupoPixels(utlTamañosConocidos)
            g.Id = grupo.Id
            g.Pixels = listaPixels
            g.UpdateAllfromPixels()

            result.Add(g)
        Next

        Return result
    End Function


    ''' <summary>
    ''' Handlers get group objects that later stages may still change, because merges append pixels
    ''' to existing groups.
    ''' </summary>
    Public Event Paso1Terminado_Agrupacion(factorEscala As Single, grupos As List(Of IGrupoPixels)) Implements IAgruparPixels.Paso1Terminado_Agrupacion
    Public Event Paso2Terminado_DescarteContenidosEnOtros(factorEscala As Single, grupos As List(Of IGrupoPixels)) Implements IAgruparPixels.Paso2Terminado_DescarteContenidosEnOtros
    Public Event Paso3Terminado_DescartePorNumeroMinimoPuntos(factorEscala As Single, grupos As List(Of IGrupoPixels)) Implements IAgruparPixels.Paso3Terminado_DescartePorNumeroMinimoPuntos
    Public Event Paso4Terminado_EliminarPuntosNegrosAndReagrupar(factorEscala As Single, grupos As List(Of IGrupoPixels)) Implements IAgruparPixels.Paso4Terminado_EliminarPuntosNegrosAndReagrupar
    Public Event Paso5Terminado_Escalar2Original(grupos As List(Of IGrupoPixels)) Implements IAgruparPixels.Paso5Terminado_Escalar2Original

    Public Event HallarPuntosInteres_Iniciado(factorEscala As Single) Implements IAgruparPixels.HallarPuntosInteres_Iniciado
    Public Event HallarPuntosInteres_Terminado(resultado As List(Of IGrupoPixels)) Implements IAgruparPixels.HallarPuntosInteres_Terminado

End Class
