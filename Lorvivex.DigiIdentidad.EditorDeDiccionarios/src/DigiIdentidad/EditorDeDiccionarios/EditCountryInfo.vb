' Dialog that edits a country's name, nationality and trigram into CurrentValue, setting
' DialogResult OK on accept and Cancel on cancel. The constructor localizes the title and labels.
' The icon clicks route to the button handlers, so both paths give the same result.
Imports Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios

Namespace DigiIdentidad.EditorDeDiccionarios
Public Class EditCountryInfo

    Property CurrentValue As New Core.Pais

    Public Sub New()
        InitializeComponent()

        ' Moving the buttons off-screen hides them while they stay on the form; the icons act as
        ' the visible controls.
        cmdAccept.Left = -1000
        cmdCancel.Left = -1000

        TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.EditCountryInfo_New_TitleFieldText)
        Label1.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.EditCountryInfo_New_Label1Text)
        Label2.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.EditCountryInfo_New_Label2Text)
    End Sub

    Private Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
        ' The designer gives this button DialogResult None; the dialog reports OK only when all
        ' three fields hold non-blank text.
        If Not String.IsNullOrWhiteSpace(txtPais.Text.Trim) AndAlso Not String.IsNullOrWhiteSpace(txtNacionalidad.Text) AndAlso Not String.IsNullOrWhiteSpace(txtTrigrama.Text) Then
            ' All three values are trimmed before they are stored, and each accept overwrites the
            ' same Pais instance.
            CurrentValue.Nombre = txtPais.Text.Trim
            CurrentValue.Nacionalidad = txtNacionalidad.Text.Trim
            CurrentValue.Trigrama = txtTrigrama.Text.Trim
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub AcceptIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AcceptIcon.Click
        ' The handler does not read sender or e, so passing Nothing is enough.
        cmdAccept_Click(Nothing, Nothing)
    End Sub

    Private Sub CancelIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelIcon.Click
        cmdCancel_Click(Nothing, Nothing)
    End Sub
End Class
End Namespace
