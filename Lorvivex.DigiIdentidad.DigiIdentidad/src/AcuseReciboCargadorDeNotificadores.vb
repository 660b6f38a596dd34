' Finds notifier subfolders inside an office folder, using the office list from the injected
' AcuseReciboCargadorDeSedes. A lookup by name first resolves the office folder and then filters
' its subfolders by a name pattern. The Cargar variants reduce those full paths to bare folder
' names. An unknown or empty office gives an empty list rather than an error.
Imports System.IO
Imports Lorvivex.DigiIdentidad.Core
Imports System.Text.RegularExpressions
Imports Lorvivex.DigiIdentidad.OMR.Checks
Imports Lorvivex.DigiIdentidad.OMR.Acuses


Public Class AcuseReciboCargadorDeNotificadores

  Private _cargadorDeSedes As AcuseReciboCargadorDeSedes

  Public Sub New(cargadorDeSedes As AcuseReciboCargadorDeSedes)
    _cargadorDeSedes = cargadorDeSedes
  End Sub

  Public Function ListarDirectoriosDeNotificadoresPorNombreSede(nombreSede As String) As List(Of String)
    ' Matching compares the whole folder name with the office name.
    ' When nothing matches, pathSede is Nothing and the result is an empty list.
    Dim pathSede = _cargadorDeSedes.ListarDirectoriosDeSedes().FirstOrDefault(Function(f) Path.GetFileName(f) = nombreSede)
    Return ListarDirectoriosDeNotificadoresPorPathSede(pathSede)
  End Function

  Public Function ListarDirectoriosDeNotificadoresPorPathSede(pathSede As String) As List(Of String)
    Dim listPathNotificadores As List(Of String) = Nothing
    ' Returning early here means Directory.GetDirectories is never called with Nothing or an empty
    ' path.
    If String.IsNullOrEmpty(pathSede) Then
      listPathNotificadores = New List(Of String)
    Else
      ' Ejemplo: Nombre del notificador que cumple la expresión regular, A1, A20
      Dim expression = New Regex("A\d+")
      ' Only direct subfolders are read. The regex is unanchored and case-sensitive, so both "A1"
      ' and "XA3" pass, while "a1" and "B2" do not.
      listPathNotificadores = Directory.GetDirectories(pathSede).Where(
                                                Function(f)
                                                  Dim result = expression.Matches(Path.GetFileName(f))
                                                  Return result.Count > 0
                                                End Function).ToList()
    End If
    Return listPathNotificadores
  End Function

  Public Function CargarNotificadoresPorNombreSede(nombreSede As String) As List(Of String)
    Dim pathNotificadores = ListarDirectoriosDeNotificadoresPorNombreSede(nombreSede)
    Return pathNotificadores.Select(Function(f) Path.GetFileName(f)).ToList()
  End Function

  Public Function CargarNotificadoresPorPathSedeSede(pathSede As String) As List(Of String)
    Dim pathNotificadores = ListarDirectoriosDeNotificadoresPorPathSede(pathSede)
    Return pathNotificadores.Select(Function(f) Path.GetFileName(f)).ToList()
  End Function

End Class
