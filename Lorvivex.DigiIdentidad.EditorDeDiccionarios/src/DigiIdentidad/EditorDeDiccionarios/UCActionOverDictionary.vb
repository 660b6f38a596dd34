' User control that shows one pending dictionary action as a checkbox line. The main constructor
' rejects null or None actions, writes the checkbox text from the action, then styles the control
' by action type. Clicking anywhere on the control toggles the checkbox.
Namespace DigiIdentidad.EditorDeDiccionarios
Public Class UCActionOverDictionary
    Public Property AsociatedAction As ActionOverDictionary

    ''' <summary>
    ''' For the designer; leaves AsociatedAction unset, so LoadAction and SetLookAndFeel do not run.
    ''' </summary>
    <Obsolete("No uses este constructor si no sabes lo que estás haciendo")> _
    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    End Sub


    Public Sub New(ByVal action As ActionOverDictionary)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        If IsNothing(action) Then
            Throw New NoNullAllowedException("La accion suministrada al control de usuario UCActionOverDictionary no puede ser nula")
        End If

        If action.ActionType = EnumDictionaryActionType.None Then
            Throw New Exception("El tipo de acción de la acción suministrada al de usuario UCActionOverDictionary no puede ser None")
        End If

        Me.AsociatedAction = action
        LoadAction()
        SetLookAndFeel()
    End Sub

    Private Sub LoadAction()
        Dim text As String = String.Empty
        text = "Añadir la nueva "
        ' E.g. AddKey with key "Madrid" gives "Añadir la nueva clave Madrid"; every other type
        ' uses the correction wording.
        If Me.AsociatedAction.ActionType = EnumDictionaryActionType.AddKey Then
            text = text & "clave " & Me.AsociatedAction.Key
        Else
            text = text & "Corrección " & Me.AsociatedAction.Correction & " a la clave " & Me.AsociatedAction.Key
        End If
        Me.chkMakeAction.Text = text
    End Sub

    Private Sub SetLookAndFeel()
        ' Corrections are indented 50 pixels and drawn in a lighter blue, setting them apart from
        ' the dark blue rows.
        If Me.AsociatedAction.ActionType = EnumDictionaryActionType.addCorrectionToKey Then
            Me.chkMakeAction.Left += 50
            Me.BackColor = Color.FromArgb(24, 126, 194)
        Else
            Me.BackColor = Color.DarkBlue
        End If

    End Sub

    Private Sub UCActionOverDictionary_Click(sender As Object, e As EventArgs) Handles MyBase.Click
        If chkMakeAction.Checked Then
            chkMakeAction.Checked = False
        Else
            chkMakeAction.Checked = True
        End If
    End Sub
End Class
End Namespace
