' Dialog that collects a city and a country into CurrentValue, accepting only when both text boxes
' hold non-blank text and cancelling otherwise.
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios

Namespace DigiIdentidad.EditorDeDiccionarios
Public Class EditCiudadPaisForm
	Property CurrentValue As New CiudadPais

	Sub New()

		' Llamada necesaria para el diseñador.
		InitializeComponent()

		' The buttons are pushed out of view but kept on the form; the visible icons reach the
		' same handlers.
		cmdAccept.Left = -1000
		cmdCancel.Left = -1000

		TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.EditCiudadPaisForm_New_TitleFieldText)
		Label1.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.EditCiudadPaisForm_New_Label1Text)
	End Sub

	Private Sub cmdAccept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
		' If either field is blank, nothing is written and the dialog stays open; txtProvincia's
		' text goes into Pais.
		If (Not String.IsNullOrWhiteSpace(txtCapital.Text.Trim())) AndAlso
			(Not String.IsNullOrWhiteSpace(txtProvincia.Text)) Then
			CurrentValue.Ciudad = txtCapital.Text.Trim()
			CurrentValue.Pais = txtProvincia.Text.Trim()

            ' Setting DialogResult closes the dialog when it is shown modally.
            Me.DialogResult = DialogResult.OK
		End If
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
	End Sub

	Private Sub AcceptIcon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AcceptIcon.Click
		' Passing Nothing is harmless because the handlers never read sender or e.
		cmdAccept_Click(Nothing, Nothing)
	End Sub
	Private Sub CancelIcon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelIcon.Click
		cmdCancel_Click(Nothing, Nothing)
	End Sub
End Class
End Namespace
