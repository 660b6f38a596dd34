''' <summary>
''' Exposes a Core IConfig under English names. Flags, scanner lists and properties read and write
''' straight through to InnerConfig, with nothing stored locally. The three scanner actions wrap the
''' inner return value in a new Result. The parameterless constructor obtains its IConfig from
''' ntnFactoria, while the Friend one reuses the caller's IConfig and so shares its state.
''' </summary>
<Global.System.Runtime.InteropServices.Guid("B18B7728-D3FC-4251-9BF7-443B13881567")> _
Public Class ntnConfig
    Implements IntnConfig

    Private Property InnerConfig As Global.Lorvivex.DigiIdentidad.Core.IConfig
    Sub New()
        Me.InnerConfig = New ntnFactoria().CrearIConfig()
    End Sub
    Friend Sub New(Config As Global.Lorvivex.DigiIdentidad.Core.IConfig)
        InnerConfig = Config
    End Sub
    ''' <summary>
    ''' Reads SolicitarLicenciaLecturaCodigosBarras, the barcode flag; AskForCMC7ReadingLicense
    ''' below reads the CMC7 one.
    ''' </summary>
    Public Function AskForCMC7BarcodeReading() As Boolean Implements IntnConfig.AskForCMC7BarcodeReading
        Return Me.InnerConfig.SolicitarLicenciaLecturaCodigosBarras
    End Function

    Public Function AskForCMC7ReadingLicense() As Boolean Implements IntnConfig.AskForCMC7ReadingLicense
        Return Me.InnerConfig.SolicitarLicenciaLecturaCMC7
    End Function

    Public Function CheckLicenseForBarcodeReading() As Boolean Implements IntnConfig.CheckLicenseForBarcodeReading
        Return Me.InnerConfig.ComprobarPermisoLecturaCodigosBarras
    End Function

    Public Function CheckLicenseForCMC7Reading() As Boolean Implements IntnConfig.CheckLicenseForCMC7Reading
        Return Me.InnerConfig.ComprobarPermisoLecturaCMC7
    End Function

    Public Function GetScannerList() As System.Collections.Generic.IList(Of String) Implements IntnConfig.GetScannerList
        Return Me.InnerConfig.ObtenerListaEscaneres
    End Function

    Public Function GetScannerListCOM() As String() Implements IntnConfig.GetScannerListCOM
        Return Me.InnerConfig.ObtenerListaEscaneresCOM
    End Function

    Public Function OpenScannerConfig() As IResult Implements IntnConfig.OpenScannerConfig
        ' Builds a new Result on every call from EscanerAbrirConfigurador's return value; nothing
        ' is kept between calls.
        Return New Result(Me.InnerConfig.EscanerAbrirConfigurador())
    End Function

    ''' <summary>
    ''' No backing field: every get and set goes to EscanerConCamaPlana, so the value is whatever
    ''' the inner config holds.
    ''' </summary>
    Public Property ScannerFlatBed As Integer Implements IntnConfig.ScannerFlatBed
        Get
            Return Me.InnerConfig.EscanerConCamaPlana
        End Get
        Set(value As Integer)
            Me.InnerConfig.EscanerConCamaPlana = value
        End Set
    End Property

    ''' <summary>
    ''' Also has no local copy; a name set here is read back from EscanerNombre.
    ''' </summary>
    Public Property ScannerName As String Implements IntnConfig.ScannerName
        Get
            Return Me.InnerConfig.EscanerNombre
        End Get
        Set(value As String)
            Me.InnerConfig.EscanerNombre = value
        End Set
    End Property

    Public Function SelectScanner() As IResult Implements IntnConfig.SelectScanner
        Return New Result(Me.InnerConfig.EscanerSeleccionar())
    End Function

    Public Function SelectScannerByName(Name As String) As IResult Implements IntnConfig.SelectScannerByName
        Return New Result(Me.InnerConfig.EscanerSeleccionarPorNombre(Name))
    End Function

    ''' <summary>
    ''' The IntPtr is forwarded as given in both directions, with no check here.
    ''' </summary>
    Public Property WindowHandler As IntPtr Implements IntnConfig.WindowHandler
        Get
            Return Me.InnerConfig.HandlerVentana
        End Get
        Set(value As IntPtr)
            Me.InnerConfig.HandlerVentana = value
        End Set
    End Property
End Class
