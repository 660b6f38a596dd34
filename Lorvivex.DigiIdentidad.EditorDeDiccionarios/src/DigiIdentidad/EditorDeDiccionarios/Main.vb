' Program entry point: picks the UI culture from an optional first argument, then shows MainForm
' modally.
Imports System.Globalization
Imports WPFLocalizeExtension.Engine

Namespace DigiIdentidad.EditorDeDiccionarios
Module Main
    <STAThread()> _
    Public Sub Main()

        Dim cultures As List(Of String) = New List(Of String) From {"es-ES", "en-GB"}
        Dim commandLineArgs = Environment.GetCommandLineArgs()

        If commandLineArgs.Length > 1 Then
            Dim newLenguaje As String = commandLineArgs(1)
            ' Only the exact, case-sensitive names in the list are accepted; e.g. "en-gb" keeps
            ' the default culture.
            If cultures.Contains(newLenguaje) Then
                LocalizeDictionary.Instance.Culture = New CultureInfo(newLenguaje)
            End If
        End If
        Dim frmMain As New MainForm
        frmMain.ShowDialog()

    End Sub

End Module
End Namespace
