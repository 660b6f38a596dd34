''' <summary>
''' Exposes a hard-coded folder path through a read-only shared property and reports, via
''' Directory.Exists, whether that folder is present; nothing in the class changes the path.
''' </summary>
Public Class FuncionesEjecucionBranolio
    Private Shared _UbicacionEjecutableComprobacion As String = "C:\WINDOWS\twain_32\fjscan32\SOP\"

    Public Shared ReadOnly Property UbicacionEjecutableComprobacion As String
        Get
            Return _UbicacionEjecutableComprobacion
        End Get
    End Property

    Public Shared Function ExisteDirectorioUbicacionEjecutableComprobacion() As Boolean
        Return IO.Directory.Exists(UbicacionEjecutableComprobacion)
    End Function
End Class
