''' <summary>
''' Núcleo del agente de actualización, sobre un archivo Updater.xml: lee del servidor el XML de
''' versión (XMLCOMPROBACION), lo compara con la versión instalada (VERSION), descarga el instalador en
''' DIRECTORIODESCARGA comprobando su hash MD5 y se lo pasa al actualizador (RUTAACTUALIZADOR).
''' El XML de versión tiene un elemento por campo de E_Actualizacion:
''' &lt;ACTUALIZACION&gt;&lt;FICHERO&gt;url del instalador&lt;/FICHERO&gt;&lt;VERSION&gt;6.1.0&lt;/VERSION&gt;
''' &lt;HASH&gt;md5 en hexadecimal&lt;/HASH&gt;&lt;FECHA&gt;...&lt;/FECHA&gt;&lt;DESCRIPCION&gt;...&lt;/DESCRIPCION&gt;
''' &lt;ESPERARTERMINAR&gt;True&lt;/ESPERARTERMINAR&gt;&lt;/ACTUALIZACION&gt;
''' </summary>
Friend Class Class_Actualizador

#Region ". Variables locales"

    ' Códigos de error de ActualizarBajoDemanda y AbrirPaginaComprobacion (0 = correcto).
    Friend Const ERROR_DESCARGA As Integer = 1
    Friend Const ERROR_HASH As Integer = 2
    Friend Const ERROR_CANCELADO As Integer = 3
    Friend Const ERROR_ACTUALIZADOR As Integer = 4
    Friend Const ERROR_PAGINA As Integer = 5
    Friend Const ERROR_SIN_ACTUALIZACION As Integer = 6

    Private ReadOnly _RutaXml As String
    Private ReadOnly _Xml As New XmlDocument

    ''' <summary>
    ''' La versión publicada en el servidor, leída por ComprobarVersion.
    ''' </summary>
    Friend Property Actualizacion As E_Actualizacion
    Friend Property UltimaExcepcion As String = String.Empty

#End Region

#Region ". Constructor"

    Friend Sub New(rutaXml As String)
        _RutaXml = rutaXml
        _Xml.Load(rutaXml)
    End Sub

#End Region

#Region ". Propiedades"

    ''' <summary>
    ''' Versión instalada del programa.
    ''' </summary>
    Friend ReadOnly Property Version As String
        Get
            Return Texto(_Xml.DocumentElement, "VERSION")
        End Get
    End Property

    ''' <summary>
    ''' Días entre dos comprobaciones automáticas.
    ''' </summary>
    Friend ReadOnly Property PeriodoEspera As Integer
        Get
            Dim dias As Integer
            Integer.TryParse(Texto(_Xml.DocumentElement, "PERIODOESPERA"), dias)
            Return dias
        End Get
    End Property

#End Region

#Region ". Metodos"

    ''' <summary>
    ''' Lee el XML de versión del servidor en Actualizacion. True si su versión es posterior a la
    ''' instalada; False si no lo es o no se pudo leer (el motivo queda en UltimaExcepcion).
    ''' </summary>
    Friend Function ComprobarVersion() As Boolean
        Try
            Dim remoto As New XmlDocument
            Using cliente As New WebClient
                remoto.LoadXml(cliente.DownloadString(Texto(_Xml.DocumentElement, "XMLCOMPROBACION")))
            End Using
            Dim raiz = remoto.DocumentElement
            Actualizacion = New E_Actualizacion With {
                .Fichero = Texto(raiz, "FICHERO"),
                .Version = Texto(raiz, "VERSION"),
                .Hash = Texto(raiz, "HASH"),
                .Fecha = Texto(raiz, "FECHA"),
                .Descripcion = Texto(raiz, "DESCRIPCION"),
                .EsperarTerminar = CBool(Texto(raiz, "ESPERARTERMINAR"))}
            Return EsPosterior(Actualizacion.Version, Version)
        Catch ex As Exception
            UltimaExcepcion = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Una vez cumplido el periodo de espera desde la última comprobación, apunta la de hoy y, si hay
    ''' una versión posterior, la instala sin preguntar.
    ''' </summary>
    Friend Sub ComprobacionAutomatica()
        Dim ultima As Date
        If Date.TryParseExact(Texto(_Xml.DocumentElement, "ULTIMACOMPROBACION"), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, ultima) AndAlso
           ultima.AddDays(PeriodoEspera) > Today Then Return
        Guardar("ULTIMACOMPROBACION", Format(Now, "yyyyMMdd"))
        If ComprobarVersion() Then ActualizarBajoDemanda(False, True)
    End Sub

    ''' <summary>
    ''' Descarga el instalador de Actualizacion (con FrmProgresoDescarga si mostrarProgreso), comprueba
    ''' su hash y arranca el actualizador, que espera al cierre del programa si la versión lo pide
    ''' (EsperarTerminar) y, tras instalar, lo reinicia si reiniciar. Devuelve 0 o un código de error.
    ''' </summary>
    Friend Function ActualizarBajoDemanda(mostrarProgreso As Boolean, reiniciar As Boolean) As Integer
        If String.IsNullOrEmpty(Actualizacion.Fichero) Then Return ERROR_SIN_ACTUALIZACION
        Dim instalador = Path.Combine(Texto(_Xml.DocumentElement, "DIRECTORIODESCARGA"), Path.GetFileName(Actualizacion.Fichero))

        Dim resultado = Descargar(Actualizacion.Fichero, instalador, mostrarProgreso)
        If resultado <> 0 Then Return resultado
        If Not String.Equals(HashMD5(instalador), Actualizacion.Hash, StringComparison.OrdinalIgnoreCase) Then
            File.Delete(instalador)
            Return ERROR_HASH
        End If

        Try
            Process.Start(Texto(_Xml.DocumentElement, "RUTAACTUALIZADOR"), String.Format("""{0}"" {1} {2} {3}", instalador, Actualizacion.EsperarTerminar, reiniciar, False))
        Catch ex As Exception
            UltimaExcepcion = ex.Message
            Return ERROR_ACTUALIZADOR
        End Try
        Return 0
    End Function

    Friend Function AbrirPaginaComprobacion() As Integer
        Try
            Process.Start(Texto(_Xml.DocumentElement, "WEBCOMPROBACION"))
            Return 0
        Catch ex As Exception
            UltimaExcepcion = ex.Message
            Return ERROR_PAGINA
        End Try
    End Function

    ''' <summary>
    ''' Cambia el periodo de espera, que no puede pasar de PERIODOMAXIMO.
    ''' </summary>
    Friend Function CambiarPeriodoEspera(nDias As UInt16) As Boolean
        Dim maximo As Integer
        If Integer.TryParse(Texto(_Xml.DocumentElement, "PERIODOMAXIMO"), maximo) AndAlso nDias > maximo Then Return False
        Try
            Guardar("PERIODOESPERA", nDias.ToString)
            Return True
        Catch ex As Exception
            UltimaExcepcion = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Texto para el usuario de un código de error.
    ''' </summary>
    Friend Function CasoExcepcion(codigo As Integer) As String
        Select Case codigo
            Case ERROR_DESCARGA : Return "No se ha podido descargar la actualización: " & UltimaExcepcion
            Case ERROR_HASH : Return "El archivo descargado no coincide con el de la actualización"
            Case ERROR_CANCELADO : Return "Descarga cancelada"
            Case ERROR_ACTUALIZADOR : Return "No se ha podido iniciar el actualizador: " & UltimaExcepcion
            Case ERROR_PAGINA : Return "No se ha podido abrir la página de actualización: " & UltimaExcepcion
            Case ERROR_SIN_ACTUALIZACION : Return "No hay ninguna actualización comprobada"
            Case Else : Return UltimaExcepcion
        End Select
    End Function

    Private Function Descargar(url As String, destino As String, mostrarProgreso As Boolean) As Integer
        Dim fallo As Exception = Nothing
        Dim cancelada As Boolean = False
        Try
            Dim direccion As New Uri(url)
            Using cliente As New WebClient
                If mostrarProgreso Then
                    Using frm As New FrmProgresoDescarga
                        AddHandler frm.Shown, Sub() cliente.DownloadFileAsync(direccion, destino)
                        AddHandler frm.descargaCancelada, Sub() cliente.CancelAsync()
                        AddHandler cliente.DownloadProgressChanged, Sub(s, e)
                                                                        frm.pbDescarga.Value = e.ProgressPercentage
                                                                        frm.lbPorcentaje.Text = e.ProgressPercentage & " %"
                                                                    End Sub
                        AddHandler cliente.DownloadFileCompleted, Sub(s, e)
                                                                      fallo = e.Error
                                                                      cancelada = e.Cancelled
                                                                      frm.Close()
                                                                  End Sub
                        frm.ShowDialog()
                    End Using
                Else
                    cliente.DownloadFile(direccion, destino)
                End If
            End Using
        Catch ex As Exception
            fallo = ex
        End Try
        If cancelada Then Return ERROR_CANCELADO
        If fallo IsNot Nothing Then
            UltimaExcepcion = fallo.Message
            Return ERROR_DESCARGA
        End If
        Return 0
    End Function

    Private Sub Guardar(nombre As String, valor As String)
        Dim nodo As XmlNode = _Xml.DocumentElement(nombre)
        If nodo Is Nothing Then nodo = _Xml.DocumentElement.AppendChild(_Xml.CreateElement(nombre))
        nodo.InnerText = valor
        _Xml.Save(_RutaXml)
    End Sub

    Private Shared Function Texto(raiz As XmlElement, nombre As String) As String
        Dim nodo As XmlElement = raiz(nombre)
        Return If(nodo Is Nothing, String.Empty, nodo.InnerText.Trim())
    End Function

    ''' <summary>
    ''' Compara las versiones número a número; las partes que faltan cuentan como 0.
    ''' </summary>
    Private Shared Function EsPosterior(nueva As String, actual As String) As Boolean
        Dim n = nueva.Split("."c), a = actual.Split("."c)
        For i = 0 To Math.Max(n.Length, a.Length) - 1
            Dim vn = If(i < n.Length, CInt(n(i)), 0), va = If(i < a.Length, CInt(a(i)), 0)
            If vn <> va Then Return vn > va
        Next
        Return False
    End Function

    Private Shared Function HashMD5(ruta As String) As String
        Using md5 = Global.System.Security.Cryptography.MD5.Create(), archivo = File.OpenRead(ruta)
            Return BitConverter.ToString(md5.ComputeHash(archivo)).Replace("-", "")
        End Using
    End Function

#End Region

End Class
