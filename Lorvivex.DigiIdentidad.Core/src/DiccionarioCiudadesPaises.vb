' An XML-backed list of city–country pairs that loads lazily from the path given at construction.
' Each reading or editing method first calls AutoLoad if nothing has loaded yet. AutoLoad replaces
' the list with the one read from file and sets _EstoyCargado only on success. Edits stay in
' memory until Guardar writes them back to the load path or GuardarComo writes them elsewhere;
' Guardar refuses to run before a load has happened.
Imports Lorvivex.DigiIdentidad.Core.Utilidades
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization

<Serializable, Guid("8C4DFBAD-2801-459F-8BE8-A56DEEFCD2E9")>
Public Class DiccionarioCiudadesPaises
    Implements IDiccionarioCiudadesPaises

    ''' <summary>
    ''' Items are written as CP elements; the list is hidden from COM, and COM clients have
    ''' ObtenerArrayDeCiudades, which returns a plain array.
    ''' </summary>
    <XmlArrayItem("CP")>
    <ComVisible(False)>
    Public Property CiudadesPaises As New List(Of CiudadPais) Implements IDiccionarioCiudadesPaises.CiudadesPaises

#Region "Privados"
    Private Property _MiRutaDeCarga As String = String.Empty
    Private Property _Serializer As New Serializer
    ''' <summary>
    ''' Set only after a successful deserialize; a failed load leaves it False, so the next call
    ''' tries again.
    ''' </summary>
    Private Property _EstoyCargado As Boolean = False

    ''' <summary>
    ''' Public parameterless constructor for XML deserialization; an instance built this way has no
    ''' load path, so any load on it throws FileNotFoundException.
    ''' </summary>
    <Obsolete("No llames a este constructor a mano.")>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The path is stored without checking; a missing file surfaces as FileNotFoundException on
    ''' first use.
    ''' </summary>
    Public Sub New(ByVal RutaDeCarga As String)
        _MiRutaDeCarga = RutaDeCarga
    End Sub

#End Region

#Region "Preparados para el Hot Dog... CoM+"

    ''' <summary>
    ''' Throws until some method has loaded the file, so a new instance must read, edit or
    ''' ForzarCarga before it can save.
    ''' </summary>
    Public Sub Guardar() Implements IDiccionarioCiudadesPaises.Guardar
        If _EstoyCargado = False Then
            Throw New InvalidOperationException("No hay ningún diccionario cargado")
        End If
        Me._Serializer.XMLSerialize(Of DiccionarioCiudadesPaises)(Me._MiRutaDeCarga, Me)
    End Sub
    ''' <summary>
    ''' Removes only the first entry whose city matches; a city that is not present is ignored
    ''' silently.
    ''' </summary>
    Public Overridable Sub EliminarClave(ByVal Ciudad As String) Implements IDiccionarioCiudadesPaises.EliminarClave
        If _EstoyCargado = False Then
            Me.AutoLoad()
        End If
        If Me.ExisteCiudad(Ciudad) Then
            Dim CiudadPais As CiudadPais = Me.CiudadesPaises.Where(Function(u) u.Ciudad = Ciudad).FirstOrDefault()
            If Not IsNothing(CiudadPais) Then
                Me.CiudadesPaises.Remove(CiudadPais)
            End If
        End If
    End Sub
    Public Overridable Function ExisteCiudad(ByVal Ciudad As String) As Boolean Implements IDiccionarioCiudadesPaises.ExisteCiudad
        If _EstoyCargado = False Then
            Me.AutoLoad()
        End If
        Return Me.CiudadesPaises.Any(Function(u) u.Ciudad = Ciudad)
    End Function
    ''' <summary>
    ''' Reloads even when already loaded, which discards any unsaved in-memory edits.
    ''' </summary>
    Public Overridable Sub ForzarCarga() Implements IDiccionarioCiudadesPaises.ForzarCarga
        Me.AutoLoad()
    End Sub

    ''' <summary>
    ''' The first match wins if the file holds duplicates; an unknown city yields an empty string,
    ''' not an exception.
    ''' </summary>
    Public Overridable Function ObtenerPais(ByVal Ciudad As String) As String Implements IDiccionarioCiudadesPaises.ObtenerPais
        If _EstoyCargado = False Then
            Me.AutoLoad()
        End If

        Dim CiudadPais As CiudadPais
        CiudadPais = (From cp As CiudadPais
                In Me.CiudadesPaises
                Where cp.Ciudad = Ciudad).FirstOrDefault
        If Not IsNothing(CiudadPais) Then
            ObtenerPais = CiudadPais.Pais
        Else
            ObtenerPais = String.Empty
        End If
    End Function
    <ComVisible(False)>
    Public Overridable Function ObtenerListaDeCiudades() As ICollection(Of String) Implements IDiccionarioCiudadesPaises.ObtenerListaDeCiudades
        If _EstoyCargado = False Then
            Me.AutoLoad()
        End If

        ' A new list, so sorting or changing it leaves CiudadesPaises untouched.
        Dim listaciudades As List(Of String)
        listaciudades = (From cp As CiudadPais
                       In Me.CiudadesPaises Select cp.Ciudad).ToList()

        listaciudades.Sort()

        Return listaciudades
    End Function
    Public Overridable Function ObtenerArrayDeCiudades() As String() Implements IDiccionarioCiudadesPaises.ObtenerArrayDeCiudades
        Return Me.ObtenerListaDeCiudades().ToArray()
    End Function
    Public Overridable Sub CrearNuevaCiudad(ByVal Ciudad As String, ByVal Pais As String) Implements IDiccionarioCiudadesPaises.CrearNuevaCiudad
        If _EstoyCargado = False Then
            Me.AutoLoad()
        End If

        ' Duplicate city names are rejected; the new pair exists only in memory until Guardar or
        ' GuardarComo.
        If Me.ExisteCiudad(Ciudad) Then
            Throw New ArgumentException("Esa Ciudad ya existe")
        End If
        Dim CiudadPais As New CiudadPais With {.Ciudad = Ciudad, .Pais = Pais}

        Me.CiudadesPaises.Add(CiudadPais)

    End Sub

#Region "No necesarios"
    Private Sub AutoLoad()
        'Cargar fichero
        If (IO.File.Exists(_MiRutaDeCarga) = True) Then
            Try
                Dim dic As DiccionarioCiudadesPaises

                dic = Me._Serializer.XMLDeSerialize(Of DiccionarioCiudadesPaises)(_MiRutaDeCarga)
                Me.CiudadesPaises = dic.CiudadesPaises

                _EstoyCargado = True
            Catch ex As InvalidOperationException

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
    ''' Writes to Path without changing the load path, so a later Guardar still targets the original
    ''' file.
    ''' </summary>
    Public Sub GuardarComo(ByVal Path As String) Implements IDiccionarioCiudadesPaises.GuardarComo

        If String.IsNullOrWhiteSpace(Path) Then
            Throw New NoNullAllowedException("Debe suministrar una ruta para guardar")
        End If

        If Not Me._EstoyCargado Then
            Me.AutoLoad()
        End If

        Me._Serializer.XMLSerialize(Of DiccionarioCiudadesPaises)(Path, Me)

    End Sub
#End Region
#End Region

End Class
