' Shows a message box or a modal form and brings its window to the foreground. A 30 ms timer
' starts before the blocking Show or ShowDialog call. It ticks on the UI thread while the dialog's
' message loop runs, and looks up the top-level window by the caption kept in module state. On the
' first match it stops itself and calls SetForegroundWindow.
Imports System.Windows.Forms

Module MODMessageBox
    Private WithEvents msgTimer As New Timer
    <System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
     Private Function FindWindow( _
       ByVal lpClassName As String, _
       ByVal lpWindowName As String) As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport("user32.dll", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Private Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function
    Private msgCaption As String
    Private EsForm As Boolean = False
    Private Sub msgTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles msgTimer.Tick
        Dim msg As IntPtr

        ' Message boxes use the standard dialog window class, so the search is narrowed to it; a
        ' form's class name varies, so only the caption is matched.
        If EsForm = False Then
            msg = FindWindow("#32770", msgCaption)
        Else
            msg = FindWindow(Nothing, msgCaption)
        End If

        If msg.Equals(IntPtr.Zero) = False Then
            msgTimer.Stop()
            SetForegroundWindow(msg)
        End If
    End Sub

    Public Function MessageboxPrimerPlano(ByVal text As String, Optional ByVal caption As String = "", _
              Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
              Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None, _
              Optional ByVal defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult

        EsForm = False
        msgCaption = caption
        ' Assigning a new instance to the WithEvents field rehooks msgTimer_Tick to that instance.
        msgTimer = New Timer
        msgTimer.Interval = 30
        msgTimer.Start()

        Dim RV As DialogResult = MessageBox.Show(text, caption, buttons, icon, defaultButton)

        msgTimer.Stop()
        msgTimer.Dispose()

        Return RV

    End Function
    Public Function FormPrimerPlano(ByVal form As Form) As DialogResult
        EsForm = True
        msgCaption = form.Text
        msgTimer = New Timer
        msgTimer.Interval = 30
        msgTimer.Start()

        Dim RV As DialogResult = form.ShowDialog()

        msgTimer.Stop()
        msgTimer.Dispose()


        Return RV
    End Function
End Module
