Imports System.Threading

Public Class WebPagePrinter

    Dim frmPrint As Windows.Forms.Form
    Dim frmPrintControl As Windows.Forms.WebBrowser
    ''' <summary>
    ''' Allows one page at a time. Print takes the signal, and it is given back after the preview is
    ''' opened or when the URL is rejected. Print does not wait for it on the UI thread, whose message
    ''' pump must run to give it back: while it is taken, Print returns False.
    ''' </summary>
    Dim ThreadTicketer As New AutoResetEvent(True)
    ''' <summary>
    ''' The first DocumentCompleted comes from the about:blank load in the constructor. It only
    ''' releases the signal and prints nothing.
    ''' </summary>
    Dim DryRun As Boolean = True

    Public Sub New()
        frmPrint = New Windows.Forms.Form()
        frmPrint.Width = 800
        frmPrint.Height = 600
        frmPrint.StartPosition = Windows.Forms.FormStartPosition.CenterScreen
        frmPrintControl = New Windows.Forms.WebBrowser
        frmPrintControl.Width = 1024
        frmPrintControl.Height = 600
        AddHandler frmPrintControl.DocumentCompleted, AddressOf printDocumentStage2
        frmPrint.Controls.Add(frmPrintControl)
        frmPrintControl.Parent = frmPrint
        frmPrintControl.Url = New Uri("about:blank")
    End Sub

    ''' <summary>
    ''' True means only that navigation started. Printing happens later, in DocumentCompleted.
    ''' </summary>
    Public Function Print(ByVal URL As String) As Boolean
        If Not ThreadTicketer.WaitOne(0) Then Return False
        Try
            frmPrintControl.Url = New System.Uri(URL)
        Catch ex As Exception
            ' A malformed URL makes the Uri constructor throw. The signal is released here so
            ' later calls are not refused forever.
            ThreadTicketer.Set()
            Return False
        End Try

        Return True
    End Function

    Private Sub printDocumentStage2(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        If DryRun Then
            DryRun = False
            ThreadTicketer.Set()
            Return
        End If

        Dim ie As Windows.Forms.WebBrowser = DirectCast(sender, System.Windows.Forms.WebBrowser)

        frmPrint.WindowState = Windows.Forms.FormWindowState.Maximized
        frmPrint.Show()
        ' Shown is raised on the first display only, so the hide is posted on every print. It runs,
        ' as Shown would, once the message loop runs again.
        frmPrint.BeginInvoke(New Windows.Forms.MethodInvoker(AddressOf frmPrint.Hide))

        ie.ShowPrintPreviewDialog()

        ThreadTicketer.Set()
    End Sub
End Class
