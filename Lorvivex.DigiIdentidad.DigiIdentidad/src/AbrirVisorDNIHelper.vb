' Collects document numbers and starts an external viewer process with them as command-line
' arguments. The viewer path is looked up through LocalizadorDelVisor on first use and kept in
' _visorPath; if no path is found, a message box is shown and no process starts.
Imports System.Windows

Public Class AbrirVisorDNIHelper

  Private _ListDNI As List(Of String)
  Private _visorPath As String
  Private _VisorLocator As LocalizadorDelVisor

  Public Sub New()
    _VisorLocator = New LocalizadorDelVisor()
    _ListDNI = New List(Of String)
  End Sub

  Public Sub AnnadirDNI(strDNI As String)
    _ListDNI.Add(strDNI)
  End Sub

  Public Sub AbriVisorconDNI()
    Dim strParameter = String.Empty
    If EstadoVisorOK() Then
      If _ListDNI Is Nothing OrElse _ListDNI.Count = 0 Then
        Return
      End If
      ' The arguments are a fixed group label, a UTC timestamp to the second, then each queued
      ' number separated by spaces. The list is not cleared afterwards, so a later call sends
      ' these numbers again.
      strParameter = "Grupo" & " NexoEscan.Identidad." & DateTime.UtcNow.ToString("yyyyMMddHHmmss", System.Globalization.CultureInfo.InvariantCulture)
      For Each strElement As String In _ListDNI
        strParameter = strParameter & " " & strElement
      Next
      System.Diagnostics.Process.Start(_visorPath, strParameter)
    End If
  End Sub

  Private Function EstadoVisorOK() As Boolean

    ' Asks the locator only while no path is cached.
    If String.IsNullOrEmpty(_visorPath) Then
      _visorPath = _VisorLocator.GetPath()
    End If

    If String.IsNullOrEmpty(_visorPath) Then
      Windows.MessageBox.Show("No se pudo localizar la ruta del visor de Documentos", "Error de Configuración o Instalación", MessageBoxButton.OK, MessageBoxImage.Information)
      Return False
    End If

    Return True

  End Function

End Class
