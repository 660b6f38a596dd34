Namespace DigiIdentidad.EditorDeDiccionarios
Public Class EditForm
    Property CurrentValue() As String
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Kept off-screen, not hidden, so Enter and Escape still reach them as AcceptButton and
        ' CancelButton; the icons are the visible controls.
        cmdAccept.Left = -1000
        cmdCancel.Left = -1000

        TitleField.Text = Global.Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios.LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.EditForm_New_TitleField)
    End Sub
    Private Sub AcceptIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptIcon.Click
        cmdAccept_Click(AcceptIcon, e)
    End Sub
    Private Sub CancelIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelIcon.Click
        cmdCancel_Click(CancelIcon, e)
    End Sub
    Private Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
        ' Blank input keeps the dialog open; accepted text is stored untrimmed, so " AB " stays "
        ' AB ".
        If Not String.IsNullOrEmpty(txtValue.Text.Trim) Then
            CurrentValue = txtValue.Text
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
