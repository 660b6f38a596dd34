' Translates each license-agent response code into a fixed state in the shared EstadoLicencia
' module. That state says whether execution is allowed, which message and result code go to the
' integrator, and whether the request should be retried. ControlLicencias maps most of these
' methods to response codes in a dictionary and runs one after every CanIRun request. It calls the
' two version-related methods directly after the server check. Each method overwrites the previous
' state, so the last handler run decides what the integrator sees.
Imports Lorvivex.LicenseManagementSystem.ZaldaRen.Interfaces

Friend Class ComportamientoLicencias

#Region "Comportamientos con codigos de respuesta"
    ''' <summary>
    ''' The only handler that allows execution and reports EResultado.Correcto; setting Intentos
    ''' back to 1 also restarts the retry count kept by ProcesarRespuesta.
    ''' </summary>
    Friend Sub OperationGranted()
        EstadoLicencia.PermisoEjecutar = True
        EstadoLicencia.TextoParaIntegrador = String.Empty
        EstadoLicencia.CodigoParaIntegrador = EResultado.Correcto
        EstadoLicencia.DeboReintentar = False
        EstadoLicencia.Intentos = 1
    End Sub

    Friend Sub AgentNotFound()
        EstadoLicencia.PermisoEjecutar = False
        EstadoLicencia.TextoParaIntegrador = "El agente de licencias Lorvivex No está presente en el equipo"
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = False
        EstadoLicencia.Intentos = 1
    End Sub

    Friend Sub CancelledByUser()
        EstadoLicencia.PermisoEjecutar = False
        EstadoLicencia.TextoParaIntegrador = "El Usuario ha cancelado el proceso de Registro"
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = False
        EstadoLicencia.Intentos = 1
    End Sub

    Friend Sub IOFail()
        EstadoLicencia.PermisoEjecutar = False
        EstadoLicencia.TextoParaIntegrador = "Ha ocurrido un error al grabar/leer el archivo de licencias"
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = False
        EstadoLicencia.Intentos = 1
    End Sub

    Friend Sub NothingValue()
        EstadoLicencia.PermisoEjecutar = False
        EstadoLicencia.TextoParaIntegrador = "Error sin determinar"
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = False
        EstadoLicencia.Intentos = 1
    End Sub

    Friend Sub NotImplementedRequest()
        EstadoLicencia.PermisoEjecutar = False
        EstadoLicencia.TextoParaIntegrador = "Error en la comunicación con la interfaz del agente"
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = False
        EstadoLicencia.Intentos = 1
    End Sub

    ''' <summary>
    ''' Unlike most handlers it asks for a retry and leaves Intentos untouched, so the counter in
    ''' ProcesarRespuesta keeps growing across attempts: from 1, two retries raise it to 3 and a
    ''' third rejection ends the loop.
    ''' </summary>
    Friend Sub PreactivatedKeyRejected()
        EstadoLicencia.PermisoEjecutar = False
        EstadoLicencia.TextoParaIntegrador = "Su clave ha sido rechazada"
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = True
    End Sub

    Friend Sub ProblemSerializingLicenseFile()
        EstadoLicencia.PermisoEjecutar = False
        EstadoLicencia.TextoParaIntegrador = "Error de formato en el archivo de licencias"
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = False
        EstadoLicencia.Intentos = 1
    End Sub

    Friend Sub ThisFileIsNotForMe()
        EstadoLicencia.PermisoEjecutar = False
        ' The message is built in two pieces joined by a line break; the second line tells the
        ' user to reactivate.
        EstadoLicencia.TextoParaIntegrador = "Archivo de licencias de identidad desconocida." & Environment.NewLine
        EstadoLicencia.TextoParaIntegrador &= "Necesita reactivar la licencia"
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = False
        EstadoLicencia.Intentos = 1
    End Sub

    ''' <summary>
    ''' Same retry pattern as PreactivatedKeyRejected: DeboReintentar is set and Intentos is kept,
    ''' so repeated wrong credentials stay bounded by the limit of 3 in ProcesarRespuesta.
    ''' </summary>
    Friend Sub Unauthorized()
        EstadoLicencia.PermisoEjecutar = False
        EstadoLicencia.TextoParaIntegrador = "No tiene autorización para ejecutar core: Usuario/Password incorrecto"
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = True
    End Sub

    Friend Sub UnauthorizedAccess()
        EstadoLicencia.PermisoEjecutar = False
        EstadoLicencia.TextoParaIntegrador = "Problemas con los permisos"
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = False
        EstadoLicencia.Intentos = 1
    End Sub

    Friend Sub WebOperations()
        EstadoLicencia.PermisoEjecutar = False
        EstadoLicencia.TextoParaIntegrador = "Se ha redireccionado al usuario a la web de licencias" & Environment.NewLine
        EstadoLicencia.TextoParaIntegrador &= "Se recomienda reiniciar la aplicación cuando el usuario termine"
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = False
        EstadoLicencia.Intentos = 1
    End Sub

    Friend Sub WebserviceTimeOut()
        EstadoLicencia.PermisoEjecutar = False
        ' Appends to the current TextoParaIntegrador instead of assigning it, so whatever text is
        ' already there stays in front of this message.
        EstadoLicencia.TextoParaIntegrador &= "Se necesita conexión a internet para validar su licencia"
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = False
        EstadoLicencia.Intentos = 1
    End Sub
    ''' <summary>
    ''' Not registered in the response dictionary; ProcesarRespuesta calls it when
    ''' GetServerInformation comes back as NotImplementedRequest.
    ''' </summary>
    Friend Sub NecesitaUnAgenteMasActualizado()
        EstadoLicencia.PermisoEjecutar = False
        EstadoLicencia.TextoParaIntegrador = "Se necesita un agente más actualizado para esta versión de DigiIdentidad"
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = False
        EstadoLicencia.Intentos = 1
    End Sub

    ''' <summary>
    ''' Also called directly, when the server information reports ATTENTIONREQUIRED as TRUE for a
    ''' license that is not an integrator license and has no SERVER entry.
    ''' </summary>
    Friend Sub NecesitaUnaVersionServidor()
        EstadoLicencia.PermisoEjecutar = False
        EstadoLicencia.TextoParaIntegrador = "Esta licencia es correcta, pero no puede ser usada en un Sistema Servidor." & Environment.NewLine
        EstadoLicencia.TextoParaIntegrador &= "Contacte con su distribuidor para conseguir una licencia SERVER de DigiIdentidad."
        EstadoLicencia.CodigoParaIntegrador = EResultado.LicenseProblem
        EstadoLicencia.DeboReintentar = False
        EstadoLicencia.Intentos = 1
    End Sub

#End Region

End Class
