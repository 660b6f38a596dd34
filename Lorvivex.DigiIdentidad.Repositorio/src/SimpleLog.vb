''' <summary>
''' The repository's log: its lines go to the program's log file (Configuracion.RutaDelArchivoDeLog),
''' in the main program's SimpleLog format, "[now][Assembly.Type.Method] message" in UTF-16. The
''' main program rotates and prunes that file. A line that cannot be written is lost.
''' </summary>
Friend Class SimpleLog

    Public Shared Sub Log(ByVal strMensaje As String, Optional ByVal logStackTrace As Boolean = False)
        Try
            Dim logPath = Core.Configuracion.Configuracion.RutaDelArchivoDeLog()
            Directory.CreateDirectory(Path.GetDirectoryName(logPath))
            Dim metodo = New StackFrame(1).GetMethod()
            Dim cabecera = "[" & Date.Now & "][" & metodo.DeclaringType.Assembly.GetName().Name & "." & metodo.DeclaringType.Name & "." & metodo.Name & "]"
            Using fs As New FileStream(logPath, FileMode.Append, FileAccess.Write, FileShare.Read)
                Using tw As New StreamWriter(fs, Encoding.Unicode)
                    tw.WriteLine(cabecera & " " & strMensaje)
                    If logStackTrace Then tw.WriteLine(New StackTrace(1).ToString())
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub

End Class
