' Shows this computer's NetBIOS name and unique id in a form, with a copy-to-clipboard button for
' each and an OK button that opens the help URL.
Imports Lorvivex.LicenseManagementSystem.Misc
Public Class ShowIDUnique
    Public Property urlHelp As String = String.Empty

    Sub New(ByVal url As String)

        ' The culture step runs before InitializeComponent, so it is already in place when the
        ' designer builds the controls.
        Dim objCultureDetector As New Misc.CultureDetector
        objCultureDetector.SetUICulture()
        urlHelp = url
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        GetComputerData()
    End Sub

    Private Sub cmdClipId_Click(sender As Object, e As EventArgs) Handles cmdClipId.Click
        System.Windows.Forms.Clipboard.SetText(txtIdUnique.Text)
    End Sub

    Private Sub cmdClipName_Click(sender As Object, e As EventArgs) Handles cmdClipName.Click
        System.Windows.Forms.Clipboard.SetText(txtComputerName.Text)
    End Sub


    Private Sub CmdOk_Click(sender As Object, e As EventArgs) Handles CmdOk.Click
        ' OK opens the URL given to the constructor instead of closing the form.
        System.Diagnostics.Process.Start(urlHelp)
    End Sub
    ''' <summary>
    ''' Runs after InitializeComponent because it writes into text boxes that only exist once the
    ''' designer has created them.
    ''' </summary>
    Private Sub GetComputerData()
        Dim objSysInfoExtractor As New Lorvivex.LicenseManagementSystem.Misc.Main.SysInfoExtractor
        txtComputerName.Text = objSysInfoExtractor.NetBIOSName()
        txtIdUnique.Text = objSysInfoExtractor.IdUniqueComputer()
    End Sub
End Class
