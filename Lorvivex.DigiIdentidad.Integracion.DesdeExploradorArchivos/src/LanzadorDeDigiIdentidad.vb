' Starts the executable at the given path with a fixed command text, or shows a message box when
' the path is null or empty.
Imports System.Diagnostics

Public Class LanzadorDeDigiIdentidad
    Public Sub LanzarComandoDesdeArchivo(pathDigiIdentidad As String)

        If Not String.IsNullOrEmpty(pathDigiIdentidad) Then
            ' The argument goes unquoted, so a standard argument parser sees two words.
            Process.Start(pathDigiIdentidad, "Comando Archivo")
        Else
            MsgBox("No se pudo localizar la ruta de DigiIdentidad")
        End If
    End Sub

    Public Sub LanzarComandoDesdeEscaner(pathDigiIdentidad As String)
        If Not String.IsNullOrEmpty(pathDigiIdentidad) Then
            Process.Start(pathDigiIdentidad, "Comando Escaner")
        Else
            MsgBox("No se pudo localizar la ruta de DigiIdentidad")
        End If
    End Sub


End Class
