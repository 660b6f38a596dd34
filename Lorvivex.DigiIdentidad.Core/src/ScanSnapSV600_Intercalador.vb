''' <summary>
''' Renames and moves a batch of scanned image files into one folder so that their numeric suffixes
''' give the page order. Every file in a call shares one prefix made from the folder path and the
''' current file time, followed by a three-digit sequence number and .jpg. Lists of up to three
''' files are numbered in list order. Longer lists are interleaved, so the first half of the list
''' takes the odd numbers and the second half the even numbers.
''' </summary>
Public Class ScanSnapSV600_Intercalador

    Public Function MoverListaArchivos(ByVal comandos As List(Of String), ByVal RutaCarpetasImagenesSinProcesar As String) As Resultado
        Dim resultado As New Resultado
        resultado.Codigo = EResultado.Correcto

        If String.IsNullOrEmpty(RutaCarpetasImagenesSinProcesar) Then
            resultado.Codigo = EResultado.ErrorRutas
            Return resultado
        End If

        Dim sRutaImagen As String = RutaCarpetasImagenesSinProcesar
        Dim sNuevaImagen As String = ""

        ' The folder path is joined without adding a separator, so it must already end in one for
        ' the files to land inside the folder.
        sRutaImagen = sRutaImagen & Now.ToFileTime() & "_"

        Select Case comandos.Count

            Case 1
                sNuevaImagen = sRutaImagen & "001.jpg"
                FileIO.FileSystem.MoveFile(comandos(0), sNuevaImagen)
            Case 2
                sNuevaImagen = sRutaImagen & "001.jpg"
                FileIO.FileSystem.MoveFile(comandos(0), sNuevaImagen)
                sNuevaImagen = sRutaImagen & "002.jpg"
                FileIO.FileSystem.MoveFile(comandos(1), sNuevaImagen)
            Case 3
                sNuevaImagen = sRutaImagen & "001.jpg"
                FileIO.FileSystem.MoveFile(comandos(0), sNuevaImagen)
                sNuevaImagen = sRutaImagen & "002.jpg"
                FileIO.FileSystem.MoveFile(comandos(1), sNuevaImagen)
                sNuevaImagen = sRutaImagen & "003.jpg"
                FileIO.FileSystem.MoveFile(comandos(2), sNuevaImagen)
            Case Else
                Dim intCiclos As Double = 0
                ' An odd count gives the last file the highest number. With five files, item 4
                ' becomes 005, items 0 and 2 become 001 and 002, and items 1 and 3 become 003 and
                ' 004. An empty list reaches this branch and moves nothing.
                If ((comandos.Count / 2) - Int(comandos.Count / 2)) > 0 Then
                    sNuevaImagen = sRutaImagen & RellenaCerosIzda(comandos.Count, 3) & ".jpg"
                    FileIO.FileSystem.MoveFile(comandos(comandos.Count - 1), sNuevaImagen)
                End If
                intCiclos = Int(comandos.Count / 2)
                For intContador = 0 To intCiclos - 1
                    sNuevaImagen = sRutaImagen & RellenaCerosIzda(intContador * 2 + 1, 3) & ".jpg"
                    FileIO.FileSystem.MoveFile(comandos(intContador), sNuevaImagen)

                    sNuevaImagen = sRutaImagen & RellenaCerosIzda(intContador * 2 + 2, 3) & ".jpg"
                    FileIO.FileSystem.MoveFile(comandos(intContador + intCiclos), sNuevaImagen)
                Next
        End Select

        Return resultado

    End Function
    ''' <summary>
    ''' Left-pads with zeros to plimite characters, so 7 with a limit of 3 gives 007. Text that is
    ''' already that long or longer comes back unchanged.
    ''' </summary>
    Public Function RellenaCerosIzda(ByVal vcad As String, ByVal plimite As Integer) As String
        On Error GoTo L1
        RellenaCerosIzda = ""
        Dim vcadre As String
        Dim v2 As Integer, v3 As Integer
        If Len(vcad) >= plimite Then
            RellenaCerosIzda = vcad
            Exit Function
        End If
        vcadre = vcad
        v3 = plimite - Len(vcad)
        For v2 = 1 To v3
            vcadre = "0" + vcadre
        Next v2
        RellenaCerosIzda = vcadre
L0:
        On Error GoTo 0
        Exit Function
L1:
        Resume L0
        Resume
    End Function

End Class
