''' <summary>
''' Creates the English-named entry objects. Its constructor first calls SetLocalizacionEnIngles, so
''' that call runs each time a factory is made, before any Create method can be reached. Every
''' Create method returns a new instance, with no reuse between calls.
''' </summary>
<Global.System.Runtime.InteropServices.Guid("287A18D6-A55B-4245-9E44-7DB39FD9DA5C")> _
Public Class ntnFactory
    Sub New()
        Configuracion.Configuracion.SetLocalizacionEnIngles()
    End Sub
    Public Function CreateIntnIdentity() As IntnIdentity
        Return New ntnIdentity
    End Function
    Public Function CreateIntIdentityDocument() As IntnIdentityDocument
        Return New ntnIdentityDocument
    End Function
    Public Function CreateIntnProcess() As IntnProcess
        Return New ntnProcess
    End Function
    Public Function CreateIntnConfig() As IntnConfig
        Return New ntnConfig
    End Function
    Public Function CreateIntnLicenseStatusChecker() As IntnLicenseStatusChecker
        Return New ntnLicenseStatusChecker
    End Function
    ''' <summary>
    ''' Returns the Core ConfiguracionCOM type directly, not an English wrapper.
    ''' </summary>
    Public Function CrearIConfiguracionCOM() As Global.Lorvivex.DigiIdentidad.Core.Configuracion.IConfiguracionCOM
        Return New Lorvivex.DigiIdentidad.Core.Configuracion.ConfiguracionCOM
    End Function
    Public Function CrearIDiccionariosCOM() As IDiccionariosCOM

        Return New DiccionariosCOM
    End Function
End Class
