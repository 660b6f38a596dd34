''' <summary>
''' Answers the modal dialogs the editor opens while a test drives it: a WinForms timer ticks inside
''' each dialog's own message loop and hands every new form other than the main window to the
''' test's answer. An ErrorForm is closed and its text kept in Errores.
''' </summary>
Friend NotInheritable Class Dialogos
    Implements IDisposable

    Private ReadOnly _Timer As New System.Windows.Forms.Timer With {.Interval = 50}
    Private ReadOnly _Vistos As New HashSet(Of Form)
    Public ReadOnly Errores As New List(Of String)

    Public Sub New(principal As Form, responder As Action(Of Form))
        AddHandler _Timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f Is principal OrElse Not f.Visible OrElse Not _Vistos.Add(f) Then Continue For
                    If TypeOf f Is ErrorForm Then
                        Errores.Add(DirectCast(f, ErrorForm).ExceptionMessage.Text)
                        f.DialogResult = DialogResult.OK
                    Else
                        responder(f)
                    End If
                Next
            End Sub
        _Timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Timer.Dispose()
    End Sub
End Class
