Imports AForge
Imports AForge.Math.Geometry
Imports Lorvivex.ImageUtilities.Interfaces.DataItems
Public Class Angulos
    Implements IAngulos
    Public Property Angulo11 As Single Implements IAngulos.Angulo11
    Public Property Angulo12 As Single Implements IAngulos.Angulo12
    Public Property Angulo21 As Single Implements IAngulos.Angulo21
    Public Property Angulo22 As Single Implements IAngulos.Angulo22

    Public Sub New()

    End Sub
    Public Sub New(esquinas As Interfaces.DataItems.IEsquinas)
        Me.New(esquinas.Esquina11, esquinas.Esquina12, esquinas.Esquina21, esquinas.Esquina22)
    End Sub
    ''' <summary>
    ''' Builds a Bordes only to reuse its corner-to-edge mapping, then measures the angles from
    ''' those edges.
    ''' </summary>
    Public Sub New(esquina11 As IntPoint, esquina12 As IntPoint, esquina21 As IntPoint, esquina22 As IntPoint)
        Dim objBordes = New Bordes(esquina11, esquina12, esquina21, esquina22)
        CalcularFromRectas(objBordes.BordeSuperior, objBordes.BordeInferior, objBordes.BordeIzquierdo, objBordes.BordeDerecho)
    End Sub
    Public Sub New(bordes As IBordes)
        CalcularFromRectas(bordes.BordeSuperior, bordes.BordeInferior, bordes.BordeIzquierdo, bordes.BordeDerecho)
    End Sub
    Public Sub New(rSuperior As LineSegment, rInferior As LineSegment, rIzqda As LineSegment, rDcha As LineSegment)
        CalcularFromRectas(rSuperior, rInferior, rIzqda, rDcha)
    End Sub
    ''' <summary>
    ''' Each segment is converted to an AForge Line through its two endpoints, so angles are taken
    ''' between the infinite lines rather than the segments. Angulo11 pairs the lower and left
    ''' edges, which meet at corner 11. Likewise 12 pairs lower and right, 21 upper and left, and 22
    ''' upper and right.
    ''' </summary>
    Private Sub CalcularFromRectas(rSuperior As LineSegment, rInferior As LineSegment, rIzquierda As LineSegment, rDerecha As LineSegment)
        Dim lineSuperior As Line = rSuperior ' A partir de la lista de coordenadas de cada lado, obtener sendas rectas que pasan por extremos
        Dim lineInferior As Line = rInferior
        Dim lineIzda As Line = rIzquierda
        Dim lineDcha As Line = rDerecha
        Angulo11 = lineInferior.GetAngleBetweenLines(lineIzda)
        Angulo12 = lineInferior.GetAngleBetweenLines(lineDcha)
        Angulo21 = lineSuperior.GetAngleBetweenLines(lineIzda)
        Angulo22 = lineSuperior.GetAngleBetweenLines(lineDcha)
    End Sub
    ''' <summary>
    ''' Fixed order 11, 12, 21, 22, matching the property names.
    ''' </summary>
    Public Function ToList() As List(Of Single) Implements IAngulos.ToList
        Return New List(Of Single)({Angulo11, Angulo12, Angulo21, Angulo22})
    End Function
    ''' <summary>
    ''' Swaps the last two so that consecutive entries are corners joined by an edge: 11 to 12 along
    ''' the lower edge, 12 to 22 along the right, 22 to 21 along the upper, and back to 11 along the
    ''' left.
    ''' </summary>
    Public Function ToListClockOrder() As List(Of Single) Implements IAngulos.ToListClockOrder
        Return New List(Of Single)({Angulo11, Angulo12, Angulo22, Angulo21})
    End Function

    ''' <summary>
    ''' Compares each angle in degrees against 90 with an inclusive tolerance. Angles 88, 91, 90 and
    ''' 93 with maxError 2 give False, because 93 is 3 away; with maxError 3 all of them pass.
    ''' </summary>
    Public Function TodosRectos(maxError As Single) As Boolean Implements IAngulos.TodosRectos
        Return ToList().All(Function(angulo) System.Math.Abs(90 - angulo) <= maxError)
    End Function
End Class
Public Class Bordes
    Implements IBordes
    Public Property BordeSuperior As LineSegment Implements IBordes.BordeSuperior
    Public Property BordeInferior As LineSegment Implements IBordes.BordeInferior
    Public Property BordeIzquierdo As LineSegment Implements IBordes.BordeIzquierdo
    Public Property BordeDerecho As LineSegment Implements IBordes.BordeDerecho

    ''' <summary>
    ''' Leaves all four edges as Nothing for the caller to set through the properties; ToString
    ''' needs them set before it is called.
    ''' </summary>
    Public Sub New()
        BordeSuperior = Nothing
        BordeInferior = Nothing
        BordeIzquierdo = Nothing
        BordeDerecho = Nothing
    End Sub
    Public Sub New(bordes As IBordes)
        Me.New(bordes.BordeSuperior, bordes.BordeInferior, bordes.BordeIzquierdo, bordes.BordeDerecho)
    End Sub
    Public Sub New(rSuperior As LineSegment, rInferior As LineSegment, rIzqda As LineSegment, rDcha As LineSegment)
        BordeSuperior = rSuperior
        BordeInferior = rInferior
        BordeIzquierdo = rIzqda
        BordeDerecho = rDcha
    End Sub
    Public Sub New(esquinas As IEsquinas)
        Me.New(esquinas.Esquina11, esquinas.Esquina12, esquinas.Esquina21, esquinas.Esquina22)
    End Sub
    ''' <summary>
    ''' Edge direction follows the argument order, for example the lower edge runs from corner 11 to
    ''' corner 12. Angulos relies on this same mapping.
    ''' </summary>
    Public Sub New(esquina11 As IntPoint, esquina12 As IntPoint, esquina21 As IntPoint, esquina22 As IntPoint)
        BordeSuperior = New LineSegment(esquina21, esquina22)
        BordeInferior = New LineSegment(esquina11, esquina12)
        BordeIzquierdo = New LineSegment(esquina11, esquina21)
        BordeDerecho = New LineSegment(esquina12, esquina22)
    End Sub
    Public Function ToList() As List(Of LineSegment) Implements IBordes.ToList
        Return New List(Of LineSegment)({BordeSuperior, BordeInferior, BordeIzquierdo, BordeDerecho})
    End Function
    Public Overrides Function ToString() As String
        Dim resultado As String = MyBase.ToString
        ' Each edge goes on its own line as its segment text followed by its length.
        resultado &= Environment.NewLine & "Superior: " & BordeSuperior.ToString & " , " & CStr(BordeSuperior.Length)
        resultado &= Environment.NewLine & "Inferior: " & BordeInferior.ToString & " , " & CStr(BordeInferior.Length)
        resultado &= Environment.NewLine & "Izquierdo: " & BordeIzquierdo.ToString & " , " & CStr(BordeIzquierdo.Length)
        resultado &= Environment.NewLine & "Derecho: " & BordeDerecho.ToString & " , " & CStr(BordeDerecho.Length)
        Return resultado
    End Function
End Class
