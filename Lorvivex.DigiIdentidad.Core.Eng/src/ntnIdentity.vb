''' <summary>
''' Bundles one ntnConfig and one ntnProcess, each built by its own constructor. Nothing links the
''' two, and either can be replaced afterwards.
''' </summary>
<Global.System.Runtime.InteropServices.Guid("87E8BC38-EAF4-4F31-9CB8-949CBD24EF98")> _
Public Class ntnIdentity
    Implements IntnIdentity
    Public Property Configuration As IntnConfig Implements IntnIdentity.Configuration
    Public Property Process As IntnProcess Implements IntnIdentity.Process

    Sub New()
        Me.Configuration = New ntnConfig
        Me.Process = New ntnProcess
    End Sub
End Class
