' Appends timestamped lines, tagged with the calling type and method, to a daily UTF-16 file under
' the roaming application data folder. The shared constructor fixes the file name from the date
' when the class is first used, so a process running past midnight keeps writing to that file
' unless LogFilePath is reassigned, and it deletes logs more than 15 days old from the same
' folder. Log(String) creates missing folders, retries a busy file and swallows its failures.
Imports System.IO

Namespace DigiIdentidad.OMR.Acuses
Public Class SimpleLog

  Private Shared _logFilePath As String = String.Empty

  Shared Sub New()

    Dim logProcess As Process = Process.GetCurrentProcess()
    _logFilePath = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Lorvivex\DigiIdentidad\Log"), "OMR." + DateTime.Today.ToString("yyyyMMdd") + ".log")
    LimpiarLogsAntiguos(15)
  End Sub

  ''' <summary>
  ''' The date comes from names like OMR.yyyyMMdd.log; a file dated 16 days before today exceeds a
  ''' limit of 15 and is deleted, one dated exactly 15 days ago stays. A missing folder, an
  ''' impossible date or a locked file ends the whole sweep without error.
  ''' </summary>
  Private Shared Sub LimpiarLogsAntiguos(ByVal limiteDiasAntiguedad As Integer)
    Try
      Dim regexPatternFechaLogFile As New Text.RegularExpressions.Regex("OMR\.(\d{4})(\d{2})(\d{2})\.log", Text.RegularExpressions.RegexOptions.IgnoreCase)
      For Each pathlog As String In Directory.GetFiles(LogDirectoryPath, "*.log")
        Dim m As System.Text.RegularExpressions.Match = regexPatternFechaLogFile.Match(Path.GetFileName(pathlog))
        If m.Success Then
          Dim fechaLogFile As New DateTime(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), CInt(m.Groups(3).Value))
          Dim timespanDeltaFechaLogFile As TimeSpan = DateTime.Today.Subtract(fechaLogFile)
          If timespanDeltaFechaLogFile.TotalDays > limiteDiasAntiguedad Then
            File.Delete(pathlog)
          End If
        End If
      Next
    Catch ex As Exception
      'Ignorar.
    End Try
  End Sub

  ''' <summary>
  ''' Derived from the current LogFilePath, so reassigning that also moves this folder.
  ''' </summary>
  Public Shared ReadOnly Property LogDirectoryPath As String
    Get
      Return Path.GetDirectoryName(_logFilePath)
    End Get
  End Property

  Public Shared Property LogFilePath As String
    Get
      Return _logFilePath
    End Get
    Set(ByVal value As String)
      _logFilePath = value
    End Set
  End Property

  ''' <summary>
  ''' Climbs upward pushing each missing level onto a stack until it meets an existing parent, then
  ''' creates levels back down. For C:\a\b\c with only C:\ present it pushes the c and b paths,
  ''' creates a, then pops and creates b and c.
  ''' </summary>
  Private Shared Sub CreateDirectoryBubble(strDirPath As String)
    If Directory.Exists(strDirPath) Then
      Exit Sub
    End If

    Dim stack As New Stack(Of String)()
    Do
      Dim parentDir As String = Path.GetDirectoryName(strDirPath)
      If Not Directory.Exists(parentDir) Then
        stack.Push(strDirPath)
        strDirPath = parentDir
      Else
        Directory.CreateDirectory(strDirPath)
        If stack.Count = 0 Then
          Exit Sub
        End If
        strDirPath = stack.Pop()
      End If
    Loop
  End Sub

  ' ---------------------------------------------------------------------------------------------------------------------------------
  Public Overloads Shared Sub Log(ex As Exception)
    ' Two lines: the message alone, then the full text with exception type and stack trace.
    SimpleLog.Log(ex.Message, False) ' el mensaje de la exception
    SimpleLog.Log(ex.ToString(), False) ' el Call Stack de la exception (contiene el tipo de exception y el mensaje de la exception)
  End Sub

  ' ---------------------------------------------------------------------------------------------------------------------------------
  Public Overloads Shared Sub Log(strMensaje As String, Optional logStackTrace As Boolean = False)

    Dim isDebugging As Boolean = System.Diagnostics.Debugger.IsAttached

    Try
      Dim objTrace = New StackTrace()
      Dim Frames As StackFrame() = objTrace.GetFrames()
      ' Frame 0 is this method; further frames declared in SimpleLog, such as the exception
      ' overload, are skipped so the tag names the outside caller.
      Dim BeginFrame = 1

      ' Realizar un loop hacia "arribita" hasta q el name del frame sea <> q el name de esta clase
      Dim ObjCurMethod As System.Reflection.MethodBase
      While True
        ObjCurMethod = Frames(BeginFrame).GetMethod()
        Dim name As Type = ObjCurMethod.DeclaringType
        If name Is GetType(SimpleLog) Then
          BeginFrame += 1
        Else
          Exit While
        End If
      End While

      Dim strMsg As String = Nothing

      strMsg = "[" + CStr(Date.Now) + "]" '--> Agrega la fecha y hora
      strMsg += "[" + ObjCurMethod.DeclaringType.Name + "." + ObjCurMethod.Name + "]" '--> Y la class que escribi+o el msg + methodName

      ' Asegurar carpeta
      Dim strDirPath = Path.GetDirectoryName(_logFilePath)
      If (Not Directory.Exists(strDirPath)) Then
        CreateDirectoryBubble(strDirPath)
      End If

      strMsg = strMsg + " " + strMensaje

      ' One first attempt plus up to 10 retries 25 ms apart, 11 in all, after which the line is
      ' dropped.
      Dim Retry As Integer = 1
      While True
        Try
          ' FileShare.Read lets readers open the file meanwhile, but another writer holding it
          ' makes this open fail and retry.
          Using file As FileStream = New FileStream(_logFilePath, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.Read)
            Using strmWriter As New StreamWriter(file, System.Text.Encoding.Unicode)
              strmWriter.WriteLine(strMsg) '<-- OJO q el log se escribe en UNICODE (o sea, en rus son msgs de 2 bytes)
              If logStackTrace Then
                strmWriter.WriteLine(objTrace.ToString())
              End If
            End Using
          End Using
          Exit While
        Catch ex As Exception
          If Retry <= 10 Then
            Threading.Thread.Sleep(25)
            Retry = Retry + 1
          Else
            Exit While
          End If
        End Try
      End While

    Catch except As Exception
      ' Exit this function silently
    End Try

  End Sub

End Class
End Namespace
