Imports System.IO
Imports System.Diagnostics.Process
Public Module MM_DUpdater

    ''' <summary>
    ''' Any argument count other than four exits without doing anything.
    ''' </summary>
    Sub Main(ByVal Args As String())
        Try
            If Args.Length = 4 Then
                Dim PathInstaller As String = Args(0).Replace("""", "")
                ' Boolean.Parse accepts only True or False, ignoring case; any other value throws
                ' and is reported below.
                Dim SolicitarUpdate As Boolean = Boolean.Parse(Args(1).Replace("""", ""))
                Dim Restart As Boolean = Boolean.Parse(Args(2).Replace("""", ""))
                Dim ForceCerrartodo As Boolean = Boolean.Parse(Args(3).Replace("""", ""))
                Dim PathSistema As String = CStr(My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\LorviVex\DigiIdentidad\", "PATH", ""))
                Dim Library As String = System.IO.Path.Combine(PathSistema, "Lorvivex.DigiIdentidad.Core.dll")

                If File.Exists(PathInstaller) Then
                    If SolicitarUpdate Then
                        Dim LibraryInUse As Boolean
                        Dim MyStream As IO.FileStream
                        Do
                            Try
                                ' FileShare.None makes the open fail with IOException while
                                ' another process holds the core library, so this loop retries
                                ' with no delay until it is free. A missing library needs no wait.
                                ' Any other exception ends the program before the installer runs.
                                MyStream = File.Open(Library, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                                LibraryInUse = False
                                MyStream.Close()
                            Catch ex As IO.FileNotFoundException
                                LibraryInUse = False
                            Catch ex As IO.DirectoryNotFoundException
                                LibraryInUse = False
                            Catch ex As IO.IOException
                                LibraryInUse = True
                            Catch
                                Return
                            End Try

                        Loop While LibraryInUse
                    End If
                End If

                Dim MyProc As New Process()

                MyProc.StartInfo.FileName = PathInstaller
                MyProc.StartInfo.Arguments = "/S"

                MyProc.Start()
                ' Waiting for exit keeps the delete below from hitting a running installer.
                MyProc.WaitForExit()

                File.Delete(PathInstaller)

                ' The installer sits in the agent's per-user folder, beside that user's Updater.xml: once
                ' deleted, the agent rebuilds it from the new version's template (with its VERSION).
                Dim PathUpdaterXml As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(PathInstaller), "Updater.xml")
                File.Delete(PathUpdaterXml)

                If SolicitarUpdate Then
                    If Restart Then
                        Dim PathDigiIdentidadExe As String = PathSistema & "\Lorvivex.DigiIdentidad.DigiIdentidad.exe"
                        Process.Start(PathDigiIdentidadExe)
                    End If
                End If
            End If
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' Keeps the console open until input arrives, so the error can be read.
            Console.Read()
        End Try
    End Sub
    
End Module
