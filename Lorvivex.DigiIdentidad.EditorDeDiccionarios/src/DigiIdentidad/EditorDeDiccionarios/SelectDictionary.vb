' Dialog that lets the user pick one of the configured dictionary files. The constructor fills
' choices with path-to-display-name pairs, then binds them to CmbDiccionarios so names are shown
' while the path is the selected value. Accepting copies that path into CurrentItem and sets
' DialogResult to OK; cancelling sets Cancel. The accept and cancel icons forward to the same
' handlers as the buttons.
Imports WPFLocalizeExtension.Engine

Namespace DigiIdentidad.EditorDeDiccionarios
Public Class SelectDictionary
    ''' <summary>
    ''' Path of the chosen dictionary file, written when the dialog is accepted.
    ''' </summary>
    Public Property CurrentItem As String

    ''' <summary>
    ''' Maps each dictionary file path (key) to its display name (value); keys must be distinct.
    ''' </summary>
    Private Property choices As New Dictionary(Of String, String)


    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' The buttons are moved out of view; the icon handlers below call their click handlers
        ' instead.
        cmdAccept.Left = -1000
        cmdCancel.Left = -1000


        TitleForm.Text = Localization.EditorDeDiccionarios.LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.SelectDictionary_New_TitleFormText)

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        FillDictionary()
        FillCombobox()
        TitleField.Text = Localization.EditorDeDiccionarios.LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.SelectDictionary_New_TitleField)
    End Sub

    Private Sub cmdAccept_Click(sender As Object, e As EventArgs) Handles cmdAccept.Click
        ' SelectedValue is the key of the chosen pair, that is the file path, because ValueMember
        ' is "Key".
        Me.CurrentItem = CStr(CmbDiccionarios.SelectedValue)
        ' Setting DialogResult closes the dialog when it was opened with ShowDialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub AcceptIcon_Click(sender As Object, e As EventArgs) Handles AcceptIcon.Click
        cmdAccept_Click(Nothing, Nothing)
    End Sub

    Private Sub CancelIcon_Click(sender As Object, e As EventArgs) Handles CancelIcon.Click
        cmdCancel_Click(Nothing, Nothing)
    End Sub

    Private Sub FillDictionary()

        ' Dictionary.Add throws ArgumentException if two configured paths are equal, and any
        ' exception from reading the configuration also lands in the catch below.
        Try
            choices.Add(Core.Configuracion.Configuracion.RutaDelDiccionarioDePaises(), "Paises")
            choices.Add(Core.Configuracion.Configuracion.RutaDelDiccionarioDePaisesInformacion(), "Información de Paises")
            choices.Add(Core.Configuracion.Configuracion.RutaDelDiccionarioDeTrigramas(), "Codigos de Paises")
            choices.Add(Core.Configuracion.Configuracion.RutaDelDiccionarioDeCiudadesPaises(), "Ciudades y Paises")
            choices.Add(Core.Configuracion.Configuracion.RutaDelDiccionarioDeCiudadesProvincias(), "Ciudades y Provincias")
            choices.Add(Core.Configuracion.Configuracion.RutaDelDiccionarioDeGrandesCiudades(), "Grandes Ciudades")
            choices.Add(Core.Configuracion.Configuracion.RutaDelDiccionarioDeLocalidades(), "Localidades")
            choices.Add(Core.Configuracion.Configuracion.RutaDelDiccionarioDeNacionalidades(), "Nacionalidades")
            choices.Add(Core.Configuracion.Configuracion.RutaDelDiccionarioDeNombresPropios(), "Nombres Propios")
            choices.Add(Core.Configuracion.Configuracion.RutaDelDiccionarioDeApellidos(), "Apellidos")
            choices.Add(Core.Configuracion.Configuracion.RutaDelDiccionarioDeProvincias(), "Provincias")
            choices.Add(Core.Configuracion.Configuracion.RutaDelDiccionarioDeVias(), "Vías")

        Catch ex As Exception

            MessageBox.Show(Localization.EditorDeDiccionarios.LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.FillDictionary_New_MsgBoxOcurrio), Localization.EditorDeDiccionarios.LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.FillDictionary_New_MsgBoxError))
            CurrentItem = ""
            cmdAccept_Click(Nothing, Nothing)

            ' The exception is rethrown after the message, so the constructor fails and the caller
            ' must handle it.
            Throw
        End Try

    End Sub

    Private Sub FillCombobox()
        ' Must run after FillDictionary; the BindingSource wraps the filled dictionary, exposing
        ' each KeyValuePair as an item whose Value is shown and whose Key is returned.
        CmbDiccionarios.DataSource = New BindingSource(choices, Nothing)
        CmbDiccionarios.DisplayMember = "Value"
        CmbDiccionarios.ValueMember = "Key"
    End Sub

    Private Sub SelectDictionary_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub
End Class
End Namespace
