' Reads the startup command line and decides what the main window does. A single argument opens a
' document at once. The pair Comando plus a source defers folder, file or scanner processing until
' the window has rendered.
Imports System.Windows

Public Class ManejadorLineaComando

	Public Sub New()
	End Sub

	Public Sub Ejecutar(ByVal ventanaPrincipal As Main)

		Dim args = Environment.GetCommandLineArgs()

		' GetCommandLineArgs includes the executable as its first element, so a length of 1 means
		' there are no arguments.
		If args.Length = 1 Then


		ElseIf args.Length = 2 Then 'Ejecución habitual Main.exe pathfichero
			Dim cmdOpen As New OpenDocumentCommand
			cmdOpen.Execute(ventanaPrincipal)
		ElseIf args.Length = 3 Then
			Dim palabraComando = args(1)
			Dim origen = args(2)
			' Any other command word or source is ignored. Handlers go on ContentRendered so the
			' commands run only after the window is shown.
			If palabraComando = "Comando" Then

				If origen = "Carpeta" Then
					AddHandler ventanaPrincipal.ContentRendered, AddressOf ProcesarDesdeCarpeta
				ElseIf origen = "Archivo" Then
					AddHandler ventanaPrincipal.ContentRendered, AddressOf ProcesarDesdeArchivo
				ElseIf origen = "Escaner" Then
					MessageBox.Show("Comando Escaner addhnadler")
					AddHandler ventanaPrincipal.ContentRendered, AddressOf ProcesarDesdeEscaner
				End If
			End If
		End If

	End Sub


	Private Sub ProcesarDesdeArchivo(ByVal sender As Object, ByVal e As EventArgs)
		Dim ventanaPrincipal As Main = CType(Application.Current.MainWindow, Main)
		MainCommands.ProcesarArchivoCommand.Execute(ventanaPrincipal)
	End Sub
	Private Sub ProcesarDesdeEscaner(ByVal sender As Object, ByVal e As EventArgs)
		Dim ventanaPrincipal As Main = CType(Application.Current.MainWindow, Main)
		MainCommands.ProcesarEscanerCommand.Execute(ventanaPrincipal)
	End Sub
	Private Sub ProcesarDesdeCarpeta(ByVal sender As Object, ByVal e As EventArgs)
		Dim ventanaPrincipal As Main = CType(Application.Current.MainWindow, Main)
		' This is set before Execute so a folder run started from the command line skips its
		' confirmation.
		MainCommands.ProcesarCarpetaCommand.AnularConfirmacion = True
		MainCommands.ProcesarCarpetaCommand.Execute(ventanaPrincipal)
	End Sub

End Class
