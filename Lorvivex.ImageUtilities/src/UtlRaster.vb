Imports System.Drawing
Imports AForge
Imports Lorvivex.ImageUtilities.Interfaces.Utilities

Public Class UtlRaster
    Implements Lorvivex.ImageUtilities.Interfaces.Utilities.IUtlRaster


    ''' <summary>
    ''' Pinta en g la circurferencia centrada en p con el radio y del color pen especificados
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="radio"></param>
    ''' <param name="g"></param>
    ''' <param name="pen"></param>
    ''' <remarks></remarks>
    Public Sub PaintCircurference(ByVal p As AForge.IntPoint, ByVal radio As Integer, ByVal g As System.Drawing.Graphics, ByVal pen As Drawing.Pen) Implements Lorvivex.ImageUtilities.Interfaces.Utilities.IUtlRaster.PaintCircurference
        ' The loop reuses p. p is ByVal and the centre is read before the loop starts, so
        ' neither the caller nor the circle is affected.
        Dim puntos As List(Of AForge.IntPoint) = RasterCircurferencia(p.X, p.Y, radio)
        For Each p In puntos
            g.DrawRectangle(pen, p.X, p.Y, 1, 1)
        Next
    End Sub

    ''' <summary>
    ''' Pinta en g el circulo centrado en p con el radio y del color pen especificados
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="radio"></param>
    ''' <param name="g"></param>
    ''' <param name="pen"></param>
    ''' <remarks></remarks>
    Public Sub PaintCircle(ByVal p As AForge.IntPoint, ByVal radio As Integer, ByVal g As System.Drawing.Graphics, ByVal pen As Drawing.Pen) Implements Lorvivex.ImageUtilities.Interfaces.Utilities.IUtlRaster.PaintCircle
        Dim puntos As List(Of AForge.IntPoint) = RasterCirculo(p.X, p.Y, radio)
        For Each p In puntos
            g.DrawRectangle(pen, p.X, p.Y, 1, 1)
        Next
    End Sub

    Public Sub PaintFromPoints(ByVal g As Graphics, ByVal puntos As List(Of IntPoint)) Implements IUtlRaster.PaintFromPoints
        For Each p In puntos
            ' Each point is drawn as a one-step diagonal in a fixed green pen, whatever pen
            ' the other paint methods use.
            g.DrawLine(Drawing.Pens.Green, p.X, p.Y, p.X + 1, p.Y + 1)
        Next
    End Sub

    Public Function RasterLine(startPoint As IntPoint, endPoint As IntPoint) As List(Of IntPoint) Implements IUtlRaster.RasterLine
        Return RasterLine(startPoint.X, startPoint.Y, endPoint.X, endPoint.Y)
    End Function

    ''' <summary>
    ''' Algoritmo Bresenham para línea de rasterización.
    ''' http://rosettacode.org/wiki/Bitmap/Bresenham%27s_line_algorithm#Visual_Basic_.NET
    ''' </summary>
    ''' <param name="x0">coordenada origen X</param>
    ''' <param name="y0">coordenada origen Y</param>
    ''' <param name="x1">coordenada destino X</param>
    ''' <param name="y1">coordenada destino Y</param>
    ''' <returns>Lista de puntos [X, Y] de la línea</returns>
    ''' <remarks></remarks>
    Public Function RasterLine(x0 As Integer, y0 As Integer, x1 As Integer, y1 As Integer) As List(Of IntPoint) Implements Lorvivex.ImageUtilities.Interfaces.Utilities.IUtlRaster.RasterLine
        Dim ret As New List(Of IntPoint)

        Dim dx As Integer = System.Math.Abs(x1 - x0)
        Dim dy As Integer = System.Math.Abs(y1 - y0)
        ' When both coordinates are equal the step is -1, but dx is 0, so the x step branch is
        ' never taken.
        Dim sx As Integer = If(x0 < x1, 1, -1)
        Dim sy As Integer = If(y0 < y1, 1, -1)
        Dim err As Integer = dx - dy
        Dim e2 As Integer

        While True
            ret.Add(New IntPoint(x0, y0))
            If x0 = x1 And y0 = y1 Then
                Exit While
            End If
            e2 = 2 * err
            If e2 > -dy Then
                err = err - dy
                x0 = x0 + sx
            End If
            ' This check after the x step adds the end point and leaves before any y step.
            ' Both ends are included. For (0,0)-(3,1) the result is (0,0),(1,0),(2,1),(3,1),
            ' which is max(dx,dy)+1 points. Equal start and end give one point.
            If x0 = x1 And y0 = y1 Then
                ret.Add(New IntPoint(x0, y0))
                Exit While
            End If
            If e2 < dx Then
                err = err + dx
                y0 = y0 + sy
            End If
        End While

        Return ret
    End Function

    ''' <summary>
    ''' Algoritmo Bresenham para circunferencia de rasterización
    ''' http://en.wikipedia.org/wiki/Bresenham%27s_line_algorithm#C
    ''' </summary>
    ''' <param name="x0"></param>
    ''' <param name="y0"></param>
    ''' <param name="r"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RasterCircurferencia(x0 As Integer, y0 As Integer, r As Integer) As List(Of IntPoint) Implements Lorvivex.ImageUtilities.Interfaces.Utilities.IUtlRaster.RasterCircurferencia
        Dim ret As New List(Of IntPoint)

        ' x runs from -r up to 0, and each pass emits one point per quadrant. For r = 1 the
        ' four points are (x0+1,y0), (x0,y0+1), (x0-1,y0) and (x0,y0-1), and the loop then
        ' stops. With r = 0 the list holds the centre four times.
        Dim x As Integer = -r
        Dim y As Integer = 0
        Dim err As Integer = 2 - 2 * r '/* II Quadrant */ 
        While True
            ret.Add(New IntPoint(x0 - x, y0 + y))


            ret.Add(New IntPoint(x0 - y, y0 - x))


            ret.Add(New IntPoint(x0 + x, y0 - y))


            ret.Add(New IntPoint(x0 + y, y0 + x))

            ' r is reused here as a scratch copy of err, so the radius passed in is no longer
            ' available from this point on.
            r = err
            If r <= y Then
                y += 1
                err += y * 2 + 1
            End If           '/* e_xy+e_y < 0 */ 
            If (r > x OrElse err > y) Then
                x += 1
                err += x * 2 + 1
            End If '/* e_xy+e_x > 0 or no 2nd y-step */ 
            ' The loop exits before the x = 0 pass, which would only repeat the four axis
            ' points already added in the first pass.
            If x >= 0 Then Exit While
        End While
        Return ret
    End Function


    Function RasterCirculo(x0 As Integer, y0 As Integer, radius As Integer) As List(Of IntPoint) Implements Lorvivex.ImageUtilities.Interfaces.Utilities.IUtlRaster.RasterCirculo
        Dim puntos As New List(Of IntPoint)
        Dim circuferencia As List(Of IntPoint) = RasterCircurferencia(x0, y0, radius)


        'aREA
        Dim query = From p As IntPoint In circuferencia _
            Group p By key = p.Y Into Group _
            Select y = key, minX = Group.Min(Function(p As IntPoint) p.X), maxX = Group.Max(Function(p As IntPoint) p.X) Order By y



        ' Each row is filled from its leftmost to its rightmost outline pixel, so repeated
        ' outline points do not produce repeated area points. Rows come out top to bottom.
        For Each item In query
            For x = item.minX To item.maxX
                puntos.Add(New IntPoint(x, item.y))
            Next

        Next


        Return puntos
    End Function

    Function RasterAnillo(x0 As Integer, y0 As Integer, radioInterior As Integer, radioExterior As Integer) As List(Of IntPoint) Implements Interfaces.Utilities.IUtlRaster.RasterAnillo
        Dim puntos As New List(Of IntPoint)
        Dim circuferenciaInterior As List(Of IntPoint) = RasterCircurferencia(x0, y0, radioInterior)
        Dim circurferenciaExterior As List(Of IntPoint) = RasterCircurferencia(x0, y0, radioExterior)


        Dim query = From p As IntPoint In circuferenciaInterior Group p By key = p.Y Into Group _
                    Select y = key, minX = Group.Min(Function(p As IntPoint) p.X), maxX = Group.Max(Function(p As IntPoint) p.X) Order By y

        Dim queryResult = From p As IntPoint In circurferenciaExterior Group p By key = p.Y Into Group _
                          Select y = key, minX = Group.Min(Function(p As IntPoint) p.X), maxX = Group.Max(Function(p As IntPoint) p.X) Order By y


        For Each item In queryResult
            '...el anillo va desde maxX hasta minX
            '...para ir rellenándolo hay que ver si hay varios grupos de la misma y
            Dim fila As Integer = item.y
            ' Grouping leaves one entry per y, so SingleOrDefault cannot see duplicates.
            ' Because the query is deferred, the inner outline is grouped again on every outer
            ' row. Nothing means the row lies above or below the inner circle.
            Dim filaInterior = query.Where(Function(g) g.y = fila).SingleOrDefault()

            ' Both loops are inclusive, so the inner outline pixels are part of the ring and
            ' only the space strictly inside them is left empty.
            If filaInterior Is Nothing Then
                'Si no encuentra un grupo, entonces hay un solo segmento
                For x = item.minX To item.maxX
                    puntos.Add(New IntPoint(x, fila))
                Next
            Else
                'Si hay segmento interior, solo pintar las laterales
                For x = item.minX To filaInterior.minX
                    puntos.Add(New IntPoint(x, fila))
                Next

                For x = filaInterior.maxX To item.maxX
                    puntos.Add(New IntPoint(x, fila))
                Next
            End If


        Next

        Return puntos
    End Function

    Public Function RasterAnilloExcluirOutOfBounds(x0 As Integer, y0 As Integer, radioInterior As Integer, radioExterior As Integer, rectanguloContenedor As Rectangle) As List(Of IntPoint) Implements Interfaces.Utilities.IUtlRaster.RasterAnilloExcluirOutOfBounds
        Dim puntos As List(Of IntPoint) = RasterAnillo(x0, y0, radioInterior, radioExterior)
        ' Rectangle.Contains accepts X <= x < X+Width, so points on the Right and Bottom edges
        ' are dropped.
        puntos.RemoveAll(Function(p) Not rectanguloContenedor.Contains(New Drawing.Point(p.X, p.Y)))
        Return puntos
    End Function

    Function RasterSemicirculoSuperior(x0 As Integer, y0 As Integer, radius As Integer) As List(Of IntPoint) Implements Interfaces.Utilities.IUtlRaster.RasterSemicirculoSuperior
        Dim puntos As New List(Of IntPoint)
        Dim circuferencia As List(Of IntPoint) = RasterCircurferencia(x0, y0, radius)


        'aREA
        Dim query = From p As IntPoint In circuferencia _
            Where p.Y <= y0 _
            Group p By key = p.Y Into Group _
            Select y = key, minX = Group.Min(Function(p As IntPoint) p.X), maxX = Group.Max(Function(p As IntPoint) p.X) Order By y

        For Each item In query
            For x = item.minX To item.maxX
                puntos.Add(New IntPoint(x, item.y))
            Next
        Next

        Return puntos
    End Function

    Function RasterSemicirculoSuperiorExcluirOutOfBounds(x0 As Integer, y0 As Integer, radius As Integer, rectanguloContenedor As Rectangle) As List(Of IntPoint) Implements Interfaces.Utilities.IUtlRaster.RasterSemicirculoSuperiorExcluirOutOfBounds
        Dim puntos As List(Of IntPoint) = RasterSemicirculoSuperior(x0, y0, radius)
        ' Only one copy of the centre exists, because each filled row yields each x once. The
        ' centre is removed before clipping.
        puntos.Remove(New IntPoint(x0, y0))
        puntos.RemoveAll(Function(p) Not rectanguloContenedor.Contains(New Drawing.Point(p.X, p.Y)))
        Return puntos
    End Function

    Function RasterCirculo_OldV1(x0 As Integer, y0 As Integer, radius As Integer) As List(Of IntPoint)

        Dim puntos As New List(Of IntPoint)

        Dim F As Integer = 1 - radius
        Dim ddFx As Integer = 1
        Dim ddFy As Integer = -2 * radius
        Dim x As Integer = 0
        Dim y As Integer = radius

        'dibujo centro
        For px = y0 - radius To y0 + radius
            puntos.Add(New IntPoint(x0, px))
        Next

        For py = x0 - radius To x0 + radius
            puntos.Add(New IntPoint(py, y0))
        Next

        While x < y
            If (F >= 0) Then
                y -= 1
                ddFy += 2
                F += ddFy
            End If

            x += 1
            ddFx += 2
            F += ddFx

            For px = (y0 - y) To y0 + y
                puntos.Add(New IntPoint(x0 - x, px))
            Next

            For px = (y0 - x) To y0 + x
                puntos.Add(New IntPoint(x0 - y, px))
            Next

            For px = y0 - y To y0 + y
                puntos.Add(New IntPoint(x0 + x, px))
            Next

            For px = y0 - x To y0 + x
                puntos.Add(New IntPoint(x0 + y, px))
            Next
        End While

        ' The vertical spans overlap along the axes and between octants, so Distinct is needed
        ' to return each pixel once.
        Return puntos.Distinct.ToList

    End Function

    ''' <summary>
    ''' Devuelve los vértices del rectángulo contenido dentro de un cuadrado
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="radio"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function RasterRectangle(ByVal p As AForge.IntPoint, ByVal radio As Integer) As List(Of AForge.IntPoint) Implements Interfaces.Utilities.IUtlRaster.RasterRectangle
        ' Outline of a radio-by-radio square whose top-left corner is p, not centred on p.
        ' Each edge includes its corners, so corners appear twice. radio = 3 gives 12 entries
        ' but 8 distinct points, and radio <= 0 gives an empty list.
        Dim puntos As New List(Of AForge.IntPoint)

        For x = p.X To p.X + radio - 1
            puntos.Add(New IntPoint(x, p.Y))
        Next

        For y = p.Y To p.Y + radio - 1
            puntos.Add(New IntPoint(p.X + radio - 1, y))
        Next

        For x = p.X To p.X + radio - 1
            puntos.Add(New IntPoint(x, p.Y + radio - 1))
        Next

        For y = p.Y To p.Y + radio - 1
            puntos.Add(New IntPoint(p.X, y))
        Next


        Return puntos
    End Function


    ''' <summary>
    ''' Devuelve los puntos contenidos en el cuadrado dado por p, radio, dentro de un rectangulo contenedor
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="radio"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function RasterRectangleAreaPoints(ByVal p As AForge.IntPoint, ByVal radio As Integer) As List(Of AForge.IntPoint) Implements Interfaces.Utilities.IUtlRaster.RasterRectangleAreaPoints
        ' Returns radio*radio points with p as the top-left corner, column by column. radio <=
        ' 0 gives an empty list.
        Dim puntos As New List(Of AForge.IntPoint)

        For x = p.X To p.X + radio - 1
            For y = p.Y To p.Y + radio - 1
                puntos.Add(New IntPoint(x, y))
            Next
        Next

        Return puntos
    End Function

    ''' <summary>
    ''' Posiciona un rectangulo con centro p y radio radio dado en el interior de un rectángulo dado
    ''' </summary>
    ''' <param name="p">Punto donde situar el centro del rectangulo</param>
    ''' <param name="radio">Radio del rectangulo</param>
    ''' <param name="rectanguloContenedor">Rectángulo dentro del cual queremos situar el primer rectangulo</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function PosicionarRectanguloEnPunto(ByVal p As AForge.IntPoint, ByVal radio As Integer, ByVal rectanguloContenedor As Rectangle) As Rectangle Implements IUtlRaster.PosicionarRectanguloEnPunto
        Return PosicionarRectanguloEnPunto(p.X, p.Y, radio, rectanguloContenedor)
    End Function

    ''' <summary>
    ''' Posiciona un rectángulo con centro en x, y y radio dados dentro de otro rectangulo contenedor.
    ''' Si el rectángulo pasa a chocar, se ajusta
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="radio"></param>
    ''' <param name="rectanguloContenedor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function PosicionarRectanguloEnPunto(ByVal x As Integer, ByVal y As Integer, ByVal radio As Integer, ByVal rectanguloContenedor As Rectangle) As Rectangle Implements IUtlRaster.PosicionarRectanguloEnPunto
        Dim leftPos As Integer = x - radio
        Dim rightPos As Integer = x + radio

        If leftPos < rectanguloContenedor.Left Then
            leftPos = rectanguloContenedor.Left
        End If

        If rightPos > rectanguloContenedor.Right - 1 Then
            rightPos = rectanguloContenedor.Right - 1
        End If

        Dim topPos As Integer = y - radio
        Dim bottomPos As Integer = y + radio

        If topPos < rectanguloContenedor.Top Then
            topPos = rectanguloContenedor.Top
        End If

        If bottomPos > rectanguloContenedor.Bottom - 1 Then
            bottomPos = rectanguloContenedor.Bottom - 1
        End If

        ' The span is x-radio to x+radio inclusive, so the width is 2*radio+1. With x=5 and
        ' radio=3 in (0,0,100,100) this gives left 2 and width 7. Clamping shrinks the
        ' rectangle instead of moving it, so near an edge it is no longer centred: at x=1 the
        ' left becomes 0 and the width 5.
        Return New Rectangle(leftPos, topPos, rightPos - leftPos + 1, bottomPos - topPos + 1)
    End Function


    ''' <summary>
    ''' Posiciona sobre la maxima área cuadrada posible de tamaño tamanCuadrado dentro de rectanguloContenedor
    ''' de tal manera que quede centrado sobre p.
    ''' </summary>
    ''' <param name="p"></param>
    ''' <param name="tamCuadrado"></param>
    ''' <param name="rectanguloContenedor"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function PosicionarRectanguloEnPuntoNoCheck(ByVal p As AForge.IntPoint, ByVal tamCuadrado As Integer, ByVal rectanguloContenedor As Rectangle) As Rectangle Implements Interfaces.Utilities.IUtlRaster.PosicionarRectanguloEnPuntoNoCheck
        ' tamCuadrado \ 2 is an integer division that truncates. So 5 gives 2 and 7 gives 3,
        ' and the width 2*radio+1 comes out as 5 for 5, 7 for 7 and 5 for 4.
        ' rectanguloContenedor does not affect the result.
        Dim radio As Integer = tamCuadrado \ 2
        Dim leftPos As Integer = p.X - radio
        Dim rightPos As Integer = p.X + radio
        Dim topPos As Integer = p.Y - radio
        Dim bottomPos As Integer = p.Y + radio

        Return New Rectangle(leftPos, topPos, rightPos - leftPos + 1, bottomPos - topPos + 1)
    End Function

    ''' <summary>
    ''' Aplica un offset a cada uno de los puntos que contiene una lista dada para
    ''' convertir coordenadas relativas
    ''' </summary>
    ''' <param name="lista"></param>
    ''' <param name="xOffset"></param>
    ''' <param name="yOffSet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ApplyOffset(lista As List(Of IntPoint), xOffset As Integer, yOffSet As Integer) As List(Of IntPoint) Implements IUtlRaster.ApplyOffset
        Dim ret As New List(Of IntPoint)
        ' A new list is returned and the input list is left unchanged.
        lista.ForEach(Sub(p) ret.Add(New IntPoint(p.X + xOffset, p.Y + yOffSet)))
        Return ret
    End Function
End Class
