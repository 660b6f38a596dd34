' Shows dictionary actions as rows in a flow panel and, on Accept, runs the rows the user checked.
' Each add-key action is placed first, followed by the correction actions whose prerequisite is
' that key action. Corrections with no prerequisite go at the end, and actions of any other type
' are left out. Accept then walks the panel in that order, so a key is added before its own
' corrections. A failed action shows a message and does not stop the rest.
Imports Lorvivex.DigiIdentidad.Localization.EditorDeDiccionarios

Namespace DigiIdentidad.EditorDeDiccionarios
''' <summary>
''' Formulario de combinaciones de diccionarios
''' </summary>
Public Class CombinationForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal actions As List(Of ActionOverDictionary))
        ' Runs InitializeComponent first so that FlowPanel exists before LoadActions adds controls
        ' to it.
        Me.New()

        Me.LoadActions(actions)

        Me.TitleForm.Text = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.CombinationForm_TitleFormText)
    End Sub

    Public Sub LoadActions(ByVal actions As List(Of ActionOverDictionary))
        ' Both lists are built once from the input, so each later query filters only matching
        ' action types.
        Dim addKeyActions = (From action As ActionOverDictionary In actions Where action.ActionType = EnumDictionaryActionType.AddKey).ToList()
        Dim addCorrectionActions = (From action As ActionOverDictionary In actions Where action.ActionType = EnumDictionaryActionType.addCorrectionToKey).ToList()

        'Se agregan los addkey, con sus respectivos addCorrection
        For Each addKeyAction As ActionOverDictionary In addKeyActions
            'Agregamos la accion
            Dim uCAddKey As New UCActionOverDictionary(addKeyAction)
            Me.FlowPanel.Controls.Add(uCAddKey)

            'Agregamos los hijos
            Dim addCorrections = (From action As ActionOverDictionary In addCorrectionActions Where action.PrerequisiteAction IsNot Nothing AndAlso action.PrerequisiteAction.Equals(addKeyAction))

            For Each correction In addCorrections
                Dim uCCorrection As New UCActionOverDictionary(correction)
                Me.FlowPanel.Controls.Add(uCCorrection)
            Next
        Next

        'Se agregan los addCorrection sin relacionar
        Dim addCorrectionsLoose = (From action As ActionOverDictionary In addCorrectionActions Where action.PrerequisiteAction Is Nothing)
        For Each correction In addCorrectionsLoose
            Dim uCCorrection As New UCActionOverDictionary(correction)
            Me.FlowPanel.Controls.Add(uCCorrection)
        Next
    End Sub

    Private Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click

        ' Controls are visited in the order they were added, which keeps each key ahead of its
        ' corrections when they run.
        For Each item In FlowPanel.Controls
            If TypeOf (item) Is UCActionOverDictionary Then
                Dim actionUc As UCActionOverDictionary = DirectCast(item, UCActionOverDictionary)

                If (actionUc.chkMakeAction.Checked) Then
                    Dim action As ActionOverDictionary = actionUc.AsociatedAction
                    ' Each action has its own Try, so one failure reports itself and the loop goes
                    ' on to the next checked row.
                    Try
                        action.execute()
                    Catch ex As Exception
                        Dim errorMsg As String = LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.cmdAcceptClick_Str)

                        ' The message names only the key for an add-key action, and the correction
                        ' plus its key for any other type.
                        If (action.ActionType = EnumDictionaryActionType.AddKey) Then
                            errorMsg += LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.cmdAcceptClick_StrClave) & action.Key
                        Else
                            errorMsg += LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.cmdAcceptClick_StrCorreccion) & action.Correction & LocalizeResourcesDictionaryEditor.GetString(ResourceKeysDictioraryEditor.cmdAcceptClick_StrLaClave) & action.Key
                        End If

                        MsgBox(errorMsg)
                    End Try

                End If
            End If
        Next
        ' Setting DialogResult closes a modal form, and it is OK even when some actions failed.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub AcceptIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptIcon.Click
        ' The icon reuses the button handler so both run the same code.
        cmdAccept_Click(AcceptIcon, e)
    End Sub

    Private Sub CancelIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelIcon.Click
        cmdCancel_Click(CancelIcon, e)
    End Sub
End Class
End Namespace
