' Turns each license-check outcome into the shared EstadoLicencia state. EstadoLicencia is
' accessed without an instance, so its values are visible to whatever reads them. Every handler
' writes both the update permission and the user message, so the latest call fully replaces
' earlier state. Within this class only OperationGranted sets permission to True.
Imports Lorvivex.DigiIdentidad.AgenteActualizacion.Licencias

Friend Class ComportamientoLicencias


    ''' <summary>
    ''' The message is cleared so that text left by an earlier failure is not still shown after
    ''' permission is granted.
    ''' </summary>
    Friend Sub OperationGranted()
        EstadoLicencia.PermisoActualizacion = True
        EstadoLicencia.MensajeUsuario = String.Empty
    End Sub

    Friend Sub AgentNotFound()
        EstadoLicencia.PermisoActualizacion = False
        EstadoLicencia.MensajeUsuario = "Ocurrió un problema con el agente de licencias, debería reinstalarlo"
    End Sub

    Friend Sub CancelledByUser()
        EstadoLicencia.PermisoActualizacion = False
        EstadoLicencia.MensajeUsuario = "Cancelado por el usuario"
    End Sub

    Friend Sub IOFail()
        EstadoLicencia.PermisoActualizacion = False
        EstadoLicencia.MensajeUsuario = "Ocurrió un problema de acceso a disco, intenteló pasados unos minutos"
    End Sub

    ''' <summary>
    ''' NothingValue, NotImplementedRequest and ProblemSerializingLicenseFile all deny with an empty
    ''' message. A reader of MensajeUsuario alone cannot tell these apart from each other or from a
    ''' grant.
    ''' </summary>
    Friend Sub NothingValue()
        EstadoLicencia.PermisoActualizacion = False
        EstadoLicencia.MensajeUsuario = String.Empty
    End Sub

    Friend Sub NotImplementedRequest()
        EstadoLicencia.PermisoActualizacion = False
        EstadoLicencia.MensajeUsuario = String.Empty
    End Sub

    Friend Sub PreactivatedKeyRejected()
        EstadoLicencia.PermisoActualizacion = False
        EstadoLicencia.MensajeUsuario = "Clave Rechazada"
    End Sub

    Friend Sub ProblemSerializingLicenseFile()
        EstadoLicencia.PermisoActualizacion = False
        EstadoLicencia.MensajeUsuario = String.Empty
    End Sub

    Friend Sub ThisFileIsNotForMe()
        EstadoLicencia.PermisoActualizacion = False
        EstadoLicencia.MensajeUsuario = "El archivo de licencias no pertenece a este PC, Intente reinstalar la Aplicación"
    End Sub

    Friend Sub Unauthorized()
        EstadoLicencia.PermisoActualizacion = False
        EstadoLicencia.MensajeUsuario = "No tiene autorización"
    End Sub

    ''' <summary>
    ''' Leaves exactly the same state as Unauthorized, so the two outcomes cannot be told apart
    ''' afterwards.
    ''' </summary>
    Friend Sub UnauthorizedAccess()
        EstadoLicencia.PermisoActualizacion = False
        EstadoLicencia.MensajeUsuario = "No tiene autorización"
    End Sub

    ''' <summary>
    ''' Counts as a denial even though the user is sent to the website, so permission stays off
    ''' until OperationGranted runs again.
    ''' </summary>
    Friend Sub WebOperations()
        EstadoLicencia.PermisoActualizacion = False
        EstadoLicencia.MensajeUsuario = "Se le ha redireccionado a la web de Lorvivex. Cuando termine reinicie la aplicación"
    End Sub

    Friend Sub WebserviceTimeOut()
        EstadoLicencia.PermisoActualizacion = False
        EstadoLicencia.MensajeUsuario = "Aseguresé de que dispone de conexión a internet, de ser así reintentelo en unas horas"
    End Sub


End Class
