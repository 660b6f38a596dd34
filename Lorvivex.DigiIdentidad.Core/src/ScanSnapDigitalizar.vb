' Drives a ScanSnap scan: it registers the application with the scanner service, lists connected
' devices and runs a scan into a folder. DigitalizarScanSnap picks a device profile from the
' configured scanner name. Each SetDefaultOptions method rebuilds the shared ScanSnap_iniProfile
' field, and the scan call then reads that field, so a profile method must run before Scan within
' the same call. The scanner's result code becomes a Resultado. For the SV600 with both faces
' wanted, the scanned files go through ScanSnapSV600_Intercalador, and after every successful scan
' the files are copied to a debug folder when one is available.
Imports Lorvivex.Services.ScanSnap.Interfaces
Imports Lorvivex.Data.ScanSnap.Entities
Imports System.IO

Friend Class ScanSnapDigitalizar

    Private ScanSnap_ScanningService As IStartScanningService
    Private ScanSnap_RegisterService As IregistryAplicationService
    ''' <summary>
    ''' Holds the profile handed to Scan; each SetDefaultOptions method replaces it with a new
    ''' ScanProfile, so settings never carry over from an earlier scan's device.
    ''' </summary>
    Private ScanSnap_iniProfile As New ScanProfile
    ''' <summary>
    ''' Last scan result; overwritten by every Scan call and read right after for its code, message
    ''' and file list.
    ''' </summary>
    Private ScanSnap_resul As New ResulScan
    Private ScanSnap_factory As New ServiceFactory


    ''' <summary>
    ''' Per-process profile path, built only in RegistrarAplicacionLlamante; StrNomAplication is
    ''' also recomputed at the start of each scan.
    ''' </summary>
    Private RutaIni As String
    Private StrNomAplication As String

    Public Property RecortePorTamaño As Boolean = False

    ''' <summary>
    ''' Registers this application with the scanner service under a per-process profile path.
    ''' Any exception is logged, not passed on: the caller (the EscanerNombre setter of Config) has
    ''' no way to report it and the user interface sets that property without a handler.
    ''' </summary>
    Friend Sub RegistrarAplicacionLlamante()
        Try
            Dim RutaLorvivex As String
            RutaLorvivex = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            ' Appends the separator only when absent, so the folder names below are never joined
            ' without one or with a doubled backslash.
            If Not RutaLorvivex.EndsWith("\") Then RutaLorvivex &= "\"
            RutaLorvivex &= "Lorvivex\DigiIdentidad\"

            ' Strips the ".vshost" hosting suffix so a run named "App.vshost" registers under the
            ' same name, "App", as a normal run.
            StrNomAplication = Diagnostics.Process.GetCurrentProcess.ProcessName.Replace(".vshost", String.Empty)

            ' The result looks like
            ' "<AppData>\Lorvivex\DigiIdentidad\App.ScanSnapProfile.ini".
            RutaIni = RutaLorvivex & StrNomAplication & ".ScanSnapProfile.ini"

            ' SetAplicationData runs before RegistrarAplicacionEnRegistro so the registration is
            ' made with this process's profile path.
            ScanSnap_RegisterService = ScanSnap_factory.CreateRegistryAplicationService
            ScanSnap_RegisterService.SetAplicationData(RutaIni)
            ScanSnap_RegisterService.RegistrarAplicacionEnRegistro()

        Catch ex As Exception
            SimpleLog.Log("Error al registrar la aplicación en ScanSnap: " & ex.Message, False)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the connected devices as text via each enum's ToString; any failure from the factory
    ''' or service is swallowed, so the caller gets whatever was added before it, possibly an empty
    ''' list, and can't tell an error from no device.
    ''' </summary>
    Public Function DetectarListaScanSnapEnLinea() As List(Of String)
        Dim list As New List(Of String)
        Dim InfoScanSnapService As IInfoScanSnapService
        Try
            InfoScanSnapService = ScanSnap_factory.CreateInfoScanSnapService()
            For Each escaner In InfoScanSnapService.ListAvailablesScanSnapDevices
                list.Add(escaner.ToString)
            Next
        Catch ex As Exception
        End Try
        Return list
    End Function

    ''' <summary>
    ''' Same query as DetectarListaScanSnapEnLinea, but returns the enum values directly and lets
    ''' any exception from the factory or service reach the caller.
    ''' </summary>
    Public Function DetectarScanSnapEnLinea() As List(Of EnumScanSnapDevices)
        Return ScanSnap_factory.CreateInfoScanSnapService.ListAvailablesScanSnapDevices
    End Function


    ''' <summary>
    ''' Runs one scan into the given folder and reports it as a Resultado. A null or empty folder
    ''' falls back to the configured temporary folder; if that is also empty the method returns
    ''' ErrorRutas without scanning. Scanner result code 0 gives Correcto, 1 gives RC_CANCEL, and
    ''' anything else gives General with the scanner's message. Any exception, including a null
    ''' scanner name reaching ToLower, gives RC_FAILURE with the exception text.
    ''' </summary>
    Public Function DigitalizarScanSnap(strProcesarRutaCarpetaOriginales As String) As Resultado
        Dim Res As New Resultado
        Try
            StrNomAplication = Diagnostics.Process.GetCurrentProcess.ProcessName.Replace(".vshost", String.Empty)

            ' A fresh scanning service per call; nothing from a previous scan's service is reused.
            ScanSnap_ScanningService = ScanSnap_factory.CreateStartScanningService

            If String.IsNullOrEmpty(strProcesarRutaCarpetaOriginales) Then
                strProcesarRutaCarpetaOriginales = Lorvivex.DigiIdentidad.Core.Configuracion.Configuracion.RutaCarpetaTemporal
                If String.IsNullOrEmpty(strProcesarRutaCarpetaOriginales) Then
                    Res.Codigo = EResultado.ErrorRutas
                    Res.Texto = "No se tiene acceso a la carpeta archivos Temporales"
                    Return Res
                Else
                    ' EliminarImagenesTemporales is called only on this fallback path, never for a
                    ' folder supplied by the caller.
                    EliminarImagenesTemporales()
                End If
            End If

            ' Normalises the configured name for the Select below: "ScanSnap_iX1600" lowercases to
            ' "scansnap_ix1600" and loses the prefix, giving "ix1600". Replace removes the prefix
            ' wherever it appears, not only at the start.
            Dim nameScanSnap = Lorvivex.DigiIdentidad.Core.Configuracion.Configuracion.GetEscanerNombre.ToLower().Replace("scansnap_", "")

            SimpleLog.Log("El nombre del ScanSnap Seleccionado es: " & nameScanSnap, False)

            ' Several models share a profile; "other", an empty name and any unrecognised name all
            ' fall back to the iX100 profile.
            Select Case nameScanSnap
                Case "ix1600", "ix1500", "ix1400"
                    SetDefaultOptionsToIX1500ForDigiIdentidad(strProcesarRutaCarpetaOriginales)

                Case "ix500", "s300", "s1500", "s1300"
                    SetDefaultOptionsToIX500ForDigiIdentidad(strProcesarRutaCarpetaOriginales)

                Case "ix100"
                    SimpleLog.Log("Se selecciona perfil para ix100", False)
                    SetDefaultOptionsToIx100ForDigiIdentidad(strProcesarRutaCarpetaOriginales)

                Case "sv600"
                    SimpleLog.Log("Se selecciona perfil para sv600", False)
                    SetDefaultOptionsToSV600ForDigiIdentidad(strProcesarRutaCarpetaOriginales)

                Case "s1100", "s1100i"
                    SimpleLog.Log("Se selecciona perfil para s1100, s1100i", False)
                    SetDefaultOptionsToS1100ForDigiIdentidad(strProcesarRutaCarpetaOriginales)

                Case "other"
                    SetDefaultOptionsToIx100ForDigiIdentidad(strProcesarRutaCarpetaOriginales)

                Case Else
                    SetDefaultOptionsToIx100ForDigiIdentidad(strProcesarRutaCarpetaOriginales)

            End Select

            SimpleLog.Log("Cargando Ensamblado: " & System.Reflection.Assembly.GetEntryAssembly.GetName.Name, False)
            SimpleLog.Log("ScanSnap_iniProfile SaveFolder: " & ScanSnap_iniProfile.Scanning.SaveFolder, False)

            ' Scan reads ScanSnap_iniProfile as left by the profile method chosen above, and
            ' identifies the caller by the entry assembly's name rather than by the
            ' StrNomAplication process name.
            ScanSnap_resul = ScanSnap_ScanningService.Scan(System.Reflection.Assembly.GetEntryAssembly.GetName.Name, ScanSnap_iniProfile)

            If ScanSnap_resul.ResulCode = 0 Then
                Res.Codigo = EResultado.Correcto

                ' Only the SV600 in two-face mode hands its files to ScanSnapSV600_Intercalador.
                ' Its Resultado replaces the Correcto set above, so its code and text are what the
                ' caller sees.
                If nameScanSnap = "sv600" Then
                    If Not ProcesarUnaSolaCara Then
                        Dim digi As New ScanSnapSV600_Intercalador
                        Res = digi.MoverListaArchivos(ScanSnap_resul.ScannedFiles, strProcesarRutaCarpetaOriginales)
                    End If
                End If

                ' Gestionar modo Debug completo
                Me.GestionarModoDebug(ScanSnap_resul.ScannedFiles)

            ElseIf ScanSnap_resul.ResulCode = 1 Then
                Res.Codigo = EResultado.RC_CANCEL
            Else

                Res.Codigo = EResultado.General
                ' vbCr puts the scanner's own message on a new line after the generic text.
                Res.Texto = "Error desconocido al comunicar con " & nameScanSnap & ". Pruebe a reiniciar el dispositivo" & vbCr & ScanSnap_resul.Message

            End If
        Catch ex As Exception
            Res.Codigo = EResultado.RC_FAILURE
            Res.Texto = "Error general: " & vbCr & ex.Message
        End Try

        Return Res

    End Function

    ''' <summary>
    ''' Profile for iX1600, iX1500 and iX1400: a two-sided feed unless ProcesarUnaSolaCara is set,
    ''' no deskew, and PDF output on A4. Apart from the Device value it matches the iX500 profile
    ''' setting for setting.
    ''' </summary>
    Private Sub SetDefaultOptionsToIX1500ForDigiIdentidad(strProcesarRutaCarpetaOriginales As String)
        ScanSnap_iniProfile = New ScanProfile

        ScanSnap_iniProfile.Scanning.Device = EnumScanSnapDevices.IX1500
        ScanSnap_iniProfile.Info.IFVersion = 1
        ScanSnap_iniProfile.Launch.WithoutLaunch = EnumWithoutLaunch.On
        ScanSnap_iniProfile.Scanning.BlankPageSkip = EnumBlankPageSkip.Off
        ScanSnap_iniProfile.Scanning.BWBrightness = EnumBWBrightness.Auto
        ScanSnap_iniProfile.Scanning.ColorMode = EnumColorMode.EnhanceColor
        ScanSnap_iniProfile.Scanning.Compression = EnumCompression.CompressedHigh
        ScanSnap_iniProfile.Scanning.ContinueScan = EnumContinueScan.Off
        ScanSnap_iniProfile.Scanning.Deskew = EnumDeskew.Off
        ScanSnap_iniProfile.Scanning.FaceUp = EnumFaceUp.Off
        ScanSnap_iniProfile.Scanning.FileNameFormat = EnumFileNameFormat.ProfileNameDate
        ScanSnap_iniProfile.Scanning.Format = EnumFormat.PDF
        ScanSnap_iniProfile.Scanning.HighCompression = EnumHighCompression.Off
        ScanSnap_iniProfile.Scanning.LinearScan = EnumLinearScan.Off
        ScanSnap_iniProfile.Scanning.MultiFeedControl = EnumMultiFeedControl.Off
        ScanSnap_iniProfile.Scanning.PaperSize = EnumPaperSize.A4
        ScanSnap_iniProfile.Scanning.ReduceBleedThrough = EnumReduceBleedThrough.Off
        ScanSnap_iniProfile.Scanning.Rotation = 0
        ScanSnap_iniProfile.Scanning.ScanMode = EnumScanMode.TextPhoto
        If ProcesarUnaSolaCara Then
            ScanSnap_iniProfile.Scanning.ScanningSide = EnumScanningSide.OneSide
        Else
            ScanSnap_iniProfile.Scanning.ScanningSide = EnumScanningSide.TwoSide
        End If

        ScanSnap_iniProfile.Scanning.SaveFolder = strProcesarRutaCarpetaOriginales
    End Sub
    ''' <summary>
    ''' SV600 profile: always one side per pass, with deskew and MultiCrop on. When both faces are
    ''' wanted, ContinueScan is switched on instead of a two-sided setting, and DigitalizarScanSnap
    ''' later passes the resulting files to ScanSnapSV600_Intercalador.
    ''' </summary>
    Public Sub SetDefaultOptionsToSV600ForDigiIdentidad(strProcesarRutaCarpetaOriginales As String)
        ScanSnap_iniProfile = New ScanProfile

        ScanSnap_iniProfile.Scanning.Device = EnumScanSnapDevices.SV600
        ScanSnap_iniProfile.Info.IFVersion = 1
        ScanSnap_iniProfile.Launch.WithoutLaunch = EnumWithoutLaunch.On
        ScanSnap_iniProfile.Scanning.ColorMode = EnumColorMode.EnhanceColor
        ScanSnap_iniProfile.Scanning.Compression = EnumCompression.CompressedHigh
        ScanSnap_iniProfile.Scanning.ContinueScan = If(ProcesarUnaSolaCara, EnumContinueScan.Off, EnumContinueScan.On)
        ScanSnap_iniProfile.Scanning.Deskew = EnumDeskew.On
        ScanSnap_iniProfile.Scanning.FileNameFormat = EnumFileNameFormat.ProfileNameDate
        ScanSnap_iniProfile.Scanning.Format = EnumFormat.PDF
        ScanSnap_iniProfile.Scanning.HighCompression = EnumHighCompression.Off
        ScanSnap_iniProfile.Scanning.LinearScan = EnumLinearScan.Off
        ScanSnap_iniProfile.Scanning.MultiCrop = EnumMultiCrop.On
        ScanSnap_iniProfile.Scanning.MultiFeedControl = EnumMultiFeedControl.Off

        ScanSnap_iniProfile.Scanning.PaperSize = EnumPaperSize.A4
        ' MultiPreCorrection follows the glMostrarVentanaProgresoEscaner flag rather than the one-
        ' or two-face choice.
        ScanSnap_iniProfile.Scanning.MultiPreCorrection = If(glMostrarVentanaProgresoEscaner = True, EnumMultiPreCorrection.On, EnumMultiPreCorrection.Off)
        ScanSnap_iniProfile.Scanning.ReduceBleedThrough = EnumReduceBleedThrough.Off
        ScanSnap_iniProfile.Scanning.Rotation = EnumRotation.Off
        ScanSnap_iniProfile.Scanning.ScanMode = EnumScanMode.TextPhoto

        ScanSnap_iniProfile.Scanning.ScanningSide = EnumScanningSide.OneSide
        ScanSnap_iniProfile.Scanning.SaveFolder = strProcesarRutaCarpetaOriginales
        ScanSnap_iniProfile.Scanning.HighQualityImage = EnumHighQualityImage.On
        ScanSnap_iniProfile.Scanning.PaperType = EnumPaperType.Office
        ScanSnap_iniProfile.Scanning.TextOnlyDocument = EnumTextOnlyDocument.On

    End Sub

    ''' <summary>
    ''' Used for iX500, S300, S1500 and S1300; the Device field is IX500 for all of them, whichever
    ''' of those models is configured.
    ''' </summary>
    Public Sub SetDefaultOptionsToIX500ForDigiIdentidad(strProcesarRutaCarpetaOriginales As String)
        ScanSnap_iniProfile = New ScanProfile

        ScanSnap_iniProfile.Scanning.Device = EnumScanSnapDevices.IX500
        ScanSnap_iniProfile.Info.IFVersion = 1
        ScanSnap_iniProfile.Launch.WithoutLaunch = EnumWithoutLaunch.On
        ScanSnap_iniProfile.Scanning.BlankPageSkip = EnumBlankPageSkip.Off
        ScanSnap_iniProfile.Scanning.BWBrightness = EnumBWBrightness.Auto
        ScanSnap_iniProfile.Scanning.ColorMode = EnumColorMode.EnhanceColor
        ScanSnap_iniProfile.Scanning.Compression = EnumCompression.CompressedHigh
        ScanSnap_iniProfile.Scanning.ContinueScan = EnumContinueScan.Off
        ScanSnap_iniProfile.Scanning.Deskew = EnumDeskew.Off
        ScanSnap_iniProfile.Scanning.FaceUp = EnumFaceUp.Off
        ScanSnap_iniProfile.Scanning.FileNameFormat = EnumFileNameFormat.ProfileNameDate
        ScanSnap_iniProfile.Scanning.Format = EnumFormat.PDF
        ScanSnap_iniProfile.Scanning.HighCompression = EnumHighCompression.Off
        ScanSnap_iniProfile.Scanning.LinearScan = EnumLinearScan.Off
        ScanSnap_iniProfile.Scanning.MultiFeedControl = EnumMultiFeedControl.Off
        ScanSnap_iniProfile.Scanning.PaperSize = EnumPaperSize.A4
        ScanSnap_iniProfile.Scanning.ReduceBleedThrough = EnumReduceBleedThrough.Off
        ScanSnap_iniProfile.Scanning.Rotation = 0
        ScanSnap_iniProfile.Scanning.ScanMode = EnumScanMode.TextPhoto

        If ProcesarUnaSolaCara Then
            ScanSnap_iniProfile.Scanning.ScanningSide = EnumScanningSide.OneSide
        Else
            ScanSnap_iniProfile.Scanning.ScanningSide = EnumScanningSide.TwoSide
        End If

        ScanSnap_iniProfile.Scanning.SaveFolder = strProcesarRutaCarpetaOriginales
    End Sub
    ''' <summary>
    ''' Profile for S1100 and S1100i: ScanningSide stays OneSide whatever the face choice, and only
    ''' ContinueScan follows ProcesarUnaSolaCara, switching on when both faces are wanted.
    ''' </summary>
    Public Sub SetDefaultOptionsToS1100ForDigiIdentidad(strProcesarRutaCarpetaOriginales As String)
        ScanSnap_iniProfile = New ScanProfile

        ScanSnap_iniProfile.Scanning.Device = EnumScanSnapDevices.S1100
        ScanSnap_iniProfile.Info.IFVersion = 1
        ScanSnap_iniProfile.Launch.WithoutLaunch = EnumWithoutLaunch.On
        ScanSnap_iniProfile.Scanning.BlankPageSkip = EnumBlankPageSkip.Off
        ScanSnap_iniProfile.Scanning.BWBrightness = EnumBWBrightness.Auto
        ScanSnap_iniProfile.Scanning.ColorMode = EnumColorMode.EnhanceColor
        ScanSnap_iniProfile.Scanning.Compression = EnumCompression.CompressedHigh
        ScanSnap_iniProfile.Scanning.ContinueScan = If(ProcesarUnaSolaCara, EnumContinueScan.Off, EnumContinueScan.On)
        ScanSnap_iniProfile.Scanning.Deskew = EnumDeskew.Off
        ScanSnap_iniProfile.Scanning.FaceUp = EnumFaceUp.Off
        ScanSnap_iniProfile.Scanning.FileNameFormat = EnumFileNameFormat.ProfileNameDate
        ScanSnap_iniProfile.Scanning.Format = EnumFormat.PDF
        ScanSnap_iniProfile.Scanning.HighCompression = EnumHighCompression.Off
        ScanSnap_iniProfile.Scanning.LinearScan = EnumLinearScan.Off
        ScanSnap_iniProfile.Scanning.MultiFeedControl = EnumMultiFeedControl.Off
        ScanSnap_iniProfile.Scanning.PaperSize = EnumPaperSize.A4
        ScanSnap_iniProfile.Scanning.ReduceBleedThrough = EnumReduceBleedThrough.Off
        ScanSnap_iniProfile.Scanning.Rotation = 0
        ScanSnap_iniProfile.Scanning.ScanMode = EnumScanMode.TextPhoto

        ScanSnap_iniProfile.Scanning.ScanningSide = EnumScanningSide.OneSide

        ScanSnap_iniProfile.Scanning.SaveFolder = strProcesarRutaCarpetaOriginales
    End Sub

    ''' <summary>
    ''' Also the fallback profile for "other" and unrecognised names, so an unknown model is driven
    ''' with Device set to IX100. Like the S1100 profile it keeps OneSide and turns ContinueScan on
    ''' when both faces are wanted; in addition it sets AutoComposite off.
    ''' </summary>
    Public Sub SetDefaultOptionsToIx100ForDigiIdentidad(strProcesarRutaCarpetaOriginales As String)
        ScanSnap_iniProfile = New ScanProfile
        ScanSnap_iniProfile.Scanning.Device = EnumScanSnapDevices.IX100
        ScanSnap_iniProfile.Info.IFVersion = 1
        ScanSnap_iniProfile.Launch.WithoutLaunch = EnumWithoutLaunch.On
        ScanSnap_iniProfile.Scanning.AutoComposite = EnumAutoComposite.Off
        ScanSnap_iniProfile.Scanning.BlankPageSkip = EnumBlankPageSkip.Off
        ScanSnap_iniProfile.Scanning.BWBrightness = EnumBWBrightness.Auto
        ScanSnap_iniProfile.Scanning.ColorMode = EnumColorMode.EnhanceColor
        ScanSnap_iniProfile.Scanning.Compression = EnumCompression.CompressedHigh
        ScanSnap_iniProfile.Scanning.ContinueScan = If(ProcesarUnaSolaCara, EnumContinueScan.Off, EnumContinueScan.On)
        ScanSnap_iniProfile.Scanning.Deskew = EnumDeskew.Off
        ScanSnap_iniProfile.Scanning.FaceUp = EnumFaceUp.Off
        ScanSnap_iniProfile.Scanning.FileNameFormat = EnumFileNameFormat.ProfileNameDate
        ScanSnap_iniProfile.Scanning.Format = EnumFormat.PDF
        ScanSnap_iniProfile.Scanning.HighCompression = EnumHighCompression.Off
        ScanSnap_iniProfile.Scanning.LinearScan = EnumLinearScan.Off
        ScanSnap_iniProfile.Scanning.MultiFeedControl = EnumMultiFeedControl.Off
        ScanSnap_iniProfile.Scanning.PaperSize = EnumPaperSize.A4
        ScanSnap_iniProfile.Scanning.ReduceBleedThrough = EnumReduceBleedThrough.Off
        ScanSnap_iniProfile.Scanning.Rotation = 0
        ScanSnap_iniProfile.Scanning.ScanMode = EnumScanMode.TextPhoto
        ScanSnap_iniProfile.Scanning.ScanningSide = EnumScanningSide.OneSide
        ScanSnap_iniProfile.Scanning.SaveFolder = strProcesarRutaCarpetaOriginales
    End Sub
    ''' <summary>
    ''' Copies each scanned file, by file name, into the folder from GetNombreRutaTemp_DEBUG. An
    ''' empty path from that call ends the loop, so the remaining files are not copied.
    ''' </summary>
    Private Sub GestionarModoDebug(list As List(Of String))

        Dim j As Integer = 0

        For Each item In list
            Dim PathDebug As String
            ' Fetched anew on each pass of the loop rather than once before it.
            PathDebug = GetNombreRutaTemp_DEBUG()

            If String.IsNullOrEmpty(PathDebug) Then Exit Sub
            Dim rutaSinArchivo As String
            Dim Archivo As String
            Dim pathDest As String


            rutaSinArchivo = System.IO.Path.GetDirectoryName(item)
            Archivo = System.IO.Path.GetFileName(item)
            ' Plain concatenation: PathDebug must already end in a separator, or the file name is
            ' glued onto the folder name.
            pathDest = PathDebug & Archivo
            Try
                ' File.Copy without overwrite throws when the target already exists. The empty
                ' Catch skips that file, and any other failed copy, and moves on to the next.
                IO.File.Copy(item, pathDest)
            Catch ex As Exception

            End Try

            j += 1
        Next

    End Sub

End Class
