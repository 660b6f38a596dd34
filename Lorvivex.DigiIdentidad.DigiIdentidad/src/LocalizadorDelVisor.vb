Imports Microsoft.Win32
Imports System.IO
Imports System.Windows

Public Class LocalizadorDelVisor

    Private Property ProcessName As String

    Public Sub New()
        Me.ProcessName = "DigiIdentidad_Visor.exe"
    End Sub


    ''' <summary>
    ''' Search order: the application folder, then the registry value PATH, then a development build
    ''' folder. The first existing file wins, and an empty string means none was found.
    ''' </summary>
    Public Function GetPath() As String


        ' BaseDirectory normally ends with a separator, so GetParent yields the application folder
        ' itself, e.g. C:\App\Lorvivex Visor\DigiIdentidad_Visor.exe.
        Dim rutaProbable As String = Path.Combine(IO.Path.Combine(Directory.GetParent(AppDomain.CurrentDomain.BaseDirectory).FullName, "Lorvivex Visor"), ProcessName)

        If File.Exists(rutaProbable) Then
            Return rutaProbable
        End If

        Dim KeyVisor As RegistryKey
        KeyVisor = Registry.LocalMachine.OpenSubKey("Software\LORVIVEX\Visor")
        Using KeyVisor

        If Not IsNothing(KeyVisor) Then
            Dim rutaRegistro As String = CType(KeyVisor.GetValue("PATH"), String)
            If Not IsNothing(rutaRegistro) Then
                rutaProbable = IO.Path.Combine(rutaRegistro, ProcessName)
                If File.Exists(rutaProbable) Then
                    Return rutaProbable
                End If
            End If
        End If
        End Using

        ' The working directory is used here. For X\Proj\bin\Debug, two GetDirectoryName steps
        ' give X\Proj and GetParent gives X, so the search is in
        ' X\Lorvivex.DigiIdentidad.Visor\bin\x86\Debug.
        rutaProbable = IO.Path.Combine(Directory.GetParent(IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(Directory.GetCurrentDirectory))).FullName, "Lorvivex.DigiIdentidad.Visor\bin\x86\Debug")
        rutaProbable = IO.Path.Combine(rutaProbable, ProcessName)
        If File.Exists(rutaProbable) Then
            Return rutaProbable
        End If


        Return String.Empty

    End Function

End Class
