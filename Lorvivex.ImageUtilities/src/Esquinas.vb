' Holds the four corners of a quadrilateral as AForge integer points and converts them to and from
' lists, point arrays and edge lines. Every constructor that takes edges or a list ends in
' FromList, which assigns corner roles by coordinates. The two points with the largest Y become
' Esquina21 and Esquina22, the other two become Esquina11 and Esquina12, and each pair is ordered
' by X. ToList returns the corners in role order, while ToListClockOrder and ToString go around
' the outline.
Imports AForge
Imports Lorvivex.ImageUtilities.Interfaces.DataItems

Public Class Esquinas
    Implements IEsquinas

    Public Property Esquina11 As AForge.IntPoint Implements IEsquinas.Esquina11
    Public Property Esquina12 As AForge.IntPoint Implements IEsquinas.Esquina12
    Public Property Esquina21 As AForge.IntPoint Implements IEsquinas.Esquina21
    Public Property Esquina22 As AForge.IntPoint Implements IEsquinas.Esquina22

    Sub New()

    End Sub

    ''' <summary>
    ''' Copies the corners exactly as given, with no re-sorting.
    ''' </summary>
    Sub New(esquinas As IEsquinas)
        Me.New(esquinas.Esquina11, esquinas.Esquina12, esquinas.Esquina21, esquinas.Esquina22)
    End Sub

    Sub New(esquina11 As IntPoint, esquina12 As IntPoint, esquina21 As IntPoint, esquina22 As IntPoint)
        Me.Esquina11 = esquina11
        Me.Esquina12 = esquina12
        Me.Esquina21 = esquina21
        Me.Esquina22 = esquina22
    End Sub

    Sub New(bordes As IBordes)
        Me.New(bordes.BordeSuperior, bordes.BordeInferior, bordes.BordeIzquierdo, bordes.BordeDerecho)
    End Sub

    Sub New(bordeSuperior As AForge.Math.Geometry.LineSegment, bordeInferior As AForge.Math.Geometry.LineSegment, bordeIzqdo As AForge.Math.Geometry.LineSegment, bordeDcho As AForge.Math.Geometry.LineSegment)
        ' Turning each segment into an infinite line lets a corner be found even where the
        ' detected edges stop short of each other.
        Dim bordeTop As AForge.Math.Geometry.Line = bordeSuperior
        Dim bordeBot As AForge.Math.Geometry.Line = bordeInferior
        Dim bordeLeft As AForge.Math.Geometry.Line = bordeIzqdo
        Dim bordeRight As AForge.Math.Geometry.Line = bordeDcho

        ' GetIntersectionWith returns Nothing for parallel lines, and reading Value then throws.
        ' The top and bottom edges must therefore each cross the left and right edges.
        Dim intersections As New List(Of IntPoint)()

        ' intersecciones sup/inf con izq/der
        intersections.Add(bordeTop.GetIntersectionWith(bordeLeft).Value)
        intersections.Add(bordeTop.GetIntersectionWith(bordeRight).Value)
        intersections.Add(bordeBot.GetIntersectionWith(bordeLeft).Value)
        intersections.Add(bordeBot.GetIntersectionWith(bordeRight).Value)

        ' The intersections are added in a fixed order, but FromList re-ranks them, so each
        ' corner's role comes from its coordinates rather than from which edges met there.
        Me.FromList(intersections)

    End Sub

    Sub New(lista As List(Of IntPoint))
        Me.FromList(lista)
    End Sub

    ''' <summary>Devuelve las esquinas como una lista de 4 puntos</summary>
    ''' <returns></returns>
    ''' <remarks>Esquina11 = <P(0), Esquina12 = P(1), Esquina21 = P(2), Esquina22 = P(3)</remarks>
    Public Function ToList() As List(Of IntPoint) Implements IEsquinas.ToList
        Return New List(Of IntPoint) From {Me.Esquina11, Esquina12, Esquina21, Esquina22}
    End Function

    ''' <summary>Devuelve una lista de las esquinas listada en orden de las agujas del reloj (clock order)</summary>
    ''' <returns>Esquina11 = <P(0), Esquina12 = P(1), Esquina21 = P(3), Esquina22 = P(2)</returns>
    ''' <remarks></remarks>
    Public Function ToListClockOrder() As List(Of IntPoint) Implements IEsquinas.ToListClockOrder
        ' Swapping the last two gives the order 11, 12, 22, 21, which follows the perimeter
        ' instead of crossing the diagonal from 12 to 21.
        Return New List(Of IntPoint) From {Me.Esquina11, Esquina12, Esquina22, Esquina21}
    End Function

    Public Function ToPointArray() As System.Drawing.Point() Implements IEsquinas.ToPointArray
        ' Uses the same role order as ToList, not clock order.
        Return New System.Drawing.Point() {New System.Drawing.Point(Me.Esquina11.X, Me.Esquina11.Y), New System.Drawing.Point(Me.Esquina12.X, Me.Esquina12.Y), New System.Drawing.Point(Me.Esquina21.X, Me.Esquina21.Y), New System.Drawing.Point(Me.Esquina22.X, Me.Esquina22.Y)}
    End Function

    ''' <summary>
    ''' Expects four points. Example: (0,0), (10,1), (1,9) and (11,10) make (1,9) Esquina21, (11,10)
    ''' Esquina22, (0,0) Esquina11 and (10,1) Esquina12. When Y values are equal, the sort keeps
    ''' input order, so input order decides which point joins the top pair.
    ''' </summary>
    Sub FromList(listaPuntos As List(Of IntPoint)) Implements IEsquinas.FromList
        ' http://stackoverflow.com/questions/5196793/xna-2d-rotate-a-rectangle-and-get-its-corners/10469094#10469094
        Dim top = (From punto In listaPuntos.ToList() Order By punto.Y Descending).Take(2).ToList()
        top = (From punto In top Order By punto.X).ToList()
        ' Points are excluded by value, so a point equal to one in the top pair is dropped too.
        ' Duplicated corners can leave fewer than two points here, and then the indexing below
        ' fails.
        Dim bottom = (From punto As IntPoint In listaPuntos.ToList() Where Not top.Contains(punto) Order By punto.X).ToList()
        bottom = (From punto In bottom Order By punto.X).ToList()
        Me.Esquina11 = New IntPoint(bottom(0).X, bottom(0).Y)
        Me.Esquina12 = New IntPoint(bottom(1).X, bottom(1).Y)
        Me.Esquina21 = New IntPoint(top(0).X, top(0).Y)
        Me.Esquina22 = New IntPoint(top(1).X, top(1).Y)
    End Sub

    ''' <summary>
    ''' Applies the same rule as FromList to System.Drawing points.
    ''' </summary>
    Sub FromPointArray(puntos() As System.Drawing.Point) Implements IEsquinas.FromPointArray
        ' http://stackoverflow.com/questions/5196793/xna-2d-rotate-a-rectangle-and-get-its-corners/10469094#10469094
        Dim top = (From punto In puntos.ToList() Order By punto.Y Descending).Take(2).ToList()
        top = (From punto In top Order By punto.X).ToList()
        Dim bottom = (From punto In puntos.ToList() Where Not top.Contains(punto) Order By punto.X).ToList()
        bottom = (From punto In bottom Order By punto.X).ToList()
        Me.Esquina11 = New IntPoint(bottom(0).X, bottom(0).Y)
        Me.Esquina12 = New IntPoint(bottom(1).X, bottom(1).Y)
        Me.Esquina21 = New IntPoint(top(0).X, top(0).Y)
        Me.Esquina22 = New IntPoint(top(1).X, top(1).Y)

    End Sub

    Public Overrides Function ToString() As String
        ' en orden de las agujas del reloj
        Dim puntosX = Me.ToListClockOrder()
        Dim textos = From punto As IntPoint In puntosX Select "(" & punto.ToString() & ")"
        Return "{" & String.Join(", ", textos) & "}"
    End Function

    'Desplaza cada una de las esquinas por un offset y devuelve las esquinas desplazadas. No modifica las esquinas originales que llaman al método.
    Public Function Shift(offsetX As Integer, offsetY As Integer) As IEsquinas Implements IEsquinas.Shift
        Dim esquinasShifted As List(Of IntPoint) = (From esquina In Me.ToList() Select New IntPoint With {.X = esquina.X + offsetX, .Y = esquina.Y + offsetY}).ToList

        ' A translation keeps the X and Y ordering, so the re-ranking gives each shifted corner
        ' the same role it had before.
        Dim esquinasNuevas As New Esquinas(esquinasShifted)
        esquinasNuevas.FromList(esquinasShifted)
        Return esquinasNuevas
    End Function



End Class
