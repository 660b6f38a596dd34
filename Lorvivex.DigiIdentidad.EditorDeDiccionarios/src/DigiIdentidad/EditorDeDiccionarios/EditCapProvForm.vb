' Dialog that fills CurrentValue with a trimmed capital and province name; it closes with OK only
' when both boxes hold non-blank text, and the accept and cancel icons run the button handlers.
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization
Imports WPFLocalizeExtension.Extensions

Namespace DigiIdentidad.EditorDeDiccionarios
Public Class EditCapProvForm

    Public Property CurrentValue As CiudadProvincia = New CiudadProvincia()

    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' The buttons sit off-screen so only the icons show, yet their click logic still runs
        ' through the icon handlers below.
        Me.cmdAccept.Left = -1000
        Me.cmdCancel.Left = -1000

        Me.TitleField.Text = "Capital"
        Me.Label1.Text = "Provincia"

    End Sub

    Private Sub cmdAccept_Click(sender As Object, e As EventArgs) Handles cmdAccept.Click
        ' If either box is empty or only whitespace, nothing is stored and DialogResult stays
        ' unset, so the dialog stays open.
        If Not String.IsNullOrWhiteSpace(Me.txtCapital.Text.Trim) AndAlso Not String.IsNullOrWhiteSpace(Me.txtProvincia.Text) Then
            CurrentValue.Nombre = Me.txtCapital.Text.Trim
            CurrentValue.Provincia = Me.txtProvincia.Text.Trim
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub AcceptIcon_Click(sender As Object, e As EventArgs) Handles AcceptIcon.Click
        ' Passing Nothing works because neither button handler reads sender or e.
        Me.cmdAccept_Click(Nothing, Nothing)
    End Sub

    Private Sub CancelIcon_Click(sender As Object, e As EventArgs) Handles CancelIcon.Click
        Me.cmdCancel_Click(Nothing, Nothing)
    End Sub

End Class
End Namespace
