Namespace DigiIdentidad.EditorDeDiccionarios.ExtensionMethods
Public Module ControlsExtensions

#Region "Private Constants"

    ''' <summary>
    ''' WM_SETREDRAW: wParam 0 stops repainting and 1 allows it again.
    ''' </summary>
    Private Const WM_SETREDRAW As Integer = &HB

#End Region

#Region "Private P/Invoke Declarations"

    Private Declare Ansi Function SendMessage Lib "user32.dll" Alias "SendMessageA" ( _
            ByVal hwnd As IntPtr, _
            ByVal wMsg As Integer, _
            ByVal wParam As Integer, _
            ByVal lParam As Integer) As Integer

#End Region

#Region "Extension Methods"

    ' Suspends painting for the target control. Do NOT forget to call ResumeDrawing when done.
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SuspendDrawing(ByVal target As Control)
        ' This is a flag, not a counter. One ResumeDrawing undoes any number of SuspendDrawing
        ' calls.
        SendMessage(target.Handle, WM_SETREDRAW, 0, 0)
    End Sub

    ' Resumes painting for the target control.
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ResumeDrawing(ByVal target As Control)
        ResumeDrawing(target, True)
    End Sub

    ' Resumes painting for the target control and optionally forces it to invalidate.
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ResumeDrawing(ByVal target As Control, ByVal redraw As Boolean)
        SendMessage(target.Handle, WM_SETREDRAW, 1, 0)

        If redraw Then
            ' Turning redraw back on does not repaint by itself. Without Refresh, changes made
            ' meanwhile may stay unpainted.
            target.Refresh()
        End If
    End Sub

#End Region

End Module
End Namespace
