' Holds the configuration as an in-memory list of named sections, each with its own keyed values,
' and writes or reads the whole tree as XML through the serializer. Lookups return the stored
' objects themselves, so a caller that changes a value's Valor changes this tree, and the next
' GuardarAArchivo persists it. The create methods refuse duplicate names, which keeps section
' names unique, and keys unique within a section, for entries added through them. A new instance
' has no sections until CargarDesdeArchivo runs.
Imports System.IO
Imports Lorvivex.DigiIdentidad.AgenteActualizacion.Utilidades

Namespace Configuracion
Public Class SistemaDeConfiguracion
    Implements ISistemaDeConfiguracion
    Public Property NombreDeAplicacion As String Implements ISistemaDeConfiguracion.NombreDeAplicacion
    Public Property Descripción As String Implements ISistemaDeConfiguracion.Descripción
    ''' <summary>
    ''' CargarDesdeArchivo replaces the whole list, so a reference to the old list taken before a
    ''' load no longer reflects the configuration.
    ''' </summary>
    Public Property Secciones As New List(Of SeccionDeConfiguracion)
    Private Property serializador As ISerializer = New Serializer
    Public Function LeerSeccionDeConfiguracion(NombreSeccion As String) As ISeccionDeConfiguracion Implements ISistemaDeConfiguracion.LeerSeccionDeConfiguracion
        If String.IsNullOrEmpty(NombreSeccion) Then Throw New ArgumentNullException("Debe especificar el nombre de una sección")
        ' SingleOrDefault gives Nothing when the section is absent, but throws
        ' InvalidOperationException if a loaded file holds two sections with this name.
        Dim sec As SeccionDeConfiguracion = Secciones.Where(Function(s) s.Nombre = NombreSeccion).SingleOrDefault
        If IsNothing(sec) Then
            Throw New ObjectNotFoundException("Sección " & NombreSeccion & " no encontrada")
        End If
        Return sec
    End Function

    Public Function LeerValorDeConfiguracion(NombreSeccion As String, ClaveDelValor As String) As IValorDeConfiguracion Implements ISistemaDeConfiguracion.LeerValorDeConfiguracion
        If String.IsNullOrEmpty(ClaveDelValor) Then Throw New ArgumentNullException("Debe especificar la clave del valor que quiere leer")
        ' The section lookup throws first when the section is missing, so a missing section and a
        ' missing key raise the same exception type from different places.
        Dim val As ValorDeConfiguracion = CType(LeerSeccionDeConfiguracion(NombreSeccion), SeccionDeConfiguracion).Valores.Where(Function(v) v.Clave = ClaveDelValor).SingleOrDefault
        If IsNothing(val) Then Throw New ObjectNotFoundException("Valor de Configuración " & NombreSeccion & " no encontrado")
        Return val
    End Function

    Public Function ExisteSeccionDeConfiguracion(NombreSeccion As String) As Boolean Implements ISistemaDeConfiguracion.ExisteSeccionDeConfiguracion
        If String.IsNullOrEmpty(NombreSeccion) Then Throw New ArgumentNullException("Debe especificar el nombre de una sección")
        Return Not IsNothing(Secciones.Where(Function(s) s.Nombre = NombreSeccion).SingleOrDefault)
    End Function

    Public Function ExisteValorDeConfiguracion(NombreSeccion As String, ClaveDelValor As String) As Boolean Implements ISistemaDeConfiguracion.ExisteValorDeConfiguracion
        If String.IsNullOrEmpty(NombreSeccion) Or String.IsNullOrEmpty(ClaveDelValor) Then Throw New ArgumentNullException("El nombre de la sección y la clave del valor son obligatorios")
        Dim secc As SeccionDeConfiguracion = Secciones.Where(Function(s) s.Nombre = NombreSeccion).SingleOrDefault
        ' Unlike the read methods, this reports a missing section as False instead of throwing.
        If IsNothing(secc) Then
            Return False
        Else
            Return Not IsNothing(secc.Valores.Where(Function(v) v.Clave = ClaveDelValor).SingleOrDefault)
        End If
    End Function

    Public Sub CrearNuevaSeccionDeConfiguración(NombreSeccion As String, Descripción As String) Implements ISistemaDeConfiguracion.CrearNuevaSeccionDeConfiguración
        ' A section needs a description, while a value accepts an empty one.
        If String.IsNullOrEmpty(NombreSeccion) Or String.IsNullOrEmpty(Descripción) Then Throw New ArgumentNullException("El nombre de la sección y su descripción son obligatorios")
        If Secciones.Any(Function(seccion) seccion.Nombre = NombreSeccion) Then Throw New DuplicateNameException("Ya existe una sección de configuración con ese nombre")
        Dim sec As New SeccionDeConfiguracion With {.Nombre = NombreSeccion, .Descripcion = Descripción}
        Secciones.Add(sec)
    End Sub

    Public Sub AnadirNuevoValorDeConfiguracion(NombreSeccion As String, Clave As String, Valor As String, Descripcion As String, DatosAdicionales As String) Implements ISistemaDeConfiguracion.AnadirNuevoValorDeConfiguracion
        ' Only the section, key and value must be non-empty; Descripcion and DatosAdicionales may
        ' be empty or Nothing. A missing section throws from LeerSeccionDeConfiguracion.
        If String.IsNullOrEmpty(NombreSeccion) Or String.IsNullOrEmpty(Clave) Or String.IsNullOrEmpty(Valor) Then Throw New ArgumentNullException("El nombre de la sección, la clave y el valor son obligatorios")
        Dim Seccion As SeccionDeConfiguracion = CType(LeerSeccionDeConfiguracion(NombreSeccion), SeccionDeConfiguracion)
        If Seccion.Valores.Any(Function(v) v.Clave = Clave) Then Throw New DuplicateNameException("Ya existe una valor con ese nombre en esa seccion")
        Dim nValor As New ValorDeConfiguracion With {.Clave = Clave, .Valor = Valor, .Descripcion = Descripcion, .DatosAdicionales = DatosAdicionales}
        Seccion.Valores.Add(nValor)
    End Sub

    Public Sub GuardarAArchivo(Path As String) Implements ISistemaDeConfiguracion.GuardarAArchivo
        If String.IsNullOrEmpty(Path) Then Throw New ArgumentNullException("Debe especificar el path del archivo de configuración")
        ' Passes this whole instance, with all its sections and values, to the serializer.
        serializador.XMLSerialize(Of SistemaDeConfiguracion)(Path, Me)
    End Sub

    Public Sub CargarDesdeArchivo(Path As String) Implements ISistemaDeConfiguracion.CargarDesdeArchivo
        If String.IsNullOrEmpty(Path) Then Throw New ArgumentNullException("Debe especificar el path del archivo de configuración")
        If Not File.Exists(Path) Then Throw New FileNotFoundException("El archivo que intenta cargar no existe")
        ' A fresh instance is deserialized and only its three public properties are copied over,
        ' so this object stays the same one that callers already hold.
        Dim cfg As SistemaDeConfiguracion = serializador.XMLDeSerialize(Of SistemaDeConfiguracion)(Path)
        Me.NombreDeAplicacion = cfg.NombreDeAplicacion
        Me.Descripción = cfg.Descripción
        Me.Secciones = cfg.Secciones
    End Sub
End Class
End Namespace
