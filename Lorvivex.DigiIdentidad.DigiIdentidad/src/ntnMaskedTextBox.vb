Imports System.Globalization
Imports System.Windows.Controls

''' <summary>
''' TextBox for a window position in the window options: typing is accepted only while the text
''' stays a number (a leading minus and the culture's decimal separator allowed).
''' </summary>
Public Class ntnMaskedTextBox
    Inherits TextBox

    Protected Overrides Sub OnPreviewTextInput(e As TextCompositionEventArgs)
        Dim texto As String = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength).Insert(Me.SelectionStart, e.Text)
        Dim valor As Double
        If texto <> "-" AndAlso Not Double.TryParse(texto, NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, CultureInfo.CurrentCulture, valor) Then
            e.Handled = True
        End If
        MyBase.OnPreviewTextInput(e)
    End Sub

End Class
