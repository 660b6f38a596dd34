' Finds the executable by checking three places in order and returning the first full path that
' exists. These are the running assembly's directory, the folder in the PATH value under a
' LocalMachine registry key, and a Debug output folder relative to the working directory. It
' returns an empty string when none match.
Imports Microsoft.Win32
Imports System.IO

Public Class LocalizadorDeDigiIdentidad

    Private Property ProcessName As String = "Lorvivex.DigiIdentidad.DigiIdentidad.exe"
    Private ReadOnly registryPathX64 As String = "Software\Wow6432Node\LORVIVEX\DigiIdentidad"
    Private ReadOnly registryPathX86 As String = "Software\LORVIVEX\DigiIdentidad"

    Public Function GetPath() As String
        Dim baseApplicationDirectory As String

        '1ro miro si no esta en la carpeta actual
        baseApplicationDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim fullPath As String = Path.Combine(baseApplicationDirectory, ProcessName)
        If File.Exists(fullPath) Then
            Return fullPath
        End If

        '2do miro en el registro
        Dim regPath = CType(IIf(Environment.Is64BitOperatingSystem, registryPathX64, registryPathX86), String)
        Using instalationPathKey = Registry.LocalMachine.OpenSubKey(regPath)
        If Not IsNothing(instalationPathKey) Then
            ' A missing PATH value yields Nothing and falls through to the third step.
            Dim instalationPath As String = CStr(instalationPathKey.GetValue("PATH"))
            If Not IsNothing(instalationPath) Then

                fullPath = Path.Combine(instalationPath, ProcessName)
                If File.Exists(fullPath) Then
                    Return fullPath
                End If
            End If
        End If
        End Using

        '3ro relativo al ejemplo para el desarrollador
        Dim localSolutionDirectory = Path.GetDirectoryName(Path.GetDirectoryName(Directory.GetCurrentDirectory()))
        If IsNothing(localSolutionDirectory) Then
            Return String.Empty
        End If
        ' From C:\sol\Proj, the "..\..\" segments resolve to C:\, where File.Exists then looks for
        ' the project's bin\Debug folder.
        Dim localprojectDirectory = Path.Combine(localSolutionDirectory, "..\..\", "Lorvivex.DigiIdentidad.EjemploSDK_VbNet_WPF\bin\Debug")
        fullPath = Path.Combine(localprojectDirectory, ProcessName)
        If File.Exists(fullPath) Then
            Return fullPath
        End If

        ' The launcher treats an empty path as not found and shows a message.
        Return String.Empty
    End Function
End Class
