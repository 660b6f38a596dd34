' Appends timestamped lines to one log file and manages its rotated copies. The shared constructor
' runs once, before first use. It takes the path from Core configuration. It renames a log last
' written on an earlier day to a dated copy, then deletes old dated copies. Log builds a header
' naming the calling method and appends the line, retrying briefly while another writer holds the
' file. Every step swallows its own exceptions, so logging never throws to callers.
Imports System.Text
Imports System.Reflection
Imports System.IO
Imports System.Diagnostics
Imports System.Threading
Imports System.Text.RegularExpressions
Imports Lorvivex.DigiIdentidad.Core

''' <summary>
''' <para>Verisión 1.2.</para>
''' Implementa un log sencillo.
''' </summary>
Friend Class SimpleLog

    ''' <summary>
    ''' Taken from the initial path only, so the cleanup pattern keeps using the original name even
    ''' after LogPath is changed.
    ''' </summary>
    Private Shared _basename As Object = String.Empty
    Private Shared _logPath As String = String.Empty

    Shared Sub New()
        Dim currentProcess = Process.GetCurrentProcess()

        _logPath = Core.Configuracion.Configuracion.RutaDelArchivoDeLog()
        _basename = Path.GetFileNameWithoutExtension(_logPath)

        'Renombramos el fichero log actual añadiremos una fecha al final, 
        'pero solo tiene sentido si es de una fecha inferior
        Try
            If File.Exists(_logPath) Then
                Dim actualFileInfo As New FileInfo(_LogPath)
                Dim lastWriteDate As Date = actualFileInfo.LastWriteTime

                ' A file last written today is kept and appended to. An older one becomes
                ' name.yyyyMMdd.ext, using its last-write date.
                If lastWriteDate.Date <> Date.Today Then
                    Dim copyName = _basename & "." & lastWriteDate.ToString("yyyyMMdd") & Path.GetExtension(_LogPath)
                    Dim copyPath = Path.Combine(LogDirectoryPath, copyName)

                    Dim dia = 1
                    ' If that copy already exists, suffixes -1, -2 and so on are tried in turn
                    ' until one is free, so earlier copies are never overwritten.
                    While File.Exists(copyPath)
                        copyName = _basename & "." & lastWriteDate.ToString("yyyyMMdd") & "-" & dia & Path.GetExtension(_LogPath)
                        copyPath = Path.Combine(LogDirectoryPath, copyName)
                        dia += 1
                    End While

                    File.Move(_LogPath, copyPath)
                End If
            End If

            ' Runs even when no rotation happened; any failure here or above is ignored and
            ' logging simply continues.
            LimpiarLogsAntiguos(15)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Log writes to whatever path is set here. LogDirectoryPath follows it, but the rotation done
    ''' in the constructor does not repeat.
    ''' </summary>
    Public Shared Property LogPath() As String
        Get
            Return _LogPath
        End Get
        Set(ByVal Value As String)
            _LogPath = Value
        End Set
    End Property

    Public Shared ReadOnly Property LogDirectoryPath() As String
        Get
            Return Path.GetDirectoryName(_logPath)
        End Get
    End Property

    ''' <summary>
    ''' Builds the missing chain top-down. For a\b\c where only a exists, c is pushed, then b is
    ''' created and c is popped and created.
    ''' </summary>
    Private Shared Sub CreateDirectoryBubble(ByVal strDirPath As String)
        If Not Directory.Exists(strDirPath) Then
            Dim pending As Stack(Of String) = New Stack(Of String)
            While True
                Dim parentDirectory As String = Path.GetDirectoryName(strDirPath)
                If Not Directory.Exists(parentDirectory) Then
                    pending.Push(strDirPath)
                    strDirPath = parentDirectory
                Else
                    Directory.CreateDirectory(strDirPath)
                    If pending.Count = 0 Then
                        Exit While
                    End If

                    strDirPath = pending.Pop
                End If
            End While
        End If
    End Sub

    ''' <summary>
    ''' When the header cannot be built, the line starts with a space followed by the message.
    ''' </summary>
    Public Shared Sub Log(ByVal strMensaje As String, Optional ByVal logStackTrace As Boolean = False)
        Dim stringToAppend As String = ConstruirCabecera() & " " & strMensaje

        ' Escribe en el log
        'Para escribir en el log hemos de conseguir que nadie más tenga abierto el flujo
        ' y nosotros nos aseguramos declaradamente de que  lo tendremos el último
        Dim ingnoreExceptions = Debugger.IsAttached

        Try
            Dim dir As String = Path.GetDirectoryName(_logPath)
            If Not Directory.Exists(dir) Then
                CreateDirectoryBubble(dir)
            End If

            ' One first attempt plus up to ten retries 25 ms apart, about 250 ms in total; after
            ' that the message is dropped silently.
            Dim numIntentosEscritura As Integer = 1
            While True
                Try
                    ' FileShare.Read lets readers open the log while this writes, but another
                    ' writer makes the open fail, which triggers a retry.
                    Using fs As New FileStream(_logPath, FileMode.Append, FileAccess.Write, FileShare.Read)
                        Using tw As New StreamWriter(fs, Encoding.Unicode)
                            tw.WriteLine(stringToAppend) 'Add one line to the end of the file
                            If (logStackTrace) Then
                                Dim stacktrace As New StackTrace()
                                tw.WriteLine(stacktrace.ToString())
                            End If
                        End Using
                    End Using
                    Exit While
                Catch ex As Exception
                    If numIntentosEscritura <= 10 Then
                        Thread.Sleep(25)
                        numIntentosEscritura += 1
                    Else
                        Exit While
                    End If
                End Try
            End While
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub LimpiarLogsAntiguos(ByVal limiteDiasAntiguedad As Integer)
        Try
            ' Matches only rotated copies such as name.yyyyMMdd.log or name.yyyyMMdd-2.log, taking
            ' the date from the three captured groups; the live name.log has no date and is
            ' skipped.
            Dim originalFileNameReg = _basename & ".*\.(\d{4})(\d{2})(\d{2})(-\d+)?\.log"
            Dim rePattern As String = CStr(originalFileNameReg)
            Dim re As New Regex(rePattern, RegexOptions.IgnoreCase)
            For Each logFilePath As String In Directory.GetFiles(LogDirectoryPath, "*.log")
                Dim match = re.Match(Path.GetFileName(logFilePath))
                If match.Success Then
                    Dim logDate As New DateTime(CInt(match.Groups(1).Value), _
                                                CInt(match.Groups(2).Value), _
                                                CInt(match.Groups(3).Value))
                    ' With a limit of 15, a copy dated 16 days before today is deleted and one
                    ' dated 15 days ago is kept.
                    If DateTime.Today.Subtract(logDate).TotalDays > limiteDiasAntiguedad Then
                        File.Delete(logFilePath)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Shared Function ConstruirCabecera() As String
        Try
            Dim stackTrace As New StackTrace()
            Dim listaMetodos() As StackFrame = stackTrace.GetFrames()
            Dim cabecera As String = "[" & Date.Now & "]"

            ' Frame 0 is this method, so the walk starts at 1 and skips every SimpleLog frame to
            ' reach the first outside caller.
            Dim i = 1
            Dim metodoLog As MethodBase = Nothing
            While True
                metodoLog = listaMetodos(i).GetMethod()
                If metodoLog.DeclaringType Is GetType(SimpleLog) Then i += 1 Else Exit While
            End While

            ' Produces [timestamp][Assembly.Type.Method]; any failure along the way, such as
            ' running out of frames, returns an empty header instead.
            cabecera &= "[" & metodoLog.DeclaringType.Assembly.GetName().Name & "." & metodoLog.DeclaringType.Name & "." & metodoLog.Name & "]"

            Return cabecera
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function


End Class
