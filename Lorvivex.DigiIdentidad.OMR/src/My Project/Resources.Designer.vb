Namespace My.Resources

    ''' <summary>
    ''' The receipt-model logos of Resources.resx. Each logo is stored as the bytes of its image
    ''' file and handed out as a Bitmap; the stream stays open, as GDI+ requires for a Bitmap read
    ''' from a stream.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Lorvivex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function GetBitmap(name As String) As Global.System.Drawing.Bitmap
            Return New Global.System.Drawing.Bitmap(New Global.System.IO.MemoryStream(CType(ResourceManager.GetObject(name), Byte())))
        End Function

        Friend ReadOnly Property DefaultLogo() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("DefaultLogo")
            End Get
        End Property

        Friend ReadOnly Property General() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("General")
            End Get
        End Property

        Friend ReadOnly Property Talavera() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Talavera")
            End Get
        End Property

        Friend ReadOnly Property Torrelodones() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Torrelodones")
            End Get
        End Property

        Friend ReadOnly Property Valteria() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Valteria")
            End Get
        End Property

    End Module

End Namespace
