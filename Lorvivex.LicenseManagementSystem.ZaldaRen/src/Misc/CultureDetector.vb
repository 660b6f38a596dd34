Imports System.Threading

Namespace Global.Lorvivex.LicenseManagementSystem.Misc
    ''' <summary>
    ''' Hace que los textos del agente sigan la configuración regional del usuario: la cultura de
    ''' la interfaz del hilo pasa a ser su cultura actual.
    ''' </summary>
    Public Class CultureDetector
        Public Sub SetUICulture()
            Thread.CurrentThread.CurrentUICulture = Thread.CurrentThread.CurrentCulture
        End Sub
    End Class
End Namespace
