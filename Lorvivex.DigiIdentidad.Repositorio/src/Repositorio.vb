' Stores scanned identity-document images and their data files on disk, and looks them up again,
' as a class exposed to COM. The Estructurado flag picks the naming scheme. Structured mode nests
' each document in folders built from its number and names the faces with 1/2 and .jpg; flat mode
' keeps every file in one folder with .anv/.rev and .jpeg. GuardarImagenesEstandar queues both
' faces, converts other formats to JPEG through the temp folder, handles existing files by
' ComportamientoExisteImagen, copies, and serializes an XML; GenerarIni builds an INI with the
' Windows profile API and moves it into the data folder under the same modes. ExisteObtenDI and
' GetRepositorioDesdeImagen work the other way and fill the public path properties the getters
' return, while DirDatos is filled from DirImagenes on first need. Option Compare Text makes = and
' Select Case string tests case-insensitive.
Option Compare Text

Imports Lorvivex.DigiIdentidad.Core
Imports System.IO
Imports System.Reflection
Imports System.Drawing
Imports System.Drawing.Imaging

''' <summary>
''' ComClass exposes the class to COM under the three GUID constants below, so COM clients see its
''' public members as one interface; changing a GUID gives them a different class.
''' </summary>
<ComClass(Repositorio.ClassId, Repositorio.InterfaceId, Repositorio.EventsId)> _
Public Class Repositorio

#Region "Campos para declarar mi clase Repositorio As Class via Interop"

    Public Const ClassId As String = "0323ea5f-6c18-4fde-8346-44c6800bb385"
    Public Const InterfaceId As String = "e7971405-c3bf-4c19-bf2b-0901612df57c"
    Public Const EventsId As String = "e2355738-895e-444d-9bcd-6fa60c9602d2"

#End Region

#Region "Propiedades"

    ''' <summary>
    ''' NumeroDocumento, RutaCarpetaDocumento and the two image paths hold the results of
    ''' ExisteObtenDI and GetRepositorioDesdeImagen; they are not cleared between calls, so a call
    ''' that returns early can leave image paths from an earlier lookup.
    ''' </summary>
    Public Property NumeroDocumento As String

    Public Property RutaCarpetaDocumento As String

    Public Property RutaImagenAnverso As String

    Public Property RutaImagenoReverso As String

    ''' <summary>
    ''' Set by the Estructurado setter and switched to .tif by ExisteObtenDI; stored file names are
    ''' built from _ExtensionArchivoDefecto, not from this property.
    ''' </summary>
    Public Property ExtensionArchivo As String


#End Region

#Region "Constructores"

    ''' <summary>
    ''' The Estructurado setter does not run here, so the face suffixes and default extension stay
    ''' empty strings until Estructurado is assigned.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Assigning through the Estructurado property rather than the field is what fills the face
    ''' suffixes and the default extension.
    ''' </summary>
    Public Sub New(ByVal RutaCarpetaRaizImagenes As String, ByVal RutaCarpetaRaizDatos As String, ByVal bEstructurado As Boolean)
        _DirImagenes = RutaCarpetaRaizImagenes
        _DirDatos = RutaCarpetaRaizDatos
        Estructurado = bEstructurado
    End Sub

    ''' <summary>
    ''' Images and data share one root, so the XML and INI land in the same folder as the images.
    ''' </summary>
    Public Sub New(ByVal RutaCarpetaRaizImagenes As String, ByVal Estructurado As Boolean)
        Me.New(RutaCarpetaRaizImagenes, RutaCarpetaRaizImagenes, Estructurado)
    End Sub


#End Region

#Region "Metodos"

    ''' <summary>
    ''' Pairs a source file (the original JPEG or a temp JPEG made from another format) with its
    ''' repository destination; all pairs are gathered before any repository file is touched so old
    ''' images can be renamed or deleted first.
    ''' </summary>
    Private Class ItemCopia

        Public Property PathOrigen As String

        Public Property PathDestino As String

        Public Sub New(ByVal strPathOrigen As String, ByVal strPathDestino As String)
            Me.PathOrigen = strPathOrigen
            Me.PathDestino = strPathDestino
        End Sub

    End Class

#End Region

#Region "Propiedades"

    Public Property DirImagenes As String
        Get
            Return _DirImagenes
        End Get
        Set(value As String)
            _DirImagenes = value
        End Set
    End Property

    Public Property DirDatos As String
        Get
            Return _DirDatos
        End Get
        Set(value As String)
            _DirDatos = value
        End Set
    End Property

    ''' <summary>
    ''' Choosing the mode resets both face suffixes and the default extension. Structured: the front
    ''' of 12345678Z is 12345678Z1.jpg inside 8Z\1\12345678Z; flat: 12345678Z.anv.jpeg directly in
    ''' DirImagenes. Assigning it again also undoes the extension changes made by
    ''' GetRepositorioDesdeImagen and ExisteObtenDI.
    ''' </summary>
    Public Property Estructurado As Boolean
        Get
            Return _Estructurado
        End Get
        Set(value As Boolean)
            _Estructurado = value

            If _Estructurado Then
                _ColetillaAnverso = "1"
                _ColetillaReverso = "2"
                _ExtensionArchivoDefecto = ".jpg"
                Me.ExtensionArchivo = ".jpg"
            Else
                _ColetillaAnverso = ".anv"
                _ColetillaReverso = ".rev"
                _ExtensionArchivoDefecto = ".jpeg"
                Me.ExtensionArchivo = ".jpeg"
            End If
        End Set
    End Property

    Private _DirImagenes As String = String.Empty
    Private _DirDatos As String = String.Empty
    Private _Estructurado As Boolean = False
    ''' <summary>
    ''' Appended after the document number for front and back; with _ExtensionArchivoDefecto they
    ''' form every stored image name.
    ''' </summary>
    Private _ColetillaAnverso As String = ""
    Private _ColetillaReverso As String = ""
    Private _ExtensionArchivoDefecto As String = ""

#End Region

#Region "Metodos Privados"


    ''' <summary>
    ''' Reads one face's source path by reflection; when the file exists it picks the repository
    ''' name, converts non-JPEG sources into the temp folder under that same name, rewrites the
    ''' property to the destination and queues the pair. A face with no path or a missing file is
    ''' skipped, so the list ends with zero, one or two items.
    ''' </summary>
    Private Sub PrepararCopiaArchivo(ByVal myDoc As ntnDocumentoIdentidad, ByVal pInfo As PropertyInfo, ByVal strPathBaseDoc As String, ByVal listaFiles As List(Of ItemCopia))

        Dim _PathOrigen As String = pInfo.GetValue(myDoc, Nothing)

        If Not String.IsNullOrEmpty(_PathOrigen) AndAlso File.Exists(_PathOrigen) Then

            ' GetSufijoCara throws for any property other than the two face paths.
            Dim strFileName As String = myDoc.NumeroDocumento & GetSufijoCara(pInfo) & _ExtensionArchivoDefecto
            Dim _NewPathOrigen As String = String.Empty

            ' Only the extension is checked, lowered first; a .jpeg source keeps its bytes but is
            ' stored under the default extension, e.g. scan.JPEG becomes 12345678Z1.jpg in
            ' structured mode.
            If _PathOrigen.ToLower().EndsWith(".jpg") OrElse _PathOrigen.ToLower().EndsWith(".jpeg") Then
                _NewPathOrigen = _PathOrigen
            Else
                '' Si no es Jpeg, convertirlo
                _NewPathOrigen = Path.Combine(Environ("temp"), strFileName)
                ' Image.FromFile keeps the source open until disposal; the Using block releases it
                ' once the JPEG copy is saved.
                Using _Img = Image.FromFile(_PathOrigen)
                    _Img.Save(_NewPathOrigen, Imaging.ImageFormat.Jpeg)
                End Using
            End If

            Dim _PathDestino As String = Path.Combine(strPathBaseDoc, strFileName)
            ' The document now carries the repository path, and that is what the XML written later
            ' records.
            pInfo.SetValue(myDoc, _PathDestino, Nothing)

            listaFiles.Add(New ItemCopia(_NewPathOrigen, _PathDestino))

        End If
    End Sub

    ''' <summary>
    ''' Handles Renombrar: each queued destination that already exists is moved aside, e.g.
    ''' 12345678Z1.jpg becomes 12345678Z1.z.&lt;yyyy-MM-dd.HH-mm-ss&gt;.jpg. Only faces being
    ''' replaced are touched, so an old back stays in place when only a new front is stored.
    ''' </summary>
    Private Sub RenombrarImagenesPrevias(ByVal listaFiles As List(Of ItemCopia))
        ' Where is deferred, so the existence test runs again for Count and again for the loop;
        ' both see the same files since nothing moves between them.
        Dim lsSoloArchivosYaExistentes = listaFiles.Where(Function(f As ItemCopia) File.Exists(f.PathDestino))

        If lsSoloArchivosYaExistentes.Count = 0 Then
            Exit Sub
        End If

        ' One timestamp for the whole call keeps both renamed faces under the same suffix.
        Dim strFechaComponenteNombre = Now.ToString("yyyy-MM-dd.HH-mm-ss")

        For Each FileParaCopiar In lsSoloArchivosYaExistentes
            Dim strPathDestinoExistente = FileParaCopiar.PathDestino
            Dim _DirBase = Path.GetDirectoryName(strPathDestinoExistente)
            Dim _FileName = Path.GetFileNameWithoutExtension(strPathDestinoExistente) & ".z." & strFechaComponenteNombre & Path.GetExtension(strPathDestinoExistente)
            Dim _PathRenombrar = Path.Combine(_DirBase, _FileName)
            File.Move(strPathDestinoExistente, _PathRenombrar)
        Next

    End Sub

    ''' <summary>
    ''' Deletes the front and back stored under the document's number in its folder.
    ''' </summary>
    Private Sub BorrarImagenesPrevias(ByVal strPathBaseDoc As String, ByVal strNumeroDocumento As String)
        ' Unlike the rename path, both faces are deleted whether or not a new image for that face
        ' was queued, and only names with the current default extension match.
        For Each sufijo In {_ColetillaAnverso, _ColetillaReverso}
            Dim _PathImagen = Path.Combine(strPathBaseDoc, strNumeroDocumento & sufijo & _ExtensionArchivoDefecto)
            If File.Exists(_PathImagen) Then File.Delete(_PathImagen)
        Next
    End Sub

    ''' <summary>
    ''' Both the property name and the Case values are lowered, so the match ignores casing on
    ''' either side.
    ''' </summary>
    Private Function GetSufijoCara(ByVal pInfo As PropertyInfo) As String
        Select Case pInfo.Name.ToLower()
            Case "RutaImagenAnverso".ToLower()
                Return _ColetillaAnverso
            Case "RutaImagenReverso".ToLower()
                Return _ColetillaReverso
            Case Else
                Throw New Exception("Nombre de propiedad no esperado al determinar el índice de la cara del documento '" & pInfo.Name & "'")
        End Select
    End Function

#Region "m_GetPathDocumentoIdentidad"

    ''' <summary>
    ''' Builds the structured subfolder from the number: last two characters, then the first
    ''' character, then the number. Numbers under three characters are zero-padded first, e.g. 7
    ''' gives 07\0\007 and 12345678Z gives 8Z\1\12345678Z. Padding affects only folder names; file
    ''' names elsewhere use the number unpadded. Flat mode or a blank number gives an empty subpath.
    ''' </summary>
    Private Function GetSubpathDocumentoIdentidad(ByVal strNumeroDocumento As String) As String

        If _Estructurado = False Then
            Return String.Empty
        End If

        If String.IsNullOrEmpty(strNumeroDocumento) OrElse String.IsNullOrWhiteSpace(strNumeroDocumento) Then
            Return String.Empty
        End If

        ''
        ''' Si tiene menos de 3 digitos, Agregar ceros por la izquierda hasta completar las 3 cifras
        Const _Minimo As Int32 = 3
        If (strNumeroDocumento.Length < _Minimo) Then
            strNumeroDocumento = strNumeroDocumento.PadLeft(_Minimo, "0")
        End If

        ''
        ''' Obtener los dos últimos caracteres que van a estar en el primer directorio
        Dim dir1 As String = Strings.Right(strNumeroDocumento, 2)

        ''
        ''' Obtener el primer carácter (para 11111112C será 1)
        Dim dir2 As String = Strings.Left(strNumeroDocumento, 1)

        Return Path.Combine(dir1, dir2, strNumeroDocumento)
    End Function

    ''' <summary>
    ''' Path.Combine with an empty subpath returns the base, so a blank number resolves to
    ''' DirImagenes itself.
    ''' </summary>
    Function GetPathDocumentoIdentidad(ByVal strNumeroDocumento As String) As String
        Dim carpetaBase = _DirImagenes

        If _Estructurado Then
            Dim subPath As String = GetSubpathDocumentoIdentidad(strNumeroDocumento)
            Return Path.Combine(carpetaBase, subPath)
        End If

        Return carpetaBase
    End Function

#End Region

    ''' <summary>
    ''' With no data folder set, it copies DirImagenes into _DirDatos, so later direct reads of the
    ''' field see it too; with both empty it returns an empty string. The structured subpath matches
    ''' the image one, so data files sit in a parallel tree.
    ''' </summary>
    Function GetPathDatosDocumentoIdentidad(ByVal strNumeroDocumento As String) As String

        ''
        ''' Si no ha sido asignada la ruta de DirDatos tomar DirImagenes
        If String.IsNullOrEmpty(_DirDatos) Then
            If (String.IsNullOrEmpty(_DirImagenes)) Then
                Return String.Empty
            Else
                _DirDatos = _DirImagenes
            End If
        End If

        ''
        ''' Toda la ruta del pasaporte --> Concatenar el path del pasaporte y el primer path de _DirDatos
        Dim carpetaBase = _DirDatos

        If _Estructurado Then
            Dim subPath As String = GetSubpathDocumentoIdentidad(strNumeroDocumento)
            Return Path.Combine(carpetaBase, subPath)
        End If

        Return carpetaBase
    End Function

#End Region

#Region "Funciones para poder acceder a la clase Repositorio dede otros Paquetes e interoperar"


    ''' <summary>
    ''' Keeps ASCII letters and digits, space, hyphen, underscore, parentheses, Ñ and the accented
    ''' vowels, drops everything else, and cuts to 100 characters. Example: 12.345.678-Z becomes
    ''' 12345678-Z because '.' has code 46. Empty or Nothing input gives an empty string. On an
    ''' error a message box is shown and what was collected so far is returned.
    ''' </summary>
    Function QUITARCARACTERESNOVALIDOSNOMBREFILES(ByVal cNombre As String) As String

        On Error GoTo L1

        '
        'Variables
        Dim i As Integer
        Dim p As Integer
        Dim c As String
        Dim nombrefinal As String
        nombrefinal = ""

        For i = 1 To Len(cNombre)
            c = Mid(cNombre, i, 1)
            If c = " " Or c = "-" Or c = "_" Or c = ")" Or c = "(" Or c = "Ñ" Or c = "ñ" Or _
               c = "Á" Or c = "É" Or c = "Í" Or c = "Ó" Or c = "-" Or c = "Ú" Or c = "á" Or _
               c = "é" Or c = "í" Or c = "ó" Or c = "ú" Then

                nombrefinal = nombrefinal & c
            ElseIf c = ":" Or c = "," Or c = ";" Or c = "?" Or c = "¿" Or c = "!" Then

            Else
                p = Asc(c)
                ' Codes kept by this test are 48–57, 65–90 and 97–122; Asc uses the ANSI code
                ' page, so any other character is dropped here.
                If p < 48 Or (p >= 58 And p <= 64) Or (p >= 91 And p <= 96) Or p >= 123 Then
                Else
                    nombrefinal = nombrefinal & c
                End If
            End If
        Next i
        If Len(nombrefinal) > 100 Then
            nombrefinal = Left(nombrefinal, 100)
        End If

L0:
        ' Resume L0 lands here; errors while returning are ignored so the partial result still
        ' comes back.
        On Error Resume Next
        QUITARCARACTERESNOVALIDOSNOMBREFILES = nombrefinal
        Exit Function

L1:
        MsgBox("Error " & Err.Number & ": " & Err.Description, vbCritical + vbOKOnly, "FuncionesCadenas.QUITARCARACTERESNOIMPRIMIBLES")
        Resume L0
        Resume

    End Function

    ''' <summary>
    ''' Looks up a document in the image repository and fills the result properties with the cleaned
    ''' number. Returns True when the front exists under its default name, or in structured mode
    ''' when &lt;number&gt;.tif exists instead or only the back exists; returns False when the
    ''' folder is missing, nothing is found, or any exception occurs, after showing a message box.
    ''' </summary>
    Public Function ExisteObtenDI(ByVal strNumeroDocumento As String) As Boolean

        Dim _ExisteAnverso As Boolean = False

        Try
            NumeroDocumento = QUITARCARACTERESNOVALIDOSNOMBREFILES(strNumeroDocumento)
            RutaCarpetaDocumento = GetPathDocumentoIdentidad(NumeroDocumento)

            ' Returning here leaves both image paths as an earlier lookup set them.
            If Not Directory.Exists(RutaCarpetaDocumento) Then
                Return False
            End If

            Dim _FileName As String = String.Concat(NumeroDocumento, _ColetillaAnverso, _ExtensionArchivoDefecto)

            RutaImagenAnverso = Path.Combine(RutaCarpetaDocumento, _FileName)

            If Not File.Exists(RutaImagenAnverso) Then
                If _Estructurado Then

                    ' ExtensionArchivo stays .tif from here on, even when no .tif is found.
                    Me.ExtensionArchivo = ".tif"

                    ' The .tif name has no face suffix: for 12345678Z it is 12345678Z.tif, and
                    ' when found it stands as the front with the back cleared.
                    _FileName = String.Concat(NumeroDocumento, Me.ExtensionArchivo)

                    RutaImagenAnverso = Path.Combine(RutaCarpetaDocumento, _FileName)

                    If Not File.Exists(RutaImagenAnverso) Then
                        ' With neither front form present, a back alone still counts as found;
                        ' RutaImagenAnverso is then empty.
                        RutaImagenAnverso = String.Empty
                        _FileName = String.Concat(NumeroDocumento, _ColetillaReverso, _ExtensionArchivoDefecto)
                        RutaImagenoReverso = Path.Combine(RutaCarpetaDocumento, _FileName)
                        If Not File.Exists(RutaImagenoReverso) Then
                            RutaImagenoReverso = String.Empty
                            Return False
                        Else
                            Return True
                        End If

                    Else
                        RutaImagenoReverso = String.Empty
                        Return True
                    End If
                Else
                    ' Si en el modo Reposito no estructurado, no hay imagenAnverso ya esta el IniFile
                    Return False
                End If

            End If

            ' The front exists from here; the back is optional and cleared when missing without
            ' changing the result.
            _ExisteAnverso = True

            _FileName = String.Concat(NumeroDocumento, _ColetillaReverso, _ExtensionArchivoDefecto)

            RutaImagenoReverso = Path.Combine(RutaCarpetaDocumento, _FileName)

            If Not File.Exists(RutaImagenoReverso) Then
                RutaImagenoReverso = String.Empty
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
            _ExisteAnverso = False
        End Try

        Return _ExisteAnverso

    End Function

    ''' <summary>
    ''' Works back from a stored image path, only in structured mode, where the parent folder's name
    ''' is taken as the document number. Faces are told apart by the number followed by 1 or 2,
    ''' matching the structured suffixes. In flat mode it returns False and fills no result
    ''' property.
    ''' </summary>
    Function GetRepositorioDesdeImagen(RutaImagen As String) As Boolean

        Dim ok As Boolean = False

        Dim strRutaCarpeta As String = String.Empty
        Dim nombreImagen As String = String.Empty
        Dim _RutaImagen As String = String.Empty

        ' This runs in both modes and changes the extension used to build names until Estructurado
        ' is assigned again.
        _ExtensionArchivoDefecto = New FileInfo(RutaImagen).Extension


        If _Estructurado Then
            strRutaCarpeta = System.IO.Directory.GetParent(RutaImagen).FullName
            NumeroDocumento = System.IO.Directory.GetParent(RutaImagen).Name
            RutaCarpetaDocumento = strRutaCarpeta
            RutaImagenAnverso = RutaImagen


            _RutaImagen = RutaImagen

            ' Contains and Replace are ordinal and case-sensitive, and Replace changes every match
            ' in the full path. Example: 8Z\1\12345678Z\12345678Z2.jpg has no 12345678Z1, so
            ' 12345678Z1.jpg is tried; if it exists it becomes the front and the given file the
            ' back, otherwise the given back image stays in RutaImagenAnverso.
            If RutaImagen.Contains(NumeroDocumento & "1") Then
                _RutaImagen = _RutaImagen.Replace(NumeroDocumento & "1", NumeroDocumento & "2")
                If System.IO.File.Exists(_RutaImagen) Then
                    Me.RutaImagenoReverso = _RutaImagen
                End If
            Else
                _RutaImagen = _RutaImagen.Replace(NumeroDocumento & "2", NumeroDocumento & "1")
                If System.IO.File.Exists(_RutaImagen) Then
                    Me.RutaImagenAnverso = _RutaImagen
                    Me.RutaImagenoReverso = RutaImagen
                End If

            End If
            ok = True
        End If

        Return ok

    End Function

    ''' <summary>
    ''' Stores both faces and writes the XML, working on the object Clone returns, so destination
    ''' paths are set on it and it is what gets serialized. The order is fixed: create folders,
    ''' queue faces, clear old images by mode, then copy; clearing after copying would make
    ''' File.Copy fail on existing files when overwrite is off.
    ''' </summary>
    Sub GuardarImagenesEstandar(mydoc As ntnDocumentoIdentidad, ComportamientoSiExisteImagen As ComportamientoExisteImagen)

        Dim docCopia = mydoc.Clone()

        ''
        ''' Reservar la ruta "path" de la carpeta de la imagen.
        Dim strPathBaseDoc = GetPathDocumentoIdentidad(docCopia.NumeroDocumento)

        ''
        ''' Crear directorios 
        CrearDirectorios(strPathBaseDoc)

        ''
        ''' Las ubicaciones actuales de los archivos 
        Dim listaItemsACopiar As New List(Of ItemCopia)

        ''
        ''' Copiar la imagen Anverso al repositorio.
        PrepararCopiaArchivo(docCopia, docCopia.GetType().GetProperty("RutaImagenAnverso"), strPathBaseDoc, listaItemsACopiar)

        ''
        ''' Copiar la imagen Reverso al repositorio.
        PrepararCopiaArchivo(docCopia, docCopia.GetType().GetProperty("RutaImagenReverso"), strPathBaseDoc, listaItemsACopiar)

        ''
        ''' Si ya existían las imagenes renombrarlas y guardar historico
        If (ComportamientoSiExisteImagen = ComportamientoExisteImagen.Renombrar) Then
            RenombrarImagenesPrevias(listaItemsACopiar)
        End If

        If (ComportamientoSiExisteImagen = ComportamientoExisteImagen.Borrar) Then
            BorrarImagenesPrevias(strPathBaseDoc, docCopia.NumeroDocumento)
        End If

        ''
        ''' Copy all prepared files
        For Each fileparawrite In listaItemsACopiar
            ' Overwrite is on only for Sobrescribir and its alias values; under Renombrar and
            ' Borrar the existing destinations were moved or deleted above, so a plain copy
            ' succeeds.
            Dim OverWriteFile As Boolean = (ComportamientoSiExisteImagen = ComportamientoExisteImagen.Sobrescribir)
            File.Copy(fileparawrite.PathOrigen, fileparawrite.PathDestino, OverWriteFile)
        Next

        ''
        ''' Generar XML --> Si nos han configurado un DirDatos generar el XML de esta Pasaporte
        If Not String.IsNullOrEmpty(_DirDatos) Then
            ' The If above reads _DirDatos directly, so an empty data folder skips the XML unless
            ' an earlier call such as GetIniFilePath or GetDatosDirPath already copied DirImagenes
            ' into it.
            Dim PathFicheroXml = GetXmlFilePath(docCopia.NumeroDocumento)
            Dim directorio = Path.GetDirectoryName(PathFicheroXml)
            CrearDirectorios(directorio)
            docCopia.SerializaraXML(PathFicheroXml)
        End If
    End Sub

#Region "Escan Identidad"

    ''' <summary>
    ''' Convierte de tipos de documento de Core en tipos de la aplicación de Escan Identidad
    ''' </summary>
    Private Function MapearTipoDocIdentidad(tipoDoc As ntnTipoDocumento) As EscanIdentidadTipoDniEnum
        ' NoEspecificado and unlisted types fall to Otros; both spellings of the electronic DNI
        ' member map to DniElectronico.
        Dim idTipoDocEscanIdentidad As EscanIdentidadTipoDniEnum
        Select Case tipoDoc
            Case ntnTipoDocumento.NoEspecificado
                idTipoDocEscanIdentidad = EscanIdentidadTipoDniEnum.Otros
            Case ntnTipoDocumento.DNIOrientativo
                idTipoDocEscanIdentidad = EscanIdentidadTipoDniEnum.DNI
            Case ntnTipoDocumento.DNI_Electónico
                idTipoDocEscanIdentidad = EscanIdentidadTipoDniEnum.DniElectronico
            Case ntnTipoDocumento.DNI_Electrónico
                idTipoDocEscanIdentidad = EscanIdentidadTipoDniEnum.DniElectronico
            Case ntnTipoDocumento.DNIAntiguo
                idTipoDocEscanIdentidad = EscanIdentidadTipoDniEnum.DniAntiguo
            Case ntnTipoDocumento.Pasaporte
                idTipoDocEscanIdentidad = EscanIdentidadTipoDniEnum.Pasaporte
            Case ntnTipoDocumento.Identity
                idTipoDocEscanIdentidad = EscanIdentidadTipoDniEnum.PermisoResidencia
            Case ntnTipoDocumento.Card_Residence
                idTipoDocEscanIdentidad = EscanIdentidadTipoDniEnum.NIE
            Case ntnTipoDocumento.Residence_Permit
                idTipoDocEscanIdentidad = EscanIdentidadTipoDniEnum.NIE
            Case ntnTipoDocumento.PermisoConducción_Español
                idTipoDocEscanIdentidad = EscanIdentidadTipoDniEnum.PermisoConducir
            Case Else
                idTipoDocEscanIdentidad = EscanIdentidadTipoDniEnum.Otros
        End Select

        Return idTipoDocEscanIdentidad

    End Function

    ''' <summary>
    ''' The number in each label is not the enum's underlying value: DNI is 0 in the enum but
    ''' labelled 1-DNI, DniElectronico is 8 but labelled 9. A value outside the enum gives an empty
    ''' string.
    ''' </summary>
    Private Function ObtenerDescripcionTipoDocEscanIdentidad(tipoDocEscanIdentidad As EscanIdentidadTipoDniEnum) As String

        Dim descripcion As String
        Select Case tipoDocEscanIdentidad
            Case EscanIdentidadTipoDniEnum.DNI
                descripcion = "1-DNI"
            Case EscanIdentidadTipoDniEnum.DniAntiguo
                descripcion = "2-DNIAntiguo"
            Case EscanIdentidadTipoDniEnum.PermisoResidencia
                descripcion = "3-PermisoResidencia"
            Case EscanIdentidadTipoDniEnum.Pasaporte
                descripcion = "4-Pasaporte"
            Case EscanIdentidadTipoDniEnum.NIE
                descripcion = "5-NIE"
            Case EscanIdentidadTipoDniEnum.PermisoConducir
                descripcion = "6-PermisoConducir"
            Case EscanIdentidadTipoDniEnum.TarjetaCredito
                descripcion = "7-TarjetaCrédito"
            Case EscanIdentidadTipoDniEnum.Otros
                descripcion = "8-Otros"
            Case EscanIdentidadTipoDniEnum.DniElectronico
                descripcion = "9-DNI Electrónico"
            Case Else
                descripcion = ""
        End Select

        Return descripcion
    End Function

    ''' <summary>
    ''' Writes the document's fields as keys in section Datos DI of TEMP\&lt;number&gt;.ini, then
    ''' places that file in the data folder. Dates that fail to parse and a Sexo other than
    ''' Masculino or Femenino leave their keys out. The mode only decides what happens to an INI
    ''' already at the destination; no image is touched.
    ''' </summary>
    Public Sub GenerarIni(myDoc As ntnDocumentoIdentidad, ComportamientoSiExisteImagen As ComportamientoExisteImagen)


        SimpleLog.Log("Iniciando 'GenerarIni' ...", False)

        ''
        ''' Ruta temporal del archivo ini.
        Dim tmpFileIni As String = Path.Combine(System.Environment.GetEnvironmentVariable("TEMP"), myDoc.NumeroDocumento & ".ini")
        Dim AreaBuffer As String = "Datos DI"

        SimpleLog.Log("Creando ini en path temporal " & tmpFileIni & " ...", False)

        WritePrivateProfileString(AreaBuffer, "DNI", myDoc.NumeroDocumento, tmpFileIni)

        Dim tipoDocEscanIdeentidad = MapearTipoDocIdentidad(myDoc.TipoDeDocumento)

        ' The enum reaches the String parameter as its numeric value in text, e.g. DniElectronico
        ' is written as 8 while DniTipo gets 9-DNI Electrónico.
        WritePrivateProfileString(AreaBuffer, "DniTipoCodigo", tipoDocEscanIdeentidad, tmpFileIni)
        WritePrivateProfileString(AreaBuffer, "DniTipo", ObtenerDescripcionTipoDocEscanIdentidad(tipoDocEscanIdeentidad), tmpFileIni)

        WritePrivateProfileString(AreaBuffer, "NOMBREPROPIO", myDoc.NombrePropio, tmpFileIni)
        WritePrivateProfileString(AreaBuffer, "NOMBREPROPIO2", myDoc.NombrePropioBis, tmpFileIni)
        WritePrivateProfileString(AreaBuffer, "NombreApellidoPrimero", myDoc.NombreApellidoPrimero, tmpFileIni)
        WritePrivateProfileString(AreaBuffer, "NombreApellidoPrimero2", myDoc.NombreApellidoPrimeroBis, tmpFileIni)
        WritePrivateProfileString(AreaBuffer, "NombreApellidoSegundo", myDoc.NombreApellidoSegundo, tmpFileIni)
        WritePrivateProfileString(AreaBuffer, "NombreApellidoSegundo2", myDoc.NombreApellidoSegundoBis, tmpFileIni)

        '''Todas las fechas, a español, comp "dd-MM-yyyy"
        ''NOTA Todas las fecha que vienen del lector traen el formato a inverso, comp "MM/dd/yyyy"
        ''Transformar a un formato DateTime
        Dim FchConversionObject As Date
        ' Date.TryParse follows the current culture, and each parsed date is written day-first
        ' with hyphens, e.g. 31 January 1990 becomes 31-01-1990.
        FchConversionObject = Nothing

        '' -- Fch Caducidad
        If Date.TryParse(myDoc.FechaCaducidad, FchConversionObject) Then
            WritePrivateProfileString(AreaBuffer, "FechaCaducidad", FchConversionObject.ToString("dd-MM-yyyy"), tmpFileIni)
        End If

        '' -- Fch Expedicion
        Dim FchExpConversionObject As Date = Nothing
        If Date.TryParse(myDoc.FechaExpedicion, FchExpConversionObject) Then
            WritePrivateProfileString(AreaBuffer, "FechaExpedicion", FchExpConversionObject.ToString("dd-MM-yyyy"), tmpFileIni)
        End If

        WritePrivateProfileString(AreaBuffer, "CodigoPais", myDoc.CodigoPais, tmpFileIni)
        WritePrivateProfileString(AreaBuffer, "Nacion", myDoc.Nacion, tmpFileIni)
        WritePrivateProfileString(AreaBuffer, "LugarNacimiento", myDoc.LugarNacimiento, tmpFileIni)
        WritePrivateProfileString(AreaBuffer, "ProvinciaNacimiento", myDoc.ProvinciaNacimiento, tmpFileIni)

        '' -- Fch Nacimiento
        Dim pFchNacConversionObject As Date = Nothing
        If Date.TryParse(myDoc.FechaNacimiento, pFchNacConversionObject) Then
            WritePrivateProfileString(AreaBuffer, "FechaNacimiento", pFchNacConversionObject.ToString("dd-MM-yyyy"), tmpFileIni)
        End If

        ' The birth-date variable is reused; if this second parse fails, FechaNacimiento2 is
        ' simply not written.
        If Date.TryParse(myDoc.FechaNacimientoCaraA, pFchNacConversionObject) Then
            WritePrivateProfileString(AreaBuffer, "FechaNacimiento2", pFchNacConversionObject.ToString("dd-MM-yyyy"), tmpFileIni)
        End If


        WritePrivateProfileString(AreaBuffer, "padres", myDoc.NombrePadres, tmpFileIni)

        ' Masculino is written as V and Femenino as M; any other value leaves the sexo key out.
        Select Case myDoc.Sexo
            Case ntnSexo.Masculino
                WritePrivateProfileString(AreaBuffer, "sexo", "V", tmpFileIni)
            Case ntnSexo.Femenino
                WritePrivateProfileString(AreaBuffer, "sexo", "M", tmpFileIni)
        End Select

        WritePrivateProfileString(AreaBuffer, "Calle", myDoc.Domicilio, tmpFileIni)
        WritePrivateProfileString(AreaBuffer, "Municipio", myDoc.Localidad, tmpFileIni)
        WritePrivateProfileString(AreaBuffer, "prov", myDoc.Provincia, tmpFileIni)

        SimpleLog.Log("Archivo ini creado en ruta temporal " & tmpFileIni, False)

        ' The destination lies in the data folder, which fills _DirDatos from DirImagenes when
        ' empty; structured example: <DirDatos>\8Z\1\12345678Z\12345678Z.ini.
        Dim realPathFileIni = GetIniFilePath(myDoc.NumeroDocumento)
        Dim directory = Path.GetDirectoryName(realPathFileIni)

        CrearDirectorios(directory)

        ' If the destination is absent, the temp file is moved. If it exists and the mode is
        ' Sobrescribir or Borrar, the temp file is copied over it and deleted. If it exists and
        ' the mode is Renombrar, the old INI is kept as "<number>.z.<timestamp>.ini" and the new
        ' one is moved in.
        If (Not File.Exists(realPathFileIni)) Then
            SimpleLog.Log("Moviendo archivo temporal a destino", False)
            SimpleLog.Log(tmpFileIni & " -> " & realPathFileIni, False)
            ' File.Move needs the destination absent, which this branch has just checked.
            File.Move(tmpFileIni, realPathFileIni)
            SimpleLog.Log("Archivo movido", False)
        Else

            If (ComportamientoSiExisteImagen = ComportamientoExisteImagen.Sobrescribir OrElse ComportamientoSiExisteImagen = ComportamientoExisteImagen.Borrar) Then
                SimpleLog.Log("Copiando archivo temporal a destino con Overwrite = True", False)
                SimpleLog.Log(tmpFileIni & " -> " & realPathFileIni, False)
                File.Copy(tmpFileIni, realPathFileIni, True)
                SimpleLog.Log("Archivo copiado", False)
                SimpleLog.Log("Borrando archivo temporal " & tmpFileIni, False)
                File.Delete(tmpFileIni)
                SimpleLog.Log("Archivo temporal borrado", False)
            Else

                Dim strFechaComponenteNombre As String = Now.ToString("yyyy-MM-dd.HH-mm-ss")
                Dim rename As String = Path.GetFileNameWithoutExtension(realPathFileIni) & ".z." & strFechaComponenteNombre & Path.GetExtension(realPathFileIni)

                Dim newSecureFile As String = Path.Combine(directory, rename)

                SimpleLog.Log("Renombrando archivo ini anterior ...", False)
                SimpleLog.Log(realPathFileIni & " -> " & newSecureFile, False)
                File.Move(realPathFileIni, newSecureFile)
                SimpleLog.Log("Archivo ini anterior renombrado", False)

                SimpleLog.Log("Moviendo archivo temporal a destino", False)
                SimpleLog.Log(tmpFileIni & " -> " & realPathFileIni, False)
                File.Move(tmpFileIni, realPathFileIni)
                SimpleLog.Log("Archivo movido", False)
            End If
        End If

        SimpleLog.Log("'GenerarIni' terminó correctamente", False)

    End Sub

#End Region

    ''' <summary>
    ''' Returns through the ByRef arguments the repository paths both faces of this document would
    ''' have, only when the front path is set; otherwise both arguments stay as passed. Names use a
    ''' fixed .jpg in either mode, e.g. 12345678Z1.jpg and 12345678Z2.jpg in structured mode.
    ''' </summary>
    Sub PathImagenes(ByVal Mydoc As ntnDocumentoIdentidad, ByRef Anverso As String, ByRef Reverso As String)
        Dim pInfoAnverso As System.Reflection.PropertyInfo = Mydoc.GetType().GetProperty("RutaImagenAnverso")
        Dim pInfoReverso As System.Reflection.PropertyInfo = Mydoc.GetType().GetProperty("RutaImagenReverso")

        Dim _PathAnverso As String = pInfoAnverso.GetValue(Mydoc, Nothing)

        If Not String.IsNullOrEmpty(_PathAnverso) Then

            Dim _nameAnverso As String = Mydoc.NumeroDocumento & _ColetillaAnverso & ".jpg"
            Dim _nameReverso As String = Mydoc.NumeroDocumento & _ColetillaReverso & ".jpg"

            Dim _path = Me.GetPathDocumentoIdentidad(Mydoc.NumeroDocumento)

            Anverso = Path.Combine(_path, _nameAnverso)
            Reverso = Path.Combine(_path, _nameReverso)

        End If
    End Sub

    ''' <summary>
    ''' Deletes whatever files the two path properties name at call time; Nothing or missing paths
    ''' are skipped. Once a document's paths name repository files, this removes the stored images.
    ''' </summary>
    Sub BorrarImagenesOrigen(ByVal Mydoc As ntnDocumentoIdentidad)
        If Not IsNothing(Mydoc.RutaImagenAnverso) AndAlso System.IO.File.Exists(Mydoc.RutaImagenAnverso) Then
            System.IO.File.Delete(Mydoc.RutaImagenAnverso)
        End If
        If Not IsNothing(Mydoc.RutaImagenReverso) AndAlso System.IO.File.Exists(Mydoc.RutaImagenReverso) Then
            System.IO.File.Delete(Mydoc.RutaImagenReverso)
        End If
    End Sub

    ''' <summary>
    ''' Creates missing ancestors first by recursing on the parent, then the folder itself; an
    ''' existing folder is left as it is.
    ''' </summary>
    Sub CrearDirectorios(ByVal strDirectoryPath As String)
        If Not Directory.Exists(strDirectoryPath) Then
            Dim parentDirectory = Path.GetDirectoryName(strDirectoryPath)
            If Not Directory.Exists(parentDirectory) Then
                CrearDirectorios(parentDirectory)
            End If
            Directory.CreateDirectory(strDirectoryPath)
        End If
    End Sub

    ''' <summary>
    ''' Tells GuardarImagenesEstandar and GenerarIni what to do with files already at the
    ''' destination: Sobrescribir copies over them, Renombrar moves them aside with a timestamp.
    ''' </summary>
    Public Enum ComportamientoExisteImagen
        Sobrescribir
        Renombrar
        ''' <summary>
        ''' The document's images already in the repository, front and back, are deleted before the
        ''' new ones are stored, so no face of the old document stays beside the new one.
        ''' </summary>
        Borrar
        ''' <summary>
        ''' Other names the main program uses, each with the value of the behaviour it names.
        ''' </summary>
        Sobreescribir = Sobrescribir
        OverWrite = Sobrescribir
        Rename = Renombrar
    End Enum

    ''' <summary>
    ''' Values run from 0 for DNI to 8 for DniElectronico; these numbers are what GenerarIni writes
    ''' as DniTipoCodigo.
    ''' </summary>
    Private Enum EscanIdentidadTipoDniEnum
        DNI
        DniAntiguo
        PermisoResidencia
        Pasaporte
        NIE
        PermisoConducir
        TarjetaCredito
        Otros
        DniElectronico
    End Enum

#End Region

    ''' <summary>
    ''' The ANSI entry point converts every string to the system code page, so characters outside it
    ''' may be replaced. The strings are passed in only (LPStr): Mono cannot pass Nothing as a VB
    ''' by-reference string, and Nothing is how a key is deleted.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Loads a document from &lt;data folder&gt;\&lt;number&gt;.xml, using the number as given,
    ''' without the cleaning ExisteObtenDI applies. A missing file shows a message box and returns
    ''' Nothing; an exception is shown, logged and also returns Nothing.
    ''' </summary>
    Public Function ObtenerObjetoDocumentoIdentiad(ByVal strNumeroDocumento As String) As ntnDocumentoIdentidad

        Dim docIdentidad As New ntnDocumentoIdentidad()

        Try
            Dim strFileName As String = strNumeroDocumento & ".xml"
            Dim strPathXml As String = Path.Combine(GetPathDatosDocumentoIdentidad(strNumeroDocumento), strFileName)

            If Not File.Exists(strPathXml) Then
                System.Windows.Forms.MessageBox.Show("No se ha podido localizar el archivo de datos XML. Ruta esperada: " & strPathXml)
                Return Nothing
            End If

            SimpleLog.Log("Deserializando " & strPathXml & " ...", False)
            docIdentidad.DeserializarDesdeXML(strPathXml)
            SimpleLog.Log("Deserializado con éxito " & strPathXml, False)

        Catch ex As Exception
            MsgBox(ex.ToString())
            SimpleLog.Log(ex.Message, False)
            SimpleLog.Log(ex.ToString(), False)
            docIdentidad = Nothing
        End Try

        Return docIdentidad

    End Function

    ''' <summary>
    ''' Returns whatever the last ExisteObtenDI or GetRepositorioDesdeImagen left, which may be
    ''' empty.
    ''' </summary>
    Public Function GetPathAnversoIdentidad() As String

        Return Me.RutaImagenAnverso
    End Function

    ''' <summary>
    ''' Returns the back path left by the last lookup, empty when that lookup found no back.
    ''' </summary>
    Public Function GetPathAnversoReverso() As String

        Return Me.RutaImagenoReverso
    End Function

    ''' <summary>
    ''' Structured example: &lt;DirDatos&gt;\8Z\1\12345678Z\12345678Z.xml; in flat mode the file
    ''' sits directly in the data folder.
    ''' </summary>
    Function GetXmlFilePath(ByVal numeroDocumento As String) As String
        Return Path.Combine(GetPathDatosDocumentoIdentidad(numeroDocumento), numeroDocumento & ".xml")
    End Function

    ''' <summary>
    ''' Same folder as the XML, so both data files of a document sit side by side.
    ''' </summary>
    Function GetIniFilePath(ByVal numeroDocumento As String) As String
        Return Path.Combine(GetPathDatosDocumentoIdentidad(numeroDocumento), numeroDocumento & ".ini")
    End Function

    ''' <summary>
    ''' Same fallback as GetPathDatosDocumentoIdentidad, without the document subpath; it returns an
    ''' empty string when both folders are unset.
    ''' </summary>
    Function GetDatosDirPath() As String
        If String.IsNullOrEmpty(_DirDatos) Then
            If String.IsNullOrEmpty(_DirImagenes) Then
                Return String.Empty
            Else
                _DirDatos = _DirImagenes
            End If
        End If

        Return _DirDatos
    End Function
End Class
