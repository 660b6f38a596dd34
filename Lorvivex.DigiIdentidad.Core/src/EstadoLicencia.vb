''' <summary>
''' Holds the license verdict for the whole process as module-level state, written by
''' ControlLicencias and the ComportamientoLicencias handlers. The LicenciaAdmite properties derive
''' capabilities from keys in InformacionAdicional, which ProcesarRespuesta stores uppercased.
''' </summary>
Friend Module EstadoLicencia

    Friend Property PermisoEjecutar As Boolean = False

    Friend Property TextoParaIntegrador As String = "Aún no consultada"

    Friend Property CodigoParaIntegrador As EResultado

    Friend Property DeboReintentar As Boolean = False

    ''' <summary>
    ''' Starts at 1, the value the retry limit of 3 in ProcesarRespuesta counts from.
    ''' </summary>
    Friend Property Intentos As Integer = 1

    Friend Property FechaCaducidad As Date = Date.MinValue

    Property EsDemo As Boolean = False

    Property EsIntegrador As Boolean = False

    Property EsClienteFinal As Boolean = False

    Friend Property InformacionAdicional As New Dictionary(Of String, String)

    Friend Property informacionServidor As New Dictionary(Of String, String)

    Friend ReadOnly Property LicenciaAdmiteServidor

        'Si la licencia tiene una entrada "SERVER" en InfoAdicional se podrá instalar en Servidor
        Get
            Return InformacionAdicional.ContainsKey("SERVER")
        End Get
    End Property
    Friend ReadOnly Property LicenciaAdmiteAcusesRecibo

        Get
            ' A demo license allows acknowledgements even without an ACUSES entry.
            Return (InformacionAdicional.ContainsKey("ACUSES") Or EsDemo)


        End Get
    End Property
    Friend ReadOnly Property LicenciaAdmiteEscanIdentidad

        Get
            Return InformacionAdicional.ContainsKey("ESCANIDENTIDAD")
        End Get
    End Property
End Module
