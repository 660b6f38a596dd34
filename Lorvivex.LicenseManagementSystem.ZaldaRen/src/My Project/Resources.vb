Namespace My.Resources
    ''' <summary>
    ''' Imágenes de los botones de ShowIDUnique. Marcadores en blanco (16x16 transparentes): las
    ''' imágenes originales no forman parte del código.
    ''' </summary>
    Friend Module Resources
        Friend ReadOnly Property apply As Bitmap
            Get
                Return New Bitmap(16, 16)
            End Get
        End Property

        Friend ReadOnly Property Cancel As Bitmap
            Get
                Return New Bitmap(16, 16)
            End Get
        End Property

        Friend ReadOnly Property Information As Bitmap
            Get
                Return New Bitmap(32, 32)
            End Get
        End Property
    End Module
End Namespace
