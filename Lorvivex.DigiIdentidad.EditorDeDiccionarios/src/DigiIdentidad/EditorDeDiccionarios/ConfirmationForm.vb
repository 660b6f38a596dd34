' Yes/no confirmation dialog whose labels are localized and whose centered element text is set by
' the caller. Clicking Accept or Cancel, or one of their icons, sets DialogResult to OK or Cancel,
' and that closes a modal form.
Imports Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios

Namespace DigiIdentidad.EditorDeDiccionarios
''' <summary>
''' Formulario de confirmación
''' </summary>
Public Class ConfirmationForm

    Public Sub New()
        InitializeComponent()

        ' Moving the buttons off-screen keeps them on the form and their handlers active while
        ' only the icons are seen.
        Me.cmdAccept.Left = -1000
        Me.cmdCancel.Left = -1000

        Me.TitleField.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.ConfirmationForm_New_TitleFieldText)
        Me.Label1.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.ConfirmationForm_New_Label1Text)
        Me.Elemento.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.ConfirmationForm_New_ElementoText)

    End Sub

    Private Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub AcceptIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptIcon.Click
        cmdAccept_Click(AcceptIcon, e)
    End Sub

    Private Sub CancelIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelIcon.Click
        cmdCancel_Click(CancelIcon, e)
    End Sub
    Public Sub SetElement(ByVal element As String)
        Me.Elemento.Text = element
        ' The label is centered horizontally. With a form width of 400 and a label width of 100,
        ' Left is (400-100)/2 = 150. The division gives a Double, which is converted to Integer on
        ' assignment.
        Me.Elemento.Left = (Me.Width - Me.Elemento.Width) / 2
    End Sub
End Class
End Namespace
