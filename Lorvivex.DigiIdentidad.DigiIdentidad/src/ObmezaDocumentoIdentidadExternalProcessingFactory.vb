' Decides which IObmezaDocumentoIdentidadExternalProcessing implementation saves documents. Its
' settings are read from configuration when the factory is constructed. If Activated is set, the
' configured class is created from an assembly file in the same folder as the executing assembly.
' If not, the EscanIdentidad implementation is chosen when that state is enabled, and the default
' implementation otherwise. Missing settings, a missing file or a failed creation are all reported
' as ApplicationException.
Imports System.IO
Imports System.Reflection
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Integracion
Imports Lorvivex.DigiIdentidad.Localization

Public Class ObmezaDocumentoIdentidadExternalProcessingFactory

    Const _cteSeccionConf = "ObmezaDocumentoIdentidadExternalProcessing"
    Const _cteSeccionConfNtn = "NtnDocumentoIdentidadExternalProcessing"
    Const _cteClaveActivated = "Activated"
    Const _cteClaveFile = "FilenameWithoutPath"
    Const _cteClaveClase = "ClassName"

    ''' <summary>
    ''' Property initializers run once per instance, so changes to the configuration are seen only
    ''' by a newly created factory.
    ''' </summary>
    Public Property Filename As String = LeerClave(_cteClaveFile)
    Public Property Classname As String = LeerClave(_cteClaveClase)
    ''' <summary>
    ''' The comparison is case-sensitive: only "True" activates, while "true" or "1" do not.
    ''' </summary>
    Public Property Activated As Boolean = LeerClave(_cteClaveActivated).Equals("True")

    ''' <summary>
    ''' The section is written under either spelling: a key empty under the first is read under the
    ''' second. FactoriaRepositorio reads the same keys.
    ''' </summary>
    Friend Shared Function LeerClave(clave As String) As String
        Dim valor = Configuracion.Configuracion.LeerClavePersonalizada(_cteSeccionConf, clave)
        ' A non-empty value under the first section always wins. The second section is read only
        ' when the first gives null or an empty string.
        If String.IsNullOrEmpty(valor) Then valor = Configuracion.Configuracion.LeerClavePersonalizada(_cteSeccionConfNtn, clave)
        Return valor
    End Function

    Public Function GetObmezaDocumentoIdentidadExternalProcessing() As IObmezaDocumentoIdentidadExternalProcessing
        If Activated Then
            'Is Activated
            If String.IsNullOrEmpty(Filename) Or String.IsNullOrEmpty(Classname) Then
                Throw New ApplicationException(LocalizeResources.GetString(ResourceKeys.ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg1) + "ObmezaDocumentoIdentidadExternalProcessing':" & vbCrLf &
                                               LocalizeResources.GetString(ResourceKeys.ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg2) & _cteClaveActivated & LocalizeResources.GetString(ResourceKeys.ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg3) &
                                               LocalizeResources.GetString(ResourceKeys.ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg4) & _cteClaveFile & LocalizeResources.GetString(ResourceKeys.ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg5) & _cteClaveClase & LocalizeResources.GetString(ResourceKeys.ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg6))
            End If

            Dim ObmezaDocumentoIdentidadExternalProcessingPath As String
            ' Filename is resolved against the folder of the executing assembly, not the working
            ' directory.
            ObmezaDocumentoIdentidadExternalProcessingPath = Directory.GetParent(Assembly.GetExecutingAssembly().Location).FullName
            Dim ruta As String = Path.Combine(ObmezaDocumentoIdentidadExternalProcessingPath, Filename)

            If Not File.Exists(ruta) Then
                Throw New ApplicationException(LocalizeResources.GetString(ResourceKeys.ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg7) & _cteSeccionConf &
                                               LocalizeResources.GetString(ResourceKeys.ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg8) & "'" & Filename & "'" & New String(vbCr, 2) &
                                               LocalizeResources.GetString(ResourceKeys.ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg9) & New String(vbCr, 2) & ObmezaDocumentoIdentidadExternalProcessingPath _
                                               & New String(vbCr, 2) & LocalizeResources.GetString(ResourceKeys.ObmezaDocumentoIdentidadExternalProcessingFactory_GetObmezaDocumentoIdentidadExternalProcessing_strMsg10))
            End If

            Try
                ' Loads the assembly from that path and creates the type named by Classname, which
                ' must be a full type name, using its parameterless constructor. The cast fails if
                ' the type does not implement the interface.
                Return CType(Activator.CreateInstanceFrom(ruta, Classname).Unwrap, IObmezaDocumentoIdentidadExternalProcessing)
            Catch ex As Exception
                ' Only the message of the inner exception is carried over into the new
                ' ApplicationException.
                Throw New ApplicationException(ex.Message)
            End Try
        Else
            ' Checked anew on every call when Activated is off.
            If New EstadoEscanIdentidad().EstaActivado Then
                Return New obmezaDocumentoIdentidadExternalProcessingEscanIdentidad()
            Else
                Return New ObmezaDocumentoIdentidadExternalProcessing()
            End If
        End If
    End Function
End Class
