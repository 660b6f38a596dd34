Namespace My.Resources
    ''' <summary>
    ''' Recursos del agente: la plantilla de Updater.xml (Resources/Updater.xml, incrustado con ese nombre).
    ''' </summary>
    Friend Module Resources
        Friend ReadOnly Property updater As String
            Get
                Using lector As New Global.System.IO.StreamReader(GetType(Resources).Assembly.GetManifestResourceStream("Updater.xml"))
                    Return lector.ReadToEnd()
                End Using
            End Get
        End Property
    End Module
End Namespace
