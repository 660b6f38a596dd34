' Rasterizes geometric shapes into lists of integer pixel coordinates (AForge IntPoint): lines,
' circle outlines, filled discs, rings, upper half-discs, squares, rectangles and ellipses. Other
' helpers draw such lists on a GDI+ Graphics, clip them to a containing Rectangle, shift them, or
' build a square Rectangle around a point. The integer outline from RasterCircurferencia is the
' base of the disc, ring and half-disc fills, which group its points by row and fill each row
' between its leftmost and rightmost X. The ellipse routines share incx/incy, which update step
' counters and error terms through ByRef arguments. The class has no fields, so its methods can be
' called in any order.
Imports System.Drawing

Namespace DigiIdentidad.OMR.Acuses
Public Class UtlRaster

  
    ''' <summary>
    ''' Draws only the outline: each point from RasterCircurferencia becomes one 1x1 DrawRectangle
    ''' call with the given pen, so any point the rasterizer repeats is drawn again.
    ''' </summary>
    Public Sub PaintCircurference(p As AForge.IntPoint, radio As Integer, g As Graphics, pen As Pen)
        Dim lstCirc = RasterCircurferencia(p.X, p.Y, radio)
        For Each pt In lstCirc
            g.DrawRectangle(pen, pt.X, pt.Y, 1, 1)
        Next
    End Sub

    ''' <summary>
    ''' Same drawing as PaintCircurference but over the filled disc from RasterCirculo, so the
    ''' number of calls grows with the area (21 points for radio 2).
    ''' </summary>
    Public Sub PaintCircle(p As AForge.IntPoint, radio As Integer, g As Graphics, pen As Pen)
        Dim lstCirc = RasterCirculo(p.X, p.Y, radio)
        For Each pt In lstCirc
            g.DrawRectangle(pen, pt.X, pt.Y, 1, 1)
        Next
    End Sub



    ''' <summary>
    ''' Takes no pen and always uses Pens.Green, marking each point with a one-step diagonal line
    ''' from (X,Y) to (X+1,Y+1).
    ''' </summary>
    Public Sub PaintFromPoints(g As Graphics, puntos As List(Of AForge.IntPoint))
        For Each p In puntos
            g.DrawLine(Pens.Green, p.X, p.Y, p.X + 1, p.Y + 1)
        Next
    End Sub

#Region "Rasterizar Linea"

    Public Function RasterLine(startPoint As AForge.IntPoint, endPoint As AForge.IntPoint) As List(Of AForge.IntPoint)
        Return RasterLine(startPoint.X, startPoint.Y, endPoint.X, endPoint.Y)
    End Function

    ''' <summary>
    ''' Integer Bresenham walk from (x0,y0) to (x1,y1), both ends included, in walk order; tx
    ''' carries the dx - dy error and x0, y0 serve as the moving cursor. Example (0,0)-(2,1): dx 2,
    ''' dy 1, tx 1 gives (0,0), then (1,0), then an x step and a y step in the same pass reach
    ''' (2,1).
    ''' </summary>
    Public Function RasterLine(x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer) As List(Of AForge.IntPoint)
        Dim lst As New List(Of AForge.IntPoint)

        Dim dx As Integer = Math.Abs(x1 - x0)
        Dim dy As Integer = Math.Abs(y1 - y0)
        ' When the coordinates on an axis are equal the step is -1, but it is never applied,
        ' because with dx 0 (or dy 0) the matching error test never passes.
        Dim sx As Integer = If(x0 < x1, 1, -1)
        Dim sy As Integer = If(y0 < y1, 1, -1)
        Dim tx As Integer = dx - dy


        Dim e2 As Integer

        While True
            lst.Add(New AForge.IntPoint(x0, y0))

            ' A zero-length line still returns its single point, because the point is added before
            ' this check.
            If x0 = x1 And y0 = y1 Then
                Exit While
            End If

            e2 = 2 * tx

            If e2 > -dy Then
                tx = tx - dy
                x0 = x0 + sx
            End If

            ' This check sits between the two axis moves, so the loop stops as soon as the x move
            ' lands on the end point and adds it here. Otherwise the next pass adds it at the top,
            ' so each point is added once.
            If x0 = x1 And y0 = y1 Then
                lst.Add(New AForge.IntPoint(x0, y0))
                Exit While
            End If

            If e2 < dx Then
                tx = tx + dx
                y0 = y0 + sy
            End If
        End While

        Return lst

    End Function


#End Region


#Region "Rasterizar Circunferencia"

    ''' <summary>
    ''' Integer circle outline centered on (x0,y0): x climbs from -r to 0 while y grows from 0, and
    ''' each pass adds one point per quadrant, each rotated 90 degrees from the last. The parameter
    ''' r is reused to hold the error before the steps. Example r 2 gives 12 points: the 4 axis ends
    ''' plus 8 others. r 0 runs the body once and returns the center four times; the list is not
    ''' de-duplicated.
    ''' </summary>
    Private Function RasterCircurferencia(x0 As Integer, y0 As Integer, r As Integer) As List(Of AForge.IntPoint)
        Dim lst As New List(Of AForge.IntPoint)
        Dim x = -r
        Dim y = 0

        Dim t2 = 2 - 2 * r

        Do
            lst.Add(New AForge.IntPoint(x0 - x, y0 + y))
            lst.Add(New AForge.IntPoint(x0 - y, y0 - x))
            lst.Add(New AForge.IntPoint(x0 + x, y0 - y))
            lst.Add(New AForge.IntPoint(x0 + y, y0 + x))

            ' The error before either step decides both moves: r <= y steps y, and r > x or the
            ' updated t2 > y steps x, so a single pass can move diagonally.
            r = t2
            If r <= y Then
                y += 1
                t2 += (y * 2 + 1)
            End If

            If r > x OrElse t2 > y Then
                x += 1
                t2 += (x * 2 + 1)
            End If
        Loop While x < 0

        Return lst

    End Function

#End Region


#Region "Rasterizar Cículo"

    ''' <summary>
    ''' Filled disc: the outline is grouped by row, and each row is filled from its smallest to its
    ''' largest X, rows top to bottom. Example radius 2 gives row widths 3, 5, 5, 5, 3, that is 21
    ''' points with no repeats.
    ''' </summary>
    Public Function RasterCirculo(x0 As Integer, y0 As Integer, radius As Integer) As List(Of AForge.IntPoint)
        Dim r As New List(Of AForge.IntPoint)
        Dim lst0 = RasterCircurferencia(x0, y0, radius)

        Dim query = From p In lst0
                    Group By y = p.Y Into Group
                    Select y, minX = Group.Min(Function(gp) gp.X), maxX = Group.Max(Function(gp) gp.X)
                    Order By y

        For Each p In query
            For i = p.minX To p.maxX
                r.Add(New AForge.IntPoint(i, p.y))
            Next
        Next
        Return r
    End Function

    ''' <summary>
    ''' Ring between two concentric outlines, built over the outer outline's rows. Rows the inner
    ''' circle does not reach are filled completely. Other rows get two inclusive spans, from the
    ''' outer left edge to the inner left edge and from the inner right edge to the outer right
    ''' edge, so the inner outline pixels belong to the ring.
    ''' </summary>
    Public Function RasterAnillo(x0 As Integer, y0 As Integer, radioInterior As Integer, radioExterior As Integer) As List(Of AForge.IntPoint)
        Dim r As New List(Of AForge.IntPoint)
        Dim lstCircInt = RasterCircurferencia(x0, y0, radioInterior)
        Dim lstCircOut = RasterCircurferencia(x0, y0, radioExterior)

        Dim queryCircInt = From p In lstCircInt
                           Group By y = p.Y Into Group
                           Select y, minX = Group.Min(Function(gp) gp.X), maxX = Group.Max(Function(gp) gp.X)
                           Order By y

        Dim queryCircOut = From p In lstCircOut
                           Group By y = p.Y Into Group
                           Select y, minX = Group.Min(Function(gp) gp.X), maxX = Group.Max(Function(gp) gp.X)
                           Order By y


        For Each p In queryCircOut
            ' queryCircInt is a deferred LINQ query, so it is regrouped for each outer row. At
            ' most one row matches because rows are grouped by Y, and the anonymous row type is a
            ' class, so no match yields Nothing.
            Dim seg = (From s In queryCircInt Where s.y = p.y).SingleOrDefault
            If seg Is Nothing Then
                'No hay buecos
                For i = p.minX To p.maxX
                    r.Add(New AForge.IntPoint(i, p.y))
                Next
            Else


                'Linea izquierda [p.start,li.start]
                For i = p.minX To seg.minX
                    ' Example with inner 1, outer 2 and center (0,0): row -1 has outer -2..2 and
                    ' inner 0..0, so the spans -2..0 and 0..2 both contain (0,-1). Row 0 gives
                    ' -2..-1 and 1..2, which leaves the center out.
                    r.Add(New AForge.IntPoint(i, p.y))
                Next
                'Lina derecha[lj.end,p.end]
                For i = seg.maxX To p.maxX
                    r.Add(New AForge.IntPoint(i, p.y))
                Next
            End If
        Next

        Return r

    End Function

    Public Function RasterAnilloExcluirOutOfBounds(x0 As Integer, y0 As Integer, radioInterior As Integer, radioExterior As Integer, rectanguloContenedor As Rectangle) As List(Of AForge.IntPoint)
        Dim rr = RasterAnillo(x0, y0, radioInterior, radioExterior)
        ' Rectangle.Contains treats Right and Bottom as outside, so a point at X = Left + Width is
        ' dropped.
        rr.RemoveAll(Function(p) Not rectanguloContenedor.Contains(New Point(p.X, p.Y)))
        Return rr
    End Function

    ''' <summary>
    ''' Upper half-disc in image coordinates, where Y grows downward: only outline points with Y
    ''' &lt;= y0 are kept before the row fill, so the center row is included at full width.
    ''' </summary>
    Public Function RasterSemicirculoSuperior(x0 As Integer, y0 As Integer, radius As Integer) As List(Of AForge.IntPoint)
        Dim r As New List(Of AForge.IntPoint)
        Dim queryCirc = From p In RasterCircurferencia(x0, y0, radius)
                        Where p.Y <= y0
                        Group By y = p.Y Into Group
                        Select y, minX = Group.Min(Function(gp) gp.X), maxX = Group.Max(Function(gp) gp.X)
                        Order By y

        For Each p In queryCirc
            For i = p.minX To p.maxX
                r.Add(New AForge.IntPoint(i, p.y))
            Next
        Next

        Return r


    End Function

    Public Function RasterSemicirculoSuperiorExcluirOutOfBounds(x0 As Integer, y0 As Integer, radius As Integer, rectanguloContenedor As Rectangle) As List(Of AForge.IntPoint)
        Dim rr = RasterSemicirculoSuperior(x0, y0, radius)
        ' List.Remove deletes the first point equal to the center, and the filled rows hold it
        ' only once, so the result has no center pixel.
        rr.Remove(New AForge.IntPoint(x0, y0))
        ' Then every point outside the container is dropped, under the same exclusive Right and
        ' Bottom rule.
        rr.RemoveAll(Function(p)
                         Dim outb As Boolean
                         Dim pt = New Point(p.X, p.Y)
                         If rectanguloContenedor.Contains(pt) Then
                             outb = False
                         Else
                             outb = True
                         End If
                         Return outb
                     End Function)

        Return rr
    End Function

    ''' <summary>
    ''' Filled disc built from vertical columns. A full cross through the center comes first. Then,
    ''' for each step k, the code adds the columns at x0 +/- k spanning y0 +/- j and the columns at
    ''' x0 +/- j spanning y0 +/- k. Here x is the midpoint decision, which lowers j once it is not
    ''' negative. Distinct removes the overlaps at the end. Radius 2 ends with columns of 3, 5, 5,
    ''' 5, 3 points, the same 21 as RasterCirculo but in column order.
    ''' </summary>
    Public Function RasterCirculo_OldV1(x0 As Integer, y0 As Integer, radius As Integer) As List(Of AForge.IntPoint)
        Dim r As New List(Of AForge.IntPoint)
        Dim x As Integer = 1 - radius
        Dim y As Integer = 1
        Dim xd As Integer = -2 * radius
        Dim k As Integer = 0
        Dim j As Integer = radius


        For i = y0 - radius To y0 + radius
            r.Add(New AForge.IntPoint(x0, i))
        Next
        For b = x0 - radius To x0 + radius
            r.Add(New AForge.IntPoint(b, y0))
        Next

        Do While k < j
            If x >= 0 Then
                j -= 1
                xd += 2
                x += xd

            End If

            k += 1
            y += 2
            x += y
            '                    [x0-k, y0-j] [x0+k, y0-j]
            '                    [x0-j, y0-k] [x0+j, y0-k]
            '                    [x0-j, y0+k] [x0+j, y0+k]
            '                    [x0-k, y0+j] [x0+k, y0+j]
            For i = y0 - j To y0 + j
                r.Add(New AForge.IntPoint(x0 - k, i))
            Next
            For i = y0 - k To y0 + k
                r.Add(New AForge.IntPoint(x0 - j, i))
            Next

            For i = y0 - j To y0 + j
                r.Add(New AForge.IntPoint(x0 + k, i))
            Next
            For i = y0 - k To y0 + k
                r.Add(New AForge.IntPoint(x0 + j, i))
            Next
        Loop

        Return r.Distinct().ToList()
    End Function

#End Region

#Region "Rasterizar Cuadrado"

    ''' <summary>
    ''' Outline of a square whose top-left corner is p and whose side is radio pixels, not a
    ''' centered square. Each side includes both of its corners, so every corner appears twice and
    ''' radio 1 gives p four times; radio 0 or less gives an empty list.
    ''' </summary>
    Public Function RasterCuadrado(p As AForge.IntPoint, radio As Integer) As List(Of AForge.IntPoint)
        'de radio2:
        ' ======  =======
        ' 1 lado:[p.X, p.Y] [p.X+radio-1, p.Y]
        ' 2 lado:[p.X+radio-1, p.Y] [p.X+radio-1, p.Y+radio-1]
        ' 3 lado: [p.X+radio-1, p.Y+radio-1] [p.X,p.Y+radio-1]
        ' 4 lado: [p.X, p.Y+radio-1] [p.X,p.Y]
        Dim r As New List(Of AForge.IntPoint)
        '1 1 lado:[p.X, p.Y] [p.X+radio-1, p.Y]
        For i = p.X To p.X + radio - 1
            r.Add(New AForge.IntPoint(i, p.Y))
        Next
        '2 lado:[p.X+radio-1, p.Y] [p.X+radio-1, p.Y+radio-1]
        For i = p.Y To p.Y + radio - 1
            r.Add(New AForge.IntPoint(p.X + radio - 1, i))
        Next
        '3 lado: [p.X+radio-1, p.Y+radio-1] [p.X,p.Y+radio-1]
        For i = p.X To p.X + radio - 1
            r.Add(New AForge.IntPoint(i, p.Y + radio - 1))
        Next
        '4 lado: [p.X, p.Y+radio-1] [p.X,p.Y]
        For i = p.Y To p.Y + radio - 1
            r.Add(New AForge.IntPoint(p.X, i))
        Next

        Return r
    End Function

    ''' <summary>
    ''' Devuelve una lista con 4 pols que generan un rectángulo de 'size' poniendo como centro 'centro'
    ''' </summary>
    ''' <param name="centro"></param>
    ''' <param name="tam"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function rasterRectanguloFromCentro(centro As AForge.IntPoint, tam As Size) As List(Of AForge.IntPoint)
        ' Half sizes use integer division, so an even size gives an odd side: Width 4 gives halfW
        ' 2 and columns centro.X-2..centro.X+2, five wide. Both loops add the corners, so each
        ' corner appears twice.
        Dim r As New List(Of AForge.IntPoint)
        Dim halfW = tam.Width \ 2
        Dim halfH = tam.Height \ 2
        For i = centro.X - halfW To centro.X + halfW
            r.Add(New AForge.IntPoint(i, centro.Y - halfH))
            r.Add(New AForge.IntPoint(i, centro.Y + halfH))
        Next

        For i = centro.Y - halfH To centro.Y + halfH
            r.Add(New AForge.IntPoint(centro.X - halfW, i))
            r.Add(New AForge.IntPoint(centro.X + halfW, i))
        Next
        Return r
    End Function


    ''' <summary>
    ''' Raterizar el area de un cuadrado de radio? p modelo de posición: centro / top-left, ?
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="radio"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RasterCuadradoAreaPoints(p As AForge.IntPoint, radio As Integer) As List(Of AForge.IntPoint)

        ' Every pixel of a radio by radio square with p as its top-left corner, column by column
        ' (X outer, Y inner).
        Dim r As New List(Of AForge.IntPoint)
        For i = p.X To p.X + radio - 1
            For j = p.Y To p.Y + radio - 1
                r.Add(New AForge.IntPoint(i, j))
            Next
        Next

        Return r
    End Function

#End Region


#Region "Rasterizar Elipse"

    ''' <summary>
    ''' Midpoint ellipse outline with horizontal semi-axis a and vertical semi-axis b. It walks one
    ''' quadrant from (0,b) toward (a,0) and mirrors each point into all four quadrants. Squares are
    ''' kept in Long; aa2 / 4 is floating division, and CLng rounds the result to the nearest
    ''' integer, ties to even.
    ''' </summary>
    Public Function RasterEllipse(xc As Integer, yc As Integer, a As Integer, b As Integer) As List(Of AForge.IntPoint)
        'https://en.wikipedia.org/wiki/Midpoint_ellipse_algorithm
        Dim r As New List(Of AForge.IntPoint)
        Dim x = 0
        Dim y = b
        Dim aa2 = a * CLng(a)
        Dim bb2 = b * CLng(b)
        Dim fx2 = CLng(-(aa2 / 4 + a Mod 2 + bb2))
        Dim fy2 = CLng(-(bb2 / 4 + b Mod 2 + aa2))
        Dim err2 = CLng(-(bb2 / 4 + b Mod 2))
        ' Go by position, not by name: dxt here is the running error, dyt and d2xt are its
        ' per-step changes along x and y, and d2yt and aa2x2 are their second differences; incx
        ' and incy receive them in those roles.
        Dim dxt = -aa2 * y
        Dim dyt = CLng(2 * bb2) * x
        Dim d2xt = -2 * aa2 * y
        Dim d2yt = 2 * bb2
        Dim aa2x2 = 2 * aa2

        While y >= 0 AndAlso x <= a
            r.Add(New AForge.IntPoint(xc + x, yc + y))
            ' Points on an axis are mirrored only where they are distinct: x 0 adds (xc,yc+y) and
            ' (xc,yc-y), y 0 adds (xc+x,yc) and (xc-x,yc), and the center alone is added once.
            If x <> 0 OrElse y <> 0 Then
                r.Add(New AForge.IntPoint(xc - x, yc - y))
            End If
            If x <> 0 AndAlso y <> 0 Then
                r.Add(New AForge.IntPoint(xc + x, yc - y))
                r.Add(New AForge.IntPoint(xc - x, yc + y))
            End If


            ' The first test steps x only, the second steps y only, and otherwise both step
            ' together as a diagonal move.
            If dxt + bb2 * x <= fx2 OrElse dxt + aa2 * y <= err2 Then
                incx(x, dxt, dyt, d2yt)
            ElseIf dxt - aa2 * y > fy2 Then
                incy(y, dxt, d2xt, aa2x2)
            Else
                incx(x, dxt, dyt, d2yt)
                incy(y, dxt, d2xt, aa2x2)
            End If


        End While
        Return r
    End Function

    ''' <summary>
    ''' Filled ellipse as horizontal spans. yPrev always equals 2x+1, so each span runs from xc-x to
    ''' xc+x. A span is emitted just before each y step, using x before any diagonal x step, for row
    ''' yc-y and its mirror yc+y; row yc itself is emitted only once.
    ''' </summary>
    Public Function RasterEllipseArea(xc As Integer, yc As Integer, a As Integer, b As Integer) As List(Of AForge.IntPoint)
        Dim r As New List(Of AForge.IntPoint)
        Dim x = 0
        Dim y = b
        Dim yPrev = 1
        Dim aa2 = a * CLng(a)
        Dim bb2 = b * CLng(b)
        Dim fx2 = CLng(-(aa2 / 4 + a Mod 2 + bb2))
        Dim fy2 = CLng(-(bb2 / 4 + b Mod 2 + aa2))
        Dim err2 = CLng(-(bb2 / 4 + b Mod 2))
        Dim dxt = -aa2 * y
        Dim dyt = CLng(2 * bb2) * x
        Dim d2xt = -2 * aa2 * y
        Dim d2yt = 2 * bb2
        Dim aa2x2 = 2 * aa2

        While y >= 0 AndAlso x <= a

            If dxt + bb2 * x <= fx2 OrElse dxt + aa2 * y <= err2 Then
                incx(x, dxt, dyt, d2yt)
                yPrev += 2
            ElseIf dxt - aa2 * y > fy2 Then
                r.AddRange(RasterHorizontalSegment(New AForge.IntPoint(xc - x, yc - y), yPrev))
                If y <> 0 Then
                    r.AddRange(RasterHorizontalSegment(New AForge.IntPoint(xc - x, yc + y), yPrev))
                End If
                incy(y, dxt, d2xt, aa2x2)
            Else
                r.AddRange(RasterHorizontalSegment(New AForge.IntPoint(xc - x, yc - y), yPrev))
                If y <> 0 Then
                    r.AddRange(RasterHorizontalSegment(New AForge.IntPoint(xc - x, yc + y), yPrev))
                End If
                incx(x, dxt, dyt, d2yt)
                incy(y, dxt, d2xt, aa2x2)
                yPrev += 2
            End If


        End While

        ' With b 0 the y error terms stay zero, so the loop only steps x and emits no span; the
        ' single row of width 2a+1 is added here instead. a 0 with b 0 gives just (xc,yc).
        If b = 0 Then
            r.AddRange(RasterHorizontalSegment(New AForge.IntPoint(xc - a, yc), 2 * a + 1))
        End If

        Return r
    End Function
    ''' <summary>
    ''' Steps x by one, then adds the second difference to the first difference and that to the
    ''' error, so the error reflects the new x.
    ''' </summary>
    Private Sub incx(ByRef x As Integer, ByRef t As Integer, ByRef dxt As Integer, d2xt As Integer)
        x += 1
        dxt += d2xt
        t += dxt
    End Sub

    ''' <summary>
    ''' Steps y down by one, then updates the y difference and the error the same way as incx does
    ''' for x.
    ''' </summary>
    Private Sub incy(ByRef y As Integer, ByRef t As Integer, ByRef dyt As Integer, ByRef d2yt As Integer)
        y -= 1
        dyt += d2yt
        t += dyt
    End Sub

    ''' <summary>
    ''' Returns width points from p to the right along its row; width 0 or less gives an empty list.
    ''' </summary>
    Private Function RasterHorizontalSegment(p As AForge.IntPoint, width As Integer) As List(Of AForge.IntPoint)
        Dim r As New List(Of AForge.IntPoint)
        For x = p.X To p.X + width - 1
            r.Add(New AForge.IntPoint(x, p.Y))
        Next
        Return r
    End Function

#End Region


    Public Function PosicionarRectanguloEnPunto(p As AForge.IntPoint, radio As Integer, rectanguloContenedor As Rectangle) As Rectangle
        Return PosicionarRectanguloEnPunto(p.X, p.Y, radio, rectanguloContenedor)
    End Function
    ''' <summary>
    ''' Square of side 2*radio+1 centered on (x,y) and clamped to the container; Right and Bottom
    ''' are exclusive, so the last usable column is Right-1. Example: container (0,0,100,100), point
    ''' (3,50), radio 5 gives l -2 raised to 0, r 8, t 45, b 55, so Rectangle(0,45,9,11).
    ''' </summary>
    Public Function PosicionarRectanguloEnPunto(x As Integer, y As Integer, radio As Integer, rectanguloContenedor As Rectangle) As Rectangle
        Dim l = x - radio
        Dim r = x + radio
        If l < rectanguloContenedor.Left Then l = rectanguloContenedor.Left
        If r > rectanguloContenedor.Right - 1 Then r = rectanguloContenedor.Right - 1
        Dim t = y - radio
        Dim b = y + radio

        If t < rectanguloContenedor.Top Then t = rectanguloContenedor.Top
        If b > rectanguloContenedor.Bottom - 1 Then b = rectanguloContenedor.Bottom - 1

        Return New Rectangle(l, t, r - l + 1, b - t + 1)
    End Function

    Public Function PosicionarRectanguloEnPuntoNoCheck(p As AForge.IntPoint, tamCuadrado As Integer, rectanguloContenedor As Rectangle) As Rectangle
        ' Integer division drops the remainder. tamCuadrado 5 gives half 2 and side 5, 4 also gives side 5,
        ' and 7 gives half 3 and side 7. Nothing is clamped to the container here.
        Dim half = tamCuadrado \ 2
        Dim l = p.X - half
        Dim r = p.X + half
        Dim t = p.Y - half
        Dim b = p.Y + half
        Return New Rectangle(l, t, r - l + 1, b - t + 1)
    End Function

    ''' <summary>
    ''' Builds a new list in the same order with every point shifted; the input list is left
    ''' unchanged.
    ''' </summary>
    Public Function ApplyOffset(lista As List(Of AForge.IntPoint), xOffset As Integer, yOffSet As Integer) As List(Of AForge.IntPoint)
        Dim r As New List(Of AForge.IntPoint)
        lista.ForEach(Sub(p)
                          Dim p1 = New AForge.IntPoint(p.X + xOffset, p.Y + yOffSet)
                          r.Add(p1)
                      End Sub)
        Return r

    End Function

End Class
End Namespace
