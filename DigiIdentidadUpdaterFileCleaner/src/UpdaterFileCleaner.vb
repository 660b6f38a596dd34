' Removes Updater.xml from one application folder inside every user profile, using the modern
' profile root or, failing that, the legacy one. Main chooses the root and relative path, and
' DeleteUpdaterXml visits each profile folder.
Imports System.IO

Module UpdaterFileCleaner

    Sub Main()

        Dim rootPath = "C:\Users"
        Dim location As String = "AppData\Roaming\Lorvivex\DigiIdentidad"

        Dim rootPathXP = "C:\Documents And Settings"
        Dim locationXP As String = "\Lorvivex\DigiIdentidad"

        ' The modern root wins when both roots exist.
        If Directory.Exists(rootPath) Then
            DeleteUpdaterXml(rootPath, location)
        ElseIf Directory.Exists(rootPathXP) Then
            ' Only the last segment of the current user's roaming data path is kept, so the same
            ' relative folder name is applied to every profile.
            Dim appDataFolderName = New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)).Name
            locationXP = appDataFolderName & locationXP
            Console.WriteLine("He obtenido --> {0}", appDataFolderName)
            DeleteUpdaterXml(rootPathXP, locationXP)
        Else
            Console.WriteLine("No se ha podido encontrar el directorio por defecto de usuarios no voy a a hacer nada!")
        End If

    End Sub


    Public Sub DeleteUpdaterXml(rootPath As String, location As String)
        Dim userFolders = System.IO.Directory.GetDirectories(rootPath)
        Dim fileName As String
        For Each dir In userFolders

            fileName = Path.Combine(dir, location, "Updater.xml")
            If File.Exists(fileName) Then
                Try
                    Console.WriteLine(String.Format("Voy a borrar --> {0}", fileName))
                    File.Delete(fileName)
                Catch ex As Exception
                    Console.WriteLine(String.Format("No se puede borrar ERROR!! Se cierra la ejecución --> {0}", fileName))
                    ' A single failed delete ends the process with code 1, leaving later profiles
                    ' untouched.
                    Environment.Exit(1)
                End Try
            Else
                Console.WriteLine(String.Format("No existe --> {0}", fileName))
            End If
        Next
    End Sub


End Module
