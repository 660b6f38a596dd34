' Keeps an in-memory tree of named sections, each holding keyed string values, and moves it to and
' from an XML file. Callers build or change the tree with CrearNuevaSeccionDeConfiguración and
' AnadirNuevoValorDeConfiguracion, and query it through the Leer and Existe methods. Every lookup
' is an exact match on Nombre or Clave. GuardarAArchivo writes this whole object through the
' private serializer. CargarDesdeArchivo reads a file back and takes its name, description and
' section list, replacing the current state.
Imports System.Xml.Serialization
Imports Lorvivex.DigiIdentidad.Core.Utilidades
Imports System.Data
Imports System.IO


Namespace Configuracion

''' <summary>
''' Clase de configuracion del sistema. Carga desde archivo, guarda a archivo, etc
''' </summary>
Public Class SistemaDeConfiguracion
    Implements ISistemaDeConfiguracion

    Public Sub New()
    End Sub

#Region "Propiedades"

    ''' <summary>
    ''' Nombre de la aplicación a la que pertenece la configuración
    ''' </summary>
    Public Property NombreDeAplicacion() As String Implements ISistemaDeConfiguracion.NombreDeAplicacion

    ''' <summary>
    ''' Descripcion del contenido de la configuración
    ''' </summary>
    Public Property Descripción() As String Implements ISistemaDeConfiguracion.Descripción

    ''' <summary>
    ''' Both the XML file and every lookup work on this list. The create methods keep names unique,
    ''' but a loaded file is not checked, so a duplicate name makes SingleOrDefault throw
    ''' InvalidOperationException in the lookups below.
    ''' </summary>
    Public Property Secciones() As List(Of SeccionDeConfiguracion) = New List(Of SeccionDeConfiguracion)

    ''' <summary>
    ''' Each instance gets its own serializer when it is built, and only GuardarAArchivo and
    ''' CargarDesdeArchivo use it.
    ''' </summary>
    Private Shadows Property serializador() As ISerializer = New Utilidades.Serializer

#End Region
#Region "Métodos"


    ''' <summary>
    ''' Returns the stored section object itself, so changes made through the result change this
    ''' configuration directly.
    ''' </summary>
    Public Function LeerSeccionDeConfiguracion(ByVal NombreSeccion As String) As ISeccionDeConfiguracion Implements ISistemaDeConfiguracion.LeerSeccionDeConfiguracion
        If String.IsNullOrEmpty(NombreSeccion) Then

            Throw New ArgumentNullException("Debe especificar el nombre de una sección")

        End If

        Dim sección As SeccionDeConfiguracion

        sección = Secciones.Where(Function(s) s.Nombre = NombreSeccion).SingleOrDefault()

        If IsNothing(sección) Then

            Throw New ObjectNotFoundException("Sección " + NombreSeccion + " no encontrada")

        Else

            Return sección

        End If
    End Function

    Public Function LeerValorDeConfiguracion(ByVal NombreSeccion As String, ByVal ClaveDelValor As String) As IValorDeConfiguracion Implements ISistemaDeConfiguracion.LeerValorDeConfiguracion

        If String.IsNullOrEmpty(ClaveDelValor) Then

            Throw New ArgumentNullException("Debe especificar la clave del valor que quiere leer")

        End If

        Dim Valor As ValorDeConfiguracion

        ' The section lookup is done by LeerSeccionDeConfiguracion. An empty section name or a
        ' missing section therefore raises that method's exception before any key is searched.
        Valor = CType(LeerSeccionDeConfiguracion(NombreSeccion), SeccionDeConfiguracion).Valores.Where(Function(v) v.Clave = ClaveDelValor).SingleOrDefault()

        If IsNothing(Valor) Then

            Throw New ObjectNotFoundException("Valor de Configuración " + NombreSeccion + " no encontrado")

        Else

            Return Valor

        End If

    End Function

    Public Function ExisteSeccionDeConfiguracion(ByVal NombreSeccion As String) As Boolean Implements ISistemaDeConfiguracion.ExisteSeccionDeConfiguracion
        If String.IsNullOrEmpty(NombreSeccion) Then

            Throw New ArgumentNullException("Debe especificar el nombre de una sección")

        End If

        Dim Sección As SeccionDeConfiguracion

        ' A missing section gives False, but an empty name still throws instead of returning
        ' False.
        Sección = Secciones.Where(Function(s) s.Nombre = NombreSeccion).SingleOrDefault()

        Return Not IsNothing(Sección)
    End Function

    Public Function ExisteValorDeConfiguracion(ByVal NombreSeccion As String, ByVal ClaveDelValor As String) As Boolean Implements ISistemaDeConfiguracion.ExisteValorDeConfiguracion
        If String.IsNullOrEmpty(NombreSeccion) Or String.IsNullOrEmpty(ClaveDelValor) Then
            Throw New ArgumentNullException("El nombre de la sección y la clave del valor son obligatorios")

        End If

        Dim Seccion As SeccionDeConfiguracion
        Seccion = Secciones.Where(Function(s) s.Nombre = NombreSeccion).SingleOrDefault()

        ' A missing section counts as a missing value rather than an error, unlike
        ' LeerValorDeConfiguracion.
        If IsNothing(Seccion) Then
            Return False

        Else
            Return Not IsNothing(Seccion.Valores.Where(Function(v) v.Clave = ClaveDelValor).SingleOrDefault())
        End If

    End Function

    Public Sub CrearNuevaSeccionDeConfiguración(ByVal NombreSeccion As String, ByVal Descripción As String) Implements ISistemaDeConfiguracion.CrearNuevaSeccionDeConfiguración
        If String.IsNullOrEmpty(NombreSeccion) Or String.IsNullOrEmpty(Descripción) Then
            Throw New ArgumentNullException("El nombre de la sección y su descripción son obligatorios")

        End If

        ' The duplicate check runs before anything is added, so a rejected call leaves Secciones
        ' unchanged.
        If Secciones.Any(Function(seccion As SeccionDeConfiguracion) seccion.Nombre = NombreSeccion) Then
            Throw New DuplicateNameException("Ya existe una sección de configuración con ese nombre")
        Else
            Dim sección As New SeccionDeConfiguracion With {.Nombre = NombreSeccion, .Descripcion = Descripción}

            Secciones.Add(sección)
        End If

    End Sub

    Public Sub AnadirNuevoValorDeConfiguracion(ByVal NombreSeccion As String, ByVal Clave As String, ByVal Valor As String, ByVal Descripcion As String, ByVal DatosAdicionales As String) Implements ISistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion
        ' Valor is checked only for Nothing, so an empty string is accepted. Descripcion and
        ' DatosAdicionales are not checked and may be Nothing.
        If String.IsNullOrEmpty(NombreSeccion) Or String.IsNullOrEmpty(Clave) Or IsNothing(Valor) Then
            Throw New ArgumentNullException("El nombre de la sección, la clave y el valor son obligatorios")
        End If

        Dim Seccion As SeccionDeConfiguracion
        ' The section must already exist. If it does not, ObjectNotFoundException comes from
        ' LeerSeccionDeConfiguracion and nothing is added.
        Seccion = CType(LeerSeccionDeConfiguracion(NombreSeccion), SeccionDeConfiguracion)

        If Seccion.Valores.Any(Function(v) v.Clave = Clave) Then
            Throw New DuplicateNameException("Ya existe una valor con ese nombre en esa seccion")
        Else
            Dim Valorconfig As New ValorDeConfiguracion With {.Clave = Clave, .Valor = Valor, .Descripcion = Descripcion, .DatosAdicionales = DatosAdicionales}

            Seccion.Valores.Add(Valorconfig)
        End If

    End Sub

    Public Sub GuardarAArchivo(ByVal Path As String) Implements ISistemaDeConfiguracion.GuardarAArchivo
        If String.IsNullOrEmpty(Path) Then
            Throw New ArgumentNullException("Debe especificar el path del archivo de configuración")
        Else
            ' The whole object is written, including NombreDeAplicacion, the description and every
            ' section with its values.
            serializador.XMLSerialize(Of SistemaDeConfiguracion)(Path, Me)
        End If
    End Sub

    Public Sub CargarDesdeArchivo(ByVal Path As String) Implements ISistemaDeConfiguracion.CargarDesdeArchivo
        If String.IsNullOrEmpty(Path) Then
            Throw New ArgumentNullException("Debe especificar el path del archivo de configuración")

        ElseIf Not File.Exists(Path) Then
            Throw New FileNotFoundException("El archivo que intenta cargar no existe")

        Else

            Dim sc As SistemaDeConfiguracion

            ' The file becomes a separate instance, and only its three public fields are copied
            ' onto this one.
            sc = serializador.XMLDeSerialize(Of SistemaDeConfiguracion)(Path)

            Me.NombreDeAplicacion = sc.NombreDeAplicacion
            Me.Descripción = sc.Descripción
            ' The list reference is replaced, not merged. Sections added before loading are lost,
            ' and section objects already handed out are no longer part of this configuration.
            Me.Secciones = sc.Secciones

        End If
    End Sub

#End Region

End Class
End Namespace
