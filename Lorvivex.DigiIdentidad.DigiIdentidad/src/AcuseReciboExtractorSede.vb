Imports System.IO
Imports Lorvivex.DigiIdentidad.Core

Public Class AcuseReciboExtractorSede

  Private _cargadorSedes As AcuseReciboCargadorDeSedes

  Public Sub New(cargadorSedes As AcuseReciboCargadorDeSedes)
    _cargadorSedes = cargadorSedes
  End Sub

  ''' <summary>
  ''' Devuelve la sede correspondiente a una imagen, incluídos los directorios de dudosos
  ''' </summary>
  ''' <param name="item">El documento que tiene el resultado de acuse de recibo</param>
  Public Function ExtraerSede(item As IntnDocumentoIdentidad) As String
    If IsNothing(item) Then
      Return Nothing
    End If

    If String.IsNullOrEmpty(item.RutaImagenAnverso) Then
      Return Nothing
    End If

    ' Expects the layout office\courier\image, so the image's grandparent folder is the office.
    Dim infoDire = Directory.GetParent(item.RutaImagenAnverso)
    Dim nombreNotificador = infoDire.FullName
    Dim directorioSede = Directory.GetParent(nombreNotificador)
    ' Images under the dudosos root are looked up among that root's office folders.
    Dim pathDirectoriosSede As List(Of String) = If(AlmacenDudosos.PathEnDudosos(item.RutaImagenAnverso), _cargadorSedes.ListarDirectoriosSedesDudosos(), _cargadorSedes.ListarDirectoriosDeSedes())
    ' Exact string comparison, so differences in case or a trailing separator mean no match.
    Dim pathSede = pathDirectoriosSede.FirstOrDefault(Function(f) f.Equals(directorioSede.FullName))

    ' Returns an empty string for an office that is not found, unlike Nothing for a missing item
    ' or path.
    If String.IsNullOrEmpty(pathSede) Then
      Return String.Empty
    End If

    Return Path.GetFileName(pathSede)

  End Function


End Class
