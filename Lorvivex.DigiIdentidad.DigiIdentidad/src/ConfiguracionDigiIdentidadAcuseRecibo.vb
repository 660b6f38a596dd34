Imports System.IO
Imports Lorvivex.DigiIdentidad.DigiIdentidad.Utilidades
Imports Lorvivex.DigiIdentidad.Core

Public Class ConfiguracionDigiIdentidadAcuseRecibo

    Private Property RutaCarpetaArchivoConfig() As String

    Private Property NombreArchivoConfig() As String = "AcuseRecibo.xml"

    Private Property Serializer() As New Serializer

    ''' <summary>
    ''' Looks first next to the main configuration file, then in the application directory. If
    ''' neither file exists, or read permission is denied, a new default AcuseReciboConfigVM is
    ''' returned.
    ''' </summary>
    Public Function Load() As AcuseReciboConfigVM
        'La ubicación en la que Save guarda el archivo AcuseRecibo.xml
        Dim pathDonde = IO.Path.Combine(IO.Path.GetDirectoryName(Core.Configuracion.Configuracion.PathDelFicheroDeConfiguracion), NombreArchivoConfig)
        'La ubicación alternativa en el directorio de la aplicación. Esto no lo guardará nunca, pero puede venir así de la instalación.
        'Las dos ubicaciones permitidas
        If Not IO.File.Exists(pathDonde) Then pathDonde = IO.Path.Combine(My.Application.Info.DirectoryPath, NombreArchivoConfig)
        'Si no existe es que es uno creado de cero
        If Not IO.File.Exists(pathDonde) Then Return New AcuseReciboConfigVM

        ' Checked only after a file is found, and not cached here: each Load asks Core.Config
        ' again.
        Dim conf As New Core.Config
        If Not conf.ComprobarPermisoLecturaAcusesDeRecibo() Then
            Return New AcuseReciboConfigVM
        End If
        ' A malformed file makes XmlSerializer throw, and nothing here catches it.
        Return Serializer.XMLDeSerialize(Of AcuseReciboConfigVM)(pathDonde)
    End Function

    ''' <summary>
    ''' Always writes next to the main configuration file. After the first Save, that copy takes
    ''' precedence over one in the application directory.
    ''' </summary>
    Public Sub Save(ByVal AcuseReciboConfigVM As AcuseReciboConfigVM)
        Dim pathDonde = IO.Path.Combine(IO.Path.GetDirectoryName(Core.Configuracion.Configuracion.PathDelFicheroDeConfiguracion), NombreArchivoConfig)
        Serializer.XMLSerialize(pathDonde, AcuseReciboConfigVM)
    End Sub
End Class
