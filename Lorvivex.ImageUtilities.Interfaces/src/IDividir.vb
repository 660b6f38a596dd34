' Declares the contract built by ImageUtilitiesFactory.NewDividirImagen. ObtenerInfoImagen turns
' an input into a List(Of ILayoutItem), and ExtraerImagenes returns extracted images. The input
' can be a GDPicture object with an imageID, a Bitmap, a PreparedImageInfo or already grouped
' pixels, in some overloads together with a list of Rectangles. The ILayoutItem overloads of
' ExtraerImagenes take the kind of list that ObtenerInfoImagen returns. GDPicture inputs yield
' Integer IDs and Bitmap inputs yield Bitmaps.
Imports Lorvivex.ImageUtilities.Configuracion
Imports Lorvivex.ImageUtilities.Interfaces.Utilities
Imports Lorvivex.ImageUtilities.Interfaces.DataItems
Imports Lorvivex.ImageUtilities.Interfaces.Operaciones
Imports System.Drawing

Public Interface IDividir

    ''' <summary>
    ''' NewDividirImagen passes these four collaborators to the implementation's constructor in this
    ''' order. ObjHallarPuntosInteres comes from NewHallarPuntosInteres, which loads
    ''' ClsAgruparPixels.
    ''' </summary>
    ReadOnly Property ObjPrepararImagen As IPrepararImagen
    ReadOnly Property ObjHallarPuntosInteres As IAgruparPixels


    ReadOnly Property ObjCalcularEsquinas As ICalcularEsquinas
    ReadOnly Property ObjExtraerEnderezar As IExtraerEnderezar

    ''' <summary>
    ''' gdPictureObject is typed Object, so this contract names no GDPicture type, and passing the
    ''' wrong kind of object cannot be caught at compile time.
    ''' </summary>
    Function ObtenerInfoImagen(ByVal gdPictureObject As Object, ByVal imageID As Integer) As List(Of ILayoutItem)
    Function ObtenerInfoImagen(ByVal gdPictureObject As Object, ByVal imageID As Integer, ByVal listaRectangulos As List(Of Rectangle)) As List(Of ILayoutItem)
    Function ObtenerInfoImagen(ByVal bmp As Bitmap) As List(Of ILayoutItem)
    Function ObtenerInfoImagen(ByVal bmpPreparado As DataItems.PreparedImageInfo) As List(Of ILayoutItem)
    Function ObtenerInfoImagen(ByVal bmp As System.Drawing.Bitmap, ByVal listaRectangulos As List(Of System.Drawing.Rectangle)) As List(Of ILayoutItem)
    Function ObtenerInfoImagen(ByVal listaGruposPixels As List(Of IGrupoPixels)) As List(Of ILayoutItem)

    ''' <summary>
    ''' Extraer del objeto GDPicture las imágenes coordinadas con Bitmaps
    ''' </summary>
    ''' <param name="gdPictureObject">Objeto GDPicture donde "vive la imagen"</param>
    ''' <param name="imageID">ImageID de la imagen</param>
    ''' <returns>Lista de ImageIDs de las imágenes extraidas en el objeto GDPicture pasado</returns>
    Function ExtraerImagenes(ByVal gdPictureObject As Object, ByVal imageID As Integer) As List(Of Integer)
    Function ExtraerImagenes(ByVal gdPictureObject As Object, ByVal imageID As Integer, ByVal listaRectangulos As List(Of Rectangle)) As List(Of Integer)
    Function ExtraerImagenes(ByVal gdPictureObject As Object, ByVal imageID As Integer, ByVal listaLayoutItems As List(Of ILayoutItem)) As List(Of Integer)

    Function ExtraerImagenes(ByVal bmp As Bitmap) As List(Of Bitmap)
    Function ExtraerImagenes(ByVal bmp As Bitmap, ByVal listaRectangulos As List(Of System.Drawing.Rectangle)) As List(Of Bitmap)
    Function ExtraerImagenes(ByVal bmp As Bitmap, ByVal listaLayoutItems As List(Of ILayoutItem)) As List(Of Bitmap)
End Interface
