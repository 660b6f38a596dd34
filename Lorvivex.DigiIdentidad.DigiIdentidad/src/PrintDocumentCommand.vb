' Prints the identity document shown in the editor by turning it into HTML, writing that to a temp
' file and sending the file to WebPagePrinter. The command parameter must be a Tuple of the Main
' window and a Boolean flag. CanExecute and Execute both read the window's processing state and
' editor, and WPF re-queries CanExecute through CommandManager. The class also holds small
' wrappers over the Win32 FindWindow and SetWindowPos calls.
Imports System.Windows
Imports System.Windows.Input
Imports System.IO
Imports System.Text

Public Class PrintDocumentCommand
    Implements ICommand


    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Long

    Private Declare Function SetWindowPos Lib "user32" Alias "SetWindowPos" (ByVal hWnd As Int32, _
        ByVal hWndInsertAfter As Int32, ByVal x As Int32, ByVal Y As Int32, _
        ByVal cx As Int32, ByVal cy As Int32, ByVal wFlags As Int32) As Long

    Public Function CanExecute(ByVal parameter As [Object]) As Boolean Implements System.Windows.Input.ICommand.CanExecute
        If IsNothing(parameter) Then Return True

        ' Any non-null parameter that is not a Tuple(Of Main, Boolean) makes DirectCast throw
        ' InvalidCastException.
        Dim tupla = DirectCast(parameter, Tuple(Of Main, Boolean))
        Dim ventanaPrincipal = tupla.Item1

        ' Estamos imprimiendo el objeto modificado en la pantalla de edicion o
        ' imprimiendo el objeto sin modificar en la pantalla de Visor.
        ' no puedo imprimir si estoy procesando desde el esc.o la carpeta
        If (ventanaPrincipal.DigiIdentidad.Procesar.DocumentosProcesados.Count > 0 AndAlso ventanaPrincipal.bEstoyProcesandoDesdeCarpeta = False) OrElse ventanaPrincipal.DocumentoAbierto = 1 Then
            ' For example, 3 processed documents while folder processing runs and DocumentoAbierto
            ' = 0 gives False, but DocumentoAbierto = 1 alone gives True.
            Return True
        Else : Return False
        End If

    End Function


    Public Sub Execute(ByVal parameter As [Object]) Implements System.Windows.Input.ICommand.Execute
        If Not IsNothing(parameter) Then

            Dim tupla = DirectCast(parameter, Tuple(Of Main, Boolean))
            Dim ventanaPrincipal = tupla.Item1
            ' The flag goes to ToHTML as its third argument, after the temp paths of the front and
            ' back JPGs.
            Dim imprimirImagenes = tupla.Item2

            Try
                Dim html = CStr(ventanaPrincipal.EditorDocIdentidad.ObtenerDocumento().ToHTML(ventanaPrincipal.VisorDNI.ObtenerTempPathAnversoJPG(), ventanaPrincipal.VisorDNI.ObtenerTempPathReversoJPG(), imprimirImagenes))

                Dim printer As New WebPagePrinter
                Dim sTempPath = IO.Path.GetTempPath()

                ' The file name is fixed and append is False, so each print overwrites the last
                ' temp.html, and Using closes the file before Print reads it.
                Using outfile As New StreamWriter(sTempPath & "temp.html", False, Encoding.UTF8)
                    outfile.Write(html)
                End Using


                printer.Print(sTempPath & "temp.html")

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    Public Custom Event CanExecuteChanged As EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
        AddHandler(value As EventHandler)
            AddHandler CommandManager.RequerySuggested, value
        End AddHandler
        RemoveHandler(value As EventHandler)
            RemoveHandler CommandManager.RequerySuggested, value
        End RemoveHandler
        RaiseEvent(sender As Object, e As EventArgs)
            CommandManager.InvalidateRequerySuggested()
        End RaiseEvent
    End Event


    Public Function WindowHandle(ByVal sTitle As String) As Long
        ' With vbNullString as the class name, FindWindow matches on the window title alone.
        Dim sClassName As String = vbNullString
        WindowHandle = FindWindow(sClassName, sTitle)
    End Function

    ''' <summary>
    ''' The SetWindowPos result is discarded, so this always returns Nothing.
    ''' </summary>
    Public Function SetWP(ByVal hwnd As Long, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Object
        Call SetWindowPos(hwnd, hWndInsertAfter, x, Y, cx, cy, wFlags)
        Return Nothing
    End Function
End Class
