Namespace My.Resources

    ''' <summary>
    ''' The templates of Resources.resx: the traveller form's HTML page (V1) and the sample RTF
    ''' document (V2), each kept as a file under Resources.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Lorvivex.DigiIdentidad.Hoteles.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property parteviajeros() As String
            Get
                Return ResourceManager.GetString("parteviajeros")
            End Get
        End Property

        Friend ReadOnly Property DOCUMENTO_EJEMPLO_NO_USAR() As String
            Get
                Return ResourceManager.GetString("DOCUMENTO_EJEMPLO_NO_USAR")
            End Get
        End Property

    End Module

End Namespace
