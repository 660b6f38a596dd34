' Runs a ScanSnap scan from start to finish. scanProcess picks the device, makes sure the ScanSnap
' Manager window exists, registers the caller if needed and rewrites the application's ini from
' the profile. StartScan then takes the manager through reserve, scan and release commands, each
' sent as a WM_COPYDATA message to that window. Scan and ScanAsync both lead into scanProcess, and
' ScanAsync also raises OnFinishedScanAsync with the result. Failures the manager reports travel
' as ScanSnap_ScanException and become an error ResulScan, while a completed scan is read back
' through GetResultScan.
Imports Lorvivex.Data.ScanSnap.Entities
Imports Lorvivex.Services.ScanSnap.Interfaces
Imports System.Runtime.InteropServices

Public Class StartScanningService
    Implements IStartScanningService

    ''' <summary>
    ''' Window class name passed to FindWindow with a null title; it is used both to detect the
    ''' manager and to address every command message.
    ''' </summary>
    Private Const _scanSnapNameWindow As String = "ScanSnap Manager MainWndClass"

    ''' <summary>
    ''' Created once per service instance and reused by every scan this instance runs.
    ''' </summary>
    Private _generatorIni As New IniGenerator
    Private _aplicationData As New GetDataAplication

    ''' <summary>
    ''' Raised from the continuation that ScanAsync attaches, carrying the same ResulScan that
    ''' ScanAsync returns.
    ''' </summary>
    Public Event OnFinishedScanAsync(obj As ResulScan) Implements Interfaces.IStartScanningService.OnFinishedScanAsync


    Public Function ScanAsync(appName As String, sRequest As ScanProfile) As ResulScan Implements Interfaces.IStartScanningService.ScanAsync
        ' The task is created cold, so ContinueWith can be attached before Start runs scanProcess.
        Dim scanTask As New System.Threading.Tasks.Task(Of ResulScan)(Function()
                                                                          Return scanProcess(appName, sRequest)
                                                                      End Function)
        scanTask.ContinueWith(Sub()
                                  RaiseEvent OnFinishedScanAsync(scanTask.Result)
                              End Sub)
        scanTask.Start()


        ' Reading Result waits for scanProcess to finish; an exception thrown there reaches the
        ' caller wrapped in an AggregateException.
        Return scanTask.Result
    End Function

    Public Function Scan(ByVal appName As String, ByVal sRequest As ScanProfile) As ResulScan Implements Interfaces.IStartScanningService.Scan
        Return scanProcess(appName, sRequest)
    End Function


    ''' <summary>
    ''' Exceptions other than ScanSnap_ScanException propagate, and so do the device-selection
    ''' errors below. Manager-side failures and a manager that is not running come back as a
    ''' ResulScan with ErrorOcurred set.
    ''' </summary>
    Private Function scanProcess(ByVal appName As String, ByVal sRequest As ScanProfile) As ResulScan
        Dim scanSnapInfo As New InfoScanSnapService
        Dim resultReader As New GetResultScan
        Dim resultScan As New ResulScan

        SimpleLog.Log("Iniciando proceso de escaneo")

        Dim scanner As EnumScanSnapDevices
        ' A Device equal to False, which is its zero value, triggers auto-detection. Any other
        ' value is used as given.
        If sRequest.Scanning.Device = False Then
            Dim availablesScanSnap = scanSnapInfo.ListAvailablesScanSnapDevices
            If availablesScanSnap.Count = 0 Then
                SimpleLog.Log("No se encontró ningun ScanSnap soportado, intente especificar el modelo del escaner en el parámetro IniProfile.Scanning.Device")
                Throw New Exception("No se encontró ningun ScanSnap soportado, intente especificar el modelo del escaner en el parámetro IniProfile.Scanning.Device")
            End If
            ' Auto-detection succeeds only with exactly one supported device. For example, two
            ' detected devices throw here, and zero devices throw above.
            If availablesScanSnap.Count > 1 Then
                Throw New Exception("Tiene más de un escaner instalado, intente especificar el modelo del escaner en el parámetro IniProfile.Scanning.Device")
            Else
                scanner = availablesScanSnap.First
            End If

            ' The detected device is written back into the caller's profile, so a later call with
            ' the same profile skips detection.
            sRequest.Scanning.Device = scanner
            SimpleLog.Log(String.Format("Escaner seleccionado {0}", sRequest.Scanning.Device))

        Else
            scanner = sRequest.Scanning.Device
        End If


        ' Whether the device can do duplex only shapes the generated ini. The duplex flag sent
        ' with the scan command comes from ScanningSide on the line that calls _startScan.
        Dim isDuplex = scanSnapInfo.IsDuplexDevice(scanner)
        SimpleLog.Log(String.Format("Escaner duplex {0}", isDuplex))

        ' This check can also try to launch the manager, so a true result may mean it was just
        ' started.
        If isRunScanSnapManager() Then
            ' Registration works through shared properties of RegisterScanSnapService, so Appname
            ' must be set before IsRegistered is read.
            RegisterScanSnapService.Appname = appName
            If RegisterScanSnapService.IsRegistered = False Then
                SimpleLog.Log("La apliacion no esta registrada registrando")
                RegisterScanSnapService.AppnameExePath = getCallerExePath()
                RegisterScanSnapService.IniPath = getIniPath(appName)
                RegisterScanSnapService.Register()
            End If

            ''buscando info configuracion para la aplicacion
            Dim iniPath = _aplicationData.GetIniPath(appName)
            SimpleLog.Log(String.Format("El ini del datos esta en {0}", iniPath))
            ''borrando el initerior antes de escribir
            System.IO.File.WriteAllText(iniPath, String.Empty)
            ' The file is truncated first, so Generate starts from an empty ini rather than one
            ' left by an earlier scan.
            _generatorIni.Generate(sRequest, iniPath, isDuplex)
            ''inicia el proceso de escaneo
            Dim path_result As String = String.Empty
            Try
                ' Simple maps to a single-sided scan. Every other ScanningSide value sends duplex.
                path_result = _startScan(appName, If(sRequest.Scanning.ScanningSide = EnumScanningSide.Simple, False, True))
                SimpleLog.Log(String.Format("Result ini path {0}", path_result))
            Catch ex As ScanSnap_ScanException
                ' Only ScanSnap_ScanException is converted into a result here. Other exceptions
                ' from the command exchange leave this method.
                Return CreateScanResultFromScannerException(ex)
            End Try

            ' StartScan returns an empty string after a completed scan and release, so the results
            ' are read from the profile's SaveFolder directory.
            If String.IsNullOrEmpty(path_result) Then
                path_result = sRequest.Scanning.SaveFolder
                resultScan = resultReader.getResultIniFile_directory(path_result)
            Else
                resultScan = resultReader.getResultIniFile(path_result)
            End If


        Else
            ' A manager that is neither running nor launchable is reported as a result, not an
            ' exception.
            resultScan.ResulCode = EnumResulScan.ScansnapSoftwareNotRunning
            resultScan.Message = "Scansnap Manager Debe Estar corriendo"
            resultScan.ErrorOcurred = True
            Return resultScan
        End If

        Return resultScan
    End Function

    Private Function _startScan(ByVal name As String, ByVal isduplex As Boolean) As String
        Return StartScan(name, isduplex)
    End Function
    Private Function getCallerExePath() As String
        ' This is the location of the process's entry assembly, which gets registered as the
        ' application to call back.
        Return System.Reflection.Assembly.GetEntryAssembly.Location
    End Function

    ''' <summary>
    ''' For appName "Demo" this gives "&lt;ApplicationData&gt;\Lorvivex\ScanSnapApi\Demo.ini".
    ''' </summary>
    Private Function getIniPath(ByVal appname As String) As String
        Return IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), _
                               "Lorvivex", _
                               "ScanSnapApi", _
                               String.Format("{0}.ini", appname))
    End Function


    ''' <summary>
    ''' Maps the failing stage (ErrorType) and its code to a ResulCode and a numeric message string.
    ''' For example, SendScan_Result with cancel gives ScanCanceled and message "12". A combination
    ''' not listed keeps ErrorOcurred True with the default ResulCode and no message.
    ''' </summary>
    Private Function CreateScanResultFromScannerException(ByVal ex As ScanSnap_ScanException) As ResulScan
        Dim scanResult = New ResulScan() With {.ErrorOcurred = True}

        If ex.ErrorType = EnumScannerErrorType.SendScan_Result Then
            If ex.ErrorCodeScan = EnumSendScanResult.assigned_continue Then
                scanResult.ResulCode = EnumResulScan.ScanIniFileBusy
                scanResult.Message = CStr(11)
            End If

            If ex.ErrorCodeScan = EnumSendScanResult.cancel Then
                scanResult.ResulCode = EnumResulScan.ScanCanceled
                scanResult.Message = CStr(12)
            End If

            If ex.ErrorCodeScan = EnumSendScanResult.AnotherScanRunni Then
                scanResult.ResulCode = EnumResulScan.AnotherScanRunning
                scanResult.Message = CStr(13)
            End If
        End If

        If ex.ErrorType = EnumScannerErrorType.Reserve_Result Then
            ' Within each stage, the checks compare one code against distinct values, so at most
            ' one branch sets the result.
            If ex.ErrorCodeReserve = EnumSendScanResult.assigned_continue Then
                scanResult.ResulCode = EnumResulScan.ScanIniFileBusy
                scanResult.Message = CStr(4)
            End If
            If ex.ErrorCodeReserve = EnumSendScanResult.not_running Then
                scanResult.ResulCode = EnumResulScan.ScansnapSoftwareNotRunning
                scanResult.Message = CStr(6)
            End If
            If ex.ErrorCodeReserve = EnumSendScanResult.cancel Then
                scanResult.ResulCode = EnumResulScan.ScanCanceled
                scanResult.Message = CStr(6)
            End If
        End If

        ''Release_Result
        If ex.ErrorType = EnumScannerErrorType.Release_Result Then
            If ex.ErrorCodeRelease = EnumSendScanResult.assigned_continue Then
                scanResult.ResulCode = EnumResulScan.ScanIniFileBusy
                scanResult.Message = CStr(7)
            End If
            If ex.ErrorCodeRelease = EnumSendScanResult.manager_busy Then
                scanResult.ResulCode = EnumResulScan.ScanSnapManagerBusy
                scanResult.Message = CStr(8)
            End If
            If ex.ErrorCodeRelease = EnumSendScanResult.failed Then
                scanResult.ResulCode = EnumResulScan.ScanFailed
                scanResult.Message = CStr(9)
            End If
            If ex.ErrorCodeRelease = EnumSendScanResult.cancel Then
                scanResult.ResulCode = EnumResulScan.ScanCanceled
                scanResult.Message = CStr(10)
            End If
        End If


        Return scanResult
    End Function

    ''' <summary>
    ''' In Normal format, the name switches to Compact with a four-digit counter and the ".tif"
    ''' extension removed. In any other format, the name is the current time's default string with
    ''' spaces, slashes and colons removed, so its exact form follows the current culture.
    ''' </summary>
    Private Sub setNameFile(ByRef scanninngClass As ScanningClass)
        If scanninngClass.FileNameFormat = EnumFileNameFormat.Normal Then
            scanninngClass.FileNameFormat = EnumFileNameFormat.Compact
            scanninngClass.FileCounterDigits = EnumFileCounterDigits.FourDigits
            scanninngClass.FileName = scanninngClass.FileName.Replace(".tif", "")

        Else
            scanninngClass.FileName = DateTime.Now.ToString.Replace(" ", String.Empty)
            scanninngClass.FileName = scanninngClass.FileName.Replace("/", String.Empty)
            scanninngClass.FileName = scanninngClass.FileName.Replace(":", String.Empty)
        End If

    End Sub

    ''' <summary>
    ''' determina sin scansnap manager esta corriendo
    ''' </summary>
    Private Function isRunScanSnapManager() As Boolean
        ' A zero handle means no window of the manager's class exists. The launcher's answer then
        ' decides the result.
        Dim hwnd = ScanDllImport.FindWindow(_scanSnapNameWindow, vbNullString)
        If hwnd = IntPtr.Zero Then
            SimpleLog.Log("ScanSnap no está corriendo intentado lanzar...")
            Return LanzarScanSnapFujitsuSoftware.Lanzar
        End If
        Return True
    End Function

    Private Function sendReserveCommand(ByVal appName As String) As EnumReserveCommandResul
        ' Mode 0 is the reserve request, and the release below sends mode 1 through the same
        ' message layout. The window is looked up again on each call, so a manager restarted after
        ' the first check is still found.
        Return SendControlCommand(ScanDllImport.FindWindow(_scanSnapNameWindow, vbNullString), 0, appName)
    End Function
    Private Function sendScanCommand(ByVal ScanInDuplex As Boolean) As EnumSendScanResult
        Return SendStartScan(ScanDllImport.FindWindow(_scanSnapNameWindow, vbNullString), ScanInDuplex)
    End Function
    Private Function SendReleaseCommand(ByVal appName As String) As EnumReleaseResul
        Return SendControlCommand(ScanDllImport.FindWindow(_scanSnapNameWindow, vbNullString), 1, appName)
    End Function
    Private Function StartScan(ByVal appName As String, ByVal scanDuplex As Boolean) As String
        ''desnormaliza el nombre del proceso, esto es por si se encuentra en modo depuracion
        appName = Process.GetCurrentProcess().ProcessName.Replace(".vshost", String.Empty)
        ' The passed-in appName has been replaced by the process name at this point, so reserve
        ' and release identify the process, while registration used the caller's name.
        Dim retorno As EnumReserveCommandResul = sendReserveCommand(appName), retornoScan As EnumSendScanResult, releaseResultado As EnumReleaseResul
        Select Case retorno
            ' Scanning goes ahead only when the reserve answer is ready or assigned_continue. Any
            ' other answer throws a Reserve_Result exception below without scanning or releasing.
            Case EnumReserveCommandResul.ready, EnumReserveCommandResul.assigned_continue
                retornoScan = sendScanCommand(scanDuplex)
                If retornoScan <> EnumSendScanResult.complete Then
                    Dim ex As New ScanSnap_ScanException("Ocurrió un error al intentar escanear. La operación terminó con un valor: " & retornoScan.ToString())
                    ex.ErrorType = EnumScannerErrorType.SendScan_Result
                    ex.ErrorCodeScan = retornoScan

                    ' A failed scan still sends release so the manager is not left reserved for
                    ' this process. If the release call itself throws, that Release_Result
                    ' exception replaces the scan error.
                    Try '' Llamar al codigo de libe3ación
                        SendReleaseCommand(appName)
                    Catch exRep As Exception
                        Dim exRelease As New ScanSnap_ScanException("Ocurrió un error al intentar reservar el scanner para su uso. La operación terminó con un valor: " & releaseResultado.ToString())
                        exRelease.ErrorCodeRelease = releaseResultado
                        exRelease.ErrorType = EnumScannerErrorType.Release_Result
                        Throw exRelease
                    End Try
                    Throw ex
                Else ''entonces llama a la funcion de release
                    ' After a complete scan, release must also report complete. Otherwise the scan
                    ' counts as failed with a Release_Result exception.
                    releaseResultado = SendReleaseCommand(appName)
                    If releaseResultado <> EnumReleaseResul.complete Then
                        Dim ex As New ScanSnap_ScanException("Ocurrió un error en el release del dispositivo. La operación terminó con un valor: " & releaseResultado.ToString())
                        ex.ErrorCodeRelease = releaseResultado
                        ex.ErrorType = EnumScannerErrorType.Release_Result
                        Throw ex
                    End If
                    Return ""
                End If
            Case Else
                Dim ex As New ScanSnap_ScanException("Ocurrió un error al intentar reservar el scanner para su uso. La operación terminó con un valor: " & retorno.ToString())
                ex.ErrorType = EnumScannerErrorType.Reserve_Result
                ex.ErrorCodeReserve = retorno
                Throw ex
        End Select
    End Function

    ''' <summary>
    ''' The data is marshalled into CoTaskMem and sent with SendMessage, which returns only after
    ''' the manager handles WM_COPYDATA. That is why the buffer can be freed right after the call
    ''' returns.
    ''' </summary>
    Private Function SendControlCommand(ByVal hWnd As IntPtr, ByVal mode As Int32, ByVal appName As String) As Int32
        Dim res As UInt32
        Dim dStruct As New ScanDllImport.COPYDATASTRUCT()
        dStruct.dwData = 2
        Dim ssn As New SS_NOTIFY
        ssn.Mode = mode
        ' The array holds 256 bytes, while the marshalled field takes 255. An ASCII name longer
        ' than 256 bytes makes Array.Copy throw, and non-ASCII characters are encoded as "?".
        ssn.AppName = New Byte(255) {}
        Dim ns() As Byte = System.Text.Encoding.ASCII.GetBytes(appName)
        Array.Copy(ns, ssn.AppName, ns.Length)
        dStruct.lpData = Marshal.AllocCoTaskMem(Marshal.SizeOf(ssn))
        Marshal.StructureToPtr(ssn, dStruct.lpData, True)
        ' With Pack 4, SS_NOTIFY is 4 bytes of Mode plus 255 name bytes, 259 in all, padded to
        ' 260.
        dStruct.cbData = Marshal.SizeOf(ssn)

        ' WM_COPYDATA
        res = ScanDllImport.SendMessage(hWnd, ScanDllImport.WM_COPYDATA, 0UI, dStruct)
        Marshal.FreeCoTaskMem(dStruct.lpData)
        ' The unsigned SendMessage result is returned as Int32 and then read by the callers as
        ' their result enums.
        Return res
    End Function

    ''' <summary>
    ''' Uses the same allocate, send and free sequence as SendControlCommand, but with dwData 3 and
    ''' an SS_SCAN payload.
    ''' </summary>
    Private Function SendStartScan(ByVal hWnd As IntPtr, ByVal ScanInDuplex As Boolean) As Int32
        Dim res As UInt32
        Dim dStruct As New ScanDllImport.COPYDATASTRUCT()
        dStruct.dwData = 3
        Dim ssn As New SS_SCAN
        ssn.Mode = 0
        ' A Boolean field marshals by default as a 4-byte Win32 BOOL, so duplex is sent as 1 and
        ' simplex as 0.
        ssn.ScanningSide = ScanInDuplex
        dStruct.lpData = Marshal.AllocCoTaskMem(Marshal.SizeOf(ssn))
        Marshal.StructureToPtr(ssn, dStruct.lpData, True)
        dStruct.cbData = Marshal.SizeOf(ssn)

        ' WM_COPYDATA
        res = ScanDllImport.SendMessage(hWnd, ScanDllImport.WM_COPYDATA, 0UI, dStruct)
        Marshal.FreeCoTaskMem(dStruct.lpData)
        Return res

    End Function


    ''' <summary>
    ''' The layout must match what the manager reads from the WM_COPYDATA payload. Field order and
    ''' packing therefore set the byte offsets.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=4)> _
    Private Structure SS_NOTIFY
        Public Mode As Int32
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=255)> _
        Public AppName() As Byte
    End Structure

    ''' <summary>
    ''' Mode followed by the 4-byte BOOL gives an 8-byte payload.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential, Pack:=4)> _
    Private Structure SS_SCAN
        Public Mode As Int32
        Public ScanningSide As Boolean
    End Structure

End Class
