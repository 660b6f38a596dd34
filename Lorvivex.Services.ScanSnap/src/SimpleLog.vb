Imports System.IO

Friend Class SimpleLog
    Public Shared Property LogPath As String
    ''' <summary>
    ''' Runs once, before the first log call. A log over the size limit is deleted. CLng rounds, so
    ''' 2.4 MB becomes 2 and the log is kept, while 2.6 MB becomes 3 and the log is deleted.
    ''' </summary>
    Shared Sub New()
        LogPath = String.Empty
        Dim currentProcess As Process = System.Diagnostics.Process.GetCurrentProcess()
        ' One log per process name, for example "MyApp.log" under ApplicationData.
        LogPath = System.IO.Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData), String.Format("Lorvivex\ScanSnapApi\Log\{0}.log", currentProcess.ProcessName))
        If File.Exists(LogPath) Then
            Try
                Dim fi As New FileInfo(LogPath)
                Dim sizeMB = fi.Length / 1048576
                If (CLng(sizeMB) > 2) Then
                    File.Delete(LogPath)
                End If
            Catch ex As Exception

            End Try

        End If
    End Sub
    ''' <summary>
    ''' Walks up to the first existing ancestor, pushing each missing level on the stack, then
    ''' creates them from the top down.
    ''' </summary>
    Private Shared Sub CreateDirectoryBubble(ByVal strDirPath As String)
        Dim stkQueue As Stack(Of String)
        Dim dirPathFather As String
        'Si el Directorio Ya Existe, Salimos
        If Directory.Exists(strDirPath) Then
            Exit Sub
        End If
        'Creamos el stack
        stkQueue = New Stack(Of String)

        Do While True
            'Obtenemos el Paht del padre
            dirPathFather = Path.GetDirectoryName(strDirPath)
            If Directory.Exists(dirPathFather) Then
                'Si el directorio padre existe, Creamos el hijo y sacamos del Stak la proxima localización
                Directory.CreateDirectory(strDirPath)
                If stkQueue.Count = 0 Then
                    Exit Do
                End If
                strDirPath = stkQueue.Pop()
            Else
                'Si el directorio padre no existe, Agregamos al stak la localización actual, 
                'y Asignamos Path del directorio actual, la localización del padre.
                stkQueue.Push(strDirPath)
                strDirPath = dirPathFather
            End If
        Loop
    End Sub
    Public Shared Sub Log(ByVal strMensaje As String)
        Try
            Dim cabecera As String
            ' Frame 0 is Log itself, so frame 1 is the method that called it. Its name goes into
            ' every line.
            Dim callingFunction As System.Reflection.MethodBase = (New System.Diagnostics.StackTrace()).GetFrames()(1).GetMethod()
            cabecera = String.Format("[{0}]", DateTime.Now)
            cabecera += "[" + callingFunction.DeclaringType.Name + "." + callingFunction.Name + "]"
            Dim logDir As String = System.IO.Path.GetDirectoryName(LogPath)
            If Not Directory.Exists(logDir) Then
                CreateDirectoryBubble(logDir)
            End If
            Dim salidaTexto As System.IO.StreamWriter = Nothing
            ' Starts a new file when none exists, otherwise appends to it.
            If Not File.Exists(LogPath) Then
                salidaTexto = New System.IO.StreamWriter(LogPath)
            Else
                salidaTexto = File.AppendText(LogPath)
            End If
            salidaTexto.WriteLine(String.Format("{0} {1}", cabecera, strMensaje))
            salidaTexto.Close()
        Catch ex As Exception
        End Try
    End Sub

End Class
