' Models a closed polygon over AForge integer points and answers geometric queries about it. The
' constructor stores the vertex list and builds one edge per consecutive vertex pair, with the
' last vertex joined back to the first. Containment and distance queries reuse those edges or the
' same wrap-around indexing. Area depends on the convexity test and rejects non-convex shapes, and
' LinesToPixels draws every edge through the raster utility. The passed list is kept by reference,
' so later changes to it alter Vertices but not the precomputed Bordes.
Imports AForge
Imports AForge.Math.Geometry
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces.ImageUtilitiesFactory
Imports Lorvivex.ImageUtilities.Interfaces.Utilities

Public Class Poligono
    Implements IPoligono

#Region " Atributos "

    ''' <summary>
    ''' Raster helper used only by LinesToPixels.
    ''' </summary>
    Private _utlRaster As IUtlRaster = NewUtlRaster()
    Private _vertices As List(Of IntPoint) = Nothing
    Private _bordes As List(Of LineSegment)

#End Region '/Atributos


#Region " Propiedades "

    Public ReadOnly Property Vertices As List(Of IntPoint) Implements IPoligono.Vertices
        Get
            Return _vertices
        End Get
    End Property

    Public ReadOnly Property Bordes As List(Of LineSegment) Implements IPoligono.Bordes
        Get
            Return _bordes
        End Get
    End Property

#End Region '/Propiedades


    Public Sub New(verticesPoligono As List(Of IntPoint))
        _vertices = verticesPoligono

        Dim bordes As List(Of LineSegment) = New List(Of LineSegment)
        For i As Integer = 0 To Me.Vertices.Count - 1
            ' Edge i joins vertex i to vertex (i+1) Mod Count, so with four vertices the last edge
            ' runs from index 3 back to 0; an empty list yields no edges.
            Dim iMasUno = (i + 1) Mod Me.Vertices.Count
            bordes.Add(New LineSegment(Me.Vertices(i), Me.Vertices(iMasUno)))
        Next
        _bordes = bordes
    End Sub


    Public Function PointInPolygon(point As IntPoint) As Boolean Implements IPoligono.PointInPolygon
        ' Points at distance 0 from any edge are accepted outright, so boundary points count as
        ' inside whatever the parity test below would say.
        If _bordes.Any(Function(f) (f.DistanceToPoint(point) = 0)) Then
            Return True
        End If

        ' Even-odd ray casting: j trails i, so each pass examines edge (j,i), starting with the
        ' closing edge from the last vertex to the first.
        Dim j = Me.Vertices.Count - 1
        Dim res As Boolean = False
        For i = 0 To Me.Vertices.Count - 1
            ' The edge must straddle the point's Y, with one end strictly below and the other at
            ' or above; this half-open rule counts a shared vertex once and skips horizontal
            ' edges, so the division below never has a zero divisor.
            If (Me.Vertices(i).Y < point.Y AndAlso Me.Vertices(j).Y >= point.Y) OrElse (Me.Vertices(j).Y < point.Y AndAlso Me.Vertices(i).Y >= point.Y) Then
                ' X where the edge crosses the point's horizontal line; each crossing left of the
                ' point flips res. For the square (0,0),(4,0),(4,4),(0,4) and point (2,2), the
                ' crossings are at x=4 and x=0, only x=0 is left of 2, so res ends True.
                If (Me.Vertices(i).X + (point.Y - Me.Vertices(i).Y) / (Me.Vertices(j).Y - Me.Vertices(i).Y) * (Me.Vertices(j).X - Me.Vertices(i).X)) < point.X Then
                    res = Not res
                End If
            End If
            j = i
        Next
        Return res
    End Function

    Public Function ContieneA(poligono As IPoligono) As Boolean Implements IPoligono.ContieneA
        ' Decided from vertices alone: every vertex of the other polygon must be inside or on this
        ' one.
        For Each vértice In poligono.Vertices
            If Not Me.PointInPolygon(vértice) Then
                Return False
            End If
        Next vértice
        Return True
    End Function

    Public Function DistanceToPoint(p As IntPoint) As Double Implements IPoligono.DistanceToPoint
        ' Nearest edge distance; Min throws on a polygon with no edges.
        Return _bordes.Min(Function(l) l.DistanceToPoint(p))
    End Function

    ''' <summary>Devuelve la distancia entre dos polígonos. Si sus bordes se tocan, devolverá 0.<br/>
    ''' Esta función es muy costosa en términos de performance.</summary>
    ''' <param name="pol"></param>
    ''' <returns></returns>
    ''' <remarks>Basada en https://stackoverflow.com/a/37375726/1248177 </remarks>
    Public Function DistanceToPoligono(pol As IPoligono) As Double Implements IPoligono.DistanceToPoligono
        ' Every pair of edges is compared, so cost grows with the product of both edge counts.
        Dim distancia As Single = Single.PositiveInfinity

        For Each segmento In _bordes
            For Each segmentoA In pol.Bordes

                'Test if either of them intersects ... if they do it's automatically distance of 0
                Dim line1 = CType(segmento, Line)
                Dim line2 = CType(segmentoA, Line)
                ' Intersection is tested only when the two supporting lines differ; for collinear
                ' edges that overlap, an endpoint lies on the other edge and the distances below
                ' give 0.
                If Not line1 = line2 Then
                    If (line1.IsVertical And line2.IsVertical And line1.Intercept = line2.Intercept) = False Then
                        'Not parallel nor equal (colineal)
                        If segmento.GetIntersectionWith(segmentoA).HasValue Then
                            Return 0
                        End If
                    End If
                End If

                ' Two segments that do not cross are closest at one of their four endpoints, so
                ' the smallest endpoint-to-segment distance is the distance for this pair.
                Dim menor As Single = New List(Of Single) From {segmento.DistanceToPoint(segmentoA.Start),
                        segmento.DistanceToPoint(segmentoA.End),
                        segmentoA.DistanceToPoint(segmento.Start),
                        segmentoA.DistanceToPoint(segmento.End)}.Min()

                If menor < distancia Then
                    distancia = menor
                End If
            Next
        Next

        Return distancia
    End Function


    Public Function Area() As Double Implements IPoligono.Area
        If Not Me.EsConvexo() Then
            Throw New NotImplementedException("El método sólo es aplicable a polígonos convexos")
        End If

        ' Copy, so removing vertices leaves _vertices intact.
        Dim verticesRestantes As List(Of IntPoint) = _vertices.ToList()
        Dim areaTotal = 0.0
        ' Fan triangulation: each pass takes the first three remaining vertices, adds base p1-p2
        ' times the middle vertex's distance to that line, halved, then drops the middle vertex.
        ' For the square (0,0),(4,0),(4,4),(0,4) this gives 8 + 8 = 16.
        While verticesRestantes.Count >= 3
            Dim p1 As IntPoint = verticesRestantes(0)
            Dim pic As IntPoint = verticesRestantes(1)
            Dim p2 As IntPoint = verticesRestantes(2)

            Dim ls As LineSegment = New LineSegment(p1, p2)
            Dim triangleBase = ls.Length
            Dim triangleHeigth = CType(ls, Line).DistanceToPoint(pic)
            Dim triangleArea As Single = triangleBase * triangleHeigth / 2
            areaTotal += triangleArea
            verticesRestantes.Remove(pic)
        End While
        Return areaTotal
    End Function

    ''' <summary>Determina si el polígono es o no Convexo.</summary>
    ''' <returns></returns>
    Public Function EsConvexo() As Boolean Implements IPoligono.EsConvexo
        ' Zero cross products set neither flag, so collinear or repeated vertices never make the
        ' polygon non-convex.
        Dim esPositivo As Boolean = False
        Dim esNegativo As Boolean = False

        For i As Integer = 0 To _vertices.Count - 1
            ' Para cada arista.
            Dim p As IntPoint = _vertices(i)
            ' Wrap-around indices let the last two triples turn through the first vertices.
            Dim pMas1 As IntPoint = _vertices((i + 1) Mod _vertices.Count)
            Dim pMas2 As IntPoint = _vertices((i + 2) Mod _vertices.Count)

            ' Se calcula el producto vectorial (pMas1 - p) x (pMas2 - pmas1)
            ' Si cambia de signo, entonces es concavo.
            ' De hecho si es cero, hay varias opciones: No convexo, coincidente o colineal.
            ' de momento (por la circunscrita fina serviría). Veremos qué sucede con la "ajustada"
            Dim producto As Integer = ProductoCruzado(p, pMas1, pMas2)
            If producto > 0 Then
                esPositivo = True
            ElseIf producto < 0 Then
                esNegativo = True
            End If

            ' Se cambia de signo, Es cóncavo
            If esPositivo And esNegativo Then
                Return False
            End If
        Next
        ' Also reached with fewer than three vertices or when all are collinear.
        Return True
    End Function

    ''' <summary>
    ''' Z component of the cross product of consecutive edge vectors; its sign gives the turn
    ''' direction at pMas1.
    ''' </summary>
    Private Function ProductoCruzado(p As IntPoint, pMas1 As IntPoint, pMas2 As IntPoint) As Integer
        Dim xa As Integer = pMas1.X - p.X
        Dim ya As Integer = pMas1.Y - p.Y
        Dim xb As Integer = pMas2.X - pMas1.X
        Dim yb As Integer = pMas2.Y - pMas1.Y

        Return xa * yb - ya * xb
    End Function

    Public Function LinesToPixels() As List(Of IntPoint) Implements IPoligono.LinesToPixels
        Dim bordePolígono As List(Of IntPoint) = New List(Of IntPoint)
        For i As Integer = 0 To _vertices.Count - 1
            Dim iMasUno = (i + 1) Mod _vertices.Count
            Dim pixelesLineaI = _utlRaster.RasterLine(_vertices(i), _vertices(iMasUno))
            For Each pixel In pixelesLineaI
                bordePolígono.Add(pixel)
            Next pixel
        Next i
        ' Adjacent edges share an endpoint, so Distinct removes those repeats while keeping
        ' first-seen order.
        Return bordePolígono.Distinct().ToList()
    End Function
End Class
