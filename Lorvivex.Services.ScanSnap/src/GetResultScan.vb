Imports System.IO
Imports Lorvivex.Data.ScanSnap.Entities

Public Class GetResultScan

    ''' <summary>
    ''' ifversion picks the file name. For 1, "001.ini" is appended with no dot, so "scan"
    ''' becomes "scan001.ini". For 10 or 11 it becomes "scan.ini". Any other value, including
    ''' Nothing, returns a result with nothing set.
    ''' </summary>
    Public Function getResultIniFile(ByVal iniPath As String, ByVal iniName As String, ByVal ifversion As Integer?) As ResulScan
        Dim result As New ResulScan
        If ifversion = 1 Then
            iniName += "001.ini"
            Dim iniUbication As String = iniPath + "\" + iniName
            If Not File.Exists(iniUbication) Then
                result.Message = "El archivo ini no ha sido creado!"
                result.ResulCode = EnumResulScan.FileIni
                result.ScannedFiles = New List(Of String)
                Return result
            End If

            Dim iniReader As New Lorvivex.Data.ScanSnap.Entities.ClsIni(iniUbication)
            If Not iniReader.ExisteSeccion("FILES") Then
                result.Message = "No exixten Archivos escaneados"
                result.ResulCode = EnumResulScan.DataFile
                result.ScannedFiles = iniReader.ReadSection_Base("Files").ToList
                Return result
            End If

            result.Message = "Todo en orden!"
            result.ResulCode = EnumResulScan.Good
            Dim files = iniReader.ReadSection_Base("Files")
            ' Entries are checked only when there are more than three. With three or fewer,
            ' ScannedFiles keeps ResulScan's default even though the code is Good. Entries
            ' that do not name an existing file, including empty ones, are dropped.
            If files.Count > 3 Then
                result.ScannedFiles = New List(Of String)
                For Each scannedFile In files
                    If File.Exists(scannedFile) Then
                        result.ScannedFiles.Add(scannedFile)
                    End If
                Next
            End If

            ' The ini is deleted only on the Good path. When FILES is missing the file stays
            ' on disk. A failed delete is ignored and the result is still returned.
            Try
                File.Delete(iniUbication)
            Catch ex As Exception

            End Try
        ElseIf ifversion = 10 OrElse ifversion = 11 Then
            ' Any exception while reading the ini is returned as DataFile with the exception
            ' message. A failed delete is ignored and the result is still returned.
            Try
                Dim iniUbication As String = Path.Combine(iniPath, String.Format("{0}.ini", iniName))
                If Not File.Exists(iniUbication) Then
                    result.Message = "El archivo ini no ha sido creado!"
                    result.ResulCode = EnumResulScan.FileIni
                    result.ScannedFiles = New List(Of String)
                    Return result
                End If

                Dim iniReader As New Lorvivex.Data.ScanSnap.Entities.ClsIni(iniUbication)
                If Not iniReader.ExisteSeccion("FILES") Then
                    result.Message = "No exixten Archivos escaneados"
                    result.ResulCode = EnumResulScan.DataFile
                    result.ScannedFiles = iniReader.ReadSection_Base("Files").ToList
                    Return result
                End If

                result.Message = "Todo en orden!"
                result.ResulCode = EnumResulScan.Good
                Dim files = iniReader.ReadSection_Base("Files")
                If files.Count > 3 Then
                    result.ScannedFiles = New List(Of String)
                    For Each scannedFile In files
                        If File.Exists(scannedFile) Then
                            result.ScannedFiles.Add(scannedFile)
                        End If
                    Next
                End If

                Try
                    File.Delete(iniUbication)
                Catch exDelete As Exception

                End Try
            Catch ex As Exception
                result.Message = ex.Message
                result.ResulCode = EnumResulScan.DataFile
                result.ScannedFiles = New List(Of String)
            End Try


        End If


        Return result
    End Function

    ''' <summary>
    ''' Takes the full ini path. A missing file is reported as DataFile with the path as the
    ''' message, not as FileIni like the other methods.
    ''' </summary>
    Public Function getResultIniFile(ByVal iniPath As String) As ResulScan
        Dim result As New ResulScan

        If Not File.Exists(iniPath) Then
            result.Message = iniPath
            result.ResulCode = EnumResulScan.DataFile
            result.ScannedFiles = New List(Of String)
        Else
            Dim iniReader As New Lorvivex.Data.ScanSnap.Entities.ClsIni(iniPath)
            If Not iniReader.ExisteSeccion("FILES") Then
                result.Message = "No exixten Archivos escaneados"
                result.ResulCode = EnumResulScan.DataFile
                result.ScannedFiles = iniReader.ReadSection_Base("Files").ToList
            Else

                result.Message = "Todo en orden!"
                result.ResulCode = EnumResulScan.Good
                Dim files = iniReader.ReadSection_Base("Files")
                If files.Count > 3 Then
                    result.ScannedFiles = New List(Of String)
                    For Each scannedFile In files
                        If File.Exists(scannedFile) Then
                            result.ScannedFiles.Add(scannedFile)
                        End If
                    Next
                End If

                Try
                    File.Delete(iniPath)
                Catch ex As Exception

                End Try
            End If
        End If

        Return result
    End Function

    Public Function getResultIniFile_directory(iniDirectory As String) As ResulScan
        SimpleLog.Log(String.Format("Buscando ini rsultado en {0}", iniDirectory))
        Dim result As New ResulScan

        If Not Directory.Exists(iniDirectory) Then
            SimpleLog.Log("No se encuentra del directorio deonde deberia estar alojado el ini")
            result.Message = iniDirectory
            result.ResulCode = EnumResulScan.DataFile
            result.ScannedFiles = New List(Of String)
        Else
            Dim di As New IO.DirectoryInfo(iniDirectory)
            Dim aryFi As IO.FileInfo() = di.GetFiles()
            ' The extension match is case-sensitive, so ".INI" files are skipped. The most
            ' recently created file comes first.
            Dim listFiles = aryFi.Where(Function(f) f.Extension = ".ini").OrderByDescending(Function(f) f.CreationTime).ToList()
            If Not listFiles.Any Then
                result.Message = "El archivo ini no ha sido creado!"
                SimpleLog.Log(String.Format("{0}", result.Message))
                result.ResulCode = EnumResulScan.FileIni
                result.ScannedFiles = New List(Of String)
                Return result
            End If
            ' Only the newest ini is read. Older ini files in the folder are neither read nor
            ' deleted.
            Dim iniPath = listFiles.FirstOrDefault().FullName
            SimpleLog.Log(String.Format("Ini seleccionado {0}", iniPath))
            If String.IsNullOrEmpty(iniPath) Then
                result.Message = "El archivo ini no ha sido creado!"
                result.ResulCode = EnumResulScan.FileIni
                result.ScannedFiles = New List(Of String)
                Return result
            End If
            Dim iniReader As New Lorvivex.Data.ScanSnap.Entities.ClsIni(iniPath)
            If Not iniReader.ExisteSeccion("FILES") Then
                result.Message = "No exixten Archivos escaneados"
                result.ResulCode = EnumResulScan.DataFile
                result.ScannedFiles = iniReader.ReadSection_Base("Files").ToList
            Else

                result.Message = "Todo en orden!"
                result.ResulCode = EnumResulScan.Good
                Dim files = iniReader.ReadSection_Base("Files")
                If files.Count > 3 Then
                    result.ScannedFiles = New List(Of String)
                    For Each scannedFile In files
                        If File.Exists(scannedFile) Then
                            SimpleLog.Log(String.Format("Resultado escaneo {0}", scannedFile))
                            result.ScannedFiles.Add(scannedFile)
                        End If
                    Next
                End If

                Try
                    SimpleLog.Log("Borrando archivo ini resultado")
                    File.Delete(iniPath)
                Catch ex As Exception

                End Try
            End If
        End If

        Return result
    End Function
End Class
