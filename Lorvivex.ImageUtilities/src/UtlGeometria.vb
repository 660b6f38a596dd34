Imports AForge
Imports AForge.Math.Geometry
Imports Lorvivex.ImageUtilities.Configuracion
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces.Utilities
Imports Lorvivex.ImageUtilities.Interfaces.DataItems

''' <summary>
''' Geometry helpers over AForge points, lines and segments. The class has no fields, so every
''' result depends only on the arguments.
''' </summary>
Public Class UtlGeometria
    Implements Interfaces.Utilities.IUtlGeometria

    ''' <summary>
    ''' Devuelve la recta perpendicular a una recta "r" que pasa por un punto "p" 
    ''' </summary>
    Public Function RectaPerpendicularPorUnPunto(r As Line, p As AForge.IntPoint) As Line Implements IUtlGeometria.RectaPerpendicularPorUnPunto

        Dim perpendicular As Line

        If r.IsHorizontal Then
            ' The perpendicular to a horizontal r is vertical. A vertical line keeps its X in
            ' Intercept, so p.X is passed together with an infinite slope.
            Return Line.FromSlopeIntercept(Single.PositiveInfinity, p.X)
        End If

        ' A vertical r has an infinite Slope, which gives -0 here. yIntercept then becomes
        ' p.Y, so the horizontal line through p needs no separate branch.
        Dim slope As Single = -1.0F / r.Slope
        Dim yIntercept As Single = p.Y - slope * p.X

        perpendicular = Line.FromSlopeIntercept(slope, yIntercept)

        Return perpendicular
    End Function

    ''' <summary>
    ''' Devuelve la recta paralela a una recta "r" que pasa por un punto "p" 
    ''' </summary>
    Public Function RectaParalelaPorUnPunto(r As Line, p As AForge.IntPoint) As Line Implements IUtlGeometria.RectaParalelaPorUnPunto

        Dim paralela As Line

        If r.IsVertical Then
            ' Same convention: a vertical parallel keeps the infinite slope and takes p.X as
            ' its X.
            Return Line.FromSlopeIntercept(r.Slope, p.X)
        End If

        Dim slope As Single = r.Slope
        Dim yIntercept As Single = p.Y - slope * p.X

        paralela = Line.FromSlopeIntercept(slope, yIntercept)

        Return paralela
    End Function

    ''' <summary>
    ''' Indica la situación de un punto respecto a una recta 
    ''' </summary>
    Public Function SituacionPuntoRecta(recta As AForge.Math.Geometry.Line, punto As AForge.IntPoint) As SituacionPuntoRectaEnum Implements IUtlGeometria.SituacionPuntoRecta

        ' The result is a set of flags, and 0 means none yet. A non-vertical line adds
        ' PuntoEncimaRecta or PuntoDebajorecta. A non-horizontal line adds PuntoIzquierdaRecta or
        ' PuntoDerechaRecta. An oblique line therefore yields one flag of each kind. "Encima" is
        ' the greater Y, as in Esquinas, whose Esquina21/22 (superior) have the greater Y.
        Dim Situacion As SituacionPuntoRectaEnum = 0

        If Not recta.IsVertical Then

            Dim yRecta As Single = 0

            If recta.IsHorizontal Then
                yRecta = recta.Intercept
            Else
                yRecta = recta.Slope * punto.X + recta.Intercept
            End If

            ' A point whose Y is greater than the line's Y at the same X is flagged Encima.
            If (yRecta < punto.Y) Then
                Situacion = Situacion Or SituacionPuntoRectaEnum.PuntoEncimaRecta
            ElseIf (yRecta > punto.Y) Then
                Situacion = Situacion Or SituacionPuntoRectaEnum.PuntoDebajorecta
            Else
                ' A point lying exactly on the line returns PuntoPerteneceRecta alone, with no
                ' other flag.
                Return SituacionPuntoRectaEnum.PuntoPerteneceRecta
            End If

        End If

        If Not recta.IsHorizontal Then

            Dim xRecta As Single = 0

            If recta.IsVertical Then
                ' For a vertical line Intercept holds its X.
                xRecta = recta.Intercept
            Else
                xRecta = (punto.Y - recta.Intercept) / recta.Slope
            End If

            If (xRecta < punto.X) Then
                Situacion = Situacion Or SituacionPuntoRectaEnum.PuntoDerechaRecta
            ElseIf (xRecta > punto.X) Then
                Situacion = Situacion Or SituacionPuntoRectaEnum.PuntoIzquierdaRecta
            Else
                Return SituacionPuntoRectaEnum.PuntoPerteneceRecta
            End If

        End If

        Return Situacion

    End Function

    ''' <summary>
    ''' Devuelve el segmento intermedio de una nube de puntos.
    ''' Requiere que la nube de puntos tenga al menos 2 dos puntos distintos o fallará
    ''' </summary>
    Public Function CalcularSegmentoMedio(puntos As List(Of IntPoint), bDividirHorizontal As Boolean) As LineSegment Implements IUtlGeometria.CalcularSegmentoMedio

        Dim r As LineSegment = Nothing
        ' The cloud is split at its centre of gravity, and the centre of each half becomes one
        ' end. Points exactly on the split line count in both halves. Example: (0,0), (2,0),
        ' (4,2), (6,2) have centre (3,1), and the halves give ends (1,0) and (5,2).
        Dim centroGravedad As Point = PointsCloud.GetCenterOfGravity(puntos)

        If bDividirHorizontal Then

            Dim p1 As Point = PointsCloud.GetCenterOfGravity(puntos.Where(Function(p) p.X <= centroGravedad.X))
            Dim p2 As Point = PointsCloud.GetCenterOfGravity(puntos.Where(Function(p) p.X >= centroGravedad.X))

            ' Ends with equal X are pushed one unit apart, so the two ends never coincide.
            If p1.X = p2.X Then
                p1.X -= 1
                p2.X += 1
            End If

            r = New LineSegment(p1, p2)

        Else

            Dim p1 As Point = PointsCloud.GetCenterOfGravity(puntos.Where(Function(p) p.Y <= centroGravedad.Y))
            Dim p2 As Point = PointsCloud.GetCenterOfGravity(puntos.Where(Function(p) p.Y >= centroGravedad.Y))

            ' Ends with equal Y are pushed one unit apart, as X is in the horizontal branch.
            If p1.Y = p2.Y Then
                p1.Y -= 1
                p2.Y += 1
            End If

            r = New LineSegment(p1, p2)

        End If

        Return r

    End Function

    ''' <summary>
    ''' Dado un conjunto de puntos y un segmento, alarga el segmento hasta los límites de la nube de puntos, manteniendo el angulo y el punto de corte de la recta que contiene a segmento 
    ''' </summary>
    Public Function ExtenderSegmento(puntos As List(Of IntPoint), segmento As LineSegment) As LineSegment Implements IUtlGeometria.ExtenderSegmento

        ' The implicit conversion keeps the slope and intercept of the line through the
        ' segment.
        Dim recta As Line = segmento
        Dim LineaExtendida As LineSegment = Nothing

        'Dependiendo de si la recta es vertical, horizontal o con angulo distinto de cero. 
        ' se calcula cual es la intersección con el "alambre perimetral de los puntos"
        'Hay que juzgar los casos "bordes"

        If recta.IsVertical Then

            Dim x As Integer = recta.Intercept
            Dim ymin As Integer = puntos.Min(Function(f) f.Y)
            Dim ymax As Integer = puntos.Max(Function(f) f.Y)

            LineaExtendida = New LineSegment(New IntPoint(x, ymin), New IntPoint(x, ymax))

        ElseIf recta.IsHorizontal Then

            ' The segment's own ends join the cloud's X extremes, so the horizontal result is
            ' never shorter than the input segment.
            Dim listaCoordOrigenX = New List(Of Integer) From {CInt(segmento.Start.X), CInt(segmento.End.X)}
            listaCoordOrigenX.Add(puntos.Min(Function(f) f.X))
            Dim xmin As Integer = listaCoordOrigenX.Min

            Dim listaCoordDestinoX = New List(Of Integer) From {CInt(segmento.Start.X), CInt(segmento.End.X)}
            listaCoordDestinoX.Add(puntos.Max(Function(f) f.X))
            Dim xmax As Integer = listaCoordDestinoX.Max

            Dim y As Integer = recta.Intercept

            LineaExtendida = New LineSegment(New IntPoint(xmin, y), New IntPoint(xmax, y))

        Else

            ' For steep lines X is solved from the cloud's Y extremes, because each unit step
            ' in Y moves X by less than one. Example: slope 2, intercept 0 and Y from 0 to 10
            ' give X from 0 to 5.
            If System.Math.Abs(recta.Slope) > 1 Then
                'Mejor replantearse todos los calculos en funcion de "y"

                Dim ymin As Integer = puntos.Min(Function(f) f.Y)
                Dim ymax As Integer = puntos.Max(Function(f) f.Y)

                ' Assigning to Integer rounds to the nearest whole number.
                Dim xmin As Integer = (ymin - recta.Intercept) / recta.Slope
                Dim xmax As Integer = (ymax - recta.Intercept) / recta.Slope

                Dim xminData As Integer = puntos.Min(Function(f) f.X)
                Dim xmaxData As Integer = puntos.Max(Function(f) f.X)

                ' X values outside the cloud's X range are clamped to it, so both ends stay
                ' inside the cloud's bounding box.
                If xmin < xminData Then
                    xmin = xminData
                ElseIf xmin > xmaxData Then
                    xmin = xmaxData
                End If

                If xmax < xminData Then
                    xmax = xminData
                ElseIf xmax > xmaxData Then
                    xmax = xmaxData
                End If

                LineaExtendida = New LineSegment(New IntPoint(xmin, ymin), New IntPoint(xmax, ymax))

            Else
                'Casos de pendiente menor que uno. Replanteo todo usando x

                Dim xmin As Integer = puntos.Min(Function(f) f.X)
                Dim xmax As Integer = puntos.Max(Function(f) f.X)

                Dim ymin As Integer = puntos.Min(Function(f) f.Y)
                Dim ymax As Integer = puntos.Max(Function(f) f.Y)

                ' This mirrors the steep case: Y is solved at the X extremes, then clamped to
                ' the cloud's Y range. Example: slope 0.5, intercept 3 and X from 0 to 10 give
                ' Y from 3 to 8.
                Dim yx1 As Integer = recta.Slope * xmin + recta.Intercept
                Dim yx2 As Integer = recta.Slope * xmax + recta.Intercept

                If yx1 < ymin Then
                    yx1 = ymin
                ElseIf yx1 > ymax Then
                    yx1 = ymax
                End If

                If yx2 < ymin Then
                    yx2 = ymin
                ElseIf yx2 > ymax Then
                    yx2 = ymax
                End If

                LineaExtendida = New LineSegment(New IntPoint(xmin, yx1), New IntPoint(xmax, yx2))

            End If

        End If

        Return LineaExtendida

    End Function

    ''' <summary>
    ''' Devuelve la ecuación de la recta que pasa por el segmento central de una nube de puntos 
    ''' </summary>
    Public Function CalcularRectaMedia(puntos As List(Of IntPoint), bDividirHorizontal As Boolean) As Line Implements IUtlGeometria.CalcularRectaMedia

        ' The segment becomes a Line through the implicit conversion, so the result follows
        ' bDividirHorizontal exactly as CalcularSegmentoMedio does.
        Return CalcularSegmentoMedio(puntos, bDividirHorizontal)

    End Function

    ''' <summary>
    ''' Calcula el punto más lejano al punto "punto" en una nube de puntos. 
    ''' </summary>
    Public Function PuntoMasLejano(puntos As List(Of IntPoint), punto As IntPoint) As IntPoint Implements IUtlGeometria.PuntoMasLejano

        ' An empty list fails at First. The strict comparison keeps the earliest point among
        ' equal distances.
        Dim lejano As IntPoint = puntos.First
        Dim LejaniaMaxima As Single = punto.DistanceTo(lejano)

        For Each item In puntos

            Dim Distancia As Single = punto.DistanceTo(item)

            If Distancia > LejaniaMaxima Then
                lejano = item
                LejaniaMaxima = Distancia
            End If
        Next

        Return lejano

    End Function

    ''' <summary>
    ''' Calcula el punto más lejano a una recta definida por "punto1" y "punto2" 
    ''' </summary>
    Public Function PuntoMasLejano(puntos As List(Of IntPoint), punto1 As IntPoint, punto2 As IntPoint) As IntPoint Implements IUtlGeometria.PuntoMasLejano

        Dim r As Line = Line.FromPoints(punto1, punto2)

        Dim lejano As IntPoint = puntos.First
        Dim LejaniaMaxima As Single = r.DistanceToPoint(lejano)

        For Each item In puntos

            Dim Distancia As Single = r.DistanceToPoint(item)

            If Distancia > LejaniaMaxima Then
                lejano = item
                LejaniaMaxima = Distancia
            End If
        Next

        Return lejano

    End Function

    ''' <summary>
    ''' Devuelve el punto de una nube de puntos más lejano a un triángulo definido por los puntos "Punto1", "punto2" y "punto3" 
    ''' </summary>
    Public Function PuntoMasLejano(puntos As List(Of IntPoint), punto1 As IntPoint, punto2 As IntPoint, punto3 As IntPoint) As IntPoint Implements IUtlGeometria.PuntoMasLejano

        Dim puntoLejano = puntos.First

        ' A point is scored by the product of its distances to the three points, not by its
        ' distance to the triangle, so a point on any vertex scores 0. Example: distances 3, 4
        ' and 5 score 60.
        Dim medidaMax As Single = puntoLejano.DistanceTo(punto1) * puntoLejano.DistanceTo(punto2) * puntoLejano.DistanceTo(punto3)

        For Each punto In puntos

            Dim medidaSup As Single = punto.DistanceTo(punto1) * punto.DistanceTo(punto2) * punto.DistanceTo(punto3)

            If (medidaSup) > medidaMax Then

                puntoLejano = punto
                medidaMax = medidaSup

            End If

        Next

        Return puntoLejano

    End Function

    ''' <summary>
    ''' Devuelve los dos puntos más lejanos de una nube de puntos entre sí 
    ''' </summary>
    Public Function PuntosMasLejanos(puntos As List(Of IntPoint)) As List(Of IntPoint) Implements IUtlGeometria.PuntosMasLejanos

        Dim Lista() As IntPoint = puntos.ToArray

        ' The search starts from the first and last points, so a one-point list returns that
        ' point twice and an empty list fails. Every pair is checked, which means n·(n-1)/2
        ' distances.
        Dim PuntoMasLejano1 As IntPoint = Lista.First
        Dim PuntoMasLejano2 As IntPoint = Lista.Last
        Dim DistanciaMasLejano As Single = PuntoMasLejano1.DistanceTo(PuntoMasLejano2)

        For i As Integer = 0 To Lista.Count - 2

            Dim puntoAct As IntPoint = Lista(i)

            For j As Integer = i + 1 To Lista.Count - 1

                Dim puntoSig As IntPoint = Lista(j)
                Dim Distancia As Single = puntoAct.DistanceTo(puntoSig)

                If Distancia > DistanciaMasLejano Then

                    PuntoMasLejano1 = puntoAct
                    PuntoMasLejano2 = puntoSig
                    DistanciaMasLejano = Distancia

                End If

            Next

        Next

        'Devuelvo los valores.
        Return New List(Of IntPoint) From {PuntoMasLejano1, PuntoMasLejano2}

    End Function

    ''' <summary>
    ''' Devuelve un conjunto de puntos del perímetro de la nube de puntos que se pasa como parámetro
    ''' </summary>
    Public Function ObtenerPerimetro(listaPixels As List(Of IntPoint)) As List(Of IntPoint) Implements IUtlGeometria.ObtenerPerimetro

        If listaPixels.Count < 3 Then

            ' Fewer than 3 pixels cannot form a polygon, so a copy of the input is returned.
            Return listaPixels.ToList 'Si no es poligono salimos

        End If

        Dim listaVertices As New List(Of IntPoint)
        Dim AuxStack As New Stack(Of IntPoint)

        ' There is one entry per occupied row Y, holding its leftmost and rightmost X, with
        ' rows in ascending Y. Rows without pixels produce no entry.
        Dim BordesArea = From p In listaPixels
                         Group p By y = p.Y Into Group
                         Select y, minX = Group.Min(Function(f) f.X), maxX = Group.Max(Function(f) f.X)
                         Order By y

        For Each item In BordesArea
            With item
                If .minX <> .maxX Then

                    ' The right edge is collected top to bottom while left points are stacked.
                    ' Popping them later appends the left edge bottom to top, so the outline
                    ' runs in one direction.
                    listaVertices.Add(New IntPoint(.maxX, .y))
                    AuxStack.Push(New IntPoint(.minX, .y))

                Else

                    ' A row holding a single pixel is widened by one on each side, so its two
                    ' outline points differ.
                    listaVertices.Add(New IntPoint(.maxX + 1, .y))
                    AuxStack.Push(New IntPoint(.minX - 1, .y))

                End If
            End With

        Next

        Do While AuxStack.Count <> 0
            listaVertices.Add(AuxStack.Pop())
        Loop

        Return listaVertices

    End Function

    ''' <summary>
    ''' Calcula la zona convexa de una nube de puntos 
    ''' </summary>
    Public Function ObtenerConvexHull(listaPixels As List(Of IntPoint)) As List(Of IntPoint) Implements IUtlGeometria.ObtenerConvexHull

        ' With fewer than 3 points the input list itself is returned, not a copy, so later
        ' changes by the caller also reach the input.
        If listaPixels.Count < 3 Then
            Return listaPixels
        Else
            Dim hull As IConvexHullAlgorithm = New GrahamConvexHull()
            Return hull.FindHull(listaPixels)
        End If

    End Function

    ''' <summary>
    ''' Calcula el rectángulo que contiene la nube de puntos
    ''' </summary>
    Public Function ObtenerRectanguloContenedor(listaPixels As List(Of IntPoint)) As System.Drawing.Rectangle Implements IUtlGeometria.ObtenerRectanguloContenedor

        Dim xMin As New IntPoint()
        Dim xMax As New IntPoint()

        PointsCloud.GetBoundingRectangle(listaPixels, xMin, xMax)

        ' Bounds are inclusive pixel coordinates, hence the +1. Example: min (2,3) and max
        ' (5,3) give width 4 and height 1.
        Return New System.Drawing.Rectangle(xMin.X, xMin.Y, xMax.X - xMin.X + 1, xMax.Y - xMin.Y + 1)

    End Function

    ''' <summary>
    ''' Dado un rectángulo del que se sabe que es un cuadrado deformado, devuelve un cuadrilátero que es un rectángulo obtenido
    '''  usando la longitud del segmento mayor 
    ''' </summary>
    Public Function ForzarToRectanguloMayor(esquinasOptimizadas As IEsquinas, NumMaxIteraciones As Integer) As IEsquinas Implements IUtlGeometria.ForzarToRectanguloMayor

        Return ForzarToRectangulo(esquinasOptimizadas, True, NumMaxIteraciones)

    End Function

    ''' <summary>
    ''' Dado un rectángulo del que se sabe que es un cuadrado deformado, devuelve un cuadrilátero que es un rectángulo obtenido
    '''  usando la longitud del segmento menor
    ''' </summary>
    Public Function ForzarToRectanguloMenor(esquinasOptimizadas As IEsquinas, NumMaxIteraciones As Integer) As IEsquinas Implements IUtlGeometria.ForzarToRectanguloMenor

        Return ForzarToRectangulo(esquinasOptimizadas, False, NumMaxIteraciones)

    End Function

    Private Function ForzarToRectangulo(esquinasOptimizadas As IEsquinas, bElegirLadoLargo As Boolean, NumMaxIteraciones As Integer) As IEsquinas

        Dim rectangulo As IEsquinas = ImageUtilitiesFactory.NewEsquinas(esquinasOptimizadas)
        Dim utl As IUtlGeometria = New UtlGeometria

        'Limito el número de iteraciones para no sufrir cortes en el bucle
        Dim contador As Integer = 1

        Do

            ' Borders and angles are rebuilt from rectangulo every round, because the previous
            ' round moved some of its corners.
            Dim bordes As IBordes = ImageUtilitiesFactory.NewBordes(rectangulo)
            Dim angulos As IAngulos = ImageUtilitiesFactory.NewAngulos(bordes)

            Dim bs As Line = CType(bordes.BordeSuperior, Line)                        'Borde sup.
            Dim bi As Line = CType(bordes.BordeInferior, Line)                             'Borde inf.
            Dim bl As Line = CType(bordes.BordeIzquierdo, Line)                       'Borde izq.
            Dim br As Line = CType(bordes.BordeDerecho, Line)                              'Borde der.

            ' GetAngleBetweenLines gives 0 for parallel lines, so the smaller value marks the
            ' pair nearer to parallel.
            Dim AngulosH As Single = bs.GetAngleBetweenLines(bi)    'Angulos del lado superior e inferior
            Dim AngulosV As Single = bl.GetAngleBetweenLines(br)    'Angulos del lado izquierdo y derecho

            'Si logro completado el cuadrado o he cortado frente a infinito salgo.
            If (AngulosV = 0 And AngulosH = 0 And angulos.TodosRectos(1)) OrElse contador > NumMaxIteraciones Then Exit Do

            ' This round corrects the pair of opposite sides that is already nearer to
            ' parallel. One side of that pair is kept, and the other is rebuilt from
            ' perpendiculars through the kept side's ends.
            If (AngulosV < AngulosH) Then

                'Guarda mucho código porque quiero distinguir el modelo de trabajo dependiendo del parámetro de entrada
                Dim lado As LineSegment = Nothing
                Dim Opuesto As LineSegment = Nothing

                ' With bElegirLadoLargo the longer of the two sides is kept, otherwise the
                ' shorter. When both lengths are equal, the else branch keeps the right side
                ' (or the bottom side below).
                If bordes.BordeIzquierdo.Length > bordes.BordeDerecho.Length And bElegirLadoLargo Then

                    lado = bordes.BordeIzquierdo
                    Opuesto = bordes.BordeDerecho

                ElseIf bordes.BordeIzquierdo.Length > bordes.BordeDerecho.Length And Not bElegirLadoLargo Then

                    lado = bordes.BordeDerecho
                    Opuesto = bordes.BordeIzquierdo

                ElseIf bordes.BordeIzquierdo.Length < bordes.BordeDerecho.Length And bElegirLadoLargo Then

                    lado = bordes.BordeDerecho
                    Opuesto = bordes.BordeIzquierdo

                ElseIf bordes.BordeIzquierdo.Length < bordes.BordeDerecho.Length And Not bElegirLadoLargo Then

                    lado = bordes.BordeIzquierdo
                    Opuesto = bordes.BordeDerecho

                Else

                    lado = bordes.BordeDerecho
                    Opuesto = bordes.BordeIzquierdo

                End If

                'Calculo las perpendiculares
                Dim PerpendicularInicio As Line = utl.RectaPerpendicularPorUnPunto(lado, lado.Start)
                Dim PerpendicularFin As Line = utl.RectaPerpendicularPorUnPunto(lado, lado.End)

                ' Each end of the kept side is projected perpendicularly onto the opposite
                ' side, and these feet become the new corners.
                Dim Inicio As IntPoint = PerpendicularInicio.GetIntersectionWith(Opuesto).Value
                Dim Fin As IntPoint = PerpendicularFin.GetIntersectionWith(Opuesto).Value

                If lado = bordes.BordeIzquierdo Then
                    rectangulo.Esquina12 = Inicio
                    rectangulo.Esquina22 = Fin
                Else
                    rectangulo.Esquina11 = Inicio
                    rectangulo.Esquina21 = Fin
                End If


            Else
                'Guarda mucho código porque quiero distinguir el modelo de trabajo dependiendo del parámetro de entrada
                Dim lado As LineSegment = Nothing
                Dim Opuesto As LineSegment = Nothing

                If bordes.BordeSuperior.Length > bordes.BordeInferior.Length And bElegirLadoLargo Then

                    lado = bordes.BordeSuperior
                    Opuesto = bordes.BordeInferior

                ElseIf bordes.BordeSuperior.Length > bordes.BordeInferior.Length And Not bElegirLadoLargo Then

                    lado = bordes.BordeInferior
                    Opuesto = bordes.BordeSuperior

                ElseIf bordes.BordeSuperior.Length < bordes.BordeInferior.Length And bElegirLadoLargo Then

                    lado = bordes.BordeInferior
                    Opuesto = bordes.BordeSuperior

                ElseIf bordes.BordeSuperior.Length < bordes.BordeInferior.Length And Not bElegirLadoLargo Then

                    lado = bordes.BordeSuperior
                    Opuesto = bordes.BordeInferior

                Else

                    lado = bordes.BordeInferior
                    Opuesto = bordes.BordeSuperior

                End If

                'Calculo las perpendiculares
                Dim PerpendicularInicio As Line = utl.RectaPerpendicularPorUnPunto(lado, lado.Start)
                Dim PerpendicularFin As Line = utl.RectaPerpendicularPorUnPunto(lado, lado.End)

                Dim inicio As IntPoint = PerpendicularInicio.GetIntersectionWith(Opuesto).Value
                Dim Fin As IntPoint = PerpendicularFin.GetIntersectionWith(Opuesto).Value

                If lado = bordes.BordeSuperior Then

                    rectangulo.Esquina11 = inicio
                    rectangulo.Esquina12 = Fin

                Else

                    rectangulo.Esquina21 = inicio
                    rectangulo.Esquina22 = Fin

                End If

            End If

            contador += 1

        Loop

        Return rectangulo

    End Function

End Class
