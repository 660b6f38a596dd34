' Keeps the scanner and licence settings behind the IConfig interface, under a fixed Guid. The
' scanner name is read from the stored configuration on first use and cached in a field. Each
' setter writes its value through and then calls GuardarCambiosDeConfiguracion. The two selection
' methods run a TWAIN selection and refresh both cached values only when it succeeds. The licence
' queries hand off either to a newly created reader object or to EstadoLicencia.
Imports System.Runtime.InteropServices
Imports Lorvivex.BarcodeReader.Interfaces
Imports Lorvivex.CMC7Reader.Interfaces
Imports Lorvivex.DigiIdentidad.Core.Configuracion


<Guid("83C895D5-5B78-4406-B288-F6882FE1111F")>
Public Class Config
    Implements IConfig

    ''' <summary>
    ''' Window handle given to every TWAIN helper and source-manager call below, so set it before
    ''' scanning or listing scanners.
    ''' </summary>
    Public Property HandlerVentana As IntPtr Implements IConfig.HandlerVentana

    Public Property EscanerNombre As String Implements IConfig.EscanerNombre
        Get
            ' An empty cache means nothing has been loaded yet, so the stored name is fetched at
            ' that point.
            If String.IsNullOrEmpty(_EscanerNombre) Then
                _EscanerNombre = GetEscanerNombre()
            End If
            Return _EscanerNombre
        End Get
        Set(value As String)
            _EscanerNombre = value
            ' Each assignment stores the name and saves the configuration, even when the value has
            ' not changed.
            SetEscanerNombre(_EscanerNombre)
            GuardarCambiosDeConfiguracion()
            ' The check upper-cases the name first, so the match ignores case; only names that
            ' match register the calling application.
            If Not String.IsNullOrEmpty(_EscanerNombre) AndAlso _EscanerNombre.ToUpper().Contains("SCANSNAP") Then
                Dim s As New ScanSnapDigitalizar()
                s.RegistrarAplicacionLlamante()
            End If
        End Set
    End Property

    Private _EscanerNombre As String = ""

    Public Property EscanerConCamaPlana As Integer Implements IConfig.EscanerConCamaPlana
        Get
            Return _escanerConCamaPlana
        End Get
        Set(value As Integer)
            _escanerConCamaPlana = value
            SetEscanerLampara(_escanerConCamaPlana)
            GuardarCambiosDeConfiguracion()
        End Set
    End Property

    ''' <summary>
    ''' This value is never loaded lazily, so it reads 0 until it is set or a selection succeeds.
    ''' </summary>
    Private _escanerConCamaPlana As Integer = 0

    Public Function EscanerSeleccionar() As IResultado Implements IConfig.EscanerSeleccionar
        Dim twain As New obmezaTwainIdentidad(HandlerVentana)
        Dim res As Resultado = twain.SeleccionarEscanerTwain()
        ' On failure both cached values keep their old contents; the result is returned either
        ' way.
        If res.Codigo = EResultado.Correcto Then
            _EscanerNombre = GetEscanerNombre()
            _escanerConCamaPlana = GetEscanerLampara()
        End If
        Return res
    End Function

    Public Function EscanerSeleccionarPorNombre(Nombre As String) As IResultado Implements IConfig.EscanerSeleccionarPorNombre
        Dim twain As New obmezaTwainIdentidad(HandlerVentana)
        Dim res As Resultado = twain.SeleccionarEscanerTwainNombre(Nombre)
        If (res.Codigo = EResultado.Correcto) Then
            _EscanerNombre = GetEscanerNombre()
            _escanerConCamaPlana = GetEscanerLampara()
        End If
        Return res
    End Function

    Public Function EscanerAbrirConfigurador() As IResultado Implements IConfig.EscanerAbrirConfigurador
        Dim twain As New obmezaTwainIdentidad(HandlerVentana)
        ' The result passes straight through, and the cached name and flatbed value are left as
        ' they are.
        Return twain.AbrirConfiguracionEscaner(False)
    End Function

    Public Function ObtenerListaEscaneres() As IList(Of String) Implements IConfig.ObtenerListaEscaneres
        Dim escaneres As New List(Of String)
        Try

            With oGdPictureImaging
                .TwainCloseSourceManager(HandlerVentana)
                ' Sources are read with indices 1 through the count inclusive, so a count of 0
                ' adds no TWAIN names.
                Dim t As Int32 = .TwainGetSourceCount(HandlerVentana)
                'inicializa twain para buscar escaneres
                For i As Integer = 1 To t
                    Dim nombre As String = oGdPictureImaging.TwainGetSourceName(HandlerVentana, i)
                    escaneres.Add(nombre)
                Next
                Dim sna As New ScanSnapDigitalizar()
                Dim ListaScanSnapEnLinea = sna.DetectarListaScanSnapEnLinea()
                ' The detected devices are appended after all TWAIN sources and carry a prefix, so
                ' they always come last in the list.
                For Each nombreScanSnap In ListaScanSnapEnLinea
                    ' Formatear 
                    escaneres.Add("ScanSnap_" & nombreScanSnap)
                Next

            End With

        Catch ex As Exception
            ' Any exception shows a message box and returns the names collected so far, which may
            ' be an empty list.
            MsgBox(ex.Message)
        End Try
        Return escaneres
    End Function

    Public Function ObtenerListaEscaneresCOM() As String() Implements IConfig.ObtenerListaEscaneresCOM
        ' The cast holds because ObtenerListaEscaneres always builds a List(Of String).
        Return DirectCast(ObtenerListaEscaneres(), List(Of String)).ToArray()
    End Function

    Function ComprobarPermisoLecturaCMC7() As Boolean Implements IConfig.ComprobarPermisoLecturaCMC7
        ' A new reader is built on every call from the pattern file under RutaPatrones; nothing is
        ' cached.
        Dim lector As ICMC7Reader = (New CMC7Factory).GetCMC7Reader(IO.Path.Combine(RutaPatrones, "patterns.bin"))
        Return lector.CheckLicense()
    End Function

    Public Function SolicitarLicenciaLecturaCMC7() As Boolean Implements IConfig.SolicitarLicenciaLecturaCMC7
        Dim lector As ICMC7Reader = (New CMC7Factory).GetCMC7Reader(IO.Path.Combine(RutaPatrones, "patterns.bin"))
        Return lector.AskLicense()
    End Function

    Public Function ComprobarPermisoLecturaCodigosBarras() As Boolean Implements IConfig.ComprobarPermisoLecturaCodigosBarras
        Dim bar As New obmezaBarcode
        Dim lector As IBarCodeReader = bar.ObtenerLector
        ' A missing reader throws a COMException rather than returning False.
        If IsNothing(lector) Then
            Throw New COMException("No se ha podido crear el lector de codigo de barras, ni directamente ni por com")
        End If
        Return lector.CheckLicense()
    End Function

    Public Function SolicitarLicenciaLecturaCodigosBarras() As Boolean Implements IConfig.SolicitarLicenciaLecturaCodigosBarras
        Dim bar As New obmezaBarcode
        Dim lector As IBarCodeReader = bar.ObtenerLector
        If IsNothing(lector) Then
            Throw New COMException("No se ha podido crear el lector de códigos de barras, ni directamente ni por com")
        End If
        Return lector.AskLicense()
    End Function

    Public Function ComprobarPermisoLecturaAcusesDeRecibo() As Boolean Implements IConfig.ComprobarPermisoLecturaAcusesDeRecibo
        Return EstadoLicencia.LicenciaAdmiteAcusesRecibo
    End Function

    Public Function ComprobarPermisoEscanIdentidad() As Boolean Implements IConfig.ComprobarPermisoEscanIdentidad
        Return EstadoLicencia.LicenciaAdmiteEscanIdentidad
    End Function

End Class
