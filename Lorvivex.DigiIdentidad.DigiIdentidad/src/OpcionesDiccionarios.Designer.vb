Option Strict On
Option Explicit On



<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")>  _
Partial Friend NotInheritable Class OpcionesDiccionarios
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As OpcionesDiccionarios = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New OpcionesDiccionarios()),OpcionesDiccionarios)
    
    Public Shared ReadOnly Property [Default]() As OpcionesDiccionarios
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property NoUsarDiccionarios() As Boolean
        Get
            Return CType(Me("NoUsarDiccionarios"),Boolean)
        End Get
        Set
            Me("NoUsarDiccionarios") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property ConfirmarAgregarCorrecciones() As Boolean
        Get
            Return CType(Me("ConfirmarAgregarCorrecciones"),Boolean)
        End Get
        Set
            Me("ConfirmarAgregarCorrecciones") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property ConfirmarAgregarTerminos() As Boolean
        Get
            Return CType(Me("ConfirmarAgregarTerminos"),Boolean)
        End Get
        Set
            Me("ConfirmarAgregarTerminos") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property NoVolverAComprobarNoSeleccionCorreccionesAlVuelo() As Boolean
        Get
            Return CType(Me("NoVolverAComprobarNoSeleccionCorreccionesAlVuelo"),Boolean)
        End Get
        Set
            Me("NoVolverAComprobarNoSeleccionCorreccionesAlVuelo") = value
        End Set
    End Property
End Class
