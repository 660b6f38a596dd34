''' <summary>
''' Keeps the GdPicture viewer's regions and NumTotalAreas in step. NumTotalAreas is used both as
''' the region name and as the index passed to GetRegionID.
''' </summary>
Public Class AreasImagen_Gestion

    #Region "Area"

    'Propiedad del Numero total de Areas definidas en el Visor GdPIcture
    Public NumTotalAreas As Integer
    Private _VisorGDPicture As GdPicture9.GdViewer

    'Simulacion de Areas de Contenedor
    Public ListaRectangulosContenedores As List(Of Drawing.Rectangle)

    'Constructor
    Public Sub New(VisorGDPicture As GdPicture9.GdViewer)
        _VisorGDPicture = VisorGDPicture
        ' Starts from the regions the viewer already holds, so new names continue after them.
        Me.NumTotalAreas = Me._VisorGDPicture.RegionCount()
    End Sub

    ''' <summary>
    ''' Inserta una nueva Area de region al objeto Visor de GDPicture
    ''' </summary>
    ''' <param name="pzonaArea">Zona Area a Insertar.</param>
    ''' <remarks>Actualiza el valor de la Zona Area con la informacion del Area</remarks> 
    Public Sub InsertarAreaVisor(ByVal pzonaArea As Core.ZonaImagenInches, ByVal ZonaAreaPixel As Core.ZonaImagen)

        ' Incremented before adding, so the new region is named and looked up by the same number.
        NumTotalAreas = NumTotalAreas + 1

        ' Coordinates here are in inches. The rectangle version below uses AddRegion with pixels.
        Dim RegionID As Integer = _VisorGDPicture.AddRegionInches(NumTotalAreas.ToString.Trim,
                               CSng(pzonaArea.Izda),
                               CSng(pzonaArea.Arriba),
                               CSng(pzonaArea.Ancho),
                               CSng(pzonaArea.Alto),
                               GdPicture9.ForegroundMixMode.ForegroundMixModeXORPEN,
                               _VisorGDPicture.ARGBI(&HFF, &H0, &H0, &HFF))

        _VisorGDPicture.SetRegionBorderColor(RegionID, _VisorGDPicture.ARGBI(&HFF, 255, 0, 0))
        _VisorGDPicture.SetRegionBorderWidth(RegionID, 4)
        _VisorGDPicture.Redraw()
        ' Selection happens after Redraw, and the pixel zone is then read back from the region
        ' just added.
        _VisorGDPicture.SetRegionSelected(RegionID, True)

        'Actualizar el valor de la zonaArea
        Sincronizar_ZonaArea_AreaVisorPixel(ZonaAreaPixel, _VisorGDPicture.RegionCount)

    End Sub

    ''' <summary>
    ''' MODO RECTANGULO VISIBLE - Se invoca desde la seleccion de un Contenedor Rectangulo en el Visor
    ''' Inserta todas las Area de region al objeto Visor de GDPicture
    ''' </summary>
    ''' <remarks>Actualiza el valor del contador NumTotalAreas</remarks> 
    Public Sub InsertarAreasVisor_Rectangulos()

        '1.- Eliminar Areas Visor
        Me._VisorGDPicture.RemoveAllRegions()
        ' The counter is reset together with RemoveAllRegions, so names restart at "1".
        NumTotalAreas = 0

        '2.- Insertar Areas Visor
        For Each RectContenedor As Drawing.Rectangle In Me.ListaRectangulosContenedores

            NumTotalAreas = NumTotalAreas + 1

            'Zona de Pixeles
            Dim RegionID As Integer = _VisorGDPicture.AddRegion(NumTotalAreas.ToString.Trim,
                RectContenedor.Left, RectContenedor.Top, RectContenedor.Width, RectContenedor.Height,
                GdPicture9.ForegroundMixMode.ForegroundMixModeXORPEN,
                _VisorGDPicture.ARGBI(&HFF, &H0, &H0, &HFF))
            _VisorGDPicture.SetRegionBorderColor(_VisorGDPicture.GetRegionID(NumTotalAreas), _VisorGDPicture.ARGBI(&HFF, 255, 0, 0))
            _VisorGDPicture.SetRegionBorderWidth(_VisorGDPicture.GetRegionID(NumTotalAreas), 4)
            _VisorGDPicture.Redraw()

        Next
    End Sub

    ''' <summary>
    ''' Elimina todas las regiones del Visor GDPicture 
    ''' </summary>
    Public Sub EliminarAreasVisor(pzonaArea As Core.ZonaImagenInches, ZonaAreaPixel As Core.ZonaImagen)
        Me._VisorGDPicture.RemoveAllRegions()
        pzonaArea = Nothing
        ZonaAreaPixel = New Core.ZonaImagen
        NumTotalAreas = 0
    End Sub

    ''' <summary>
    ''' Actualiza el valor del area ZonaImagen con la informacion de medidas Pixeles
    ''' </summary>
    ''' <param name="IdArea">Id del Area existente.</param>
    ''' <param name="ZonaAreaPixel">Zona Area Contenedora.</param>
    Public Sub Sincronizar_ZonaArea_AreaVisorPixel(ByRef ZonaAreaPixel As Core.ZonaImagen, Optional IdArea As Integer = 1)

        ' Does nothing when the viewer has no regions. ZonaAreaPixel is ByRef, so a zone created
        ' here reaches the caller.
        If _VisorGDPicture.RegionCount >= 1 Then

            If ZonaAreaPixel Is Nothing Then ZonaAreaPixel = New Core.ZonaImagen

            ZonaAreaPixel.Alto = _VisorGDPicture.GetRegionHeightPixels(_VisorGDPicture.GetRegionID(IdArea))
            ZonaAreaPixel.Ancho = _VisorGDPicture.GetRegionWidthPixels(_VisorGDPicture.GetRegionID(IdArea))
            ZonaAreaPixel.Izda = _VisorGDPicture.GetRegionLeftPixels(_VisorGDPicture.GetRegionID(IdArea))
            ZonaAreaPixel.Arriba = _VisorGDPicture.GetRegionTopPixels(_VisorGDPicture.GetRegionID(IdArea))

        End If

    End Sub

    ''' <summary>
    ''' Actualiza el valor del area ZonaImagenInches con la informacion del Region Visor GdPicture
    ''' </summary>
    ''' <param name="IdArea">Id del Area existente.</param>
    ''' <param name="pzonaArea">Zona Area Contenedora.</param>
    Public Sub Sincronizar_ZonaArea_AreaVisor(ByRef pzonaArea As Core.ZonaImagenInches, ByRef ZonaAreaPixel As Core.ZonaImagen, Optional IdArea As Integer = 1)

        ' pzonaArea must already exist, because it is not created here. The pixel zone is read
        ' from the same region as the inch zone, IdArea.
        If _VisorGDPicture.RegionCount >= 1 Then

            pzonaArea.Alto = _VisorGDPicture.GetRegionHeight(_VisorGDPicture.GetRegionID(IdArea))
            pzonaArea.Ancho = _VisorGDPicture.GetRegionWidth(_VisorGDPicture.GetRegionID(IdArea))
            pzonaArea.Izda = _VisorGDPicture.GetRegionLeft(_VisorGDPicture.GetRegionID(IdArea))
            pzonaArea.Arriba = _VisorGDPicture.GetRegionTop(_VisorGDPicture.GetRegionID(IdArea))

            'Actualizar el valor de la ZonaImagen Pixel
            Sincronizar_ZonaArea_AreaVisorPixel(ZonaAreaPixel, IdArea)


        End If

    End Sub

    ''' <summary>
    ''' Removes every selected region. IDs of 0 or less are skipped. NumTotalAreas is left as is, so
    ''' later insertions continue numbering from it.
    ''' </summary>
    Public Sub Eliminar_Area_Seleccionada()
        Dim RegionID As Integer
        For I As Integer = Me._VisorGDPicture.RegionCount To 0 Step -1
            RegionID = Me._VisorGDPicture.GetRegionID(I)
            If RegionID > 0 Then
                If Me._VisorGDPicture.GetRegionSelected(RegionID) Then
                    Me._VisorGDPicture.RemoveRegionByID(RegionID)
                End If
            End If
        Next
    End Sub

#End Region

End Class
