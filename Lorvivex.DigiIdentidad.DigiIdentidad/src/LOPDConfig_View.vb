' Stores the LOPD template settings as XML in the user's roaming application data folder and
' forwards template editing and printing to the LOPD controller. The cached configuration is set
' by saving or reading, and Imprimir depends on it.
Imports System.Drawing.Printing
Imports System.IO
Imports Lorvivex.DigiIdentidad.Core

''' <summary>
''' Serialized by XmlSerializer, so its members must stay public read/write properties.
''' </summary>
Public Class ConfiguracionLOPD

    'Habilitar plantilla
    Public Property Activado As Boolean
    'Habilitar preview configuración
    Public Property PreVisualizarImpresion As Boolean

End Class

#Region "ViewModels"
Public Class LopdViewModel
    Public Property PathDelFicheroDeConfiguracion As String
    Friend Property DirectorioConfiguracion As String
    Private Property _config As ConfiguracionLOPD

    Private _controladorLopd As LOPD.ControladorLOPD
    Public Sub New()
        ' The controller gets the folder that contains this file.
        PathDelFicheroDeConfiguracion = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Lorvivex\DigiIdentidad\lopd.xml"
        DirectorioConfiguracion = IO.Path.GetDirectoryName(PathDelFicheroDeConfiguracion)
        _config = Nothing
        _controladorLopd = New LOPD.ControladorLOPD(DirectorioConfiguracion)
    End Sub
    Public Sub GuardarConfig(configlopd As ConfiguracionLOPD)
        ' Writes when enabling, or when a file already exists, so that disabling is persisted.
        ' Disabling with no file writes nothing and leaves the cache as it was.
        If configlopd.Activado OrElse IO.File.Exists(PathDelFicheroDeConfiguracion) Then
            XMLSerialize(Of ConfiguracionLOPD)(PathDelFicheroDeConfiguracion, configlopd)
            _config = configlopd
        End If
    End Sub
    Public Function LeerConfiguracion() As ConfiguracionLOPD
        If IO.File.Exists(PathDelFicheroDeConfiguracion) Then
            Try
                Dim configlopd As ConfiguracionLOPD = XMLDeSerialize(Of ConfiguracionLOPD)(PathDelFicheroDeConfiguracion)
                _config = configlopd
                Return configlopd
            Catch ex As Exception
                Throw New Exception("Error al leer el fichero de config: " & PathDelFicheroDeConfiguracion, ex)
            End Try
        Else
            ' The cache is not cleared when there is no file.
            Return Nothing
        End If
    End Function
    Friend Sub EditarPlantilla()
        _controladorLopd.EditarDocumento()
    End Sub
    Public Sub AbrirDocumentoMuestra()
        _controladorLopd.AbrirDocumentoPrueba()
    End Sub
    Public Sub ImprimirMuestra()
        _controladorLopd.ImprimirDocumentoMuestra()
    End Sub
    Public Sub Imprimir(doc As IntnDocumentoIdentidad)
        ' GuardarConfig or LeerConfiguracion must have set _config first; otherwise this line
        ' throws NullReferenceException.
        _controladorLopd.ImprimirDocumento(doc, _config.PreVisualizarImpresion)
    End Sub
    Private Sub XMLSerialize(Of T)(fileName As String, obj As T)
        Dim mySerializer As New System.Xml.Serialization.XmlSerializer(GetType(T))
        ' To write to a file, create a StreamWriter object.
        Using myWriter As New IO.StreamWriter(fileName)
            mySerializer.Serialize(myWriter, obj)
        End Using
    End Sub
    Private Function XMLDeSerialize(Of T)(fileName As String) As T
        ' Construct an instance of the XmlSerializer with the type of object that is being deserialized.
        Dim mySerializer As New System.Xml.Serialization.XmlSerializer(GetType(T))
        ' To read the file, create a FileStream.
        Using myFileStream As New IO.StreamReader(fileName)
            ' Call the Deserialize method and cast to the object type.
            Return DirectCast(mySerializer.Deserialize(myFileStream), T)
        End Using
    End Function
End Class

#End Region
