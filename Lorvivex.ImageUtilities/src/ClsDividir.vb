' Splits one page image into the separate objects it contains and returns each one cropped and
' straightened. Detection runs in three steps: the image is prepared, its pixels are grouped into
' regions of interest, and the groups are turned into layout items that carry corners, a rotation
' angle and a row-by-row reading order. Extraction then crops each item's containing rectangle and
' deskews it by that angle. The overloads that take a GdPicture object and an image id fetch a
' copy of that image's bitmap through reflection, run the bitmap overloads, and register every
' result as a new GdPicture image whose id is returned. The four collaborators passed to the
' constructor do all of the image work, and their configurations choose between sequential and
' parallel processing.
Imports System.Drawing
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.ImageUtilities.Interfaces.DataItems
Imports Lorvivex.ImageUtilities.Interfaces.Operaciones
Imports Lorvivex.ImageUtilities.Interfaces.Utilities

Public Class ClsDividir
    Implements IDividir

    Private _utlPixels As IUtlPixels = ImageUtilitiesFactory.NewUtlPixels
    Private _utlGeometria As IUtlGeometria = New UtlGeometria

    Private _objPrepararImagen As IPrepararImagen = Nothing
    Private _objHallarPuntosInteres As IAgruparPixels = Nothing
    Private _objCalcularEsquinas As ICalcularEsquinas = Nothing
    Private _objExtraerEnderezar As IExtraerEnderezar = Nothing

    ''' <summary>
    ''' Stores the four pipeline collaborators with no null check; every public path dereferences at
    ''' least one of them, so passing Nothing fails only at first use.
    ''' </summary>
    Public Sub New(objPrepararImagen As IPrepararImagen, objHallarPuntosInteres As Operaciones.IAgruparPixels, objCalcularEsquinas As ICalcularEsquinas, objExtraerEnderezar As IExtraerEnderezar)
        _objPrepararImagen = objPrepararImagen
        _objHallarPuntosInteres = objHallarPuntosInteres
        _objCalcularEsquinas = objCalcularEsquinas
        _objExtraerEnderezar = objExtraerEnderezar
    End Sub

    ''' <summary>
    ''' These read-only accessors return the same instances given to the constructor, and there are
    ''' no setters, so the pipeline cannot be changed for the life of the object.
    ''' </summary>
    Public ReadOnly Property ObjHallarPuntosInteres As Operaciones.IAgruparPixels Implements IDividir.ObjHallarPuntosInteres
        Get
            Return _objHallarPuntosInteres
        End Get
    End Property

    Public ReadOnly Property ObjPrepararImagen As IPrepararImagen Implements IDividir.ObjPrepararImagen
        Get
            Return _objPrepararImagen
        End Get
    End Property
    Public ReadOnly Property ObjCalcularEsquinas As ICalcularEsquinas Implements IDividir.ObjCalcularEsquinas
        Get
            Return _objCalcularEsquinas
        End Get
    End Property

    Public ReadOnly Property ObjExtraerEnderezar As IExtraerEnderezar Implements IDividir.ObjExtraerEnderezar
        Get
            Return _objExtraerEnderezar
        End Get
    End Property

    ''' <summary>
    ''' The GdPicture object is late-bound, with the method looked up by name on its runtime type;
    ''' the returned Object is converted implicitly to Bitmap, so a different return type fails at
    ''' run time, not at compile time.
    ''' </summary>
    Private Function GetBitmapFromGdPictureImageWrapper(ByVal gdPictureObject As Object, ByVal imageID As Integer) As System.Drawing.Bitmap
        Return gdPictureObject.GetType().InvokeMember("GetBitmapFromGdPictureImage", _
                                                   System.Reflection.BindingFlags.InvokeMethod, _
                                                   Nothing, _
                                                   gdPictureObject, _
                                                   New Object() {imageID})
    End Function

    ''' <summary>
    ''' Works on a copy, so the callers' Using blocks dispose only the copy and not the bitmap the
    ''' GdPicture object returned.
    ''' </summary>
    Private Function GetAndCloneBitmapFromGdPictureImageWrapper(ByVal gdPictureObject As Object, ByVal imageID As Integer) As System.Drawing.Bitmap
        Dim bmoriginal As System.Drawing.Bitmap = GetBitmapFromGdPictureImageWrapper(gdPictureObject, imageID)

        Return bmoriginal.Clone
    End Function

    ''' <summary>
    ''' Registers a bitmap with the GdPicture object by reflection and converts the returned value
    ''' to the new image id with CInt.
    ''' </summary>
    Private Function CreateGdPictureImageFromBitmapWrapper(ByVal gdPictureObject As Object, ByVal bmp As System.Drawing.Bitmap) As Integer
        Dim res As Object = gdPictureObject.GetType.InvokeMember("CreateGdPictureImageFromBitmap", _
                                                      System.Reflection.BindingFlags.InvokeMethod, _
                                                      Nothing, _
                                                      gdPictureObject, _
                                                      New Object() {bmp})
        Return CInt(res)
    End Function

    ''' <summary>
    ''' Ids come back in the same order as the bitmaps from the detection-plus-extraction overload,
    ''' which follows the row ordering of the layout items.
    ''' </summary>
    Public Function ExtraerImagenes(gdPictureObject As Object, imageID As Integer) As List(Of Integer) Implements IDividir.ExtraerImagenes
        Dim listaImagenesExtraidas As New List(Of Integer)

        Using bmp = GetAndCloneBitmapFromGdPictureImageWrapper(gdPictureObject, imageID)
            Dim listaBitmaps As List(Of System.Drawing.Bitmap) = ExtraerImagenes(bmp)

            Dim queue As New Queue(Of Drawing.Bitmap)(listaBitmaps)
            ' Queue.Count is an Integer used as a Boolean, so the loop runs until the queue is
            ' empty; each bitmap is disposed once the GdPicture object has been given it.
            While queue.Count
                Dim bmpDividido As System.Drawing.Bitmap = queue.Dequeue

                Dim newImageID As Integer = CreateGdPictureImageFromBitmapWrapper(gdPictureObject, bmpDividido)
                listaImagenesExtraidas.Add(newImageID)

                bmpDividido.Dispose()
            End While
        End Using

        System.GC.Collect()

        Return listaImagenesExtraidas
    End Function

    ''' <summary>
    ''' Same as the plain overload, but it skips detection and extracts only the layout items the
    ''' caller supplies, for example ones from an earlier ObtenerInfoImagen call.
    ''' </summary>
    Public Function ExtraerImagenes(gdPictureObject As Object, imageID As Integer, listaLayoutItems As List(Of Interfaces.DataItems.ILayoutItem)) As List(Of Integer) Implements IDividir.ExtraerImagenes
        Dim listaImagenesExtraidas As New List(Of Integer)

        Using bmp = GetAndCloneBitmapFromGdPictureImageWrapper(gdPictureObject, imageID)
            Dim listaBitmaps As List(Of System.Drawing.Bitmap) = ExtraerImagenes(bmp, listaLayoutItems)

            Dim queue As New Queue(Of Drawing.Bitmap)(listaBitmaps)
            While queue.Count
                Dim bmpDividido As System.Drawing.Bitmap = queue.Dequeue

                Dim newImageID As Integer = CreateGdPictureImageFromBitmapWrapper(gdPictureObject, bmpDividido)
                listaImagenesExtraidas.Add(newImageID)

                bmpDividido.Dispose()
            End While
        End Using

        System.GC.Collect()

        Return listaImagenesExtraidas
    End Function

    ''' <summary>
    ''' Detection is limited to the given rectangles, then extraction proceeds as in the other
    ''' GdPicture overloads.
    ''' </summary>
    Public Function ExtraerImagenes(gdPictureObject As Object, imageID As Integer, listaRectangulos As List(Of Rectangle)) As List(Of Integer) Implements IDividir.ExtraerImagenes
        Dim listaImagenesExtraidas As New List(Of Integer)

        Using bmp = GetAndCloneBitmapFromGdPictureImageWrapper(gdPictureObject, imageID)
            Dim listaBitmaps As List(Of System.Drawing.Bitmap) = ExtraerImagenes(bmp, listaRectangulos)

            Dim queue As New Queue(Of Drawing.Bitmap)(listaBitmaps)
            While queue.Count
                Dim bmpDividido As System.Drawing.Bitmap = queue.Dequeue

                Dim newImageID As Integer = CreateGdPictureImageFromBitmapWrapper(gdPictureObject, bmpDividido)
                listaImagenesExtraidas.Add(newImageID)

                bmpDividido.Dispose()
            End While
        End Using

        System.GC.Collect()

        Return listaImagenesExtraidas
    End Function

    ''' <summary>
    ''' Detects the layout items and extracts them in one call; the returned bitmaps are new objects
    ''' the caller must dispose.
    ''' </summary>
    Public Function ExtraerImagenes(bmp As System.Drawing.Bitmap) As List(Of System.Drawing.Bitmap) Implements IDividir.ExtraerImagenes
        Dim listaPartes As List(Of ILayoutItem) = ObtenerInfoImagen(bmp)

        Return ExtraerImagenes(bmp, listaPartes)
    End Function

    Public Function ExtraerImagenes(bmp As System.Drawing.Bitmap, listaRectangulos As List(Of Rectangle)) As List(Of System.Drawing.Bitmap) Implements IDividir.ExtraerImagenes
        Dim listaPartes As List(Of ILayoutItem) = ObtenerInfoImagen(bmp, listaRectangulos)

        Return ExtraerImagenes(bmp, listaPartes)
    End Function

    ''' <summary>
    ''' Returns one straightened bitmap per layout item, in the order of listaLayoutItems in both
    ''' branches; the input bitmap is read but never disposed here.
    ''' </summary>
    Public Function ExtraerImagenes(bmpEntrada As System.Drawing.Bitmap, listaLayoutItems As List(Of ILayoutItem)) As List(Of System.Drawing.Bitmap) Implements IDividir.ExtraerImagenes
        Dim listaBitmaps As New List(Of System.Drawing.Bitmap)

        ' The extractor's own configuration decides parallelism here, separately from the corner
        ' calculator's flag used during detection.
        If _objExtraerEnderezar.Configuracion.Paralelo Then
            '1ro extraemos de la imagen original, cada parte:

            Dim dicImagenesPrev As New Dictionary(Of Integer, System.Drawing.Bitmap)

            ' Cropping runs sequentially on the shared input bitmap, so the parallel stage below
            ' touches only each item's own crop. A duplicate item Id makes Dictionary.Add throw.
            For Each layoutItem In listaLayoutItems
                Dim bmpDividido As System.Drawing.Bitmap = _objExtraerEnderezar.Crop(bmpEntrada, layoutItem.RectanguloContenedor)
                dicImagenesPrev.Add(layoutItem.Id, bmpDividido)
            Next

            Dim dicImagenesPost As New Dictionary(Of Integer, System.Drawing.Bitmap)

            System.Threading.Tasks.Parallel.ForEach(listaLayoutItems,
                                                     Sub(itemLayout)

                                                         Dim bmpDividido As System.Drawing.Bitmap = dicImagenesPrev(itemLayout.Id)

                                                         ' The corners are in whole-page coordinates, and
                                                         ' shifting them by the container's top-left makes
                                                         ' them relative to the crop; with the container at
                                                         ' (100, 50), a corner at (130, 70) becomes (30, 20).
                                                         Dim esquinasOriginales_Shifted As Interfaces.DataItems.IEsquinas = itemLayout.Esquinas.Shift(-itemLayout.RectanguloContenedor.Left, -itemLayout.RectanguloContenedor.Top)
                                                         Dim bmpRotado As System.Drawing.Bitmap = _objExtraerEnderezar.RecortarEnderezarCropped(bmpDividido, itemLayout.AnguloRotarClockWise, esquinasOriginales_Shifted)

                                                         ' Dictionary is not thread-safe for writes, so
                                                         ' additions from the parallel iterations are
                                                         ' serialized; the reads from dicImagenesPrev above
                                                         ' only read.
                                                         SyncLock dicImagenesPost
                                                             dicImagenesPost.Add(itemLayout.Id, bmpRotado)
                                                         End SyncLock

                                                     End Sub)


            ' Parallel.ForEach finishes in no fixed order, so the results are collected by Id in
            ' the original list order.
            For Each partePaginaItem In listaLayoutItems
                listaBitmaps.Add(dicImagenesPost(partePaginaItem.Id))
            Next

            ' The intermediate crops are no longer needed once each has produced its straightened
            ' bitmap.
            For Each par In dicImagenesPrev
                par.Value.Dispose()
            Next
        Else
            ' The sequential path lets the extractor crop and straighten straight from the full
            ' input bitmap, using the whole layout item.
            For Each itemLayout In listaLayoutItems
                Dim bmpRotado As Bitmap = _objExtraerEnderezar.RecortarEnderezar(bmpEntrada, itemLayout)
                listaBitmaps.Add(bmpRotado)
            Next
        End If

        System.GC.Collect()

        Return listaBitmaps
    End Function

    ''' <summary>
    ''' Logs the exception message and full text, then rethrows with a bare Throw, which keeps the
    ''' original stack trace.
    ''' </summary>
    Public Function ObtenerInfoImagen(gdPictureObject As Object, ByVal imageID As Integer) As List(Of ILayoutItem) Implements IDividir.ObtenerInfoImagen
        Dim listaPartesPagina As List(Of ILayoutItem) = Nothing

        Try
            Using bmp = GetAndCloneBitmapFromGdPictureImageWrapper(gdPictureObject, imageID)
                listaPartesPagina = Me.ObtenerInfoImagen(bmp)
            End Using
        Catch ex As Exception
            SimpleLog.Log(ex.Message)
            SimpleLog.Log(ex.ToString)
            Throw 'Si el llamador, quiere tratar la excepcion asi (en una burbuja) que la atrape. 
        End Try

        System.GC.Collect()

        Return listaPartesPagina
    End Function

    ''' <summary>
    ''' Unlike the single-argument overload, this one has no catch, so exceptions reach the caller
    ''' without being logged here.
    ''' </summary>
    Public Function ObtenerInfoImagen(gdPictureObject As Object, imageID As Integer, listaRectangulos As List(Of Rectangle)) As List(Of ILayoutItem) Implements IDividir.ObtenerInfoImagen
        Dim listaPartesPagina As List(Of ILayoutItem) = Nothing

        Using bmp = GetAndCloneBitmapFromGdPictureImageWrapper(gdPictureObject, imageID)
            listaPartesPagina = Me.ObtenerInfoImagen(bmp, listaRectangulos)
        End Using

        System.GC.Collect()

        Return listaPartesPagina
    End Function

    ''' <summary>
    ''' Preparation, pixel grouping and conversion into layout items, with entry, exit and any
    ''' exception written to SimpleLog.
    ''' </summary>
    Public Function ObtenerInfoImagen(bmpEntrada As System.Drawing.Bitmap) As List(Of ILayoutItem) Implements IDividir.ObtenerInfoImagen
        SimpleLog.Log(Me.GetType.Name & ".ObtenerInfoImagen(bmpEntrada As System.Drawing.Bitmap): " & "Iniciando")

        Dim listaPartesPagina As List(Of ILayoutItem) = Nothing

        Try

            Dim listaGruposPixels As List(Of IGrupoPixels) = Nothing

            ' The prepared image is disposed at the end of the Using block, so the pixel grouping
            ' has to run inside it; only the resulting groups are used afterwards.
            Using objPreparedImageInfo As Interfaces.DataItems.PreparedImageInfo = _objPrepararImagen.ProcessImage(bmpEntrada) 'objPreparedImageInfo.Prepared contendrá el bmp preparado (que puede ser igual al orignial si no se configuraron pre procesos,
                'si configuramos una correccion de inclinacion o shading este bmp, será el corregido o transformado)

                listaGruposPixels = _objHallarPuntosInteres.HallarPuntosDeInteres(objPreparedImageInfo)
            End Using

            listaPartesPagina = ObtenerInfoImagen(listaGruposPixels)

        Catch ex As Exception

            SimpleLog.Log(Me.GetType.Name & ".ObtenerInfoImagen(bmpEntrada As System.Drawing.Bitmap): " & ex.ToString)

            Throw 'Si el llamador, quiere tratar la excepcion asi (en una burbuja) que la atrape. 

        End Try

        SimpleLog.Log(Me.GetType.Name & ".ObtenerInfoImagen(bmpEntrada As System.Drawing.Bitmap): " & "Saliendo")
        ' Flushes the application log so the entries above are on disk before returning.
        My.Application.Log.DefaultFileLogWriter.Flush()

        System.GC.Collect()

        Return listaPartesPagina
    End Function

    ''' <summary>
    ''' Starts from an image the caller has already prepared and does not dispose it, so the caller
    ''' keeps ownership of bmpPreparadoInfo.
    ''' </summary>
    Public Function ObtenerInfoImagen(bmpPreparadoInfo As Interfaces.DataItems.PreparedImageInfo) As List(Of ILayoutItem) Implements IDividir.ObtenerInfoImagen
        SimpleLog.Log(Me.GetType.Name & ".ObtenerInfoImagen(bmpEntrada As System.Drawing.Bitmap): " & "Iniciando")

        Dim listaLayoutItems As List(Of ILayoutItem) = Nothing

        Try

            Dim listaGruposPixels As List(Of IGrupoPixels) = Nothing

            listaGruposPixels = _objHallarPuntosInteres.HallarPuntosDeInteres(bmpPreparadoInfo)

            listaLayoutItems = ObtenerInfoImagen(listaGruposPixels)


        Catch ex As Exception
            SimpleLog.Log(Me.GetType.Name & ".ObtenerInfoImagen(bmpEntrada As System.Drawing.Bitmap): " & ex.ToString)
            Throw 'Si el llamador, quiere tratar la excepcion asi (en una burbuja) que la atrape. 
        End Try

        SimpleLog.Log(Me.GetType.Name & ".ObtenerInfoImagen(bmpEntrada As System.Drawing.Bitmap): " & "Saliendo")
        My.Application.Log.DefaultFileLogWriter.Flush()

        System.GC.Collect()

        Return listaLayoutItems
    End Function

    ''' <summary>
    ''' The rectangles are passed to the pixel grouping, which restricts where objects are looked
    ''' for; the preparation and conversion are the same as in the bitmap-only overload.
    ''' </summary>
    Public Function ObtenerInfoImagen(bmpEntrada As System.Drawing.Bitmap, listaRectangulos As List(Of Rectangle)) As List(Of ILayoutItem) Implements IDividir.ObtenerInfoImagen

        Dim listaPartesPagina As List(Of ILayoutItem) = Nothing

        'preparo la imagen:
        Using objPreparedImageInfo As Interfaces.DataItems.PreparedImageInfo = _objPrepararImagen.ProcessImage(bmpEntrada) 'objPreparedImageInfo.Prepared contendrá el bmp preparado (que puede ser igual al orignial si no se configuraron pre procesos,
            'si configuramos una correccion de inclinacion o shading este bmp, será el corregido o transformado)

            'Hallo los puntos de interes (grupos de pixels que conforman los objetos de la imagen):
            Dim listaGruposPixels As List(Of IGrupoPixels) = _objHallarPuntosInteres.HallarPuntosDeInteres(objPreparedImageInfo, listaRectangulos)

            'convierto la lista de GrupoPixels a LayoutItems (LayoutItem deriva de IGrupoPixels):
            listaPartesPagina = ObtenerInfoImagen(listaGruposPixels)
        End Using

        Return listaPartesPagina
    End Function

    ''' <summary>
    ''' Copies each pixel group into a new LayoutItem, computes its corners and angle, and returns
    ''' the items in row order. An empty input gives an empty list.
    ''' </summary>
    Public Function ObtenerInfoImagen(listaGruposPixels As List(Of IGrupoPixels)) As List(Of ILayoutItem) Implements IDividir.ObtenerInfoImagen

        Dim listaPartesPagina As New List(Of ILayoutItem)

        'Convertimos la lista de IGrupoPixels a la lista de ILayoutItem:
        For Each grupoPixels In listaGruposPixels
            Dim itemLayout = New LayoutItem With {.Id = grupoPixels.Id,
                                                  .Pixels = grupoPixels.Pixels,
                                                  .CentroGravedad = grupoPixels.CentroGravedad,
                                                  .Perimetro = grupoPixels.Perimetro,
                                                  .ConvexHull = grupoPixels.ConvexHull,
                                                  .RectanguloContenedor = grupoPixels.RectanguloContenedor}

            listaPartesPagina.Add(itemLayout)
        Next

        'Ordeno los ITemlayouot (por el    centro de gravedad y np el rectangulo !!!):
        listaPartesPagina = listaPartesPagina.OrderBy(Function(f) f.CentroGravedad.Y).ThenBy(Function(f) f.CentroGravedad.X).ToList

        ' Each parallel iteration changes only its own item, so no locking is needed; the corner
        ' calculator's configuration chooses this branch.
        If _objCalcularEsquinas.Configuracion.Paralelo Then
            System.Threading.Tasks.Parallel.ForEach(listaPartesPagina,
                                                    Sub(itemlayout)
                                                        ' Each layout item is a new object, so its source
                                                        ' group is found again by Id. Single throws if an Id
                                                        ' is missing or appears in more than one group, and
                                                        ' the search is linear for every item.
                                                        Dim grupoPixels = listaGruposPixels.Single(Function(f) f.Id = itemlayout.Id)
                                                        CalcularEsquinasYAngulo(itemlayout, grupoPixels)
                                                    End Sub)
        Else
            For Each itemlayout In listaPartesPagina.OrderBy(Function(f) f.CentroGravedad.Y).ThenBy(Function(f) f.CentroGravedad.X)
                Dim currentId As Integer = itemlayout.Id
                Dim grupoPixels = listaGruposPixels.Single(Function(f) f.Id = currentId)
                CalcularEsquinasYAngulo(itemlayout, grupoPixels)
            Next
        End If

        'Volvi a ordenar por si acaso:
        listaPartesPagina = OrdenarPorCentroGravedad(listaPartesPagina)

        Return listaPartesPagina
    End Function

    ''' <summary>
    ''' Fills in Esquinas, AnguloRotarClockWise, Ok and Bordes on the item. If the rotated corners
    ''' would not fit the rotated container, it falls back to the unrotated rectangle with angle 0
    ''' and Ok set to False.
    ''' </summary>
    Private Sub CalcularEsquinasYAngulo(itemlayout As ILayoutItem, grupoPixels As IGrupoPixels)
        'Por cada grupo de pixels en la lista de grupos de pixels calculo las esquinas reales, y el angulo en el que esta inclinado respecto al primer item
        itemlayout.Esquinas = _objCalcularEsquinas.HallarEsquinas(grupoPixels)

        'ahora necesitamos calcular el angulo rotado del rectangulo mayor que contiene al itemlayout:
        Dim anguloGradosActualRotarClockWise As Single = _objExtraerEnderezar.CalcularAnguloRotarClockwise(itemlayout.Esquinas)

        ' This is the size of the container rectangle after rotation by the angle; the rotated
        ' corners below are checked against it.
        Dim nuevaSize As Drawing.Size = _objExtraerEnderezar.CalculateNewImageSize(itemlayout.RectanguloContenedor.Size, anguloGradosActualRotarClockWise)

        'Antes de verificar si se inlcuyeron pixels del objeto al rotar, hacemos un shift a las esquinas en coordenadas absolutas de la imagen original, asi resultan relativas al contenedor:
        Dim esquinasLayoutItem_Shifted As IEsquinas = itemlayout.Esquinas.Shift(-itemlayout.RectanguloContenedor.Location.X, -itemlayout.RectanguloContenedor.Location.Y)


        ' A tolerance of t pixels widens the allowed area by t on every side.
        Dim toleranciaPixelsEsquinas As Integer = _objCalcularEsquinas.Configuracion.ToleranciaPixelsEsquinas


        ' With nuevaSize 200x100 and t = 5, the rectangle starts at (-5, -5) and is 210x110;
        ' Contains accepts x from -5 to 204 and y from -5 to 104.
        Dim rectLayoutItem_nuevosMargenes As New Rectangle(-toleranciaPixelsEsquinas, -toleranciaPixelsEsquinas, nuevaSize.Width + 2 * toleranciaPixelsEsquinas, nuevaSize.Height + 2 * toleranciaPixelsEsquinas)

        Dim listaEsquinasRecalculadas As List(Of AForge.IntPoint) = _objExtraerEnderezar.RecalcularEsquinasRotadas(itemlayout.RectanguloContenedor.Size, esquinasLayoutItem_Shifted, anguloGradosActualRotarClockWise, nuevaSize).ToList

        ' A single corner outside the widened area is enough to reject the rotation.
        Dim fueraRectangulo As Boolean = listaEsquinasRecalculadas.Any(Function(f) Not rectLayoutItem_nuevosMargenes.Contains(New Point(f.X, f.Y)))

        If fueraRectangulo Then

            ' The fallback corners are the container's own pixels; Right and Bottom are exclusive,
            ' hence the -1, so a container with Left 10 and Width 50 gives a corner x of 59.
            itemlayout.Esquinas = New Esquinas
            itemlayout.Esquinas.Esquina11 = New AForge.IntPoint(itemlayout.RectanguloContenedor.Left, itemlayout.RectanguloContenedor.Top)
            itemlayout.Esquinas.Esquina12 = New AForge.IntPoint(itemlayout.RectanguloContenedor.Right - 1, itemlayout.RectanguloContenedor.Top)
            itemlayout.Esquinas.Esquina21 = New AForge.IntPoint(itemlayout.RectanguloContenedor.Left, itemlayout.RectanguloContenedor.Bottom - 1)
            itemlayout.Esquinas.Esquina22 = New AForge.IntPoint(itemlayout.RectanguloContenedor.Right - 1, itemlayout.RectanguloContenedor.Bottom - 1)

            itemlayout.AnguloRotarClockWise = 0
            itemlayout.Ok = False
        Else
            itemlayout.AnguloRotarClockWise = anguloGradosActualRotarClockWise
            itemlayout.Ok = True
        End If

        ' Bordes is always rebuilt from whichever corners were kept, rotated or fallback.
        itemlayout.Bordes = New Bordes(itemlayout.Esquinas)
    End Sub

    ''' <summary>
    ''' Groups the items into rows and orders each row left to right by centre-of-gravity X. The
    ''' rows follow from top to bottom.
    ''' </summary>
    Private Function OrdenarPorCentroGravedad(listaItems As List(Of ILayoutItem)) As List(Of ILayoutItem)
        Dim aRevisar As List(Of ILayoutItem) = listaItems.ToList
        Dim aDevolver As New List(Of ILayoutItem)

        ' Each pass removes at least the top item, because it always matches its own filter, so
        ' the loop ends when aRevisar is empty.
        While aRevisar.Count
            Dim itemTopMaximo = aRevisar.OrderBy(Function(f) f.CentroGravedad.Y).First
            ' The row's lower limit is the lower of the top item's two bottom corners. If its
            ' centroid Y is 40 and its bottom corners are at Y 90 and 95, the limit is 95.
            Dim esquinaMaximaY = Math.Max(itemTopMaximo.Esquinas.Esquina21.Y, itemTopMaximo.Esquinas.Esquina22.Y)

            'Las esquinas que estan dentro del rectangulo (aRevisar.Where)
            Dim listaABorrar = aRevisar.Where(Function(f) f Is itemTopMaximo OrElse f.CentroGravedad.Y < esquinaMaximaY).OrderBy(Function(f) f.CentroGravedad.X).Select(Function(f) f)

            For Each itemABorar In listaABorrar
                aDevolver.Add(itemABorar)
                aRevisar.Remove(itemABorar)
            Next

        End While

        Return aDevolver
    End Function

End Class
