''' <summary>
''' Appends time-stamped messages to a log file named after the current process, under the user's
''' application-data folder. The shared constructor fixes that path and deletes the existing file
''' once it grows past about 2 MB, so a fresh file is started. Log then builds any missing folders
''' with CreateDirectoryBubble and appends the message. Every failure in the size check or in
''' writing is swallowed, so logging never raises to callers. Setting LogPath redirects later
''' writes, but the size check only ran against the first path.
''' </summary>
Friend Class SimpleLog
    Private Shared _logPath As String = String.Empty

    Shared Sub New()

        Dim proc As Process = Process.GetCurrentProcess()
        _logPath = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Lorvivex\Lorvivex.ImageUtilities\Log\" & proc.ProcessName & ".log")

        ' We don't want to have just one massive profile, so let's keep the log file @ a sensible size.
        Try
            ' FileInfo.Length throws when no log exists yet; the empty Catch lets the first run go
            ' ahead.
            Dim fi As IO.FileInfo = New IO.FileInfo(_logPath)
            Dim iLogSize As Long = fi.Length
            Dim sngSize As Double
            sngSize = iLogSize / (1024 * 1024)
            ' CLng rounds to the nearest whole number, with ties going to even. So 2.4 MiB becomes
            ' 2 and the file is kept, while 2.6 MiB becomes 3 and the file is deleted.
            If CLng(sngSize) > 2 Then
                IO.File.Delete(_logPath)
            End If
        Catch ex As Exception

        End Try
    End Sub


    Public Shared Property LogPath() As String
        Get
            Return _logPath
        End Get
        Set(ByVal value As String)
            _logPath = value
        End Set
    End Property

    ''' <summary>
    ''' Walks upward, pushing each missing folder, until it reaches one whose parent exists, then
    ''' creates folders downward by popping. If both ...\Lorvivex.ImageUtilities and ...\Log are
    ''' missing, it creates Lorvivex.ImageUtilities first and then Log.
    ''' </summary>
    Private Shared Sub CreateDirectoryBubble(strDirPath As String)
        If IO.Directory.Exists(strDirPath) = False Then
            Dim stk As Stack(Of String) = New Stack(Of String)
            While True
                Dim strParentDir As String = IO.Path.GetDirectoryName(strDirPath)
                If IO.Directory.Exists(strParentDir) = False Then
                    stk.Push(strDirPath)
                    strDirPath = strParentDir
                Else
                    IO.Directory.CreateDirectory(strDirPath)
                    If stk.Count = 0 Then Exit While
                    strDirPath = stk.Pop
                End If
            End While
        End If
    End Sub

    Public Shared Sub Log(strMensaje As String)

        Try

            Dim strDirPath = IO.Path.GetDirectoryName(_logPath)
            If Not IO.Directory.Exists(strDirPath) Then
                CreateDirectoryBubble(strDirPath)
            End If

            Dim objwriter As IO.StreamWriter = Nothing
            ' A new StreamWriter creates the file, while AppendText keeps the existing content.
            If Not IO.File.Exists(_logPath) Then
                objwriter = New IO.StreamWriter(_logPath)
            Else
                objwriter = IO.File.AppendText(_logPath)
            End If

            ' Date.Now is turned into text using the current culture's format.
            objwriter.WriteLine(Date.Now & " " & strMensaje)
            objwriter.Close()
        Catch ex As Exception
            ' Do nothing....
        End Try
    End Sub
End Class
