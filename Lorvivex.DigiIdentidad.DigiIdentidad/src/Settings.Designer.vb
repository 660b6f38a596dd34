Option Strict On
Option Explicit On

<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"),  _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
Partial Public NotInheritable Class OpcionesCarpetas
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As OpcionesCarpetas = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New OpcionesCarpetas()),OpcionesCarpetas)
    
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
    
    Public Shared ReadOnly Property [Default]() As OpcionesCarpetas
        Get
            
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property PathImagenesSinProcesar() As String
        Get
            Return CType(Me("PathImagenesSinProcesar"),String)
        End Get
        Set
            Me("PathImagenesSinProcesar") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property PathImagenesProcesadas() As String
        Get
            Return CType(Me("PathImagenesProcesadas"),String)
        End Get
        Set
            Me("PathImagenesProcesadas") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property OrganizacionDigigen() As Boolean
        Get
            Return CType(Me("OrganizacionDigigen"),Boolean)
        End Get
        Set
            Me("OrganizacionDigigen") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property PathCarpetaXML() As String
        Get
            Return CType(Me("PathCarpetaXML"),String)
        End Get
        Set
            Me("PathCarpetaXML") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property OrganizarComoDigigen() As Boolean
        Get
            Return CType(Me("OrganizarComoDigigen"),Boolean)
        End Get
        Set
            Me("OrganizarComoDigigen") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property PathCarpetaCSV() As String
        Get
            Return CType(Me("PathCarpetaCSV"),String)
        End Get
        Set
            Me("PathCarpetaCSV") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property ExportaraCSV() As Boolean
        Get
            Return CType(Me("ExportaraCSV"),Boolean)
        End Get
        Set
            Me("ExportaraCSV") = value
        End Set
    End Property
End Class

<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"),  _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
Partial Friend NotInheritable Class OpcionesColores
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As OpcionesColores = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New OpcionesColores()),OpcionesColores)
    
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
    
    Public Shared ReadOnly Property [Default]() As OpcionesColores
        Get
            
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#F6ADD8E6")>  _
    Public Property Color_BackGorund_Cinta() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("Color_BackGorund_Cinta"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("Color_BackGorund_Cinta") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FF000000")>  _
    Public Property Color_ForeGorund_Cinta() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("Color_ForeGorund_Cinta"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("Color_ForeGorund_Cinta") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FFFFFFFF")>  _
    Public Property Color_BackGorund_PanelDoc() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("Color_BackGorund_PanelDoc"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("Color_BackGorund_PanelDoc") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FFF0FFFF")>  _
    Public Property Color_BackGorund_Paneles() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("Color_BackGorund_Paneles"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("Color_BackGorund_Paneles") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#F6ADD8E6")>  _
    Public Property Color_BackGorund_Pie() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("Color_BackGorund_Pie"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("Color_BackGorund_Pie") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FF000000")>  _
    Public Property Color_ForeGorund_Pie() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("Color_ForeGorund_Pie"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("Color_ForeGorund_Pie") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FF000000")>  _
    Public Property Color_ForeGorund_PanelDoc() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("Color_ForeGorund_PanelDoc"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("Color_ForeGorund_PanelDoc") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#F6ADD8E6")>  _
    Public Property Color_BackGorund_PanelDocFinal() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("Color_BackGorund_PanelDocFinal"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("Color_BackGorund_PanelDocFinal") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("De Fábrica")>  _
    Public Property NombrePerfil() As String
        Get
            Return CType(Me("NombrePerfil"),String)
        End Get
        Set
            Me("NombrePerfil") = value
        End Set
    End Property
End Class
