Imports System.Diagnostics

Public Class DetectorDigiIdentidad
    Public Function DigiIdentidadEstaAbierto() As Boolean
        Dim procesos As Process() = System.Diagnostics.Process.GetProcesses()

        For Each proceso As Process In procesos
            ' ProcessName has no ".exe", and a prefix match counts any process whose name merely
            ' begins with this text.
            Try
                If proceso.ProcessName.StartsWith("Lorvivex.DigiIdentidad.DigiIdentidad") Then
                    Return True
                End If
            Catch ex As InvalidOperationException
                ' The process ended after the list was taken: it has no name left to read.
            End Try
        Next
        Return False
    End Function
End Class
