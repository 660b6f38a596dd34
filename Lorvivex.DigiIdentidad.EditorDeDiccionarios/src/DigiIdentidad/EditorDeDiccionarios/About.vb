' A dialog that shows localized captions and closes with an OK result when either the accept icon
' or the accept button is clicked. Its link opens a fixed web address through Process.Start.
Imports Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios

Namespace DigiIdentidad.EditorDeDiccionarios
Public Class About


    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

        Me.Label1.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.About_Label1_Text)

        ' Runs after InitializeComponent, so the localized captions replace the designer text.
        Me.cmdAccept.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.About_cmdAccept_Text)


    End Sub


    Private Sub AcceptIcon_Click(sender As System.Object, e As System.EventArgs) Handles AcceptIcon.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdAccept_Click(sender As System.Object, e As System.EventArgs) Handles cmdAccept.Click
        ' Reuses the icon handler, which ignores its arguments, so both controls close the dialog
        ' the same way.
        Me.AcceptIcon_Click(Nothing, Nothing)
    End Sub

    Private Sub lnkWeb_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWeb.LinkClicked
        Process.Start("http://www.lorvivex.es")
    End Sub
End Class
End Namespace
