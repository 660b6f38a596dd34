''' <summary>
''' Contiene datos adicionales de los paises deseados
''' </summary>
<System.Runtime.InteropServices.Guid("8A8B9E5C-E1C6-40A4-9A9B-79A18960DC64")>
Public Class DiccionarioInformacionPaises
    Implements IDiccionarioInformacionPaises

    ''' <summary>
    ''' Path checked at construction, used by AutoLoad for reading and by Guardar for writing. It
    ''' stays empty after the parameterless constructor, so AutoLoad then throws
    ''' FileNotFoundException.
    ''' </summary>
    Private Property _MiRutaDeCarga As String = String.Empty
    ''' <summary>
    ''' Reads and writes the whole object as XML, so InfoPaises is what reaches the file.
    ''' </summary>
    Private Property _Serializer As New Utilidades.Serializer
    ''' <summary>
    ''' Set only by a successful AutoLoad. While false, lookups and GuardarComo load first and
    ''' Guardar refuses. A failed load leaves it false, so the next call retries.
    ''' </summary>
    Private Property _EstoyCargado As Boolean = False

    ''' <summary>
    ''' Public and writable so the XML serializer can write and read it. AutoLoad replaces this list
    ''' with the one read from the file.
    ''' </summary>
    Public Property InfoPaises As New List(Of Pais)

    ''' <summary>
    ''' Needed by XML deserialization, which AutoLoad uses to build the temporary instance it reads
    ''' from the file.
    ''' </summary>
    <Obsolete("No llames a este constructor a mano.")>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only checks that the file exists. Its content is read lazily on first use.
    ''' </summary>
    Public Sub New(RutaDeCarga As String)
        If IO.File.Exists(RutaDeCarga) Then
            _MiRutaDeCarga = RutaDeCarga
        Else
            Throw New IO.FileNotFoundException("No se ha encontrado el archivo " & RutaDeCarga)
        End If

    End Sub

    ''' <summary>
    ''' Refuses to save before a load, so an unloaded empty list never overwrites the source file.
    ''' </summary>
    Public Overridable Sub Guardar() Implements IDiccionarioInformacionPaises.Guardar
        If Not _EstoyCargado Then Throw New InvalidOperationException("No hay ningún diccionario cargado")

        Me._Serializer.XMLSerialize(Of DiccionarioInformacionPaises)(_MiRutaDeCarga, Me)
    End Sub

    Public Overridable Sub GuardarComo(Path As String) Implements IDiccionarioInformacionPaises.GuardarComo
        If String.IsNullOrWhiteSpace(Path) Then Throw New NoNullAllowedException("Debe suministrar una ruta para guardar")
        ' AutoLoad replaces InfoPaises, so countries added straight to the list before any load
        ' are discarded here.
        If Not _EstoyCargado Then AutoLoad()
        Me._Serializer.XMLSerialize(Of DiccionarioInformacionPaises)(Path, Me)

    End Sub

    ''' <summary>
    ''' Works as an upsert keyed on an exact, case-sensitive Nombre. Calling it twice with the same
    ''' name and different Trigrama leaves one entry holding the second values. The change stays in
    ''' memory until Guardar or GuardarComo.
    ''' </summary>
    Public Sub CrearNuevoPais(NombrePais As String, Trigrama As String, Nacionalidad As String) Implements IDiccionarioInformacionPaises.CrearNuevoPais
        Dim elPaisTXT = NombrePais
        If Not _EstoyCargado Then AutoLoad()

        ' If several entries share a name, only the first is found and updated.
        Dim elPais As Pais = Me.InfoPaises.Where(Function(f) f.Nombre = elPaisTXT).FirstOrDefault

        If IsNothing(elPais) Then
            Dim nuevoPais As New Pais() With {
                .Nombre = elPaisTXT,
                .Trigrama = Trigrama,
                .Nacionalidad = Nacionalidad
            }
            Me.InfoPaises.Add(nuevoPais)
        Else
            elPais.Trigrama = Trigrama
            elPais.Nacionalidad = Nacionalidad
        End If

    End Sub

    ''' <summary>
    ''' Returns String.Empty when the name is absent, the same result as a country stored with an
    ''' empty Trigrama.
    ''' </summary>
    Public Function ObtenerTrigrama(NombrePais As String) As String Implements IDiccionarioInformacionPaises.ObtenerTrigrama
        Dim elPaisTXT = NombrePais
        If Not _EstoyCargado Then AutoLoad()

        Dim elPais As Pais = Me.InfoPaises.Where(Function(f) f.Nombre = elPaisTXT).FirstOrDefault
        If IsNothing(elPais) Then
            Return String.Empty
        Else
            Return elPais.Trigrama
        End If

    End Function

    Public Function ObtenerNacionalidad(NombrePais As String) As String Implements IDiccionarioInformacionPaises.ObtenerNacionalidad
        Dim elPaisTXT = NombrePais
        If Not _EstoyCargado Then AutoLoad()

        Dim elPais As Pais = Me.InfoPaises.Where(Function(f) f.Nombre = elPaisTXT).FirstOrDefault
        If IsNothing(elPais) Then
            Return String.Empty
        Else
            Return elPais.Nacionalidad
        End If

    End Function

    Public Function ObtenerNacionalidadDesdeTrigrama(Trigrama As String) As String Implements IDiccionarioInformacionPaises.ObtenerNacionalidadDesdeTrigrama
        Dim elTrigrama = Trigrama
        If Not _EstoyCargado Then AutoLoad()

        ' Matches the Trigrama exactly and takes the first entry that has it.
        Dim elPais As Pais = Me.InfoPaises.Where(Function(f) f.Trigrama = elTrigrama).FirstOrDefault
        If IsNothing(elPais) Then
            Return String.Empty
        Else
            Return elPais.Nacionalidad
        End If

    End Function


    ''' <summary>
    ''' Reverse lookup of ObtenerTrigrama. An unknown Trigrama gives String.Empty.
    ''' </summary>
    Public Function ObtenerNombrePais(Trigrama As String) As String Implements IDiccionarioInformacionPaises.ObtenerNombrePais
        Dim elTrigrama = Trigrama
        If Not _EstoyCargado Then AutoLoad()

        Dim elPais As Pais = Me.InfoPaises.Where(Function(f) f.Trigrama = elTrigrama).FirstOrDefault
        If IsNothing(elPais) Then
            Return String.Empty
        Else
            Return elPais.Nombre
        End If
    End Function

    Private Sub AutoLoad()
        If IO.File.Exists(_MiRutaDeCarga) Then
            Try
                ' Deserializes a whole separate instance and keeps only its country list.
                Dim Laux As DiccionarioInformacionPaises = Me._Serializer.XMLDeSerialize(Of DiccionarioInformacionPaises)(_MiRutaDeCarga)
                Me.InfoPaises = Laux.InfoPaises
                _EstoyCargado = True
            Catch ex As InvalidOperationException
                Throw New CargaDiccionarioException("Diccionarios: Ocurrió un problema al leer el fichero." &
                                                    "Puede que no tenga el formato correcto o que no tenga permisos en la carpeta" & Environment.NewLine &
                                                    ("Ruta de carga->" & _MiRutaDeCarga), ex, _MiRutaDeCarga)
            Catch ex As Exception
                Throw New IO.FileFormatException("Diccionarios: Ocurrió un problema al leer el fichero." &
                                                    "Puede que no tenga el formato correcto o que no tenga permisos en la carpeta" & Environment.NewLine &
                                                    ("Ruta de carga->" & _MiRutaDeCarga), ex)
            End Try
        Else
            Throw New IO.FileNotFoundException("No se ha encontrado el archivo " & _MiRutaDeCarga)
        End If
    End Sub

    ''' <summary>
    ''' Reloads even when already loaded, discarding unsaved changes made through CrearNuevoPais.
    ''' </summary>
    Public Sub ForzarCarga() Implements IDiccionarioInformacionPaises.ForzarCarga
        AutoLoad()
    End Sub

    ''' <summary>
    ''' Hands out the live list without loading, so it may be empty before the first lookup. Edits
    ''' made through it are seen by lookups and saved.
    ''' </summary>
    Public Function ObtenerListaPaises() As List(Of Pais) Implements IDiccionarioInformacionPaises.ObtenerListaPaises
        Return Me.InfoPaises
    End Function

    ''' <summary>
    ''' Copy taken at call time, also without triggering a load.
    ''' </summary>
    Public Function ObtenerArrayPaises() As IPais() Implements IDiccionarioInformacionPaises.ObtenerArrayPaises
        Return Me.InfoPaises.ToArray()
    End Function

End Class
