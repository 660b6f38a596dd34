' Creates the concrete objects behind this assembly's interfaces by loading
' Lorvivex.ImageUtilities.dll from the same folder and instantiating classes that are named only
' by strings. Every public method follows the same path. GetFilePath checks that the DLL exists,
' Activator.CreateInstanceFrom finds the type by its literal name and runs a constructor matching
' the boxed arguments, Unwrap yields the object, and CType casts it to the requested interface.
' NewDividirImagen is the only method that calls other factory methods, and it hands their
' five-step result to the divider's constructor. Each call creates a new instance.
Imports Lorvivex.ImageUtilities.Configuracion
Imports Lorvivex.ImageUtilities.Interfaces.Operaciones
Imports Lorvivex.ImageUtilities.Interfaces.Utilities
Imports AForge


''' <summary>
''' The class has only Shared members. Because the implementation type names below are plain
''' strings, renaming or moving a class in the implementation DLL still compiles here and fails only
''' when the matching New... method runs.
''' </summary>
Public Class ImageUtilitiesFactory

    ''' <summary>
    ''' Returns through ByRef the expected path of Lorvivex.ImageUtilities.dll. Throws
    ''' FileNotFoundException when that file is absent, before any type is looked up. It runs on
    ''' every factory call, and nothing is cached.
    ''' </summary>
    Private Shared Sub GetFilePath(ByRef strPath As String)
        Dim dllName As String = "Lorvivex.ImageUtilities.dll"
        ' GetExecutingAssembly is the assembly that holds this factory, so the implementation DLL
        ' must sit beside it whatever the current directory is. For example, a factory assembly
        ' loaded from folder bin resolves to bin\Lorvivex.ImageUtilities.dll.
        Dim dllPath As String = IO.Directory.GetParent(Reflection.Assembly.GetExecutingAssembly.Location()).FullName
        strPath = IO.Path.Combine(dllPath, dllName)
        ' Only the file's existence is checked. A file that exists but is not a loadable assembly
        ' passes this test and fails later, inside CreateInstanceFrom.
        If Not IO.File.Exists(strPath) Then Throw New IO.FileNotFoundException("No se encontró el ensamblado que implementa las interfaces", strPath)
    End Sub

    ''' <summary>
    ''' The two-argument CreateInstanceFrom matches the type name case-sensitively and needs a
    ''' public parameterless constructor on Angulos.
    ''' </summary>
    Public Shared Function NewAngulos() As DataItems.IAngulos
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Angulos"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        ' Failures surface from here and in the same way in every method below: TypeLoadException
        ' if the name is not found in the DLL, MissingMethodException if no constructor matches,
        ' TargetInvocationException wrapping anything the constructor throws, and
        ' InvalidCastException from CType if the object does not implement the interface.
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo).Unwrap(), DataItems.IAngulos)
    End Function
    ''' <summary>
    ''' With ignoreCase True the type name matches in any case. The default binder picks among the
    ''' Angulos constructors by the runtime type of the argument, not by this method's declared
    ''' parameter type, and a Nothing argument gives it no type to match on.
    ''' </summary>
    Public Shared Function NewAngulos(ByVal esquinas As DataItems.IEsquinas) As DataItems.IAngulos
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Angulos"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default, Nothing, New Object() {esquinas}, Nothing, Nothing).Unwrap, DataItems.IAngulos)
    End Function
    ''' <summary>
    ''' The target type and call shape are the same as in the IEsquinas overload. Only the runtime
    ''' type of bordes tells the binder which constructor to use, so the overload called here does
    ''' not by itself choose it.
    ''' </summary>
    Public Shared Function NewAngulos(ByVal bordes As DataItems.IBordes) As DataItems.IAngulos
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Angulos"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default, Nothing, New Object() {bordes}, Nothing, Nothing).Unwrap, DataItems.IAngulos)
    End Function
    ''' <summary>
    ''' The four IntPoint structures are boxed into the argument array in the order 11, 12, 21, 22.
    ''' That position order, not the parameter names, is what the target constructor receives.
    ''' </summary>
    Public Shared Function NewAngulos(ByVal esquina11 As IntPoint, ByVal esquina12 As IntPoint,
                                      ByVal esquina21 As IntPoint, ByVal esquina22 As IntPoint) As DataItems.IAngulos
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Angulos"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default,
                                                  Nothing, New Object() {esquina11, esquina12, esquina21, esquina22}, Nothing, Nothing).Unwrap, DataItems.IAngulos)
    End Function
    ''' <summary>
    ''' The segments are passed positionally as rSuperior, rInferior, rIzqda, rDcha. Swapping two of
    ''' them compiles and binds without error, so this order must stay in step with the Angulos
    ''' constructor.
    ''' </summary>
    Public Shared Function NewAngulos(ByVal rSuperior As AForge.Math.Geometry.LineSegment,
                                      ByVal rInferior As AForge.Math.Geometry.LineSegment,
                                      ByVal rIzqda As AForge.Math.Geometry.LineSegment,
                                      ByVal rDcha As AForge.Math.Geometry.LineSegment) As DataItems.IAngulos
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Angulos"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default,
                                                  Nothing, New Object() {rSuperior, rInferior, rIzqda, rDcha}, Nothing, Nothing).Unwrap, DataItems.IAngulos)
    End Function

    'BORDES
    Public Shared Function NewBordes() As DataItems.IBordes
        ' Bordes is created through its public parameterless constructor, and the type name is
        ' matched case-sensitively as in NewAngulos().
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Bordes"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo).Unwrap(), DataItems.IBordes)
    End Function
    ''' <summary>
    ''' The IBordes object itself is passed as the single constructor argument, unlike NewPoligono,
    ''' which converts its input first.
    ''' </summary>
    Public Shared Function NewBordes(ByVal bordes As DataItems.IBordes) As DataItems.IBordes
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Bordes"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default, Nothing, New Object() {bordes}, Nothing, Nothing).Unwrap, DataItems.IBordes)
    End Function
    ''' <summary>
    ''' Positional order rSuperior, rInferior, rIzqda, rDcha must match the Bordes constructor, as
    ''' in the matching NewAngulos overload.
    ''' </summary>
    Public Shared Function NewBordes(ByVal rSuperior As AForge.Math.Geometry.LineSegment,
                                     ByVal rInferior As AForge.Math.Geometry.LineSegment,
                                     ByVal rIzqda As AForge.Math.Geometry.LineSegment,
                                     ByVal rDcha As AForge.Math.Geometry.LineSegment) As DataItems.IBordes
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Bordes"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default,
                                                  Nothing, New Object() {rSuperior, rInferior, rIzqda, rDcha}, Nothing, Nothing).Unwrap, DataItems.IBordes)
    End Function
    ''' <summary>
    ''' The call shape is the same as NewBordes(IBordes); the binder tells the two apart only by the
    ''' runtime type of the object passed.
    ''' </summary>
    Public Shared Function NewBordes(ByVal esquinas As DataItems.IEsquinas) As DataItems.IBordes
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Bordes"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default, Nothing, New Object() {esquinas}, Nothing, Nothing).Unwrap, DataItems.IBordes)
    End Function
    Public Shared Function NewBordes(ByVal esquina11 As IntPoint, ByVal esquina12 As IntPoint,
                                     ByVal esquina21 As IntPoint, ByVal esquina22 As IntPoint) As DataItems.IBordes
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Bordes"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default,
                                                  Nothing, New Object() {esquina11, esquina12, esquina21, esquina22}, Nothing, Nothing).Unwrap, DataItems.IBordes)
    End Function


    'ESQUINAS
    Public Shared Function NewEsquinas() As DataItems.IEsquinas
        ' The long form with args Nothing selects the parameterless constructor, just as the
        ' two-argument form does, but it matches the type name case-insensitively.
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Esquinas"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default, Nothing, Nothing, Nothing, Nothing).Unwrap, DataItems.IEsquinas)
    End Function
    ''' <summary>
    ''' The argument is the existing IEsquinas object; the binder separates this call from the
    ''' IBordes and list overloads by its runtime type.
    ''' </summary>
    Public Shared Function NewEsquinas(ByVal esquinas As DataItems.IEsquinas) As DataItems.IEsquinas
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Esquinas"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default, Nothing, New Object() {esquinas}, Nothing, Nothing).Unwrap, DataItems.IEsquinas)
    End Function
    Public Shared Function NewEsquinas(ByVal esquina11 As IntPoint, ByVal esquina12 As IntPoint, ByVal esquina21 As IntPoint, ByVal esquina22 As IntPoint) As DataItems.IEsquinas
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Esquinas"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default,
                                                  Nothing, New Object() {esquina11, esquina12, esquina21, esquina22}, Nothing, Nothing).Unwrap, DataItems.IEsquinas)
    End Function
    ''' <summary>
    ''' The list is passed as one object, and its element count is not checked here.
    ''' </summary>
    Public Shared Function NewEsquinas(ByVal listaPuntos As List(Of IntPoint)) As DataItems.IEsquinas
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Esquinas"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default,
                                                  Nothing, New Object() {listaPuntos}, Nothing, Nothing).Unwrap, DataItems.IEsquinas)
    End Function

    ''' <summary>
    ''' Crear las esquinas a partir de los bordes
    ''' </summary>
    Public Shared Function NewEsquinas(ByVal bordes As DataItems.IBordes) As DataItems.IEsquinas
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Esquinas"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default, Nothing, New Object() {bordes}, Nothing, Nothing).Unwrap, DataItems.IEsquinas)
    End Function
    ''' <summary>
    ''' The four segments bind positionally in the order bordeSuperior, bordeInferior, bordeIzqdo,
    ''' bordeDcho.
    ''' </summary>
    Public Shared Function NewEsquinas(ByVal bordeSuperior As AForge.Math.Geometry.LineSegment, ByVal bordeInferior As AForge.Math.Geometry.LineSegment, ByVal bordeIzqdo As AForge.Math.Geometry.LineSegment, ByVal bordeDcho As AForge.Math.Geometry.LineSegment) As DataItems.IEsquinas
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Esquinas"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default,
                                                  Nothing, New Object() {bordeSuperior, bordeInferior, bordeIzqdo, bordeDcho}, Nothing, Nothing).Unwrap, DataItems.IEsquinas)
    End Function

    ''' <summary>
    ''' This class name carries a Cls prefix while UtlRaster and UtlGeometria below do not, so each
    ''' string must be copied exactly; the two-argument form is case-sensitive.
    ''' </summary>
    Public Shared Function NewUtlPixels() As Utilities.IUtlPixels
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.ClsUtlPixels"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo).Unwrap, Utilities.IUtlPixels)
    End Function

    Public Shared Function NewUtlRaster() As Utilities.IUtlRaster
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.UtlRaster"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo).Unwrap, Utilities.IUtlRaster)
    End Function

    Public Shared Function NewUtlGeometria() As Utilities.IUtlGeometria
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.UtlGeometria"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo).Unwrap, Utilities.IUtlGeometria)
    End Function

    ''' <summary>
    ''' dotsPerInch is boxed as an Integer and passed, followed by the whole Config, in that order
    ''' to ClsUtlTamañosConocidos.
    ''' </summary>
    Public Shared Function NewUtlTamañosConocidos(ByVal dotsPerInch As Integer,
                                                     ByVal conf As Configuracion.Config) As Utilities.IUtlTamañosConocidos
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.ClsUtlTamañosConocidos"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default, Nothing, New Object() {dotsPerInch, conf}, Nothing, Nothing).Unwrap, Utilities.IUtlTamañosConocidos)
    End Function
    ''' <summary>
    ''' This is an alternative to the Config overload: the caller supplies the TamañoConocido list
    ''' and valorUmbralTamañoConocido directly, as three positional arguments.
    ''' </summary>
    Public Shared Function NewUtlTamañosConocidos(ByVal dotsPerInch As Integer,
                                                  ByVal listaTamaños As List(Of Configuracion.TamañoConocido),
                                                  ByVal valorUmbralTamañoConocido As Single) As Utilities.IUtlTamañosConocidos
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.ClsUtlTamañosConocidos"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default,
                                                  Nothing, New Object() {dotsPerInch, listaTamaños, valorUmbralTamañoConocido},
                                                  Nothing, Nothing).Unwrap, Utilities.IUtlTamañosConocidos)
    End Function


    ''' <summary>
    ''' An empty argument array behaves like Nothing here, so the parameterless ClsUtlBitmap
    ''' constructor is used, with case-insensitive lookup.
    ''' </summary>
    Public Shared Function NewUtlBitmap() As Utilities.IUtlBitmap
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.ClsUtlBitmap"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default, Nothing, New Object() {}, Nothing, Nothing).Unwrap, Utilities.IUtlBitmap)
    End Function
    ''' <summary>
    ''' The result of esquinas.ToListClockOrder is passed rather than the IEsquinas itself. A
    ''' Nothing esquinas raises NullReferenceException here, after the DLL check.
    ''' </summary>
    Public Shared Function NewPoligono(ByVal esquinas As DataItems.IEsquinas) As Utilities.IPoligono
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Poligono"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default, Nothing, New Object() {esquinas.ToListClockOrder}, Nothing, Nothing).Unwrap, Utilities.IPoligono)
    End Function
    ''' <summary>
    ''' The caller's list object is passed as given, with no ordering step, unlike the IEsquinas
    ''' overload.
    ''' </summary>
    Public Shared Function NewPoligono(ByVal listaPuntos As List(Of IntPoint)) As Utilities.IPoligono
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.Poligono"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, True, Reflection.BindingFlags.Default, Nothing, New Object() {listaPuntos}, Nothing, Nothing).Unwrap, Utilities.IPoligono)
    End Function

    ''' <summary>
    ''' ignoreCase is False here, so this method and every later one match the type name
    ''' case-sensitively.
    ''' </summary>
    Public Shared Function NewBinaryBitmap(ByVal bmp As Drawing.Bitmap, coefMinLuminosidadParaBlanco As Single) As Utilities.IBinaryBitmap
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.BinaryBitmap"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, False, Reflection.BindingFlags.Default,
                                                  Nothing, New Object() {bmp, coefMinLuminosidadParaBlanco}, Nothing, Nothing).Unwrap, Utilities.IBinaryBitmap)
    End Function

    ''' <summary>
    ''' The target class is the same as in the Bitmap overload; the binder chooses the constructor
    ''' by whether the first argument is a Bitmap or an AForge UnmanagedImage.
    ''' </summary>
    Public Shared Function NewBinaryBitmap(ByVal img As AForge.Imaging.UnmanagedImage, coefMinLuminosidadParaBlanco As Single) As Utilities.IBinaryBitmap
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.BinaryBitmap"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, False, Reflection.BindingFlags.Default,
                                                  Nothing, New Object() {img, coefMinLuminosidadParaBlanco}, Nothing, Nothing).Unwrap, Utilities.IBinaryBitmap)
    End Function

    ''' <summary>
    ''' The whole pipeline is built from one Config. The ClsLimpiarBordes object is created first
    ''' because NewPrepararImagen needs it as a constructor argument. The pixel grouper receives the
    ''' whole conf, while the corner calculator and the extractor share conf.Recortar. The DLL check
    ''' runs here and again inside each of the five helper calls.
    ''' </summary>
    Public Shared Function NewDividirImagen(ByVal conf As Config) As IDividir
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.ClsDividir"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        ' conf is dereferenced here first, so a Nothing conf throws NullReferenceException after
        ' the DLL check but before any object is built.
        Dim objLimpiarBordes As ILimpiarBordes = NewLimpiarBordes(conf.LimpiarBordes)
        Dim objPrepararImagen As IPrepararImagen = NewPrepararImagen(conf.PrepararImagen, objLimpiarBordes)
        Dim objHallarPuntosInteres As IAgruparPixels = NewHallarPuntosInteres(conf)
        Dim objCalcularEsquinas As ICalcularEsquinas = NewCalcularEsquinas(conf.Recortar)
        Dim objExtraerEnderezar As IExtraerEnderezar = NewExtraerEnderezar(conf.Recortar)
        ' The array order (preparer, grouper, corner calculator, extractor) must match the
        ' ClsDividir constructor's parameters; IDividir declares matching Obj... properties for
        ' these four.
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, False, Reflection.BindingFlags.Default,
                                                  Nothing, New Object() {objPrepararImagen, objHallarPuntosInteres, objCalcularEsquinas, objExtraerEnderezar}, Nothing, Nothing).Unwrap, IDividir)
    End Function

    ''' <summary>
    ''' The caller supplies the ILimpiarBordes instead of this method creating one; NewDividirImagen
    ''' passes the one it has just built.
    ''' </summary>
    Public Shared Function NewPrepararImagen(ByVal conf As Configuracion.PrepararImagen,
                                             ByVal objLimpiarBordes As Interfaces.Operaciones.ILimpiarBordes) As IPrepararImagen

        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.ClsPrepararImagen"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, False, Reflection.BindingFlags.Default, Nothing, New Object() {conf, objLimpiarBordes}, Nothing, Nothing).Unwrap, IPrepararImagen)
    End Function

    Public Shared Function NewLimpiarBordes(ByVal conf As Configuracion.LimpiezaDeBordes) As ILimpiarBordes
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.ClsLimpiarBordes"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, False, Reflection.BindingFlags.Default, Nothing, New Object() {conf}, Nothing, Nothing).Unwrap, ILimpiarBordes)
    End Function

    ''' <summary>
    ''' ClsCalcularEsquinas and ClsExtraerEnderezar are both configured from a
    ''' Configuracion.Recortar, and NewDividirImagen passes the same conf.Recortar object to both.
    ''' </summary>
    Public Shared Function NewCalcularEsquinas(ByVal conf As Configuracion.Recortar) As ICalcularEsquinas
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.ClsCalcularEsquinas"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, False, Reflection.BindingFlags.Default, Nothing, New Object() {conf}, Nothing, Nothing).Unwrap, ICalcularEsquinas)
    End Function

    Public Shared Function NewExtraerEnderezar(ByVal conf As Configuracion.Recortar) As IExtraerEnderezar
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.ClsExtraerEnderezar"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, False, Reflection.BindingFlags.Default, Nothing, New Object() {conf}, Nothing, Nothing).Unwrap, IExtraerEnderezar)
    End Function

    ''' <summary>
    ''' This creates ClsAgruparPixels, returned as IAgruparPixels, from the whole Config rather than
    ''' from one of its sections.
    ''' </summary>
    Public Shared Function NewHallarPuntosInteres(ByVal conf As Config) As IAgruparPixels
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.ClsAgruparPixels"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo, False, Reflection.BindingFlags.Default, Nothing, New Object() {conf}, Nothing, Nothing).Unwrap, IAgruparPixels)
    End Function

    ''' <summary>
    ''' The short CreateInstanceFrom form needs a public parameterless ClsComparar constructor and
    ''' matches the type name case-sensitively.
    ''' </summary>
    Public Shared Function NewComparar() As IComparar
        Dim strNombreTipo As String = "Lorvivex.ImageUtilities.ClsComparar"
        Dim strPath As String = String.Empty
        GetFilePath(strPath)
        Return CType(Activator.CreateInstanceFrom(strPath, strNombreTipo).Unwrap, IComparar)
    End Function
End Class
