Imports System.Management
Imports Lorvivex.Data.ScanSnap.Entities
Imports Lorvivex.Services.ScanSnap.Interfaces

''' <summary>
''' Finds the connected scanners among the computer's Plug and Play devices by their model name, and
''' tells which models scan both sides of a sheet in one pass.
''' </summary>
Public Class InfoScanSnapService
    Implements IInfoScanSnapService

    Private Shared ReadOnly _duplexDevices As EnumScanSnapDevices() = {EnumScanSnapDevices.IX500, EnumScanSnapDevices.IX1500, EnumScanSnapDevices.S1500, EnumScanSnapDevices.S300}

    Public Function ListAvailablesScanSnapDevices() As List(Of EnumScanSnapDevices) Implements IInfoScanSnapService.ListAvailablesScanSnapDevices
        Dim devices As New List(Of EnumScanSnapDevices)
        ' Longer model names are tried first, so "S1100i" is not taken for "S1100".
        Dim models = [Enum].GetValues(GetType(EnumScanSnapDevices)).Cast(Of EnumScanSnapDevices)().
            Where(Function(m) m <> EnumScanSnapDevices.Auto AndAlso m <> EnumScanSnapDevices.Other).
            OrderByDescending(Function(m) m.ToString.Length).ToList()
        Using searcher As New ManagementObjectSearcher("SELECT Name FROM Win32_PnPEntity WHERE Name LIKE '%ScanSnap%'")
            For Each device As ManagementBaseObject In searcher.Get()
                Dim name As String = CStr(device("Name")).Replace(" ", String.Empty).ToLower()
                Dim model = models.FirstOrDefault(Function(m) name.Contains(m.ToString.ToLower()))
                If model <> EnumScanSnapDevices.Auto AndAlso Not devices.Contains(model) Then devices.Add(model)
            Next
        End Using
        Return devices
    End Function

    Public Function IsDuplexDevice(ByVal device As EnumScanSnapDevices) As Boolean
        Return _duplexDevices.Contains(device)
    End Function

End Class
