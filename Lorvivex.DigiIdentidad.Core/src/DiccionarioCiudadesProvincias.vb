' An XML-backed list of city–province pairs, loaded lazily from a file that must already exist
' when the object is constructed. Lookups and edits call AutoLoad when _EstoyCargado is False.
' AutoLoad swaps in the deserialized list and marks the object loaded only if reading succeeds.
' Guardar saves back to the construction path and needs a prior load; GuardarComo loads first if
' needed and can write to any other path.
Imports Lorvivex.DigiIdentidad.Core.Utilidades
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization

<Serializable, Guid("372C6252-0E96-4DC6-81A4-58A68CD89B9B")>
Public Class DiccionarioCiudadesProvincias
    Implements IDiccionarioCiudadesProvincias

    <XmlArrayItem("CP")>
    Public Property CiudadesProvincias As New List(Of CiudadProvincia) Implements IDiccionarioCiudadesProvincias.CiudadesProvincias

#Region "Privados"
    Private Property _MiRutaDeCarga As String = String.Empty
    Private Property _Serializer As New Serializer
    Private Property _EstoyCargado As Boolean = False

    <Obsolete("No llames a este constructor a mano.")>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Checks that the file exists up front; it can still disappear before the first lazy load,
    ''' which then throws the same exception.
    ''' </summary>
    Public Sub New(ByVal RutaDeCarga As String)
        If (IO.File.Exists(RutaDeCarga) = True) Then
            Me._MiRutaDeCarga = RutaDeCarga
        Else
            Throw New IO.FileNotFoundException("No se ha encontrado el archivo " & RutaDeCarga)
        End If
    End Sub

#End Region

#Region "Preparados para el Hot Dog... CoM+"

    ''' <summary>
    ''' Needs a prior load, so a fresh instance must call ForzarCarga or another lookup before
    ''' saving.
    ''' </summary>
    Public Overridable Sub Guardar() Implements IDiccionarioCiudadesProvincias.Guardar
        If _EstoyCargado = False Then
            Throw New InvalidOperationException("No hay ningún diccionario cargado")
        End If
        Me._Serializer.XMLSerialize(Of DiccionarioCiudadesProvincias)(Me._MiRutaDeCarga, Me)
    End Sub
    ''' <summary>
    ''' Acts as an upsert: an existing city has its province overwritten, otherwise a new pair is
    ''' appended; if names repeat, only the first match is updated.
    ''' </summary>
    Public Sub CrearNuevaCiudadProvincia(ByVal NombreCiudad As String, ByVal NombreProvincia As String) Implements IDiccionarioCiudadesProvincias.CrearNuevaCiudadProvincia
        If _EstoyCargado = False Then
            Me.AutoLoad()
        End If

        Dim CiudadExistente As CiudadProvincia = CiudadesProvincias.Where(Function(x) x.Nombre = NombreCiudad).FirstOrDefault
        If IsNothing(CiudadExistente) Then
            CiudadExistente = New CiudadProvincia With {
                .Nombre = NombreCiudad,
                .Provincia = NombreProvincia
            }
            CiudadesProvincias.Add(CiudadExistente)
        Else
            CiudadExistente.Provincia = NombreProvincia
        End If

        Return
    End Sub
    ''' <summary>
    ''' Example: with only {Nombre "X", Provincia "Y"} loaded, "X" gives "Y" and any other name
    ''' gives an empty string.
    ''' </summary>
    Public Function ObtenerProvincia(ByVal NombreCiudad As String) As String Implements IDiccionarioCiudadesProvincias.ObtenerProvincia
        If _EstoyCargado = False Then
            Me.AutoLoad()
        End If

        Dim CiudadProvincia As CiudadProvincia

        CiudadProvincia = CiudadesProvincias.Where(Function(x) x.Nombre = NombreCiudad).FirstOrDefault()

        If IsNothing(CiudadProvincia) Then
            ObtenerProvincia = String.Empty
        Else
            ObtenerProvincia = CiudadProvincia.Provincia
        End If

    End Function
    ''' <summary>
    ''' Derived from the province text, so a city stored with a null or empty province reports False
    ''' even though it is in the list.
    ''' </summary>
    Public Function ExisteCiudad(ByVal NombreCiudad As String) As Boolean Implements IDiccionarioCiudadesProvincias.ExisteCiudad
        Return Not String.IsNullOrEmpty(ObtenerProvincia(NombreCiudad))
    End Function

    ''' <summary>
    ''' Names come back in list order, unsorted, and an unknown province yields an empty list.
    ''' </summary>
    Public Function ObtenerCiudades(ByVal Provincia As String) As List(Of String) Implements IDiccionarioCiudadesProvincias.ObtenerCiudades
        If _EstoyCargado = False Then
            Me.AutoLoad()
        End If
        Return (From CP As CiudadProvincia
                In Me.CiudadesProvincias
                Where CP.Provincia = Provincia Select CP.Nombre).ToList()
    End Function

    ''' <summary>
    ''' Always rereads the file, dropping in-memory changes that have not been saved.
    ''' </summary>
    Public Sub ForzarCarga() Implements IDiccionarioCiudadesProvincias.ForzarCarga
        Me.AutoLoad()
    End Sub
#Region "No necesarias en lo CoM+"
    Private Sub AutoLoad()
        'Cargar fichero
        If (IO.File.Exists(_MiRutaDeCarga) = True) Then
            Try
                Dim dic As DiccionarioCiudadesProvincias

                dic = Me._Serializer.XMLDeSerialize(Of DiccionarioCiudadesProvincias)(_MiRutaDeCarga)
                Me.CiudadesProvincias = dic.CiudadesProvincias

                _EstoyCargado = True
            Catch ex As InvalidOperationException

                ' Deserialization errors that surface as InvalidOperationException become a
                ' CargaDiccionarioException carrying the path; other failures become a
                ' FileFormatException.
                Throw New CargaDiccionarioException("Diccionarios: Ocurrió un problema al leer el fichero." &
                                                        "Puede que no tenga el formato correcto o que no tenga permisos en la carpeta" & System.Environment.NewLine &
                                                        "Ruta de carga->" & _MiRutaDeCarga, ex, _MiRutaDeCarga)
            Catch ex As Exception
                Throw New IO.FileFormatException("Diccionarios: Ocurrió un problema al leer el fichero." &
                                                        "Puede que no tenga el formato correcto o que no tenga permisos en la carpeta" & System.Environment.NewLine &
                                                        "Ruta de carga->" & _MiRutaDeCarga, ex)
            End Try
        Else
            Throw New IO.FileNotFoundException("No se ha encontrado el archivo " & _MiRutaDeCarga)
        End If
    End Sub

    ''' <summary>
    ''' The load path stays unchanged, so a later Guardar writes to the construction path, not to
    ''' Path.
    ''' </summary>
    Public Sub GuardarComo(ByVal Path As String) Implements IDiccionarioCiudadesProvincias.GuardarComo

        If String.IsNullOrWhiteSpace(Path) Then
            Throw New NoNullAllowedException("Debe suministrar una ruta para guardar")
        End If

        If Not Me._EstoyCargado Then
            Me.AutoLoad()
        End If

        Me._Serializer.XMLSerialize(Of DiccionarioCiudadesProvincias)(Path, Me)

    End Sub

    ''' <summary>
    ''' Returns the live list without loading; edits made through the dictionary show through it
    ''' until a load replaces the list with a new one.
    ''' </summary>
    Public Function ObtenerListaCiudadesProvincias() As IEnumerable(Of ICiudadProvincia) Implements IDiccionarioCiudadesProvincias.ObtenerListaCiudadesProvincias
        Return Me.CiudadesProvincias
    End Function

    ''' <summary>
    ''' Also skips loading, but copies the current entries into a new array that later edits do not
    ''' affect.
    ''' </summary>
    Public Function ObtenerArrayCiudadesProvincias() As ICiudadProvincia() Implements IDiccionarioCiudadesProvincias.ObtenerArrayCiudadesProvincias
        Return Me.CiudadesProvincias.ToArray()
    End Function


#End Region

#End Region


End Class
