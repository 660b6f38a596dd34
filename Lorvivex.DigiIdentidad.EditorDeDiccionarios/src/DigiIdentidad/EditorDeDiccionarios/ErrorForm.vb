Namespace DigiIdentidad.EditorDeDiccionarios
Public Class ErrorForm

    Public Sub New()
        InitializeComponent()
        ' Off-screen so Enter still closes the form through AcceptButton; the icon is the visible
        ' control.
        cmdAccept.Left = -1000
        TitleForm.Text = "Error"
    End Sub

    Private Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub AcceptIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptIcon.Click
        cmdAccept_Click(Nothing, Nothing)
    End Sub
End Class
End Namespace
