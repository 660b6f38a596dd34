' Lists office folders under the unprocessed-images folder and under the doubtful folder, and
' keeps a per-office, per-date scan counter in an XML file. Each listing reloads the configuration
' into CurrentConfig. It then drops folders whose path ends with an excluded name. GetSedePath and
' LeerAumentarContadorEscaneos rely on ListarDirectoriosDeSedes to map a bare office name to a
' full path. An office is therefore found only if its folder passes that filter.
Imports System.IO
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.OMR.Acuses
Imports System.Xml.Serialization

Public Class AcuseReciboCargadorDeSedes

  Public Sub New()
    AcuseReciboController = New ConfiguracionDigiIdentidadAcuseRecibo()
  End Sub

  Private _CurrentConfig As AcuseReciboConfigVM
  Private Property CurrentConfig As AcuseReciboConfigVM
    Get
      Return _CurrentConfig
    End Get
    Set(ByVal value As AcuseReciboConfigVM)
      _CurrentConfig = value
    End Set
  End Property

  Private _AcuseReciboController As ConfiguracionDigiIdentidadAcuseRecibo
  Private Property AcuseReciboController As ConfiguracionDigiIdentidadAcuseRecibo
    Get
      Return _AcuseReciboController
    End Get
    Set(ByVal value As ConfiguracionDigiIdentidadAcuseRecibo)
      _AcuseReciboController = value
    End Set
  End Property

  Public Function CargarSedes() As List(Of String)

    CurrentConfig = AcuseReciboController.Load()
    Dim carpetasExistentes As List(Of String)
    ' EndsWith is a case-sensitive suffix test on the whole path, so a folder named "NoDebug" is
    ' also dropped because it ends with "Debug".
    Dim listCarpetasDescartadas = New List(Of String) From {"Descartados", "Dudosos", "FotoFirma", "Debug", "DebugV3"}

    Dim currentPath As String = ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(True)
    carpetasExistentes = Directory.GetDirectories(currentPath).ToList()
    carpetasExistentes = carpetasExistentes.Where(
                                                  Function(f)
                                                    Return Not listCarpetasDescartadas.Any(
                                                                                       Function(x)
                                                                                         Return f.EndsWith(x)
                                                                                       End Function)
                                                  End Function).ToList()

    Dim listCarpetasLimpias = New List(Of String)
    For Each unaCarpeta In carpetasExistentes
      ' Removes the root path to leave the folder name. Whether a leading separator remains
      ' depends on whether the root path ends with one.
      listCarpetasLimpias.Add(unaCarpeta.Replace(currentPath, String.Empty))
    Next

    Return listCarpetasLimpias

  End Function

  ''' <summary>
  ''' Holds one XML entry per date. Contador is the number that the next scan on that date will
  ''' receive.
  ''' </summary>
  Public Class ContadorEscaneos
    Public Property Fecha As Date
    Public Property Contador As Integer
  End Class

  ''' <summary>
  ''' Returns Nothing unless a listed folder's last segment equals the name exactly.
  ''' </summary>
  Public Function GetSedePath(nombreSede As String) As String
    Return ListarDirectoriosDeSedes().FirstOrDefault(Function(f) Path.GetFileName(f) = nombreSede)
  End Function


  ''' <summary>
  ''' Returns the number for this scan and stores the next one. For a new date, the first call
  ''' returns 1 and stores 2, and the second call returns 2 and stores 3. Dates are compared as
  ''' whole Date values, so the same day with a different time gets its own counter.
  ''' </summary>
  Public Function LeerAumentarContadorEscaneos(nombreSede As String, unaFecha As Date) As Integer
    Const numeroInicialEscaneos As Integer = 1, numeroBasePara2 As Integer = 2

    Dim numeroEscaneo As Integer = numeroInicialEscaneos
    Dim pathSede As String = Me.GetSedePath(nombreSede)

    ' Directory.Exists is False for Nothing, so an office name that matches no folder also ends
    ' here with the exception.
    If Not Directory.Exists(pathSede) Then
      Throw New DirectoryNotFoundException(String.Format("El directorio de la sede no existe o no es accesible {0}", pathSede))
    End If

    Dim nombreFicheroContador As String = Path.Combine(pathSede, "ContadorEscaneos.xml")
    Dim lstContadores As List(Of ContadorEscaneos) = New List(Of ContadorEscaneos)

    If File.Exists(nombreFicheroContador) Then
      Using reader As New StreamReader(nombreFicheroContador)
        Dim serializer As New XmlSerializer(lstContadores.GetType())
        ' The file's contents replace the empty list, so every stored date is kept and written
        ' back below.
        lstContadores = serializer.Deserialize(reader)
        reader.Close()
      End Using
    End If

    Dim contadorCorrespondienteAlDia As ContadorEscaneos = lstContadores.FirstOrDefault(Function(f) f.Fecha = unaFecha)

    If contadorCorrespondienteAlDia IsNot Nothing Then
      ' existe el contador para ese dia, solo hay que addicionar el escaneo correspondiente
      numeroEscaneo = contadorCorrespondienteAlDia.Contador
      contadorCorrespondienteAlDia.Contador += 1
    Else
      ' Es el primer contador para el dia correspondiente
      numeroEscaneo = numeroInicialEscaneos
      lstContadores.Add(New ContadorEscaneos With {.Fecha = unaFecha, .Contador = numeroBasePara2})
    End If

    ' StreamWriter overwrites the file, so the whole list is saved again, including the updated or
    ' new entry.
    Using _writer As New StreamWriter(nombreFicheroContador)
      Dim _serializer As New XmlSerializer(lstContadores.GetType())
      _serializer.Serialize(_writer, lstContadores)
      _writer.Close()
    End Using

    Return numeroEscaneo

  End Function

  Public Function ListarDirectoriosDeSedes() As List(Of String)
    Dim carpetasExistentes As List(Of String)
    CurrentConfig = AcuseReciboController.Load()
    Dim listCarpetasDescartadas = New List(Of String) From {"Descartados", "Dudosos", "FotoFirma", "Debug", "DebugV3"}
    carpetasExistentes = Directory.GetDirectories(ModOpcionesCarpetas.RutaCarpetasImagenesSinProcesar(True)).ToList()
    Return carpetasExistentes.Where(
                        Function(f)
                          Return Not listCarpetasDescartadas.Any(
                                                 Function(x)
                                                   Return f.EndsWith(x)
                                                 End Function)
                        End Function).ToList()
  End Function

  ''' <summary>
  ''' Uses the same exclusion filter as ListarDirectoriosDeSedes but starts from the doubtful
  ''' folder. With no As clause the result is typed Object, and ExtraerSede assigns it to a List(Of
  ''' String).
  ''' </summary>
  Public Function ListarDirectoriosSedesDudosos()
    Dim carpetasExistentes As List(Of String)
    CurrentConfig = AcuseReciboController.Load()
    Dim listCarpetasDescartadas = New List(Of String) From {"Descartados", "Dudosos", "FotoFirma", "Debug", "DebugV3"}
    carpetasExistentes = Directory.GetDirectories(ModOpcionesCarpetas.RutaCarpetaDudosos()).ToList()
    Return carpetasExistentes.Where(
                        Function(f)
                          Return Not listCarpetasDescartadas.Any(
                                                 Function(x)
                                                   Return f.EndsWith(x)
                                                 End Function)
                        End Function).ToList()
  End Function

End Class
