Imports System.IO
Imports Lorvivex.DigiIdentidad.Core.Configuracion.Configuracion

Module ModEscanerTwain

    Const CteArchivoTemporal As String = "DigiId"

    Public Sub EliminarImagenesTemporales()

        'Elimina las imágenes temporales de los documentos
        Try
            ' RutaCarpetaTemporal must end with a separator, since "FotoFirma\" is appended
            ' directly. Only files directly in the folder are deleted, not subfolders. A missing
            ' folder or the first file that cannot be deleted ends the whole cleanup silently,
            ' leaving the remaining files.
            Dim RutaTemp As New System.IO.DirectoryInfo(RutaCarpetaTemporal)
            Dim FotosTemp() As System.IO.FileInfo

            'Eliminamos archivos en rutas pricipales
            FotosTemp = RutaTemp.GetFiles()
            For Each foo As System.IO.FileInfo In FotosTemp
                foo.Delete()
            Next

            'Eliminamos las fotos de la carpeta de firmas
            Dim RutaMinutas As New System.IO.DirectoryInfo(RutaCarpetaTemporal & "FotoFirma\")
            Dim FotosMin() As System.IO.FileInfo
            FotosMin = RutaMinutas.GetFiles("*.JPG")
            For Each foo As System.IO.FileInfo In FotosMin
                foo.Delete()
            Next

        Catch ex As Exception

        End Try

    End Sub


    Public Function RutaArchivoTemporal() As String

        ' No separator is added, so the value is the temporary folder path followed directly by
        ' the "DigiId" prefix.
        RutaArchivoTemporal = RutaCarpetaTemporal() & CteArchivoTemporal

    End Function

    Public Function GetNombreArchivoEliminarTemp(ByVal strRutaOpcional As String) As String

        'Devuelve un nombre de archivo a partir de la ruta laborar y el tipo de archivo
        'Así todos los ficheros generados siguen una sintaxis de nombres

        Dim ArchivoTemp As String = ""

        Try

            ' With no path given, every call also empties the temporary folder through
            ' EliminarImagenesTemporales, after the name is built. With a path given, nothing is
            ' deleted and no "DigiId" prefix is used.
            If strRutaOpcional = "" Then

                'Usamos la ruta por defecto

                strRutaOpcional = RutaArchivoTemporal()

                If strRutaOpcional = "" Then Return ArchivoTemp

                ' The name is the prefix plus the current time as a Windows file time. It has no
                ' extension, and no file is created. Two calls that read the same clock value
                ' return the same name.
                ArchivoTemp = strRutaOpcional & Now.ToFileTime

                EliminarImagenesTemporales()

            Else

                'Usamos la ruta dada

                If Not strRutaOpcional.EndsWith("\") Then strRutaOpcional = strRutaOpcional & "\"

                ArchivoTemp = strRutaOpcional & Now.ToFileTime

            End If

        Catch ex As Exception
            ArchivoTemp = ""
        End Try

        Return ArchivoTemp

    End Function

    Public Function GetNombreRutaTemp_DEBUG() As String

        'Devuelve un nombre de archivo a partir de  la carpeta DEBUG que está en la carpeta temporal
        'Así todos los ficheros generados para DEBUG se guardan ahí 

        Dim ArchivoTemp As String = ""
        Dim RutaDEBUG As String

        Try

            RutaDEBUG = RutaCarpetaTemporal()

            If RutaDEBUG = "" Then Return ArchivoTemp

            RutaDEBUG = RutaDEBUG & "DEBUG"

            ' The DEBUG folder is never created here. Its presence alone turns debug output on;
            ' without it, "" is returned.
            If Directory.Exists(RutaDEBUG) Then
                ArchivoTemp = RutaDEBUG & "\" & Now.ToFileTime
            End If

        Catch ex As Exception
            ArchivoTemp = ""
        End Try

        Return ArchivoTemp

    End Function

    Public Function CopiarenDEBUG(ByVal Dni As ntnDocumentoIdentidad, ByVal CaraA As Integer) As String

        'Copia en la carpeta DEBUG-temp la página A o la B del docBase.
        'CaraA= 0 A   CaraA= 1 B   otro valor AB
        'Cocura no machacar nada (el archivo debe ser único)
        'Devuelve la ruta de la copia efectuada (sólo si existe la carpeta DEBUG)

        Dim ArchivoTemp As String = ""
        Dim RutaDEBUG As String

        Try

            RutaDEBUG = RutaCarpetaTemporal()
            If RutaDEBUG = "" Then Return ArchivoTemp

            RutaDEBUG = RutaDEBUG & "DEBUG"
            If Directory.Exists(RutaDEBUG) Then

                ' CopyFile does not overwrite, so an existing file with the same name throws and
                ' "" is returned. In AB mode only the reverse copy path is returned, and a failure
                ' on the second copy returns "" even though the front image was already copied.
                If CaraA = 0 Then    'Lado A
                    ArchivoTemp = RutaDEBUG & "\" & Path.GetFileName(Dni.RutaImagenAnverso)
                    FileIO.FileSystem.CopyFile(Dni.RutaImagenAnverso, ArchivoTemp)
                ElseIf CaraA = 1 Then    'Lado B 
                    ArchivoTemp = RutaDEBUG & "\" & Path.GetFileName(Dni.RutaImagenReverso)
                    FileIO.FileSystem.CopyFile(Dni.RutaImagenReverso, ArchivoTemp)
                Else                     'AB

                    ArchivoTemp = RutaDEBUG & "\" & Path.GetFileName(Dni.RutaImagenAnverso)
                    FileIO.FileSystem.CopyFile(Dni.RutaImagenAnverso, ArchivoTemp)
                    ArchivoTemp = RutaDEBUG & "\" & Path.GetFileName(Dni.RutaImagenReverso)
                    FileIO.FileSystem.CopyFile(Dni.RutaImagenReverso, ArchivoTemp)

                End If

            End If

        Catch ex As Exception
            ArchivoTemp = ""
        End Try

        Return ArchivoTemp

    End Function


End Module
