Imports Lorvivex.DigiIdentidad.Core

''' <summary>
''' The folders of the EscanIdentidad integration: with that mode active, the processed and the
''' unprocessed images go where ConfEN.Carpetas.DocUni says. They are kept in the section
''' "EscanIdentidad" of the configuration file (Config.xml), like the other integration keys.
''' </summary>
Public Module basConf

    Private Const SeccionEscanIdentidad As String = "EscanIdentidad"

    Public ReadOnly Property ConfEN As New ConfiguracionEscanIdentidad

    Public Function RutaImagenesProcesadasLorvivexConfig() As String
        Return ConfEN.Carpetas.DocUni.Identidad
    End Function

    Public Function RutaImagenesSinProcesarLorvivexConfig() As String
        Return ConfEN.Carpetas.DocUni.IdentidadSinProcesar
    End Function

    Public Class ConfiguracionEscanIdentidad
        Public ReadOnly Property Carpetas As New CarpetasEscanIdentidad
    End Class

    Public Class CarpetasEscanIdentidad
        Public ReadOnly Property DocUni As New CarpetasDocumentoIdentidad
    End Class

    ''' <summary>
    ''' Each folder is read from and written to the configuration file at once.
    ''' </summary>
    Public Class CarpetasDocumentoIdentidad
        Public Property Identidad As String
            Get
                Return Configuracion.Configuracion.LeerClavePersonalizada(SeccionEscanIdentidad, "RutaImagenesProcesadas")
            End Get
            Set(value As String)
                Configuracion.Configuracion.CambiarClavePersonalizada(SeccionEscanIdentidad, "RutaImagenesProcesadas", value)
                Configuracion.Configuracion.GuardarCambiosDeConfiguracion()
            End Set
        End Property

        Public Property IdentidadSinProcesar As String
            Get
                Return Configuracion.Configuracion.LeerClavePersonalizada(SeccionEscanIdentidad, "RutaImagenesSinProcesar")
            End Get
            Set(value As String)
                Configuracion.Configuracion.CambiarClavePersonalizada(SeccionEscanIdentidad, "RutaImagenesSinProcesar", value)
                Configuracion.Configuracion.GuardarCambiosDeConfiguracion()
            End Set
        End Property
    End Class

End Module
