Imports AForge
Imports AForge.Math.Geometry
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces.DataItems
Imports Lorvivex.ImageUtilities.Interfaces.Utilities

''' <summary>
''' Un grupo de pixels de la imagen preparada (un objeto de la página) y sus datos derivados, que
''' se recalculan con UpdateAllfromPixels. Las esquinas de referencia son el cuadrilátero inscrito
''' en la envolvente convexa: los dos puntos más lejanos entre sí, el más lejano a esa diagonal y
''' el más lejano a los tres; las medidas en mm salen de sus bordes al dpi de utlTamañosConocidos.
''' </summary>
Public Class GrupoPixels
    Implements IGrupoPixels

    Private _utlTamañosConocidos As IUtlTamañosConocidos
    Private _utlGeometria As IUtlGeometria = New UtlGeometria

    Public Sub New(utlTamañosConocidos As IUtlTamañosConocidos)
        _utlTamañosConocidos = utlTamañosConocidos
        Pixels = New List(Of IntPoint)
    End Sub

    Public Property Id As Integer Implements IGrupoPixels.Id
    Public Property Pixels As List(Of IntPoint) Implements IGrupoPixels.Pixels

    Public ReadOnly Property CentroGravedad As IntPoint Implements IGrupoPixels.CentroGravedad
    Public ReadOnly Property RectanguloContenedor As Rectangle Implements IGrupoPixels.RectanguloContenedor
    Public ReadOnly Property Perimetro As List(Of IntPoint) Implements IGrupoPixels.Perimetro
    Public ReadOnly Property ConvexHull As List(Of IntPoint) Implements IGrupoPixels.ConvexHull
    Public ReadOnly Property EsquinasReferencia As IEsquinas Implements IGrupoPixels.EsquinasReferencia
    Public ReadOnly Property BordesReferencia As IBordes Implements IGrupoPixels.BordesReferencia
    Public ReadOnly Property AnchuraEstimadaMm As Integer? Implements IGrupoPixels.AnchuraEstimadaMm
    Public ReadOnly Property AlturaEstimadaMm As Integer? Implements IGrupoPixels.AlturaEstimadaMm
    Public ReadOnly Property AreaEstimadaMm As Integer? Implements IGrupoPixels.AreaEstimadaMm

    Public Sub UpdateAllfromPixels() Implements IGrupoPixels.UpdateAllfromPixels
        _EsquinasReferencia = Nothing
        _BordesReferencia = Nothing
        _AnchuraEstimadaMm = Nothing
        _AlturaEstimadaMm = Nothing
        _AreaEstimadaMm = Nothing

        If Pixels.Count = 0 Then
            _CentroGravedad = New IntPoint()
            _RectanguloContenedor = Rectangle.Empty
            _Perimetro = New List(Of IntPoint)
            _ConvexHull = New List(Of IntPoint)
            Return
        End If

        _CentroGravedad = CType(PointsCloud.GetCenterOfGravity(Pixels), IntPoint)
        _RectanguloContenedor = _utlGeometria.ObtenerRectanguloContenedor(Pixels)
        _Perimetro = _utlGeometria.ObtenerPerimetro(Pixels)
        _ConvexHull = _utlGeometria.ObtenerConvexHull(_Perimetro.Distinct().ToList())

        If _ConvexHull.Count < 4 Then Return

        Dim diagonal As List(Of IntPoint) = _utlGeometria.PuntosMasLejanos(_ConvexHull)
        Dim tercero As IntPoint = _utlGeometria.PuntoMasLejano(_ConvexHull, diagonal(0), diagonal(1))
        Dim cuarto As IntPoint = _utlGeometria.PuntoMasLejano(_ConvexHull, diagonal(0), diagonal(1), tercero)
        Dim esquinas As New List(Of IntPoint) From {diagonal(0), diagonal(1), tercero, cuarto}
        If esquinas.Distinct().Count() < 4 Then Return

        _EsquinasReferencia = ImageUtilitiesFactory.NewEsquinas(esquinas)
        _BordesReferencia = ImageUtilitiesFactory.NewBordes(_EsquinasReferencia)

        Dim anchuraPx As Single = (_BordesReferencia.BordeSuperior.Length + _BordesReferencia.BordeInferior.Length) / 2
        Dim alturaPx As Single = (_BordesReferencia.BordeIzquierdo.Length + _BordesReferencia.BordeDerecho.Length) / 2
        _AnchuraEstimadaMm = CInt(_utlTamañosConocidos.DpiToMm(CInt(anchuraPx)))
        _AlturaEstimadaMm = CInt(_utlTamañosConocidos.DpiToMm(CInt(alturaPx)))
        _AreaEstimadaMm = _AnchuraEstimadaMm.Value * _AlturaEstimadaMm.Value
    End Sub

End Class
