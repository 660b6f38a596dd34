Imports System.IO
Imports System.Windows.Forms
Imports Lorvivex.Services.ScanSnap.Interfaces
Imports Lorvivex.Data.ScanSnap.Entities
Public Class ExtractRegistrationService
    Implements IResourceExtract
    Public Function ExtractRegistration() As String Implements IResourceExtract.ExtractRegistration
        ' The folder is under the application directory, so that directory must be writable.
        Dim Path As String = Application.StartupPath & "\ScanSnapRegistry"
        If Not Directory.Exists(Path) Then
            Directory.CreateDirectory(Path)
        End If
        Dim ExtractName = String.Format("{0}\ScanSnapExtension.exe", Path)
        ' Overwrites any earlier copy on every call. RegisterScanSnapService deletes the file
        ' after running it. The program is binary, so it is written as bytes.
        File.WriteAllBytes(ExtractName, Resources.ScanSnapExtension)
        Return ExtractName
    End Function

End Class
